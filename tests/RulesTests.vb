' The rules that fetching and removing posts rest on.
Public Class RulesTests

    <Fact>
    Public Sub Pattern_box_splits_into_blocks_each_starting_with_a_bracket_line()
        ' Text before the first bracket line is dropped, as are blank lines, and each block ends
        ' with a line break; text with no bracket line gives Nothing.
        Dim blocks As String() = F_get_pattern("note" & vbCrLf & "[a]" & vbCrLf & vbCrLf & "RES{x}" & vbCrLf & "[b]" & vbCrLf & "SURE{y}")
        Assert.Equal({"[a]" & vbCrLf & "RES{x}" & vbCrLf, "[b]" & vbCrLf & "SURE{y}" & vbCrLf}, blocks)
        Assert.Null(F_get_pattern("RES{x}" & vbCrLf))
    End Sub

    <Fact>
    Public Sub Fetch_takes_the_first_pattern_that_yields_posts()
        Run(Sub()
                FetchTests.Prepare()
                ' The RES markers of the [none] block never occur in the page, so that block
                ' yields no posts and the default pattern after it is tried.
                Main.TextBox2.Text = "[none]" & vbCrLf & "RES{<nothere>}{</nothere>}" & vbCrLf & "DATE{a}{b}" & vbCrLf & "ID{a}{b}" & vbCrLf & "COMMENT{a}{b}" & vbCrLf &
                                     Read(Path.Combine(Folder, "pattern_default.txt"))
                Main.Button1.PerformClick()
                Assert.Contains("パターン[none]ではレスが認識できませんでした", Log())
                Assert.Equal(4, File.ReadAllLines(FetchTests.Log1).Length)
            End Sub)
    End Sub

    <Fact>
    Public Sub Line_mode_takes_each_line_as_a_post_with_numbered_field_separators()
        Run(Sub()
                FetchTests.Prepare()
                ' Button5 clears the date range, as the estimate test shows, so no post here is
                ' cut by time.
                Main.Button5.PerformClick()
                Dim html As String = "head" & vbCrLf & "2011/03/13 16:10:00,IDaaaa,hello" & vbCrLf & "2011/03/13 16:11:00,IDbbbb,world" & vbCrLf
                ' SURE{%CR%} makes each line a post, and the second RES argument numbers the
                ' commas ",1" and ",2", so DATE, ID and COMMENT cut between those marks, as the
                ' logged line shows.
                Dim pattern As String = "[csv]" & vbCrLf & "SURE{%CR%}" & vbCrLf & "RES{%CR%}{,}" & vbCrLf & "DATE{<RES>}{,1}" & vbCrLf & "ID{,1}{,2}" & vbCrLf & "COMMENT{,2}{</RES>}" & vbCrLf
                Dim posts As resustructure() = F_convert_res(html, pattern)
                Assert.Equal(2, posts.Length)
                Assert.Equal(FetchTests.Chat(1300000200, "IDaaaa", "hello"), posts(0).xml)
                ' 16:11:00 is 60 seconds after 16:10:00, so 1300000200 + 60 gives 1300000260.
                Assert.Equal(FetchTests.Chat(1300000260, "IDbbbb", "world"), posts(1).xml)
                Assert.Contains("【区切り処理後】<RES>2011/03/13 16:10:00,1IDaaaa,2hello</RES>", Log())

                ' With a third argument of 1, line mode is refused and the refusal is logged.
                F_convert_res("a" & vbCrLf & "b", pattern, 1)
                Assert.Contains("csv形式のパターン解析テストには対応しておりません。", Log())
            End Sub)
    End Sub

    <Fact>
    Public Sub Post_text_is_cleaned_or_dropped()
        ' Tags are stripped, a <br> and the spaces around it become one space, and the ends are
        ' trimmed; a link, four <br> breaks or a text one character longer than
        ' max_1message_length empties the post.
        Assert.Equal("hello world", trim_res("  <b>x</b>hello <br>  world  "))
        Assert.Equal("", trim_res("see http://example/"))
        Assert.Equal("", trim_res("a<br>b<br>c<br>d<br>e"))
        Assert.Equal("", trim_res(New String("x"c, max_1message_length + 1)))
        ' With 1 as the second argument, a line break is kept as the &#13;&#10; entity.
        Assert.Equal("two&#13;&#10;lines", trim_res("two" & vbLf & "lines", 1))
        ' resu_seikei drops a leading >>12 anchor up to <BR>, or text up to "</A> <BR>", and
        ' empties a post that ends in an anchor.
        Assert.Equal("reply text", resu_seikei(">>12<BR>reply text"))
        Assert.Equal("after", resu_seikei("x</A> <BR> after"))
        Assert.Equal("", resu_seikei("text >>12"))
    End Sub

    <Fact>
    Public Sub Date_range_margins_and_time_shift_apply_to_the_posts_taken()
        Run(Sub()
                FetchTests.Prepare()
                Main.TextBox9.Text = "2011/03/13 16:10:00"
                ' The range starts at 1300000200; the second post, 300 seconds later, falls
                ' outside a value of 299, and the -3 shift turns the first post into 1300000197.
                Main.TextBox10.Text = "299"
                Main.TextBox13.Text = "-3"
                Main.Button1.PerformClick()
                Assert.Contains(FetchTests.Chat(1300000197, "AbCdEfGh0", "一つ目"), Read(FetchTests.Log1, "UTF-8"))
                Assert.DoesNotContain("二つ目", Read(FetchTests.Log1, "UTF-8"))
                Assert.Contains("指定時間外のコメントを検出しました", Log())
                Assert.Equal("-3", Main.DataGridView1.Rows(0).Cells(11).Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub Shift_list_first_fragment_in_the_url_wins()
        ' The first fragment found in the URL decides, even when its value is not a number (giving
        ' 0), so /livenhk/,7 is never reached; /live also matches /liveetv/.
        n2shift_text = "bad line" & vbCrLf & "/livenhk/,x" & vbCrLf & "/live,-15" & vbCrLf & "/livenhk/,7"
        Assert.Equal(0, F_get_n2shift_s("http://h/livenhk/1"))
        Assert.Equal(-15, F_get_n2shift_s("http://h/liveetv/1"))
        Assert.Equal(0, F_get_n2shift_s("http://h/news/1"))
    End Sub

    <Fact>
    Public Sub Xml_log_round_trips_through_one_chat_per_line()
        ' The tab before <packet> and the two-space indents have to come back exactly, since the
        ' round trip compares whole strings.
        Dim xml As String = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & vbTab & "<packet>" & vbCrLf &
            "  <chat date=""1"">two" & vbCrLf & "lines</chat>" & vbCrLf & "  <chat date=""2"">one</chat>" & vbCrLf & "</packet>" & vbCrLf
        Dim txt As String = F_xml2txt_b(xml)
        ' Indents are removed, each chat sits on one line, and a line break inside a chat becomes
        ' &#13;&#10;.
        Assert.Equal("<chat date=""1"">two&#13;&#10;lines</chat>" & vbCrLf & "<chat date=""2"">one</chat>" & vbCrLf, txt)
        Assert.Equal(xml, F_txt2xml_b(txt))
    End Sub

    <Fact>
    Public Sub Fetch_into_an_xml_log_keeps_it_xml()
        Run(Sub()
                FetchTests.Prepare()
                Dim log As String = Work & "log.xml"
                Write(log, F_txt2xml_b(FetchTests.Chat(1300000100, "old1", "前") & vbCrLf & FetchTests.Chat(1300000300, "old2", "後") & vbCrLf), "UTF-8")
                Main.TextBox6.Text = log
                ' An xml log takes no jkl, so the jkl box is disabled.
                Assert.False(Main.TextBox7.Enabled)
                Main.Button1.PerformClick()
                Assert.Equal(F_txt2xml_b(FetchTests.Chat(1300000100, "old1", "前") & vbCrLf &
                                         FetchTests.Chat(1300000200, "AbCdEfGh0", "一つ目") & vbCrLf &
                                         FetchTests.Chat(1300000300, "old2", "後") & vbCrLf), Read(log, "UTF-8"))
                Assert.True(File.Exists(Work & "njp_log.xml"))
            End Sub)
    End Sub

    <Fact>
    Public Sub Without_a_log_fetch_makes_one_named_by_the_first_post_time()
        Run(Sub()
                FetchTests.Prepare()
                ' With no log named, the fetch writes a new one in the program folder, named by
                ' the first post's unix time and holding two of the three posts.
                Main.TextBox6.Text = ""
                Dim made As String = Path.Combine(Folder, "1300000200.txt")
                File.Delete(made)
                Main.Button1.PerformClick()
                Assert.Equal(2, File.ReadAllLines(made).Length)
                ' The first byte is not 0xEF, so the file has no UTF-8 byte order mark.
                Assert.NotEqual(&HEF, File.ReadAllBytes(made)(0))
                File.Delete(made)
            End Sub)
    End Sub

    <Fact>
    Public Sub Backup_name_and_move()
        ' The backup name puts njp_ before the file name and keeps the folder.
        Assert.Equal("\a\njp_b.xml", F_make_njp_filename("\a\b.xml"))
        Assert.Equal("njp_b.xml", F_make_njp_filename("b.xml"))
        Run(Sub()
                Fresh()
                Write(Work & "m.txt", "x")
                ' Moving a file onto itself returns 0, a real move returns 1, and moving the now
                ' missing m.txt returns 0 and logs the failure.
                Assert.Equal(0, F_move_file(Work & "m.txt", Work & "m.txt", 0))
                Assert.Equal(1, F_move_file(Work & "m.txt", Work & "n.txt", 0))
                Assert.Equal(0, F_move_file(Work & "m.txt", Work & "o.txt", 0))
                Assert.Contains("m.txt から o.txt への名前変更に失敗しました。", Log())
                Assert.True(File.Exists(Work & "n.txt"))
            End Sub)
    End Sub

    <Fact>
    Public Sub History_grid_cells_keep_commas_line_breaks_and_percents_across_save_and_load()
        Run(Sub()
                Start()
                Main.DataGridView1.Rows.Add(1)
                ' A comma, a literal %2C and a CRLF must all survive the saved file; a cell that
                ' was never set loads as an empty string.
                F_set_grid(3, 0, "a,b%2C" & vbCrLf & "c")
                F_SAVE_DataGridView1()
                Main.DataGridView1.Rows.Clear()
                F_LOAD_DataGridView1()
                Assert.Equal("a,b%2C" & vbCrLf & "c", Main.DataGridView1.Rows(0).Cells(3).Value)
                Assert.Equal("", Main.DataGridView1.Rows(0).Cells(4).Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub Settings_lines_are_trimmed_and_comments_dropped()
        Run(Sub()
                Try
                    ' A leading tab, a full-width space before = and a trailing "; comment" are
                    ' all accepted.
                    WithSettings(Function(s) vbTab & "max_1message_length　= 200 ; comment" & vbCrLf & "allow_br=0" & vbCrLf & "colorset = {red, blue}" & vbCrLf,
                                 Sub()
                                     Assert.Equal(3, read_ini())
                                     Assert.Equal(200, max_1message_length)
                                     Assert.Equal({"red", "blue"}, colorset)
                                     set_parameter()
                                     Assert.Equal(3, allow_br)
                                 End Sub)
                Finally
                    ' This runs after WithSettings has put the real ini back, reloading its values
                    ' for later tests.
                    read_ini()
                End Try
            End Sub)
    End Sub
End Class
