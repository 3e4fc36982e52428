Imports CommChk
Imports Xunit

Public Class WindowTests

    ''' <summary>
    ''' Chosen returns the indices in this order, and the expected arrays follow it position by
    ''' position.
    ''' </summary>
    Private Shared ReadOnly Lists As String() = {"comboPort", "comboBaudRate", "comboDataBits", "comboParity", "comboStopBits", "comboHandShake", "comboTimeOut", "comboThread", "comboDelimiter", "comboModeW", "comboModeR", "comboMin", "comboMax", "comboCondition"}

    Private Shared Function Chosen(ui As Ui) As Integer()
        Return ui.Get(Function() Lists.Select(Function(n) DirectCast(ui.Find(n), ComboBox).SelectedIndex).ToArray())
    End Function

    <Fact>
    Public Sub SettingsAreSavedOnCloseAndChosenAgainAtStart()
        ' wanted(i) is the index for Lists(i): for example 12 for comboBaudRate and 200 for
        ' comboMin.
        Dim wanted As Integer() = {2, 12, 3, 1, 2, 3, 5, 1, 3, 1, 2, 5, 200, 4}
        Dim ini As String
        Using ui As Ui = Ui.Start(Of FormMain)()
            For i As Integer = 0 To Lists.Length - 1
                ui.Select(Lists(i), wanted(i))
            Next
            Assert.Equal(wanted, Chosen(ui))
        End Using
        ' The ini is read after Dispose has closed the window. Start deletes IniPath, so the text
        ' must be captured here and passed back in.
        ini = IO.File.ReadAllText(Ui.IniPath)
        Using ui As Ui = Ui.Start(Of FormMain)(ini)
            Assert.Equal(wanted, Chosen(ui))
        End Using
    End Sub

    <Fact>
    Public Sub ABadIniValueLeavesThatListAndTheOnesAfterItAtTheirDefaults()
        Using ui As Ui = Ui.Start(Of FormMain)("[User]" & vbCrLf & "Port=2" & vbCrLf & "BaudRate=12" & vbCrLf & "DataBits=x" & vbCrLf & "Parity=2" & vbCrLf & "Condition=4" & vbCrLf)
            ' Port=2 and BaudRate=12 take effect, but DataBits=x does not parse. From DataBits on,
            ' every list keeps its default, so Parity=2 and Condition=4 are ignored too.
            Assert.Equal({2, 12, 4, 0, 0, 0, 3, 0, 0, 0, 0, 0, 255, 0}, Chosen(ui))
        End Using
    End Sub

    <Fact>
    Public Sub ExitAndTheCloseBoxAskFirstAndCancelKeepsTheWindow()
        ' The first Cancel answers the Exit confirmation and the second answers the close box.
        Using ui As Ui = Ui.Start(Of FormMain)(answers:={"Cancel", "Cancel"})
            ui.Click("menuFileExit")
            Assert.True(ui.WaitForMessage("Do you permit of closing this software?"))
            ui.Do(Sub() ui.Form.Close())
            ' A message is counted only once its box is destroyed. An empty Answers queue shows
            ' both Cancels were used.
            Assert.True(ui.WaitFor(Function() ui.Messages.Count = 2 AndAlso ui.Answers.Count = 0 AndAlso ui.OnlyTheWindowOpen))
            Assert.True(ui.Get(Function() ui.Form.Visible))
            ui.Click("menuFileExit")
            ' No answers are left, so this confirmation gets the default OK and the window closes.
            Assert.True(ui.WaitFor(Function() ui.Closed, 10000))
        End Using
    End Sub

    <Fact>
    Public Sub ExitWhileConnectedEndsTheProgram()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ui.Click("menuFileExit")
            ' RunEnded joins the UI thread, so this checks that Application.Run itself returned,
            ' not just that FormClosed fired.
            Assert.True(ui.RunEnded(10000))
        End Using
    End Sub

End Class
