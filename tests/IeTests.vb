' Internet Explorer mode (innerBrowser = 0): the timer, fetching posts through IE.
Public Class IeTests

    Private Shared Function IeWindow() As Form
        ' Looks for IE's window among this process's open forms and gives Nothing when none is
        ' open.
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text.EndsWith("Internet Explorer"))
    End Function

    ''' <summary>Runs body with innerBrowser = 0 in Nicoj2Plus.ini, quitting IE afterwards.</summary>
    Friend Shared Sub InIeMode(ByVal body As Action)
        ' Only an ini that holds "innerBrowser = 1", spaced exactly so, is switched; WithSettings
        ' restores the file afterwards.
        WithSettings(Function(s) s.Replace("innerBrowser = 1", "innerBrowser = 0"),
                     Sub()
                         Try
                             body()
                         Finally
                             ' Closing the main window here also closes IE, as the timer test
                             ' asserts, so a failing body leaves no IE open.
                             Main.Close()
                         End Try
                     End Sub)
    End Sub

    <Fact>
    Public Sub Timer_reopens_a_closed_IE_at_home_and_follows_its_url()
        Run(Sub()
                InIeMode(Sub()
                             ' The text4 line of form_status.txt gives IE the home page where
                             ' Launch opens it.
                             Fresh("form_status.txt", "text4 = " & Work & "home.html")
                             Write(Work & "home.html", "<html><title>ホーム</title></html>", "UTF-8")
                             Write(Work & "thread.html", FetchTests.Page("実況スレ", {"16:10:00", "AbCdEfGh0", "一つ目"}))
                             Launch()
                             Assert.Contains("IEを起動しました", Log())
                             Assert.Equal(Work & "home.html", IEappl.LocationURL)

                             IeWindow().Close()
                             ' With IE closed, the source reads "-1"; pumping for 1.5 seconds lets
                             ' the main timer reopen IE at home.
                             Assert.Equal("-1", Get_IE_Source())
                             Pump(1500)
                             Assert.True(IeWindow().Visible)
                             Assert.Equal(Work & "home.html", IEappl.LocationURL)

                             ' After the navigation, the timer copies the page title to TextBox11
                             ' and the URL to IE_url.
                             IEappl.Navigate(Work & "thread.html")
                             Pump(1500)
                             Assert.Equal("実況スレ", Main.TextBox11.Text)
                             Assert.Equal(Work & "thread.html", IE_url)

                             Main.Close()
                             Assert.Null(IeWindow())
                         End Sub)
            End Sub)
    End Sub

    <Fact>
    Public Sub Fetch_reads_the_page_and_url_from_IE()
        Run(Sub()
                InIeMode(Sub()
                             FetchTests.Prepare()
                             IEappl.Navigate(Work & "thread.html")
                             ' In IE mode, the fetch takes the page and the URL from IE, and the
                             ' URL is stored in cell 2 of the new row.
                             Main.Button1.PerformClick()
                             Assert.Equal(4, File.ReadAllLines(FetchTests.Log1).Length)
                             Assert.Equal(Work & "thread.html", Main.DataGridView1.Rows(0).Cells(2).Value)
                             Assert.Equal("実況スレ", Main.DataGridView1.Rows(0).Cells(3).Value)
                         End Sub)
            End Sub)
    End Sub
End Class
