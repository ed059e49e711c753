Imports System.Reflection

' The built-in browser window, the home page, and the timer in the built-in mode.
Public Class BrowserTests

    ''' <summary>
    ''' Each page has its own title and body text, so Get_IE_Source can tell which one is loaded.
    ''' </summary>
    Private Shared Sub Pages()
        Write(Work & "a.html", "<html><title>A</title>page a</html>", "UTF-8")
        Write(Work & "b.html", "<html><title>B</title>page b</html>", "UTF-8")
    End Sub

    <Fact>
    Public Sub Url_box_go_enter_back_forward_and_bookmarks()
        Run(Sub()
                ' read_ini maps bookmark2 to Button3 and bookmark3 to Button4. bookmark3's address
                ' keeps its "?a=1" because read_ini splits each line only at the first "=". Each
                ' value has exactly one comma, so both labels are applied.
                WithSettings(Function(s) s & "bookmark2 = " & Work & "b.html,Bページ" & vbCrLf & "bookmark3 = http://menu.2ch.net/bbsmenu.html?a=1,板一覧" & vbCrLf,
                             Sub()
                                 Fresh()
                                 Pages()
                                 Launch()
                                 Assert.True(Browser.Button3.Visible)
                                 Assert.Equal("Bページ", Browser.Button3.Text)
                                 ' The click puts the bookmark's address, without its ",label"
                                 ' part, into TextBox1.
                                 Browser.Button4.PerformClick()
                                 Assert.Equal("板一覧", Browser.Button4.Text)
                                 Assert.Equal("http://menu.2ch.net/bbsmenu.html?a=1", Browser.TextBox1.Text)

                                 Browser.TextBox1.Text = Work & "a.html"
                                 Browser.Button1.PerformClick()
                                 Assert.Contains("page a", Get_IE_Source())
                                 Assert.Equal("読込完了", Browser.Label1.Text)

                                 Browser.Button3.PerformClick()
                                 Assert.Equal(Work & "b.html", Browser.TextBox1.Text)
                                 Assert.Contains("page b", Get_IE_Source())

                                 ' Button8 and Button9 step back to a.html and then forward to
                                 ' b.html, through the history built by the two earlier
                                 ' navigations.
                                 Browser.Button8.PerformClick()
                                 Assert.Contains("page a", Get_IE_Source())
                                 Browser.Button9.PerformClick()
                                 Assert.Contains("page b", Get_IE_Source())
                                 Browser.Button10.PerformClick()

                                 Browser.TextBox1.Text = Work & "a.html"
                                 ' OnKeyPress is protected, so reflection raises it on the URL box
                                 ' with character 13, to act as the Enter key.
                                 GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Browser.TextBox1, {New KeyPressEventArgs(ChrW(13))})
                                 Assert.Contains("page a", Get_IE_Source())
                             End Sub)
            End Sub)
    End Sub

    <Fact>
    Public Sub Home_page_is_taken_from_the_browser_and_new_goes_there()
        Run(Sub()
                Start()
                Pages()
                Browser.form2_navigate2(Work & "a.html")
                ' Button10 copies the browser's current address, a.html, into TextBox4. Button11
                ' then navigates from b.html back to that saved address.
                Main.Button10.PerformClick()
                Assert.Equal(Work & "a.html", Main.TextBox4.Text)
                Browser.form2_navigate2(Work & "b.html")
                Main.Button11.PerformClick()
                Assert.Equal(Work & "a.html", Browser.AxWebBrowser1.LocationURL)
            End Sub)
    End Sub

    <Fact>
    Public Sub A_closed_browser_window_comes_back_at_the_home_page_in_its_saved_place()
        Run(Sub()
                ' form2_status.txt holds the browser window's bounds as x, y, width and height,
                ' matching Rectangle(100, 80, 1000, 700) below. form_status.txt sets text4 to
                ' a.html.
                Fresh("form2_status.txt", "100,80,1000,700", "form_status.txt", "text4 = " & Work & "a.html")
                Pages()
                Launch()
                Browser.Close()
                ' Pump(1500) gives the closed window time to reopen before the checks run.
                Pump(1500)
                Assert.True(Browser.Visible)
                Assert.Equal(Work & "a.html", Browser.AxWebBrowser1.LocationURL)
                Assert.Equal(New Rectangle(100, 80, 1000, 700), Browser.Bounds)
            End Sub)
    End Sub
End Class
