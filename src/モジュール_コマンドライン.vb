''' <summary>
''' Splits the command-line arguments into named switches and their values, kept in the shared
''' cmd_name, cmd_value and cmd_noname. get_cmdpara must run before cmdstr2value, which only looks
''' up what it stored.
''' </summary>
Module モジュール_コマンドライン

    Public cmd_name As String(), cmd_value As String()
    Public cmd_noname As String = ""

    ''' <summary>
    ''' Arguments starting with "/" become names. Each later plain argument is appended,
    ''' space-joined, to the last name's value. Arguments before any name are space-joined into
    ''' cmd_noname.
    ''' </summary>
    Public Sub get_cmdpara()

        Dim i As Integer = 0
        Dim cs As String
        For Each cs In My.Application.CommandLineArgs
            If cs.StartsWith("/") Then

                ' Both arrays grow together, so index i pairs a name with its value. A value stays
                ' Nothing until a plain argument follows, and it then begins with a space that
                ' cmdstr2value trims.
                ReDim Preserve cmd_name(i)
                ReDim Preserve cmd_value(i)

                cmd_name(i) = Trim(cs)
                i += 1

            Else
                Try
                    If i > 0 Then
                        cmd_value(i - 1) = cmd_value(i - 1) & " " & Trim(cs)
                    ElseIf i = 0 Then
                        cmd_noname = Trim(cmd_noname & " " & Trim(cs))
                    End If
                Catch ex As Exception
                    If cmd_noname.Length = 0 Then
                        cmd_noname = cmd_noname & Trim(cs)
                    Else
                        cmd_noname = cmd_noname & " " & Trim(cs)
                    End If
                End Try

            End If

        Next


    End Sub

    ''' <summary>
    ''' The first name equal to cmdstr wins; its value comes back with quotes removed and trimmed.
    ''' An absent name gives "". For "/x 1 /y", "/x" gives "1", while "/y" gives "exist" because
    ''' Replace on its Nothing value throws.
    ''' </summary>
    Public Function cmdstr2value(cmdstr As String) As String


        Dim i As Integer
        cmdstr2value = ""

        If Not cmd_name Is Nothing Then

            For i = 0 To cmd_name.Length - 1


                If cmd_name(i) = cmdstr Then


                    Try
                        cmdstr2value = cmd_value(i)
                        Exit For
                    Catch ex As Exception

                    End Try

                End If


            Next
        End If

        Try
            cmdstr2value = Trim(cmdstr2value.Replace("""", ""))
        Catch ex As Exception
            cmdstr2value = "exist"
        End Try

    End Function

    Public Sub set_cmdpara()
    End Sub


End Module
