''' <summary>
''' Builds "njp_"-prefixed output names and renames or moves files, logging the result.
''' </summary>
Module モジュール_コメントをファイル保存
    ''' <summary>
    ''' Only the part after the last backslash gets the prefix: "C:\rec\a.ts" becomes
    ''' "C:\rec\njp_a.ts" and "a.ts" becomes "njp_a.ts".
    ''' </summary>
    Public Function F_make_njp_filename(filename As String) As String

        Dim filenameonly As String = ""
        Dim path As String = ""

        Dim i As Integer = filename.LastIndexOf("\")
        If i >= 0 Then
            path = filename.Substring(0, i + 1)
            filename = filename.Substring(i + 1)
        End If

        filename = path & "njp_" & filename
        F_make_njp_filename = filename

    End Function

    ''' <summary>
    ''' Returns 1 when IO.File.Move succeeds. It returns 0 when the paths are equal, either is
    ''' empty, or the move throws, for instance because the target exists. Any nonzero silent
    ''' suppresses the log lines.
    ''' </summary>
    Public Function F_move_file(s0 As String, s1 As String, silent As Integer) As Integer

        F_move_file = 0

        If s1 <> s0 And s0.Length > 0 And s1.Length > 0 Then
            Dim path0 As String = ""
            Dim path1 As String = ""

            Dim i As Integer = s0.LastIndexOf("\")
            If i > 0 Then
                path0 = s0.Substring(0, i + 1)
                s0 = s0.Substring(i + 1)
            End If

            Dim j As Integer = s1.LastIndexOf("\")
            If j > 0 Then
                path1 = s1.Substring(0, j + 1)
                s1 = s1.Substring(j + 1)
            End If

            ' The folders are split off only to choose between the rename and move messages; the
            ' move itself receives the rejoined full paths.
            If path0 = path1 Then
                Try
                    IO.File.Move(path0 & s0, path1 & s1)
                    If silent = 0 Then log1write(s0 & " を " & s1 & " に名前変更しました。")
                    F_move_file = 1
                Catch ex As Exception
                    If silent = 0 Then log1write(s0 & " から " & s1 & " への名前変更に失敗しました。" & ex.Message)
                End Try
            Else
                Try
                    IO.File.Move(path0 & s0, path1 & s1)
                    If silent = 0 Then log1write(s0 & " を " & s1 & " に移動しました。")
                    F_move_file = 1
                Catch ex As Exception
                    If silent = 0 Then log1write(s0 & " から " & s1 & " への移動に失敗しました。" & ex.Message)
                End Try
            End If



        End If


    End Function

End Module
