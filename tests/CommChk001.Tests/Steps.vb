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
        Return ui.WaitForMessage(message, milliseconds) AndAlso ui.WaitFor(Function() ui.OnlyTheWindowOpen)
    End Function

End Module
