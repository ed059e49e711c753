' Stand-in for the WebBrowser ActiveX control (AxSHDocVw.AxWebBrowser), a Windows-only renderer.
' It renders nothing: it loads a page's text (http(s) through WebClient, so the standard http_proxy
' setting applies; file:// URLs and plain paths from disk) in the charset that the Content-Type header
' or else the page's <meta> names (UTF-8 when neither does), shows that text read-only, and gives it
' back as Document.body.outerhtml. It never raises NewWindow3, since it shows no links.
Namespace AxSHDocVw

    ''' <summary>
    ''' Empty here, while the real event class carries the frame object and URL of the finished
    ''' document, so handlers can use only the sender.
    ''' </summary>
    Public Class DWebBrowserEvents2_DocumentCompleteEvent
    End Class

    Public Class DWebBrowserEvents2_NewWindow3Event
        Public bstrUrl As String
        Public cancel As Boolean
    End Class

    Public Class DWebBrowserEvents2_ProgressChangeEvent
        Public progress As Integer
        Public progressMax As Integer
        Public Sub New(ByVal progress As Integer, ByVal progressMax As Integer)
            Me.progress = progress
            Me.progressMax = progressMax
        End Sub
    End Class

    ''' <summary>What Document gives: its body's outerhtml is the loaded text.</summary>
    Public Class HTMLDocument
        Public body As New HTMLBody
    End Class

    Public Class HTMLBody
        Public outerhtml As String = ""
    End Class

    Public Class AxWebBrowser
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event DocumentComplete(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)
        Public Event NewWindow3(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NewWindow3Event)
        Public Event ProgressChange(ByVal sender As Object, ByVal e As DWebBrowserEvents2_ProgressChangeEvent)

        Private ReadOnly view As New System.Windows.Forms.TextBox
        Private ReadOnly history As New List(Of String)
        Private place As Integer = -1

        Public Property OcxState As System.Windows.Forms.AxHost.State
        Public ReadOnly Property LocationURL As String = ""
        Public ReadOnly Property LocationName As String = ""
        Public ReadOnly Property Busy As Boolean
        Public ReadOnly Property Document As HTMLDocument = New HTMLDocument

        Public Sub New()
            view.Multiline = True
            view.ReadOnly = True
            view.ScrollBars = System.Windows.Forms.ScrollBars.Both
            view.Dock = System.Windows.Forms.DockStyle.Fill
            Controls.Add(view)
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing here, while the real AxHost-based control uses this
        ''' pair to create the ActiveX object and apply OcxState.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Sub Navigate2(ByVal url As String)
            history.RemoveRange(place + 1, history.Count - place - 1)
            history.Add(url)
            place = history.Count - 1
            Load(url)
        End Sub

        Public Sub GoBack()
            If place > 0 Then
                place -= 1
                Load(history(place))
            End If
        End Sub

        Public Sub GoForward()
            If place < history.Count - 1 Then
                place += 1
                Load(history(place))
            End If
        End Sub

        ''' <summary>
        ''' Only clears Busy, unlike the real Stop, which cancels a pending navigation; here Load
        ''' has already finished before Navigate2 returns.
        ''' </summary>
        Public Sub [Stop]()
            _Busy = False
        End Sub

        Private Sub Load(ByVal url As String)
            _Busy = True
            Dim text As String
            Try
                Dim data() As Byte
                Dim charset As String = Nothing
                If url.StartsWith("http://") Or url.StartsWith("https://") Then
                    Using client As New System.Net.WebClient
                        data = client.DownloadData(url)
                        Dim type As String = client.ResponseHeaders("Content-Type")
                        If type IsNot Nothing Then charset = New System.Net.Mime.ContentType(type).CharSet
                    End Using
                ElseIf url.StartsWith("file:") Then
                    data = System.IO.File.ReadAllBytes(New Uri(url).LocalPath)
                Else
                    data = System.IO.File.ReadAllBytes(url)
                End If
                If charset Is Nothing Then
                    Dim meta = System.Text.RegularExpressions.Regex.Match(System.Text.Encoding.ASCII.GetString(data), "<meta[^>]*charset=[""']?([\w-]+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If meta.Success Then charset = meta.Groups(1).Value
                End If
                text = System.Text.Encoding.GetEncoding(If(charset, "UTF-8")).GetString(data)
            Catch ex As Exception
                text = ex.Message
            End Try
            _LocationURL = url
            Dim title = System.Text.RegularExpressions.Regex.Match(text, "<title>(.*?)</title>", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            _LocationName = If(title.Success, title.Groups(1).Value, url)
            _Document = New HTMLDocument
            _Document.body.outerhtml = text
            view.Text = text
            _Busy = False
            RaiseEvent ProgressChange(Me, New DWebBrowserEvents2_ProgressChangeEvent(100, 100))
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent)
        End Sub
    End Class
End Namespace
