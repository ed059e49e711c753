''' <summary>
''' Measures how far the local PC clock is from web servers' clocks by reading each server's HTTP
''' Date header, and estimates that offset for the thread shown in the browser. F_set_servertime
''' loads the board menu page into html_bbsmenu and resolves each "key, seconds" line to a server
''' URL. It then asks get_server_byousa for that server's offset, which looks the server up in the
''' server cache through Get_Server_index and refreshes it through get_servertime. suisoku_byousa
''' later uses html_bbsmenu, n2shift_text and the file named by timecheck_txt to interpolate an
''' offset for the middle of the mtime_start..mtime_end range. It writes the result to
''' Form1.TextBox13, so F_set_servertime has to fill html_bbsmenu first.
''' </summary>
Module モジュール_サーバー時刻取得

    ''' <summary>
    ''' Cache of clock readings, one entry per URL, matched by exact string; it stays Nothing until
    ''' the first Get_Server_index call and grows one entry per new URL.
    ''' </summary>
    Public server As serverstructure()
    Public Structure serverstructure
        Dim url As String
        Dim ServerTime As Integer
        ''' <summary>
        ''' byousa is local time minus server time in seconds, so it is positive when the PC is
        ''' ahead; Get_uTime is the local time of the last successful reading, and 0 means never
        ''' read.
        ''' </summary>
        Dim byousa As Integer
        Dim Get_uTime As Integer
    End Structure

    Public ita(15) As String
    Public url_default(15) As String

    ''' <summary>
    ''' Path of a Shift_JIS text file read by suisoku_byousa, whose useful lines hold three
    ''' comma-separated fields: a date/time, a field containing the server URL, and an offset in
    ''' seconds.
    ''' </summary>
    Public timecheck_txt As String = ""
    ''' <summary>
    ''' Board menu HTML, or the "[Error:n]" text from Check_Exist_URL, saved by F_set_servertime;
    ''' while it is empty, suisoku_byousa finds no server.
    ''' </summary>
    Public html_bbsmenu As String = ""
    Public IE_url As String = ""

    ''' <summary>
    ''' Runs only while CheckBox1 is checked, and clears TextBox13 first so that a failed estimate
    ''' leaves it empty rather than showing an old value.
    ''' </summary>
    Public Sub suisoku_byousa()
        Dim i As Integer
        Dim byousa As Integer = 0
        Dim index1 As Integer = 0
        Dim index2 As Integer = 0

        Form1.TextBox13.Text = ""

        'IEで表示中のスレのズレを推測する
        If Form1.CheckBox1.Checked = True Then
            log1write("IEで表示中のスレのズレを推測します")

            ' Both bounds must be set, and mtime_end must be below the sentinel. Example: start
            ' 1000, end 1061 gives index1 = 1000 + Int(61/2) = 1030.
            If mtime_start > 0 And mtime_end < 2147400000 Then

                '指定された時間の範囲
                index1 = mtime_start + Int((mtime_end - mtime_start) / 2)

                Dim ita_found As Integer = 0
                Dim key_found As String = ""
                Dim s0() As String
                Dim unow As Integer
                unow = time2unix(Now)
                ' Each line of n2shift_text is "keyword, seconds". The first keyword found
                ' anywhere inside IE_url wins, and its seconds become byousa, which later serves
                ' as the fallback offset at the current time.
                s0 = Split(n2shift_text, vbCrLf)
                Dim s1() As String
                If s0 IsNot Nothing Then
                    For i = 0 To s0.Length - 1
                        s1 = s0(i).Split(",")

                        If s1 IsNot Nothing AndAlso s1.Length = 2 Then
                            s1(0) = Trim(s1(0))
                            s1(1) = Trim(s1(1))
                            If s1(0).Length > 0 Then
                                If IE_url.IndexOf(s1(0)) >= 0 Then
                                    '板を特定できた場合
                                    key_found = s1(0)
                                    byousa = Val(s1(1))
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

                If key_found.Length > 0 Then
                    log1write("　該当キーワード：" & key_found)


                    Dim urlh1 As String
                    Dim s2() As String
                    Dim epochtime1 As Integer
                    Dim elaped1 As Integer
                    Dim epochtime2 As Integer
                    Dim elaped2 As Integer

                    ' Turns the matched keyword into the server base URL ending in "/", which is
                    ' searched for in each line of the timecheck_txt file.
                    urlh1 = F_get_url_from_key2(html_bbsmenu, key_found)

                    If urlh1.Length > 0 Then
                        log1write("　２ちゃんねるサーバー：" & urlh1)

                        Dim s4() As String
                        s4 = file2line(timecheck_txt, "shift_jis")

                        If s4 IsNot Nothing Then
                            ''''
                            '表示時間の1分前の近似時間を求める
                            epochtime1 = 0
                            ' epochtime1/elaped1 hold the reading just before index1 and
                            ' epochtime2/elaped2 the one just after; 0 and the sentinel mean that
                            ' no reading has been found on that side yet.
                            elaped1 = 0
                            epochtime2 = 2147400000
                            elaped2 = 0
                            Dim locked1 As Integer = 0
                            Dim locked2 As Integer = 0

                            Dim dt As DateTime
                            Dim epochtime As Integer
                            Dim elaped As Integer
                            ' Scanning stops once one reading has been seen on each side, so the
                            ' bounds are the closest among the lines read up to that point, not
                            ' necessarily in the whole file.
                            For i = 0 To s4.Length - 1

                                '該当の板のデータをさがす
                                If s4(i).IndexOf(urlh1) > 0 Then

                                    s2 = s4(i).Split(",")

                                    ''近似時間１　近似時間２のエポック時間を調べる
                                    If s2.Length = 3 Then

                                        '要素はトリムしちゃう
                                        s2(0) = Trim(s2(0))
                                        s2(1) = Trim(s2(1))
                                        s2(2) = Trim(s2(2))

                                        epochtime = 0
                                        Try
                                            ' A date that does not convert throws here and is
                                            ' swallowed below, so that line is skipped without
                                            ' touching either bound.
                                            dt = Trim(s2(0))

                                            ' The three logs of these times below add the same
                                            ' 32400 back before display, so change this offset
                                            ' and those three together or the logged times will
                                            ' not match what is compared.
                                            epochtime = time2unix(dt) - 32400 '-9時間??

                                            ' Because of Exit Try, one line moves at most one
                                            ' bound. Example: with index1 = 1030, a reading at
                                            ' 1000 becomes epochtime1 only if it is later than the
                                            ' current epochtime1.
                                            If index1 > epochtime And epochtime > epochtime1 Then
                                                epochtime1 = epochtime
                                                elaped1 = Val(s2(2))
                                                locked1 = 1
                                                Exit Try
                                            End If

                                            If index1 < epochtime And epochtime < epochtime2 Then
                                                epochtime2 = epochtime
                                                elaped2 = Val(s2(2))
                                                locked2 = 1
                                                Exit Try
                                            End If

                                            ' An exact hit sets both bounds to the same reading
                                            ' and ends the search; elaped3 is then 0 further down,
                                            ' and the result is elaped1.
                                            If index1 = epochtime Then
                                                epochtime1 = epochtime
                                                elaped1 = Val(s2(2))
                                                epochtime2 = epochtime1
                                                elaped2 = elaped1
                                                Exit For
                                            End If

                                        Catch ex As Exception

                                        End Try
                                    End If

                                End If

                                '  どちらもだったら該当データの検索を打ち切り
                                If locked1 = 1 And locked2 = 1 Then Exit For

                            Next

                            ''過去ログ化 表示中のスレに近似時間がなかった場合
                            If epochtime2 = 2147400000 And unow > 0 Then
                                ' With no reading after index1, the current time paired with the
                                ' keyword's offset from n2shift_text acts as the upper bound.
                                epochtime2 = unow
                                elaped2 = byousa
                            End If


                            ''近似時間での秒数を推測する
                            If (epochtime1 > 0) And (epochtime2 < 2147400000) Then

                                log1write("　近似時間1=" & unix2time(epochtime1 + 32400) & "　ズレ1=" & CStr(elaped1))
                                log1write("　指定時間 =" & unix2time(index1 + 32400))
                                log1write("　近似時間2=" & unix2time(epochtime2 + 32400) & "　ズレ2=" & CStr(elaped2))

                                If (epochtime1 <= index1) And (index1 <= epochtime2) Then

                                    ' When the two offsets differ by 5 or more seconds and one of
                                    ' them is within ±1, the server clock is taken to have been
                                    ' corrected, and that near-zero value is used instead of
                                    ' interpolating; the elaped1 side is checked first. Example:
                                    ' elaped1 = 0, elaped2 = 12 gives 0.
                                    If Math.Abs(elaped2 - elaped1) >= 5 And Math.Abs(elaped1) <= 1 Then
                                        '値がリセットされたようだ
                                        i = elaped1
                                        log1write("　２ちゃんねるサーバーの時計がリセットされたようです")
                                    ElseIf Math.Abs(elaped2 - elaped1) >= 5 And Math.Abs(elaped2) <= 1 Then
                                        '値がリセットされたようだ
                                        i = elaped2
                                        log1write("　２ちゃんねるサーバーの時計がリセットされたようです")
                                    Else

                                        '按分
                                        Dim elaped0 As Integer
                                        Dim elaped3 As Integer
                                        Dim delta As Integer

                                        ' Linear interpolation. Example: epochtime1 = 1000,
                                        ' elaped1 = 2, epochtime2 = 1100, elaped2 = 7, index1 =
                                        ' 1030 gives 2 + 5 × 30/100 = 3.5, which rounds away from
                                        ' zero to 4.
                                        elaped0 = index1 - epochtime1
                                        elaped3 = epochtime2 - epochtime1
                                        delta = elaped2 - elaped1 '指定時間でのズレを求める
                                        Dim elaped_at_index1 As Double = elaped1
                                        If elaped3 <> 0 Then elaped_at_index1 = elaped1 + delta * (elaped0 / elaped3) '端数の切り上げ切り下げ
                                        elaped_at_index1 = Math.Round(elaped_at_index1, MidpointRounding.AwayFromZero)
                                        i = CInt(Math.Round(elaped_at_index1, MidpointRounding.AwayFromZero))
                                        log1write("近似時間1と2を考え合わせてズレ" & "=" & i & "を導き出しました")
                                    End If
                                    Form1.TextBox13.Text = i

                                    log1write("IEで表示中のスレのズレ推測が完了しました")

                                Else
                                    '指定された時間に近似データなし
                                    log1write("指定時間内の近似時間データが見つかりませんでした")
                                End If
                            Else
                                '指定時間を挟み込む近似時間 index1 <= epoctime <= index2が見つかりませんでした
                                log1write("指定時間を挟み込む近似時間データが見つかりませんでした。")
                            End If
                        Else
                            '２期ゃんねる時刻調査txtファイルがみつかりません
                            log1write("2ch2NicoJKが作成したデータが見つかりませんでした。")
                        End If
                    Else
                        'IEで表示中のスレのキーワードに該当する２ちゃんねるサーバーが見つかりません
                        log1write("キーワードに該当する２ちゃんねるサーバーが見つかりませんでした")
                    End If
                Else
                    'リスト中のキーワードにIEで表示中のスレのurlに該当するものがありませんでした
                    log1write("リスト中のキーワードにはIEで表示中のURLに該当するものが見つかりませんでした")
                End If
            Else

                '指定時間なしエラー
                log1write("日時指定がされていないのでズレを推測できません")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cuts the URL down to the scheme, the host and the first "/" after the host, so that every
    ''' page on one server shares one cache entry. Returns 0 for text without "://", and nothing is
    ''' cached for it.
    ''' </summary>
    Public Function get_server_byousa(ByVal url As String, Optional ByVal force As Integer = 0) As Integer
        Dim i As Integer
        Dim byousa As Integer = 0

        ''http://qb5.2ch.net/hoge
        ''として来ても、最後のスラッシュより後ろは削除する　
        Dim search1 As Integer = url.IndexOf("://")
        If search1 > 0 Then

            Try
                search1 = url.IndexOf("/", search1 + "://".Length)
                If search1 > 0 Then url = url.Substring(0, search1 + 1)
            Catch ex As Exception

            End Try

        End If

        If url.IndexOf("://") > 0 Then
            i = Get_Server_index(url)

            Dim uTimeNow As Integer = time2unix(Now)
            ' With force 0, a reading younger than 600 seconds is reused; with force 1, only one
            ' at most 3 seconds old is reused; any other value always fetches again. A new entry
            ' has Get_uTime 0, so it is always fetched. After a failed fetch, the stored byousa is
            ' returned unchanged, which is 0 for a new entry.
            If (uTimeNow - server(i).Get_uTime) < 600 And (force = 0) Then
                byousa = server(i).byousa
            ElseIf (uTimeNow - server(i).Get_uTime) <= 3 And (force = 1) Then
                byousa = server(i).byousa
            Else
                get_servertime(url, i)
                byousa = server(i).byousa
            End If
        End If

        Return byousa
    End Function

    ''' <summary>
    ''' Issues a request with default settings and keeps only the "Date" header. Exit Try leaves the
    ''' header loop and still runs Finally, which closes the response. If the request or the parse
    ''' fails, the cache entry is left as it was.
    ''' </summary>
    Public Sub get_servertime(ByVal url As String, ByVal sindex As Integer)

        Dim serverdate1 As String = ""

        Dim req As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)

        Dim res As System.Net.HttpWebResponse = Nothing

        Try

            'HTTP応答 (HttpWebResponseオブジェクト) の取得
            res = CType(req.GetResponse(), System.Net.HttpWebResponse)

            For i = 0 To res.Headers.Count - 1
                If res.Headers.Keys(i) = "Date" Then
                    serverdate1 = res.Headers(i)
                    Exit Try
                End If
            Next

        Catch ex As System.Net.WebException

            log1write(url & " へのアクセスに失敗しました。")
            If ex.Response IsNot Nothing Then ex.Response.Close()

        Finally

            If res IsNot Nothing Then res.Close()

        End Try

        If serverdate1.Length > 0 Then
            Dim dt As Date
            Dim unixdate1 As Integer
            Dim localnow As Integer

            Try
                ' Relies on Visual Basic's implicit string-to-Date conversion; text it cannot
                ' parse is caught and logged below.
                dt = serverdate1

                unixdate1 = time2unix(dt)

                localnow = time2unix(Now)

                server(sindex).url = url
                server(sindex).ServerTime = unixdate1
                ' Example: local 1005 and server 1000 give byousa 5, meaning the PC is 5 seconds
                ' ahead.
                server(sindex).byousa = localnow - unixdate1
                server(sindex).Get_uTime = localnow

                log1write("PC時計: " & unix2time(localnow))
                log1write(server(sindex).url & " 時刻: " & unix2time(server(sindex).ServerTime))

            Catch ex As Exception
                log1write("サーバー時刻取得時にエラーが発生しました。" & ex.Message)
            End Try

        Else
            log1write("サーバーからの応答に時刻が含まれていませんでした。")
        End If

    End Sub

    ''' <summary>
    ''' Returns the index of the entry whose url equals the argument exactly, appending a zeroed
    ''' entry when there is none. Callers must normalize URLs the same way, or one server ends up
    ''' with several entries.
    ''' </summary>
    Public Function Get_Server_index(ByVal url As String) As Integer

        Dim imax As Integer
        Dim index1 As Integer = -1

        If server IsNot Nothing Then
            For i = 0 To (server.Length - 1)

                If url = server(i).url Then
                    index1 = i
                    Exit For
                End If
            Next

            If index1 = -1 Then
                imax = server.Length
                ' The new upper bound equals the old length, so the array grows by exactly one
                ' slot while keeping earlier readings.
                ReDim Preserve server(imax)
                server(imax).url = url
                server(imax).ServerTime = 0
                server(imax).byousa = 0
                server(imax).Get_uTime = 0

                index1 = imax
            End If
        Else
            ReDim Preserve server(0)

            server(0).url = url
            server(0).ServerTime = 0
            server(0).byousa = 0
            server(0).Get_uTime = 0

            index1 = 0
        End If

        Return index1

    End Function

    ''' <summary>
    ''' Returns the body text, decoded with the given encoding or Shift_JIS, only for status 200.
    ''' Any other result becomes "[Error:code]", and failures without an HTTP response give
    ''' "[Error:0]". The timeout is 10 seconds, and the connection is not kept alive.
    ''' </summary>
    Public Function Check_Exist_URL(ByVal url As String, Optional ByVal html_check_textcode As String = "") As String
        Dim code1 As System.Text.Encoding
        Dim retcode = ""

        ''URLの設定
        Dim req As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)

        req.Timeout = 10000
        req.KeepAlive = False


        Dim html1 As String = ""

        Dim statuscode As Integer
        Dim statusdescriptor As String
        Dim responseuri As String


        Dim res As System.Net.HttpWebResponse = Nothing
        Try
            'HTTP応答 (HttpWebResponseオブジェクト) の取得
            res = CType(req.GetResponse(), System.Net.HttpWebResponse)


            If html_check_textcode.Length > 0 Then
                code1 = System.Text.Encoding.GetEncoding(html_check_textcode)
            Else
                code1 = System.Text.Encoding.GetEncoding("shift_jis")
            End If

            Dim st As System.IO.Stream = res.GetResponseStream()
            Dim sr As New System.IO.StreamReader(st, code1)
            html1 = sr.ReadToEnd()

            '閉じる
            sr.Close()


            responseuri = res.ResponseUri.ToString

            statuscode = res.StatusCode
            statusdescriptor = res.StatusDescription

            res.Close()

        Catch e As System.Net.WebException
            ' A non-success HTTP status arrives as a ProtocolError that still carries a response,
            ' so its real status code is read and the response closed.
            If (e.Status = System.Net.WebExceptionStatus.ProtocolError) Then

                ''存在していない時はココに流れる。
                Dim hwRes As System.Net.HttpWebResponse = CType(e.Response, System.Net.HttpWebResponse)

                responseuri = hwRes.ResponseUri.ToString

                statuscode = hwRes.StatusCode
                statusdescriptor = hwRes.StatusDescription
                hwRes.Close()


            Else
                responseuri = ""
                statuscode = 0
                statusdescriptor = e.Message

            End If
        End Try

        If statuscode = 200 Then
            retcode = html1
        Else
            retcode = "[Error:" & statuscode & "]"
        End If


        Return retcode
    End Function

    ''' <summary>
    ''' Takes lines of "key-or-URL, seconds" and returns the same lines, each ending in CRLF, with
    ''' the seconds replaced by the measured offset. Lines that do not resolve to a URL are passed
    ''' through unchanged. Returns an empty string when the menu page lacks the expected board path.
    ''' </summary>
    Public Function F_set_servertime(ByVal s As String, Optional ByVal force As Integer = 0) As String
        Dim s1() As String
        Dim retcode As String = ""
        Dim i As Integer = 0

        log1write("2chサーバー時刻取得========================================")

        '板一覧を取得する
        log1write("板一覧を取得中")

        html_bbsmenu = Check_Exist_URL("http://menu.2ch.net/bbsmenu.html", "Shift_JIS")

        Dim html As String = html_bbsmenu

        log1write("板一覧を取得しました")

        ' The presence of a known board path is used as proof that the menu page loaded, rather
        ' than an "[Error:n]" string.
        If html.IndexOf(".2ch.net/livenhk/") > 0 Then

            s1 = Split(s, vbCrLf)

            If s1 IsNot Nothing Then
                For i = 0 To s1.Length - 1
                    Dim s2() As String
                    s2 = s1(i).Split(",")


                    If s2 IsNot Nothing AndAlso s2.Length = 2 Then

                        '要素はトリムしちゃう
                        s2(0) = Trim(s2(0))
                        s2(1) = Trim(s2(1))

                        If s2(0).Length > 0 Then
                            Dim bbsmenu_url As String = ""

                            'url://形式かサーチキーか？
                            If Not s2(0).IndexOf("://") > 0 Then
                                ' A key with no match comes back unchanged and has no "://", so
                                ' the check below skips it.
                                bbsmenu_url = F_get_url_from_key(html, s2(0))
                            Else
                                bbsmenu_url = s2(0)
                            End If

                            Dim sec As Integer = 0

                            'urlが見つかった！！
                            If bbsmenu_url.IndexOf("://") > 0 Then
                                'すでに表示していたらもう一度は取得しない
                                sec = get_server_byousa(bbsmenu_url, force)
                                ' The line is rewritten as "key,seconds"; any spaces from the
                                ' original line are dropped.
                                s1(i) = s2(0) & "," & sec

                                log1write(s2(0) & "（" & bbsmenu_url & "） のズレを " & sec & "秒に書き換えました")

                            End If
                        End If
                    End If
                Next


                '書き換え後
                For i = 0 To s1.Length - 1
                    retcode = retcode & s1(i) & vbCrLf
                Next
            End If

        Else
            log1write("2ちゃんねる板一覧取得に失敗しました")
        End If

        Return retcode
    End Function

    Public Function F_get_url_from_key(ByRef html As String, ByVal key As String) As String
        Dim index1 As Integer
        Dim retcode As String = key

        index1 = html.IndexOf(key)
        If index1 >= 0 Then

            Dim index2 As Integer
            index2 = html.LastIndexOf("http://", index1)
            If (index2 >= 0) And (index1 > index2) Then
                retcode = "http://" & html.Substring(index2 + "http://".Length, index1 - index2 - "http://".Length) & key
            End If

        End If

        Return retcode
    End Function

    Public Function F_get_url_from_key2(ByRef html As String, ByVal key As String) As String
        Dim index1 As Integer
        Dim retcode As String = ""

        index1 = html.IndexOf(key)
        If index1 >= 0 Then

            Dim index2 As Integer
            index2 = html.LastIndexOf("http://", index1)
            If (index2 >= 0) And (index1 > index2) Then
                retcode = "http://" & html.Substring(index2 + "http://".Length, index1 - index2 - "http://".Length)

            End If

        End If


        ' When key is not found, retcode stays empty, and the caller reports that no server matches.
        If retcode.Length > 0 Then
            If retcode.Substring(retcode.Length - 1, 1) <> "/" Then
                retcode = retcode & "/"
            End If
        End If

        Return retcode

    End Function

End Module
