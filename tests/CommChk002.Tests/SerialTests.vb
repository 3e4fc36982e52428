Imports CommChk
Imports Xunit

Public Class SerialTests

    Private Shared ReadOnly Locked As String() = {"comboPort", "comboBaudRate", "comboDataBits", "comboParity", "comboStopBits", "comboHandShake", "comboTimeOut", "comboThread", "comboModeR"}

    <Fact>
    Public Sub ConnectLocksTheSettingsAndDisconnectUnlocksThem()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            Assert.All(Locked, Sub(n) Assert.False(ui.Get(Function() ui.Find(n).Enabled), n))
            Assert.True(ui.Get(Function() ui.Find("checkContinuous").Enabled AndAlso DirectCast(ui.Find("checkAutoUpdateR"), CheckBox).Checked))
            ui.Disconnect()
            Assert.All(Locked, Sub(n) Assert.True(ui.Get(Function() ui.Find(n).Enabled), n))
            Assert.False(ui.Get(Function() ui.Find("buttonWrite").Enabled OrElse ui.Find("checkContinuous").Enabled OrElse DirectCast(ui.Find("checkAutoUpdateR"), CheckBox).Checked))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectOpensThePortWithTheChosenSettings()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboBaudRate", 12)
            ui.Select("comboStopBits", 2)
            ui.Connect()
            ' A pty keeps the speed and stop bits it is given, but not data bits or parity.
            Dim stty As New Process()
            stty.StartInfo = New ProcessStartInfo("stty", "-F " & IO.Path.Combine(Ui.PortDir, "COM1") & " -a") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            stty.Start()
            Dim settings As String = stty.StandardOutput.ReadToEnd()
            stty.WaitForExit()
            ui.Disconnect()
            Assert.Contains("speed 19200 baud", settings)
            Assert.Contains(" cstopb ", settings)
        End Using
    End Sub

    <Fact>
    Public Sub APortThatFailsToOpenUnchecksConnect()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboDataBits", 0)
            ui.Select("comboPort", 1)
            ui.Click("checkConnect")
            Assert.True(ui.WaitFor(Function() Not DirectCast(ui.Find("checkConnect"), CheckBox).Checked))
            Assert.True(ui.Get(Function() ui.Find("comboPort").Enabled AndAlso Not ui.Find("buttonWrite").Enabled))
        End Using
    End Sub

    <Theory>
    <InlineData(0, "41 42 0D ")>
    <InlineData(1, "41 42 0D 0D ")>
    <InlineData(2, "41 42 0D 0A ")>
    <InlineData(3, "41 42 0D 0D 0A ")>
    Public Sub SendAddsTheDelimiter(delimiter As Integer, expected As String)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboDelimiter", delimiter)
            ui.Connect()
            ui.SendAndWait("41 42 0D", expected)
            Assert.Equal("3", ui.Text("labelBytesW"))
            Assert.Equal(CStr(expected.Length \ 3), ui.Text("labelBytesR"))
            ui.Disconnect()
        End Using
    End Sub

End Class
