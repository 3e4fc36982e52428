Imports System.Runtime.CompilerServices
Imports Xunit

''' <summary>Steps the tests share: sending and waiting for what comes back.</summary>
Public Module Steps

    ''' <summary>Types the text into the send box, presses Send and waits for the receive box to
    ''' show what is expected.</summary>
    <Extension>
    Public Sub SendAndWait(ui As Ui, text As String, expected As String)
        ui.Type("textDataW", text)
        ui.Click("buttonWrite")
        Assert.True(ui.WaitFor(Function() ui.Find("textDataR").Text = expected), "received: " & ui.Text("textDataR"))
    End Sub

End Module
