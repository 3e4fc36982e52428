Imports System.Reflection
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a program's main window on a UI thread of its own, as the program does, and drives it
''' from the test thread as a user would. A timer on the UI thread answers the modal dialogs the
''' window opens, from Answers, else with the default answer: OK or Yes for a message box, Try
''' for the licence dialog, Cancel for a file dialog, the accept button for the rest.
''' </summary>
Public NotInheritable Class Ui
    Implements IDisposable

    Public Shared ReadOnly IniPath As String = IO.Path.Combine(Application.StartupPath, Application.ProductName & ".ini")

    Public Shared ReadOnly Property PortDir As String
        Get
            Return Environment.GetEnvironmentVariable("COMMCHK_PORT_DIR")
        End Get
    End Property

    Public Shared ReadOnly Property SiteDir As String
        Get
            Return Environment.GetEnvironmentVariable("COMMCHK_SITE_DIR")
        End Get
    End Property

    ''' <summary>For a message box: OK, Cancel, Yes or No. For a file dialog: the path, "" to
    ''' cancel. For the licence dialog: Try, Exit, or a key to register.</summary>
    Public ReadOnly Answers As New Queue(Of String)
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Dialogs As New List(Of Form)
    Public ReadOnly Errors As New List(Of Exception)
    Public Form As Form
    Private ReadOnly _answered As New HashSet(Of Form)
    Private ReadOnly _shown As New ManualResetEvent(False)
    Private ReadOnly _closed As New ManualResetEvent(False)
    Private _thread As Thread
    Private Shared _current As Ui

    Shared Sub New()
        AddHandler Application.ThreadException, Sub(s, e) _current.Errors.Add(e.Exception)
    End Sub

    ''' <summary>Starts the window with the given ini file text (none: a fresh start).</summary>
    Public Shared Function Start(Of T As {Form, New})(Optional ini As String = Nothing, Optional answers As String() = Nothing) As Ui
        Dim result As New Ui()
        _current = result
        IO.File.Delete(IniPath)
        If ini IsNot Nothing Then
            IO.File.WriteAllText(IniPath, ini)
        End If
        If answers IsNot Nothing Then
            For Each a As String In answers
                result.Answers.Enqueue(a)
            Next
        End If
        Dim thread As New Thread(
            Sub()
                Dim timer As New System.Windows.Forms.Timer()
                timer.Interval = 50
                AddHandler timer.Tick, Sub(s, e) result.Answer()
                timer.Start()
                result.Form = New T()
                AddHandler result.Form.Shown, Sub(s, e) result._shown.Set()
                ' Mono's Run at times waits for ever for a quit message lost with the closed
                ' window, so the test goes on from FormClosed, and the thread is a background one.
                AddHandler result.Form.FormClosed,
                    Sub(s, e)
                        timer.Dispose()
                        ' The program leaves its dialogs to the finalizer, which under Mono fails
                        ' when the test domain unloads.
                        result.Dialogs.ForEach(Sub(d) d.Dispose())
                        result._closed.Set()
                    End Sub
                Application.Run(result.Form)
                result._closed.Set()
            End Sub)
        result._thread = thread
        thread.IsBackground = True
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        Assert.True(WaitHandle.WaitAny(New WaitHandle() {result._shown, result._closed}, 30000) <> WaitHandle.WaitTimeout, "the window did not open")
        Return result
    End Function

    ''' <summary>On the UI thread (in WaitFor or Get): no dialog of this window is shown. Forms of
    ''' earlier tests' threads do not count.</summary>
    Public ReadOnly Property OnlyTheWindowOpen As Boolean
        Get
            Return Application.OpenForms.Cast(Of Form)().Count(Function(f) Not f.InvokeRequired AndAlso f.Visible) = 1
        End Get
    End Property

    Public ReadOnly Property Closed As Boolean
        Get
            Return _closed.WaitOne(0)
        End Get
    End Property

    ''' <summary>Whether the window's Application.Run has returned, as it must for the program to end.</summary>
    Public Function RunEnded(milliseconds As Integer) As Boolean
        Return _thread.Join(milliseconds)
    End Function

    Public Function Find(name As String) As Control
        Dim found As Control() = Form.Controls.Find(name, True)
        Assert.True(found.Length = 1, "no control " & name)
        Return found(0)
    End Function

    Public Function [Get](Of T)(read As Func(Of T)) As T
        Try
            Return CType(Form.Invoke(read), T)
        Catch ex As InvalidOperationException When Closed
            ' The window closed after the caller looked, and took its handle with it: the read runs
            ' here, as WaitFor's last check does.
            Return read()
        End Try
    End Function

    Public Function Text(name As String) As String
        Return [Get](Function() Find(name).Text)
    End Function

    ''' <summary>Queues the action on the UI thread and returns once it has begun, not ended, since
    ''' it may open a dialog or run the program's loop. Mono can run actions queued from another
    ''' thread out of order, so the next one is queued only after this one has begun.</summary>
    Public Sub [Do](action As Action)
        Dim begun As New ManualResetEvent(False)
        Form.BeginInvoke(New Action(
            Sub()
                begun.Set()
                action()
            End Sub))
        Assert.True(begun.WaitOne(20000), "the window did not take the action")
    End Sub

    ''' <summary>Clicks a button, checkbox or menu item, the last found by its field name.</summary>
    Public Sub Click(name As String)
        [Do](
            Sub()
                Dim found As Control() = Form.Controls.Find(name, True)
                Dim target As Object
                If found.Length > 0 Then
                    target = found(0)
                ElseIf Form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing Then
                    ' A WithEvents field stands behind a property of its name.
                    target = Form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
                Else
                    target = Form.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
                End If
                If TypeOf target Is CheckBox Then
                    DirectCast(target, CheckBox).Checked = Not DirectCast(target, CheckBox).Checked
                ElseIf TypeOf target Is Button Then
                    DirectCast(target, Button).PerformClick()
                ElseIf TypeOf target Is ToolStripItem Then
                    DirectCast(target, ToolStripItem).PerformClick()
                Else
                    DirectCast(target, MenuItem).PerformClick()
                End If
            End Sub)
    End Sub

    ''' <summary>Chooses the port (1: COM1, the loopback plug) and checks Connect; waits until
    ''' Send is enabled.</summary>
    Public Sub Connect(Optional port As Integer = 1)
        [Select]("comboPort", port)
        Click("checkConnect")
        Assert.True(WaitFor(Function() Find("buttonWrite").Enabled), "not connected")
    End Sub

    ''' <summary>Unchecks Connect and waits until the UI thread has left the loop that Connect ran
    ''' there (Thread OFF): under Mono, a window closed inside its DoEvents leaves Run waiting.</summary>
    Public Sub Disconnect()
        Click("checkConnect")
        Assert.True(WaitFor(Function() Find("comboPort").Enabled AndAlso Not Environment.StackTrace.Contains("beginCommLoop")), "not disconnected")
    End Sub

    ''' <summary>Sets a text box's text and leaves it, as typing and tabbing away does.</summary>
    Public Sub Type(name As String, value As String)
        [Do](
            Sub()
                Dim box As Control = Find(name)
                box.Focus()
                box.Text = value
                Form.SelectNextControl(box, True, True, True, True)
            End Sub)
    End Sub

    Public Sub [Select](name As String, index As Integer)
        [Do](Sub() DirectCast(Find(name), ComboBox).SelectedIndex = index)
    End Sub

    Public Function WaitFor(condition As Func(Of Boolean), Optional milliseconds As Integer = 5000) As Boolean
        Dim [end] As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        Do While DateTime.Now < [end]
            If Closed OrElse [Get](condition) Then
                Return Not Closed OrElse condition()
            End If
            Thread.Sleep(20)
        Loop
        Return False
    End Function

    Public Function WaitForMessage(start As String, Optional milliseconds As Integer = 5000) As Boolean
        Return WaitFor(Function() Messages.Exists(Function(m) m.StartsWith(start)), milliseconds)
    End Function

    Private Sub Answer()
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If dialog Is Form OrElse dialog.InvokeRequired OrElse Not dialog.Visible OrElse _answered.Contains(dialog) OrElse Not dialog.Modal Then
                Continue For
            End If
            _answered.Add(dialog)
            Dim reply As String = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
            Dim click As Action = Nothing
            Select Case dialog.GetType().Name
                Case "MessageBoxForm"
                    ' A message counts once its box is gone and the program has the answer, so that the
                    ' test's next step cannot run inside the box's modal loop.
                    Dim message As String = CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                    AddHandler dialog.HandleDestroyed, Sub() Messages.Add(message)
                    For Each c As Control In dialog.Controls
                        Dim b As Button = TryCast(c, Button)
                        If b IsNot Nothing AndAlso (b.Text = reply OrElse (reply Is Nothing AndAlso click Is Nothing)) Then
                            click = AddressOf b.PerformClick
                        End If
                    Next
                Case "FormDlgLicense"
                    Dialogs.Add(dialog)
                    reply = If(reply, "Try")
                    If reply = "Try" OrElse reply = "Exit" Then
                        click = AddressOf DirectCast(dialog.Controls.Find("button" & reply, True)(0), Button).PerformClick
                    Else
                        click = Sub()
                                    dialog.Controls.Find("textLicenseKey", True)(0).Text = reply
                                    DirectCast(dialog.Controls.Find("buttonRegister", True)(0), Button).PerformClick()
                                    _answered.Remove(dialog)
                                End Sub
                    End If
                Case "DialogForm"
                    ' Mono lists the folder on a worker that then invokes on the dialog; answered
                    ' before that, the dialog is gone and the worker's exception ends the whole run.
                    Const flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                    For Each view As Control In dialog.Controls.Cast(Of Control)().Where(Function(v) v.GetType().Name = "MWFFileView")
                        Dim vfs As Object = view.GetType().GetFields(flags).First(Function(f) f.FieldType.Name = "MWFVFS").GetValue(view)
                        DirectCast(vfs.GetType().GetFields(flags).First(Function(f) f.FieldType Is GetType(Thread)).GetValue(vfs), Thread)?.Join(10000)
                    Next
                    If Not String.IsNullOrEmpty(reply) Then
                        For Each c As Control In dialog.Controls
                            If c.GetType() Is GetType(ComboBox) AndAlso DirectCast(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                                c.Text = reply
                            End If
                        Next
                        click = AddressOf DirectCast(dialog.AcceptButton, Button).PerformClick
                    Else
                        click = AddressOf DirectCast(dialog.CancelButton, Button).PerformClick
                    End If
                Case Else
                    Dialogs.Add(dialog)
                    click = AddressOf DirectCast(dialog.AcceptButton, Button).PerformClick
            End Select
            dialog.BeginInvoke(click)
        Next
    End Sub

    ''' <summary>Closes the window (answering its confirmation with OK) and fails the test on any
    ''' exception the window's handlers threw.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Closed Then
            ' Under Mono, a window closed under a dialog still open leaves Application.Run waiting.
            WaitFor(Function() OnlyTheWindowOpen, 20000)
            [Do](Sub() Form.Close())
        End If
        Assert.True(_closed.WaitOne(20000), "the window did not close")
        ' A thread left running its loop would share Mono's X connection and input method with the
        ' next test's window, and that at times crashes mono.
        Assert.True(RunEnded(10000), "the window's thread did not end")
        Assert.Empty(Errors)
    End Sub

End Class
