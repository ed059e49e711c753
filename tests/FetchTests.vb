' Fetching posts, removing posts, the pattern test, the source view.
Public Class FetchTests
    ''' <summary>
    ''' Comment log for channel jk1; Prepare fills it with two chats and the tests read it back as
    ''' UTF-8.
    ''' </summary>
    Public Const Log1 As String = Work & "jk1\1300000000.txt"
    ''' <summary>
    ''' Once TextBox6 names the log, the program fills TextBox7 with this jkl path, which the first
    ''' test checks before fetching.
    ''' </summary>
    Public Const Jkl As String = Work & "[jk1](NHK)1300000000.jkl"

    ''' <summary>A chat line as the program writes it.</summary>
    Public Shared Function Chat(ByVal time As Integer, ByVal id As String, ByVal text As String) As String
        ' Every attribute except date, user_id and anonymity is left empty, and date is unix
        ' seconds, so a fetched post matches only if the program writes exactly these characters.
        Return "<chat thread="""" no="""" vpos="""" date=""" & time & """ mail="""" user_id=""" & id & """ anonymity=""1"">" & text & "</chat>"
    End Function

    ''' <summary>A board thread page, declared Shift_JIS as the board serves it; each post is {time as "HH:mm:ss" on 2011/03/13 JST, id, text}.</summary>
    Public Shared Function Page(ByVal title As String, ParamArray posts As String()()) As String
        ' Write's default Shift_JIS encoding saves the page in the charset that this meta tag
        ' declares.
        Dim s As String = "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=Shift_JIS""><title>" & title & "</title></head><body>" & vbLf & "<dl class=""thread"">" & vbLf
        For i = 0 To posts.Length - 1
            ' Each post gets a number from 1 and a ".12" fraction after its time, so the pattern
            ' must allow both; on this page 16:06:40 is unix 1300000000, so 16:10:00 gives
            ' 1300000200.
            s &= "<dt>" & (i + 1) & " ：<a href=""mailto:sage""><b>名無しさん</b></a>：2011/03/13(日) " & posts(i)(0) & ".12 ID:" & posts(i)(1) & "<dd> " & posts(i)(2) & " <br><br>" & vbLf
        Next
        Return s & "</dl></body></html>"
    End Function

    ''' <summary>A log of two chats, its jkl file, and the page of three posts shown in the browser.</summary>
    Public Shared Sub Prepare()
        ' Fresh closes the main window, empties the work folder and resets module state, then the
        ' default pattern is restored so that fetching can parse Page's markup.
        Fresh("pattern.txt", Read(Path.Combine(Folder, "pattern_default.txt")))
        ' These chats at 1300000100 and 1300000900 bracket the page's first two posts (1300000200
        ' and 1300000500), while its third post at 1300001400 lies past them.
        Write(Log1, Chat(1300000100, "old1", "前のコメ") & vbCrLf & Chat(1300000900, "old2", "後のコメ") & vbCrLf, "UTF-8")
        ' A fixed write time lets the fetch test check that rewriting the log keeps it.
        File.SetLastWriteTime(Log1, New Date(2011, 3, 13, 18, 0, 0))
        ' m_count starts at 2, so the tests can see it rise to 4 after a fetch and drop back after
        ' a remove.
        Write(Jkl, "<channel=""jk1"" m_count=""2"" m_start=""1300000100"" m_end=""1300000900"">" & vbCrLf & "rest" & vbCrLf, "UTF-8")
        Write(Work & "thread.html", Page("実況スレ",
            {"16:10:00", "AbCdEfGh0", "一つ目"}, {"16:15:00", "IjKlMnOp0", "二つ目"}, {"16:30:00", "QrStUvWx0", "範囲外"}))
        ' Launch runs after the files are written, so the program starts with them in place; the
        ' log path and the page that fetching reads are set afterwards.
        Launch()
        Main.TextBox6.Text = Log1
        Browser.form2_navigate2(Work & "thread.html")
    End Sub

    <Fact>
    Public Sub Fetch_adds_the_posts_of_the_shown_page_to_the_log()
        Run(Sub()
                Prepare()
                Assert.EndsWith("[jk1](NHK)1300000000.jkl", Main.TextBox7.Text)
                Main.Button1.PerformClick()

                ' The two new chats land between the old ones in time order, and the third post,
                ' past the range, is not added.
                Assert.Equal(Chat(1300000100, "old1", "前のコメ") & vbCrLf &
                             Chat(1300000200, "AbCdEfGh0", "一つ目") & vbCrLf &
                             Chat(1300000500, "IjKlMnOp0", "二つ目") & vbCrLf &
                             Chat(1300000900, "old2", "後のコメ") & vbCrLf, Read(Log1, "UTF-8"))
                Assert.Equal(New Date(2011, 3, 13, 18, 0, 0), File.GetLastWriteTime(Log1))
                ' The njp_ backup holds the log as it was before the fetch: two lines.
                Assert.Equal(2, File.ReadAllLines(Work & "jk1\njp_1300000000.txt").Length)
                Assert.StartsWith("<channel=""jk1"" m_count=""4"" m_start=""1300000100"" m_end=""1300000900"">", Read(Jkl, "UTF-8"))
                ' The newest history row is row 0; cell 9 holds how many posts the action handled,
                ' and cell 10 names the action.
                Assert.Equal(Log1, Main.DataGridView1.Rows(0).Cells(0).Value)
                Assert.Equal("jk1\1300000000.txt", Main.DataGridView1.Rows(0).Cells(1).Value)
                Assert.Equal("実況スレ", Main.DataGridView1.Rows(0).Cells(3).Value)
                Assert.Equal("2", Main.DataGridView1.Rows(0).Cells(9).Value)
                Assert.Equal("追加", Main.DataGridView1.Rows(0).Cells(10).Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub Remove_takes_the_posts_of_the_shown_page_out_of_the_log()
        Run(Sub()
                Prepare()
                Main.Button1.PerformClick()
                ' Button3 removes the posts of the same page, so it has to follow the fetch that
                ' added them.
                Main.Button3.PerformClick()

                Assert.Equal(Chat(1300000100, "old1", "前のコメ") & vbCrLf & Chat(1300000900, "old2", "後のコメ") & vbCrLf, Read(Log1, "UTF-8"))
                Assert.StartsWith("<channel=""jk1"" m_count=""2"" m_start=""1300000100"" m_end=""1300000900"">", Read(Jkl, "UTF-8"))
                ' The remove adds its own row on top, counting two posts, and pushes the fetch row
                ' down to row 1.
                Assert.Equal("2", Main.DataGridView1.Rows(0).Cells(9).Value)
                Assert.Equal("削除", Main.DataGridView1.Rows(0).Cells(10).Value)
                Assert.Equal("追加", Main.DataGridView1.Rows(1).Cells(10).Value)

                ' A post whose ID has three characters or fewer is stored with its time as the ID,
                ' so a remove finds it again.
                Write(Work & "short.html", Page("実況スレ", {"16:10:00", "???", "一つ目"}))
                Browser.form2_navigate2(Work & "short.html")
                Main.Button1.PerformClick()
                Assert.Contains(Chat(1300000200, "1300000200", "一つ目"), Read(Log1, "UTF-8"))
                Main.Button3.PerformClick()
                Assert.Equal(2, File.ReadAllLines(Log1).Length)
            End Sub)
    End Sub

    <Fact>
    Public Sub Fetch_adds_nothing_when_the_first_post_is_in_the_log_already()
        Run(Sub()
                Prepare()
                Main.Button1.PerformClick()
                Dim rows As Integer = Main.DataGridView1.RowCount
                ' A second fetch of the same page finds its first post already in the log and
                ' stops, leaving four lines and no new row.
                Main.Button1.PerformClick()
                Assert.Equal(4, File.ReadAllLines(Log1).Length)
                Assert.Equal(rows, Main.DataGridView1.RowCount)
                Assert.Contains("このWEBページのコメントはすでに", Log())
            End Sub)
    End Sub
End Class

Public Class SourceTests
    <Fact>
    Public Sub Pattern_test_shows_source_markers_and_posts_of_any_date()
        Run(Sub()
                FetchTests.Prepare()
                ' Button2 shows the page source in TextBox1 and the parsed posts, with no time
                ' range, in TextBox3, and it leaves the log file at two lines.
                Main.Button2.PerformClick()
                Assert.Contains("<dl class=""thread"">", Main.TextBox1.Text)
                Assert.Contains("パターン[2ch]　中間テスト結果　○成功", Log())
                Assert.Contains("スレ開始位置=", Log())
                Assert.Contains("日時指定無しの結果を表示しています", Main.TextBox3.Text)
                Assert.Contains("(QrStUvWx0) 範囲外", Main.TextBox3.Text)
                Assert.Equal(2, File.ReadAllLines(FetchTests.Log1).Length)
            End Sub)
    End Sub

    <Fact>
    Public Sub Open_source_saves_temp_txt_and_opens_it()
        Run(Sub()
                FetchTests.Prepare()
                ' Mono's shell-execute opens no document, so the program says it could not open it.
                Dim message = Answer("OK")
                ' Answer is set up before the click because the message box is modal; the click
                ' returns only after the timer presses OK.
                Main.Button4.PerformClick()
                Assert.Equal(Get_IE_Source(), Read(Path.Combine(Folder, "temp.txt")))
                Assert.NotNull(message())
            End Sub)
    End Sub
End Class
