Imports System.Diagnostics
Imports System.Reflection
Imports System.Threading
Imports Xunit

''' <summary>Steps the tests here take on FormMain as a user does.</summary>
Public Module Steps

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
