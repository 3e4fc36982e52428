Imports CommChk
Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub OpensWithoutTheLicenceDialog()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ' Ui.Dialogs collects the licence dialog and other modal forms the answer timer meets,
            ' but not message boxes or file dialogs. Empty here means no such dialog had opened by
            ' the time the window was shown.
            Assert.Empty(ui.Dialogs)
            Assert.True(ui.Get(Function() ui.Form.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub ListsThePortsThatOpenAndEnablesConnectForARealPort()
        Using ui As Ui = Ui.Start(Of FormMain)()
            Dim port As ComboBox = DirectCast(ui.Find("comboPort"), ComboBox)
            Assert.Equal(New Object() {"----", "COM1", "COM2", "COM3"}, ui.Get(Function() New Object() {port.Items(0), port.Items(1), port.Items(2), port.Items(3)}))
            Assert.False(ui.Get(Function() ui.Find("checkConnect").Enabled))
            ' Index 0 is the "----" entry, and Connect stays disabled while it is chosen. Choosing
            ' COM1 at index 1 may enable Connect only after the selection, so the test polls
            ' instead of reading once.
            ui.Select("comboPort", 1)
            Assert.True(ui.WaitFor(Function() ui.Find("checkConnect").Enabled))
        End Using
    End Sub

End Class
