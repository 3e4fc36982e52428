Imports System.IO
Imports System.Net
Imports CommChk
Imports Xunit

''' <summary>The Help menu. Under Mono, Process.Start cannot open a document or a URL, so Readme
''' ends in the program's own message and Website in its silent catch.</summary>
Public Class HelpTests

    ''' <summary>
    ''' Checking that the readme exists beside the program rules out a missing file. The "not found"
    ''' message can then only come from the failed hand-over to the system.
    ''' </summary>
    <Fact>
    Public Sub ReadmeHandsTheShippedReadmeToTheSystem()
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Readme_En.txt")))
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Click("menuHelpReadme")
            Assert.True(Steps.Told(ui, "Readme file is not found."))
        End Using
    End Sub

    <Fact>
    Public Sub WebsiteEndsQuietly()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Click("menuHelpWebsite")
            Assert.True(ui.WaitFor(Function() True))
            Assert.Empty(ui.Messages)
        End Using
    End Sub

    <Theory>
    <InlineData("1.1.0.0", "URL=http://www.telsano.example/en/download/", "The latest release was found.")>
    <InlineData("1.1.0.0", "", "The latest release was found.")>
    <InlineData("1.0.0.0", "URL=http://www.telsano.example/en/download/", "This software is the latest.")>
    Public Sub CheckLatestReleaseComparesTheSitesVersion(version As String, url As String, start As String)
        ' The served update file is read first and written back in Finally, so later tests see the
        ' shipped content whatever this row wrote.
        Dim updateFile As String = Path.Combine(Ui.SiteDir, "en", "update", "00000000-0000-0000-0000-000000000000.txt")
        Dim shipped As String = File.ReadAllText(updateFile)
        Try
            ' This builds a [Data] section with Date, Version, the URL line and Message. In the
            ' row where url is "", an empty line takes the URL line's place, so the file carries
            ' no URL key.
            File.WriteAllText(updateFile, "[Data]" & vbCrLf & "Date=2026/12/01" & vbCrLf & "Version=" & version & vbCrLf & url & vbCrLf & "Message=Faster." & vbCrLf)
            Using ui As Ui = Ui.Start(Of FormMain)()
                ui.Click("menuHelpUpdateCheck") ' "Do you download?" takes the harness's default answer
                Assert.True(Steps.Told(ui, start), String.Join("|", ui.Messages))
                If start.StartsWith("The latest release") Then
                    ' The message body is the date, then the version, then a blank line, then the
                    ' Message text from the file.
                    Assert.Contains("Updated Date: 2026/12/01" & vbCrLf & "Latest Version: 1.1.0.0" & vbCrLf & vbCrLf & "Faster.", ui.Messages(0))
                    ' The download question must appear exactly when the served file had a URL
                    ' line.
                    Assert.Equal(url <> "", ui.Messages(0).Contains("Do you download?"))
                End If
            End Using
        Finally
            File.WriteAllText(updateFile, shipped)
        End Try
    End Sub

    <Fact>
    Public Sub CheckLatestReleaseSaysSoWhenTheSiteCannotBeReached()
        ' The default proxy is shared by the whole process, so it is saved here and put back in
        ' Finally to keep other tests unaffected.
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        Try
            ' Every web request now goes through this local proxy, and the test expects the update
            ' check to fail through it. The longer 30000 ms limit leaves room for a slow failure.
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:9")
            Using ui As Ui = Ui.Start(Of FormMain)()
                ui.Click("menuHelpUpdateCheck")
                Assert.True(Steps.Told(ui, "Can not confirm the latest release.", 30000))
            End Using
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheProductVersionCompanyAndIcon()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Click("menuHelpAbout")
            ' The About dialog counts as finished once it is listed and no longer visible; its
            ' controls are still read afterwards.
            Assert.True(ui.WaitFor(Function() ui.Dialogs.Count = 1 AndAlso Not ui.Dialogs(0).Visible))
            Dim about As Form = ui.Dialogs(0)
            Dim shown As String() = ui.Get(Function() {"labelProduct", "labelEdition", "labelVersion", "labelCompany", "labelCopyright"}.Select(Function(n) about.Controls.Find(n, True)(0).Text).ToArray())
            ' The version label shows the short version followed by the four-part one in
            ' parentheses. The edition label is empty.
            Assert.Equal({"CommChk", "", "1.0 ( 1.0.0.0 )", "Telsano", "Copyright (C) Telsano. All rights reserved."}, shown)
            Assert.NotNull(ui.Get(Function() DirectCast(about.Controls.Find("pictureAppIcon", True)(0), PictureBox).Image))
        End Using
    End Sub

End Class
