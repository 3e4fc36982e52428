Imports CommChk
Imports Xunit

''' <summary>
''' Each test sends through the loopback and checks what returns in the receive box and counters.
''' Every test ends with Disconnect so the port is released for the next one.
''' </summary>
Public Class SerialTests

    <Fact>
    Public Sub ConnectLocksTheSettingsAndDisconnectUnlocksThem()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ' While connected, the speed list is locked, Continuous is usable and Auto update is
            ' checked. Disconnect reverses all three, including unchecking Auto update.
            Assert.Equal({False, True, True}, ui.Get(Function() New Boolean() {ui.Find("comboBaudRate").Enabled, ui.Find("checkContinuous").Enabled, DirectCast(ui.Find("checkAutoUpdateR"), CheckBox).Checked}))
            ui.Disconnect()
            Assert.Equal({True, False, False}, ui.Get(Function() New Boolean() {ui.Find("comboBaudRate").Enabled, ui.Find("checkContinuous").Enabled, DirectCast(ui.Find("checkAutoUpdateR"), CheckBox).Checked}))
        End Using
    End Sub

    <Fact>
    Public Sub APortThatRefusesTheSettingsUnchecksConnectAndIsFreedAgain()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboDataBits", 0) ' 4 data bits, which the port refuses
            ui.Select("comboPort", 1)
            ui.Click("checkConnect")
            ' A refused open leaves Connect unchecked and Send disabled.
            Assert.False(ui.Get(Function() DirectCast(ui.Find("checkConnect"), CheckBox).Checked OrElse ui.Find("buttonWrite").Enabled))
            ' Index 4 is a data-bit count the port accepts. Connecting again on the same port
            ' shows that the failed open released it.
            ui.Select("comboDataBits", 4)
            ui.Connect()
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' Delimiter index 0 adds nothing; 1, 2 and 3 append 0D, 0A, and 0D 0A after the typed bytes.
    ''' </summary>
    <Theory>
    <InlineData(0, "41 42 0D ")>
    <InlineData(1, "41 42 0D 0D ")>
    <InlineData(2, "41 42 0D 0A ")>
    <InlineData(3, "41 42 0D 0D 0A ")>
    Public Sub SendAddsTheDelimiterAndWhatComesBackShowsWithTheCounters(delimiter As Integer, received As String)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboDelimiter", delimiter)
            ui.Connect()
            Steps.Send(ui, "41 42 0D")
            Assert.True(ui.WaitFor(Function() ui.Text("textDataR") = received), ui.Text("textDataR"))
            ' The send counter covers only the three typed bytes. The receive counter equals the
            ' text length divided by three, so "41 42 0D 0D 0A " (15 characters) counts 5.
            Assert.Equal({"3", CStr(received.Length \ 3)}, {ui.Text("labelBytesW"), ui.Text("labelBytesR")})
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' Mode 1 shows each byte as three decimal digits plus a space. Mode 2 shows characters with no
    ''' separator, so "AB" comes back unchanged.
    ''' </summary>
    <Theory>
    <InlineData(1, "065 066", "065 066 ")>
    <InlineData(2, "AB", "AB")>
    Public Sub SendsAndShowsInTheDecimalAndAsciiModes(mode As Integer, typed As String, received As String)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboModeW", mode)
            ui.Select("comboModeR", mode)
            ui.Connect()
            Steps.Send(ui, typed)
            Assert.True(ui.WaitFor(Function() ui.Text("textDataR") = received), ui.Text("textDataR"))
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' A full line holds 16 hex tokens of 3 characters or 12 decimal tokens of 4, which is 48
    ''' characters either way. The break must fall inside the second batch of ten bytes: after six
    ''' more bytes in hex, after two in decimal.
    ''' </summary>
    <Theory>
    <InlineData(0, 16, "10 ")>
    <InlineData(1, 12, "012 ")>
    Public Sub ReceivedLinesBreakAfterAFullLineAlsoWhenTheBytesComeInPieces(mode As Integer, perLine As Integer, firstOfSecondLine As String)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboModeR", mode)
            ui.Connect()
            ' Only the receive mode is changed, so both batches are typed as hex; the received
            ' bytes 16 and 12 then show as "10 " and "012 ".
            Steps.Send(ui, "00 01 02 03 04 05 06 07 08 09")
            Assert.True(ui.WaitFor(Function() ui.Text("labelBytesR") = "10"))
            Steps.Send(ui, "0A 0B 0C 0D 0E 0F 10 11 12 13")
            Assert.True(ui.WaitFor(Function() ui.Text("labelBytesR") = "20"))
            ' Exactly two parts means a single break and no trailing break after the second,
            ' partial line.
            Dim lines As String() = ui.Text("textDataR").Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal(2, lines.Length)
            Assert.Equal(perLine * If(mode = 0, 3, 4), lines(0).Length)
            Assert.StartsWith(firstOfSecondLine, lines(1))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub WithAutoUpdateOffTheReceiveBoxKeepsStillUntilUpdate()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ui.Click("checkAutoUpdateR")
            Steps.Send(ui, "41")
            Assert.True(ui.WaitFor(Function() ui.Text("labelBytesR") = "1"))
            ' With Auto update off, the receive counter still moves while the box stays empty
            ' until Update is pressed.
            Assert.Equal("", ui.Text("textDataR"))
            ui.Click("buttonUpdateR")
            Assert.True(ui.WaitFor(Function() ui.Text("textDataR") = "41 "))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub SwitchingTheReceiveModeReshowsTheReceivedBytes()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            Steps.Send(ui, "41 42")
            Assert.True(ui.WaitFor(Function() ui.Text("textDataR") = "41 42 "))
            ui.Disconnect()
            ' The receive mode list is locked while connected, so the switch happens after
            ' Disconnect; the bytes already received are shown again in the new mode.
            ui.Do(Sub() ui.Find("comboModeR").Focus())
            ui.Select("comboModeR", 2)
            Assert.True(ui.WaitFor(Function() ui.Text("textDataR") = "AB"), ui.Text("textDataR"))
        End Using
    End Sub

    <Fact>
    Public Sub SwitchingTheSendModeReshowsTheTypedBytes()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Type("textDataW", "41 80 00")
            ui.Select("comboModeW", 1)
            Assert.True(ui.WaitFor(Function() ui.Text("textDataW") = "065 128 000 "), ui.Text("textDataW"))
            ui.Select("comboModeW", 2)
            ' In ASCII mode, the byte 80 and the byte 00 both appear as ChrW(128).
            Assert.True(ui.WaitFor(Function() ui.Text("textDataW") = "A" & ChrW(128) & ChrW(128)), ui.Text("textDataW"))
        End Using
    End Sub

    ''' <summary>
    ''' In hex, "1G" is not hex and "100" does not fit a byte, so both become 00 while "0A" stays.
    ''' In decimal, "256" and "x" become 000 and "10" becomes "010". A line feed separates tokens
    ''' just as spaces do.
    ''' </summary>
    <Theory>
    <InlineData(0, "1G 100" & vbLf & "0A", "00 00 0A ")>
    <InlineData(1, "256  x" & vbLf & "10", "000 000 010 ")>
    Public Sub FormatTurnsBadTokensIntoZero(mode As Integer, typed As String, formatted As String)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboModeW", mode)
            ui.Select("comboModeR", mode)
            ui.Do(Sub() ui.Find("textDataW").Text = typed)
            ui.Do(Sub() ui.Find("textDataR").Text = typed)
            ui.Click("buttonFormatW")
            ui.Click("buttonFormatR")
            Assert.True(ui.WaitFor(Function() ui.Text("textDataW") = formatted AndAlso ui.Text("textDataR") = formatted), ui.Text("textDataW"))
            ' Each counter shows three bytes, so the doubled space produced no extra token.
            Assert.Equal({"3", "3"}, {ui.Text("labelBytesW"), ui.Text("labelBytesR")})
        End Using
    End Sub

    <Fact>
    Public Sub ClearEmptiesEachBoxAndItsCounter()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            Steps.Send(ui, "41 42")
            Assert.True(ui.WaitFor(Function() ui.Text("labelBytesR") = "2"))
            ' Clear empties only its own box and resets only its own counter.
            ui.Click("buttonClearR")
            Assert.True(ui.WaitFor(Function() ui.Text("textDataR") = "" AndAlso ui.Text("labelBytesR") = "0"))
            ui.Click("buttonClearW")
            Assert.True(ui.WaitFor(Function() ui.Text("textDataW") = "" AndAlso ui.Text("labelBytesW") = "0"))
            ui.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub WithThreadOnTheLoopRunsOnAWorkerThreadThatDisconnectEnds()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboThread", 1)
            ui.Connect()
            ' The worker thread is read from the private field while connected, so the test keeps
            ' hold of it after Disconnect.
            Dim worker As Threading.Thread = ui.Get(Function() DirectCast(GetType(FormMain).GetField("_threadBCL", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ui.Form), Threading.Thread))
            Steps.Send(ui, "41 42")
            Assert.True(ui.WaitFor(Function() ui.Text("textDataR") = "41 42 "))
            ui.Disconnect()
            ' The thread must already be finished when Disconnect returns.
            Assert.False(worker.IsAlive)
        End Using
    End Sub

    <Fact>
    Public Sub WithThreadOnEverySendPressedWhileTheLoopWritesGoesOut()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboThread", 1)
            ui.Connect()
            ui.Type("textDataW", "41")
            ' Three hundred presses arrive while the worker loop is writing. Every single-byte
            ' send must come back, so the receive count has to reach exactly 300 within 15 s.
            For i As Integer = 1 To 300
                ui.Click("buttonWrite")
            Next
            Assert.True(ui.WaitFor(Function() ui.Find("labelBytesR").Text = "300", 15000), ui.Text("labelBytesR"))
            ui.Disconnect()
        End Using
    End Sub

End Class
