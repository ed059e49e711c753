' The comment file and its dates, 閲覧.
Public Class CommentFileTests

    <Fact>
    Public Sub Browsing_for_a_log_sets_its_jkl_file_and_date_range()
        Run(Sub()
                FetchTests.Prepare()
                Main.TextBox6.Text = ""
                Dim seen = Answer("Open", FetchTests.Log1)
                Main.Button6.PerformClick()
                Assert.Equal(FetchTests.Log1, Main.TextBox6.Text)
                Assert.EndsWith("[jk1](NHK)1300000000.jkl", Main.TextBox7.Text)
                ' The jkl name ends in 1300000000, which is 2011/03/13 07:06:40 in UTC. The shown
                ' times are 1300000100 and 1300000900 nine hours ahead, the values Button9 loads
                ' below.
                Assert.Equal("2011/03/13 16:08:20", Main.TextBox8.Text)
                Assert.Equal("2011/03/13 16:21:40", Main.TextBox9.Text)

                Main.Button5.PerformClick()
                ' Button5 widens the range to 0 through 2147400000, and Button9 sets it back to
                ' the log's range.
                Assert.Equal(0, mtime_start)
                Assert.Equal(2147400000, mtime_end)
                Main.Button9.PerformClick()
                Assert.Equal(1300000100, mtime_start)
                Assert.Equal(1300000900, mtime_end)
            End Sub)
    End Sub
End Class
