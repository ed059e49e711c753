''' <summary>
''' Runs a small browser window around a WebBrowser ActiveX control, with an address box, six
''' bookmark buttons, and back, forward and stop buttons. Every navigation goes through
''' form2_navigate2, which sets the shared webuse flag to 1, starts Navigate2, and then blocks in
''' wait_browser. That wait pumps messages until DocumentComplete or ProgressChange clears the flag,
''' or until 15 seconds pass. On load, the window position and size are restored from a
''' comma-separated status file.
''' </summary>
Public Class Form2

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        form2_navigate2(TextBox1.Text)
    End Sub

    Private Sub AxWebBrowser1_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser1.DocumentComplete
        webuse = 0
        Label1.Text = "読込完了"
        TextBox1.Text = AxWebBrowser1.LocationURL
    End Sub

    ''' <summary>
    ''' Makes the form visible first. An empty url does nothing beyond that. If Navigate2 throws,
    ''' the flag is reset, so a later wait does not spin until the timeout.
    ''' </summary>
    Sub form2_navigate2(ByVal url As String)
        If Me.Visible = False Then
            Me.Visible = True
        End If

        If url.Length > 0 Then
            Try
                webuse = 1
                TextBox1.Text = url
                Label1.Text = "読込中.."
                AxWebBrowser1.Navigate2(url)
                ' The result (1 when loaded, 0 on timeout) is ignored here.
                wait_browser()
            Catch ex As Exception
                webuse = 0
                Label1.Text = "読込失敗"
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Busy-waits with DoEvents so browser events can still fire. With no argument it waits for
    ''' webuse to drop to 0. With a string it waits until the body's outer HTML contains that
    ''' string. Either way it gives up after 15000 ms of TickCount, forces webuse to 0, and returns
    ''' 0; otherwise it returns 1. For example, if the flag clears after 3 s, it returns 1.
    ''' </summary>
    Function wait_browser(Optional ByVal a As String = "") As Integer
        Dim max As Integer = 15000
        Dim wait_xx As Integer = 0
        Dim dd As Integer = Environment.TickCount

        If a.Length = 0 Then
            Do While webuse > 0
                If Environment.TickCount - dd > max Then
                    wait_xx = 1
                    webuse = 0 ' 操作不能の場合、念のため強制復帰
                    Exit Do
                End If
                Application.DoEvents()
            Loop
        Else

            Dim str As String
            Try
                ' Reading the body throws while no document exists, so this is treated as empty
                ' text and the polling continues.
                str = AxWebBrowser1.Document.body.outerhtml.ToString
            Catch ex As Exception
                str = ""

            End Try

            Do While str.IndexOf(a) < 0
                If Environment.TickCount - dd > max Then
                    wait_xx = 1
                    webuse = 0 ' 操作不能の場合、念のため強制復帰
                    Exit Do
                End If
                Application.DoEvents()
                Try
                    str = AxWebBrowser1.Document.body.outerhtml.ToString
                Catch ex As Exception
                    str = ""

                End Try
            Loop
        End If

        Dim yy As Integer = 1
        If wait_xx = 1 Then yy = 0
        Return yy
    End Function

    ''' <summary>
    ''' Keeps the browser filling the form with fixed margins and puts the label 4 px below it. For
    ''' example, an 800x600 form gives a 782x515 browser.
    ''' </summary>
    Private Sub Form2_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        AxWebBrowser1.Width = Me.Width - 18
        AxWebBrowser1.Height = Me.Height - 85
        Label1.Top = AxWebBrowser1.Top + AxWebBrowser1.Height + 4

    End Sub

    Private Sub Form2_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Expects "left,top,width,height"; with fewer than four fields nothing changes. Val yields
        ' 0 for non-numeric text, so a value is applied only above its minimum (30, 30, 200, 50).
        ' For example, "100,20,640,480" sets left to 100, keeps top, and sets the size to 640x480.
        Dim form2_status As String = file2str("form2_status.txt", "shift_jis")

        Dim s() As String = form2_status.Split(","c)
        If s.Length >= 4 Then

            If Val(s(0)) > 30 Then
                Me.Left = CInt(Val(s(0)))
            End If
            If Val(s(1)) > 30 Then
                Me.Top = CInt(Val(s(1)))
            End If
            If Val(s(2)) > 200 Then
                Me.Width = CInt(Val(s(2)))
            End If
            If Val(s(3)) > 50 Then
                Me.Height = CInt(Val(s(3)))
            End If
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then   ' ChrW(13) は押されたキーがEnterキーである場合
            form2_navigate2(TextBox1.Text)
        End If
    End Sub

    ''' <summary>
    ''' Loads popup targets in this same control and cancels the new window.
    ''' </summary>
    Private Sub AxWebBrowser1_NewWindow3(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NewWindow3Event) Handles AxWebBrowser1.NewWindow3
        form2_navigate2(e.bstrUrl)
        e.cancel = True
    End Sub

    Private Sub AxWebBrowser1_ProgressChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_ProgressChangeEvent) Handles AxWebBrowser1.ProgressChange
        Label1.Text = "読込中.."
        TextBox1.Text = AxWebBrowser1.LocationURL
        ' Full progress counts as complete, so the flag can clear before DocumentComplete fires.
        If e.progress >= e.progressMax Then
            webuse = 0
            Label1.Text = "読込完了"
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ' An empty bookmark only shows the form.
        form2_navigate2(bookmark1)
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        form2_navigate2(bookmark2)
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        form2_navigate2(bookmark3)
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        form2_navigate2(bookmark4)
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        form2_navigate2(bookmark5)
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click
        form2_navigate2(bookmark6)
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click

        ' Going back with no history entry throws, so the exception is swallowed and the click
        ' does nothing.
        Try
            AxWebBrowser1.GoBack()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        Try
            AxWebBrowser1.GoForward()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button10.Click
        ' Any exception from Stop is swallowed, so the click does nothing.
        Try

            AxWebBrowser1.Stop()
        Catch ex As Exception

        End Try

    End Sub


End Class
