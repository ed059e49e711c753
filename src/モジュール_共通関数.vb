Module モジュール_共通関数
    ''' <summary>
    ''' 1 when the file exists, else 0. An empty or malformed path gives 0.
    ''' </summary>
    Public Function file_exist(ByVal path As String) As Integer
        Try
            If System.IO.File.Exists(path) Then Return 1
        Catch ex As Exception
        End Try
        Return 0
    End Function

    Private Function F_get_encoding(ByVal encname As String) As System.Text.Encoding
        ' UTF-8 is written without a byte-order mark, as the other programs that share the comment
        ' logs expect.
        If encname.ToUpper = "UTF-8" Then Return New System.Text.UTF8Encoding(False)
        Return System.Text.Encoding.GetEncoding(encname)
    End Function

    ''' <summary>
    ''' The whole text of the file in that encoding, or "" when it is missing or unreadable.
    ''' </summary>
    Public Function file2str(ByVal path As String, ByVal encname As String) As String
        Try
            Return System.IO.File.ReadAllText(path, F_get_encoding(encname))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The lines of the file (a final line break adds no empty line), or Nothing when it is missing
    ''' or unreadable.
    ''' </summary>
    Public Function file2line(ByVal path As String, ByVal encname As String) As String()
        Try
            Return System.IO.File.ReadAllLines(path, F_get_encoding(encname))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces the file's text. 1 on success, 0 on failure.
    ''' </summary>
    Public Function str2file(ByVal path As String, ByVal text As String, ByVal encname As String) As Integer
        Try
            System.IO.File.WriteAllText(path, text, F_get_encoding(encname))
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The part after the last "\", or the whole string when there is none.
    ''' </summary>
    Public Function filepath2filename(ByVal path As String) As String
        Return path.Substring(path.LastIndexOf("\") + 1)
    End Function

    ''' <summary>
    ''' The part before the last "\" followed by tail, or "" when there is no "\".
    ''' </summary>
    Public Function filepath2path(ByVal path As String, ByVal tail As String) As String
        Dim i As Integer = path.LastIndexOf("\")
        If i < 0 Then Return ""
        Return path.Substring(0, i) & tail
    End Function

    ''' <summary>
    ''' Trim that also strips tabs, CR, LF and full-width spaces at both ends.
    ''' </summary>
    Public Function trim8(ByVal s As String) As String
        Return s.Trim(" "c, ChrW(9), ChrW(13), ChrW(10), "　"c)
    End Function

    ''' <summary>
    ''' The text between the first startmark at or after index from and the next endmark after it.
    ''' "" when either mark is missing, when from is below 0, or when the end mark lies at or past
    ''' limit.
    ''' </summary>
    Public Function Instr_pickup(ByVal text As String, ByVal startmark As String, ByVal endmark As String, ByVal from As Integer, ByVal limit As Integer) As String
        If from < 0 Or from > text.Length Then Return ""
        Dim i As Integer = text.IndexOf(startmark, from)
        If i < 0 Then Return ""
        i += startmark.Length
        Dim j As Integer = text.IndexOf(endmark, i)
        If j < 0 Or j >= limit Then Return ""
        Return text.Substring(i, j - i)
    End Function

    ''' <summary>
    ''' How many times part occurs in s.
    ''' </summary>
    Public Function countstr(ByVal s As String, ByVal part As String) As Integer
        If part.Length = 0 Then Return 0
        Return (s.Length - s.Replace(part, "").Length) \ part.Length
    End Function

    ''' <summary>
    ''' 1970/01/01 00:00:00 plus seconds, with no time-zone conversion.
    ''' </summary>
    Public Function unix2time(ByVal seconds As Integer) As Date
        Return New Date(1970, 1, 1).AddSeconds(seconds)
    End Function

    ''' <summary>
    ''' Whole seconds from 1970/01/01 00:00:00 to d, with no time-zone conversion.
    ''' </summary>
    Public Function time2unix(ByVal d As Date) As Integer
        Return CInt(Math.Floor((d - New Date(1970, 1, 1)).TotalSeconds))
    End Function

    ''' <summary>
    ''' Makes the program's folder the current directory, so relative file names reach the files
    ''' beside the exe.
    ''' </summary>
    Public Sub F_set_ppath4program()
        System.IO.Directory.SetCurrentDirectory(My.Application.Info.DirectoryPath)
    End Sub

    ''' <summary>
    ''' A grid cell's value as CSV text holding no comma or line break; commafix_recall undoes it.
    ''' </summary>
    Public Function commafix(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return value.ToString.Replace("%", "%25").Replace(",", "%2C").Replace(vbCr, "%0D").Replace(vbLf, "%0A")
    End Function

    Public Function commafix_recall(ByVal text As String) As String
        Return text.Replace("%0A", vbLf).Replace("%0D", vbCr).Replace("%2C", ",").Replace("%25", "%")
    End Function

    ''' <summary>
    ''' Removes the element at index, keeping order. arr becomes a new, shorter array.
    ''' </summary>
    Public Sub resuall_ArrayRemove(ByRef arr() As resustructure, ByVal index As Integer)
        Dim shorter As New List(Of resustructure)(arr)
        shorter.RemoveAt(index)
        arr = shorter.ToArray
    End Sub

    ''' <summary>
    ''' {creation, last write, last access} times of the file.
    ''' </summary>
    Public Function F_get_filedate(ByVal path As String) As DateTime()
        Return New DateTime() {System.IO.File.GetCreationTime(path), System.IO.File.GetLastWriteTime(path), System.IO.File.GetLastAccessTime(path)}
    End Function

    ''' <summary>
    ''' Sets the creation, last write and last access times of the file to time.
    ''' </summary>
    Public Sub F_modify_filedate(ByVal path As String, ByVal time As DateTime)
        System.IO.File.SetCreationTime(path, time)
        System.IO.File.SetLastWriteTime(path, time)
        System.IO.File.SetLastAccessTime(path, time)
    End Sub
End Module
