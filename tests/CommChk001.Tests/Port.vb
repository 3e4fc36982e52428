Imports System.Diagnostics
Imports Xunit

''' <summary>Connects and disconnects FormMain's port as a user does, for the tests here.</summary>
Public Module Port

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

End Module
