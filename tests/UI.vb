Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the tests' WinForms work on one thread with its own message loop, where the program's main
''' form lives (My.Forms.MainForm, as My.Application shows it), beside a bus file for the cancomm
''' stand-in. Modal dialogs are answered from a timer with the answers the test queued.
''' </summary>
Friend Module UI

    Friend BusFile As String
    Friend TempFolder As String
    ''' <summary>Answers for the next dialogs, in order: a DialogResult for a message box, a String
    ''' for an input box, an Action(Of Form) for a file dialog (see ChooseFile) or any other form.</summary>
    Friend ReadOnly Answers As New Queue(Of Object)
    ''' <summary>"title: text" of each message box shown.</summary>
    Friend ReadOnly Messages As New List(Of String)

    Private marshal As Control
    Private ReadOnly handled As New HashSet(Of Form)
    Private answerTimer As System.Windows.Forms.Timer
    ''' <summary>The grid's rows (cell values) right after the program started.</summary>
    Friend StartRows As List(Of Object())

    Private ReadOnly startLock As New Object

    Private Sub Start()
        TempFolder = Path.Combine(Path.GetTempPath(), "canopener-tests-" & Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(TempFolder)
        BusFile = Path.Combine(TempFolder, "bus.txt")
        File.WriteAllLines(BusFile, {
            "SDO 3 0x1008 0 54434D",
            "SDO 3 0x6000 1 3412",
            "SDO 3 0x6001 0 00000000",
            "SDO 3 0x2001 6 00",
            "SDO 3 0x2002 2 00409C45",
            "SDO 3 0x2004 1 7B332C31377D204C696D6974202564",
            "SDO 3 0x2007 1 02",
            "SDO 3 0x2008 0 000000",
            "SDO 3 0x1800 1 83010000",
            "SDO 3 0x1800 2 FF",
            "SDO 3 0x1800 3 0000",
            "SDO 3 0x2212 3 00000000",
            "SDO 3 0x2212 4 00"})
        Environment.SetEnvironmentVariable("CANCOMM_BUS", BusFile)

        Dim ready As New ManualResetEvent(False)
        Dim thread As New Thread(
            Sub()
                marshal = New Control()
                marshal.CreateControl()
                Dim handle = marshal.Handle
                answerTimer = New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler answerTimer.Tick, AddressOf AnswerDialogs
                answerTimer.Start()
                ready.Set()
                Application.Run()
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
        ready.WaitOne()
        ' Mono's finalizers fail at exit on forms still owned by the main form.
        AddHandler AppDomain.CurrentDomain.ProcessExit,
            Sub()
                RunOnThread(Sub()
                                For Each form In Application.OpenForms.Cast(Of Form)().ToArray()
                                    form.Owner = Nothing
                                Next
                                Application.ExitThread()
                            End Sub)
                thread.Join(5000)
            End Sub
        RunOnThread(Sub()
                CANOpener.My.MySettings.Default.Reset()
                Dim form = CANOpener.My.MyProject.Forms.MainForm
                form.Show()
                Pump()
                StartRows = (From row As DataGridViewRow In form.mainDGV.Rows
                             Select (From cell As DataGridViewCell In row.Cells Select cell.Value).ToArray()).ToList()
            End Sub)
    End Sub

    ''' <summary>Runs action on the UI thread (started with the program on first use) and raises
    ''' its failure here.</summary>
    Sub Run(ByVal action As Action)
        SyncLock startLock
            If marshal Is Nothing Then Start()
        End SyncLock
        RunOnThread(action)
    End Sub

    Private Sub RunOnThread(ByVal action As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        marshal.Invoke(New Action(
            Sub()
                Try
                    action()
                Catch ex As Exception
                    failure = ExceptionDispatchInfo.Capture(ex)
                End Try
            End Sub))
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>The program's main form with an empty grid. Call on the UI thread.</summary>
    Function Main() As CANOpener.MainForm
        Dim form = CANOpener.My.MyProject.Forms.MainForm
        form.mainDGV.Rows.Clear()
        SetField(form, "gridHasBeenEdited", False)
        Messages.Clear()
        Answers.Clear()
        Pump()
        Return form
    End Function

    ''' <summary>Pumps the message loop until condition holds; False after the timeout.</summary>
    Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 5) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        Loop While DateTime.Now < deadline
        Return False
    End Function

    Sub Pump(Optional ByVal milliseconds As Integer = 100)
        WaitFor(Function() False, milliseconds / 1000)
    End Sub

    Sub AppendBus(ByVal ParamArray lines() As String)
        File.AppendAllLines(BusFile, lines)
    End Sub

    ''' <summary>Calls a member that is private to the program, as its own handlers do.</summary>
    Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim method = target.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public) _
                                     .First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Try
            Return method.Invoke(target, args)
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target)
    End Function

    Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(target, value)
    End Sub

    ''' <summary>A file dialog answer: types path as the file name (after choosing the filter, when
    ''' given) and presses Open or Save.</summary>
    Function ChooseFile(ByVal path As String, Optional ByVal filterIndex As Integer = 0) As Action(Of Form)
        Return Sub(dialog)
                   If filterIndex > 0 Then
                       dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList).SelectedIndex = filterIndex - 1
                   End If
                   dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" Or b.Text = "Save").PerformClick()
               End Sub
    End Function

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each dialog In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not dialog.Modal OrElse handled.Contains(dialog) Then Continue For
            handled.Add(dialog)
            Dim answer As Object = If(Answers.Count > 0, Answers.Peek(), Nothing)
            If dialog.GetType().Name = "MessageBoxForm" Then
                Messages.Add(dialog.Text & ": " & CStr(GetField(dialog, "msgbox_text")))
                Dim result As DialogResult
                If TypeOf answer Is DialogResult Then
                    result = CType(Answers.Dequeue(), DialogResult)
                Else
                    Select Case CType(GetField(dialog, "msgbox_buttons"), MessageBoxButtons)
                        Case MessageBoxButtons.YesNo, MessageBoxButtons.YesNoCancel : result = DialogResult.Yes
                        Case Else : result = DialogResult.OK
                    End Select
                End If
                dialog.DialogResult = result
            ElseIf TypeOf answer Is String AndAlso dialog.Controls.OfType(Of TextBox)().Any() Then
                Dim text = CStr(Answers.Dequeue())
                dialog.Controls.OfType(Of TextBox)().First().Text = text
                dialog.BeginInvoke(New Action(AddressOf CType(dialog.AcceptButton, Button).PerformClick))
            ElseIf TypeOf answer Is Action(Of Form) Then
                Dim act = CType(Answers.Dequeue(), Action(Of Form))
                dialog.BeginInvoke(New Action(Sub() act(dialog)))
            Else
                Messages.Add("Unexpected dialog: " & dialog.Text)
                dialog.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

End Module
