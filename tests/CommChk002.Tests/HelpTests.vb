Imports System.IO
Imports CommChk
Imports Xunit

''' <summary>
''' Help menu tests: the readme hand-over, the update check against the served file, and the About
''' box.
''' </summary>
Public Class HelpTests

    ''' <summary>Under Mono, Process.Start cannot open a document, so the handler's own catch
    ''' answers; the file it names must be shipped beside the program.</summary>
    <Fact>
    Public Sub ReadmeHandsTheShippedReadmeToTheShell()
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Readme_En.txt")))
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Click("menuHelpReadme")
            Assert.True(ui.WaitForMessage("Readme file is not found."))
        End Using
    End Sub

    ''' <summary>data: the update file the site serves (Nothing: the shipped one, "": none).
    ''' expected: the parts of the answer, separated by "|".</summary>
    <Theory>
    <InlineData(Nothing, "The latest release was found.|Updated Date: 2026/12/01|Latest Version: 1.1.0.0|Serial port list is faster.|Do you download?")>
    <InlineData("[Data]" & vbCrLf & "Date=2027/01/02" & vbCrLf & "Version=2.0" & vbCrLf, "The latest release was found.|Updated Date: 2027/01/02|Latest Version: 2.0")>
    <InlineData("[Data]" & vbCrLf & "Version=1.0.0.0" & vbCrLf & "URL=http://www.vendor.example/" & vbCrLf, "This software is the latest.")>
    <InlineData("", "Can not confirm the latest release.")>
    Public Sub CheckLatestReleaseShowsWhatTheSiteAnswers(data As String, expected As String)
        ' The served update file is read first and restored in Finally, including after a row that
        ' deleted it.
        Dim file As String = Path.Combine(Ui.SiteDir, "en", "update", Guid.Empty.ToString() & ".txt")
        Dim shipped As String = IO.File.ReadAllText(file)
        Try
            ' In VB a Nothing string compares equal to "", so the IsNot Nothing test separates the
            ' two. "" deletes the file, Nothing keeps the shipped one, and any other text replaces
            ' it.
            If data = "" AndAlso data IsNot Nothing Then
                IO.File.Delete(file)
            ElseIf data IsNot Nothing Then
                IO.File.WriteAllText(file, data)
            End If
            ' Only the row that expects the download question queues "No"; the other rows queue
            ' nothing.
            Using ui As Ui = Ui.Start(Of FormMain)(answers:=If(expected.Contains("Do you download?"), {"No"}, Nothing))
                ui.Click("menuHelpUpdateCheck")
                ' Exactly one message must appear, within 20 s.
                Assert.True(ui.WaitFor(Function() ui.Messages.Count = 1, 20000))
                Dim parts As String() = expected.Split("|"c)
                ' The first part must open the message, every part must appear in it, and the
                ' download question must appear only where expected. So the second row, which has
                ' no URL line, must not ask.
                Assert.StartsWith(parts(0), ui.Messages(0))
                Assert.All(parts, Sub(p) Assert.Contains(p, ui.Messages(0)))
                Assert.Equal(expected.Contains("Do you download?"), ui.Messages(0).Contains("Do you download?"))
            End Using
        Finally
            IO.File.WriteAllText(file, shipped)
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsProductVersionCompanyCopyrightAndIcon()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Click("menuHelpAbout")
            ' The About dialog is listed and closed again, so only the main window is open.
            Assert.True(ui.WaitFor(Function() ui.Dialogs.Count = 1 AndAlso ui.OnlyTheWindowOpen))
            Dim about As Form = ui.Dialogs(0)
            Dim label As Func(Of String, String) = Function(n) ui.Get(Function() about.Controls.Find(n, True)(0).Text)
            Assert.Equal("CommChk", label("labelProduct"))
            Assert.Equal("", label("labelEdition"))
            Assert.Equal("1.0 ( 1.0.0.0 )", label("labelVersion"))
            Assert.Equal("Telsano", label("labelCompany"))
            Assert.Equal("Copyright (C) Telsano. All rights reserved.", label("labelCopyright"))
            Assert.NotNull(ui.Get(Function() DirectCast(about.Controls.Find("pictureAppIcon", True)(0), PictureBox).Image))
        End Using
    End Sub

End Class
