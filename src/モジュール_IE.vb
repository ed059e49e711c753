''' <summary>
''' Drives either an external Internet Explorer, created over COM and held in IEappl, or the
''' built-in browser on Form2. Each call chooses between them by whether form2_browser_on is 0.
''' F_open_IE starts IE, navigates, then blocks in F_wait_IE until loading ends; with the built-in
''' browser it only passes the URL to Form2. F_find_IE searches the shell's open windows for one
''' showing an HTML document. Get_IE_Source reads the page from whichever browser is selected.
''' </summary>
Module モジュール_IE
    Public Sub F_open_IE(Optional url As String = "http://www.google.co.jp/")

        'InternetExplorer.Application オブジェクトの生成
        If url.Length = 0 Then url = "http://www.google.co.jp/"

        If form2_browser_on = 0 Then

            Try

                ' The object is late-bound. IEappl_on becomes 1 only after navigating and waiting
                ' succeed, so a failure leaves it as it was and is only logged.
                IEappl = CreateObject("InternetExplorer.Application")

                IEappl.Visible = True
                IEappl.Navigate(url)
                F_wait_IE()

                IEappl_on = 1

            Catch ex As Exception

                log1write("IEオブジェクトの作成時にエラーが発生しました。" & ex.Message)

            Finally
            End Try

        Else

            Form2.form2_navigate2(url)


        End If

    End Sub

    ''' <summary>
    ''' objIE receives the first shell window whose document is HTML. It keeps its old value when
    ''' none matches or when the built-in browser is selected.
    ''' </summary>
    Public Sub F_find_IE(ByRef objIE)

        '開いているウィンドウの中から、アクティブなhtml文書を持つものを検索する

        Dim shell, win
        If form2_browser_on = 0 Then

            shell = CreateObject("Shell.Application")

            For Each win In shell.Windows
                If TypeName(win.document) = "HTMLDocument" Or _
                   TypeName(win.document) = "mshtml.HTMLDocumentClass" Then
                    'オブジェクトをみつけた
                    objIE = win
                    Exit Sub
                End If
            Next
        End If
    End Sub

    Public Sub F_wait_IE()

        'Busyプロパティがfalseになるまでループする
        '   Busyになった時点ですぐにループする可能性はあるが、
        '   すぐ処理がここに来れば大丈夫だろう

        Dim i As Integer = 0
        If form2_browser_on = 0 Then
            log1write("IEの応答を待っています（最大15秒）")
            ' Polls Busy every 250 ms, at most 60 times, which is the 15 seconds the log states.
            ' On timeout it simply returns without raising an error.
            Do While IEappl.Busy = True And i < 60 'なぜか正常終了していることがある?
                'ブラウザが操作中は、スリープ状態にする
                System.Threading.Thread.Sleep(250) '250msecスリープする

                i += 1
            Loop
        Else
            log1write("簡易ブラウザの応答を待っています（最大15秒）")
            Do While Form2.AxWebBrowser1.Busy = True And i < 60 'なぜか正常終了していることがある?
                'ブラウザが操作中は、スリープ状態にする
                System.Threading.Thread.Sleep(250) '250msecスリープする

                i += 1
            Loop
        End If

    End Sub

    ''' <summary>
    ''' The shown page's HTML: IE's when form2_browser_on is 0, else the built-in browser's. "-1" when
    ''' it can't be read, e.g. the browser is gone.
    ''' </summary>
    Public Function Get_IE_Source() As String
        Try
            If form2_browser_on = 0 Then
                Return IEappl.Document.body.outerhtml.ToString
            Else
                Return Form2.AxWebBrowser1.Document.body.outerhtml.ToString
            End If
        Catch ex As Exception
            Return "-1"
        End Try
    End Function

End Module
