''' <summary>
''' Keeps a timestamped log text, newest entry first, trimmed to 20000 characters and shown in
''' Form1's log box after each write.
''' </summary>
Module モジュール_ログ
    Public log1 As String = ""
    Public log1_dummy As String = log1

    Public Sub log1write(ByVal s As String)
        log1 = Now & "  " & s & vbCrLf & log1
        If log1.Length > 20000 Then
            log1 = log1.Substring(0, 20000)
        End If
        Form1.TextBoxLog.Text = log1
        Form1.TextBoxLog.Refresh()
    End Sub

End Module
