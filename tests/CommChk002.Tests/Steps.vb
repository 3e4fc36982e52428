Imports System.Runtime.CompilerServices
Imports Xunit

''' <summary>Steps the tests share: connecting to a port with the lists as they stand, and
''' sending.</summary>
Public Module Steps

    ''' <summary>Chooses the port (1: COM1) and checks Connect; waits until Send is enabled.</summary>
    <Extension>
    Public Sub Connect(ui As Ui, Optional port As Integer = 1)
        ui.Select("comboPort", port)
        ui.Click("checkConnect")
        Assert.True(ui.WaitFor(Function() ui.Find("buttonWrite").Enabled), "not connected")
    End Sub

    ''' <summary>Unchecks Connect and waits until the loop that Connect ran on the UI thread
    ''' (Thread OFF) has returned: under Mono, its DoEvents swallows the quit message of a window
    ''' closed meanwhile, and the program's message loop then never ends.</summary>
    <Extension>
    Public Sub Disconnect(ui As Ui)
        ui.Click("checkConnect")
        Assert.True(ui.WaitFor(Function() ui.Find("comboPort").Enabled AndAlso Not New StackTrace().ToString().Contains("beginCommLoop")), "not disconnected")
    End Sub

    ''' <summary>Types the text into the send box, presses Send and waits for the receive box to
    ''' show what is expected.</summary>
    <Extension>
    Public Sub SendAndWait(ui As Ui, text As String, expected As String)
        ui.Type("textDataW", text)
        ui.Click("buttonWrite")
        Assert.True(ui.WaitFor(Function() ui.Find("textDataR").Text = expected), "received: " & ui.Text("textDataR"))
    End Sub

End Module
