Imports System.Text.RegularExpressions

' The board servers' clock offsets, 記録閲覧, the shift estimate. The board servers'
' stand-in runs hayabusa.2ch.net 5 seconds behind this machine (tests/run).
Public Class ServerTimeTests
    Private Const Hayabusa As String = "http://hayabusa.2ch.net/"

    ''' <summary>
    ''' Reads the number after key and a comma in the shift list box; if the key is missing, the
    ''' group is empty and CInt throws.
    ''' </summary>
    Private Shared Function Offset(ByVal key As String) As Integer
        Return CInt(Regex.Match(Main.TextBox12.Text, Regex.Escape(key) & ",(-?\d+)").Groups(1).Value)
    End Function

    <Fact>
    Public Sub Start_and_refetch_write_each_boards_server_offset_into_the_shift_list()
        Run(Sub()
                ' The /livenhk/ value is set to 99 so the test can see Start replace it with a
                ' measured offset.
                Start("2chShift.txt", Read(Path.Combine(Folder, "2chShift_default.txt")).Replace("/livenhk/,0", "/livenhk/,99"))
                ' The measured offset is expected to be 5 to 6 seconds for this board's server and
                ' near 0 for /livebs/.
                Assert.InRange(Offset("/livenhk/"), 5, 6)
                Assert.InRange(Offset("/livebs/"), -1, 1)
                Main.TextBox12.Text = "/livetx/,0" & vbCrLf & "note" & vbCrLf
                ' Button14 remeasures /livetx/ and keeps the note line unchanged.
                Main.Button14.PerformClick()
                Assert.InRange(Offset("/livetx/"), 5, 6)
                Assert.Contains(vbCrLf & "note" & vbCrLf, Main.TextBox12.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub A_measured_offset_is_reused_for_600_seconds_or_3_when_forced()
        Run(Sub()
                Dim i As Integer = Get_Server_index(Hayabusa)
                ' An offset of 99 cached 100 seconds ago is returned as is with force 0, but force
                ' 1 measures again because 100 exceeds 3.
                server(i).byousa = 99
                server(i).Get_uTime = time2unix(Now) - 100
                Assert.Equal(99, get_server_byousa(Hayabusa & "livenhk/", 0))
                Assert.InRange(get_server_byousa(Hayabusa & "livenhk/", 1), 5, 6)
                server(i).byousa = 99
                server(i).Get_uTime = time2unix(Now) - 700
                Assert.InRange(get_server_byousa(Hayabusa, 0), 5, 6)
                Assert.Equal(0, get_server_byousa("hayabusa.2ch.net", 0))
            End Sub)
    End Sub

    <Fact>
    Public Sub Board_list_lookups_and_fetch_errors()
        Run(Sub()
                Dim menu As String = Check_Exist_URL("http://menu.2ch.net/bbsmenu.html", "Shift_JIS")
                ' F_get_url_from_key returns the board URL, or the key itself if the key is
                ' absent; F_get_url_from_key2 returns the server root, or an empty string.
                Assert.Equal(Hayabusa & "livenhk/", F_get_url_from_key(menu, "/livenhk/"))
                Assert.Equal("/nothere/", F_get_url_from_key(menu, "/nothere/"))
                Assert.Equal(Hayabusa, F_get_url_from_key2(menu, "/livenhk/"))
                Assert.Equal("", F_get_url_from_key2(menu, "/nothere/"))

                Assert.Equal("[Error:404]", Check_Exist_URL("http://menu.2ch.net/nothere.html"))
                Dim proxy = Net.WebRequest.DefaultWebProxy
                ' A proxy on port 1 of the loopback address refuses connections, which gives
                ' [Error:0] and an empty F_set_servertime result; Finally restores the default
                ' proxy.
                Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:1")
                Try
                    Assert.Equal("[Error:0]", Check_Exist_URL("http://menu.2ch.net/bbsmenu.html"))
                    Assert.Equal("", F_set_servertime("/livenhk/,0", 1))
                    Assert.Contains("2ちゃんねる板一覧取得に失敗しました", Log())
                Finally
                    Net.WebRequest.DefaultWebProxy = proxy
                End Try
            End Sub)
    End Sub

    Private Shared Sub Record(ParamArray lines As String())
        ' Each record line holds a time, a server URL and an offset in seconds.
        Write(Path.Combine(Folder, "timecheck.txt"), String.Join(vbCrLf, lines) & vbCrLf)
    End Sub

    <Fact>
    Public Sub Estimate_fills_the_time_shift_from_the_record_for_the_thread_shown_in_IE()
        Run(Sub()
                IeTests.InIeMode(Sub()
                                     FetchTests.Prepare()
                                     ' The records at 16:10:00 and 16:20:00 carry offsets 2 and 8;
                                     ' the estimate of 5 lies halfway between them, not at the
                                     ' list's 7.
                                     Record("2011/03/13 16:10:00," & Hayabusa & ",2", "2011/03/13 16:20:00," & Hayabusa & ",8")
                                     Write(Work & "livenhk\thread.html", "<html><title>NHK</title></html>")
                                     Main.TextBox12.Text = "/livenhk/,7"
                                     Main.CheckBox1.Checked = True
                                     ' The path holds /livenhk/, and that list key leads to the
                                     ' server the records name.
                                     IEappl.Navigate("file:///tmp/nj2p_test/livenhk/thread.html")
                                     Pump(1500)
                                     Assert.Equal("5", Main.TextBox13.Text)
                                     Main.CheckBox1.Checked = False
                                     Assert.Equal("", Main.TextBox13.Text)

                                     Dim message = Answer("OK")
                                     Main.Button15.PerformClick()
                                     Assert.NotNull(message())
                                 End Sub)
                File.Delete(Path.Combine(Folder, "timecheck.txt"))
            End Sub)
    End Sub

    <Fact>
    Public Sub Estimate_explains_each_case_it_cannot_interpolate()
        Run(Sub()
                FetchTests.Prepare()
                Main.TextBox12.Text = "/livenhk/,7" & vbCrLf & "/mylive/,0" & vbCrLf
                Dim estimate = Function(url As String) As String
                                   ' The URL is set directly instead of navigating IE, and the box
                                   ' is turned off and then on so that the estimate runs every
                                   ' time.
                                   IE_url = url
                                   log1 = ""
                                   Main.CheckBox1.Checked = False
                                   Main.CheckBox1.Checked = True
                                   Return Log()
                               End Function
                Try
                    ' Offsets of 1 then 8 are logged as a clock reset, and 1 is used.
                    Record("2011/03/13 16:10:00," & Hayabusa & ",1", "2011/03/13 16:20:00," & Hayabusa & ",8")
                    Assert.Contains("時計がリセットされたようです", estimate(Hayabusa & "livenhk/"))
                    Assert.Equal("1", Main.TextBox13.Text)
                    ' No list key occurs in this URL; /mylive/ is a key, but it matches no server.
                    Assert.Contains("リスト中のキーワードには", estimate("http://other/"))
                    Assert.Contains("キーワードに該当する２ちゃんねるサーバーが見つかりませんでした", estimate("http://x/mylive/"))

                    Record("2011/03/13 16:20:00," & Hayabusa & ",8")
                    Assert.Contains("指定時間を挟み込む近似時間データが見つかりませんでした。", estimate(Hayabusa & "livenhk/"))
                    ' Moving the range to the next two hours leaves the record outside it; Fresh
                    ' restores both bounds for later tests.
                    mtime_start = time2unix(Now) : mtime_end = mtime_start + 7200
                    Record("2011/03/13 16:20:00," & Hayabusa & ",8")
                    Assert.Contains("指定時間内の近似時間データが見つかりませんでした", estimate(Hayabusa & "livenhk/"))

                    ' Without timecheck.txt there is no data, and after Button5 clears the range
                    ' there is no time to estimate for.
                    File.Delete(Path.Combine(Folder, "timecheck.txt"))
                    Assert.Contains("2ch2NicoJKが作成したデータが見つかりませんでした。", estimate(Hayabusa & "livenhk/"))
                    Main.Button5.PerformClick()
                    Assert.Contains("日時指定がされていないので", estimate(Hayabusa & "livenhk/"))
                Finally
                    ' Removes the record file even when an assertion fails.
                    File.Delete(Path.Combine(Folder, "timecheck.txt"))
                End Try
            End Sub)
    End Sub
End Class
