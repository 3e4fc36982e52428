Imports System.IO
Imports CommChk
Imports Xunit

''' <summary>File menu: loading and saving each box through AwFileDialog.</summary>
Public Class FileTests

    ''' <summary>
    ''' Each row pairs an Open menu with the box it fills and the label that counts its bytes. The
    ''' three bytes written show as two-digit hex tokens, each followed by a space, so the box reads
    ''' "41 42 0D " and the counter reads "3".
    ''' </summary>
    <Theory>
    <InlineData("menuFileOpenW", "textDataW", "labelBytesW")>
    <InlineData("menuFileOpenR", "textDataR", "labelBytesR")>
    Public Sub LoadShowsTheFilesBytesInTheBoxAndCountsThem(menu As String, box As String, counter As String)
        ' GetTempFileName creates the file, so the path exists before it is handed over as the
        ' dialog's answer.
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllBytes(path, {&H41, &H42, &HD})
            Using ui As Ui = Ui.Start(Of FormMain)(answers:={path})
                ui.Click(menu)
                Assert.True(ui.WaitFor(Function() ui.Text(box) = "41 42 0D "), ui.Text(box))
                Assert.Equal("3", ui.Text(counter))
            End Using
        Finally
            ' The Finally block removes the temporary file even when an assertion above fails.
            File.Delete(path)
        End Try
    End Sub

    ''' <summary>
    ''' The box is given doubled spaces and a line break. Saving has to format it back to "41 42 0D
    ''' " and write exactly those three bytes.
    ''' </summary>
    <Theory>
    <InlineData("menuFileSaveW", "textDataW", "Saved send data.")>
    <InlineData("menuFileSaveR", "textDataR", "Saved receive data.")>
    Public Sub SaveFormatsTheBoxAndReplacesTheChosenFile(menu As String, box As String, message As String)
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllBytes(path, {1, 2, 3, 4, 5})
            ' The dialog's "already exists" question and the message take the default, OK.
            Using ui As Ui = Ui.Start(Of FormMain)(answers:={path})
                ui.Do(Sub() ui.Find(box).Text = "41  42" & vbCrLf & "0D")
                ui.Click(menu)
                Assert.True(Steps.Told(ui, message), String.Join("|", ui.Messages))
                Assert.Equal("41 42 0D ", ui.Text(box))
            End Using
            ' The whole file is compared after the window has gone. The old five-byte content must
            ' be replaced, so two bytes left over past the new three would fail the comparison.
            Assert.Equal(New Byte() {&H41, &H42, &HD}, File.ReadAllBytes(path))
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub CancelInTheFileDialogsChangesNothing()
        ' Two empty answers stand for Cancel in the two dialogs. Answers.Count falling from 2 to 1
        ' and then to 0 shows that each dialog took its answer and closed before the next step.
        Using ui As Ui = Ui.Start(Of FormMain)(answers:={"", ""})
            ui.Type("textDataW", "41")
            ui.Click("menuFileOpenW")
            Assert.True(ui.WaitFor(Function() ui.Answers.Count = 1 AndAlso ui.OnlyTheWindowOpen))
            ui.Click("menuFileSaveW")
            Assert.True(ui.WaitFor(Function() ui.Answers.Count = 0 AndAlso ui.OnlyTheWindowOpen))
            ' Neither cancelled dialog touched the send box: it still holds the one typed byte
            ' with its count, and no message appeared.
            Assert.Equal({"41 ", "1"}, {ui.Text("textDataW"), ui.Text("labelBytesW")})
            Assert.Empty(ui.Messages)
        End Using
    End Sub

End Class
