''' <summary>
''' Pulls the current page's HTML from the browser, cuts posts out of it with user-written marker
''' patterns, and adds them to or removes them from a saved comment file as one &lt;chat&gt; line
''' per post. F_get_sure_data drives the run: F_get_pattern splits the pattern box into blocks, and
''' F_convert_res tries them in turn, reading each KEY{start}{end} line through F_get_order_parts.
''' For every post, F_convert_res calls F_get_res_parts, which cleans each field with trim_res and
''' resu_seikei and builds the chat line. The saved file is converted between its XML wrapper and
''' one-chat-per-line text by F_xml2txt_b and F_txt2xml_b, then the header of a jkl file is
''' refreshed and a grid row is filled. The steps share jikangai, the shift n2shift_s, the
''' mtime_start/mtime_end window that test mode widens and restores, and several form text boxes.
''' </summary>
Module モジュール_コメント取得
    ''' <summary>
    ''' One post. mtime is the seconds value checked against the mtime_start/mtime_end window, dtime
    ''' the parsed time, user_id the cleaned ID and xml the finished &lt;chat&gt; line; records
    ''' loaded from a file carry only mtime and xml.
    ''' </summary>
    Public Structure resustructure
        Implements System.IComparable
        Dim message As String
        Dim mtime As Integer
        Dim dtime As DateTime
        Dim user_id As String
        Dim xml As String
        ''' <summary>
        ''' Orders records by mtime alone, which is what Array.Sort in F_get_sure_data relies on; a
        ''' record with mtime 0 (a loaded blank or undated line) sorts ahead of every positive
        ''' mtime.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return Me.mtime.CompareTo(DirectCast(obj, resustructure).mtime)
        End Function

        ' 必要に応じてXMLで比較した場合にもオーバーライド
        Public Overrides Function Equals(ByVal obj As System.Object) As Boolean
            ' Equals takes a string, not another record: Array.IndexOf(records, line) in
            ' F_get_sure_data compares each element through this override, matching when xml
            ' equals that line. An empty or Nothing string never matches, so blank lines cannot be
            ' found.
            Dim s As String = CType(obj, String)
            If s = "" Then
                ' 空文字列（＝要素無し）なら、false返却
                Return False
            End If

            If Me.xml = s Then
                Return True
            End If

            Return False
        End Function

    End Structure

    ''' <summary>
    ''' Reset to 0 before each post loop in F_convert_res and set to 1 by F_get_res_parts at the
    ''' first post outside the time window; while it is 1 the out-of-window log is not repeated and
    ''' neither failure counter in that loop can abort it.
    ''' </summary>
    Dim jikangai As Integer = 0

    ''' <summary>
    ''' operation 1 adds this page's posts to filepath &amp; filename, and operation 2 removes them;
    ''' with no filename, an add creates a new file named after the first post's mtime. The shift
    ''' n2shift_s must be set before F_convert_res runs, because F_get_res_parts writes it into
    ''' every chat line's date.
    ''' </summary>
    Sub F_get_sure_data(ByVal operation As Integer, Optional ByVal filename As String = "")
        Dim res_1() As resustructure = Nothing
        Dim jklbuf() As resustructure = Nothing
        Dim data_backup() As resustructure = Nothing
        Dim i As Integer
        Dim cnt As Integer
        Dim html As String = ""
        Dim write_num As Integer = 0
        'ブラウザから内容を取得する
        For i = 0 To 3 Step 1
            ' Up to four reads are made, and "-1" counts as a failed read followed by a one-second
            ' wait. A browser that never answers leaves "-1", which is too short to parse and ends
            ' in the [A] log message.
            html = Get_IE_Source()
            If html <> "-1" Then
                Exit For
            End If
            Threading.Thread.Sleep(1000)
        Next
        ' form2_browser_on picks the source: 0 reads IEappl, any other value Form2.AxWebBrowser1.
        ' The same switch recurs for the shift lookup and for the grid row.
        If form2_browser_on = 0 Then
            log1write("【URL】" & IEappl.LocationURL)
            log1write("【ページ名】" & IEappl.LocationName)
        Else
            log1write("【URL】" & Form2.AxWebBrowser1.LocationURL)
            log1write("【ページ名】" & Form2.AxWebBrowser1.LocationName)
        End If

        ' The raw source is shown in TextBox1 as it is, even when it is the failure marker "-1".
        Form1.TextBox1.Text = html

        '共通変数の2ちゃんレスシフトをクリア
        n2shift_s = 0
        ' A number typed in the settings (n2shift_str) takes precedence over the per-site list.
        ' Val turns "30" into 30 and non-numeric text into 0, which means no shift.
        Dim get_url As String
        '設定ボックスに記述があれば優先的に適用
        If n2shift_str.Length > 0 Then
            n2shift_s = Val(n2shift_str)
            log1write(" ２ちゃんレスを" & n2shift_s.ToString & "秒（フォーム上指定）シフトするようセットしました")
        Else
            '取得しているURLからレスシフトのための時間差を取得する
            get_url = ""
            If form2_browser_on = 0 Then
                get_url = IEappl.LocationURL
            Else
                get_url = Form2.AxWebBrowser1.LocationURL
            End If
            ' Only a non-empty URL is looked up; F_get_n2shift_s returns 0 when no list key occurs
            ' in it, and a 0 result is not logged.
            If get_url.Length > 0 Then
                n2shift_s = F_get_n2shift_s(get_url)
                If n2shift_s <> 0 Then
                    log1write(" ２ちゃんレスを" & n2shift_s.ToString & "秒（リスト指定）シフトするようセットしました")
                End If
            End If
        End If

        If html IsNot Nothing Then
            ' Sources of ten characters or fewer, including "-1", are treated as having no HTML.
            If html.Length > 10 Then
                Dim txt_res_entered As String = Form1.TextBox2.Text
                ' Each block from TextBox2 is one pattern beginning with its [name] line. The
                ' first block whose F_convert_res result is not Nothing wins, and later blocks are
                ' not tried. Because html is passed ByRef, a %CR% block rewrites the string that
                ' the next block sees.
                Dim reslst() As String = F_get_pattern(txt_res_entered)
                If reslst IsNot Nothing Then
                    For cnt = 0 To reslst.Length - 1
                        res_1 = F_convert_res(html, reslst(cnt))
                        If res_1 IsNot Nothing Then
                            Exit For
                        End If
                    Next
                Else
                    log1write("解析パターンが見つかりません")
                    Exit Sub
                End If

                data_backup = jklbuf
                If res_1 IsNot Nothing Then
                    Dim txtres() As String = Nothing
                    ' With a filename, the existing file is loaded first so that an add merges
                    ' into it and a remove can find its lines.
                    If filename.Length > 0 Then
                        Dim str As String = file2str(filepath & filename, "UTF-8")
                        ' The storage format follows the name in txtfilefullpath, not filename.
                        ' When .xml occurs after its first character, the file holds the XML
                        ' wrapper, which F_xml2txt_b reduces to one chat per line.
                        If filepath2filename(txtfilefullpath).IndexOf(".xml") > 0 Then
                            'xml保存の場合
                            str = F_xml2txt_b(str)
                        End If
                        ' Split yields at least one element, an empty string for an empty file, so
                        ' jklbuf always becomes an array here once a filename was given.
                        txtres = Split(str, vbCrLf)
                        If txtres IsNot Nothing Then
                            ' There is one record per line. A line without date=" after its first
                            ' character keeps mtime 0 and xml Nothing; Array.Sort puts such
                            ' records first, and the writer skips them.
                            ReDim Preserve jklbuf(txtres.Length - 1)
                            For cnt = 0 To txtres.Length - 1
                                If txtres(cnt).IndexOf("date=""") > 0 Then
                                    ' mtime is read back from the date attribute, i.e. the stored
                                    ' value, which already includes whatever n2shift_s was in
                                    ' force when the line was written.
                                    jklbuf(cnt).mtime = Val(Instr_pickup(txtres(cnt), "date=""", """", 0, 2147400000))
                                    jklbuf(cnt).xml = txtres(cnt)
                                End If
                            Next
                        End If
                    End If
                    ' Taken after loading. An add and the new-file case below put a different
                    ' array into jklbuf, and the write step writes only when jklbuf's reference
                    ' differs from this one; contents are not compared.
                    data_backup = jklbuf

                    If jklbuf IsNot Nothing Then
                        ' Whether the page is already stored is judged by the chat line of its
                        ' first post alone; if that line is found, nothing from the page is added.
                        If operation = 1 Then
                            '追加
                            '特定ＷＥＢページに存在する新規コメントの場合
                            If Array.IndexOf(jklbuf, res_1(0).xml) < 0 Then
                                log1write(filename & "上のデータにこのWEBページ上のコメントを追加します")
                                ' The array grows by res_1.Length and res_1 fills the new tail.
                                ' For example, 40 stored records and 15 new ones give 55, with the
                                ' new ones at indexes 40 to 54; sorting by mtime then interleaves
                                ' them with the stored lines.
                                ReDim Preserve jklbuf(jklbuf.Length + res_1.Length - 1)
                                Array.Copy(res_1, 0, jklbuf, jklbuf.Length - res_1.Length, res_1.Length)
                                Array.Sort(jklbuf)
                                log1write(filename & "上のデータにこのWEBページ上のコメント " & res_1.Length & "件を追加しました")
                                write_num = res_1.Length
                            Else
                                log1write("このWEBページのコメントはすでに" & filename & "上に存在しています")
                            End If
                        ElseIf operation = 2 Then
                            '削除
                            log1write(filename & "上のデータからこのWEBページ上のコメントを削除します")
                            Dim removedate_all As String = ""
                            Dim myrmv As Integer = 0
                            Dim rmv As Integer
                            ' Each of the page's posts is looked up by its whole chat line, and
                            ' one equal record is removed per post, so a post stored twice loses
                            ' one copy. myrmv counts the hits and becomes write_num for the grid.
                            For cnt = 0 To res_1.Length - 1
                                rmv = Array.IndexOf(jklbuf, res_1(cnt).xml)
                                If rmv >= 0 Then
                                    resuall_ArrayRemove(jklbuf, rmv)
                                    myrmv = myrmv + 1
                                End If
                            Next
                            log1write(filename & "上のデータからこのWEBページ上のコメント " & myrmv & "件を削除しました")
                            write_num = myrmv
                        End If
                    Else
                        ' Reached only when no filename was given, since a loaded file always
                        ' yields an array. An add then takes the page's posts as the whole
                        ' content; a remove has nothing to act on and leaves jklbuf Nothing.
                        If operation = 1 Then
                            '新規のコメントの場合
                            ReDim Preserve jklbuf(0)
                            jklbuf = res_1
                        End If
                    End If
                Else
                    log1write("このWEBページからはコメントが取得出来ませんでした")
                End If

                'WEBページ上のコメントをファイルに追加（書き込み）する
                'json,txt,xml全て同じ日付にする（json）
                Dim filedates() As DateTime
                ' filedates(1) is the timestamp put back after writing. An existing file keeps its
                ' own; a new one gets mtime_end plus the same 32400 seconds that F_get_res_parts
                ' subtracts when it builds mtime.
                If file_exist(filepath & filename) = 1 Then
                    filedates = F_get_filedate(filepath & filename)
                Else
                    ReDim Preserve filedates(2)
                    filedates(0) = unix2time(mtime_end + 32400)
                    filedates(1) = unix2time(mtime_end + 32400)
                    filedates(2) = unix2time(mtime_end + 32400)
                End If

                Dim str2txtfile As String = ""
                ' jklbuf is Nothing only when no file was loaded and no posts were taken in, so
                ' there is nothing to write.
                If jklbuf IsNot Nothing Then
                    ' This is a reference test. It is true after an add that built a new array or
                    ' after the new-file case; an add of an already stored page leaves jklbuf as
                    ' loaded and logs that nothing changed.
                    If data_backup IsNot jklbuf Then
                        If filename.Length = 0 Then
                            cnt = 0
                            ' A new file is named after the first record with a positive mtime,
                            ' e.g. 1500000000 gives 1500000000.txt. Records from F_convert_res
                            ' always have a positive mtime, so the first record supplies the name.
                            While filename.Length = 0
                                If jklbuf(cnt).mtime > 0 Then
                                    filename = jklbuf(cnt).mtime.ToString & ".txt"
                                End If
                                cnt = cnt + 1
                            End While
                        End If

                        F_set_ppath4program()
                        ' If nothing exists yet at the path F_make_njp_filename derives, the
                        ' current file is moved there before this path is rewritten below; a file
                        ' already there is left alone.
                        Dim fullpath_withnjppath As String = F_make_njp_filename(filepath & filename)
                        If file_exist(fullpath_withnjppath) = 0 Then
                            F_move_file(filepath & filename, fullpath_withnjppath, 0)
                        End If
                        ' The whole file is rebuilt from jklbuf in array order, one chat line per
                        ' line. Records whose xml is Nothing or at most two characters long, such
                        ' as loaded blank or undated lines, are dropped, so such lines disappear
                        ' on save.
                        For cnt = 0 To jklbuf.Length - 1
                            If jklbuf(cnt).xml IsNot Nothing Then
                                If jklbuf(cnt).xml.Length > 2 Then
                                    str2txtfile = str2txtfile & jklbuf(cnt).xml & vbCrLf
                                End If
                            End If
                        Next
                        ' The same txtfilefullpath test as on loading decides whether the text is
                        ' wrapped back into XML.
                        If filepath2filename(txtfilefullpath).IndexOf(".xml") > 0 Then
                            'xml保存の場合
                            str2txtfile = F_txt2xml_b(str2txtfile)
                        End If

                        ' The saved timestamp is put back and a grid row is added only when
                        ' str2file returns 1; the row's count is write_num, the number of records
                        ' added or removed.
                        If str2file(filepath & filename, str2txtfile, "UTF-8") = 1 Then
                            F_modify_filedate(filepath & filename, filedates(1))
                            F_write_data2datagridview(operation, write_num)

                        End If
                    Else
                        log1write(filename & "に変化がありません")
                    End If
                Else
                    log1write("書き込むコメントがありません")
                End If

                'WEBページ上のコメントをjklファイルに追加（書き込み）する
                Dim jklfilevbuf As String = jklfilefullpath
                Dim jkldir As String = ""
                Dim filedatesX() As DateTime
                ' The same timestamp rule as for the comment file applies.
                If file_exist(jklfilefullpath) = 1 Then
                    filedatesX = F_get_filedate(jklfilefullpath)
                Else
                    ReDim Preserve filedatesX(2)
                    filedatesX(0) = unix2time(mtime_end + 32400)
                    filedatesX(1) = unix2time(mtime_end + 32400)
                    filedatesX(2) = unix2time(mtime_end + 32400)
                End If
                ' This step is skipped when no jkl path is set or there are no records.
                If jklfilevbuf.Length > 0 And jklbuf IsNot Nothing Then
                    Dim str2jklfile As String = file2str(jkldir & jklfilevbuf, "UTF-8")
                    ' The four header values come from the file's existing channel tag; for
                    ' example, channel="jk5" gives jklnum 5. If any value is missing or not
                    ' positive, the tag and the file are left untouched.
                    Dim jklnum As String = Val(Instr_pickup(str2jklfile, "channel=""jk", """", 0, 2147400000))
                    Dim mcount As String = Val(Instr_pickup(str2jklfile, "m_count=""", """", 0, 2147400000))
                    Dim mstart As String = Val(Instr_pickup(str2jklfile, "m_start=""", """", 0, 2147400000))
                    Dim mend As String = Val(Instr_pickup(str2jklfile, "m_end=""", """", 0, 2147400000))
                    Dim txt As String = ""
                    If jklnum > 0 And mcount > 0 And mstart > 0 And mend > 0 Then

                        ' mcount counts the records with a positive mtime; the lines without a date
                        ' (such as the empty one after the file's last line break) are no comments.
                        ' If none is positive, mcount is 0 and the header is not rewritten.
                        mcount = Array.FindAll(jklbuf, Function(r) r.mtime > 0).Length
                        ' mstart is the first positive mtime in array order and mend the last.
                        ' After an add the array is sorted, so these are the smallest and largest;
                        ' after a remove, the file's own order decides.
                        Dim cnts As Integer
                        For cnts = 0 To jklbuf.Length - 1
                            If jklbuf(cnts).mtime > 0 Then
                                mstart = jklbuf(cnts).mtime
                                Exit For
                            End If
                        Next
                        For cnts = jklbuf.Length - 1 To 0 Step -1
                            If jklbuf(cnts).mtime > 0 Then
                                mend = jklbuf(cnts).mtime
                                Exit For
                            End If
                        Next

                        If mcount > 0 And mstart > 0 And mend > 0 Then
                            ' For example, jklnum 5 and 120 dated records from 1000 to 5000 give
                            ' <channel="jk5" m_count="120" m_start="1000" m_end="5000">.
                            txt = "<channel=""jk" & jklnum.ToString & """ m_count=""" & mcount.ToString & """ m_start=""" & mstart.ToString & """ m_end=""" & mend.ToString & """>"
                            ' The old tag is cut from its start through the first > after it. The
                            ' new tag always goes to the very front of the file, even when the old
                            ' one sat after other text.
                            Dim chapos As Integer = str2jklfile.IndexOf("<channel=""jk")
                            Dim posidx As Integer = str2jklfile.IndexOf(">", chapos)
                            If chapos = 0 Then
                                str2jklfile = str2jklfile.Substring(posidx + 1)
                            ElseIf chapos > 0 Then
                                str2jklfile = str2jklfile.Substring(0, chapos) & str2jklfile.Substring(posidx + 1)
                            End If
                            str2jklfile = txt & str2jklfile
                            ' As with the comment file, the timestamp is restored only after a
                            ' successful write.
                            If str2file(jkldir & jklfilevbuf, str2jklfile, "UTF-8") = 1 Then
                                F_modify_filedate(jkldir & jklfilevbuf, filedatesX(1))
                                log1write("jklファイルへコメント情報を書き出しました。")
                            Else
                                log1write("jklファイルへのコメント情報書き出しに失敗しました。")
                            End If
                        End If
                    End If
                End If
            Else
                log1write("ブラウザからHTMLソースを取得できませんでした[A]")
            End If
        Else
            log1write("ブラウザからHTMLソースを取得できませんでした[B]")
        End If
    End Sub

    ''' <summary>
    ''' Fills row 0 of the grid, after calling F_Grid_1gyoushita, with the path, the
    ''' folder-qualified name, the page URL and title, five settings boxes, the count, the action
    ''' word and the shift. Any exception silently abandons the rest of the row.
    ''' </summary>
    Sub F_write_data2datagridview(ByVal AorD As Integer, ByVal cnt As Integer)
        F_Grid_1gyoushita()
        Dim txtcell As String
        Try
            F_set_grid(0, 0, Form1.TextBox6.Text, Nothing, Nothing, 0)

            ' Column 1 shows the file name preceded by the last segment of its folder string; for
            ' example, a folder string ending in \logs and a.txt give logs\a.txt. A folder string
            ' without a backslash leaves just the name.
            Dim fullpath As String = Form1.TextBox6.Text
            txtcell = filepath2filename(fullpath)
            Dim folder As String = filepath2path(fullpath, "")
            If folder.LastIndexOf("\") >= 0 Then
                Try
                    txtcell = folder.Substring(folder.LastIndexOf("\") + 1) & "\" & txtcell
                Catch ex As Exception

                End Try
            End If

            F_set_grid(1, 0, txtcell, Nothing, Nothing, 0)
            If form2_browser_on = 0 Then
                F_set_grid(2, 0, IEappl.LocationURL, Nothing, Nothing, 0)
                F_set_grid(3, 0, IEappl.LocationName, Nothing, Nothing, 0)
            Else
                F_set_grid(2, 0, Form2.AxWebBrowser1.LocationURL, Nothing, Nothing, 0)
                F_set_grid(3, 0, Form2.AxWebBrowser1.LocationName, Nothing, Nothing, 0)
            End If
            F_set_grid(4, 0, Form1.TextBox7.Text, Nothing, Nothing, 0)
            F_set_grid(5, 0, Form1.TextBox8.Text, Nothing, Nothing, 0)
            F_set_grid(6, 0, Form1.TextBox9.Text, Nothing, Nothing, 0)
            F_set_grid(7, 0, Form1.TextBox5.Text, Nothing, Nothing, 0)
            F_set_grid(8, 0, Form1.TextBox10.Text, Nothing, Nothing, 0)
            ' Column 9 holds the caller's count and column 10 the action word; column 10 stays
            ' unset for any operation other than 1 or 2. Column 11 holds the shift in seconds that
            ' was written into the dates.
            F_set_grid(9, 0, cnt.ToString, Nothing, Nothing, 0)
            Select Case AorD
                Case 1
                    F_set_grid(10, 0, "追加", Nothing, Nothing, 0)
                Case 2
                    F_set_grid(10, 0, "削除", Nothing, Nothing, 0)
            End Select
            F_set_grid(11, 0, n2shift_s.ToString, Nothing, Nothing, 0)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns a saved XML file into one chat line per text line. The break after each &lt;/chat&gt;
    ''' is hidden behind a marker while every other CRLF, such as a break inside a message, is
    ''' encoded (&amp;#10; for jkcg 1, otherwise &amp;#13;&amp;#10;); the marker then becomes a real
    ''' break again.
    ''' </summary>
    Function F_xml2txt_b(ByVal s As String, Optional ByVal jkcg As Integer = 0) As String
        If s IsNot Nothing Then
            If s.Length > 0 Then
                s = s.Replace("</chat>" & vbCrLf, "</chat>][-[")
                If jkcg = 1 Then
                    s = s.Replace(vbCrLf, "&#10;")
                Else
                    s = s.Replace(vbCrLf, "&#13;&#10;")
                End If
                s = s.Replace("</chat>][-[", "</chat>" & vbCrLf)
                ' Indentation before <chat is removed one space per pass until none is left.
                While s.IndexOf(" <chat") >= 0
                    s = s.Replace(" <chat", "<chat")
                End While
                ' Everything before the first <chat and from the last </packet> on is cut. Traced:
                ' declaration, CRLF, tab, <packet>, CRLF, two spaces, <chat …>hi</chat>, CRLF,
                ' </packet>, CRLF ends as <chat …>hi</chat> and CRLF, because the breaks in the
                ' prefix were encoded and cut away with it.
                Dim chapos As Integer = s.IndexOf("<chat")
                If chapos >= 0 Then
                    s = s.Substring(chapos)
                End If
                chapos = s.LastIndexOf("</packet>")
                If chapos >= 0 Then
                    s = s.Substring(0, chapos)
                End If

            End If
        End If
        Return s
    End Function
    ''' <summary>
    ''' Reverses F_xml2txt_b with jkcg 0: encoded breaks inside messages become real CRLFs, each
    ''' chat gets two leading spaces, and the text is wrapped in a declaration and a tab-indented
    ''' &lt;packet&gt;. Breaks written as &amp;#13;&amp;#10; come back unchanged when the result is
    ''' read again, because F_xml2txt_b re-encodes them.
    ''' </summary>
    Function F_txt2xml_b(ByVal s As String) As String
        If s IsNot Nothing Then
            ' An empty string is returned unwrapped, so an empty record set yields an empty file
            ' rather than an empty packet.
            If s.Length > 0 Then
                ' The two-entity form goes first; otherwise replacing &#10; would leave a stray
                ' &#13; before each break.
                s = s.Replace("&#13;&#10;", vbCrLf)
                s = s.Replace("&#10;", vbCrLf)
                s = s.Replace("<chat", "  <chat")
                s = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & _
                        vbTab & "<packet>" & vbCrLf & s
                s = s & "</packet>" & vbCrLf
            End If
        End If
        Return s
    End Function

    ''' <summary>
    ''' Splits the pattern text into blocks. Each block starts at a line whose first character is [
    ''' and collects the non-empty lines after it, with a CRLF appended to each. Lines before the
    ''' first [ line are ignored, and Nothing is returned when there is no such line. For example,
    ''' x, [A], SURE{a}, blank, [B], RES{b} gives "[A]"+CRLF+"SURE{a}"+CRLF and
    ''' "[B]"+CRLF+"RES{b}"+CRLF.
    ''' </summary>
    Function F_get_pattern(ByVal pattern_txt As String)
        Dim what_num As Integer
        Dim res_1() As String = Nothing
        Dim s() As String = Split(pattern_txt, vbCrLf)
        what_num = -1
        Dim orderwriten As Integer = 0
        If s IsNot Nothing Then
            For i As Integer = 0 To s.Length - 1 Step 1
                If s(i).Length > 0 Then
                    If s(i).Substring(0, 1) = "[" Then
                        what_num = what_num + 1
                        ReDim Preserve res_1(what_num)
                        res_1(what_num) = res_1(what_num) & s(i) & vbCrLf
                        orderwriten = 1
                    ElseIf orderwriten = 1 Then
                        res_1(what_num) = res_1(what_num) & s(i) & vbCrLf
                    End If
                End If
            Next
        End If

        Return res_1
    End Function

    ''' <summary>
    ''' Applies one pattern block to the page and returns the posts found, or Nothing when none was
    ''' kept or a failure counter aborted. SURE markers bound the thread, RES markers each post, and
    ''' DATE, ID and COMMENT markers the fields inside a post. With test 1 it also logs a
    ''' marker-position check and ignores the time window; up to 100 results are shown in TextBox3.
    ''' </summary>
    Function F_convert_res(ByRef html As String, ByVal pat As String, Optional ByVal test As Integer = 0)
        Dim i As Integer
        Dim j As Integer
        ' This is the function's own result buffer, separate from the caller's variable of the
        ' same name.
        Dim jklbuf As resustructure() = Nothing
        If html IsNot Nothing Then
            Dim patternname As String = ""
            Dim sure_str As String = ""
            Dim sure_end As String = ""
            Dim res_str As String = ""
            Dim res_end As String = ""
            Dim date1 As String = ""
            Dim date2 As String = ""
            Dim id1 As String = ""
            Dim id2 As String = ""
            Dim comment1 As String = ""
            Dim comment2 As String = ""
            Dim field_order As String = ""
            Dim s() As String
            Dim porder() As String
            Dim porderSTR As String = ""
            Dim porderLST As String = ""
            Dim where As Integer

            s = Split(pat, vbCrLf)
            porderSTR = ""
            porderLST = ""
            where = 0
            ' Key lines take the form KEY{start}{end} with the key at column 0. field_order records
            ' the order in which DATE, ID and COMMENT appear, e.g. DATE, COMMENT, ID gives "1:3:2".
            For i = 0 To s.Length - 1 Step 1
                ' A [name] line only names the pattern for the log; when a block has several, the
                ' last one wins.
                If s(i).IndexOf("[") = 0 Then
                    patternname = Instr_pickup(s(i), "[", "]", 0, 2147400000)
                End If
                ' A line counts only when its { comes after the first character; keys other than
                ' SURE, RES, DATE, ID and COMMENT change nothing.
                where = s(i).IndexOf("{")
                If where > 0 Then
                    porderSTR = s(i).Substring(0, where)
                    porder = F_get_order_parts(s(i))
                    ' Two values give the start and end markers. With one value, only SURE and RES
                    ' take it as their start, and their end stays empty. A repeated DATE, ID or
                    ' COMMENT line overwrites the markers but adds its number to field_order
                    ' again.
                    If porder.Length = 2 Then
                        Select Case porderSTR
                            Case "SURE"
                                sure_str = porder(0)
                                sure_end = porder(1)
                            Case "RES"
                                res_str = porder(0)
                                res_end = porder(1)
                            Case "DATE"
                                date1 = porder(0)
                                date2 = porder(1)
                                field_order = field_order & porderLST & "1"
                                porderLST = ":"
                            Case "ID"
                                id1 = porder(0)
                                id2 = porder(1)
                                field_order = field_order & porderLST & "2"
                                porderLST = ":"
                            Case "COMMENT"
                                comment1 = porder(0)
                                comment2 = porder(1)
                                field_order = field_order & porderLST & "3"
                                porderLST = ":"
                        End Select
                    ElseIf porder.Length = 1 Then
                        Select Case porderSTR
                            Case "SURE"
                                sure_str = porder(0)
                            Case "RES"
                                res_str = porder(0)
                        End Select
                    End If
                End If

            Next

            ' SURE{%CR%} makes the whole page the thread by wrapping it in <THREAD> tags, and an
            ' unset RES end then defaults to </THREAD>.
            Dim kugiri As String = ""
            If sure_str = "%CR%" Then
                html = "<THREAD>" & html & "</THREAD>"
                sure_str = "<THREAD>"
                If res_end.Length = 0 Then
                    res_end = "</THREAD>"
                End If
            End If
            ' In %CR% mode each line becomes a post. The second RES value moves to kugiri, which
            ' F_get_res_parts receives as its field separator rather than as an end marker.
            If res_str = "%CR%" Then
                ' Every line break becomes </RES><RES>, so the text between two breaks ends up
                ' between <RES> and </RES>. CRLF is replaced before bare LF so that one CRLF
                ' yields one boundary, not two.
                html = html.Replace(vbCrLf, "</RES><RES>")
                html = html.Replace(Chr(10), "</RES><RES>")
                res_str = "<RES>"
                kugiri = res_end
                res_end = "</RES>"
            End If
            ' The check only writes to the log and does not change what is extracted; separator
            ' (%CR% RES) patterns skip it.
            If test = 1 Then
                If kugiri.Length = 0 Then
                    Try
                        Dim seikei As Integer = 0
                        Dim error_result As String = ""
                        Dim repos As Integer = 0
                        log1write("パターン[" & patternname & "]テスト==========")

                        ' seikei holds the last position that passed, and each marker must be
                        ' found beyond it, searching just after the previous hit and following
                        ' field_order. A miss (-1) or an out-of-order hit records that step's
                        ' name, and the last failing step is reported. The thread start must lie
                        ' above 0 to pass.
                        repos = html.IndexOf(sure_str, repos)
                        If repos <= seikei Then
                            error_result = "スレ開始位置"
                        Else
                            seikei = repos
                        End If
                        log1write("スレ開始位置=" & repos)

                        repos = html.IndexOf(res_str, repos + 1)
                        If repos <= seikei Then
                            error_result = "レス開始位置"
                        Else
                            seikei = repos
                        End If
                        Dim reschec As Integer = repos
                        log1write("レス開始位置=" & repos)
                        Dim reposB As Integer = repos

                        Dim field_order_lst() As String = field_order.Split(":")
                        If field_order_lst IsNot Nothing Then
                            For j = 0 To field_order_lst.Length - 1
                                Select Case field_order_lst(j)
                                    Case 1
                                        repos = html.IndexOf(date1, repos + 1)
                                        If repos <= seikei Then
                                            error_result = "日時開始位置"
                                        Else
                                            seikei = repos
                                        End If
                                        log1write("日時開始位置=" & repos)
                                        repos = html.IndexOf(date2, repos + 1)
                                        If repos <= seikei Then
                                            error_result = "日時終了位置"
                                        Else
                                            seikei = repos
                                        End If
                                        log1write("日時終了位置=" & repos)
                                    Case 2
                                        repos = html.IndexOf(id1, repos + 1)
                                        If repos <= seikei Then
                                            error_result = "ＩＤ開始位置"
                                        Else
                                            seikei = repos
                                        End If
                                        log1write("ＩＤ開始位置=" & repos)
                                        repos = html.IndexOf(id2, repos + 1)
                                        If repos <= seikei Then
                                            error_result = "ＩＤ終了位置"
                                        Else
                                            seikei = repos
                                        End If
                                        log1write("ＩＤ終了位置=" & repos)
                                    Case 3
                                        repos = html.IndexOf(comment1, repos + 1)
                                        If repos <= seikei Then
                                            error_result = "コメ開始位置"
                                        Else
                                            seikei = repos
                                        End If
                                        log1write("コメ開始位置=" & repos)
                                        repos = html.IndexOf(comment2, repos + 1)
                                        If repos <= seikei Then
                                            error_result = "コメ終了位置"
                                        Else
                                            seikei = repos
                                        End If
                                        log1write("コメ終了位置=" & repos)
                                End Select
                            Next
                        End If

                        ' The post end is searched from the post start, not from the last field,
                        ' and only has to lie after the post start.
                        Dim resend As Integer = html.IndexOf(res_end, reposB + 1)
                        If resend <= reschec Then
                            error_result = "レス終了位置"
                            log1write("レス終了位置=" & resend & " < レス開始位置" & reschec)
                        Else
                            log1write("レス終了位置=" & resend & " > レス開始位置" & reschec)
                        End If
                        ' The thread end is searched from the page start and must lie beyond every
                        ' marker that passed so far.
                        repos = html.IndexOf(sure_end, 0)
                        If repos <= seikei Then
                            error_result = "スレ終了位置"
                        Else
                            seikei = repos
                        End If
                        log1write("スレ終了位置=" & repos)
                        If error_result.Length = 0 Then
                            log1write("パターン[" & patternname & "]　中間テスト結果　○成功")
                        Else
                            log1write("パターン[" & patternname & "]　中間テスト結果　×失敗　" & error_result)
                        End If
                        log1write("=============================")
                    Catch ex As Exception
                        log1write("パターン解析中にエラーが発生しました。" & ex.Message)
                        log1write("=============================")
                    End Try
                Else
                    log1write("csv形式のパターン解析テストには対応しておりません。")
                End If
            End If
            'レス抽出
            Dim mystartnum As Integer
            Dim myendnum As Integer
            ' Test mode widens the window that F_get_res_parts checks to every positive time, and
            ' the saved bounds are put back after the loop.
            mystartnum = mtime_start
            myendnum = mtime_end
            If test = 1 Then
                mtime_start = 0
                mtime_end = 2147400000
            End If
            ' Extraction needs the RES, DATE, ID and COMMENT start markers; SURE and every end
            ' marker may be empty.
            If res_str.Length > 0 And date1.Length > 0 And id1.Length > 0 And comment1.Length > 0 Then
                Dim sure_end_num As Integer = 0
                Dim sure_start_num As Integer = 0
                ' Without SURE the thread starts at 0, and without a SURE end it runs to
                ' 2147400000, i.e. the whole page. A SURE marker that is given but absent yields
                ' -1, and the pattern fails at the check below.
                If sure_str.Length > 0 Then
                    sure_start_num = html.IndexOf(sure_str)
                End If
                If sure_end.Length > 0 Then
                    sure_end_num = html.IndexOf(sure_end)
                Else
                    sure_end_num = 2147400000
                End If
                If sure_start_num >= 0 And sure_end_num > sure_start_num Then
                    log1write("パターン[" & patternname & "]でスレを認識しました")
                    where = sure_start_num
                    Dim res_cnt As Integer = 0
                    Dim res_start_num As Integer
                    Dim res_end_num As Integer = 0
                    ' The first post is searched from one character after the thread start, so a
                    ' RES marker sitting exactly at the SURE hit is passed over.
                    res_start_num = html.IndexOf(res_str, where + 1)
                    If res_start_num > 0 Then
                        res_end_num = html.IndexOf(res_end, res_start_num + 1)
                    End If
                    Dim res_result_z As Integer = 0
                    Dim res_result_y As Integer = 0
                    ' Posts are read only while a start and a later end are found and the start
                    ' lies before the thread end; the end itself may lie past the thread end.
                    If res_start_num >= 0 And res_end_num > res_start_num And res_start_num < sure_end_num Then
                        log1write("パターン[" & patternname & "]でレスを認識しました")
                        ' The reset lets F_get_res_parts log the first out-of-window post of this
                        ' pattern.
                        jikangai = 0

                        Do While res_start_num >= 0 And res_end_num > 0 And res_end_num > res_start_num And res_start_num < sure_end_num
                            '扱いづらいのでチェックを緩める（res_endが無くても取り込む場合がある）
                            'すべてのレス間に解析対象文字列が被らないように連結していればちゃんと動作する
                            Dim res_txt As String = Instr_pickup(html, res_str, res_end, res_start_num, 2147400000)
                            If res_txt.Length > 0 Then
                                res_txt = res_str & res_txt & res_end
                                Dim res_temp As resustructure = F_get_res_parts(res_txt, field_order, date1, date2, id1, id2, comment1, comment2, kugiri, res_cnt)
                                ' A post counts only when it has comment text and a time inside
                                ' the window; the first such post is logged in full as the
                                ' pattern's success.
                                If res_temp.message.Length > 0 And res_temp.mtime > 0 Then
                                    If res_cnt = 0 Then
                                        log1write("パターン[" & patternname & "]でレスの取得が成功しました")
                                        log1write("　　【取得内容】")
                                        log1write("　　日時：" & res_temp.dtime)
                                        log1write("　　ID：" & res_temp.user_id)
                                        log1write("　　レス：" & res_temp.message)
                                        log1write("【最終結果】　[" & patternname & "]　◎成功")
                                    End If

                                    '取得できたレスを解析用バッファへ追加する（Errorは中で考慮している）
                                    ReDim Preserve jklbuf(res_cnt)
                                    ' res_cnt is both the number of posts kept and the index of
                                    ' the next slot.
                                    jklbuf(res_cnt).dtime = res_temp.dtime
                                    jklbuf(res_cnt).mtime = res_temp.mtime
                                    jklbuf(res_cnt).user_id = res_temp.user_id
                                    jklbuf(res_cnt).message = res_temp.message
                                    jklbuf(res_cnt).xml = res_temp.xml
                                    ' Both miss counters restart at each accepted post, so they
                                    ' count consecutive misses only.
                                    res_result_z = 0
                                    res_result_y = 0
                                    res_cnt = res_cnt + 1
                                Else
                                    ' Ten posts in a row without a time, whether unparsed or
                                    ' outside the window, discard everything collected and end the
                                    ' loop. This applies only while no out-of-window post has been
                                    ' seen; once jikangai is 1, undated posts are just skipped.
                                    If res_temp.mtime = 0 Then
                                        res_result_y = res_result_y + 1
                                        If res_result_y = 10 And jikangai = 0 Then
                                            log1write("パターン[" & patternname & "]では日時が取得できませんでした")
                                            log1write("　　【取得内容】")
                                            log1write("　　日時：" & res_temp.dtime)
                                            log1write("　　ID：" & res_temp.user_id)
                                            log1write("　　レス：" & res_temp.message)
                                            log1write("【最終結果】　[" & patternname & "]　×失敗")
                                            jklbuf = Nothing
                                            Exit Do
                                        End If
                                    ElseIf res_temp.message.Length = 0 And jikangai = 0 Then
                                        ' Twenty-five posts in a row with a valid time but no
                                        ' comment text discard the result the same way. A comment
                                        ' that trim_res empties, for instance because it contains
                                        ' ://, counts here.
                                        res_result_z = res_result_z + 1
                                        If res_result_z = 25 Then
                                            log1write("パターン[" & patternname & "]でコメントが取得できませんでした")
                                            log1write("　　【取得内容】")
                                            log1write("　　日時：" & res_temp.dtime)
                                            log1write("　　ID：" & res_temp.user_id)
                                            log1write("　　レス：" & res_temp.message)
                                            log1write("【最終結果】　[" & patternname & "]　×失敗")
                                            jklbuf = Nothing
                                            Exit Do
                                        End If
                                    End If
                                End If
                            End If
                            ' The next start is searched after the current post's end, and the
                            ' next end after that start. When no further start exists,
                            ' res_start_num is -1 and the loop condition stops the loop.
                            Try
                                '予め取り込んだレス開始部とレス終了部の後方に解析対象文字列が無い場合、無限ループに入る為追加
                                res_start_num = html.IndexOf(res_str, res_end_num + 1)
                                If res_start_num > 0 Then
                                    res_end_num = html.IndexOf(res_end, res_start_num + 1)
                                End If
                            Catch ex As Exception
                                Exit Do
                            End Try
                        Loop
                    Else
                        log1write("パターン[" & patternname & "]ではレスが認識できませんでした")
                    End If
                Else
                    log1write("パターン[" & patternname & "]ではスレが認識できませんでした")
                End If
            Else
                log1write("パターン[" & patternname & "]の記述に不備があります")
            End If
            ' Restores the window saved before the loop.
            If test = 1 Then
                mtime_start = mystartnum
                mtime_end = myendnum
            End If

            ' The preview shows up to the first 100 records, one per line as dtime (user_id)
            ' message, under a heading that names the pattern and says whether the window was
            ' ignored.
            If jklbuf IsNot Nothing Then
                Dim jikan As Integer = jklbuf.Length
                Dim my_result As String = ""
                If jikan > 100 Then jikan = 100
                For i = 0 To jikan - 1
                    If jklbuf(i).mtime > 0 Then
                        my_result = my_result & jklbuf(i).dtime & " (" & jklbuf(i).user_id & ") " & jklbuf(i).message & vbCrLf
                    End If
                Next
                If test = 1 Then
                    my_result = "===== " & "日時指定無しの結果を表示しています（最大100件）" & "=====" & vbCrLf & my_result
                    my_result = "パターン[" & patternname & "]" & vbCrLf & my_result
                Else
                    my_result = "===== " & "ブラウザからの取得結果（最大100件）" & " =====" & vbCrLf & my_result
                    my_result = "パターン[" & patternname & "]" & vbCrLf & my_result
                End If
                Form1.TextBox3.Text = my_result
            ElseIf Form1.TextBox3.Text.Length = 0 Then
                ' On failure TextBox3 is filled only when it is empty, so the first failure
                ' message, or any text already there, is kept.
                Form1.TextBox3.Text = "パターン[" & patternname & "]　データの取得に失敗しました"
            End If

        Else
            log1write("【エラー】解析するHTMLデータがありません")
        End If
        Return jklbuf
    End Function

    ''' <summary>
    ''' porder is the field order such as "1:3:2", and kugiri the separator, which is empty unless
    ''' RES is %CR%.
    ''' </summary>
    Private Function F_get_res_parts(ByVal res_txt As String, ByVal porder As String, ByVal date1 As String, ByVal date2 As String, ByVal id1 As String, ByVal id2 As String, ByVal comment1 As String, ByVal comment2 As String, ByVal kugiri As String, ByVal cnt As Integer) As resustructure
        Dim i As Integer
        Dim s() As String = porder.Split(":")
        Dim buf As resustructure
        ' The defaults stand for no result: mtime stays 0 unless a date parses, user_id and
        ' message are empty, and dtime holds the same fixed value that out-of-window posts are
        ' reset to.
        buf.dtime = "1970/01/01 09:00:00"
        buf.user_id = ""
        buf.message = ""
        Dim where As Integer = 0
        ' With a separator, each occurrence gets its running number appended, which makes
        ' otherwise equal markers unique. For example, "," turns <RES>a,b,c</RES> into
        ' <RES>a,1b,2c</RES>, so a pattern can use DATE{<RES>}{,1}, ID{,1}{,2} and
        ' COMMENT{,2}{</RES>}. The first post is logged before and after.
        If kugiri.Length > 0 Then
            If cnt = 0 Then
                log1write("【区切り処理前】" & res_txt)
            End If
            Dim lst() As String = Split(res_txt, kugiri)
            If lst.Length > 1 Then
                res_txt = ""
                For i = 0 To lst.Length - 2 Step 1
                    res_txt = res_txt & lst(i) & kugiri & (i + 1).ToString
                Next
                res_txt = res_txt & lst(lst.Length - 1)
            End If
            If cnt = 0 Then
                log1write("【区切り処理後】" & res_txt)
            End If
        End If

        ' Fields are read in field_order. where starts at 0, and after each found field it moves
        ' to that field's start marker, searching from where, so the next field is searched from
        ' there rather than from the field's end.
        If s IsNot Nothing Then
            For i = 0 To s.Length - 1
                Select Case s(i)
                    Case 1 '日時
                        ' The date text must start with a number (Val above 0). StrConv with
                        ' VbStrConv.Narrow turns full-width digits and signs into their half-width
                        ' forms before parsing.
                        Dim tempdt As String = Instr_pickup(res_txt, date1, date2, where, 2147400000)
                        tempdt = trim_res(tempdt)
                        If tempdt.Length > 0 Then
                            If Val(tempdt) > 0 Then
                                Dim jikan As String
                                jikan = StrConv(tempdt, VbStrConv.Narrow)
                                Dim kakkok1 As Integer = jikan.IndexOf("(")
                                Dim kakkok2 As Integer = jikan.IndexOf(")")
                                ' A parenthesised part is cut out only when ( comes after the
                                ' first character and a ) exists, and the text from the first .
                                ' after the first character is dropped. Text like "D(x) T.12"
                                ' therefore reaches CDate as "D T". Any parse failure leaves mtime
                                ' 0, so the post is not kept.
                                If kakkok1 > 0 And kakkok2 > 0 Then
                                    Try
                                        jikan = jikan.Substring(0, kakkok1) & jikan.Substring(kakkok2 + 1)
                                        Dim myk As Integer = jikan.IndexOf(".")
                                        If myk > 0 Then
                                            jikan = jikan.Substring(0, myk)
                                        End If
                                        buf.dtime = CDate(jikan)
                                        ' mtime is time2unix of the parsed time minus 32400, the
                                        ' same offset that is added back when file dates are taken
                                        ' from mtime_end.
                                        buf.mtime = time2unix(buf.dtime) - 32400
                                    Catch ex As Exception
                                        buf.mtime = 0
                                    End Try
                                Else
                                    Try
                                        Dim myk As Integer = jikan.IndexOf(".")
                                        If myk > 0 Then
                                            jikan = jikan.Substring(0, myk)
                                        End If
                                        buf.dtime = CDate(jikan)
                                        buf.mtime = time2unix(buf.dtime) - 32400
                                    Catch ex As Exception
                                        buf.mtime = 0
                                    End Try
                                End If
                            End If
                            ' where moves only when the date text was non-empty; an emptied field
                            ' leaves the search position unchanged.
                            where = res_txt.IndexOf(date1, where)
                        End If
                    Case 2 'ＩＤ
                        buf.user_id = Instr_pickup(res_txt, id1, id2, where, 2147400000)
                        buf.user_id = trim_res(buf.user_id)
                        If buf.user_id.Length > 0 Then
                            ' IDs of three characters or fewer are emptied, so the chat line stores
                            ' the post's mtime in their place, the same on every read.
                            If buf.user_id.Length <= 3 Then
                                buf.user_id = ""
                            End If
                            where = res_txt.IndexOf(id1, where)
                        End If
                    Case 3 'コメント
                        ' Only the comment is cleaned with cr 1, so its line breaks survive as
                        ' &#13;&#10;, while CRLF pairs in the date and ID are deleted.
                        buf.message = Instr_pickup(res_txt, comment1, comment2, where, 2147400000)
                        buf.message = trim_res(buf.message, 1)
                        If buf.message.Length > 0 Then
                            where = res_txt.IndexOf(comment1, where)
                        End If
                End Select
            Next
        End If

        ' A post outside mtime_start-margin1 to mtime_end+margin2 is blanked completely, which
        ' F_convert_res counts as a missing time; the first such post per loop is logged and sets
        ' jikangai.
        If buf.mtime < mtime_start - margin1 Or buf.mtime > mtime_end + margin2 Then
            buf.dtime = "1970/01/01 09:00:00"
            buf.mtime = 0
            buf.message = ""
            buf.user_id = ""
            If jikangai = 0 Then
                log1write("指定時間外のコメントを検出しました")
                jikangai = 1
            End If
        Else
            Dim mail_color As String = ""
            ' With colormessage_2ch 1 and a colorset, mail is an entry picked from the message
            ' length plus mtime minus 32400. For example, 5 characters, mtime 1000000 and four
            ' colors give (5 + 967600) Mod 4 = 1, the second entry, and the same post always gets
            ' the same color.
            If colormessage_2ch = 1 Then
                If colorset Is Nothing Then
                    mail_color = ""
                Else
                    mail_color = colorset((buf.message.Length + buf.mtime - 32400) Mod colorset.Length)
                End If
            Else
                mail_color = ""
            End If
            Dim userID_forXML As String = buf.user_id
            If userID_forXML.Length = 0 Then
                userID_forXML = buf.mtime.ToString
            End If

            ' A post without comment text gets no xml line; F_convert_res would not keep it
            ' anyway.
            If buf.message.Length > 0 Then
                ' date holds mtime plus n2shift_s. Duplicate checks compare the whole xml line,
                ' so the same post read with another shift does not match a stored line. A "<"
                ' that trim_res decoded from &lt; is escaped again to keep the line XML.
                buf.xml = "<chat thread=""" & "" & """ no=""" & "" & """ vpos=""" & "" & """ date=""" _
                    & (buf.mtime + n2shift_s).ToString & """ mail=""" & mail_color & """ user_id=""" _
                    & userID_forXML & """ anonymity=""1"">" & buf.message.Replace("<", "&lt;") & "</chat>"
            End If
        End If

        Return buf
    End Function

    ''' <summary>
    ''' Reads up to two brace groups after the key; for example, DATE{a}{b} gives a and b as start
    ''' and end. Two non-empty groups give a two-element array, a non-empty first group alone a
    ''' one-element array, and an empty first group or a { at column 0 gives Nothing. The second
    ''' group is looked for only after a non-empty first.
    ''' </summary>
    Private Function F_get_order_parts(ByVal order As String)
        Dim myres() As String = Nothing
        Dim first, second As String
        first = ""
        second = ""

        Dim where As Integer = order.IndexOf("{")
        If where > 0 Then
            first = Instr_pickup(order, "{", "}", where, 2147400000)
            If first.Length > 0 Then
                where = order.IndexOf("{", where + 1)
                second = Instr_pickup(order, "{", "}", where, 2147400000)
            End If
        End If
        If first.Length > 0 And second.Length > 0 Then
            ReDim Preserve myres(1)
            myres(0) = first
            myres(1) = second
        ElseIf first.Length > 0 Then
            ReDim Preserve myres(0)
            myres(0) = first
        End If
        Return myres
    End Function

    ''' <summary>
    ''' Cleans one field. The text is emptied when it is longer than max_1message_length, when
    ''' &lt;BR or &lt;br (counted separately) occurs more than allow_br times, or when it contains
    ''' ://. &amp;lt; and &amp;gt; are decoded before these counts, so encoded tags and &gt;&gt;
    ''' reply marks are treated like literal ones.
    ''' </summary>
    Function trim_res(ByVal s As String, Optional ByVal cr As Integer = 0) As String
        If s.Length > max_1message_length Then
            s = ""
        End If
        s = s.Replace("&lt;", "<")
        s = s.Replace("&gt;", ">")
        If countstr(s, "<BR") > allow_br Then
            s = ""
        End If
        If countstr(s, "<br") > allow_br Then
            s = ""
        End If
        If s.IndexOf("://") >= 0 Then
            s = ""
        End If

        ' cr 1, used for comments, encodes each CRLF, LF or CR as &#13;&#10;, with CRLF first so
        ' that it is not encoded twice. Other fields keep raw breaks until CRLF pairs are removed
        ' further down.
        If cr = 1 Then
            s = s.Replace(vbCrLf, "&#13;&#10;")
            s = s.Replace(Chr(10), "&#13;&#10;")
            s = s.Replace(Chr(13), "&#13;&#10;")
        End If
        ' Everything up to and including the > that closes the last </ tag is discarded, so only
        ' text after the final closing tag remains: "<b>x</b>y" becomes "y". A </ with no > after
        ' it stops the loop and leaves the text as it is.
        Dim endtag As Integer = s.IndexOf("</")
        While endtag >= 0
            Dim closetag As Integer = s.IndexOf(">", endtag)
            If closetag <= 0 Then
                Exit While
            Else
                Try
                    s = s.Substring(closetag + 1)
                    endtag = s.IndexOf("</")
                Catch ex As Exception
                    s = ""
                    Exit While
                End Try
            End If
        End While

        ' resu_seikei runs after tag stripping, so anchors already cut away here are not seen
        ' again.
        s = resu_seikei(s)
        ' Tabs and CRLF pairs are removed, the four listed BR spellings become spaces, and runs of
        ' spaces are halved up to 100 times before both ends are trimmed.
        s = s.Replace(Chr(9), "").Replace(vbCrLf, "")
        s = s.Replace("<BR>", " ")
        s = s.Replace("<BR/>", " ")
        s = s.Replace("<BR />", " ")
        s = s.Replace("<br>", " ")
        For i As Integer = 0 To 99
            If s.IndexOf("  ") >= 0 Then
                s = s.Replace("  ", " ")
            Else
                Exit For
            End If
        Next
        s = Trim(s)
        Return s
    End Function
    Public Function resu_seikei(ByVal s As String) As String

        ' While >> appears within the first three characters, everything through the first <BR> is
        ' dropped, or all the text when there is no <BR>. For example, ">>12<BR>hello" becomes
        ' "hello".
        While (s.IndexOf(">>") >= 0) And s.IndexOf(">>") < 3

            If (s.IndexOf("<BR>") > 0) Then
                s = s.Substring(s.IndexOf("<BR>") + 4)
            Else
                s = ""
            End If
        End While
        ' Text after the first "</A> <BR> " is kept, provided that sequence starts after the first
        ' character.
        If (s.IndexOf("</A> <BR> ") > 0) Then
            Try
                s = s.Substring(s.IndexOf("</A> <BR> ") + 10)
            Catch ex As Exception
                s = ""
            End Try
        End If


        ' Any >> or </A still present after the first character empties the whole text.
        If s.IndexOf(">>") > 0 Or s.IndexOf("</A") > 0 Then
            s = ""
        End If
        s = Trim(s)
        Return s
    End Function
    ''' <summary>
    ''' Looks the URL up in n2shift_text, one "key,seconds" pair per line. Lines without exactly one
    ''' comma or with an empty key are skipped, and the first key found anywhere in the URL wins;
    ''' for example, "abc, 30" gives 30 for any URL containing abc. No match, or a non-numeric
    ''' value, gives 0.
    ''' </summary>
    Function F_get_n2shift_s(ByVal link As String) As Integer
        Dim result As Integer = 0
        Dim i As Integer = 0
        Dim lst() As String = Nothing
        Dim line() As String = Split(n2shift_text, vbCrLf)
        If line IsNot Nothing Then
            For i = 0 To line.Length - 1
                lst = line(i).Split(",")
                If lst IsNot Nothing AndAlso lst.Length = 2 Then
                    lst(0) = Trim(lst(0))
                    lst(1) = Trim(lst(1))
                    If lst(0).Length > 0 Then
                        If link.IndexOf(lst(0)) >= 0 Then
                            result = Val(lst(1))
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        Return result
    End Function
End Module
