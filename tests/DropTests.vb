Imports System.Reflection

' Drag and drop onto the main window, and the .ts reading it rests on.
Public Class DropTests
    Public Const Ts As String = Work & "rec.ts"

    ''' <summary>
    ''' Builds one 188-byte MPEG-TS packet. It holds the sync byte 0x47, the payload-unit-start flag
    ''' 0x40 joined with the PID's top bits, the PID's low byte, and 0x10 for payload only. data is
    ''' copied in from offset at, and the rest stays zero.
    ''' </summary>
    Private Shared Function Packet(ByVal pid As Integer, ByVal at As Integer, ParamArray data As Byte()) As Byte()
        Dim p(187) As Byte
        p(0) = &H47 : p(1) = CByte(&H40 Or (pid >> 8)) : p(2) = CByte(pid And &HFF) : p(3) = &H10
        data.CopyTo(p, at)
        Return p
    End Function

    ''' <summary>A time packet (PID 0x14) of 2011/03/13 at h:m:s, the digits in BCD as broadcast.</summary>
    Public Shared Function Time(ByVal h As Integer, ByVal m As Integer, ByVal s As Integer) As Byte()
        ' Modified Julian Date: 2011/03/13 is day 55633, which is 0xD951. bcd turns 16 into 0x16.
        Dim mjd As Integer = (New Date(2011, 3, 13) - New Date(1858, 11, 17)).Days
        Dim bcd = Function(n As Integer) CByte((n \ 10) * 16 + n Mod 10)
        ' Offset 8 comes after the pointer field, table id and section length, and starts the
        ' five-byte time field: two date bytes, then hour, minute and second.
        Return Packet(&H14, 8, CByte(mjd >> 8), CByte(mjd And &HFF), bcd(h), bcd(m), bcd(s))
    End Function

    ''' <summary>A PAT packet (PID 0) whose second program entry is sid.</summary>
    Public Shared Function Pat(ByVal sid As Integer) As Byte()
        ' Program entries begin at offset 13 and take four bytes each, so offset 17 holds the
        ' second entry's program number and the first entry stays zero.
        Return Packet(0, 17, CByte(sid >> 8), CByte(sid And &HFF))
    End Function

    Public Shared Sub MakeTs(ByVal name As String, ParamArray packets As Byte()())
        Directory.CreateDirectory(Work)
        ' Packets are written back to back, so each one starts at a multiple of 188.
        File.WriteAllBytes(name, packets.SelectMany(Function(p) p).ToArray)
    End Sub

    Public Shared Sub Drop(ParamArray paths As String())
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        ' OnDragDrop is protected, so reflection calls it on the main form with a FileDrop payload
        ' of the given paths.
        GetType(Form).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, {e})
    End Sub

    Private Shared Function Recording() As Byte()()
        ' The recording starts at 16:00:00 and ends at 16:30:00. Twelve PATs lie between, all for
        ' service 1024 except the third, which is 1032.
        Dim packets As New List(Of Byte())({Time(16, 0, 0)})
        For i = 1 To 12
            packets.Add(Pat(If(i = 3, 1032, 1024)))
        Next
        packets.Add(Time(16, 29, 55))
        packets.Add(Time(16, 30, 0))
        Return packets.ToArray
    End Function

    <Fact>
    Public Sub Dropping_a_ts_file_sets_the_date_range_from_its_recording()
        Run(Sub()
                FetchTests.Prepare()
                MakeTs(Ts, Recording())
                Drop(Ts)
                Assert.Equal("", Main.TextBox6.Text)
                Assert.Equal("2011/03/13 16:00:00", Main.TextBox8.Text)
                Assert.Equal("2011/03/13 16:30:00", Main.TextBox9.Text)
                ' 1299999600 is 400 seconds before 1300000000 (07:06:40 UTC), so it is 07:00:00
                ' UTC, shown as 16:00:00.
                Assert.Equal(1299999600, mtime_start)
                Assert.Contains("サービスID = 1024", Log())
            End Sub)
    End Sub

    <Fact>
    Public Sub Dropping_a_log_makes_it_the_comment_file_and_two_files_give_a_message()
        Run(Sub()
                FetchTests.Prepare()
                Main.TextBox6.Text = ""
                Drop(FetchTests.Log1)
                Assert.Equal(FetchTests.Log1, Main.TextBox6.Text)
                Assert.Equal("2011/03/13 16:08:20", Main.TextBox8.Text)

                Dim message = Answer("OK")
                Drop(FetchTests.Log1, Ts)
                Assert.NotNull(message())
                Assert.Equal(FetchTests.Log1, Main.TextBox6.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub Ts_reading_reports_a_bad_packet_start_and_a_start_time_jump()
        Run(Sub()
                Dim bad = Pat(1024)
                ' Clearing the first byte removes the 0x47 sync byte, and the expected result is
                ' 1.
                bad(0) = 0
                MakeTs(Ts, bad, Time(16, 0, 0))
                Assert.Equal(1, F_ts2sid_all(Ts).err)

                ' Here two time packets five minutes apart sit next to each other and give 2.
                ' Recording's 16:00:00 and 16:29:55 have twelve PATs between them and give 0.
                MakeTs(Ts, Time(16, 0, 0), Time(16, 5, 0), Pat(1024))
                Assert.Equal(2, F_ts2sid_all(Ts).err)

                MakeTs(Ts, Recording())
                Dim r = F_ts2sid_all(Ts)
                Assert.Equal(0, r.err)
                Assert.Equal("1024:1032", r.sid_str)
                Assert.Equal(2, r.sid_count)
            End Sub)
    End Sub
End Class
