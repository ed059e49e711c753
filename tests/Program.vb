Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports System.Linq

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts and drives the program as a person would, on one thread: its forms are the default
''' instances, which belong to the thread that first uses them.
''' </summary>
Friend Module Program
    Private ReadOnly queue As New BlockingCollection(Of Action)
    Private ReadOnly worker As Threading.Thread = StartWorker()

    ''' <summary>The program's folder, where it reads and writes its own files.</summary>
    Public ReadOnly Folder As String = Path.GetDirectoryName(GetType(Nicoj2Plus.Form1).Assembly.Location)
    ''' <summary>A folder for comment logs and pages, named Windows-style as the program splits paths at "\".</summary>
    Public Const Work As String = "\tmp\nj2p_test\"
    Public ReadOnly SavedFiles As String() = {"2chShift.txt", "form_status.txt", "form2_status.txt", "pattern.txt", "Nicoj2Plus_cells.txt"}

    Private Function StartWorker() As Threading.Thread
        Dim t As New Threading.Thread(Sub()
                                          For Each a In queue.GetConsumingEnumerable()
                                              a()
                                          Next
                                      End Sub)
        t.IsBackground = True
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>Runs a test's body on the program's thread.</summary>
    Public Sub Run(ByVal body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Using done As New Threading.ManualResetEventSlim
            queue.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ExceptionDispatchInfo.Capture(ex)
                         End Try
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Public ReadOnly Property Main As Nicoj2Plus.Form1
        Get
            Return Nicoj2Plus.My.MyProject.Forms.Form1
        End Get
    End Property

    Public ReadOnly Property Browser As Nicoj2Plus.Form2
        Get
            Return Nicoj2Plus.My.MyProject.Forms.Form2
        End Get
    End Property

    Public Sub Pump(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    ''' <summary>
    ''' A fresh start: the files that closing writes are removed (any given here are written
    ''' instead), the work folder is emptied, and the main window is shown until its timer runs.
    ''' </summary>
    Public Sub Start(ParamArray files As String())
        Fresh(files)
        Launch()
    End Sub

    Public Sub Fresh(ParamArray files As String())
        If Main.Visible Then Main.Close()
        For Each name In SavedFiles
            File.Delete(Path.Combine(Folder, name))
        Next
        ' The program's module state as a new process has it.
        n2shift_str = "" : n2shift_text = "" : n2shift_s = 0 : margin1 = 0 : margin2 = 0 : show_test = 1 : log1 = ""
        mtime_start = 0 : mtime_end = 2147400000 : txtfilefullpath = "" : jklfilefullpath = "" : filepath = ""
        cmd_noname = "" : IE_url = ""
        If Directory.Exists(Work) Then Directory.Delete(Work, True)
        Directory.CreateDirectory(Work)
        For i = 0 To files.Length - 1 Step 2
            Write(Path.Combine(Folder, files(i)), files(i + 1))
        Next
    End Sub

    ''' <summary>Shows the main window as the program's start does, keeping the files there are.</summary>
    Public Sub Launch()
        Nicoj2Plus.Nicoj2plus_started = 0
        Dim form As Nicoj2Plus.Form1 = Main
        form.Show()
        Dim until As Date = Now.AddSeconds(30)
        Do While Not form.Timer1.Enabled And Not form.IsDisposed And Now < until
            Application.DoEvents()
        Loop
        Pump(100)
    End Sub

    ''' <summary>Runs body with Nicoj2Plus.ini as change makes it, and puts the file back after.</summary>
    Public Sub WithSettings(ByVal change As Func(Of String, String), ByVal body As Action)
        Dim ini As String = Path.Combine(Folder, "Nicoj2Plus.ini")
        Dim settings As String = Read(ini)
        Try
            Write(ini, change(settings))
            body()
        Finally
            Write(ini, settings)
        End Try
    End Sub

    Public Sub Write(ByVal name As String, ByVal text As String, Optional ByVal encoding As String = "shift_jis")
        Directory.CreateDirectory(Path.GetDirectoryName(name))
        File.WriteAllText(name, text, System.Text.Encoding.GetEncoding(encoding))
    End Sub

    Public Function Read(ByVal name As String, Optional ByVal encoding As String = "shift_jis") As String
        Return File.ReadAllText(name, System.Text.Encoding.GetEncoding(encoding))
    End Function

    ''' <summary>
    ''' Clicks the button captioned answer on the next message box that opens, as its user would.
    ''' Returns a function that gives the box's text once it has been answered.
    ''' </summary>
    Public Function Answer(ByVal caption As String, Optional ByVal typed As String = Nothing) As Func(Of String)
        Dim seen As String = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f IsNot Main And f IsNot Browser Then
                                           Dim all As New List(Of Control)({f})
                                           For i = 0 To Integer.MaxValue
                                               If i >= all.Count Then Exit For
                                               all.AddRange(all(i).Controls.Cast(Of Control))
                                           Next
                                           For Each c As Control In all
                                               seen &= c.Text & vbLf
                                               If typed IsNot Nothing And TypeOf c Is ComboBox Then c.Text = typed
                                           Next
                                           For Each c As Control In all
                                               If TypeOf c Is Button And c.Text.Contains(caption) Then
                                                   timer.Stop()
                                                   CType(c, Button).PerformClick()
                                                   Return
                                               End If
                                           Next
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return Function() seen
    End Function

    Public Function Log() As String
        Return Main.TextBoxLog.Text
    End Function
End Module
