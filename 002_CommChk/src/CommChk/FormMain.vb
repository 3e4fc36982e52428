' Opens a serial port picked from the COM ports that opened at startup, with the chosen line
' settings, and runs a polling loop that sends queued blocks, reads incoming bytes, can send a
' cycling byte sequence on a timed schedule and refreshes the CTS/DSR labels. Send and receive
' data are kept both as bytes in _bytesMain_W/_R and as text in the two boxes, and convertToBinary
' and convertToText translate between them in the selected mode. The loop runs either on the UI
' thread through DoEvents or on a worker thread. It shares plain fields, a locked send queue and
' the _OnThread helpers with the event handlers. Combo selections are saved and restored as list
' indexes in an ini section.
Option Explicit On 

Imports System.IO
Imports System.Text
Imports Telsano.Comm
Imports Telsano.Setting
Imports Telsano.IO
Imports Telsano.ExEncoding

Namespace CommChk

    Public Class FormMain
        Inherits System.Windows.Forms.Form
        '
        ' フォーム作成
        '
        Public Sub New()
            MyBase.New()
            ' Windows フォーム デザイナ サポートに必要
            InitializeComponent()
        End Sub
        '
        ' アプリケーションのメイン エントリ ポイントです。
        '
        <STAThread()> Public Shared Sub Main()
            ' Application.Run returns when this form closes, which ends the program; STAThread is
            ' the apartment Windows Forms and its common dialogs require.
            Application.Run(New FormMain())
        End Sub 'Main

        '
        ' コンスタント
        '
        Private Const ONE_K As Integer = 1024
        Private Const ONE_M As Integer = 1024 * ONE_K

        ''' <summary>
        ''' Sixteen hex bytes per display line, each taking three characters ("XX "), so a full line
        ''' is 48 characters before its CRLF; convertToText relies on that width to resume a partly
        ''' filled line.
        ''' </summary>
        Private Const LINE_BYTES_HEX As Integer = 16
        ''' <summary>
        ''' Twelve decimal bytes per line, each taking four characters ("DDD "), so a full line is
        ''' also 48 characters before its CRLF.
        ''' </summary>
        Private Const LINE_BYTES_DECIMAL As Integer = 12

        ''' <summary>
        ''' Upper bound of the startup port scan, COM1 to COM256. The three lookup tables below also
        ''' take their size from it and need exactly 256 entries, one per byte value, so changing it
        ''' changes them too.
        ''' </summary>
        Private Const PORT_NUM_MAX As Integer = 256

        ''' <summary>
        ''' Key names inside the ini section named by User. A structure must declare at least one
        ''' instance member, which the private String field provides; the untyped constants take the
        ''' type String from their values.
        ''' </summary>
        Private Structure ini
            Public Const User = "User"
            Private dummy As String
            Public Const LicenseKey = "LicenseKey"
            Public Const Port = "Port"
            Public Const BaudRate = "BaudRate"
            Public Const DataBits = "DataBits"
            Public Const Parity = "Parity"
            Public Const StopBits = "StopBits"
            Public Const Handshaking = "Handshaking"
            Public Const TimeOut = "TimeOut"
            Public Const Thread = "Thread"
            Public Const Delimiter = "Delimiter"
            Public Const ModeW = "ModeW"
            Public Const ModeR = "ModeR"
            Public Const Min = "Min"
            Public Const Max = "Max"
            Public Const Condition = "Condition"
        End Structure

        '
        ' 変数
        '
        Private _comm As New AwComm()
        ''' <summary>
        ''' _ini reads and writes the user settings and the license key; _codeConvert supplies the
        ''' ISO and EIA byte translations used by modes 3 and 4.
        ''' </summary>
        Private _ini As New AwIni()
        Private _codeConvert As New AwCodeConvert()

        ''' <summary>
        ''' Worker running beginCommLoop when Thread is ON; it stays Nothing when the loop runs on
        ''' the UI thread, which FormMain_Closing uses to tell the two cases apart.
        ''' </summary>
        Private _threadBCL As System.Threading.Thread

        ''' <summary>
        ''' All received text in display form. The loop always appends here, while the box only gets
        ''' appends when auto update is on, so this is the full copy that the Update button and the
        ''' auto-update toggle load into the box. For hex and decimal its length also fixes where
        ''' the next line break falls.
        ''' </summary>
        Private _sbBuff_R As New System.Text.StringBuilder()

        ''' <summary>
        ''' Lookup tables indexed by byte value, filled by setupDataForConvert: two-digit hex,
        ''' three-digit decimal and one text character. They must be filled before any non-empty
        ''' conversion.
        ''' </summary>
        Private _hex() As String = New String(PORT_NUM_MAX - 1) {}
        Private _decimal() As String = New String(PORT_NUM_MAX - 1) {}
        Private _ascii() As String = New String(PORT_NUM_MAX - 1) {}

        ''' <summary>
        ''' Character standing for byte 0 and for bytes 128 to 255 in the text modes;
        ''' convertToBinary turns it back into 0. It is set in FormMain_Load before the tables that
        ''' copy it.
        ''' </summary>
        Private _charNull As String

        ''' <summary>
        ''' The loop runs while this is True. It is set before the loop starts and cleared first
        ''' when disconnecting.
        ''' </summary>
        Private _connected As Boolean = False

        ''' <summary>
        ''' Byte forms of the send and receive boxes. The loop never adds received bytes here; they
        ''' reach _bytesMain_R only when the receive text is parsed back by Format, by leaving the
        ''' box or by entering the mode combo.
        ''' </summary>
        Private _bytesMain_W() As Byte = Nothing
        Private _bytesMain_R() As Byte = Nothing

        ''' <summary>
        ''' Copies of the mode combos' indexes (0 hex, 1 decimal, 2 ASCII, 3 ISO, 4 EIA), kept by
        ''' the SelectedIndexChanged handlers so the loop reads a field and not a control.
        ''' </summary>
        Private _mode_W As Integer = 0
        Private _mode_R As Integer = 0

        ''' <summary>
        ''' Counts shown on the byte labels: the send count is the length of the send data, not how
        ''' much has been written; the receive count grows with every read.
        ''' </summary>
        Private _bytesLen_W As Integer = 0
        Private _bytesLen_R As Integer = 0

        ''' <summary>
        ''' Box text captured on Enter; the Leave handlers reparse only when the text differs from
        ''' it.
        ''' </summary>
        Private _compareText_W As String
        Private _compareText_R As String

        ''' <summary>
        ''' Flags that a box's text is newer than its bytes. The loop sets the receive flag on each
        ''' read.
        ''' </summary>
        Private _textChanged_W As Boolean = False
        Private _textChanged_R As Boolean = False

        ''' <summary>
        ''' This holds bytes waiting for the loop to write. Nothing means nothing is queued. The
        ''' loop's take and Write's append run under _lockWaiting_W.
        ''' </summary>
        Private _bytesWaiting_W() As Byte
        Private ReadOnly _lockWaiting_W As New Object

        ''' <summary>
        ''' Copy of the auto-update check box, so the loop does not read the control from the worker
        ''' thread.
        ''' </summary>
        Private _autoUpdateEnabled_R As Boolean = False

        ''' <summary>
        ''' Continuous-write state: enabled flag, condition index as listed in comboCondition, value
        ''' range and next byte to send. Range and start time are captured when the check box is
        ''' checked.
        ''' </summary>
        Private _enabled_LW As Boolean = False
        Private _conditionIndex_LW As Integer = 0
        Private _minValue_LW As Byte = 0
        Private _maxValue_LW As Byte = 255
        Private _currentValue_LW As Byte = 0

        ''' <summary>
        ''' This is in DateTime ticks, 100 ns each, the same unit as ticksPerByte.
        ''' </summary>
        Private _startTicks_LW As Long

        ''' <summary>
        ''' Bytes written since the continuous write was enabled; together with _startTicks_LW it
        ''' decides when the next byte is due.
        ''' </summary>
        Private _wroteCount_LW As Integer = 0


        ''' <summary>
        ''' Set when the form must close without the confirmation box, and by Closing to ask the
        ''' Thread OFF connect handler to close again once its loop has ended.
        ''' </summary>
        Private _immediateCloseRequested As Boolean = False

        ''' <summary>
        ''' Regular and bold copies of the form font, swapped onto the check boxes to show their
        ''' state.
        ''' </summary>
        Private _fontRegular As Font
        Private _fontBold As Font

        ''' <summary>
        ''' Fills every combo and picks defaults. The item order is a contract: indexes are saved to
        ''' the ini, parity, stop bits and handshake indexes are cast straight to the comm
        ''' enumerations, mode indexes select cases in the converters and condition indexes select
        ''' cases in the loop.
        ''' </summary>
        Private Sub setupControls()
            Dim itemText As String = ""

            '---------------------------------------------------------
            ' シリアルポート
            '---------------------------------------------------------
            comboPort.Items.Clear()
            ' Index 0 is the no-port entry, so a port's list index is not its number; checkConnect
            ' parses the number back out of the COMn text. Only ports that can be opened and
            ' closed again at this moment are listed.
            comboPort.Items.Add("----")
            For loopingPortNumber As Integer = 1 To PORT_NUM_MAX
                _comm.PortNumber = loopingPortNumber
                If _comm.OpenPort() Then
                    comboPort.Items.Add("COM" & loopingPortNumber.ToString())
                    _comm.ClosePort()
                End If
            Next loopingPortNumber
            comboPort.SelectedIndex = 0

            '---------------------------------------------------------
            ' 基本条件
            '---------------------------------------------------------
            comboBaudRate.Items.Add("75")
            comboBaudRate.Items.Add("110")
            comboBaudRate.Items.Add("150")
            comboBaudRate.Items.Add("300")
            comboBaudRate.Items.Add("600")
            comboBaudRate.Items.Add("1200")
            comboBaudRate.Items.Add("1800")
            comboBaudRate.Items.Add("2400")
            comboBaudRate.Items.Add("4800")
            comboBaudRate.Items.Add("7200")
            comboBaudRate.Items.Add("9600")
            comboBaudRate.Items.Add("14400")
            comboBaudRate.Items.Add("19200")
            comboBaudRate.Items.Add("38400")
            comboBaudRate.Items.Add("56000")
            comboBaudRate.Items.Add("57600")
            comboBaudRate.Items.Add("115200")
            comboBaudRate.Items.Add("128000")
            comboBaudRate.Items.Add("256000")
            ' Index 10 is 9600.
            comboBaudRate.SelectedIndex = 10

            comboDataBits.Items.Add("4")
            comboDataBits.Items.Add("5")
            comboDataBits.Items.Add("6")
            comboDataBits.Items.Add("7")
            comboDataBits.Items.Add("8")
            ' Index 4 is 8 data bits.
            comboDataBits.SelectedIndex = 4

            comboParity.Items.Add("None")
            comboParity.Items.Add("Odd")
            comboParity.Items.Add("Even")
            comboParity.Items.Add("Mark")
            comboParity.Items.Add("Space")
            comboParity.SelectedIndex = 0

            comboStopBits.Items.Add("1")
            comboStopBits.Items.Add("1.5")
            comboStopBits.Items.Add("2")
            comboStopBits.SelectedIndex = 0

            comboHandShake.Items.Add("None")
            comboHandShake.Items.Add("Xon/Xoff")
            comboHandShake.Items.Add("RTS/CTS")
            comboHandShake.Items.Add("DTR/DSR")
            comboHandShake.SelectedIndex = 0

            comboTimeOut.Items.Add("100")
            comboTimeOut.Items.Add("200")
            comboTimeOut.Items.Add("500")
            comboTimeOut.Items.Add("1000")
            comboTimeOut.Items.Add("2000")
            comboTimeOut.Items.Add("5000")
            comboTimeOut.Items.Add("10000")
            ' Index 3 is 1000.
            comboTimeOut.SelectedIndex = 3

            comboThread.Items.Add("OFF")
            comboThread.Items.Add("ON")
            comboThread.SelectedIndex = 0

            comboDelimiter.Items.Add("None")
            comboDelimiter.Items.Add("CR")
            comboDelimiter.Items.Add("LF")
            comboDelimiter.Items.Add("CRLF")
            comboDelimiter.SelectedIndex = 0

            comboModeW.Items.Add("Binary (Hexadecimal)")
            comboModeW.Items.Add("Binary (Decimal)")
            comboModeW.Items.Add("Text (ASCII)")
            ' Modes 3 and 4 are listed only when this edition-name check matches; otherwise a
            ' saved ModeW or ModeR of 3 or 4 is out of range.
            If AppValue.EditionName = "Professional Edition" Then
                comboModeW.Items.Add("Text (ISO)")
                comboModeW.Items.Add("Text (EIA)")
            End If
            comboModeW.SelectedIndex = 0

            comboModeR.Items.Add("Binary (Hexadecimal)")
            comboModeR.Items.Add("Binary (Decimal)")
            comboModeR.Items.Add("Text (ASCII)")
            If AppValue.EditionName = "Professional Edition" Then
                comboModeR.Items.Add("Text (ISO)")
                comboModeR.Items.Add("Text (EIA)")
            End If
            comboModeR.SelectedIndex = 0

            ' One entry per byte value, so SelectedIndex equals the byte: index 65 reads "0x41
            ' (065)". The continuous write casts the indexes straight to bytes.
            For loopingNum As Integer = 0 To 255
                itemText = "0x" & loopingNum.ToString("X2") & " (" & loopingNum.ToString("000") & ")"
                comboMin.Items.Add(itemText)
                comboMax.Items.Add(itemText)
            Next loopingNum
            comboMin.SelectedIndex = 0
            comboMax.SelectedIndex = 255

            ' Index order matches the Select Case in beginCommLoop: 0 none, 1 CTS off, 2 CTS on, 3
            ' DSR off, 4 DSR on.
            comboCondition.Items.Add("None")
            comboCondition.Items.Add("CTS-OFF")
            comboCondition.Items.Add("CTS- ON")
            comboCondition.Items.Add("DSR-OFF")
            comboCondition.Items.Add("DSR- ON")
            comboCondition.SelectedIndex = 0

            ' A fixed-width font keeps the hex and decimal columns aligned.
            Dim dataFont As New Font("Courier New", 9)
            textDataW.Font = dataFont
            textDataR.Font = dataFont
        End Sub
        ''' <summary>
        ''' Polls the open port until _connected turns False. With Thread OFF it runs inside
        ''' checkConnect's handler on the UI thread, and DoEvents lets other handlers, including the
        ''' disconnect, run within each pass; with Thread ON it runs on _threadBCL and touches
        ''' controls only through the _OnThread helpers. Each pass sends at most one queued block,
        ''' reads what has arrived, sends at most one continuous byte and refreshes the labels.
        ''' </summary>
        Private Sub beginCommLoop()
            ' One-byte buffer reused for every continuous write.
            Dim byte_LW() As Byte = New Byte(0) {}
            Dim waitingBytes() As Byte

            Dim ticksPerByte As Integer

            ' DateTime ticks for one baud period, times ten. At 9600 baud, 10000000 / 9600 is
            ' 1041.67, CInt gives 1042, so a byte is due every 10420 ticks, about 1.04 ms. The
            ' rate is read once; the baud combo is locked while connected.
            ticksPerByte = CInt(10000000 / _comm.BaudRate) * 10

            While _connected
                ' Handlers run here; with Thread OFF a Write click, a disconnect or a close can
                ' all happen inside this call.
                System.Windows.Forms.Application.DoEvents()

                ' The whole pending block is taken and the queue cleared at once, then written, so
                ' a Write clicked meanwhile (Thread ON) queues a new block. The loop sleeps only
                ' when there was nothing to send, so sending is not delayed.
                If _bytesWaiting_W IsNot Nothing Then
                    SyncLock _lockWaiting_W
                        waitingBytes = _bytesWaiting_W
                        _bytesWaiting_W = Nothing
                    End SyncLock
                    _comm.WriteBinary(waitingBytes)
                Else
                    System.Threading.Thread.Sleep(1)
                End If

                ' _connected is tested again because a disconnect handled in DoEvents may already
                ' have closed the port. Reads are converted with the append flag so hex and
                ' decimal lines continue where the buffer's last line stopped.
                If (0 < _comm.ReadBufferDataSize) And _connected Then
                    Dim readBytes() As Byte = _comm.ReadBinary()
                    Dim readText As String = convertToText(readBytes, _mode_R, True)
                    If _autoUpdateEnabled_R Then
                        appendText_OnThread(textDataR, readText)
                    End If
                    ' The buffer is appended whether or not the box is, so it stays the full copy.
                    _sbBuff_R.Append(readText)
                    ' Marks the receive text as newer than _bytesMain_R, for comboModeR_Enter.
                    _textChanged_R = True

                    _bytesLen_R += getArrayLength(readBytes)
                End If

                ' While the condition is false nothing is written but the schedule keeps running,
                ' so once it turns true the overdue bytes go out one per pass until the count
                ' catches up.
                If _enabled_LW Then

                    Dim conditionMet As Boolean = False

                    Select Case _conditionIndex_LW
                        Case 0
                            conditionMet = True

                        Case 1
                            If Not _comm.Cts Then
                                conditionMet = True
                            End If

                        Case 2
                            If _comm.Cts Then
                                conditionMet = True
                            End If

                        Case 3
                            If Not _comm.Dsr Then
                                conditionMet = True
                            End If

                        Case 4
                            If _comm.Dsr Then
                                conditionMet = True
                            End If

                    End Select

                    If conditionMet Then
                        ' The n-th byte is due at n * ticksPerByte ticks after the start time, not
                        ' after the previous write. If the loop falls behind, due bytes go out on
                        ' consecutive passes until the schedule is met again. The +1 keeps the
                        ' first byte from going out on a zero-tick difference.
                        If CLng(ticksPerByte) * _wroteCount_LW + 1 <= System.DateTime.Now.Ticks - _startTicks_LW Then
                            ' Checked again because DoEvents earlier in this pass may have
                            ' disconnected.
                            If _connected Then
                                byte_LW(0) = _currentValue_LW
                                _comm.WriteBinary(byte_LW)
                                _wroteCount_LW += 1
                                ' Values cycle from min to max and wrap. With min 0x30 and max
                                ' 0x32 the bytes sent are 30 31 32 30 31 and so on; when min
                                ' equals max the same byte repeats.
                                If _currentValue_LW < _maxValue_LW Then
                                    _currentValue_LW += 1
                                Else
                                    _currentValue_LW = _minValue_LW
                                End If
                            End If
                        End If
                    End If

                End If

                ' Refreshed on every pass; from the worker each call waits for the UI thread
                ' through Invoke.
                setupCommStateMonitor()
                setupCounter()

            End While

        End Sub
        ''' <summary>
        ''' Parses box text in the given mode into bytes. It returns Nothing for empty input (after
        ''' trimming in the binary modes) and for a mode outside 0 to 4. A hex or decimal token that
        ''' does not parse or does not fit a byte becomes 0 instead of an error.
        ''' </summary>
        Private Function convertToBinary(ByVal srcText As String, ByVal srcMode As Integer) As Byte()

            Dim len As Integer

            Dim byteval() As Byte = Nothing
            Dim splitStr() As String = Nothing

            Dim byteOne() As Byte = Nothing

            Dim loopingIndex As Integer
            Dim targetString As String

            Select Case srcMode
                Case 0
                    srcText = srcText.Trim()
                    If srcText.Length = 0 Then
                        Return Nothing
                    End If
                    ' Line breaks become spaces and runs of spaces collapse to one, so the split
                    ' gives one token per byte. Example: "0a  FF", a line break, "zz 1ff" becomes
                    ' "0a FF zz 1ff" and then 0x0A, 0xFF, 0x00, 0x00. After Trim a double space
                    ' cannot start the string, so the IndexOf test ends the loop at -1.
                    srcText = srcText.Replace(vbCrLf, " ").Replace(vbLf, " ")
                    While 0 < srcText.IndexOf("  ")
                        srcText = srcText.Replace("  ", " ")
                    End While
                    srcText = srcText.Trim()
                    splitStr = srcText.Split(" "c)
                    len = getArrayLength(splitStr)
                    ReDim byteval(len - 1)
                    For loopingIndex = 0 To len - 1
                        Try
                            byteval(loopingIndex) = System.Convert.ToByte(splitStr(loopingIndex), 16)
                        Catch
                            byteval(loopingIndex) = 0
                        End Try
                    Next loopingIndex

                ' Same as hex but in base 10: "65 300 x" gives 65, 0, 0, because 300 does not fit
                ' a byte.
                Case 1
                    srcText = srcText.Trim()
                    If srcText.Length = 0 Then
                        Return Nothing
                    End If
                    srcText = srcText.Replace(vbCrLf, " ").Replace(vbLf, " ")
                    While 0 < srcText.IndexOf("  ")
                        srcText = srcText.Replace("  ", " ")
                    End While
                    splitStr = srcText.Split(" "c)
                    len = getArrayLength(splitStr)
                    ReDim byteval(len - 1)
                    For loopingIndex = 0 To len - 1
                        Try
                            byteval(loopingIndex) = System.Convert.ToByte(splitStr(loopingIndex), 10)
                        Catch
                            byteval(loopingIndex) = 0
                        End Try
                    Next loopingIndex

                ' One byte per character. The ASCII encoder returns "?" for characters outside
                ' ASCII, so _charNull is tested first to give 0 instead.
                Case 2
                    If srcText.Length = 0 Then
                        Return Nothing
                    End If
                    len = srcText.Length
                    ReDim byteval(len - 1)
                    For loopingIndex = 0 To len - 1
                        targetString = srcText.Substring(loopingIndex, 1)
                        If targetString = _charNull Then
                            byteval(loopingIndex) = 0
                        Else
                            byteOne = System.Text.Encoding.ASCII.GetBytes(targetString)
                            byteval(loopingIndex) = byteOne(0)
                        End If
                    Next loopingIndex

                ' As mode 2, then the ASCII byte is translated by ConvertToIso; _charNull still
                ' maps to 0 untranslated.
                Case 3
                    If srcText.Length = 0 Then
                        Return Nothing
                    End If
                    len = srcText.Length
                    ReDim byteval(len - 1)
                    For loopingIndex = 0 To len - 1
                        targetString = srcText.Substring(loopingIndex, 1)
                        If targetString = _charNull Then
                            byteval(loopingIndex) = 0
                        Else
                            byteOne = System.Text.Encoding.ASCII.GetBytes(targetString)
                            byteval(loopingIndex) = _codeConvert.ConvertToIso(byteOne(0), AwCodeType.Ascii)
                        End If
                    Next loopingIndex

                ' As mode 3, translated by ConvertToEia.
                Case 4
                    If srcText.Length = 0 Then
                        Return Nothing
                    End If
                    len = srcText.Length
                    ReDim byteval(len - 1)
                    For loopingIndex = 0 To len - 1
                        targetString = srcText.Substring(loopingIndex, 1)
                        If targetString = _charNull Then
                            byteval(loopingIndex) = 0
                        Else
                            byteOne = System.Text.Encoding.ASCII.GetBytes(targetString)
                            byteval(loopingIndex) = _codeConvert.ConvertToEia(byteOne(0), AwCodeType.Ascii)
                        End If
                    Next loopingIndex

            End Select

            Return byteval

        End Function
        ''' <summary>
        ''' Renders bytes in the given mode through the lookup tables; empty or Nothing input gives
        ''' "". Hex and decimal add a CRLF after each full line; the text modes map each byte to one
        ''' character. appendText True starts the first line where _sbBuff_R's last line ended, for
        ''' text added after the buffer; False starts a fresh line.
        ''' </summary>
        Private Function convertToText(ByVal srcBytes() As Byte, _
                                                        ByVal destMode As Integer, _
                                                        ByVal appendText As Boolean) As String

            Const useAppend As Boolean = True

            Dim lenData As Integer = getArrayLength(srcBytes)
            If lenData = 0 Then
                Return ""
            End If

            Dim sb As New System.Text.StringBuilder()

            Dim charByte() As Byte = New Byte(0) {}

            Dim loopingIndex As Integer
            Dim currentLinePosition As Integer = 0

            Select Case destMode

                Case 0
                    If appendText = useAppend Then
                        ' A full line is 48 characters plus CRLF, so the buffer length mod 50 is
                        ' the position in its last line. Example: 65 buffered characters give 15,
                        ' so the first 11 new bytes finish that line. This holds only while the
                        ' buffer holds this mode's output.
                        currentLinePosition = _sbBuff_R.Length Mod (LINE_BYTES_HEX * 3 + 2)
                    End If
                    For loopingIndex = 0 To lenData - 1
                        sb.Append(_hex(CInt(srcBytes(loopingIndex))) & " ")
                        currentLinePosition += 3
                        If (LINE_BYTES_HEX * 3) <= currentLinePosition Then
                            sb.Append(vbCrLf)
                            currentLinePosition = 0
                        End If
                    Next loopingIndex

                Case 1
                    If appendText = useAppend Then
                        ' Same arithmetic with four characters per byte: a buffer of 74 characters
                        ' is at position 24, six bytes into its line.
                        currentLinePosition = _sbBuff_R.Length Mod (LINE_BYTES_DECIMAL * 4 + 2)
                    End If
                    For loopingIndex = 0 To lenData - 1
                        sb.Append(_decimal(CInt(srcBytes(loopingIndex))) & " ")
                        currentLinePosition += 4
                        If (LINE_BYTES_DECIMAL * 4) <= currentLinePosition Then
                            sb.Append(vbCrLf)
                            currentLinePosition = 0
                        End If
                    Next loopingIndex

                ' Bytes 1 to 127 become their ASCII character; 0 and 128 to 255 become _charNull,
                ' so on parsing back byte 0 returns as 0 and every high byte also returns as 0.
                Case 2
                    For loopingIndex = 0 To lenData - 1
                        sb.Append(_ascii(CInt(srcBytes(loopingIndex))))
                    Next loopingIndex

                Case 3
                    For loopingIndex = 0 To lenData - 1
                        ' The received byte is first translated from ISO to ASCII, then shown
                        ' through the ASCII table.
                        charByte(0) = _codeConvert.ConvertToAscii(srcBytes(loopingIndex), AwCodeType.Iso)
                        sb.Append(_ascii(CInt(charByte(0))))
                    Next loopingIndex

                Case 4
                    For loopingIndex = 0 To lenData - 1
                        charByte(0) = _codeConvert.ConvertToAscii(srcBytes(loopingIndex), AwCodeType.Eia)
                        sb.Append(_ascii(CInt(charByte(0))))
                    Next loopingIndex

            End Select

            Return sb.ToString()

        End Function


        ''' <summary>
        ''' Fills the three lookup tables. It must run after _charNull is set, since the text table
        ''' copies it, and before any non-empty convertToText.
        ''' </summary>
        Private Sub setupDataForConvert()

            Dim byteOne_LW() As Byte = New Byte(0) {}

            Dim loopingNumber_LW As Integer = 0
            While loopingNumber_LW <= 255
                byteOne_LW(0) = CByte(loopingNumber_LW)
                _hex(loopingNumber_LW) = byteOne_LW(0).ToString("X2")
                loopingNumber_LW += 1
            End While

            loopingNumber_LW = 0
            While loopingNumber_LW <= 255
                byteOne_LW(0) = CByte(loopingNumber_LW)
                ' D3 pads to three digits, so 7 becomes "007" and every decimal entry is four
                ' characters with its space.
                _decimal(loopingNumber_LW) = byteOne_LW(0).ToString("D3")
                loopingNumber_LW += 1
            End While

            _ascii(0) = _charNull
            loopingNumber_LW = 1
            While loopingNumber_LW <= 127
                byteOne_LW(0) = CByte(loopingNumber_LW)
                _ascii(loopingNumber_LW) = System.Text.Encoding.ASCII.GetString(byteOne_LW)
                loopingNumber_LW += 1
            End While
            loopingNumber_LW = 128
            While loopingNumber_LW <= 255
                _ascii(loopingNumber_LW) = _charNull
                loopingNumber_LW += 1
            End While

        End Sub

        ''' <summary>
        ''' Shows CTS and DSR on the labels through the marshalling setter, so both the loop and the
        ''' UI handlers can call it.
        ''' </summary>
        Private Sub setupCommStateMonitor()

            If _comm Is Nothing Then
                Return
            End If

            Dim text_CTS As String
            If _comm.Cts Then
                text_CTS = "CTS- ON"
            Else
                text_CTS = "CTS-OFF"
            End If

            setControlText_OnThread(labelCts, text_CTS)

            Dim text_DSR As String
            If _comm.Dsr Then
                text_DSR = "DSR- ON"
            Else
                text_DSR = "DSR-OFF"
            End If

            setControlText_OnThread(labelDsr, text_DSR)

        End Sub

        ''' <summary>
        ''' Formats both counts with group separators, for example 12345 as "12,345" in a culture
        ''' that groups with commas.
        ''' </summary>
        Private Sub setupCounter()
            setControlText_OnThread(labelBytesW, _bytesLen_W.ToString("#,##0"))
            setControlText_OnThread(labelBytesR, _bytesLen_R.ToString("#,##0"))
        End Sub

        ''' <summary>
        ''' Returns a new array of newLength holding the first min(old, new) bytes, with any extra
        ''' slots 0. targetArray must not be Nothing. The input array is not changed, so callers
        ''' grow a shared array by replacing the reference.
        ''' </summary>
        Private Function getNewLengthArray(ByVal targetArray() As Byte, ByVal newLength As Integer) As Byte()
            Dim destArray() As Byte = New Byte(newLength - 1) {}
            If targetArray.Length <= newLength Then
                Array.Copy(targetArray, destArray, targetArray.Length)
            Else
                Array.Copy(targetArray, destArray, newLength)
            End If
            Return destArray
        End Function
        ''' <summary>
        ''' Nothing counts as length 0, so callers treat a missing array like an empty one.
        ''' </summary>
        Private Function getArrayLength(ByVal targetArray() As Byte) As Integer
            If targetArray Is Nothing Then
                Return 0
            End If
            Return targetArray.Length
        End Function
        Private Function getArrayLength(ByVal targetArray() As String) As Integer
            If targetArray Is Nothing Then
                Return 0
            End If
            Return targetArray.Length
        End Function

        Private Delegate Sub Delegate_SetControlText(ByVal target As Control, ByVal text As String)
        ''' <summary>
        ''' Sets a control's text from any thread: off the UI thread it calls itself again through
        ''' Me.Invoke, which waits until the UI thread has run it.
        ''' </summary>
        Private Sub setControlText_OnThread(ByVal target As Control, ByVal newText As String)
            ' テキストフィールドがUIスレッドで作成されたかどうかを判断する
            If target.InvokeRequired Then
                ' InvokeRequired が true の場合、別のスレッドから呼び出されたので
                ' SetControlText自身を呼び出す委譲をインスタンス化してInvokeを使用する
                Dim d As New Delegate_SetControlText(AddressOf setControlText_OnThread)
                ' 呼び出しは、スレッドプールのスレッドから、または 
                ' UIスレッド内の他のコードから行われる可能性があるため
                ' Invokeを使用してUIをUIスレッド上で更新する
                Me.Invoke(d, New Object() {target, newText})
            Else
                ' InvokeRequired が false の場合、直接ウィンドウ要素を更新する
                target.Text = newText
                ' Repaints at once rather than waiting for the next paint message.
                target.Update()
            End If
        End Sub

        Private Delegate Sub Delegate_AppendText(ByVal target As TextBox, ByVal text As String)
        ''' <summary>
        ''' Appends to a text box from any thread, marshalling itself in the same way as
        ''' setControlText_OnThread.
        ''' </summary>
        Private Sub appendText_OnThread(ByVal target As TextBox, ByVal newText As String)
            ' テキストフィールドがUIスレッドで作成されたかどうかを判断する
            If target.InvokeRequired Then
                ' InvokeRequired が true の場合、別のスレッドから呼び出されたので
                ' 自身を呼び出す委譲をインスタンス化してInvokeを使用する
                Dim d As New Delegate_AppendText(AddressOf appendText_OnThread)
                ' 呼び出しは、スレッドプールのスレッドから、または 
                ' UIスレッド内の他のコードから行われる可能性があるため
                ' Invokeを使用して自身を呼び出してUIスレッド上で更新する
                Me.Invoke(d, New Object() {target, newText})
            Else
                ' InvokeRequired が false の場合、直接ウィンドウ要素を更新する
                target.AppendText(newText)
            End If
        End Sub


        ''' <summary>
        ''' Startup order matters: fonts and _charNull first, then the combos are filled, then saved
        ''' indexes are restored, then the lookup tables are built. Restoring an index raises the
        ''' combos' SelectedIndexChanged handlers, which copy the selection into _mode_W, _mode_R
        ''' and _conditionIndex_LW and enable or disable the connect controls; conversions during
        ''' the restore see no data and return early, so they do not need the tables yet.
        ''' </summary>
        Private Sub FormMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            _fontRegular = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
            _fontBold = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold)

            _charNull = Convert.ToString(ChrW(128))

            setupControls()

            Try
                ' Each setting is restored by list index, so the item order in setupControls must
                ' not change. The first bad or out-of-range value throws and skips all later
                ' restores, which keep their setupControls defaults. A saved mode 3 or 4 fails
                ' when the edition lists only three modes.
                ' A saved port beyond this start's list, such as a removed adapter, leaves "----"
                ' selected, so the settings after it are still restored.
                Dim portIndex As Integer = Integer.Parse(_ini.GetValue(ini.User, ini.Port, "0"))
                If portIndex < comboPort.Items.Count Then comboPort.SelectedIndex = portIndex
                comboBaudRate.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.BaudRate, "10"))
                comboDataBits.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.DataBits, "4"))
                comboParity.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.Parity, "0"))
                comboStopBits.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.StopBits, "0"))
                comboHandShake.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.Handshaking, "0"))
                comboTimeOut.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.TimeOut, "3"))
                comboThread.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.Thread, "0"))
                comboDelimiter.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.Delimiter, "0"))
                comboModeW.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.ModeW, "0"))
                comboModeR.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.ModeR, "0"))
                comboMin.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.Min, "0"))
                comboMax.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.Max, "255"))
                comboCondition.SelectedIndex = Integer.Parse(_ini.GetValue(ini.User, ini.Condition, "0"))
            Catch

            End Try

            setupCommStateMonitor()

            setupDataForConvert()

            '-------------------------------
            '　ライセンスの確認
            '-------------------------------
            Dim IniLicense As String = _ini.GetValue(ini.User, ini.LicenseKey, "")
            ' Yes stores the key so the dialog is not shown again, No continues without storing it
            ' so it returns at the next start, and Cancel closes without the close confirmation.
            If IniLicense <> AppValue.LicenseKey Then
                Dim Dg As New FormDlgLicense(AppValue.LicenseKey)
                Select Case Dg.ShowDialog(Me)
                    Case DialogResult.Yes
                        '同意した
                        _ini.WriteValue(ini.User, ini.LicenseKey, AppValue.LicenseKey)
                    Case DialogResult.No
                    Case DialogResult.Cancel
                        'アプリケーションを終了
                        _immediateCloseRequested = True
                        Me.Close()
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Asks for confirmation unless a silent close was requested, then disconnects through
        ''' checkConnect and saves every combo index. The save also runs when the close is cancelled
        ''' for the Thread OFF case below, and runs again on the second close.
        ''' </summary>
        Private Sub FormMain_Closing(ByVal sender As Object, ByVal e As ComponentModel.CancelEventArgs) Handles MyBase.Closing
            Dim ret As DialogResult

            If _immediateCloseRequested = False Then
                Dim msg As String = "Do you permit of closing this software?    "
                ret = MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                If ret = DialogResult.Cancel Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' Under Mono a close inside the Thread OFF loop's DoEvents loses its quit message and
            ' the program never ends: the loop is stopped and Connect's handler closes again.
            If _connected AndAlso _threadBCL Is Nothing Then
                _immediateCloseRequested = True
                e.Cancel = True
            End If

            ' Unchecking runs checkConnect's handler, which clears _connected, closes the port and
            ' stops any worker; with Thread OFF the loop then ends on its next test.
            checkConnect.Checked = False

            ' Indexes, not values, are saved, matching how FormMain_Load restores them.
            _ini.WriteValue(ini.User, ini.Port, comboPort.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.BaudRate, comboBaudRate.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.DataBits, comboDataBits.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.Parity, comboParity.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.StopBits, comboStopBits.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.Handshaking, comboHandShake.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.TimeOut, comboTimeOut.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.Thread, comboThread.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.Delimiter, comboDelimiter.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.ModeW, comboModeW.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.ModeR, comboModeR.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.Min, comboMin.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.Max, comboMax.SelectedIndex.ToString())
            _ini.WriteValue(ini.User, ini.Condition, comboCondition.SelectedIndex.ToString())

        End Sub


        '
        '  メニューコマンド
        '
        Private Sub menuFileOpenW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFileOpenW.Click

            Dim filename As String
            Dim filter As String
            filter = "Binary files (*.bin)|*.bin" & _
                       "|" & "Data files (*.dat)|*.dat" & _
                       "|" & "Text files (*.txt)|*.txt" & _
                       "|" & "All files (*.*)|*.*"
            ' Loads a whole file as send data: the bytes replace _bytesMain_W, the count is set
            ' from their length and the box shows them in the current send mode. An empty name
            ' from the dialog means it was cancelled.
            filename = AwFileDialog.GetOpenFileName("Load Send Data", "", filter)
            Me.Update()

            If filename <> "" Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                Dim br As BinaryReader
                Dim fs As FileStream
                ' A file that cannot be opened, for example because it is locked, shows a message.
                Try
                    fs = New FileStream(filename, FileMode.Open, FileAccess.Read)
                Catch
                    MessageBox.Show("Cannot load this file.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                br = New BinaryReader(fs)

                'データ読み込み 
                Dim toRead() As Byte = New Byte(CInt(fs.Length) - 1) {}
                br.Read(toRead, 0, CInt(fs.Length))
                br.Close()
                fs.Close()
                br = Nothing
                fs = Nothing
                System.GC.Collect()

                _bytesMain_W = toRead
                _bytesLen_W = getArrayLength(toRead)
                textDataW.Clear()
                textDataW.Text = convertToText(_bytesMain_W, comboModeW.SelectedIndex, False)

                setupCounter()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End Sub
        ''' <summary>
        ''' Loads a file as receive data like the send loader, and also resets _sbBuff_R to the
        ''' shown text so later appends and line positions continue from it.
        ''' </summary>
        Private Sub menuFileOpenR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFileOpenR.Click

            Dim filename As String
            Dim filter As String
            filter = "Binary files (*.bin)|*.bin" & _
                       "|" & "Data files (*.dat)|*.dat" & _
                       "|" & "Text files (*.txt)|*.txt" & _
                       "|" & "All files (*.*)|*.*"
            filename = AwFileDialog.GetOpenFileName("Load Receive Data", "", filter)
            Me.Update()

            If filename <> "" Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                Dim br As BinaryReader
                Dim fs As FileStream
                ' A file that cannot be opened, for example because it is locked, shows a message.
                Try
                    fs = New FileStream(filename, FileMode.Open, FileAccess.Read)
                Catch
                    MessageBox.Show("Cannot load this file.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                br = New BinaryReader(fs)

                'データ読み込み 
                Dim toRead() As Byte = New Byte(CInt(fs.Length) - 1) {}
                br.Read(toRead, 0, CInt(fs.Length))
                br.Close()
                fs.Close()
                br = Nothing
                fs = Nothing
                System.GC.Collect()

                _bytesMain_R = toRead
                _bytesLen_R = getArrayLength(toRead)
                textDataR.Clear()
                textDataR.Text = convertToText(_bytesMain_R, comboModeR.SelectedIndex, False)
                _sbBuff_R.Length = 0
                _sbBuff_R.Append(textDataR.Text)

                setupCounter()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End Sub

        ''' <summary>
        ''' Formats the send box first, so unparsed edits are turned into _bytesMain_W and are what
        ''' gets written. Empty send data writes an empty file.
        ''' </summary>
        Private Sub menuFileSaveW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFileSaveW.Click
            buttonFormatW_Click(Nothing, Nothing)

            Dim filename As String
            Dim filter As String
            filter = "Binary files (*.bin)|*.bin" & _
                       "|" & "Data files (*.dat)|*.dat" & _
                       "|" & "Text files (*.txt)|*.txt" & _
                       "|" & "All files (*.*)|*.*"

            filename = AwFileDialog.GetSaveFileName("Save Send Data", "", "", filter)

            Me.Update()

            If filename <> "" Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                Dim msg As String
                Dim fs As FileStream
                ' An existing file is truncated and rewritten. Failure to open or create it shows a
                ' message and saves nothing.
                Try
                    If File.Exists(filename) Then
                        fs = New FileStream(filename, FileMode.Create, FileAccess.Write)
                    Else
                        fs = New FileStream(filename, FileMode.CreateNew, FileAccess.Write)
                    End If
                Catch
                    msg = "Cannot save as this filename.    "
                    MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim bw As BinaryWriter = New BinaryWriter(fs)
                If Not (_bytesMain_W Is Nothing) Then
                    bw.Write(_bytesMain_W)
                End If
                bw.Close()
                fs.Close()
                bw = Nothing
                fs = Nothing
                System.GC.Collect()

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                msg = "Saved send data.    "
                MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End Sub
        ''' <summary>
        ''' Same as the send save, for _bytesMain_R; formatting first turns the received text into
        ''' bytes, since receiving only appends text.
        ''' </summary>
        Private Sub menuFileSaveR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFileSaveR.Click
            buttonFormatR_Click(Nothing, Nothing)

            Dim filename As String
            Dim filter As String
            filter = "Binary files (*.bin)|*.bin" & _
                       "|" & "Data files (*.dat)|*.dat" & _
                       "|" & "Text files (*.txt)|*.txt" & _
                       "|" & "All files (*.*)|*.*"

            filename = AwFileDialog.GetSaveFileName("Save Receive Data", "", "", filter)

            Me.Update()

            If filename <> "" Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                Dim msg As String
                Dim fs As FileStream
                ' File.Exists picks Create, which truncates an existing file, or CreateNew
                ' otherwise; any failure to open, including a file created between the check and
                ' the open, shows a message and saves nothing.
                Try
                    If File.Exists(filename) Then
                        fs = New FileStream(filename, FileMode.Create, FileAccess.Write)
                    Else
                        fs = New FileStream(filename, FileMode.CreateNew, FileAccess.Write)
                    End If
                Catch
                    msg = "Cannot save as this filename.    "
                    MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim bw As BinaryWriter = New BinaryWriter(fs)
                If Not (_bytesMain_R Is Nothing) Then
                    bw.Write(_bytesMain_R)
                End If
                bw.Close()
                fs.Close()
                bw = Nothing
                fs = Nothing
                System.GC.Collect()

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                msg = "Saved receive data.    "
                MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End Sub
        ''' <summary>
        ''' Close raises FormMain_Closing, so exiting gets the same confirmation and settings save.
        ''' </summary>
        Private Sub menuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuFileExit.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Opens the readme beside the executable with its associated program; any failure to start
        ''' it shows the not-found message.
        ''' </summary>
        Private Sub menuHelpReadme_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuHelpReadme.Click
            Try
                Process.Start(Application.StartupPath & "\Readme_En.txt")
            Catch
                Dim msg As String = "Readme file is not found.    "
                MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub
        ''' <summary>
        ''' Downloads a small ini-format file named from the update id, compares its Version with
        ''' this program's and reports the result. The local copy is deleted before the download and
        ''' again at the end. Any download, parse or version error shows the cannot-confirm message.
        ''' </summary>
        Private Sub menuHelpUpdateCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuHelpUpdateCheck.Click
            Dim updateCheckIniFilename As String = AppValue.UpdateCheckId.ToString().ToLower() & ".txt"
            Dim updateCheckFullpath As String = Application.StartupPath & "\" & updateCheckIniFilename
            Dim updateCheckUrl As String = "http://www.vendor.example/en/update/" & updateCheckIniFilename

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' File.Delete does nothing when the file does not exist.
            System.IO.File.Delete(updateCheckFullpath)

            Dim msg As String
            Try
                Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(updateCheckUrl), System.Net.HttpWebRequest)
                Dim response As System.Net.HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                ' Using closes the response and the file also when the download fails, so the
                ' file can be deleted below.
                Using responseStream As Stream = response.GetResponseStream(), _
                        fs As FileStream = New FileStream(updateCheckFullpath, FileMode.Create, FileAccess.Write)
                    ' Copies the response one byte at a time; ReadByte returns -1 at the end of
                    ' the stream.
                    While True
                        Dim buf As Integer = responseStream.ReadByte()
                        If buf = -1 Then Exit While
                        fs.WriteByte(Convert.ToByte(buf))
                    End While
                End Using

                ' Reads the Date, Version, URL and Message keys of the Data section; a missing
                ' Version gives an empty string, which System.Version rejects, ending in the
                ' catch.
                Dim iniUpdateCheck As New Telsano.Setting.AwIni(updateCheckFullpath)
                Dim updateDate As String = iniUpdateCheck.GetValue("Data", "Date", "")
                Dim updateVersion As String = iniUpdateCheck.GetValue("Data", "Version", "")
                Dim updateUrl As String = iniUpdateCheck.GetValue("Data", "URL", "")
                Dim updateMessage As String = iniUpdateCheck.GetValue("Data", "Message", "")

                Dim currentVersion As New System.Version(Application.ProductVersion)
                Dim latestVersion As New System.Version(updateVersion)

                ' Versions compare field by field, so 1.2.10 is newer than 1.2.9. An equal or
                ' newer local version reports itself as the latest.
                Dim compareVersion As Integer = currentVersion.CompareTo(latestVersion)
                If 0 <= compareVersion Then
                    msg = "This software is the latest.      "
                    MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    msg = "The latest release was found.      " & vbCrLf & vbCrLf
                    msg &= "Updated Date: " & updateDate & vbCrLf
                    msg &= "Latest Version: " & latestVersion.ToString()

                    If Not updateMessage = "" Then
                        msg &= vbCrLf & vbCrLf
                        msg &= updateMessage
                    End If

                    If Not updateUrl = "" Then
                        msg &= vbCrLf & vbCrLf
                        msg &= "Do you download?      "
                        Dim ret As DialogResult = MessageBox.Show(msg, "Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If ret = DialogResult.Yes Then
                            ' Only http and https addresses are opened; anything else is ignored
                            ' without a message, as is a failure to start the handler.
                            If updateUrl.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse _
                                    updateUrl.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                                Try
                                    Process.Start(updateUrl)
                                Catch
                                End Try
                            End If
                        End If
                    Else
                        MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Catch
                msg = "Can not confirm the latest release.      " & vbCrLf
                MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            System.IO.File.Delete(updateCheckFullpath)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Sub

        ''' <summary>
        ''' Opens the website address with the default handler; failures are ignored.
        ''' </summary>
        Private Sub menuHelpWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuHelpWebsite.Click
            Try
                Process.Start("http://www.vendor.example/en/")
            Catch
            End Try
        End Sub

        Private Sub menuHelpAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuHelpAbout.Click
            Dim dlgAbout As New FormDlgAbout()
            dlgAbout.ShowDialog(Me)
        End Sub

        ''' <summary>
        ''' Parses the send box in the current mode and redraws it in canonical form, so bad tokens
        ''' show their stored value. Example in hex: "a 1ff" becomes 0x0A, 0x00 and redraws as "0A
        ''' 00 ".
        ''' </summary>
        Private Sub buttonFormatW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonFormatW.Click
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            _bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex)
            _bytesLen_W = getArrayLength(_bytesMain_W)

            textDataW.Clear()
            textDataW.Text = convertToText(_bytesMain_W, comboModeW.SelectedIndex, False)
            textDataW.SelectionStart = 0
            textDataW.SelectionLength = 0

            setupCounter()

            _textChanged_W = False

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Sub

        ''' <summary>
        ''' Same for the receive box, also replacing _sbBuff_R with the redrawn text. The button is
        ''' disabled while connected, as is the receive save that calls it.
        ''' </summary>
        Private Sub buttonFormatR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonFormatR.Click
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            _bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex)
            _bytesLen_R = getArrayLength(_bytesMain_R)

            textDataR.Clear()
            textDataR.Text = convertToText(_bytesMain_R, comboModeR.SelectedIndex, False)
            textDataR.SelectionStart = 0
            textDataR.SelectionLength = 0

            _sbBuff_R.Length = 0
            _sbBuff_R.Append(textDataR.Text)
            setupCounter()

            _textChanged_R = False

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Sub

        ''' <summary>
        ''' Empties the send data and the port's write buffer and zeroes the send count.
        ''' </summary>
        Private Sub buttonClearW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClearW.Click
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            _bytesMain_W = Nothing
            _bytesLen_W = 0

            textDataW.Clear()

            _comm.ClearWriteBuffer()

            setupCounter()

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Sub
        ''' <summary>
        ''' Empties the receive data, its text buffer and the port's read buffer, and zeroes the
        ''' receive count.
        ''' </summary>
        Private Sub buttonClearR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClearR.Click
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            _bytesMain_R = Nothing
            _bytesLen_R = 0

            textDataR.Clear()

            _sbBuff_R.Length = 0

            _comm.ClearReadBuffer()

            setupCounter()

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Sub

        ''' <summary>
        ''' Queues the send data plus the chosen delimiter for the loop to write; nothing is written
        ''' here. It does nothing when there is no send data.
        ''' </summary>
        Private Sub buttonWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonWrite.Click
            If getArrayLength(_bytesMain_W) = 0 Then
                Exit Sub
            End If

            Dim len As Integer
            Dim bytes As Byte() = _bytesMain_W
            len = getArrayLength(bytes)
            ' Delimiter indexes follow comboDelimiter: 1 adds CR (13), 2 LF (10), 3 CR then LF.
            ' getNewLengthArray copies into a new array, so _bytesMain_W never gets the delimiter;
            ' with index 0 the queued array is _bytesMain_W itself.
            Select Case comboDelimiter.SelectedIndex
                Case 0
                    ' None
                Case 1
                    bytes = getNewLengthArray(bytes, len + 1)
                    bytes(len) = 13
                Case 2
                    bytes = getNewLengthArray(bytes, len + 1)
                    bytes(len) = 10
                Case 3
                    bytes = getNewLengthArray(bytes, len + 2)
                    bytes(len) = 13
                    bytes(len + 1) = 10
            End Select

            ' A block not yet taken by the loop is extended rather than replaced, so two quick
            ' clicks send both. Example: 3 bytes waiting plus 2 new give a 5-byte block with the
            ' new bytes at offset 3.
            SyncLock _lockWaiting_W
                If _bytesWaiting_W Is Nothing Then
                    _bytesWaiting_W = bytes
                Else
                    Dim lenOld As Integer = getArrayLength(_bytesWaiting_W)
                    _bytesWaiting_W = getNewLengthArray(_bytesWaiting_W, lenOld + getArrayLength(bytes))
                    bytes.CopyTo(_bytesWaiting_W, lenOld)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Copies the full receive buffer into the box; the button is enabled only while auto
        ''' update is off.
        ''' </summary>
        Private Sub buttonUpdateR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonUpdateR.Click
            textDataR.Text = _sbBuff_R.ToString()
        End Sub

        ''' <summary>
        ''' Switching auto update either way reloads the box from _sbBuff_R, so text received while
        ''' it was off appears; the loop reads the field copy.
        ''' </summary>
        Private Sub checkAutoUpdateR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkAutoUpdateR.CheckedChanged
            Const isChecked As Boolean = True
            If checkAutoUpdateR.Checked = isChecked Then
                checkAutoUpdateR.Font = _fontBold
            Else
                checkAutoUpdateR.Font = _fontRegular
            End If

            _autoUpdateEnabled_R = checkAutoUpdateR.Checked
            textDataR.Text = _sbBuff_R.ToString()

            buttonUpdateR.Enabled = Not checkAutoUpdateR.Checked
        End Sub

        ''' <summary>
        ''' Starts or stops the continuous write. On start the range is checked, the combos are
        ''' locked, the first byte is the minimum and the schedule restarts from now. A reversed
        ''' range shows a message and unchecks the box; that re-enters this handler, which unlocks
        ''' the combos and clears _enabled_LW, and the outer call then sets it False again.
        ''' </summary>
        Private Sub checkContinuous_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkContinuous.CheckedChanged
            Const isChecked As Boolean = True

            If checkContinuous.Checked = isChecked Then
                checkContinuous.Font = _fontBold
            Else
                checkContinuous.Font = _fontRegular
            End If

            ' List index equals byte value, so CByte always fits.
            Dim minValue As Byte = CByte(comboMin.SelectedIndex)
            Dim maxValue As Byte = CByte(comboMax.SelectedIndex)

            If checkContinuous.Checked = isChecked Then
                If minValue <= maxValue Then
                    comboMin.Enabled = False
                    comboMax.Enabled = False
                    comboCondition.Enabled = False
                    _minValue_LW = minValue
                    _maxValue_LW = maxValue
                    _currentValue_LW = minValue

                    _startTicks_LW = System.DateTime.Now.Ticks
                    _wroteCount_LW = 0
                Else
                    Dim msg As String
                    msg = "The relation between the minimum value and maximum value is not right.    "
                    MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    checkContinuous.Checked = False
                End If
            Else
                comboMin.Enabled = True
                comboMax.Enabled = True
                comboCondition.Enabled = True

            End If

            ' The loop tests only this flag, so it is stored after the range and start time.
            _enabled_LW = checkContinuous.Checked

        End Sub

        ''' <summary>
        ''' Opens the port when checked and closes it when unchecked. With Thread OFF the checked
        ''' branch does not return until disconnection, because the loop runs inline; the uncheck
        ''' then arrives as a nested call from the loop's DoEvents. On open failure the box is
        ''' unchecked again, which re-enters this handler and, with _connected False, only does the
        ''' thread cleanup.
        ''' </summary>
        Private Sub checkConnect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkConnect.CheckedChanged

            Const isChecked As Boolean = True

            If checkConnect.Checked = isChecked Then
                checkConnect.Font = _fontBold
            Else
                checkConnect.Font = _fontRegular
            End If

            If checkConnect.Checked = isChecked Then

                Dim portText As String

                portText = comboPort.Text
                ' The list holds COMn texts, so Substring(3) of "COM12" gives 12. The "----" entry
                ' cannot get here because the check box is disabled for index 0.
                _comm.PortNumber = Integer.Parse(portText.Substring(3))
                _comm.BaudRate = Integer.Parse(comboBaudRate.Text)
                _comm.DataBits = CType(Byte.Parse(comboDataBits.Text), AwDataBits)
                _comm.Parity = CType(comboParity.SelectedIndex, AwParity)
                _comm.StopBits = CType(comboStopBits.SelectedIndex, AwStopBits)
                _comm.Handshake = CType(comboHandShake.SelectedIndex, AwHandshake)

                _comm.TimeOut = Integer.Parse(comboTimeOut.Text)

                Dim opened As Boolean = _comm.OpenPort()

                If opened Then
                    ' Set before the loop starts so its While test passes; RTS and DTR are applied
                    ' after opening to match the check boxes.
                    _connected = True

                    _comm.Rts = checkRts.Checked
                    _comm.Dtr = checkDtr.Checked

                    ' File menus, line settings, the receive mode and receive Format are locked
                    ' while connected, since the loop appends text in _mode_R's format; the send
                    ' mode and box stay editable.
                    menuFileOpenW.Enabled = False
                    menuFileOpenR.Enabled = False
                    menuFileSaveW.Enabled = False
                    menuFileSaveR.Enabled = False

                    comboPort.Enabled = False
                    comboBaudRate.Enabled = False
                    comboDataBits.Enabled = False
                    comboParity.Enabled = False
                    comboStopBits.Enabled = False
                    comboHandShake.Enabled = False
                    comboTimeOut.Enabled = False
                    comboThread.Enabled = False
                    comboModeR.Enabled = False
                    buttonFormatR.Enabled = False
                    buttonWrite.Enabled = True
                    checkContinuous.Enabled = True

                    ' Forces auto update on; its handler reloads the box from the buffer.
                    checkAutoUpdateR.Checked = True

                    ' Both port buffers are emptied before polling starts.
                    _comm.ClearWriteBuffer()
                    _comm.ClearReadBuffer()

                    If comboThread.SelectedIndex = 1 Then
                        _threadBCL = New System.Threading.Thread(AddressOf beginCommLoop)
                        _threadBCL.Start()
                    Else
                        beginCommLoop()
                        ' A close asked for inside the loop is done here, once its DoEvents has returned.
                        If _immediateCloseRequested Then Me.Close()
                    End If
                Else
                    _connected = False
                    checkConnect.Checked = False
                    checkContinuous.Checked = False
                End If
            Else
                ' _connected is cleared before ClosePort so the loop stops at its next test; the
                ' remaining lines undo the connect branch's locking.
                If _connected Then
                    _connected = False
                    _comm.ClosePort()

                    menuFileOpenW.Enabled = True
                    menuFileOpenR.Enabled = True
                    menuFileSaveW.Enabled = True
                    menuFileSaveR.Enabled = True

                    comboPort.Enabled = True
                    comboBaudRate.Enabled = True
                    comboDataBits.Enabled = True
                    comboParity.Enabled = True
                    comboStopBits.Enabled = True
                    comboHandShake.Enabled = True
                    comboTimeOut.Enabled = True
                    comboThread.Enabled = True
                    comboModeR.Enabled = True
                    buttonFormatR.Enabled = True
                    buttonWrite.Enabled = False
                    checkContinuous.Enabled = False

                    ' Unchecking these runs their handlers, which stop the continuous write and
                    ' re-enable Update.
                    checkContinuous.Checked = False
                    checkAutoUpdateR.Checked = False
                End If
                ' The worker is aborted and joined before the reference is cleared;
                ' FormMain_Closing treats Nothing here as Thread OFF.
                If Not (_threadBCL Is Nothing) Then
                    _threadBCL.Abort()
                    _threadBCL.Join()
                    _threadBCL = Nothing
                End If
            End If

            setupCommStateMonitor()

        End Sub

        ''' <summary>
        ''' RTS follows the box even while disconnected; connecting applies it again.
        ''' </summary>
        Private Sub checkRts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkRts.CheckedChanged
            Const isChecked As Boolean = True

            If checkRts.Checked = isChecked Then
                checkRts.Font = _fontBold
            Else
                checkRts.Font = _fontRegular
            End If

            _comm.Rts = checkRts.Checked

            setupCommStateMonitor()
        End Sub
        ''' <summary>
        ''' Same for DTR.
        ''' </summary>
        Private Sub checkDtr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkDtr.CheckedChanged
            Const isChecked As Boolean = True

            If checkDtr.Checked = isChecked Then
                checkDtr.Font = _fontBold
            Else
                checkDtr.Font = _fontRegular
            End If

            _comm.Dtr = checkDtr.Checked

            setupCommStateMonitor()
        End Sub
        ''' <summary>
        ''' Connect, RTS and DTR are usable only with a real port selected, index 1 or above.
        ''' </summary>
        Private Sub comboPort_SelectedIndexChanged(ByVal sender As System.Object, _
                                                                        ByVal e As System.EventArgs) Handles comboPort.SelectedIndexChanged
            Dim portEnabled As Boolean
            If 0 < comboPort.SelectedIndex Then
                portEnabled = True
            Else
                portEnabled = False
            End If
            checkConnect.Enabled = portEnabled
            checkRts.Enabled = portEnabled
            checkDtr.Enabled = portEnabled
        End Sub

        ''' <summary>
        ''' When _textChanged_W is set, parses the send text in the still-selected mode before a
        ''' mode change redraws it.
        ''' </summary>
        Private Sub comboModeW_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboModeW.Enter
            Const isChanged As Boolean = True
            If _textChanged_W = isChanged Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                _bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex)
                _textChanged_W = False

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End Sub
        ''' <summary>
        ''' Focus moving to the combo raises textDataW_Leave, which parses edits in the old mode;
        ''' this handler then redraws the bytes in the new one. Example: hex "41" becomes 0x41 and
        ''' shows as "065 " in decimal.
        ''' </summary>
        Private Sub comboModeW_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboModeW.SelectedIndexChanged
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            _mode_W = comboModeW.SelectedIndex
            textDataW.Clear()
            textDataW.Text = convertToText(_bytesMain_W, _mode_W, False)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Sub
        ''' <summary>
        ''' After receiving the flag is set, so entering the combo parses the received text in the
        ''' old mode into _bytesMain_R; without it a mode change would redraw stale bytes. The
        ''' receive count is not updated here.
        ''' </summary>
        Private Sub comboModeR_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboModeR.Enter
            Const isChanged As Boolean = True
            If _textChanged_R = isChanged Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                _bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex)
                _textChanged_R = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End Sub
        ''' <summary>
        ''' Redraws the receive bytes in the new mode and resets the buffer to match, so later
        ''' appends continue in the new format. The combo is disabled while connected.
        ''' </summary>
        Private Sub comboModeR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboModeR.SelectedIndexChanged
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            _mode_R = comboModeR.SelectedIndex
            textDataR.Clear()
            textDataR.Text = convertToText(_bytesMain_R, _mode_R, False)
            _sbBuff_R.Length = 0
            _sbBuff_R.Append(textDataR.Text)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Sub

        ''' <summary>
        ''' Copied to a field because the loop may read it from the worker thread.
        ''' </summary>
        Private Sub comboCondition_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboCondition.SelectedIndexChanged
            _conditionIndex_LW = comboCondition.SelectedIndex
        End Sub

        ''' <summary>
        ''' Snapshot for the change test in textDataW_Leave.
        ''' </summary>
        Private Sub textDataW_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles textDataW.Enter
            _compareText_W = textDataW.Text
        End Sub
        ''' <summary>
        ''' Parses the box only when its text changed while focused, updating bytes and count.
        ''' </summary>
        Private Sub textDataW_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles textDataW.Leave
            If _compareText_W <> textDataW.Text Then
                _bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex)
                _bytesLen_W = getArrayLength(_bytesMain_W)
                setupCounter()

                _textChanged_W = False
            End If
        End Sub
        ''' <summary>
        ''' While connected with auto update, focus is moved away so the box being appended to
        ''' cannot be edited; otherwise a snapshot is taken for Leave.
        ''' </summary>
        Private Sub textDataR_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles textDataR.Enter
            Const connected As Boolean = True
            Const autoUpdate As Boolean = True

            If _connected = connected AndAlso _
                        checkAutoUpdateR.Checked = autoUpdate Then
                checkAutoUpdateR.Focus()
            Else
                _compareText_R = textDataR.Text
            End If
        End Sub
        ''' <summary>
        ''' Skips parsing in the connected auto-update state, where Enter took no snapshot.
        ''' </summary>
        Private Sub textDataR_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles textDataR.Leave
            Const connected As Boolean = True
            Const autoUpdate As Boolean = True

            If _connected = connected AndAlso _
                        checkAutoUpdateR.Checked = autoUpdate Then
                Exit Sub
            End If

            If _compareText_R <> textDataR.Text Then
                _bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex)
                _bytesLen_R = getArrayLength(_bytesMain_R)
                setupCounter()

                _textChanged_R = False
            End If
        End Sub

    End Class

End Namespace
