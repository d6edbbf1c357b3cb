Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: one thread runs every form, as the program's own UI thread does; the modal
''' dialogs that the code raises (MsgBox, InputBox) are answered by a timer on that thread.
''' </summary>
Public Module Ui
    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private ReadOnly Timers As New List(Of Windows.Forms.Timer)
    Private ReadOnly Worker As Thread = StartWorker()
    Public ReadOnly DataDir As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(Ui).Assembly.CodeBase).LocalPath), "data")

    Private Function StartWorker() As Thread
        Dim t As New Thread(Sub()
                                For Each a As Action In Work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Runs body on the UI thread, then closes every form it left open; what body throws is
    ''' thrown again here.
    ''' </summary>
    Public Sub Run(body As Action)
        Dim err As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             err = ex
                         Finally
                             For Each t As Windows.Forms.Timer In Timers
                                 t.Dispose()
                             Next
                             Timers.Clear()
                             For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                 f.Dispose()
                             Next
                             done.Set()
                         End Try
                     End Sub)
            If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("the UI thread did not finish")
        End Using
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    ''' <summary>
    ''' Answers the next modal dialogs in turn. An answer is the text of the button to press,
    ''' or "text|button" to type text into an input box first. The captions of the dialogs
    ''' answered are added to the list returned.
    ''' </summary>
    Public Function Answer(ParamArray answers() As String) As List(Of String)
        Dim said As New List(Of String)
        Dim left As New Queue(Of String)(answers)
        Dim seen As New HashSet(Of Form)
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If left.Count = 0 Then Exit For
                    If Not f.Modal OrElse Not f.Visible OrElse seen.Contains(f) Then Continue For
                    seen.Add(f)
                    said.Add(f.Text)
                    Dim a() As String = left.Dequeue().Split("|"c)
                    Dim controls = AllControls(f)
                    If a.Length > 1 Then controls.OfType(Of TextBox).First().Text = a(0)
                    controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = a.Last()).PerformClick()
                Next
            End Sub
        Timers.Add(timer)
        timer.Start()
        Return said
    End Function

    Private Function AllControls(c As Control) As List(Of Control)
        Dim all As New List(Of Control)
        For Each child As Control In c.Controls
            all.Add(child)
            all.AddRange(AllControls(child))
        Next
        Return all
    End Function

    ''' <summary>
    ''' A new empty folder without dots in its path, as FileName cuts names at the first dot.
    ''' </summary>
    Public Function NewDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "fl3l" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Reads a sample structure file and sets its automatic start points (inflow nodes, midside
    ''' nodes included), as FL3LDat1's 設定 does; DirOpen becomes a new folder.
    ''' </summary>
    Public Sub LoadSample(name As String)
        DirOpen = NewDir()
        Fstruct = Path.Combine(DataDir, name & ".dat")
        Fy = Path.Combine(DataDir, name & ".rep")
        DfileInput2U(Fstruct)
        KindFLSet = 2
        Nskip = 0
        Using d As New FL3LDat1
            d.FLSetData()
        End Using
        KdataChange = 0
        KE3DCut(1) = 0
    End Sub

    ''' <summary>
    ''' Copies the sample's structure file to a new folder and writes its results file there with
    ''' each line passed through change (Nothing drops the line); returns the path without ending.
    ''' </summary>
    Public Function Altered(name As String, change As Func(Of String, String)) As String
        Dim d As String = Path.Combine(NewDir(), name)
        File.Copy(Path.Combine(DataDir, name & ".dat"), d & ".dat")
        File.WriteAllLines(d & ".rep", File.ReadAllLines(Path.Combine(DataDir, name & ".rep")).Select(change).Where(Function(l) l IsNot Nothing))
        Return d
    End Function

    ''' <summary>
    ''' Runs body on a thread of its own and throws again what it throws; a body still running
    ''' after ten seconds hangs, and fails the test instead of stalling the run.
    ''' </summary>
    Public Sub Within(body As Action)
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    err = ex
                                End Try
                            End Sub)
        t.IsBackground = True
        t.Start()
        If Not t.Join(TimeSpan.FromSeconds(10)) Then Throw New TimeoutException("the call hangs")
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    ''' <summary>Sends a mouse event of the picture box to the handler of the drawing form.</summary>
    Public Sub Mouse(view As Form, handler As String, button As MouseButtons, x As Integer, y As Integer)
        Invoke(view, "PictureBox1_Mouse" & handler, view.Controls.Find("PictureBox1", True)(0), New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    ''' <summary>Calls a private member of a form, such as an event handler.</summary>
    Public Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, args)
    End Function

    ''' <summary>Reads a private field of a form.</summary>
    Public Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(target)
    End Function

    ''' <summary>The open form of type T.</summary>
    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function
End Module
