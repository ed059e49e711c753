' Start and close, the pattern-test panel.
Public Class StartTests

    <Fact>
    Public Sub Start_restores_what_close_wrote()
        ' The files written by Fresh and Write are what Launch reads, so they are all set up
        ' before the first start.
        Run(Sub()
                Dim home As String = Work & "home.html"
                ' Fresh takes file name and content pairs; form_status holds odd values on
                ' purpose, so "7s" must come back as 7 and the non-numeric "x" as 0.
                Fresh("pattern.txt", "[p1]" & vbCrLf & "RES{<dt>}{<br><br>}" & vbCrLf,
                      "form_status.txt", "text4 = " & home & vbCrLf & "text5 = 7s" & vbCrLf & "text10 = x" & vbCrLf & "show_test = 0" & vbCrLf,
                      "Nicoj2Plus_cells.txt", "\a\jk1\1.txt,jk1\1.txt,http://x/,t%2Cv,,,,,,3,追加,0" & vbCrLf)
                Write(home, "<html><title>home</title>body</html>")
                Launch()

                Assert.Equal("[p1]" & vbCrLf & "RES{<dt>}{<br><br>}" & vbCrLf, Main.TextBox2.Text)
                Assert.Equal(home, Main.TextBox4.Text)
                Assert.Equal("7", Main.TextBox5.Text)
                Assert.Equal("0", Main.TextBox10.Text)
                Assert.Equal(1, Main.DataGridView1.RowCount)
                ' The cell file keeps a comma inside a field as %2C, so the fourth field t%2Cv is
                ' shown as t,v.
                Assert.Equal("t,v", Main.DataGridView1.Rows(0).Cells(3).Value)
                ' The start opens the browser window on the page named by text4 and shows it.
                Assert.Equal(home, Browser.AxWebBrowser1.LocationURL)
                Assert.True(Browser.Visible)
                Assert.Contains("Nicoj2Plus 1.12", Log())
                Assert.Contains("簡易ブラウザを起動しました", Log())
                Assert.True(Main.Timer1.Enabled)

                ' These edits are made before closing, so the close must write them and the next
                ' start must read them back.
                Main.TextBox4.Text = "http://menu.2ch.net/bbsmenu.html?a=1"
                Main.TextBox13.Text = "12"
                Main.TextBox12.Text = "/livenhk/,3"
                Main.Close()
                ' The close writes every file in SavedFiles into Folder.
                For Each name In SavedFiles
                    Assert.True(File.Exists(Path.Combine(Folder, name)), name)
                Next
                ' The comma shown in the cell is encoded back to %2C on save.
                Assert.Contains("t%2Cv", Read(Path.Combine(Folder, "Nicoj2Plus_cells.txt")))
                Assert.Equal("/livenhk/,3", Read(Path.Combine(Folder, "2chShift.txt")))

                Launch()
                Assert.Equal("http://menu.2ch.net/bbsmenu.html?a=1", Main.TextBox4.Text)
                Assert.Equal("t,v", Main.DataGridView1.Rows(0).Cells(3).Value)
                Main.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub Start_without_settings_says_so_and_closes()
        Run(Sub()
                Dim ini As String = Path.Combine(Folder, "Nicoj2Plus.ini")
                ' Moving the ini away leaves the start with no settings; Finally moves it back so
                ' later tests still find it.
                File.Move(ini, ini & ".away")
                Try
                    ' A non-null result from message() shows that a message box came up and was
                    ' answered with OK.
                    Dim message = Answer("OK")
                    Fresh()
                    ' Main is kept before Launch because the start closes and disposes this form.
                    Dim form = Main
                    Launch()
                    Assert.NotNull(message())
                    Assert.True(form.IsDisposed)
                    ' The start goes on to enable the timer of the closed window; the program's process
                    ' ends there, this one goes on to other tests.
                    form.Timer1.Stop()
                Finally
                    File.Move(ini & ".away", ini)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub Pattern_test_button_hides_the_panel_and_the_next_start_keeps_it()
        Run(Sub()
                ' With show_test = 1 the form opens at its full width of 1360.
                Start("form_status.txt", "show_test = 1")
                Assert.Equal(1360, Main.Width)
                ' The click cuts the width to 36 past Button13's left edge, which hides the panel;
                ' the close saves that, and a second click brings back 1360.
                Main.Button13.PerformClick()
                Assert.Equal(Main.Button13.Left + 36, Main.Width)
                Main.Close()
                Launch()
                Assert.Equal(Main.Button13.Left + 36, Main.Width)
                Main.Button13.PerformClick()
                Assert.Equal(1360, Main.Width)
                Main.Close()
            End Sub)
    End Sub
    <Fact>
    Public Sub Start_with_a_comment_file_takes_it_with_its_jkl_file_and_dates()
        Run(Sub()
                Fresh()
                ' The two chats are 800 seconds apart, which is the gap between the dates checked
                ' below.
                Write(FetchTests.Log1, FetchTests.Chat(1300000100, "a", "x") & vbCrLf & FetchTests.Chat(1300000900, "b", "y") & vbCrLf, "UTF-8")
                Write(FetchTests.Jkl, "")
                ' The test runner's own arguments begin with "/" or "-", so none of them is taken.
                cmd_noname = FetchTests.Log1
                Launch()
                Assert.Equal(FetchTests.Log1, Main.TextBox6.Text)
                Assert.EndsWith("[jk1](NHK)1300000000.jkl", Main.TextBox7.Text)
                ' TextBox8 and TextBox9 take the first and last chat times, 1300000100 and
                ' 1300000900, so 16:08:20 plus 800 seconds gives 16:21:40.
                Assert.Equal("2011/03/13 16:08:20", Main.TextBox8.Text)
                Assert.Equal("2011/03/13 16:21:40", Main.TextBox9.Text)
            End Sub)
    End Sub
End Class
