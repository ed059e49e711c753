' Stand-in for Internet Explorer's automation object (ProgId "InternetExplorer.Application"), a
' Windows host program that is not rebuilt here. CreateObject makes this class: it shows pages in a
' window of its own through the WebBrowser stand-in. After Quit, or once its user closes that window,
' its page can no longer be read, as with the real browser.
<System.Runtime.InteropServices.ProgId("InternetExplorer.Application")>
Public Class InternetExplorerApplication
    Private ReadOnly window As New System.Windows.Forms.Form
    Private ReadOnly browser As New AxSHDocVw.AxWebBrowser

    Public Sub New()
        browser.Dock = System.Windows.Forms.DockStyle.Fill
        window.Controls.Add(browser)
        window.Size = New System.Drawing.Size(1000, 750)
        window.Text = "Internet Explorer"
        AddHandler browser.DocumentComplete, Sub() window.Text = browser.LocationName & " - Internet Explorer"
    End Sub

    Public WriteOnly Property Visible As Boolean
        Set(ByVal value As Boolean)
            window.Visible = value
        End Set
    End Property

    Public Sub Navigate(ByVal url As String)
        browser.Navigate2(url)
    End Sub

    Public ReadOnly Property Busy As Boolean
        Get
            Return browser.Busy
        End Get
    End Property

    Public ReadOnly Property LocationURL As String
        Get
            Return browser.LocationURL
        End Get
    End Property

    Public ReadOnly Property LocationName As String
        Get
            Return browser.LocationName
        End Get
    End Property

    Public ReadOnly Property Document As AxSHDocVw.HTMLDocument
        Get
            If window.IsDisposed Then Throw New InvalidOperationException("Internet Explorer has been closed.")
            Return browser.Document
        End Get
    End Property

    Public Sub Quit()
        window.Close()
        window.Dispose()
    End Sub
End Class
