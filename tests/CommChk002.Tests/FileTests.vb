Imports System.IO
Imports CommChk
Imports Xunit

Public Class FileTests

    ''' <summary>
    ''' A GUID in the name gives each call its own file. The caller deletes it.
    ''' </summary>
    Private Shared Function TempFile(bytes As Byte()) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "commchk002-" & Guid.NewGuid().ToString("N") & ".bin")
        File.WriteAllBytes(path, bytes)
        Return path
    End Function

    ''' <summary>Waits until the file dialog has been answered and closed, and its handler has run.</summary>
    Private Shared Function DialogDone(ui As Ui) As Boolean
        ' Zero queued answers, with only the main window open, means the dialog took its answer
        ' and closed.
        Return ui.WaitFor(Function() ui.Answers.Count = 0 AndAlso ui.OnlyTheWindowOpen)
    End Function

    <Theory>
    <InlineData("W")>
    <InlineData("R")>
    Public Sub LoadShowsTheFileBytesInTheBoxMode(box As String)
        Dim path As String = TempFile(New Byte() {&H41, &H42, &HD})
        Try
            Using ui As Ui = Ui.Start(Of FormMain)(answers:={path})
                ui.Select("comboMode" & box, 1)
                ui.Click("menuFileOpen" & box)
                ' In decimal mode the bytes 41, 42 and 0D read as 065, 066 and 013.
                Assert.True(ui.WaitFor(Function() ui.Find("textData" & box).Text = "065 066 013 "), ui.Text("textData" & box))
                Assert.Equal("3", ui.Text("labelBytes" & box))
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Theory>
    <InlineData("W", "send")>
    <InlineData("R", "receive")>
    Public Sub SaveFormatsAndReplacesTheFile(box As String, what As String)
        Dim path As String = TempFile(New Byte() {1, 2, 3, 4, 5})
        Try
            Using ui As Ui = Ui.Start(Of FormMain)(answers:={path})
                ' "1G" is not hex and becomes 00, so two bytes are saved. The doubled space adds
                ' no token.
                ui.Type("textData" & box, "41  1G")
                ui.Click("menuFileSave" & box)
                Assert.True(ui.WaitForMessage("Saved " & what & " data."), String.Join("|", ui.Messages))
                Assert.Equal("41 00 ", ui.Text("textData" & box))
            End Using
            ' The whole file is compared, so the old five bytes must be replaced, not overwritten
            ' in place.
            Assert.Equal(New Byte() {&H41, 0}, File.ReadAllBytes(path))
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Theory>
    <InlineData("menuFileOpenW", "W")>
    <InlineData("menuFileOpenR", "R")>
    <InlineData("menuFileSaveW", "W")>
    <InlineData("menuFileSaveR", "R")>
    Public Sub CancelInAFileDialogChangesNothing(menu As String, box As String)
        ' The single empty answer stands for Cancel in whichever dialog the row opens.
        Using ui As Ui = Ui.Start(Of FormMain)(answers:={""})
            ui.Type("textData" & box, "41 ")
            ui.Click(menu)
            Assert.True(DialogDone(ui))
            Assert.Equal("41 ", ui.Text("textData" & box))
            Assert.Equal("1", ui.Text("labelBytes" & box))
            Assert.Empty(ui.Messages)
        End Using
    End Sub

End Class
