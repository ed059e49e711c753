''' <summary>
''' Keeps Form1.DataGridView1 in step with a text file and can push every row down one place. Cell
''' values are written only through F_set_grid, which changes a cell's colours only when a caller
''' passes them. Saving writes each row as one comma-joined shift_jis line. Loading clears the grid
''' and rebuilds one row per line, running commafix_recall on each field where saving ran commafix.
''' </summary>
Module モジュール_DataGridView

    ''' <summary>
    ''' x is the column and y the row, as in the grid's (column, row) indexer. Passing neither
    ''' colour leaves the cell's existing style untouched.
    ''' </summary>
    Public Sub F_set_grid(x As Integer, y As Integer, text As String, Optional fc As Object = Nothing, Optional bc As Object = Nothing, Optional watchout_value As Integer = 0)

        If fc Is Nothing And bc Is Nothing Then
            Form1.DataGridView1.Rows(y).Cells(x).Value = text

        ElseIf bc Is Nothing Then
            Form1.DataGridView1.Rows(y).Cells(x).Value = text
            Form1.DataGridView1(x, y).Style.ForeColor = fc

        ElseIf fc Is Nothing Then
            Form1.DataGridView1.Rows(y).Cells(x).Value = text
            Form1.DataGridView1(x, y).Style.BackColor = bc

        Else
            Form1.DataGridView1.Rows(y).Cells(x).Value = text
            Form1.DataGridView1(x, y).Style.ForeColor = fc
            Form1.DataGridView1(x, y).Style.BackColor = bc

        End If


    End Sub

    Public Sub F_Grid_1gyoushita()

        Dim y = Form1.DataGridView1.RowCount
        Dim x = Form1.DataGridView1.ColumnCount

        ' A row is added only while below max_DataGridView1_row. At the limit the last row is
        ' overwritten by the one above and its contents are lost. For example, with 3 rows and a
        ' limit of 5, a fourth row is added and rows 2, 1, 0 are copied into 3, 2, 1.
        If y < max_DataGridView1_row Then
            Form1.DataGridView1.Rows.Add(1)
            y += 1
        End If

        If y > 1 Then
            ' Copies from the bottom up so each row is read before it is overwritten; going
            ' top-down would copy row 0 into every row.
            For j = y - 1 To 1 Step -1
                For i = 0 To x - 1
                    Try
                        F_set_grid(i, j, Form1.DataGridView1.Rows(j - 1).Cells(i).Value)
                    Catch ex As Exception

                    End Try

                Next
            Next

        End If

        For i = 0 To x - 1
            Try
                F_set_grid(i, 0, "")
            Catch ex As Exception

            End Try

        Next

        Form1.DataGridView1.Refresh()

    End Sub

    Public Sub F_SAVE_DataGridView1()
        Dim y = Form1.DataGridView1.RowCount
        Dim x = Form1.DataGridView1.ColumnCount
        Dim j, i As Integer
        Dim csv As String = ""
        ' jm is empty for the first field of each line, so no line starts with a comma.
        Dim jm As String = ""
        If y > 0 And x > 0 Then

            For j = 0 To y - 1
                jm = ""
                For i = 0 To x - 1
                    Try
                        csv &= jm & commafix(Form1.DataGridView1.Rows(j).Cells(i).Value)
                        jm = ","
                    Catch ex As Exception

                    End Try

                Next
                csv &= vbCrLf
            Next

            If csv.Length > 0 Then
                str2file("Nicoj2Plus_cells.txt", csv, "shift_jis")
            End If
        End If


    End Sub

    Public Sub F_LOAD_DataGridView1()

        ' Clearing first makes the line index y equal the index of the row just added. Fields
        ' beyond the grid's columns fail inside Try and are dropped.
        Form1.DataGridView1.Rows.Clear()

        Dim get_line As String()

        Dim line() As String

        get_line = file2line("Nicoj2Plus_cells.txt", "shift_jis")

        If Not get_line Is Nothing Then
            For y = 0 To get_line.Length - 1

                line = get_line(y).Split(",")
                If Not line Is Nothing Then
                    Form1.DataGridView1.Rows.Add(1)
                    For x = 0 To line.Length - 1

                        Try
                            F_set_grid(x, y, commafix_recall(line(x)))
                        Catch ex As Exception

                        End Try

                    Next
                End If
            Next
        End If
    End Sub

End Module
