Imports System.Diagnostics
Imports System.Reflection
Imports System.Threading
Imports Xunit

''' <summary>Steps the tests here take on FormMain as a user does.</summary>
Public Module Steps

    ''' <summary>Chooses the port (1 is COM1, the loopback plug) and checks Connect.</summary>
    Public Sub Connect(ui As Ui, Optional index As Integer = 1)
        ui.Select("comboPort", index)
        ui.Click("checkConnect")
        Assert.True(ui.WaitFor(Function() ui.Find("buttonWrite").Enabled), "not connected")
    End Sub

    ''' <summary>Unchecks Connect and waits until the UI thread has left the loop. With Thread OFF
    ''' the loop runs on the UI thread, and under Mono a window closed from inside its DoEvents
    ''' disappears but leaves Application.Run waiting for ever, so tests disconnect first.</summary>
    Public Sub Disconnect(ui As Ui)
        ui.Click("checkConnect")
        Assert.True(ui.WaitFor(Function() ui.Find("comboPort").Enabled AndAlso Not New StackTrace().ToString().Contains("beginCommLoop")), "not disconnected")
    End Sub

    ''' <summary>Types the text into the send box and presses Send.</summary>
    Public Sub Send(ui As Ui, text As String)
        ui.Type("textDataW", text)
        ui.Click("buttonWrite")
    End Sub

    ''' <summary>Waits for a message box that starts with the text, and until it and every other
    ''' dialog is answered and gone: a window closed under an open dialog does not end its
    ''' Application.Run under Mono either.</summary>
    Public Function Told(ui As Ui, message As String, Optional milliseconds As Integer = 5000) As Boolean
        Return ui.WaitForMessage(message, milliseconds) AndAlso ui.WaitFor(Function() Application.OpenForms.Count = 1)
    End Function

    ''' <summary>Clicks a menu item that opens a file dialog and holds the UI thread until the
    ''' dialog has listed its folder. Mono lists it on a worker thread that then BeginInvokes on
    ''' the dialog; answered within 50 ms, the dialog may be gone by then, and the worker's
    ''' exception ends the whole test run.</summary>
    Public Sub ClickToFileDialog(ui As Ui, menu As String)
        ui.Click(menu)
        ui.Do(Sub()
                  Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                  For Each view As Control In Application.OpenForms.Cast(Of Form)().SelectMany(Function(f) f.Controls.Cast(Of Control)()).Where(Function(c) c.GetType().Name = "MWFFileView").ToList()
                      Dim vfs As Object = view.GetType().GetFields(flags).First(Function(f) f.FieldType.Name = "MWFVFS").GetValue(view)
                      Dim worker As Thread = DirectCast(vfs.GetType().GetFields(flags).First(Function(f) f.FieldType Is GetType(Thread)).GetValue(vfs), Thread)
                      worker?.Join(10000)
                  Next
              End Sub)
    End Sub

End Module
