Imports CommChk
Imports Xunit

''' <summary>Continuous send and the RTS/DTR and CTS/DSR lines, on COM1, where the loopback plug
''' wires RTS to CTS and DTR to DSR.</summary>
Public Class LineTests

    ''' <summary>
    ''' Twenty-one characters are seven "XX " tokens, enough to see the sweep wrap from 43 back to
    ''' 41.
    ''' </summary>
    <Fact>
    Public Sub ContinuousSendSweepsFromMinToMaxAndAgain()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ' The list index is the byte value itself, so index &H41 makes the minimum byte 41.
            ui.Select("comboMin", &H41)
            ui.Select("comboMax", &H43)
            ui.Connect()
            ui.Click("checkContinuous")
            Assert.True(ui.WaitFor(Function() ui.Text("textDataR").Length >= 21))
            Assert.StartsWith("41 42 43 41 42 43 41 ", ui.Text("textDataR"))
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' At 10,420 ticks per byte, byte 250,000 falls 2,605,000,000 ticks after the start. That is
    ''' beyond 2,147,483,647, the largest Int32 value.
    ''' </summary>
    <Fact>
    Public Sub ContinuousSendGoesOnPastTwoToThe31TicksOfSchedule()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            ui.Click("checkContinuous")
            Assert.True(ui.WaitFor(Function() ui.Text("labelBytesR") <> "0"))
            ' Skips ahead to 250,000 bytes sent at 9600 baud (10,420 ticks each), about 260 s.
            ui.Do(Sub()
                      ' Both fields are private and reachable only through reflection. They are
                      ' moved together, so the schedule puts byte 250,000 as due now.
                      Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                      GetType(FormMain).GetField("_wroteCount_LW", flags).SetValue(ui.Form, 250000)
                      GetType(FormMain).GetField("_startTicks_LW", flags).SetValue(ui.Form, DateTime.Now.Ticks - 10420L * 250000)
                  End Sub)
            ' Clearing sets the receive count back to 0. A nonzero count afterwards then proves
            ' that bytes kept flowing after the jump.
            ui.Click("buttonClearR")
            Assert.True(ui.WaitFor(Function() ui.Text("labelBytesR") <> "0"))
            Assert.Empty(ui.Errors)
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' Conditions 1 and 3 send while their line is off, and 2 and 4 while it is on. The first
    ''' click, where needed, sets the line so the condition fails; the later click flips it so
    ''' sending starts.
    ''' </summary>
    <Theory>
    <InlineData(1, "checkRts", True)>
    <InlineData(2, "checkRts", False)>
    <InlineData(3, "checkDtr", True)>
    <InlineData(4, "checkDtr", False)>
    Public Sub ContinuousSendWaitsForItsCondition(condition As Integer, line As String, offCondition As Boolean)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboCondition", condition)
            ui.Select("comboPort", 1)
            If offCondition Then ui.Click(line) ' the line is on, so an OFF condition holds back
            ui.Connect()
            ui.Click("checkContinuous")
            ' For 500 ms nothing may arrive while the condition holds sending back.
            Assert.False(ui.WaitFor(Function() ui.Text("labelBytesR") <> "0", 500))
            ui.Click(line)
            Assert.True(ui.WaitFor(Function() ui.Text("labelBytesR") <> "0"))
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' A refused range must leave Continuous unchecked and the Min list enabled, so the range can
    ''' be corrected.
    ''' </summary>
    <Fact>
    Public Sub MinAboveMaxIsRefusedWithAMessage()
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Select("comboMin", &H43)
            ui.Select("comboMax", &H41)
            ui.Connect()
            ui.Click("checkContinuous")
            Assert.True(Steps.Told(ui, "The relation between the minimum value and maximum value is not right."))
            Assert.False(ui.Get(Function() DirectCast(ui.Find("checkContinuous"), CheckBox).Checked))
            Assert.True(ui.Get(Function() ui.Find("comboMin").Enabled))
            ui.Disconnect()
        End Using
    End Sub

    ''' <summary>
    ''' Right after connecting, each monitor reads OFF and then follows its output line through the
    ''' plug. "- ON" and "-OFF" are both four characters long.
    ''' </summary>
    <Theory>
    <InlineData("checkRts", "labelCts", "CTS")>
    <InlineData("checkDtr", "labelDsr", "DSR")>
    Public Sub TheRtsAndDtrBoxesTurnTheCtsAndDsrMonitorOnAndOff(box As String, label As String, name As String)
        Using ui As Ui = Ui.Start(Of FormMain)()
            ui.Connect()
            Assert.Equal(name & "-OFF", ui.Text(label))
            ui.Click(box)
            Assert.True(ui.WaitFor(Function() ui.Text(label) = name & "- ON"))
            ui.Click(box)
            Assert.True(ui.WaitFor(Function() ui.Text(label) = name & "-OFF"))
            ui.Disconnect()
        End Using
    End Sub

End Class
