Imports System.IO
Imports CommChk
Imports Xunit

''' <summary>The ini file beside the program, and closing the window.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' This order matches the choices in the save test and the expected defaults in the bad-value
    ''' test, index by index.
    ''' </summary>
    Private Shared ReadOnly Lists As String() = {"comboPort", "comboBaudRate", "comboDataBits", "comboParity", "comboStopBits", "comboHandShake", "comboTimeOut", "comboThread", "comboDelimiter", "comboModeW", "comboModeR", "comboMin", "comboMax", "comboCondition"}

    Private Shared Function Chosen(ui As Ui) As Integer()
        Return ui.Get(Function() Lists.Select(Function(name) DirectCast(ui.Find(name), ComboBox).SelectedIndex).ToArray())
    End Function

    <Fact>
    Public Sub TheListChoicesAreSavedOnCloseAndChosenAgainAtTheNextStart()
        ' The sixth entry picks handshake index 1, which must be saved as "Handshaking=1". Min 5
        ' with Max 200 is a valid range.
        Dim choices As Integer() = {2, 5, 3, 2, 2, 1, 0, 1, 3, 1, 2, 5, 200, 4}
        Using ui As Ui = Ui.Start(Of FormMain)()
            For i As Integer = 0 To Lists.Length - 1
                ui.Select(Lists(i), choices(i))
            Next
            Assert.Equal(choices, Chosen(ui))
        End Using
        ' The ini file is read only after the Using block ends, because the choices are written
        ' when the window closes. The next Start is handed that same text.
        Dim saved As String = File.ReadAllText(Ui.IniPath)
        Assert.Contains("Handshaking=1", saved)
        Using ui As Ui = Ui.Start(Of FormMain)(saved)
            Assert.Equal(choices, Chosen(ui))
        End Using
    End Sub

    <Fact>
    Public Sub ABadValueLeavesThatListAndTheOnesAfterItAtTheirDefaults()
        ' BaudRate=5 is taken as index 5. DataBits=x is unreadable, so from that list on every
        ' list keeps its default, and Parity=2 is ignored even though it is valid.
        Using ui As Ui = Ui.Start(Of FormMain)("[User]" & vbCrLf & "BaudRate=5" & vbCrLf & "DataBits=x" & vbCrLf & "Parity=2" & vbCrLf)
            Assert.Equal({0, 5, 4, 0, 0, 0, 3, 0, 0, 0, 0, 0, 255, 0}, Chosen(ui))
        End Using
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub ExitAndTheCloseBoxAskFirstAndCancelKeepsTheWindow(viaMenu As Boolean)
        Using ui As Ui = Ui.Start(Of FormMain)(answers:={"Cancel"})
            If viaMenu Then ui.Click("menuFileExit") Else ui.Do(Sub() ui.Form.Close())
            Assert.True(Steps.Told(ui, "Do you permit of closing this software?"))
            Assert.True(ui.Get(Function() ui.Form.Visible))
            ' Cancelling keeps the window open and writes nothing. The ini file appears only after
            ' the Using block has ended.
            Assert.False(File.Exists(Ui.IniPath))
        End Using
        Assert.True(File.Exists(Ui.IniPath))
    End Sub

    <Fact>
    Public Sub ExitWhileConnectedEndsTheProgram()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ui.Click("menuFileExit")
            ' Exiting with the port still open must still end the run within 10 s.
            Assert.True(ui.RunEnded(10000))
        End Using
    End Sub

End Class
