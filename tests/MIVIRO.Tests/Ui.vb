Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once, as its own start does (My.Application.Run on a thread of its own, a trial
''' user when no licence file is there), and runs the tests' steps on that thread. Message boxes are
''' answered as a user would: by the next answer queued, else with their first button; their texts are kept.
''' Other modal dialogs are handed to the handler queued for them.
''' </summary>
Friend Module Ui
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Public ReadOnly Dialogs As New Queue(Of Action(Of Form))
    Private main As Form
    Private ReadOnly ready As New ManualResetEvent(False)
    Private uiThread As Thread

    Public ReadOnly Property MainForm As Global.MIVIRO.MIVIRO
        Get
            Start()
            Return CType(main, Global.MIVIRO.MIVIRO)
        End Get
    End Property

    Public Sub Start()
        If main IsNot Nothing Then Return
        ' The program starts once: when its window did not open for the first test, the others fail at once.
        If uiThread IsNot Nothing Then Throw New TimeoutException("the main window did not open")
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        uiThread = New Thread(AddressOf RunProgram)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        If Not ready.WaitOne(120000) Then Throw New TimeoutException("the main window did not open")
    End Sub

    Private Sub RunProgram()
        Dim answerer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler answerer.Tick, AddressOf Answer
        answerer.Start()
        Dim opened As EventHandler = Nothing
        opened = Sub()
                     If Application.OpenForms.Count = 0 OrElse Not TypeOf Application.OpenForms(0) Is Global.MIVIRO.MIVIRO Then Return
                     RemoveHandler Application.Idle, opened
                     ' The start asks its first question while the main window loads: it is ready once shown.
                     AddHandler Application.OpenForms(0).Shown, Sub(f, e)
                                                                    main = CType(f, Form)
                                                                    ready.Set()
                                                                End Sub
                 End Sub
        AddHandler Application.Idle, opened
        Global.MIVIRO.My.MyProject.Application.Run(New String() {})
    End Sub

    Private ReadOnly answered As New List(Of Form)
    Private ReadOnly seen As New List(Of Form)

    Private Sub Answer(sender As Object, e As EventArgs)
        ' Mono leaves an answered message box undisposed, and its finalizer fails at exit on a box that has an owner.
        For Each closed As Form In answered.Where(Function(f) Not f.Visible).ToArray()
            closed.Dispose()
            answered.Remove(closed)
        Next
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Modal OrElse Not f.Visible Then Continue For
            Dim text As String = BoxText(f)
            If text IsNot Nothing Then
                ' A user reads the box before he clicks: it is answered on the tick after the one that saw it,
                ' once the keys and focus changes that came with it have been handled.
                If Not seen.Contains(f) Then seen.Add(f) : Continue For
                seen.Remove(f)
                Messages.Add(text)
                Dim buttons As Button() = f.Controls.OfType(Of Button)().OrderBy(Function(b) b.Left).ToArray()
                ' Mono's buttons do not all carry their DialogResult: they are found by their text.
                Dim wanted As String = If(Answers.Count > 0, Answers.Dequeue().ToString(), buttons(0).Text)
                buttons.First(Function(b) b.Text = wanted).PerformClick()
                answered.Add(f)
            ElseIf Dialogs.Count > 0 Then
                Dialogs.Dequeue()(f)
            End If
        Next
    End Sub

    ''' <summary>The text of Mono's message box; Nothing for any other window.</summary>
    Private Function BoxText(ByVal f As Form) As String
        Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(text Is Nothing, Nothing, If(CStr(text.GetValue(f)), ""))
    End Function

    ''' <summary>
    ''' Runs a step on the program's thread (at once when called from it) and gives back its exception, if any.
    ''' A step held up for two minutes, by a window that nothing answers, fails its test and the ones after;
    ''' the windows open then are named, a message box with its text.
    ''' </summary>
    Public Sub Run(ByVal steps As Action)
        Start()
        If held IsNot Nothing Then Throw New TimeoutException("the program's thread is still held by an earlier step; open: " & held)
        If Not main.InvokeRequired Then steps() : Return
        Dim failure As Exception = Nothing
        Dim done = main.BeginInvoke(New Action(Sub()
                                                   Try
                                                       steps()
                                                   Catch ex As Exception
                                                       failure = ex
                                                   End Try
                                               End Sub))
        If Not done.AsyncWaitHandle.WaitOne(120000) Then
            held = String.Join(", ", Application.OpenForms.Cast(Of Form)().ToArray().Select(Function(f) f.GetType().Name & If(f.Modal, " (modal)", "") & BoxText(f)))
            Throw New TimeoutException("a step did not end in two minutes; open: " & held)
        End If
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
    End Sub

    ''' <summary>The windows open when a step did not end in two minutes: later steps fail at once.</summary>
    Private held As String

    Public Function Run(Of T)(ByVal steps As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = steps())
        Return result
    End Function

    ''' <summary>Answers the next file dialog with this file, as a user typing its name and pressing Open (or Save).</summary>
    Public Sub ChooseFile(ByVal file As String)
        Dialogs.Enqueue(Sub(f)
                            Dim boxes = AllControls(f).OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox))
                            boxes.First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                            AllControls(f).OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                        End Sub)
    End Sub

    ''' <summary>File › Open of this file, as a user picks it; a lens left open is not saved (No to the prompt).</summary>
    Public Sub OpenLens(ByVal file As String)
        If Run(Function() Global.MIVIRO.DEFINI.EditOpen) = 1 Then Answers.Enqueue(DialogResult.No)
        ChooseFile(Path.GetFullPath(file))
        Run(Sub() MainForm.Menu_Open_Lens(32).PerformClick())
    End Sub

    Public Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>What the message boxes said since message number from, in order.</summary>
    Public Function MessagesSince(ByVal from As Integer) As String()
        Return Messages.Skip(from).ToArray()
    End Function

    ''' <summary>The same, joined by "|".</summary>
    Public Function Said(ByVal from As Integer) As String
        Return String.Join("|", MessagesSince(from))
    End Function

    ''' <summary>Lets the program's thread handle what is waiting (paints, timers, dialogs).</summary>
    Public Sub Settle()
        Run(Sub() Application.DoEvents())
    End Sub

    ''' <summary>The text a Rout window draws, from the window's own builder (Copy is refused to a trial user).</summary>
    Public Function Listing(ByVal window As Form, ByVal builder As String, ParamArray flag As Object()) As String
        Dim args As Object() = New Object() {""}.Concat(flag).ToArray()
        GetType(Global.MIVIRO.Rout).GetMethod(builder, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, args)
        Return CStr(args(0))
    End Function

    ''' <summary>Clicks a cell of the lens grid and types into it.</summary>
    Public Sub TypeInto(ByVal col As Integer, ByVal row As Integer, ByVal keys As String)
        Click(col, row, MouseButtons.Left)
        Type(keys)
    End Sub

    ''' <summary>
    ''' A click on a cell (column -1: the row's header) as the mouse sends it: button down and up at the
    ''' cell's centre. A user clicks where he types, and so ends a menu that a window closed before left
    ''' active: under Mono such a menu keeps every key (Application.KeyboardCapture) until a button is pressed.
    ''' </summary>
    Public Sub Click(ByVal col As Integer, ByVal row As Integer, ByVal button As MouseButtons)
        Dim msg = GetType(Form).Assembly.GetType("System.Windows.Forms.Msg")
        Dim post = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage",
            BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        Dim down = If(button = MouseButtons.Left, &H201, &H204)
        Run(Sub()
                Dim r = MainForm.Lens.GetCellDisplayRectangle(col, row, False)
                Dim at = New IntPtr((r.Y + r.Height \ 2) << 16 Or (r.X + r.Width \ 2))
                post.Invoke(Nothing, {MainForm.Lens.Handle, [Enum].ToObject(msg, down), New IntPtr(If(down = &H201, 1, 2)), at})
                post.Invoke(Nothing, {MainForm.Lens.Handle, [Enum].ToObject(msg, down + 1), IntPtr.Zero, at})
            End Sub)
        Settle()
    End Sub

    ''' <summary>
    ''' Keys typed as a user does (SendKeys notation), one at a time, into the control that has the
    ''' focus; message boxes they raise are answered before the next key.
    ''' </summary>
    Public Sub Type(ByVal keys As String)
        Dim parse = GetType(SendKeys).GetMethod("Parse", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim queue = CType(GetType(SendKeys).GetField("keys", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Collections.Queue)
        Dim send = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("SendInput", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        For Each key As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(keys, "[+^%]*(\{[^}]+\}|.)")
            Run(Sub()
                    Dim target = Application.OpenForms.Cast(Of Form)().SelectMany(Function(f) AllControls(f)).First(Function(c) c.Focused)
                    parse.Invoke(Nothing, {key.Value})
                    send.Invoke(Nothing, {target.Handle, queue})
                    queue.Clear()
                End Sub)
            Settle()
            ' A box answered is hidden before its ShowDialog returns to the code that raised it: the key is done once no form is modal.
            For i = 1 To 100
                If Not Run(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Modal)) Then Exit For
                Threading.Thread.Sleep(100)
            Next
        Next
    End Sub
End Module
