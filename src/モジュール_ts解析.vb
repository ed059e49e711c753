''' <summary>
''' Reads a recorded transport stream file in 188-byte packets to find its service ids and its
''' recording start and end times. F_ts2sid_all first scans forward from the start. It collects ids
''' from PAT packets (PID 0) and the earliest time from time packets (PID 0x14). Only if that pass
''' set no error does it step backward from the end to find the latest time. The ids, both times,
''' any error code and the message all come back in one ts_structure.
''' </summary>
Module モジュール_ts解析
    ''' <summary>
    ''' sid is the smallest id seen, and sid_str holds every distinct id joined by ':'. sid_count is
    ''' 2 for more than one id and 1 otherwise. err is 0 on success, or codes 1, 2, 3, 6 from the
    ''' forward scan and 11, 12, 14, 15 from the backward one, with errstr holding the text.
    ''' </summary>
    Public Structure ts_structure
        Public sid As Integer
        Public sid_str As String
        Public sid_count As Integer
        Public start_time As Date
        Public start_utime As Integer
        Public end_time As Date
        Public end_utime As Integer
        Public err As Integer
        Public errstr As String
    End Structure

    Public Function F_ts2sid_all(fullpathfilename As String) As ts_structure

        Dim epg_start_date As Date = "1858/11/17"


        Dim fs As IO.FileStream
        Dim buf() As Byte

        Dim j, ii As Integer
        Dim h As Integer = -1 'ts2strのh


        ' The open is outside any Try, so a missing or unreadable file throws to the caller.
        fs = New IO.FileStream(fullpathfilename, IO.FileMode.Open, IO.FileAccess.Read)
        ReDim buf(188 - 1)

        Dim select_sid As Integer = 0
        Dim sid_str As String = ""
        Dim m_str As String = ""


        ' start_time starts far in the future, so the first time packet found is always earlier
        ' and replaces it.
        Dim start_time As Date = "2037/12/31"
        ' Counts accepted time packets: 0 means none yet and 1 means the first was taken. It
        ' becomes 99 once a second packet falls 0 to 60 seconds after the first, and from then on
        ' further time packets are ignored.
        Dim f_get_start_time As Integer = 0 '0 or 99
        Dim f_FF_count As Integer = 0
        Dim err_num As Integer = 0
        Dim err_str As String = ""

        Dim sizereadtotal = 0


        Do
            Try
                Dim sizeread As Integer = fs.Read(buf, 0, buf.Length)
                ' A file that ends before the packets are found fails as the packet limit does.
                If sizeread < buf.Length Then err_num = 3 : Exit Do

            Catch ex As Exception
                err_num = 6
                err_str = ex.Message
                Exit Do

            End Try

            Dim sizereadnow = 0

            Dim pktype As Integer

            If buf(0) <> &H47 Then
                err_num = 1
                err_str = "ヘッダーエラー 0x47から始まっていません"
                Exit Do 'ヘッダーエラー
            End If


            Dim tot_time As Date = "1970/01/01 09:00:00"
            Dim mjd_days As Integer = 0

            ' Standard header fields: the payload-unit-start bit of byte 1, and the 13-bit PID
            ' from bytes 1 and 2.
            Dim lbPayloadUnitStart As Integer = (buf(1) And &H40) / &H40

            Dim lbPID = (buf(1) And &H1F) * &H100 + buf(2)
            ' The PID is compared as hex text. PID 0 gives "0", padded to "00", and PID 0x14 gives
            ' "14".
            Dim lbPID16 As String = Convert.ToString(lbPID, 16).PadLeft(2, "0")

            Dim lbAiruFlag As Integer = (buf(3) And &H20) / &H20
            Dim lbPayloadFlag As Integer = (buf(3) And &H10) / &H10

            Select Case lbPID16

                Case "14" 'PID=14
                    If f_get_start_time <= 1 Then 'start_timeが50年を切る以降の場合
                        sizereadnow = 2
                        mjd_days = buf(8) * &H100 + buf(9)
                        tot_time = DateAdd(DateInterval.Day, mjd_days, epg_start_date)
                        ' Each time byte is read by its hex digits, so a byte 0x23 adds 23 hours,
                        ' not 35.
                        tot_time = DateAdd(DateInterval.Hour, Val(Convert.ToString(buf(10), 16)), tot_time)
                        tot_time = DateAdd(DateInterval.Minute, Val(Convert.ToString(buf(11), 16)), tot_time)
                        tot_time = DateAdd(DateInterval.Second, Val(Convert.ToString(buf(12), 16)), tot_time)


                        'マミったらstart_timeが50年を切った場合
                        If f_get_start_time = 1 Then

                            ' Check on the second time packet: it must lie 0 to 60 seconds after
                            ' the first. First 12:00:00 and second 12:00:05 give 5 and set 99. A
                            ' second of 11:59:50 gives -10 and ends the scan with error 2.
                            Dim tot_unix As Integer = time2unix(tot_time)
                            Dim start_unix As Integer = time2unix(start_time)

                            If tot_unix - start_unix < 0 Or tot_unix - start_unix > 60 Then
                                err_num = 2
                                err_str = "録画開始時刻が不正です。1=" & start_time & " 2=" & tot_time
                                Exit Do
                            Else
                                f_get_start_time = 99
                            End If

                        End If


                        If tot_time < start_time Then
                            start_time = tot_time
                            f_get_start_time += 1
                        End If


                    End If


                Case "00" 'PID="00" パット情報
                    If f_FF_count <= 10 Then
                        ' Only a packet with pointer byte 0 that starts a section is used, which
                        ' keeps bytes 17 and 18, read as the id, at a fixed place in the table.
                        If buf(4) = 0 And lbPayloadUnitStart = 1 Then
                            sizereadnow = 3

                            Dim s_sid As String = (buf(17) * &H100 + buf(18)).ToString

                            If Val(s_sid) > 0 Then
                                ' Wrapping both strings in ':' matches whole entries only. With
                                ' sid_str "1024:10", id 102 searches ":102:" in ":1024:10:", finds
                                ' nothing and is added; id 10 is found and skipped.
                                If (":" & sid_str & ":").IndexOf(":" & s_sid & ":") < 0 Then
                                    sid_str = sid_str & m_str & s_sid
                                    m_str = ":"
                                End If



                                ' select_sid keeps the smallest positive id. f_FF_count counts
                                ' every qualifying PAT packet, repeats included, and once it
                                ' passes 10 no more PAT packets are read.
                                If Val(s_sid) < select_sid Or select_sid = 0 Then
                                    select_sid = Val(s_sid)
                                End If

                                f_FF_count += 1
                            End If

                        End If
                    End If


            End Select

            If h >= 1 Then 'リストファイル内
                pktype = 0
                If sizereadnow >= 2 Then 'パレットなど
                    Dim dump_str As String
                    For ii = 0 To 15
                        dump_str = ""
                        For j = 0 To 15
                            If ii = 11 And j = 12 Then
                                pktype = 9
                                Exit For
                            End If
                            dump_str = dump_str & Convert.ToString(buf(ii * 16 + j), 16).PadLeft(2, "0") & " "

                        Next
                        If pktype = 9 Then
                            Exit For
                        End If
                    Next
                    If sizereadnow = 2 Then
                    ElseIf sizereadnow = 3 And sid_str.Length > 0 Then
                    End If

                End If


            End If
            sizereadtotal += 1

            ' Stops after 300000 packets, or as soon as one time packet and 10 PAT hits are in. It
            ' does not wait for the 0 to 60 second check if only one time packet has been seen by
            ' then.
            If sizereadtotal >= 300000 Or (f_get_start_time >= 1 And f_FF_count >= 10) Then
                'ロープログラムを終了
                Exit Do
            End If

        Loop

        ' The message tells whether no time packet "(tot)" or too few PAT hits "(pat)" caused the
        ' limit or the end of the file.
        If sizereadtotal >= 300000 Or err_num = 3 Then
            err_num = 3
            If err_str.Length = 0 Then
                If f_get_start_time = 0 Then err_str = "必要なパケットが見つかりませんでした。(tot)"
                If f_get_start_time <> 0 Then err_str = "必要なパケットが見つかりませんでした。(pat)"

            End If
        End If


        Dim end_time As Date = "1970/01/01"

        Dim f_get_end_time As Integer = 0 '0 or 99
        Dim back_count As Integer = 1

        If err_num = 0 Then


            'ファイルの最後から解析が必要な場合
            fs.Seek(188, IO.SeekOrigin.End)

            ' If the loop runs to its end, back_count finishes at 300000, which tells the check
            ' after the loop that the limit was reached rather than an Exit For.
            For back_count = 1 To 299999

                Try
                    ' The stream starts 188 bytes past the end. Each step back of 376 bytes
                    ' followed by a 188-byte read moves one packet earlier, so the first read is
                    ' the last packet, then the one before it, and so on.
                    fs.Seek(-376, IO.SeekOrigin.Current)
                    Dim sizeread As Integer = fs.Read(buf, 0, buf.Length)

                Catch ex As Exception
                    err_num = 15
                    err_str = "[末尾から]" & ex.Message
                    Exit For

                End Try

                Dim sizereadnow = 0

                Dim pktype As Integer

                If buf(0) <> &H47 Then
                    err_num = 11
                    err_str = "[末尾から]ヘッダーエラー0x47から始まっていません"
                    Exit For
                End If


                Dim tot_time As Date = "1970/01/01 09:00:00"
                Dim mjd_days As Integer

                Dim lbPID = (buf(1) And &H1F) * &H100 + buf(2)
                Dim lbPID16 As String = Convert.ToString(lbPID, 16).PadLeft(2, "0")
                Select Case lbPID16

                    Case "14" 'PID=14
                        If f_get_end_time <= 1 Then 'start_timeが50年を切る以降の場合
                            sizereadnow = 2
                            mjd_days = buf(8) * &H100 + buf(9)
                            tot_time = DateAdd(DateInterval.Day, mjd_days, epg_start_date)
                            tot_time = DateAdd(DateInterval.Hour, Val(Convert.ToString(buf(10), 16)), tot_time)
                            tot_time = DateAdd(DateInterval.Minute, Val(Convert.ToString(buf(11), 16)), tot_time)
                            tot_time = DateAdd(DateInterval.Second, Val(Convert.ToString(buf(12), 16)), tot_time)


                            'マミったらstart_timeが50年を切った場合
                            If f_get_end_time = 1 Then

                                Dim tot_unix As Integer = time2unix(tot_time)
                                Dim end_unix As Integer = time2unix(end_time)

                                If end_unix - tot_unix < 0 Or end_unix - tot_unix > 60 Then
                                    err_num = 12
                                    err_str = "[末尾から]録画終了時刻が不正です。1=" & end_time & " 2=" & tot_time
                                    Exit For
                                Else
                                    f_get_end_time = 99
                                End If

                            End If


                            If tot_time > end_time Then
                                end_time = tot_time
                                f_get_end_time += 1
                            End If


                        End If


                End Select

                If h >= 1 Then 'リストファイル内
                    If sizereadnow = 2 Then 'パレットなど
                        pktype = 0
                        Dim dump_str As String
                        For ii = 0 To 15
                            dump_str = ""
                            For j = 0 To 15
                                If ii = 11 And j = 12 Then
                                    pktype = 9
                                    Exit For
                                End If
                                dump_str = dump_str & Convert.ToString(buf(ii * 16 + j), 16).PadLeft(2, "0") & " "

                            Next
                            If pktype = 9 Then
                                Exit For
                            End If
                        Next
                        If sizereadnow = 2 Then
                        End If

                    End If


                End If

                ' The backward scan ends at the first time packet met, so end_time is the time of
                ' the file's last such packet.
                If f_get_end_time <= 0 Then
                Else
                    Exit For
                End If

            Next

            If back_count >= 300000 Then
                err_num = 14
                If err_str.Length = 0 Then
                    If f_get_end_time = 0 Then err_str = "[末尾から]必要なパケットが見つかりませんでした。(tot)"
                    If f_get_end_time <> 0 Then err_str = "[末尾から]必要なパケットが見つかりませんでした。(pat)"

                End If
            End If

        End If


        fs.Close()

        If h >= 0 Then

            If err_str.Length > 0 Then
            End If

            If sid_str.IndexOf(":") >= 0 Then
            End If

        End If

        ' sid_str never begins with ':', so a ':' past index 0 means two or more ids. "1024:1025"
        ' gives 2; "1024" or an empty string gives 1.
        If sid_str.IndexOf(":") > 0 Then
            F_ts2sid_all.sid_count = 2
        Else
            F_ts2sid_all.sid_count = 1
        End If


        F_ts2sid_all.sid = select_sid
        F_ts2sid_all.sid_str = sid_str
        F_ts2sid_all.start_time = start_time
        ' The unix values are time2unix results moved back by 32400 seconds. When the backward
        ' scan did not run or found nothing, end_time is still 1970-01-01.
        F_ts2sid_all.start_utime = time2unix(start_time) - 32400
        F_ts2sid_all.end_time = end_time
        F_ts2sid_all.end_utime = time2unix(end_time) - 32400
        F_ts2sid_all.err = err_num
        F_ts2sid_all.errstr = err_str

    End Function

End Module
