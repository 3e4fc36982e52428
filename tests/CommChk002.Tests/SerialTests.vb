Imports CommChk
Imports Xunit

Public Class SerialTests

    ''' <summary>
    ''' These lists lock while connected. The receive mode list is among them, but the send mode
    ''' list is not.
    ''' </summary>
    Private Shared ReadOnly Locked As String() = {"comboPort", "comboBaudRate", "comboDataBits", "comboParity", "comboStopBits", "comboHandShake", "comboTimeOut", "comboThread", "comboModeR"}

    <Fact>
    Public Sub ConnectLocksTheSettingsAndDisconnectUnlocksThem()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ' Each control is checked separately, with its name as the message, so a failure names
            ' the control.
            Assert.All(Locked, Sub(n) Assert.False(ui.Get(Function() ui.Find(n).Enabled), n))
            Assert.True(ui.Get(Function() ui.Find("checkContinuous").Enabled AndAlso DirectCast(ui.Find("checkAutoUpdateR"), CheckBox).Checked))
            ui.Disconnect()
            Assert.All(Locked, Sub(n) Assert.True(ui.Get(Function() ui.Find(n).Enabled), n))
            ' After Disconnect, Send and Continuous are disabled and Auto update is unchecked.
            Assert.False(ui.Get(Function() ui.Find("buttonWrite").Enabled OrElse ui.Find("checkContinuous").Enabled OrElse DirectCast(ui.Find("checkAutoUpdateR"), CheckBox).Checked))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectOpensThePortWithTheChosenSettings()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ' Baud index 12 must open the port at 19200 baud, and stop-bits index 2 must set two
            ' stop bits, which stty reports as cstopb.
            ui.Select("comboBaudRate", 12)
            ui.Select("comboStopBits", 2)
            ui.Connect()
            ' A pty keeps the speed and stop bits it is given, but not data bits or parity.
            Dim stty As New Process()
            ' stty reads the settings of the pty file under PortDir while the port is still open;
            ' Disconnect comes only after the output has been read.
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
            ' The test waits here because Connect may be unchecked only after the failed open is
            ' handled.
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
            ' The receive count is the expected text length divided by three.
            Assert.Equal(CStr(expected.Length \ 3), ui.Text("labelBytesR"))
            ui.Disconnect()
        End Using
    End Sub

    <Theory>
    <InlineData(1, "065 066", "065 066 ")>
    <InlineData(2, "AB", "AB")>
    Public Sub SendsAndReceivesInEachMode(mode As Integer, typed As String, expected As String)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboModeW", mode)
            ui.Select("comboModeR", mode)
            ui.Connect()
            ui.SendAndWait(typed, expected)
            ui.Disconnect()
        End Using
    End Sub

    <Theory>
    <InlineData(0, "X2", 3, 16)>
    <InlineData(1, "D3", 4, 12)>
    Public Sub ReceivedLinesBreakAfterAFullLineAlsoWhenBytesArriveInPieces(mode As Integer, format As String, width As Integer, perLine As Integer)
        ' The tokens for bytes 0 to 19 are written the way the box shows them: "00" to "13" in
        ' hex, "000" to "019" in decimal.
        Dim tokens As String() = Enumerable.Range(0, 20).Select(Function(b) b.ToString(format)).ToArray()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboModeW", mode)
            ui.Select("comboModeR", mode)
            ui.Connect()
            ui.SendAndWait(String.Join(" ", tokens.Take(10)), String.Join(" ", tokens.Take(10)) & " ")
            ' The second ten bytes finish the first line after perLine tokens. A break follows,
            ' then the rest: in hex, 00 to 0F on line one and 10 to 13 on line two.
            ui.SendAndWait(String.Join(" ", tokens.Skip(10)), String.Join(" ", tokens.Take(perLine)) & " " & vbCrLf & String.Join(" ", tokens.Skip(perLine)) & " ")
            ' The first token of line two starts after the full line plus the two break
            ' characters: 16 × 3 + 2 = 50 in hex, and 12 × 4 + 2 = 50 in decimal.
            Assert.Equal(perLine * width + 2, ui.Text("textDataR").IndexOf(tokens(perLine)))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub WithAutoUpdateOffTheReceiveBoxWaitsForUpdate()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ui.Click("checkAutoUpdateR")
            ui.Type("textDataW", "41 42")
            ui.Click("buttonWrite")
            ' The receive counter moves even while the box stays empty.
            Assert.True(ui.WaitFor(Function() ui.Find("labelBytesR").Text = "2"))
            Assert.Equal("", ui.Text("textDataR"))
            ui.Click("buttonUpdateR")
            Assert.True(ui.WaitFor(Function() ui.Find("textDataR").Text = "41 42 "))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub SwitchingAModeReshowsTheBoxBytes()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ui.SendAndWait("41 42", "41 42 ")
            ui.Disconnect()
            ' Mode lists can change only after Disconnect. Both boxes hold 41 42, so each must
            ' show "065 066 " and then "AB".
            For Each box As String In {"W", "R"}
                ui.Do(Sub() ui.Find("comboMode" & box).Focus())
                ui.Select("comboMode" & box, 1)
                Assert.True(ui.WaitFor(Function() ui.Find("textData" & box).Text = "065 066 "), box)
                ui.Select("comboMode" & box, 2)
                Assert.True(ui.WaitFor(Function() ui.Find("textData" & box).Text = "AB"), box)
            Next
        End Using
    End Sub

    <Theory>
    <InlineData("W", 0, "1G 100" & vbLf & "0A", "00 00 0A ")>
    <InlineData("R", 1, "256 x" & vbLf & "7", "000 000 007 ")>
    Public Sub FormatTurnsBadTokensIntoZero(box As String, mode As Integer, typed As String, expected As String)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboMode" & box, mode)
            ui.Type("textData" & box, typed)
            ui.Click("buttonFormat" & box)
            Assert.True(ui.WaitFor(Function() ui.Find("textData" & box).Text = expected), ui.Text("textData" & box))
            Assert.Equal("3", ui.Text("labelBytes" & box))
        End Using
    End Sub

    <Fact>
    Public Sub ClearEmptiesEachBoxAndItsCounter()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ui.SendAndWait("41 42", "41 42 ")
            ui.Click("buttonClearW")
            ui.Click("buttonClearR")
            ' The two texts joined must be empty, and the two counters joined must read "00".
            Assert.True(ui.WaitFor(Function() ui.Find("textDataW").Text & ui.Find("textDataR").Text = "" AndAlso ui.Find("labelBytesW").Text & ui.Find("labelBytesR").Text = "00"))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub ThreadOnRunsTheLoopOnAWorkerThatDisconnectEnds()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboThread", 1)
            ui.Connect()
            ui.SendAndWait("41 42", "41 42 ")
            ' The stack captured inside this call must not contain beginCommLoop, so the call does
            ' not run nested inside the loop.
            Assert.False(ui.Get(Function() New StackTrace().ToString().Contains("beginCommLoop")))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub ThreadOnSendsEveryPressMadeWhileTheLoopWrites()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboThread", 1)
            ui.Connect()
            ui.Type("textDataW", "41")
            For i As Integer = 1 To 300
                ui.Click("buttonWrite")
            Next
            Assert.True(ui.WaitFor(Function() ui.Find("labelBytesR").Text = "300", 15000), ui.Text("labelBytesR"))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub ContinuousSendSweepsFromMinToMax()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboMin", &H41)
            ui.Select("comboMax", &H43)
            ui.Connect()
            ui.Click("checkContinuous")
            Assert.True(ui.WaitFor(Function() ui.Find("textDataR").Text.StartsWith("41 42 43 41 42 43 ")), ui.Text("textDataR"))
            ui.Click("checkContinuous")
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>The n-th byte is due n byte times after the start: past 2^31 ticks (about 215 s)
    ''' that product must not overflow. The test moves the start back instead of waiting.</summary>
    <Fact>
    Public Sub ContinuousSendGoesOnPastTwoToThe31Ticks()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ui.Click("checkContinuous")
            Assert.True(ui.WaitFor(Function() ui.Find("labelBytesR").Text <> "0"))
            ui.Do(Sub()
                      Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                      ' 300,000 bytes at 10,420 ticks each is 3,126,000,000 ticks, beyond 2^31.
                      ' Clearing in the same call makes the later length count only bytes sent
                      ' after the jump.
                      GetType(FormMain).GetField("_wroteCount_LW", flags).SetValue(ui.Form, 300000)
                      GetType(FormMain).GetField("_startTicks_LW", flags).SetValue(ui.Form, DateTime.Now.Ticks - 300000L * 10420)
                      DirectCast(ui.Find("buttonClearR"), Button).PerformClick()
                  End Sub)
            ' More than 30 characters means more than ten "XX " tokens arrived after the jump.
            Assert.True(ui.WaitFor(Function() ui.Find("textDataR").Text.Length > 30), "nothing more was sent")
            ui.Click("checkContinuous")
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' Conditions 1 and 3 send while the line is off, and 2 and 4 while it is on. The lines read
    ''' OFF after connect, so only the off-conditions need a first click to block sending.
    ''' </summary>
    <Theory>
    <InlineData(1, "checkRts", False)>
    <InlineData(2, "checkRts", True)>
    <InlineData(3, "checkDtr", False)>
    <InlineData(4, "checkDtr", True)>
    Public Sub ContinuousSendWaitsForItsCondition(condition As Integer, line As String, sendsWhenOn As Boolean)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboCondition", condition)
            ui.Connect()
            If Not sendsWhenOn Then
                ui.Click(line)
            End If
            ui.Click("checkContinuous")
            ' For 500 ms nothing may arrive while the condition blocks sending.
            Assert.False(ui.WaitFor(Function() ui.Find("textDataR").Text <> "", 500), "sent while the line blocked it")
            ui.Click(line)
            Assert.True(ui.WaitFor(Function() ui.Find("textDataR").Text <> ""), "nothing sent")
            ' Continuous is unchecked before Disconnect so sending stops first.
            ui.Click("checkContinuous")
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub ContinuousSendRefusesMinAboveMax()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboMin", &H43)
            ui.Select("comboMax", &H41)
            ui.Connect()
            ui.Click("checkContinuous")
            Assert.True(ui.WaitForMessage("The relation between the minimum value and maximum value is not right."))
            ' The test waits for both the unchecked box and the enabled Min list, since both may
            ' change only after the message is handled.
            Assert.True(ui.WaitFor(Function() Not DirectCast(ui.Find("checkContinuous"), CheckBox).Checked AndAlso ui.Find("comboMin").Enabled))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub RtsAndDtrTurnCtsAndDsrOnAndOff()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ' Each pair holds an output box, the monitor label it drives through the plug, and the
            ' line name used in that label and in failure messages.
            For Each pair As String() In {({"checkRts", "labelCts", "CTS"}), ({"checkDtr", "labelDsr", "DSR"})}
                Assert.Equal(pair(2) & "-OFF", ui.Text(pair(1)))
                ui.Click(pair(0))
                Assert.True(ui.WaitFor(Function() ui.Find(pair(1)).Text = pair(2) & "- ON"), pair(2))
                ui.Click(pair(0))
                Assert.True(ui.WaitFor(Function() ui.Find(pair(1)).Text = pair(2) & "-OFF"), pair(2))
            Next
            ui.Disconnect()
        End Using
    End Sub

End Class
