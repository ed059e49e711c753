Imports System.Reflection

' The history grid, the two default buttons, 閲覧.
Public Class GridTests

    ''' <summary>
    ''' Leaves exactly one selected cell in row 0, so the double-click and menu handlers act on the
    ''' chosen column.
    ''' </summary>
    Private Shared Sub Select1(ByVal column As Integer)
        Main.DataGridView1.ClearSelection()
        Main.DataGridView1.Rows(0).Cells(column).Selected = True
    End Sub

    <Fact>
    Public Sub A_history_row_survives_a_restart_and_sets_its_parameters_back()
        Run(Sub()
                FetchTests.Prepare()
                Main.TextBox5.Text = "30"
                Main.TextBox13.Text = "4"
                Main.Button1.PerformClick()
                ' Closing and then relaunching without Fresh keeps the saved files, so row 0 has
                ' to come back from them.
                Main.Close()
                Launch()
                ' The fields and the browser are moved off their values so that the restores below
                ' show.
                Main.TextBox6.Text = ""
                Main.TextBox5.Text = ""
                Browser.form2_navigate2(Path.Combine(Folder, "Nicoj2Plus.ini"))

                Select1(3)
                ' OnDoubleClick is protected, so it is invoked by reflection; with the title cell
                ' selected, the browser returns to the row's page.
                GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main.DataGridView1, {EventArgs.Empty})
                Assert.Equal(Work & "thread.html", Browser.AxWebBrowser1.LocationURL)

                Browser.form2_navigate2(Path.Combine(Folder, "Nicoj2Plus.ini"))
                Select1(0)
                ' Clicking the setpara item with cell 0 selected restores the row's parameters;
                ' 16:08:20 is unix 1300000100, the log's first chat.
                GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main.ContextMenuStrip1, {New ToolStripItemClickedEventArgs(Main.setpara)})
                Assert.Equal(FetchTests.Log1, Main.TextBox6.Text)
                Assert.Equal("2011/03/13 16:08:20", Main.TextBox8.Text)
                Assert.Equal("30", Main.TextBox5.Text)
                Assert.Equal("4", Main.TextBox13.Text)
                Assert.Equal(Work & "thread.html", Browser.AxWebBrowser1.LocationURL)
            End Sub)
    End Sub

    <Fact>
    Public Sub Default_buttons_ask_first_then_reload_or_log_a_failure()
        Run(Sub()
                ' pattern.txt starts as "[mine]", so a reload can be told apart from no change.
                Start("pattern.txt", "[mine]")
                ' Answering No leaves the pattern box as it is; Yes reloads it from
                ' pattern_default.txt.
                Answer("No")
                Main.Button12.PerformClick()
                Assert.Equal("[mine]", Main.TextBox2.Text)
                Answer("Yes")
                Main.Button12.PerformClick()
                Assert.Equal(Read(Path.Combine(Folder, "pattern_default.txt")), Main.TextBox2.Text)

                Answer("Yes")
                Main.Button16.PerformClick()
                Assert.Equal(Read(Path.Combine(Folder, "2chShift_default.txt")), Main.TextBox12.Text)

                Dim shifts As String = Path.Combine(Folder, "2chShift_default.txt")
                ' With the default file renamed away, the reload fails and logs the failure;
                ' Finally renames it back even if the assertion fails, since later tests read it.
                File.Move(shifts, shifts & ".away")
                Try
                    Answer("Yes")
                    Main.Button16.PerformClick()
                    Assert.Contains("2chShift_default.txtの読み込みに失敗しました", Log())
                Finally
                    File.Move(shifts & ".away", shifts)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub View_buttons_try_to_open_the_files_and_say_when_they_cannot()
        Run(Sub()
                FetchTests.Prepare()
                ' Mono's shell-execute opens no document, so each says it could not open the file.
                Dim message = Answer("OK")
                Main.Button7.PerformClick()
                Assert.NotNull(message())
                message = Answer("OK")
                Main.Button8.PerformClick()
                Assert.NotNull(message())
            End Sub)
    End Sub
End Class
