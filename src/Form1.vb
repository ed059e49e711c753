''' <summary>
''' Main window: it drives an IE automation object (IEappl), or the Form2 browser when
''' form2_browser_on is nonzero, pulls page source for pattern-based comment extraction, and tracks
''' the selected comment file, its matching .jkl file and a start/end time range. Load closes any
''' earlier instance of the same executable. Shown then restores settings from form_status.txt,
''' pattern.txt and 2chShift.txt, opens the browser and starts Timer1, which reopens IE when its
''' source can't be read and reacts to URL changes. The TextChanged handlers copy text box values
''' into shared variables such as txtfilefullpath, mtime_start and margin1, so assigning a text box
''' changes program state too. FormClosing writes the same files back, but only once startup has set
''' Nicoj2plus_started.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Button1 and Button3 differ only in the mode passed to F_get_sure_data (1 here, 2 there).
    ''' Both act on the file name part of txtfilefullpath, which TextBox6_TextChanged keeps in step
    ''' with TextBox6.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        F_wait_IE()
        log1write("■コメント取得開始")
        F_get_sure_data(1, filepath2filename(txtfilefullpath))
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        F_wait_IE()
        log1write("■コメント除去開始")
        F_get_sure_data(2, filepath2filename(txtfilefullpath))
    End Sub

    ''' <summary>
    ''' Each tick follows one of two branches. In IE mode it checks the IE window and the current
    ''' URL; in Form2 mode it only brings Form2 back if it has been hidden.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If form2_browser_on = 0 Then
            If IEappl_on = 1 Then
                ' A source of "-1" is taken as a sign that the IE window is gone. The old
                ' reference is dropped and IE is reopened at the home page in TextBox4.
                If Get_IE_Source() = "-1" Then
                    IEappl = Nothing
                    log1write("IEを起動します")
                    F_open_IE(TextBox4.Text)
                    log1write("IEを起動しました")
                End If
            End If

            ' IEappl members can throw once the browser has closed. The error is logged and the
            ' check runs again on the next tick.
            Try
                If IEappl_on = 1 Then
                    Dim IE_url2 As String

                    IE_url2 = IEappl.LocationURL
                    ' IE_url holds the last URL seen, so the title update and suisoku_byousa run
                    ' once per navigation and not on every tick. suisoku_byousa runs here whether
                    ' or not CheckBox1 is checked.
                    If IE_url2 <> IE_url Then
                        IE_url = IE_url2
                        TextBox11.Text = IEappl.LocationName                    ''必要なところだけ実行
                        suisoku_byousa()
                    End If
                End If
            Catch ex As Exception
                log1write("URL取得に失敗しました。" & ex.Message)
            End Try
        Else
            ' If the simple browser has been hidden, it is shown again and sent back to the home
            ' page.
            If Form2.Visible = False Then
                Form2.Visible = True
                Form2.form2_navigate2(TextBox4.Text)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Looks for another running process that has the same process name and the same executable
    ''' path, compared case-insensitively. Returns the first such process, or Nothing when there is
    ''' none.
    ''' </summary>
    Public Function GetPreviousProcess() As System.Diagnostics.Process
        ' 自分のプロセスを取得する 
        Dim current As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        ' 同名のプロセスを取得する 
        Dim processes() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName(current.ProcessName)
        ' 同名のプロセスをすべて調べる 
        Dim p As System.Diagnostics.Process
        For Each p In processes
            'プロセスIDが異なれば、別のプロセスが見つかったということ 
            If p.Id <> current.Id Then
                'メインモジュールのファイル名も一致していることを確認する 
                If String.Compare(p.MainModule.FileName, current.MainModule.FileName, True) = 0 Then
                    '一致する別のプロセスが見つかった 
                    Return p
                End If
            End If
        Next p

        '同じファイル名のプロセスが見つからなかった 
        Return Nothing
    End Function

    ''' <summary>
    ''' Pattern test: loads the current page source into TextBox1, splits TextBox2 into patterns
    ''' with F_get_pattern, and runs F_convert_res in mode 1 for each pattern.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        log1write("■パターン認識テスト")
        Dim tstr As String
        Dim ptn() As String
        Dim pdr As resustructure()
        Dim ii As Integer
        Dim iesource As String

        TextBox1.Text = ""
        TextBox3.Text = ""
        F_wait_IE()
        iesource = Get_IE_Source()
        TextBox1.Text = iesource                                   '解析するHTMLテキストを設定
        pdr = Nothing
        tstr = TextBox2.Text
        ptn = F_get_pattern(tstr)
        If Not ptn Is Nothing Then
            ' Patterns run from last to first, and each call gets the full original source rather
            ' than the result of the previous pattern.
            For ii = ptn.Length - 1 To 0 Step -1                    '検索パターン数分実行
                pdr = F_convert_res(iesource, ptn(ii), 1)          '解析実行
            Next
        Else
            log1write("解析パターンが見つかりません")
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' The earlier instance is asked to close and waited for without a timeout. Its FormClosing
    ''' therefore finishes writing form_status.txt and the other settings files before this instance
    ''' reads them in Form1_Shown.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Previous As Process = GetPreviousProcess()
        If Previous IsNot Nothing Then
            Previous.CloseMainWindow()
            Previous.WaitForExit()
        End If
        ' Starts at the collapsed width used by check_show_test; Form1_Shown later widens the form
        ' if show_test is 1.
        Me.Width = Button13.Location.X + 36
        log1write(version)
    End Sub

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Each relative file name in this form is used after a call to F_set_ppath4program, as
        ' here before pattern.txt is read.
        F_set_ppath4program()
        TextBox2.Text = file2str("pattern.txt", "shift_jis")
        ' F_window_set has to come before check_show_test, because it is what loads show_test from
        ' form_status.txt.
        F_window_set()
        set_parameter()

        check_show_test()

        ' A command-line path that exists on disk overrides the saved text6 value. Assigning
        ' TextBox6 already runs TextBox6_TextChanged for .txt and .xml paths. The steps below
        ' repeat that work, and they also run for other extensions.
        get_cmdpara()
        If cmd_noname.Length > 0 And file_exist(cmd_noname) = 1 Then
            txtfilefullpath = cmd_noname
            TextBox6.Text = txtfilefullpath
            filepath = filepath2path(cmd_noname, "\")
            jklfilefullpath = F_get_jkl_filename(cmd_noname)
            TextBox7.Text = jklfilefullpath
            F_set_comment_date(TextBox6.Text)
        End If

        F_LOAD_DataGridView1()
        ' The saved 2chShift text is shown raw first and then replaced by F_set_servertime in mode
        ' 0. Button14 uses mode 1.
        TextBox12.Text = file2str("2chShift.txt", "shift_jis")
        TextBox12.Refresh()
        TextBox12.Text = F_set_servertime(TextBox12.Text, 0)

        ' This is set only after every setting has been loaded. If startup fails earlier,
        ' FormClosing will not overwrite the saved files with empty boxes.
        Nicoj2plus_started = 1

        ' Both branches make the same F_open_IE call; only the log text differs.
        If form2_browser_on = 0 Then
            log1write("IEを起動します")
            F_open_IE(TextBox4.Text)
            log1write("IEを起動しました")
        Else
            log1write("簡易ブラウザを起動します")
            F_open_IE(TextBox4.Text)
            log1write("簡易ブラウザを起動しました")
        End If
        ' The timer starts last, after the browser has been opened, so the first tick finds it
        ' running.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads form_status.txt as lines of the form "key = value", the format FormClosing writes.
    ''' Keys and values pass through trim8, lines with no "=" or an unknown key are ignored, and a
    ''' repeated key keeps its last value.
    ''' </summary>
    Public Sub F_window_set()
        Dim File = "form_status.txt"
        Dim r() As String
        Dim Line_count As Integer
        Dim line_s As String
        Dim splt() As String
        Dim ss As String

        ' When no lines come back, the designer defaults stay in place.
        r = file2line(File, "shift_jis")
        If Not r Is Nothing Then
            For Line_count = 0 To r.Length - 1
                line_s = r(Line_count)
                ' A line is cut at its first "=" only, so a value containing "=", such as a
                ' home-page URL with a query string, is kept whole.
                splt = Split(line_s, "=", 2)
                If splt.Length = 2 Then
                    ss = trim8(splt(0))
                    If ss = "text4" Then
                        TextBox4.Text = trim8(splt(1))
                    ElseIf ss = "text6" Then
                        TextBox6.Text = trim8(splt(1))
                    ElseIf ss = "text7" Then
                        TextBox7.Text = trim8(splt(1))
                    ElseIf ss = "text8" Then
                        TextBox8.Text = trim8(splt(1))
                    ElseIf ss = "text9" Then
                        TextBox9.Text = trim8(splt(1))
                    ElseIf ss = "text5" Then
                        ' Val keeps the leading number only, so "12abc" becomes "12" and empty
                        ' text becomes "0".
                        TextBox5.Text = Val(trim8(splt(1)))
                    ElseIf ss = "text10" Then
                        TextBox10.Text = Val(trim8(splt(1)))
                    ElseIf ss = "show_test" Then
                        show_test = Val(trim8(splt(1)))
                    ElseIf ss = "checkbox1" Then
                        ' The value is compared with "True", which is what Boolean.ToString writes
                        ' in FormClosing. Any other value unchecks the box.
                        If Trim(splt(1)) = "True" Then
                            CheckBox1.Checked = True
                        Else
                            CheckBox1.Checked = False
                        End If


                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets mtime_start and mtime_end from a comment file and shows them in TextBox8 and TextBox9.
    ''' Two layouts are recognised: one marked by id="Nico with a "[jk" label holding "(start-end)",
    ''' and one read from the date=" attributes of the chat elements.
    ''' </summary>
    Public Sub F_set_comment_date(ByVal txt_filename As String)

        ''nicoすれコメントファイル　<chatの前の　次の-までの数値
        Dim A1 As String
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        A1 = file2str(txt_filename, "shift_jis")
        ' A match at index 0 fails the i3 > 0 test below, so such a file falls through to the
        ' date=" layout.
        i3 = A1.IndexOf("id=" & Chr(34) & "Nico", 0)
        Dim ks As String
        Dim ke As String
        ks = ""
        ke = ""
        If file_exist(txt_filename) = 1 Then
            If i3 > 0 Then
                i1 = A1.IndexOf("</chat", i3)
                If i1 > 0 Then
                    ' Searches back from the first "</chat" after the Nico id to the nearest
                    ' "[jk". The start and end numbers are read from the parentheses after that
                    ' point.
                    i2 = A1.LastIndexOf("[jk", i1)
                    If i2 > 0 Then
                        ks = Instr_pickup(A1, "(", "-", i2, 2147400000)
                        ke = Instr_pickup(A1, "-", ")", i2, 2147400000)
                        ' Both numbers must be positive; otherwise mtime_start and mtime_end keep
                        ' their previous values.
                        If Val(ks) > 0 And Val(ke) > 0 Then
                            mtime_start = Val(ks)
                            mtime_end = Val(ke)
                            ' The display is shifted by 32400 seconds (nine hours). Setting
                            ' TextBox8 and TextBox9 fires their TextChanged handlers, which parse
                            ' the text and subtract 32400 again, so the stored values end up as
                            ' the round-tripped ones.
                            TextBox8.Text = unix2time(mtime_start + 32400)
                            TextBox9.Text = unix2time(mtime_end + 32400)
                        End If
                    End If
                End If


                'コメテコメントファイル　<chatの前の　次の"までの数値　最後のchat
            ElseIf file_exist(txtfilefullpath) = 1 Then
                Dim AA As String
                AA = file2str(txtfilefullpath, "UTF-8")
                ' The first date=" in the file gives the start, and the first date=" after the
                ' last "<chat" gives the end.
                mtime_start = Val(Instr_pickup(AA, "date=" & Chr(34), Chr(34), 0, 2147400000))
                i1 = AA.LastIndexOf("<chat")
                mtime_end = Val(Instr_pickup(AA, "date=" & Chr(34), Chr(34), i1, 2147400000))
                TextBox8.Text = unix2time(mtime_start + 32400)
                TextBox9.Text = unix2time(mtime_end + 32400)
            End If
        End If
        ' Clearing TextBox13 also clears n2shift_str through its TextChanged handler.
        TextBox13.Text = ""
    End Sub

    ''' <summary>
    ''' Finds the .jkl file for a .txt path of the form ...\jkN\&lt;number&gt;.txt. The .jkl files
    ''' are searched in the folder above jkN. Returns "" when the path doesn't fit or no file
    ''' matches.
    ''' </summary>
    Public Function F_get_jkl_filename(ByVal txt_filename As String) As String

        Dim jkl_file As String
        Dim jklpath As String
        jkl_file = ""
        If txt_filename.IndexOf(".txt") > 0 Then

            Dim l_jklstart, l_jklend As Integer
            Dim l_jklstr As String
            Dim fpath As String
            Dim fstr As String
            Dim ftime As Integer

            fpath = ""
            l_jklstr = ""
            ' l_jklstart is the last "\jk" and l_jklend the next "\" after it, so l_jklstr is that
            ' folder's name and fpath is its parent folder.
            l_jklstart = txt_filename.LastIndexOf("\jk")
            l_jklend = txt_filename.IndexOf("\", l_jklstart + 1)

            If l_jklstart > 0 And l_jklend > l_jklstart Then
                l_jklstr = Instr_pickup(txt_filename, "\", "\", l_jklstart, 2147400000)
                fpath = txt_filename.Substring(0, l_jklstart) & "\"
            End If
            ftime = 0
            Try
                ' Val reads the leading digits of the file name, so "1500000000.txt" gives
                ' 1500000000. Any failure leaves ftime at 0, which blocks the search.
                ftime = Val(txt_filename.Substring(l_jklend + 1))
            Catch ex As Exception

            End Try
            Dim file_end As Integer
            Dim nen_start As Integer

            ' The folder must be "jk" followed by a positive number ("jk1" gives 1, "jkx" gives
            ' 0), and both the parent path and the time must have been found.
            If Val(l_jklstr.Replace("jk", "")) > 0 And fpath.Length > 0 And ftime > 0 Then

                nen_start = 0
                file_end = 0


                For Each jklpath In System.IO.Directory.GetFiles(fpath, "*.jkl")

                    fstr = jklpath & Environment.NewLine


                    ' The folder name is matched as a substring anywhere in the full .jkl path, so
                    ' "jk1" also matches "jk10". The time check below narrows the match.
                    If fstr.IndexOf(l_jklstr) > 0 Then

                        ' After the last "[", the number between ")" and "." must equal ftime, and
                        ' the path must also contain "<ftime>.jkl". The first file that passes
                        ' both checks is returned.
                        file_end = fstr.LastIndexOf("[")
                        If file_end >= 0 Then
                            nen_start = Val(Instr_pickup(fstr, ")", ".", file_end, 2147400000))
                            If nen_start = ftime _
                            AndAlso fstr.IndexOf(ftime & ".jkl") >= 0 Then
                                jkl_file = trim8(fstr)
                                Exit For
                            End If

                        End If


                    End If
                Next

            End If
        End If
        Return jkl_file

    End Function

    ''' <summary>
    ''' mtime_start is reset to 0 first, so text that fails to parse leaves 0 instead of a stale
    ''' value. 32400 undoes the display shift added in F_set_comment_date.
    ''' </summary>
    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged

        mtime_start = 0
        Try
            mtime_start = time2unix(TextBox8.Text) - 32400
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The fallback 2147400000 lies just below Int32.MaxValue (2147483647).
    ''' </summary>
    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        mtime_end = 2147400000
        Try
            mtime_end = time2unix(TextBox9.Text) - 32400
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every route that changes TextBox6 passes through here: typing, the open dialog, a drop, the
    ''' grid menu or startup. Path globals are always refreshed. The .jkl lookup and the date read
    ''' run only when ".txt" or ".xml" appears in the path after its first character.
    ''' </summary>
    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged

        txtfilefullpath = TextBox6.Text
        filepath = filepath2path(txtfilefullpath, "\")
        If txtfilefullpath.IndexOf(".txt") > 0 Or txtfilefullpath.IndexOf(".xml") > 0 Then
            jklfilefullpath = F_get_jkl_filename(txtfilefullpath)
            TextBox7.Text = jklfilefullpath
            F_set_comment_date(TextBox6.Text)
            ' TextBox7 is enabled only for .txt, the only case in which F_get_jkl_filename can
            ' find a .jkl file.
            If txtfilefullpath.IndexOf(".txt") >= 0 Then
                TextBox7.Enabled = True
            Else
                TextBox7.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Whatever is typed into TextBox7 becomes the .jkl path directly, overriding the automatic
    ''' lookup.
    ''' </summary>
    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        jklfilefullpath = TextBox7.Text
    End Sub

    ''' <summary>
    ''' Saves settings only when startup reached the end of Form1_Shown. Then, in IE mode, closes IE
    ''' whatever the outcome.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Nicoj2plus_started = 1 Then


            str2file("2chShift.txt", TextBox12.Text, "shift_jis")
            Dim c1 As String
            c1 = ""
            ' Keys and the " = " separator match what F_window_set parses; trim8 strips both sides
            ' there.
            c1 = c1 & "text4 = " & trim8(TextBox4.Text) & vbCrLf
            c1 = c1 & "text6 = " & trim8(TextBox6.Text) & vbCrLf
            c1 = c1 & "text7 = " & trim8(TextBox7.Text) & vbCrLf
            c1 = c1 & "text8 = " & trim8(TextBox8.Text) & vbCrLf
            c1 = c1 & "text9 = " & trim8(TextBox9.Text) & vbCrLf
            c1 = c1 & "text5 = " & trim8(TextBox5.Text) & vbCrLf
            c1 = c1 & "text10 = " & trim8(TextBox10.Text) & vbCrLf
            c1 = c1 & "checkbox1 = " & CheckBox1.Checked.ToString() & vbCrLf
            c1 = c1 & "show_test = " & show_test.ToString() & vbCrLf
            F_set_ppath4program()
            str2file("form_status.txt", c1, "shift_jis")
            Dim c2 As String
            c2 = ""
            Try
                ' If Form2 can't be read, c2 stays empty and form2_status.txt is written empty.
                c2 = c2 & Form2.Left.ToString & "," _
                & Form2.Top.ToString & "," _
                & Form2.Width.ToString & "," _
                & Form2.Height.ToString
            Catch ex As Exception

            End Try

            str2file("form2_status.txt", c2, "shift_jis")

            str2file("pattern.txt", TextBox2.Text, "shift_jis")
            F_SAVE_DataGridView1()
        End If

        If form2_browser_on = 0 Then
            Try
                ' Any error from quit, such as IE already having closed, is ignored so that
                ' closing goes ahead.
                Call IEappl.quit
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Saves the current page source to temp.txt and opens it with the file's associated program.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Dim s As String
        F_wait_IE()
        s = Get_IE_Source()
        If Not s Is Nothing Then
            ' The length check rules out the "-1" failure value and near-empty results. The [A]
            ' and [B] log tags separate a short result from Nothing.
            If s.Length > 10 Then
                F_set_ppath4program()
                str2file("temp.txt", s, "shift_jis")
                Try
                    System.Diagnostics.Process.Start("temp.txt")
                Catch ex As Exception
                    MsgBox("データを開けませんでした。" & ex.Message)
                End Try
            Else
                log1write("IEからソースを取得できませんでした[A]")
            End If
        Else
            log1write("IEからソースを取得できませんでした[B]")
        End If

    End Sub


    ''' <summary>
    ''' Clearing both boxes fires their handlers. If the empty text fails to parse, mtime_start
    ''' becomes 0 and mtime_end becomes 2147400000.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        TextBox8.Text = ""
        TextBox9.Text = ""

    End Sub

    ''' <summary>
    ''' Re-reads the times from the comment file, replacing any hand-edited values in TextBox8 and
    ''' TextBox9.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        F_set_comment_date(TextBox6.Text)

    End Sub

    ''' <summary>
    ''' Opens the comment file with its associated program; Button8 does the same for the .jkl file.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If TextBox6.Text.Length > 0 Then
            F_set_ppath4program()
            Try
                System.Diagnostics.Process.Start(TextBox6.Text)
            Catch ex As Exception
                MsgBox("ファイルを開けませんでした。" & ex.Message)
            End Try
        End If
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        If TextBox7.Text.Length > 0 Then
            F_set_ppath4program()
            Try
                System.Diagnostics.Process.Start(TextBox7.Text)
            Catch ex As Exception
                MsgBox("ファイルを開けませんでした。" & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Choosing a file only assigns TextBox6, and TextBox6_TextChanged does the rest.
    ''' RestoreDirectory puts the working directory back, which matters because this form uses
    ''' relative file names.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        OpenFileDialog1.Title = "コメントファイルを開く"
        OpenFileDialog1.InitialDirectory = filepath
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter =
            "コメントファイル (*.xml;*.txt)|*.xml;*.txt"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.ShowReadOnly = False
        OpenFileDialog1.ReadOnlyChecked = False
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.ShowHelp = False
        Dim btn As DialogResult

        btn = OpenFileDialog1.ShowDialog()

        If btn = System.Windows.Forms.DialogResult.OK Then
            TextBox6.Text = OpenFileDialog1.FileName
        ElseIf btn = System.Windows.Forms.DialogResult.Cancel Then
            Return
        End If

    End Sub

    ''' <summary>
    ''' In IE mode F_open_IE sits inside the same Try as quit, so it is not reached when quit
    ''' throws.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If form2_browser_on = 0 Then
            Try
                Call IEappl.quit
                F_open_IE(TextBox4.Text)
            Catch ex As Exception
            End Try
        Else
            Form2.form2_navigate2(TextBox4.Text)
        End If

    End Sub

    ''' <summary>
    ''' Restores TextBox2 from pattern_default.txt once the user confirms. An empty result leaves
    ''' the current patterns in place.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim btn As DialogResult
        btn = MessageBox.Show("パターンをデフォルトに戻してもよろしいですか？", "確認", _
          MessageBoxButtons.YesNo, MessageBoxIcon.Warning, _
          MessageBoxDefaultButton.Button1)
        If btn = System.Windows.Forms.DialogResult.Yes Then
            F_set_ppath4program()
            Dim pattern_default As String
            pattern_default = file2str("pattern_default.txt", "shift_jis")
            If pattern_default.Length > 0 Then
                TextBox2.Text = pattern_default
            Else
                log1write("pattern_default.txtの読み込みに失敗しました")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Val takes the leading number, so "5s" sets 5 and non-numeric text sets 0; TextBox10 works
    ''' the same way for margin2.
    ''' </summary>
    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        margin1 = Val(TextBox5.Text)
    End Sub

    Private Sub TextBox10_TextChanged(sender As Object, e As EventArgs) Handles TextBox10.TextChanged
        margin2 = Val(TextBox10.Text)
    End Sub

    ''' <summary>
    ''' Toggles the test panel. show_test is saved to form_status.txt on close.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click

        If show_test = 1 Then
            show_test = 0
        Else
            show_test = 1
        End If
        check_show_test()

    End Sub

    ''' <summary>
    ''' Runs at startup after F_window_set and on each Button13 toggle.
    ''' </summary>
    Private Sub check_show_test()
        If show_test = 1 Then
            ' The full width is the form's MaximumSize width, 1360. The collapsed width is 657 + 36 =
            ' 693, which hides the test panel that starts at x = 684.
            Me.Width = Me.MaximumSize.Width
        Else
            Me.Width = Button13.Location.X + 36
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Handles only a single dropped file. A name ending in ".ts" goes to F_set_get_nicoj_value,
    ''' one ending in ".txt" or ".xml" goes to F_get_nicojcommedata, and anything else is ignored.
    ''' </summary>
    Private Sub Form1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        Dim paths() As String
        paths = e.Data.GetData(DataFormats.FileDrop, False)

        If Not paths Is Nothing Then
            If paths.Length = 1 Then
                ' The test uses the first occurrence of ".ts" and is case-sensitive, so ".TS", or
                ' a path with ".ts" earlier on, does not match.
                If paths(0).IndexOf(".ts") = paths(0).Length - 3 Then
                    F_set_get_nicoj_value(paths(0))
                ElseIf paths(0).IndexOf(".txt") = paths(0).Length - 4 _
                Or paths(0).IndexOf(".xml") = paths(0).Length - 4 Then
                    F_get_nicojcommedata(paths(0))
                End If

            Else
                MsgBox("複数のファイルは解析できません")
            End If
        End If
    End Sub

    '拡張子tsのファイルからサービスID及び開始終了時刻を読込
    Public Sub F_set_get_nicoj_value(ByVal s As String)
        Dim f_path As String
        Dim f_name As String
        Dim pos1 As Integer
        f_path = ""
        f_name = ""

        ' f_path is used only in log messages; the full path s goes to F_ts2sid_all.
        pos1 = s.LastIndexOf("\")
        If pos1 >= 0 Then
            Try
                f_path = s.Substring(0, pos1 + 1)
                f_name = s.Substring(pos1 + 1)
            Catch ex As Exception
                f_path = ""
                f_name = ""
                log1write("不正なファイル名です")
            End Try

        Else
            f_path = ""
            f_name = s
        End If
        If f_name.Length > 0 Then
            log1write(f_name + "を解析しています。")

            Dim ts_s As ts_structure
            ts_s = F_ts2sid_all(s)

            ''拡張子がtsの場合はサービスIDを取得

            If ts_s.err = 0 Then
                ' Clearing TextBox6 also clears txtfilefullpath through its handler, so no comment
                ' file stays selected.
                TextBox6.Text = ""

                log1write("サービスID = " & ts_s.sid)
                ' These assignments fire the TextBox8 and TextBox9 handlers, which set mtime_start
                ' and mtime_end. The service ID is only logged.
                TextBox8.Text = ts_s.start_time
                TextBox9.Text = ts_s.end_time
                log1write(f_path + f_name + "からの情報をセットしました。")
            Else

                log1write(f_name + "の解析に失敗しました。")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the file name without its last extension. For example, "show.ts" gives "show" and
    ''' "a.b.ts" gives "a.b". A path beginning with "\" (pos1 = 0) takes the second branch and keeps
    ''' that backslash.
    ''' </summary>
    Public Function F_get_bangumimei_from_filename(ByVal s As String) As String

        Dim bangumimei As String
        Dim pos1, pos2 As Integer


        bangumimei = ""

        pos1 = s.LastIndexOf("\")
        pos2 = s.LastIndexOf(".")

        If pos1 > 0 And pos2 > 0 Then
            bangumimei = Instr_pickup(s, "\", ".", pos1, 2147400000)
        ElseIf pos2 > 0 Then
            bangumimei = s.Substring(0, pos2)

        Else
            bangumimei = s
        End If
        Return bangumimei
    End Function

    ''' <summary>
    ''' Handles a dropped comment file. When the extension is exactly "xml" or "txt", TextBox6 is
    ''' set, which starts the lookups, and the dates are then read again.
    ''' </summary>
    Public Sub F_get_nicojcommedata(ByVal s As String)
        Dim f_path As String
        Dim f_name As String
        Dim pos1 As Integer
        f_path = ""
        f_name = ""

        pos1 = s.LastIndexOf("\")
        If pos1 >= 0 Then
            Try
                f_path = s.Substring(0, pos1 + 1)
                f_name = s.Substring(pos1 + 1)
            Catch ex As Exception
                f_path = ""
                f_name = ""
                log1write("不正なファイル名です")
            End Try

        Else
            f_path = ""
            f_name = s
        End If
        ' f_name is empty when the path ends in "\".
        If f_name.Length > 0 Then
            Dim n As Integer
            n = F_check_kakuchoushi(f_name)
            If n > 0 Then
                TextBox6.Text = f_path & f_name
                F_set_comment_date(f_path & f_name)
                log1write(f_path + f_name + " からの情報をセットしました。")
            Else
                log1write(f_path + f_name + " ファイルの拡張子が違います")
            End If

        Else

            log1write(f_path + f_name + " からの情報セットはできません。")
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 for "xml", 2 for "txt" and 0 otherwise, with a case-sensitive test after the last
    ''' dot. "a.XML" gives 0, "a.tar.txt" gives 2 and "noext" gives 0. Callers shown only test for a
    ''' result above 0.
    ''' </summary>
    Private Function F_check_kakuchoushi(ByVal s As String) As Integer
        Dim pos1 As Integer
        Dim kakuchoushi As String
        Dim ret As Integer
        ret = 0

        pos1 = s.LastIndexOf(".")
        If pos1 >= 0 Then
            kakuchoushi = s.Substring(pos1 + 1)
            If kakuchoushi = "xml" Then
                ret = 1
            ElseIf kakuchoushi = "txt" Then
                ret = 2
            End If
        End If
        Return ret
    End Function


    Private Sub Form1_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        ' The Copy effect is offered only for file lists, so other kinds of data don't reach
        ' Form1_DragDrop.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Copies the current browser URL into the home page box. If it can't be read, TextBox4 stays
    ''' unchanged.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        If form2_browser_on = 0 Then
            Try
                TextBox4.Text = IEappl.LocationURL
            Catch ex As Exception
            End Try
        Else
            Try
                TextBox4.Text = Form2.AxWebBrowser1.LocationURL
            Catch ex As Exception
            End Try
        End If

    End Sub


    ''' <summary>
    ''' A double-click on column 1 opens the path in column 0. A double-click on column 3 sends the
    ''' browser to the URL in column 2. Other columns do nothing.
    ''' </summary>
    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        Dim r As String
        Dim cell As DataGridViewCell

        ''選択された1つのセル以外を選んでいたら処理を抜ける
        If DataGridView1.SelectedCells.Count <> 1 Then Exit Sub

        For Each cell In DataGridView1.SelectedCells

            Select Case cell.ColumnIndex

                Case 1  'txtの場合
                    Process.Start(DataGridView1.Rows(cell.RowIndex).Cells(0).Value)

                Case 3  'URLの場合
                    r = DataGridView1.Rows(cell.RowIndex).Cells(2).Value
                    If form2_browser_on = 0 Then
                        IEappl.Navigate(r)
                    Else
                        Form2.form2_navigate2(r)
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' "setpara" loads one grid row into the text boxes and navigates to its URL.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Dim cell As DataGridViewCell

        ContextMenuStrip1.Close()

        If e.ClickedItem.Name = "setpara" Then
            ''選択された1つのセル以外を選んでいたら処理を抜ける
            If DataGridView1.SelectedCells.Count <> 1 Then
                Exit Sub
            End If

            For Each cell In DataGridView1.SelectedCells
                Try
                    ' Order matters because each assignment fires its handler. TextBox6 first runs
                    ' the .jkl lookup and the date read, and cells 4 to 6 then override them.
                    ' TextBox13 is set after F_set_comment_date has cleared it.
                    TextBox6.Text = DataGridView1.Rows(cell.RowIndex).Cells(0).Value
                    TextBox7.Text = DataGridView1.Rows(cell.RowIndex).Cells(4).Value
                    TextBox8.Text = DataGridView1.Rows(cell.RowIndex).Cells(5).Value
                    TextBox9.Text = DataGridView1.Rows(cell.RowIndex).Cells(6).Value
                    TextBox5.Text = DataGridView1.Rows(cell.RowIndex).Cells(7).Value
                    TextBox10.Text = DataGridView1.Rows(cell.RowIndex).Cells(8).Value
                    TextBox13.Text = DataGridView1.Rows(cell.RowIndex).Cells(11).Value
                    If form2_browser_on = 0 Then
                        IEappl.Navigate(DataGridView1.Rows(cell.RowIndex).Cells(2).Value)
                    Else
                        Form2.form2_navigate2(DataGridView1.Rows(cell.RowIndex).Cells(2).Value)
                    End If
                Catch ex As Exception
                End Try
            Next

        End If

    End Sub

    ''' <summary>
    ''' n2shift_text mirrors TextBox12 and n2shift_str mirrors TextBox13.
    ''' </summary>
    Private Sub TextBox12_TextChanged(sender As Object, e As EventArgs) Handles TextBox12.TextChanged
        n2shift_text = TextBox12.Text
    End Sub

    Private Sub TextBox13_TextChanged(sender As Object, e As EventArgs) Handles TextBox13.TextChanged
        n2shift_str = TextBox13.Text
    End Sub

    ''' <summary>
    ''' Same conversion as at startup, but in mode 1.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        TextBox12.Text = F_set_servertime(TextBox12.Text, 1)
    End Sub

    ''' <summary>
    ''' Nothing is opened while timecheck_txt is empty.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        If timecheck_txt.Length > 0 Then
            F_set_ppath4program()
            Try
                System.Diagnostics.Process.Start(timecheck_txt)
            Catch ex As Exception
                MsgBox("ファイルを開けませんでした。" & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checking runs suisoku_byousa straight away. Unchecking clears TextBox13 and, through its
    ''' handler, n2shift_str.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            suisoku_byousa()
        Else
            TextBox13.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' The default text is loaded as-is, without the F_set_servertime pass applied at startup.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Dim btn As DialogResult
        btn = MessageBox.Show("2chレス シフトをデフォルトに戻してもよろしいですか？", "確認", _
          MessageBoxButtons.YesNo, MessageBoxIcon.Warning, _
          MessageBoxDefaultButton.Button1)
        If btn = System.Windows.Forms.DialogResult.Yes Then
            F_set_ppath4program()
            Dim n2shift_default As String
            n2shift_default = file2str("2chShift_default.txt", "shift_jis")
            If n2shift_default.Length > 0 Then
                TextBox12.Text = n2shift_default
            Else
                log1write("2chShift_default.txtの読み込みに失敗しました")
            End If
        End If

    End Sub
End Class
