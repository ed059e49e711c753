''' <summary>
''' Loads startup settings from Nicoj2Plus.ini into the shared setting fields and Form2's bookmark
''' buttons and checks them, closing Form1 when something is wrong. set_parameter first checks that
''' the file exists, then calls read_ini, which reads the file as Shift_JIS lines, strips comments,
''' splits each line at its first "=" and assigns each recognised key. read_ini returns a count of
''' the required keys it met, and set_parameter treats a count of 2 or less as missing items. After
''' reading, set_parameter checks the colour list when colour messages are on and restores the
''' default line break allowance.
''' </summary>
Module モジュール_初期設定
    Public Sub set_parameter()
        Dim er4_str As String = ""
        Dim er5 As Integer = 0
        If file_exist("Nicoj2Plus.ini") <= 0 Then
            MsgBox("Nicoj2Plus.iniが見つかりません。")
            ' Close does not leave this method, so the colour and allow_br checks below still run.
            Form1.Close()
        Else
            ' Six keys are counted, and a repeated key counts again: an ini with only colorset and
            ' allow_br gives 2 and closes Form1, while adding max_1message_length gives 3 and
            ' passes.
            er5 = read_ini()
            If er5 <= 2 Then
                MsgBox("Nicoj2Plus.iniの項目が不足しています。")
                Form1.Close()
            End If
        End If

        If colormessage_2ch = 1 Then
            If colorset Is Nothing Then
                er4_str = "色が指定されていません。"
            Else
                ' The joined text is empty only when every entry is empty, as with "colorset=" or
                ' "colorset={}", which each give a single empty entry.
                If String.Join("", colorset).Length = 0 Then
                    er4_str = "色が指定されていません。"
                End If
            End If
        End If

        ' 0 comes from an allow_br value that Val reads as 0, such as a non-number; an absent key
        ' leaves the default 3.
        If allow_br = 0 Then
            allow_br = 3
        End If

        If er4_str.Length > 0 Then
            MsgBox(er4_str & "Nicoj2Plus.iniを確認してください。")
            Form1.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns how many counted keys were read, 0 when file2line gives Nothing, or the count
    ''' reached so far when an exception closes Form1.
    ''' </summary>
    Public Function read_ini() As Integer
        Dim i, j As Integer
        Dim no_data_check As Integer = 0
        Dim input_key_str As String
        Dim input_data_str As String
        Dim input_lines2() As String
        input_key_str = ""
        input_lines2 = file2line("Nicoj2Plus.ini", "shift_jis")

        Dim str1() As String
        Dim str2() As String

        Try
            If input_lines2 Is Nothing Then
                Exit Try
            Else
                If input_lines2.Length > 0 Then
                    For i = 0 To input_lines2.Length - 1
                        input_lines2(i) = trim8(input_lines2(i))
                        ' A ";" or "#" anywhere in the line starts a comment, so no value can hold
                        ' either: a bookmark value of a#b keeps only a.
                        If input_lines2(i).IndexOf(";") >= 0 Then
                            input_lines2(i) = input_lines2(i).Substring(0, input_lines2(i).IndexOf(";"))
                        End If
                        If input_lines2(i).IndexOf("#") >= 0 Then
                            input_lines2(i) = input_lines2(i).Substring(0, input_lines2(i).IndexOf("#"))
                        End If
                        ' Lines without "=" give a single part and are skipped. A line is cut at its
                        ' first "=" only, so a value such as a bookmark URL may hold "=".
                        str1 = input_lines2(i).Split(New Char() {"="c}, 2)
                        If str1 Is Nothing Then
                            Continue For
                        Else
                            If str1.Length > 1 Then
                                For j = 0 To str1.Length - 1
                                    str1(j) = trim8(str1(j))
                                Next j
                                ' Keys must match exactly, including case; any other key is
                                ' ignored and not counted.
                                Select Case str1(0)
                                    Case "max_1message_length"
                                        ' Val reads the leading number, so "300px" gives 300 and
                                        ' "abc" gives 0.
                                        max_1message_length = Val(str1(1))
                                        no_data_check += 1
                                    Case "colormessage_2ch"
                                        colormessage_2ch = Val(str1(1))
                                        no_data_check += 1
                                    Case "allcolorstr"
                                        allcolorstr = str1(1)
                                        no_data_check += 1
                                    Case "colorset"
                                        ' Brackets are dropped so "{pink,orange}" gives the same
                                        ' two entries as "pink,orange".
                                        str1(1) = str1(1).Replace("{", "").Replace("}", "").Replace("(", "").Replace(")", "")
                                        str2 = str1(1).Split(","c)
                                        ' Split never returns Nothing. An empty value still gives
                                        ' one empty entry, which set_parameter reports as no colours.
                                        If str2 Is Nothing Then
                                        Else
                                            If str2.Length > 0 Then
                                                ' The array is resized to the new item count, so two
                                                ' listed colours replace the thirteen defaults with
                                                ' just those two.
                                                ReDim Preserve colorset(str2.Length - 1)
                                                For j = 0 To str2.Length - 1
                                                    colorset(j) = trim8(str2(j))
                                                Next j
                                            End If
                                        End If
                                        ' Counted even when every colour is empty; the emptiness
                                        ' check is left to set_parameter.
                                        no_data_check += 1
                                    Case "allow_br"
                                        allow_br = Val(str1(1))
                                        no_data_check += 1
                                    Case "timecheck_txt"
                                        timecheck_txt = trim8(str1(1))
                                        no_data_check += 1
                                    Case "innerBrowser"
                                        ' Not counted toward the required keys.
                                        form2_browser_on = Val(str1(1))
                                    Case "bookmark1"
                                        ' The value is "URL,label": the part before the first
                                        ' comma becomes the bookmark and makes the button visible;
                                        ' a label is set only when there is exactly one comma, so
                                        ' "a,b,c" keeps the button's own text.
                                        str2 = str1(1).Split(","c)
                                        ' An empty URL part leaves both the button and the
                                        ' bookmark field unchanged.
                                        If Trim(str2(0)).Length > 0 Then
                                            Form2.Button2.Visible = True
                                            bookmark1 = Trim(str2(0))
                                            If str2.Length = 2 Then
                                                ' The label is used untrimmed, so a space after the
                                                ' comma shows on the button.
                                                Form2.Button2.Text = str2(1)
                                            End If
                                        End If
                                    ' bookmark2 to bookmark6 repeat the same rules for Button3 to
                                    ' Button7.
                                    Case "bookmark2"
                                        str2 = str1(1).Split(","c)
                                        If Trim(str2(0)).Length > 0 Then
                                            Form2.Button3.Visible = True
                                            bookmark2 = Trim(str2(0))
                                            If str2.Length = 2 Then
                                                Form2.Button3.Text = str2(1)
                                            End If
                                        End If
                                    Case "bookmark3"
                                        str2 = str1(1).Split(","c)
                                        If Trim(str2(0)).Length > 0 Then
                                            Form2.Button4.Visible = True
                                            bookmark3 = Trim(str2(0))
                                            If str2.Length = 2 Then
                                                Form2.Button4.Text = str2(1)
                                            End If
                                        End If
                                    Case "bookmark4"
                                        str2 = str1(1).Split(","c)
                                        If Trim(str2(0)).Length > 0 Then
                                            Form2.Button5.Visible = True
                                            bookmark4 = Trim(str2(0))
                                            If str2.Length = 2 Then
                                                Form2.Button5.Text = str2(1)
                                            End If
                                        End If
                                    Case "bookmark5"
                                        str2 = str1(1).Split(","c)
                                        If Trim(str2(0)).Length > 0 Then
                                            Form2.Button6.Visible = True
                                            bookmark5 = Trim(str2(0))
                                            If str2.Length = 2 Then
                                                Form2.Button6.Text = str2(1)
                                            End If
                                        End If
                                    Case "bookmark6"
                                        str2 = str1(1).Split(","c)
                                        If Trim(str2(0)).Length > 0 Then
                                            Form2.Button7.Visible = True
                                            bookmark6 = Trim(str2(0))
                                            If str2.Length = 2 Then
                                                Form2.Button7.Text = str2(1)
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    Next i
                End If
            End If
        Catch E As Exception
            ' Any exception here closes Form1 and ends reading, so later lines are skipped.
            Form1.Close()
        End Try

        Return no_data_check
    End Function
End Module
