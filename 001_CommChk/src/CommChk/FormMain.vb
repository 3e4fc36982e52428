' Drives a serial-port test window in which the user picks a COM port and line settings, edits
' bytes to send in hexadecimal, decimal or text form, and watches what comes back. Edited text is
' parsed by convertToBinary into _bytesMain_W or _bytesMain_R, and convertToText renders byte
' arrays back as text through lookup tables that setupDataForConvert builds once at load.
' Connecting opens the port through AwComm and runs beginCommLoop, either on the UI thread pumping
' events with DoEvents or on a worker thread, as the Thread combo selects. The Send button hands
' bytes to the loop through _bytesWaiting_W under _lockWaiting_W. The loop can also emit a paced
' stream of counting byte values, and it appends received data to _sbBuff_R. Combo selections are
' kept as list indexes in an ini file, read at load and written at close.
Option Strict On
Option Explicit On
Imports Telsano.Comm
Imports Telsano.IO
Imports System.IO
Imports Telsano.Setting
Imports Telsano.ExEncoding
Imports System.Net
Imports System.Text
Imports System.Threading

Namespace CommChk
    '============================================================
	' FormMain クラス
	' [説明]
    ' 　CommChkのメインフォームです。
	'============================================================
	Public Class FormMain

        ''' <summary>
        ''' Section and key names for the ini file. Every key sits in the User section, and each
        ''' value except the license key is a combo SelectedIndex written as decimal text.
        ''' </summary>
        Private Structure ini
            Public Const User As String = "User"
            Public Const LicenseKey As String = "LicenseKey"

            Public Const Port As String = "Port"
            Public Const BaudRate As String = "BaudRate"
            Public Const DataBits As String = "DataBits"
            Public Const Parity As String = "Parity"
            Public Const StopBits As String = "StopBits"
            Public Const Handshaking As String = "Handshaking"
            Public Const TimeOut As String = "TimeOut"

            Public Const Thread As String = "Thread"

            Public Const Delimiter As String = "Delimiter"

            Public Const ModeW As String = "ModeW"
            Public Const ModeR As String = "ModeR"

            Public Const Min As String = "Min"
            Public Const Max As String = "Max"
            Public Const Condition As String = "Condition"

            ''' <summary>
            ''' Constants are not instance members, and a VB Structure needs at least one instance
            ''' field to compile, which this field provides.
            ''' </summary>
            Private dummy As String
        End Structure

        Private Const ONE_K As Integer = 1024
        Private Const ONE_M As Integer = 1024 * ONE_K
        ''' <summary>
        ''' Hex dump lines hold 16 bytes of three characters each ("FF ") and decimal lines hold 12
        ''' bytes of four ("255 "). Both line types are therefore 48 characters before the CRLF and
        ''' 50 with it, and convertToText depends on that width.
        ''' </summary>
        Private Const LINE_BYTES_HEX As Integer = 16
        Private Const LINE_BYTES_DECIMAL As Integer = 12
        ''' <summary>
        ''' Upper bound of the COM port scan, and also the size of the three conversion tables,
        ''' which need one entry per byte value 0-255.
        ''' </summary>
        Private Const PORT_NUM_MAX As Integer = 256

        ' Delegate
        Private Delegate Sub Delegate_SetControlText(ByVal target As System.Windows.Forms.Control, ByVal text As String)
        ''' <summary>
        ''' Signatures used by setControlText_OnThread and appendText_OnThread to call themselves
        ''' again on the UI thread through Invoke.
        ''' </summary>
        Private Delegate Sub Delegate_AppendText(ByVal target As System.Windows.Forms.TextBox, ByVal text As String)

        ' メンバー変数の定義
        Private _comm As New AwComm                                             ' 通信クラス
        ''' <summary>
        ''' Settings file, read in FormMain_Load and written in FormMain_Closing.
        ''' </summary>
        Private _ini As New AwIni                                               ' 設定ファイルクラス
        Private _codeConvert As New AwCodeConvert                               ' 変換クラス
        ''' <summary>
        ''' Worker that runs beginCommLoop when Thread is ON. It stays Nothing when the loop runs on
        ''' the UI thread, which FormMain_Closing uses to tell the two modes apart.
        ''' </summary>
        Private _threadBCL As Thread                                            ' Begin Communication Loop Thread
        ''' <summary>
        ''' Text form of everything received since the last clear, format or mode change, in the
        ''' receive display mode. The loop appends to it even when auto-update is off, and
        ''' convertToText reads its length to continue the current dump line.
        ''' </summary>
        Private _sbBuff_R As New StringBuilder                                  ' 受信用バッファクラス
        ''' <summary>
        ''' Lookup tables indexed by byte value and filled by setupDataForConvert: _hex holds
        ''' "00".."FF", _decimal holds "000".."255", and _ascii holds the character for bytes 1-127
        ''' and _charNull for 0 and 128-255.
        ''' </summary>
        Private _hex(PORT_NUM_MAX - 1) As String                                ' 16進数変換用
        Private _decimal(PORT_NUM_MAX - 1) As String                            ' 10進数変換用
        Private _ascii(PORT_NUM_MAX - 1) As String                              ' ASCII変換用
        ''' <summary>
        ''' Single marker character that stands for byte 0 and for bytes 128-255 in the text modes.
        ''' convertToBinary turns it back into 0, so a high byte shown with the marker comes back as
        ''' 0 after parsing.
        ''' </summary>
        Private _charNull As String                                             ' nullを表す文字列
        ''' <summary>
        ''' Run condition of beginCommLoop; clearing it in checkConnect_CheckedChanged is how the
        ''' loop is told to end.
        ''' </summary>
        Private _connected As Boolean = False                                   ' 接続中フラグ（true = 接続中）
        ''' <summary>
        ''' Bytes behind the send box. They are rebuilt from the text by Format, by Leave and by the
        ''' mode combo's Enter, and they are the source for Send and Save.
        ''' </summary>
        Private _bytesMain_W() As Byte = Nothing                                ' テキストボックスXで使用するデータ
        ''' <summary>
        ''' Bytes behind the receive box. The loop never writes here; received data reaches this
        ''' array only when the received text is parsed again by Format, Leave or comboModeR Enter.
        ''' </summary>
        Private _bytesMain_R() As Byte = Nothing                                ' テキストボックスYで使用するデータ
        ''' <summary>
        ''' Display modes stored as combo indexes: 0 hex, 1 decimal, 2 ASCII, 3 ISO, 4 EIA. The loop
        ''' renders incoming bytes in _mode_R.
        ''' </summary>
        Private _mode_W As Integer = 0                                          ' テキストボックスXの表示モード
        Private _mode_R As Integer = 0                                          ' テキストボックスYの表示モード
        ''' <summary>
        ''' Byte counts shown by setupCounter; the loop adds to _bytesLen_R as data arrives.
        ''' </summary>
        Private _bytesLen_W As Integer = 0                                      ' テキストボックスXの表示バイト数
        Private _bytesLen_R As Integer = 0                                      ' テキストボックスYの表示バイト数
        ''' <summary>
        ''' Text captured when the box gains focus. Leave compares against it to decide whether the
        ''' text must be parsed again.
        ''' </summary>
        Private _compareText_W As String                                        ' テキストボックスXのチェック用データ
        Private _compareText_R As String                                        ' テキストボックスYのチェック用データ
        ''' <summary>
        ''' Set when the box text no longer matches its byte array, so the mode combo's Enter
        ''' handler reparses the text in the old mode before the mode changes.
        ''' </summary>
        Private _textChanged_W As Boolean = False                               ' テキストボックスXの文字列が変更されているか
        Private _textChanged_R As Boolean = False                               ' テキストボックスYの文字列が変更されているか
        ''' <summary>
        ''' Hand-off to the loop, which takes the whole array and sets it to Nothing under
        ''' _lockWaiting_W, then sends it in one write. Send appends under the same lock.
        ''' </summary>
        Private _bytesWaiting_W() As Byte                                       ' 送信待ちのデータ
        ''' <summary>
        ''' Guards every read and write of _bytesWaiting_W shared between buttonWrite_Click and
        ''' beginCommLoop.
        ''' </summary>
        Private ReadOnly _lockWaiting_W As New Object
        ''' <summary>
        ''' Mirrors checkAutoUpdateR, so the loop, possibly on the worker thread, reads a plain
        ''' field instead of the control.
        ''' </summary>
        Private _autoUpdateEnabled_R As Boolean = False                         ' 自動更新フラグ
        ' 任意信号送信用
        Private _enabled_LW As Boolean = False                                  ' 無限送信中フラグ
        ''' <summary>
        ''' Continuous-send settings, copied from the combos by checkContinuous_CheckedChanged and
        ''' comboCondition_SelectedIndexChanged; the loop reads only these fields. Condition 0
        ''' always sends, and 1-4 require CTS off, CTS on, DSR off or DSR on.
        ''' </summary>
        Private _conditionIndex_LW As Integer = 0                               ' 送信条件種類
        ''' <summary>
        ''' Inclusive value range. Bytes go min, min+1, ..., max and then start again at min.
        ''' </summary>
        Private _minValue_LW As Byte = 0                                        ' データの最小値
        Private _maxValue_LW As Byte = 255                                      ' データの最大値
        Private _currentValue_LW As Byte = 0                                    ' 現在送信するデータ値
        ''' <summary>
        ''' DateTime ticks (100 ns units) taken when continuous sending started. Elapsed time is
        ''' measured from here, not from the last byte sent.
        ''' </summary>
        Private _startTicks_LW As Long                                          ' 送信時系列
        ''' <summary>
        ''' Bytes sent since the start; together with _startTicks_LW it decides when the next byte
        ''' is due.
        ''' </summary>
        Private _wroteCount_LW As Integer = 0                                   ' 送信済み回数
        ' フォームクローズ用
        Private _immediateCloseRequested As Boolean = False                     ' 即時クローズ要求

        ' Fontのメンバー変数
        Private _fontRegular As System.Drawing.Font                             ' 通常時のFont定義
        ''' <summary>
        ''' Bold marks a checked toggle checkbox and regular an unchecked one; both fonts are built
        ''' from the form font at load.
        ''' </summary>
        Private _fontBold As System.Drawing.Font                                ' 太文字時のFont定義

        ''' <summary>
        ''' Builds the designer controls only; lists, saved settings and conversion tables are
        ''' filled later in FormMain_Load.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
        End Sub

#Region " フォームコントロールの設定 "

        ''' <summary>
        ''' Fills every combo and selects its default index. FormMain_Load calls it before restoring
        ''' saved indexes, so each saved index refers to the lists built here.
        ''' </summary>
        Private Sub setupControls()
            ' 初期設定
            Dim dataFont As Drawing.Font
            Dim j As Integer
            Dim strValue As String = ""

            ' ポート
            comboPort.Items.Clear()
            comboPort.Items.Add("----")
            ' Probes COM1-COM256 by opening each port through _comm and closing it at once. Only
            ' ports that open at this moment are listed, so a port busy in another program is left
            ' out, and the list can differ from one start to the next.
            For j = 1 To PORT_NUM_MAX
                _comm.PortNumber = j
                If _comm.OpenPort Then
                    comboPort.Items.Add("COM" & j.ToString)
                    _comm.ClosePort()
                End If
            Next
            ' Index 0 is the "----" entry; comboPort_SelectedIndexChanged keeps Connect, RTS and
            ' DTR disabled while it is selected.
            comboPort.SelectedIndex = 0

            ' ボーレート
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
            ' Index 10 is "9600". checkConnect_CheckedChanged parses the selected text, so entries
            ' must stay plain integers.
            comboBaudRate.SelectedIndex = 10

            ' データビット
            comboDataBits.Items.Add("4")
            comboDataBits.Items.Add("5")
            comboDataBits.Items.Add("6")
            comboDataBits.Items.Add("7")
            comboDataBits.Items.Add("8")
            ' Index 4 selects "8"; at connect the text is parsed as a Byte and cast to AwDataBits.
            comboDataBits.SelectedIndex = 4

            ' パリティ
            comboParity.Items.Add("None")
            comboParity.Items.Add("Odd")
            comboParity.Items.Add("Even")
            comboParity.Items.Add("Mark")
            comboParity.Items.Add("Space")
            ' Parity, stop bits and handshake are passed to _comm as list indexes cast to the Aw
            ' enums, so the order of these entries must match the numbering of those enums.
            comboParity.SelectedIndex = 0

            ' ストップビット
            comboStopBits.Items.Add("1")
            comboStopBits.Items.Add("1.5")
            comboStopBits.Items.Add("2")
            comboStopBits.SelectedIndex = 0

            ' フロー制御
            comboHandShake.Items.Add("None")
            comboHandShake.Items.Add("Xon/Xoff")
            comboHandShake.Items.Add("RTS/CTS")
            comboHandShake.Items.Add("DTR/DSR")
            comboHandShake.SelectedIndex = 0

            ' タイムアウト
            comboTimeOut.Items.Add("100")
            comboTimeOut.Items.Add("200")
            comboTimeOut.Items.Add("500")
            comboTimeOut.Items.Add("1000")
            comboTimeOut.Items.Add("2000")
            comboTimeOut.Items.Add("5000")
            comboTimeOut.Items.Add("10000")
            ' Index 3 is "1000"; at connect the text is parsed into _comm.TimeOut.
            comboTimeOut.SelectedIndex = 3

            ' マルチスレッド
            comboThread.Items.Add("OFF")
            comboThread.Items.Add("ON")
            ' Index 1 (ON) runs beginCommLoop on a new thread, and index 0 runs it inside the
            ' Connect handler.
            comboThread.SelectedIndex = 0

            ' 区切り文字
            comboDelimiter.Items.Add("None")
            comboDelimiter.Items.Add("CR")
            comboDelimiter.Items.Add("LF")
            comboDelimiter.Items.Add("CRLF")
            ' The index selects the bytes buttonWrite_Click appends: 1 adds 13, 2 adds 10, and 3
            ' adds 13 then 10.
            comboDelimiter.SelectedIndex = 0

            ' 表示モード
            comboModeW.Items.Add("Binary (Hexadecimal)")
            comboModeW.Items.Add("Binary (Decimal)")
            comboModeW.Items.Add("Text (ASCII)")
            ' ISO and EIA modes are offered only for the edition checked here. Mode numbers are
            ' list positions, so the first three entries must keep their order for convertToBinary
            ' and convertToText.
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

            ' 任意信号送信
            For j = 0 To 255
                ' Item i shows the hex and decimal form of i, for example "0x0A (010)". The
                ' continuous sender takes the SelectedIndex itself as the byte value, so the list
                ' must hold exactly 0-255 in order.
                strValue = "0x" & j.ToString("X2") & " (" & j.ToString("000") & ")"
                comboMin.Items.Add(strValue)
                comboMax.Items.Add(strValue)
            Next
            comboMin.SelectedIndex = 0
            comboMax.SelectedIndex = 255

            ' Condition order is the one tested by beginCommLoop's Select Case: 1 CTS off, 2 CTS
            ' on, 3 DSR off, 4 DSR on.
            comboCondition.Items.Add("None")
            comboCondition.Items.Add("CTS-OFF")
            comboCondition.Items.Add("CTS- ON")
            comboCondition.Items.Add("DSR-OFF")
            comboCondition.Items.Add("DSR- ON")
            comboCondition.SelectedIndex = 0

            ' テキストボックスのフォント設定
            dataFont = New Drawing.Font("Courier New", 9)
            ' A monospaced font keeps the fixed-width dump lines aligned in columns.
            textDataW.Font = dataFont
            textDataR.Font = dataFont
        End Sub

#End Region

#Region " 通信ループ関数 "

        ''' <summary>
        ''' Polls the port until _connected turns False. Each pass hands any queued Send bytes to
        ''' WriteBinary or else sleeps 1 ms, then reads and renders whatever has arrived, may emit
        ''' one continuous-send byte, and refreshes the CTS/DSR labels and byte counters. Byte
        ''' pacing: 10,000,000 ticks per second divided by the baud rate gives ticks per bit, and
        ''' times 10 bits gives ticks per byte. At 9600 baud, 10000000/9600 = 1041.67 rounds to
        ''' 1042, so a byte is due every 10420 ticks, about 1.04 ms.
        ''' </summary>
        Private Sub beginCommLoop()
            ' 積分用インクリメント
            Dim incrementValue As Integer
            Dim periodicWriteData(0) As Byte
            Dim writeFlag As Boolean
            Dim readData() As Byte
            Dim readDataText As String
            Dim waitingData() As Byte

            ' 1バイトあたりの送信間隔（Ticks）を算出
            incrementValue = CType(10000000 / _comm.BaudRate, Integer) * 10

            ' 通信ループ開始
            Do While _connected

                ' イベントを処理する
                Application.DoEvents()

                ' 書込待ちデータが存在する場合
                If _bytesWaiting_W IsNot Nothing Then
                    ' The data is taken and cleared at once, so a Send on the UI thread (Thread ON)
                    ' appends either before the take or to a new array, never to one already sent.
                    SyncLock _lockWaiting_W
                        ' The IsNot Nothing test above runs outside the lock. Only this loop sets
                        ' the field to Nothing, so once the test sees data, that data is still
                        ' there when taken here.
                        waitingData = _bytesWaiting_W
                        _bytesWaiting_W = Nothing
                    End SyncLock
                    ' データを送信する
                    _comm.WriteBinary(waitingData)
                Else
                    ' CPUに時間を渡す
                    Thread.Sleep(1)
                End If
                ' A pass with nothing received skips reading and rendering entirely.
                If 0 < _comm.ReadBufferDataSize Then
                    ' Checked again because, with Thread OFF, the DoEvents call above can run a
                    ' disconnect during this pass that clears the flag and closes the port.
                    If _connected Then
                        ' データを読込む
                        readData = _comm.ReadBinary()
                        ' データを文字列に変換する
                        readDataText = convertToText(readData, _mode_R, True)
                        ' The text goes to the box only with auto-update on. Otherwise it waits in
                        ' _sbBuff_R until Update, or the auto-update checkbox, copies the buffer
                        ' into the box.
                        If _autoUpdateEnabled_R Then
                            ' テキストボックスYに追記する
                            appendText_OnThread(Me.textDataR, readDataText)
                        End If
                        ' 内部バッファに追記する
                        _sbBuff_R.Append(readDataText)
                        ' Marks the receive text as newer than _bytesMain_R, so comboModeR_Enter
                        ' reparses it before a mode change once the combo is enabled again.
                        _textChanged_R = True
                        ' バイト数を更新する
                        _bytesLen_R += getArrayLength(readData)
                    End If
                End If

                ' 無限送信条件の評価を行う
                If _enabled_LW Then
                    ' 送信条件の評価結果フラグ
                    writeFlag = False
                    ' writeFlag stays False for an index outside 0-4, so such a condition never
                    ' sends.
                    Select Case _conditionIndex_LW
                        Case 0
                            ' 評価なし
                            writeFlag = True
                        Case 1
                            ' CTS-OFFの条件のみ
                            If _comm.Cts = False Then
                                writeFlag = True
                            End If
                        Case 2
                            ' CTS- ONの条件のみ
                            If _comm.Cts Then
                                writeFlag = True
                            End If
                        Case 3
                            ' DSR-OFFの条件のみ
                            If _comm.Dsr = False Then
                                writeFlag = True
                            End If
                        Case 4
                            ' DSR- ONの条件のみ
                            If _comm.Dsr Then
                                writeFlag = True
                            End If
                    End Select
                    ' 送信判定ロジック
                    If writeFlag Then
                        ' 積分された時間が経過していれば
                        If CLng(incrementValue) * _wroteCount_LW + 1 <= System.DateTime.Now.Ticks - _startTicks_LW Then
                            ' The test above sends byte n+1 once n × incrementValue + 1 ticks have
                            ' passed since the start; at 9600 baud the third byte (count 2) is due
                            ' at 20841 ticks. The due time grows with the count, not with the last
                            ' send. A late pass therefore finds the test still true, and later
                            ' passes keep sending until the count catches up. Time also runs while
                            ' a CTS/DSR condition blocks sending, so a burst follows when the
                            ' condition clears.
                            If _connected Then
                                ' 送信するデータをセットする
                                periodicWriteData(0) = _currentValue_LW
                                ' データを送信する
                                _comm.WriteBinary(periodicWriteData)
                                ' 送信済み回数を増やす
                                _wroteCount_LW += 1
                                ' 現在送信しているデータを更新する
                                If _currentValue_LW < _maxValue_LW Then
                                    ' The < test keeps the Byte from passing 255. With min 0x10
                                    ' and max 0x12 the sequence is 10, 11, 12, 10. With max 255,
                                    ' the value resets to min instead of adding 1 to 255.
                                    _currentValue_LW += CType(1, Byte)
                                Else
                                    _currentValue_LW = _minValue_LW
                                End If
                            End If
                        End If
                    End If
                End If

                ' 通信状態の更新 
                setupCommStateMonitor()

                ' カウンタの更新
                setupCounter()

            Loop
        End Sub

#End Region

#Region " データ変換関数 "

        ''' <summary>
        ''' Parses box text into bytes for a display mode. Modes 0 and 1 read space-separated tokens
        ''' in base 16 or 10, and a token that fails to parse or exceeds 255 becomes 0. Modes 2-4
        ''' take one byte per character, with _charNull mapping to 0. Empty text, or text that is
        ''' only whitespace in modes 0 and 1, returns Nothing, which callers count as zero bytes
        ''' through getArrayLength.
        ''' </summary>
        Private Function convertToBinary(ByVal srcText As String, ByVal srcMode As Integer) As Byte()
            ' ローカル変数の定義
            Dim byteArrayLen As Integer
            Dim byteArray() As Byte = Nothing
            Dim stringArray() As String
            Dim byteArrayForAscii() As Byte = Nothing
            stringArray = Nothing
            ' データ数ループ用
            Dim dataIndex As Integer              ' モード0、モード1
            Dim strIndex As Integer               ' モード2,3,4
            ' モード2,3,4の専用変数
            Dim buffString As String              ' モード2
            Dim buffString_iso As String          ' モード3
            Dim buffString_eia As String          ' モード4

            ' 変換先のモードに応じて処理分岐
            Select Case srcMode
                Case 0
                    ' binary / hexadecimal
                    ' 文字列が無ければ終了
                    srcText = srcText.Trim()
                    ' Trimming first also keeps a double space away from index 0, where the 0 <
                    ' IndexOf test below would miss it.
                    If srcText.Length = 0 Then Return Nothing
                    ' 改行をスペースに置換し、連続するスペースをまとめる
                    srcText = srcText.Replace(vbCrLf, " ").Replace(vbLf, " ")
                    ' Spaces and line breaks (CRLF or a lone LF) separate tokens. A tab stays inside
                    ' a token, which then fails to parse and becomes 0.
                    Do While 0 < srcText.IndexOf("  ")
                        srcText = srcText.Replace("  ", " ")
                    Loop
                    srcText = srcText.Trim()
                    ' スペースで配列に分解する
                    stringArray = srcText.Split(New Char() {" "c})
                    ' Each token becomes one byte; hex input "a 1 ff" gives three tokens and the
                    ' bytes 0A 01 FF.
                    byteArrayLen = getArrayLength(stringArray)
                    ReDim byteArray(byteArrayLen - 1)
                    ' 配列をバイト配列に変換する
                    For dataIndex = 0 To byteArrayLen - 1
                        Try
                            ' Convert.ToByte throws on bad digits or on values over FF, and the
                            ' Catch turns those into 0, so one bad token does not stop the rest.
                            byteArray(dataIndex) = Convert.ToByte(stringArray(dataIndex), 16)
                        Catch
                            byteArray(dataIndex) = 0
                        End Try
                    Next

                Case 1
                    ' binary / decimal
                    ' 文字列が無ければ終了
                    srcText = srcText.Trim()
                    If srcText.Length = 0 Then Return Nothing
                    ' 改行をスペースに置換し、連続するスペースをまとめる
                    srcText = srcText.Replace(vbCrLf, " ").Replace(vbLf, " ")
                    ' Same token handling as hex, without the second Trim; the first Trim already
                    ' removed whitespace at both ends, so "12  7" still splits into two tokens.
                    Do While 0 < srcText.IndexOf("  ")
                        srcText = srcText.Replace("  ", " ")
                    Loop
                    ' スペースで配列に分解する
                    stringArray = srcText.Split(New Char() {" "c})
                    byteArrayLen = getArrayLength(stringArray)
                    ReDim byteArray(byteArrayLen - 1)
                    ' 配列をバイト配列に変換する
                    For dataIndex = 0 To byteArrayLen - 1
                        Try
                            ' Tokens are read in base 10, so "255" gives 255, while "256"
                            ' overflows and gives 0.
                            byteArray(dataIndex) = Convert.ToByte(stringArray(dataIndex), 10)
                        Catch
                            byteArray(dataIndex) = 0
                        End Try
                    Next

                ' Text mode takes each UTF-16 character on its own, so the byte count equals the
                ' string length, and line breaks in the box become bytes 13 and 10.
                Case 2
                    ' text / ascii
                    ' 文字列が無ければ終了
                    If srcText.Length = 0 Then Return Nothing
                    byteArrayLen = srcText.Length
                    ReDim byteArray(byteArrayLen - 1)
                    ' 配列をバイト配列に変換する
                    For strIndex = 0 To byteArrayLen - 1
                        buffString = srcText.Substring(strIndex, 1)
                        If buffString = _charNull Then
                            ' Nullの場合
                            byteArray(strIndex) = 0
                        Else
                            ' 上記以外の場合
                            byteArrayForAscii = Encoding.ASCII.GetBytes(buffString)
                            ' Encoding.ASCII replaces a character outside 0-127 with "?", so such
                            ' a character becomes 63 rather than failing.
                            byteArray(strIndex) = byteArrayForAscii(0)
                        End If
                    Next

                ' Each character goes through ASCII first, with the same "?" replacement, and
                ' AwCodeConvert.ConvertToIso then maps that ASCII byte to the ISO code.
                Case 3
                    ' text / iso
                    ' 文字列が無ければ終了
                    If srcText.Length = 0 Then Return Nothing
                    byteArrayLen = srcText.Length
                    ReDim byteArray(byteArrayLen - 1)
                    ' 配列をバイト配列に変換する
                    For strIndex = 0 To byteArrayLen - 1
                        buffString_iso = srcText.Substring(strIndex, 1)
                        If buffString_iso = _charNull Then
                            ' Nullの場合
                            byteArray(strIndex) = 0
                        Else
                            ' 上記以外の場合
                            ' Ascii化する
                            byteArrayForAscii = Encoding.ASCII.GetBytes(buffString_iso)
                            ' Ascii  ⇒  Iso
                            byteArray(strIndex) = _codeConvert.ConvertToIso( _
                                byteArrayForAscii(0), _
                                AwCodeType.Ascii)
                        End If
                    Next

                ' Same path as ISO, except that ConvertToEia produces the byte.
                Case 4
                    ' text / eia
                    ' 文字列が無ければ終了
                    If srcText.Length = 0 Then Return Nothing
                    byteArrayLen = srcText.Length
                    ReDim byteArray(byteArrayLen - 1)
                    ' 配列をバイト配列に変換する
                    For strIndex = 0 To byteArrayLen - 1
                        buffString_eia = srcText.Substring(strIndex, 1)
                        If buffString_eia = _charNull Then
                            ' Nullの場合
                            byteArray(strIndex) = 0
                        Else
                            ' 上記以外の場合
                            ' Ascii化する
                            byteArrayForAscii = Encoding.ASCII.GetBytes(buffString_eia)
                            ' Ascii  ⇒  Eia
                            byteArray(strIndex) = _codeConvert.ConvertToEia( _
                                byteArrayForAscii(0), _
                                AwCodeType.Ascii)
                        End If
                    Next

            End Select

            ' A mode outside 0-4 leaves byteArray as Nothing.
            Return byteArray
        End Function

        ''' <summary>
        ''' Renders bytes as box text for a display mode. Hex and decimal modes emit fixed-width
        ''' groups with a CRLF after every 16 or 12 bytes. The text modes emit one character per
        ''' byte through _ascii, with ISO and EIA bytes mapped to ASCII first. With appendText True
        ''' the output continues the last line of _sbBuff_R, which is how the loop's small chunks
        ''' join into full dump lines. Nothing or an empty array returns an empty string before any
        ''' table is read.
        ''' </summary>
        Private Function convertToText( _
            ByVal srcBytes() As Byte, _
            ByVal destMode As Integer, _
            ByVal appendText As Boolean) As String

            ' ローカル変数の定義
            Dim byteArrayLen As Integer
            Dim destStringBuilder As StringBuilder
            ' 16進数 / 10進数モード用
            Dim lineColumn As Integer               ' 現在の行位置
            Dim dataIndex As Integer                ' 配列数用インデックス
            ' Text / ISO8859-1モード用 または Text / Eiaモード用
            Dim buffByte_ascii(0) As Byte           ' ASCIIへの変換用
            Dim dataIndexForIso As Integer          ' 配列数用インデックス（Text / ISO8859-1モード用）
            Dim dataIndexForEia As Integer          ' 配列数用インデックス（Text / Eiaモード用）

            ' 変換元データの長さを取得する
            byteArrayLen = getArrayLength(srcBytes)
            If byteArrayLen = 0 Then Return ""

            ' ローカル変数の初期化
            destStringBuilder = New StringBuilder
            lineColumn = 0

            ' 変換後のモードに応じて処理分岐
            Select Case destMode
                ' Each full line in the buffer is 48 characters plus CRLF, so buffer length Mod 50
                ' is the column already used on its last line. With 59 characters buffered the
                ' column is 9, three bytes in, so 13 more bytes finish the line before the CRLF.
                Case 0
                    ' binary / hexadecimal
                    If appendText Then lineColumn = _sbBuff_R.Length Mod (LINE_BYTES_HEX * 3 + 2)
                    For dataIndex = 0 To byteArrayLen - 1
                        destStringBuilder.Append(_hex(srcBytes(dataIndex)) & " ")
                        lineColumn += 3
                        ' The break comes after the trailing space, so every line ends with a
                        ' group such as "FF " followed directly by the CRLF.
                        If LINE_BYTES_HEX * 3 <= lineColumn Then
                            destStringBuilder.Append(vbCrLf)
                            lineColumn = 0
                        End If
                    Next

                ' Same scheme in groups of four: column = buffer length Mod 50, with a break after
                ' 12 bytes.
                Case 1
                    ' binary / decimal
                    If appendText Then lineColumn = _sbBuff_R.Length Mod (LINE_BYTES_DECIMAL * 4 + 2)
                    For dataIndex = 0 To byteArrayLen - 1
                        destStringBuilder.Append(_decimal(srcBytes(dataIndex)) & " ")
                        lineColumn += 4
                        If LINE_BYTES_DECIMAL * 4 <= lineColumn Then
                            destStringBuilder.Append(vbCrLf)
                            lineColumn = 0
                        End If
                    Next

                ' No line breaks are added; received 13 and 10 bytes map to real CR and LF
                ' characters, so the box breaks lines where the data does.
                Case 2
                    ' text / ascii
                    For dataIndex = 0 To byteArrayLen - 1
                        destStringBuilder.Append(_ascii(srcBytes(dataIndex)))
                    Next

                ' The library converts the byte from ISO to ASCII and the ASCII table renders it,
                ' so a result of 0 or above 127 shows as _charNull.
                Case 3
                    ' text / ISO-8859-1
                    For dataIndexForIso = 0 To byteArrayLen - 1
                        ' Iso ⇒ Ascii
                        buffByte_ascii(0) = _codeConvert.ConvertToAscii( _
                            srcBytes(dataIndexForIso), _
                            AwCodeType.Iso)
                        destStringBuilder.Append(_ascii(buffByte_ascii(0)))
                    Next

                ' Same as ISO, with the EIA source code type.
                Case 4
                    ' text / EIA
                    For dataIndexForEia = 0 To byteArrayLen - 1
                        ' Eia ⇒ Ascii
                        buffByte_ascii(0) = _codeConvert.ConvertToAscii( _
                            srcBytes(dataIndexForEia), _
                            AwCodeType.Eia)
                        destStringBuilder.Append(_ascii(buffByte_ascii(0)))
                    Next

            End Select

            ' 変換結果を閉じる
            Return destStringBuilder.ToString

        End Function

        ''' <summary>
        ''' Fills the three lookup tables used by convertToText. FormMain_Load calls it after
        ''' assigning _charNull, because the ASCII table stores that marker for bytes 0 and 128-255.
        ''' </summary>
        Private Sub setupDataForConvert()
            ' ローカル変数の定義
            Dim buffer(0) As Byte

            ' 16進数のデータを作成
            Dim dataIndex As Integer
            For dataIndex = 0 To 256 - 1
                buffer(0) = CType(dataIndex, Byte)
                ' X2 gives two uppercase hex digits, so 10 becomes "0A".
                _hex(dataIndex) = buffer(0).ToString("X2")
            Next dataIndex

            ' 10進数のデータを作成
            For dataIndex = 0 To 256 - 1
                buffer(0) = CType(dataIndex, Byte)
                ' D3 pads to three digits, so 7 becomes "007", which keeps every decimal group
                ' four characters wide with its space.
                _decimal(dataIndex) = buffer(0).ToString("D3")
            Next dataIndex

            ' 1バイト目はNullをChar化
            _ascii(0) = _charNull
            ' テーブル定義②
            For dataIndex = 1 To 128 - 1
                buffer(0) = CType(dataIndex, Byte)
                ' Each byte 1-127 is decoded on its own, so 13 and 10 become real CR and LF
                ' characters in the table.
                _ascii(dataIndex) = Encoding.ASCII.GetString(buffer)
            Next dataIndex
            ' テーブル定義③
            For dataIndex = 128 To 256 - 1
                ' ASCII decoding has no characters above 127, so all these bytes share the marker
                ' instead.
                _ascii(dataIndex) = _charNull
            Next dataIndex
        End Sub

#End Region

#Region " ユーティリティー関数 "

        ''' <summary>
        ''' Copies the CTS and DSR line states from _comm into the two labels, going through Invoke
        ''' when called from the worker thread. The loop calls it on every pass, and the connect,
        ''' RTS and DTR handlers call it too.
        ''' </summary>
        Private Sub setupCommStateMonitor()
            Dim t As String

            ' NULL変数の対応
            If _comm Is Nothing Then Return

            ' CTSの状態を更新
            If _comm.Cts Then
                t = "CTS- ON"
            Else
                t = "CTS-OFF"
            End If
            ' The padded texts use the same wording as the continuous-send condition list.
            setControlText_OnThread(Me.labelCts, t)

            ' DSRの状態を更新
            If _comm.Dsr Then
                t = "DSR- ON"
            Else
                t = "DSR-OFF"
            End If
            setControlText_OnThread(Me.labelDsr, t)

        End Sub

        ''' <summary>
        ''' Shows both byte counts with thousands grouping, for example 12345 as "12,345" under a
        ''' culture that uses commas.
        ''' </summary>
        Private Sub setupCounter()
            ' 表示を更新する
            setControlText_OnThread(Me.labelBytesW, _bytesLen_W.ToString("#,##0"))
            setControlText_OnThread(Me.labelBytesR, _bytesLen_R.ToString("#,##0"))
        End Sub

        ''' <summary>
        ''' Returns a new array of newLength bytes holding the start of targetArray. It is
        ''' zero-filled when the new array is longer and cut off when it is shorter. targetArray
        ''' must not be Nothing. buttonWrite_Click uses it to make room for delimiter bytes and to
        ''' grow the waiting buffer.
        ''' </summary>
        Private Function getNewLengthArray(ByVal targetArray() As Byte, ByVal newLength As Integer) As Byte()
            ' ローカル変数の定義
            Dim destArray() As Byte

            ReDim destArray(newLength - 1)
            If targetArray.Length <= newLength Then
                System.Array.Copy(targetArray, destArray, targetArray.Length)
            Else
                System.Array.Copy(targetArray, destArray, newLength)
            End If
            Return destArray
        End Function

        ''' <summary>
        ''' Nothing counts as zero length, so callers treat a missing array and an empty one alike.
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

        ''' <summary>
        ''' Sets a control's text from any thread. On a non-UI thread it calls itself again through
        ''' Me.Invoke, which waits until the UI thread has run it, so the loop thread pauses on
        ''' every label update.
        ''' </summary>
        Private Sub setControlText_OnThread( _
            ByVal target As System.Windows.Forms.Control, _
            ByVal textValue As String)

            If target.InvokeRequired Then
                Dim d As Delegate_SetControlText = New Delegate_SetControlText(AddressOf setControlText_OnThread)
                Me.Invoke(d, New Object() {target, textValue})
            Else
                target.Text = textValue
                ' Update repaints the control at once, so the new value shows even while the UI
                ' thread is busy in the Thread OFF loop between DoEvents calls.
                target.Update()
            End If
        End Sub

        ''' <summary>
        ''' Appends to a text box from any thread, going through Me.Invoke the same way as
        ''' setControlText_OnThread.
        ''' </summary>
        Private Sub appendText_OnThread( _
            ByVal target As System.Windows.Forms.TextBox, _
            ByVal textValue As String)

            If target.InvokeRequired Then
                Dim d As Delegate_AppendText = New Delegate_AppendText(AddressOf appendText_OnThread)
                Me.Invoke(d, New Object() {target, textValue})
            Else
                target.AppendText(textValue)
            End If
        End Sub

#End Region

#Region " イベント処理 "

        ''' <summary>
        ''' Builds fonts, the null marker, controls, saved settings and conversion tables, in that
        ''' order, then checks the stored license key. setupControls must fill the combos before the
        ''' saved indexes are applied, and _charNull must be set before setupDataForConvert copies
        ''' it into the ASCII table.
        ''' </summary>
        Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' グローバル変数の初期化
            _fontRegular = New System.Drawing.Font(Me.Font.Name, Me.Font.Size, Drawing.FontStyle.Regular)
            _fontBold = New System.Drawing.Font(Me.Font.Name, Me.Font.Size, Drawing.FontStyle.Bold)
            ' Encoding.ASCII decodes bytes 1-127 to characters 1-127, so ChrW(128) cannot collide
            ' with a real character in the ASCII table.
            _charNull = Convert.ToString(ChrW(128))

            ' Setting up the controls
            setupControls()

            ' Restore the value from ini file
            Try
                ' Settings are stored as list indexes, not item text, so a saved port index
                ' selects whatever port holds that position in this start's scan. Any parse
                ' failure or out-of-range index jumps to the empty Catch, and the remaining combos
                ' keep their defaults. These assignments fire the SelectedIndexChanged handlers
                ' before the conversion tables exist. This works only because the data arrays are
                ' still Nothing, so convertToText returns before reading a table.
                ' A saved port beyond this start's list, such as a removed adapter, leaves "----"
                ' selected, so the settings after it are still restored.
                Dim portIndex As Integer = Int32.Parse(_ini.GetValue(ini.User, ini.Port, "0"))
                If portIndex < comboPort.Items.Count Then comboPort.SelectedIndex = portIndex
                comboBaudRate.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.BaudRate, "10"))
                comboDataBits.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.DataBits, "4"))
                comboParity.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.Parity, "0"))
                comboStopBits.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.StopBits, "0"))
                comboHandShake.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.Handshaking, "0"))
                comboTimeOut.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.TimeOut, "3"))

                comboThread.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.Thread, "0"))

                comboDelimiter.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.Delimiter, "0"))

                comboModeW.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.ModeW, "0"))
                comboModeR.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.ModeR, "0"))

                comboMin.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.Min, "0"))
                comboMax.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.Max, "255"))
                comboCondition.SelectedIndex = Int32.Parse(_ini.GetValue(ini.User, ini.Condition, "0"))
            Catch
            End Try

            ' Setting the up communication state monitor
            setupCommStateMonitor()

            ' Setting the up data for converting
            setupDataForConvert()

            ' Check the License key
            Dim licenceKey As String = _ini.GetValue(ini.User, ini.LicenseKey, "")
            ' A stored key that differs from AppValue.LicenseKey, including a missing entry, shows
            ' the license dialog. Yes stores the key so the dialog is skipped next time, No
            ' continues without storing it, and Cancel closes the form without the closing
            ' confirmation.
            If licenceKey <> AppValue.LicenseKey Then
                Dim dlg As FormDlgLicense = New FormDlgLicense(AppValue.LicenseKey)
                Dim dlgResult As DialogResult = dlg.ShowDialog(Me)
                Select Case dlgResult
                    Case DialogResult.Yes
                        _ini.WriteValue(ini.User, ini.LicenseKey, AppValue.LicenseKey)
                    Case DialogResult.No
                        ' Nothing to do but coutinue ...
                    Case DialogResult.Cancel
                        ' Setting the flag before Close makes FormMain_Closing skip its
                        ' confirmation box.
                        _immediateCloseRequested = True
                        Me.Close()
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Asks for confirmation unless code requested the close, then disconnects and saves every
        ''' combo index. When the loop runs on the UI thread, this handler is entered from inside
        ''' the loop's DoEvents. It then cancels this close, flags an immediate one and lets the
        ''' disconnect end the loop. checkConnect_CheckedChanged then calls Close again, and this
        ''' handler runs a second time without asking.
        ''' </summary>
        Private Sub FormMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            ' ローカル変数の定義
            Dim alertMessage As String
            Dim dlgResult As DialogResult

            ' 問い合わせに応じる
            If _immediateCloseRequested = False Then
                ' 終了確認のメッセージ表示
                alertMessage = "Do you permit of closing this software?    "
                dlgResult = MessageBox.Show(alertMessage, "Confirmation", _
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                If dlgResult = DialogResult.Cancel Then
                    e.Cancel = True
                    Return
                End If
            End If

            ' Under Mono a close inside the Thread OFF loop's DoEvents loses its quit message and
            ' the program never ends: the loop is stopped and Connect's handler closes again.
            If _connected AndAlso _threadBCL Is Nothing Then
                _immediateCloseRequested = True
                e.Cancel = True
            End If

            ' 通信を確実に閉じる
            checkConnect.Checked = False

            ' Save the value to ini file
            _ini.WriteValue(ini.User, ini.Port, comboPort.SelectedIndex.ToString)
            ' Every combo is written as its SelectedIndex, the form FormMain_Load reads back. The
            ' writes happen on both passes of the two-step close described above and store the
            ' same values each time.
            _ini.WriteValue(ini.User, ini.BaudRate, comboBaudRate.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.DataBits, comboDataBits.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.Parity, comboParity.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.StopBits, comboStopBits.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.Handshaking, comboHandShake.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.TimeOut, comboTimeOut.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.Thread, comboThread.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.Delimiter, comboDelimiter.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.ModeW, comboModeW.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.ModeR, comboModeR.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.Min, comboMin.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.Max, comboMax.SelectedIndex.ToString)
            _ini.WriteValue(ini.User, ini.Condition, comboCondition.SelectedIndex.ToString)
        End Sub

        ''' <summary>
        ''' Loads a whole file as the send data and shows it in the current send mode. One
        ''' BinaryReader.Read call fills an array sized from the stream length, and an empty file
        ''' gives an empty array and an empty box.
        ''' </summary>
        Private Sub menuFileOpenW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuFileOpenW.Click
            ' ローカル変数の定義
            Dim fileName As String
            Dim binReader As BinaryReader
            Dim dataStream As FileStream
            Dim fileData() As Byte
            Dim fileFilter As String

            ' ダイアログの設定
            fileFilter = "Binary files (*.bin)|*.bin|" & _
                "Data files (*.dat)|*.dat|" & _
                "Text files (*.txt)|*.txt|" & _
                "All files (*.*)|*.*"
            ' ダイアログの表示
            fileName = AwFileDialog.GetOpenFileName("Load Send Data", "", fileFilter)
            ' Repaints the form at once, so the area under the closed dialog is redrawn before the
            ' file is read.
            Me.Update()

            If fileName <> "" Then
                Cursor.Current = Cursors.WaitCursor
                ' ファイルストリームを生成
                ' A file that cannot be opened, for example because it is locked, only shows a
                ' message.
                Try
                    dataStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                Catch
                    MessageBox.Show("Cannot load this file.    ", "Confirmation", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                binReader = New BinaryReader(dataStream)
                ' メモリーを確保
                ReDim fileData(CType(dataStream.Length, Integer) - 1)
                ' ファイルを読込む
                binReader.Read(fileData, 0, CType(dataStream.Length, Integer))
                ' Closing the reader also closes the underlying stream; the Close on the stream
                ' that follows is a second close, which FileStream accepts.
                binReader.Close()
                dataStream.Close()
                binReader = Nothing
                dataStream = Nothing
                ' ガーベッジコレクション
                GC.Collect()
                ' テキストボックスX用のデータを更新する
                _bytesMain_W = fileData
                ' The count comes from the file, not from parsing the text, so it matches the
                ' bytes even where a text mode shows _charNull.
                _bytesLen_W = getArrayLength(fileData)
                ' 表示を更新する
                textDataW.Clear()
                textDataW.Text = convertToText(_bytesMain_W, comboModeW.SelectedIndex, False)
                ' カウンタの更新
                setupCounter()
                Cursor.Current = Cursors.Default
            End If
        End Sub

        ''' <summary>
        ''' Same load as the send side, for the receive data. The receive buffer is replaced as
        ''' well, so later appends and Update work from the file contents.
        ''' </summary>
        Private Sub menuFileOpenR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuFileOpenR.Click
            ' ローカル変数の定義
            Dim fileName As String
            Dim binReader As BinaryReader
            Dim dataStream As FileStream
            Dim fileData() As Byte
            Dim fileFilter As String

            ' ダイアログの設定
            fileFilter = "Binary files (*.bin)|*.bin|" & _
                "Data files (*.dat)|*.dat|" & _
                "Text files (*.txt)|*.txt|" & _
                "All files (*.*)|*.*"
            ' ダイアログの表示
            fileName = AwFileDialog.GetOpenFileName("Load Receive Data", "", fileFilter)
            Me.Update()

            If fileName <> "" Then
                Cursor.Current = Cursors.WaitCursor
                ' ファイルストリームを生成
                ' A file that cannot be opened, for example because it is locked, only shows a
                ' message.
                Try
                    dataStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                Catch
                    MessageBox.Show("Cannot load this file.    ", "Confirmation", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                binReader = New BinaryReader(dataStream)
                ' メモリーを確保
                ReDim fileData(CType(dataStream.Length, Integer) - 1)
                ' ファイルを読込む
                binReader.Read(fileData, 0, CType(dataStream.Length, Integer))
                binReader.Close()
                dataStream.Close()
                binReader = Nothing
                dataStream = Nothing
                ' ガーベッジコレクション
                GC.Collect()
                ' テキストボックスY用のデータを更新する
                _bytesMain_R = fileData
                _bytesLen_R = getArrayLength(fileData)
                ' 表示を更新する
                textDataR.Clear()
                textDataR.Text = convertToText(_bytesMain_R, comboModeR.SelectedIndex, False)
                ' バッファを更新する
                _sbBuff_R.Length = 0
                ' Replacing _sbBuff_R with the rendered text keeps the buffer and the box in step;
                ' otherwise Update or auto-update would bring back the earlier received text.
                _sbBuff_R.Append(textDataR.Text)
                ' カウンタの更新
                setupCounter()
                Cursor.Current = Cursors.Default
            End If
        End Sub

        ''' <summary>
        ''' Saves the send bytes raw. buttonFormatW_Click runs first, so any text typed since the
        ''' last parse becomes _bytesMain_W and the box is reformatted before writing.
        ''' </summary>
        Private Sub menuFileSaveW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuFileSaveW.Click
            ' ローカル変数の定義
            Dim fileName As String
            Dim binWriter As BinaryWriter
            Dim dataStream As FileStream
            Dim fileFilter As String
            Dim alertMessage As String

            ' データを更新する
            buttonFormatW_Click(Nothing, Nothing)

            ' ダイアログの設定
            fileFilter = "Binary files (*.bin)|*.bin|" & _
                "Data files (*.dat)|*.dat|" & _
                "Text files (*.txt)|*.txt|" & _
                "All files (*.*)|*.*"
            ' ダイアログの表示
            fileName = AwFileDialog.GetSaveFileName("Save Send Data", "", "", fileFilter)
            Me.Update()

            If fileName <> "" Then
                Cursor.Current = Cursors.WaitCursor
                ' ファイルストリームを生成
                ' FileMode.Create truncates the existing file. A file that cannot be opened or
                ' created, for example because it is locked or read-only, only shows a message.
                Try
                    If System.IO.File.Exists(fileName) Then
                        dataStream = New FileStream(fileName, FileMode.Create, FileAccess.Write)
                    Else
                        dataStream = New FileStream(fileName, FileMode.CreateNew, FileAccess.Write)
                    End If
                Catch
                    alertMessage = "Cannot save as this filename.    "
                    MessageBox.Show(alertMessage, "Confirmation", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                binWriter = New BinaryWriter(dataStream)
                ' ファイルに書き込む
                If _bytesMain_W IsNot Nothing Then
                    ' With no send bytes the file is still created, with zero length.
                    binWriter.Write(_bytesMain_W)
                End If
                binWriter.Close()
                dataStream.Close()
                binWriter = Nothing
                dataStream = Nothing
                ' ガーベッジコレクション
                GC.Collect()
                Cursor.Current = Cursors.Default
                ' 完了メッセージを表示
                alertMessage = "Saved send data.    "
                MessageBox.Show(alertMessage, "Confirmation", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        ''' <summary>
        ''' Saves the receive bytes raw after buttonFormatR_Click parses the text the box shows at
        ''' that moment, so data held only in _sbBuff_R while auto-update is off is not included.
        ''' </summary>
        Private Sub menuFileSaveR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuFileSaveR.Click
            ' ローカル変数の定義
            Dim fileName As String
            Dim binWriter As BinaryWriter
            Dim dataStream As FileStream
            Dim fileFilter As String
            Dim alertMessage As String

            ' データを更新する
            buttonFormatR_Click(Nothing, Nothing)

            ' ダイアログの設定
            fileFilter = "Binary files (*.bin)|*.bin|" & _
                "Data files (*.dat)|*.dat|" & _
                "Text files (*.txt)|*.txt|" & _
                "All files (*.*)|*.*"
            ' ダイアログの表示
            fileName = AwFileDialog.GetSaveFileName("Save Receive Data", "", "", fileFilter)
            Me.Update()

            If fileName <> "" Then
                Cursor.Current = Cursors.WaitCursor
                ' ファイルストリームを生成
                Try
                    ' FileMode.Create truncates an existing file, and CreateNew is used for a new
                    ' name. Open failures only show a message.
                    If System.IO.File.Exists(fileName) Then
                        dataStream = New FileStream(fileName, FileMode.Create, FileAccess.Write)
                    Else
                        dataStream = New FileStream(fileName, FileMode.CreateNew, FileAccess.Write)
                    End If
                Catch
                    alertMessage = "Cannot save as this filename.    "
                    MessageBox.Show(alertMessage, "Confirmation", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                binWriter = New BinaryWriter(dataStream)
                ' ファイルに書き込む
                If _bytesMain_R IsNot Nothing Then
                    binWriter.Write(_bytesMain_R)
                End If
                binWriter.Close()
                dataStream.Close()
                binWriter = Nothing
                dataStream = Nothing
                ' ガーベッジコレクション
                GC.Collect()
                Cursor.Current = Cursors.Default
                ' 完了メッセージを表示
                alertMessage = "Saved receive data.    "
                MessageBox.Show(alertMessage, "Confirmation", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        ''' <summary>
        ''' Goes through FormMain_Closing, so the confirmation and the settings save apply.
        ''' </summary>
        Private Sub menuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuFileExit.Click
            Me.Close()
        End Sub

        Private Sub menuHelpReadme_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuHelpReadme.Click
            ' アプリケーションを起動（失敗したら、メッセージを表示する）
            Try
                ' Opens the readme in the program folder with the shell's default program; a
                ' missing file or no associated program ends in the Catch.
                Process.Start(Application.StartupPath & "\Readme_En.txt")
            Catch
                Dim alertMessage As String
                alertMessage = "Readme file is not found.    "
                MessageBox.Show(alertMessage, "Confirmation", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Downloads a small ini-format file named after AppValue.UpdateCheckId into the program
        ''' folder. It reads Date, Version, URL and Message from the file's Data section and
        ''' compares Version with Application.ProductVersion. Any failure on the way, such as a
        ''' network error or a missing or malformed Version, ends in the single Catch with one
        ''' message. The local copy is deleted both before and after.
        ''' </summary>
        Private Sub menuHelpUpdateCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuHelpUpdateCheck.Click
            Dim localFileName As String
            Dim msg As String
            Dim dlgResult As DialogResult
            Dim webFileName As String = AppValue.UpdateCheckId.ToString.ToLower & ".txt"
            ' Lowercasing the id gives the local file and the remote file the same name, whatever
            ' case the id uses.
            localFileName = Application.StartupPath & "\" & webFileName
            webFileName = "http://www.telsano.example/en/update/" & webFileName

            ' File.Delete throws nothing when the file is absent, so the delete below needs no
            ' existence check.
            Cursor.Current = Cursors.WaitCursor

            '前回のファイルを削除
            System.IO.File.Delete(localFileName)

            ' ファイルをダウンロード
            Try
                ' An HTTP error status makes GetResponse throw a WebException, which the Catch
                ' below reports.
                Dim httpRequest As HttpWebRequest = CType(WebRequest.Create(webFileName), HttpWebRequest)
                Dim httpResponse As HttpWebResponse = CType(httpRequest.GetResponse(), HttpWebResponse)
                Dim c As Integer
                ' Using closes the response and the file also when the download fails, so the
                ' file can be deleted below.
                Using st As System.IO.Stream = httpResponse.GetResponseStream(), _
                        fs As New System.IO.FileStream( _
                            localFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    ' Copies one byte at a time until ReadByte returns -1 at the end of the
                    ' stream.
                    Do While True
                        c = st.ReadByte()
                        If c = -1 Then Exit Do
                        fs.WriteByte(System.Convert.ToByte(c))
                    Loop
                End Using

                ' The file is read only after the Using block has closed it.
                Dim fileVal As AwIni = New AwIni(localFileName)
                Dim dateVal As String = fileVal.GetValue("Data", "Date", "")
                Dim versionVal As String = fileVal.GetValue("Data", "Version", "")
                Dim urlVal As String = fileVal.GetValue("Data", "URL", "")
                Dim messageVal As String = fileVal.GetValue("Data", "Message", "")

                Dim appVersion As System.Version = New System.Version(Application.ProductVersion)
                Dim webVersion As System.Version = New System.Version(versionVal)

                ' バージョンの比較
                Dim cmpVal As Integer = appVersion.CompareTo(webVersion)
                ' An equal or higher local version is reported as current.
                If 0 <= cmpVal Then
                    msg = "This software is the latest.      "
                    ' メッセージを表示
                    MessageBox.Show(msg, "Confirmation", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    msg = "The latest release was found.      " & vbCrLf & vbCrLf
                    msg = msg & "Updated Date: " & dateVal & vbCrLf
                    msg = msg & "Latest Version: " & webVersion.ToString()
                    If messageVal <> "" Then
                        msg = msg & vbCrLf & vbCrLf
                        msg = msg & messageVal
                    End If
                    ' The user is asked about downloading only when a URL is given; without one
                    ' the message is shown with OK only.
                    If urlVal <> "" Then
                        msg = msg & vbCrLf & vbCrLf
                        msg = msg & "Do you download?      "
                        ' メッセージを表示
                        dlgResult = MessageBox.Show(msg, "Confirmation", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If dlgResult = DialogResult.Yes Then
                            Try
                                ' Webページを閲覧（Webアドレスの場合のみ）
                                If urlVal.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse _
                                    urlVal.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                                    ' Any error from Process.Start is swallowed, so nothing
                                    ' further happens after the dialog closes.
                                    Process.Start(urlVal)
                                End If
                            Catch
                            End Try
                        End If
                    Else
                        ' メッセージを表示
                        MessageBox.Show(msg, "Confirmation", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch
                msg = "Can not confirm the latest release.      " & vbCrLf
                ' メッセージを表示
                MessageBox.Show(msg, "Confirmation", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ' 後処理
            System.IO.File.Delete(localFileName)
            Cursor.Current = Cursors.Default

        End Sub

        ''' <summary>
        ''' Opens the product site in the default browser; failures are ignored.
        ''' </summary>
        Private Sub menuHelpWebsite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuHelpWebsite.Click
            Try
                Process.Start("http://www.telsano.example/en/")
            Catch
            End Try
        End Sub

        Private Sub menuHelpAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuHelpAbout.Click
            Dim dlg As FormDlgAbout = New FormDlgAbout()
            dlg.ShowDialog(Me)
        End Sub

        ''' <summary>
        ''' Normalizes the send box: it parses the text in the current mode, stores the bytes and
        ''' the count, and writes back the canonical rendering. Hex text "a 1 ff" becomes "0A 01 FF
        ''' ", and an unparsable token shows as "00". menuFileSaveW_Click also calls it, with
        ''' Nothing arguments.
        ''' </summary>
        Private Sub buttonFormatW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonFormatW.Click
            Cursor.Current = Cursors.WaitCursor

            ' 書式を整える
            _bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex)
            _bytesLen_W = getArrayLength(_bytesMain_W)

            ' 表示を更新する
            textDataW.Clear()
            textDataW.Text = convertToText(_bytesMain_W, comboModeW.SelectedIndex, False)
            ' Moves the caret to the top, so the start of a long dump stays in view.
            textDataW.SelectionStart = 0
            textDataW.SelectionLength = 0

            ' カウンタの更新
            setupCounter()

            ' フラグの更新
            _textChanged_W = False

            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' Same normalization for the receive box. The buffer is rebuilt from the result, so the
        ''' next appended data continues these lines. The button is disabled while connected, since
        ''' the loop appends to the same buffer.
        ''' </summary>
        Private Sub buttonFormatR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonFormatR.Click
            Cursor.Current = Cursors.WaitCursor

            ' 書式を整える
            _bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex)
            _bytesLen_R = getArrayLength(_bytesMain_R)

            ' 表示を更新する
            textDataR.Clear()
            textDataR.Text = convertToText(_bytesMain_R, comboModeR.SelectedIndex, False)
            textDataR.SelectionStart = 0
            textDataR.SelectionLength = 0

            ' バッファを更新する
            _sbBuff_R.Length = 0
            _sbBuff_R.Append(textDataR.Text)

            ' カウンタの更新
            setupCounter()

            ' フラグの更新
            _textChanged_R = False

            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' Drops the send bytes and text and asks _comm to clear its write buffer. _bytesWaiting_W
        ''' is not touched, so bytes already queued by Send are still sent by the loop.
        ''' </summary>
        Private Sub buttonClearW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonClearW.Click
            Cursor.Current = Cursors.WaitCursor

            ' テキストボックスX用のデータを更新する
            _bytesMain_W = Nothing
            _bytesLen_W = 0

            ' 表示を更新する
            textDataW.Clear()
            ' バッファーを初期化する
            _comm.ClearWriteBuffer()

            ' カウンタの更新
            setupCounter()

            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' Drops the received bytes, the text and the buffer, and clears the read buffer held by
        ''' _comm.
        ''' </summary>
        Private Sub buttonClearR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonClearR.Click
            Cursor.Current = Cursors.WaitCursor

            ' テキストボックスY用のデータを更新する
            _bytesMain_R = Nothing
            _bytesLen_R = 0

            ' 表示を更新する
            textDataR.Clear()
            ' バッファーを初期化する
            _sbBuff_R.Length = 0
            _comm.ClearReadBuffer()

            ' カウンタの更新
            setupCounter()

            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' Queues the send bytes plus the chosen delimiter for beginCommLoop; nothing is written to
        ''' the port here. With no send bytes nothing is queued, not even the delimiter. Example:
        ''' bytes 41 42 with CRLF queue 41 42 0D 0A.
        ''' </summary>
        Private Sub buttonWrite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonWrite.Click
            ' ローカル変数の定義
            Dim writeData() As Byte
            Dim writeData_length As Integer
            Dim writeData_temp() As Byte
            Dim waitingLength As Integer

            ' データを確認する
            If getArrayLength(_bytesMain_W) = 0 Then Exit Sub

            ' 一旦データを作成する
            writeData = _bytesMain_W
            writeData_length = getArrayLength(writeData)

            ' まず区切り文字の処理を行う
            Select Case comboDelimiter.SelectedIndex
                Case 0
                    ' 無し。Nothing to do...
                Case 1
                    ' getNewLengthArray returns a new array, so _bytesMain_W itself never gains
                    ' the delimiter.
                    writeData_temp = getNewLengthArray(writeData, writeData_length + 1)
                    writeData_temp(writeData_length) = 13
                    writeData = writeData_temp
                Case 2
                    writeData_temp = getNewLengthArray(writeData, writeData_length + 1)
                    writeData_temp(writeData_length) = 10
                    writeData = writeData_temp
                Case 3
                    writeData_temp = getNewLengthArray(writeData, writeData_length + 2)
                    writeData_temp(writeData_length) = 13
                    writeData_temp(writeData_length + 1) = 10
                    writeData = writeData_temp
            End Select

            ' 送信対象バッファーの被チェック・送信対象サイズの変更
            SyncLock _lockWaiting_W
                If _bytesWaiting_W Is Nothing Then
                    ' 存在しない場合は、バイト配列けのバッファーを用意する
                    _bytesWaiting_W = writeData
                Else
                    ' 存在する場合は、既存バッファー＋既存バッファー長の部分に新しいバッファーを加える
                    waitingLength = getArrayLength(_bytesWaiting_W)
                    ' If the loop has not yet taken the previous press, the new bytes are appended
                    ' behind it, so presses are never dropped or reordered.
                    _bytesWaiting_W = getNewLengthArray(_bytesWaiting_W, waitingLength + getArrayLength(writeData))
                    writeData.CopyTo(_bytesWaiting_W, waitingLength)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Copies the buffered received text into the box; the button is disabled while auto-update
        ''' is on.
        ''' </summary>
        Private Sub buttonUpdateR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonUpdateR.Click
            ' バッファを文字列化し、表示を更新する
            textDataR.Text = _sbBuff_R.ToString
        End Sub

        ''' <summary>
        ''' With auto-update on, the loop appends each chunk directly to the box. Switching either
        ''' way first copies the full buffer into the box, so nothing received while auto-update was
        ''' off is missing. checkConnect_CheckedChanged turns it on at connect and off at
        ''' disconnect.
        ''' </summary>
        Private Sub checkAutoUpdateR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkAutoUpdateR.CheckedChanged
            ' フォント設定
            If checkAutoUpdateR.Checked Then
                checkAutoUpdateR.Font = _fontBold
            Else
                checkAutoUpdateR.Font = _fontRegular
            End If

            ' 内部パラメータを更新する
            _autoUpdateEnabled_R = checkAutoUpdateR.Checked

            ' 表示を更新する
            textDataR.Text = _sbBuff_R.ToString

            ' ボタンを入出する
            buttonUpdateR.Enabled = Not checkAutoUpdateR.Checked
        End Sub

        ''' <summary>
        ''' Starts or stops the paced counting stream sent by beginCommLoop. On start it locks the
        ''' range and condition combos, copies the range, and resets the start time and count, so
        ''' pacing begins from zero.
        ''' </summary>
        Private Sub checkContinuous_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkContinuous.CheckedChanged
            ' ローカル変数の定義
            Dim min As Byte
            Dim max As Byte
            Dim msg As String

            ' フォント設定
            If checkContinuous.Checked Then
                checkContinuous.Font = _fontBold
            Else
                checkContinuous.Font = _fontRegular
            End If

            ' 最大－最小の設定値をセット
            min = CType(comboMin.SelectedIndex, Byte)
            ' SelectedIndex is the byte value, since item i stands for value i.
            max = CType(comboMax.SelectedIndex, Byte)

            ' 信号送信の開始・停止処理
            If checkContinuous.Checked Then
                ' 信号送信開始・・・ただし、送信範囲が正しくない場合は開始せず。
                If min <= max Then
                    ' コントロールのロック
                    comboMin.Enabled = False
                    comboMax.Enabled = False
                    comboCondition.Enabled = False
                    ' 送信範囲をセット
                    _minValue_LW = min
                    _maxValue_LW = max
                    ' 最初のデータを設定
                    _currentValue_LW = min
                    ' 時系列を始動時にセット
                    _startTicks_LW = System.DateTime.Now.Ticks
                    ' 送信済み回数をリセット
                    _wroteCount_LW = 0
                Else
                    ' Unchecking below runs this handler again with Checked False, which
                    ' re-enables the combos and clears _enabled_LW. The last line of this outer
                    ' call then sets _enabled_LW from the box, which is already unchecked.
                    msg = "The relation between the minimum value and maximum value is not right.    "
                    MessageBox.Show(msg, "Confirmation", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' チェックオフ
                    checkContinuous.Checked = False
                End If
            Else
                ' 信号送信停止
                ' コントロールのアンロック
                comboMin.Enabled = True
                comboMax.Enabled = True
                comboCondition.Enabled = True
            End If
            ' The loop tests only this flag, so while it is False the range, start time and count
            ' can change without affecting sending.
            _enabled_LW = checkContinuous.Checked
        End Sub

        ''' <summary>
        ''' Connects or disconnects. Connecting copies the combos into _comm, opens the port, locks
        ''' the settings and file menus, and starts beginCommLoop. With Thread ON the loop gets a
        ''' new thread. With Thread OFF it runs inside this handler, which does not return until a
        ''' later uncheck, run from the loop's DoEvents, clears _connected. Disconnecting clears
        ''' _connected, closes the port, unlocks the controls and, when a worker exists, aborts it
        ''' and joins it.
        ''' </summary>
        Private Sub checkConnect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkConnect.CheckedChanged
            ' ローカル変数の定義
            Dim opened As Boolean

            ' フォント設定
            If checkConnect.Checked Then
                checkConnect.Font = _fontBold
            Else
                checkConnect.Font = _fontRegular
            End If

            If checkConnect.Checked Then
                ' データの準備

                ' ポート
                Dim port As String = comboPort.Text
                ' The port text is "COM" plus a number, so Substring(3) leaves the number: "COM12"
                ' gives 12. The Connect box is disabled while "----" is selected, so that text
                ' never reaches this parse.
                _comm.PortNumber = Int32.Parse(port.Substring(3))
                ' BaudRate
                _comm.BaudRate = Int32.Parse(comboBaudRate.Text)
                ' DataBits
                _comm.DataBits = CType(Byte.Parse(comboDataBits.Text), AwDataBits)
                ' Parity
                _comm.Parity = CType(comboParity.SelectedIndex, AwParity)
                ' StopBits 
                _comm.StopBits = CType(comboStopBits.SelectedIndex, AwStopBits)
                ' HandShake
                _comm.Handshake = CType(comboHandShake.SelectedIndex, AwHandshake)
                ' Timeout
                _comm.TimeOut = Int32.Parse(comboTimeOut.Text)

                opened = _comm.OpenPort()

                If opened Then
                    ' Set before the loop starts, because it is the loop's run condition.
                    _connected = True

                    ' 通信パラメータ一時時点における同期
                    _comm.Rts = checkRts.Checked
                    ' The RTS and DTR checkboxes can change while disconnected, so their states
                    ' are pushed to the newly opened port here.
                    _comm.Dtr = checkDtr.Checked

                    ' チェックボックスの状態に応じてスレッドを起動
                    menuFileOpenW.Enabled = False                ' 再読込を禁止
                    menuFileOpenR.Enabled = False                ' 再読込を禁止
                    menuFileSaveW.Enabled = False                ' 再保存を禁止
                    menuFileSaveR.Enabled = False                ' 再保存を禁止

                    comboPort.Enabled = False                   ' ポートの変更を禁止
                    comboBaudRate.Enabled = False               ' BaudRateの変更を禁止
                    comboDataBits.Enabled = False               ' DataBitsの変更を禁止
                    comboParity.Enabled = False                 ' Parityの変更を禁止
                    comboStopBits.Enabled = False               ' StopBitsの変更を禁止
                    comboHandShake.Enabled = False              ' HandShakeの変更を禁止
                    comboTimeOut.Enabled = False                ' TimeOutの変更を禁止
                    comboThread.Enabled = False                 ' Threadの変更を禁止
                    ' The receive mode is locked because the loop renders every chunk in _mode_R
                    ' into one buffer; a mode change mid-stream would mix formats there.
                    comboModeR.Enabled = False                  ' テキストボックスYの表示モードの変更を禁止
                    buttonFormatR.Enabled = False               ' テキストボックスYの表記統一を禁止
                    ' 
                    buttonWrite.Enabled = True                  ' 送信ボタンを有効にする
                    checkContinuous.Enabled = True              ' 連続送信ボタンを有効にする
                    ' 
                    checkAutoUpdateR.Checked = True             ' テキストボックスYの表示を自動更新

                    ' バッファーを初期化する
                    _comm.ClearWriteBuffer()
                    _comm.ClearReadBuffer()

                    If comboThread.SelectedIndex = 1 Then
                        _threadBCL = New Thread(AddressOf beginCommLoop)
                        _threadBCL.Start()
                    Else
                        ' Runs the loop on the UI thread; events are handled only through its
                        ' DoEvents calls until it ends.
                        beginCommLoop()
                        ' A close asked for inside the loop is done here, once its DoEvents has returned.
                        If _immediateCloseRequested Then Me.Close()
                    End If

                Else
                    ' On failure the checkbox is unchecked again, which re-enters this handler.
                    ' With _connected already False, that pass only resets the font and the status
                    ' labels.
                    _connected = False
                    checkConnect.Checked = False
                    checkContinuous.Checked = False
                End If

            Else
                If _connected Then
                    ' Cleared before ClosePort, so the loop's own checks of _connected skip
                    ' further reads and continuous writes on its next pass.
                    _connected = False
                    _comm.ClosePort()
                    menuFileOpenW.Enabled = True                 ' 再読込の禁止解除
                    menuFileOpenR.Enabled = True                 ' 再読込の禁止解除
                    menuFileSaveW.Enabled = True                 ' 再保存の禁止解除
                    menuFileSaveR.Enabled = True                 ' 再保存の禁止解除
                    comboPort.Enabled = True                    ' ポートの変更の禁止解除
                    comboBaudRate.Enabled = True                ' BaudRateの変更の禁止解除
                    comboDataBits.Enabled = True                ' DataBitsの変更の禁止解除
                    comboParity.Enabled = True                  ' Parityの変更の禁止解除
                    comboStopBits.Enabled = True                ' StopBitsの変更の禁止解除
                    comboHandShake.Enabled = True               ' HandShakeの変更の禁止解除
                    comboTimeOut.Enabled = True                 ' Timeoutの変更の禁止解除
                    comboThread.Enabled = True                  ' Threadの変更の禁止解除
                    comboModeR.Enabled = True                   ' テキストボックスYの表示モードの変更の禁止解除
                    buttonFormatR.Enabled = True                ' テキストボックスYの表記統一の禁止解除
                    ' 
                    buttonWrite.Enabled = False                 ' 送信の禁止
                    checkContinuous.Enabled = False             ' 連続送信の禁止
                    checkContinuous.Checked = False             ' 連続送信解除
                    ' 
                    checkAutoUpdateR.Checked = False            ' テキストボックスYの表示の自動更新を解除

                End If
                ' After Abort, Join waits for the worker to end before the field is cleared, so a
                ' later connect does not start a loop beside one still running.
                If _threadBCL IsNot Nothing Then
                    _threadBCL.Abort()
                    _threadBCL.Join()
                    _threadBCL = Nothing
                End If
            End If

            ' 通信状態の更新
            setupCommStateMonitor()
        End Sub

        ''' <summary>
        ''' RTS follows the checkbox at once, and at connect it is pushed again from the checkbox
        ''' state.
        ''' </summary>
        Private Sub checkRts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkRts.CheckedChanged
            ' フォント設定
            If checkRts.Checked Then
                checkRts.Font = _fontBold
            Else
                checkRts.Font = _fontRegular
            End If

            ' 通信パラメータの変更
            _comm.Rts = checkRts.Checked
            ' 通信状態の更新
            setupCommStateMonitor()
        End Sub

        ''' <summary>
        ''' DTR follows the checkbox the same way as RTS, including the push at connect.
        ''' </summary>
        Private Sub checkDtr_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkDtr.CheckedChanged
            ' フォント設定
            If checkDtr.Checked Then
                checkDtr.Font = _fontBold
            Else
                checkDtr.Font = _fontRegular
            End If

            ' 通信パラメータの変更
            _comm.Dtr = checkDtr.Checked
            ' 通信状態の更新
            setupCommStateMonitor()
        End Sub

        ''' <summary>
        ''' Index 0 is the "----" entry, so Connect, RTS and DTR are usable only with a real port
        ''' selected. The handler also fires when setupControls and FormMain_Load set the index.
        ''' </summary>
        Private Sub comboPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboPort.SelectedIndexChanged
            ' ローカル変数の定義
            Dim enableFlag As Boolean


            If 0 < comboPort.SelectedIndex Then
                ' 1つのポートが実在する場合
                enableFlag = True
            Else
                ' ポートが無ければ送受信用のコントロールを使用不可にする
                enableFlag = False
            End If

            checkConnect.Enabled = enableFlag
            checkRts.Enabled = enableFlag
            checkDtr.Enabled = enableFlag
        End Sub

        ''' <summary>
        ''' Enter fires before the selection can change, so a pending edit is parsed here in the
        ''' mode it was typed in. comboModeW_SelectedIndexChanged then renders those bytes in the
        ''' new mode.
        ''' </summary>
        Private Sub comboModeW_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboModeW.Enter
            ' テキストが変更されていたら処理実行
            If _textChanged_W Then
                Cursor.Current = Cursors.WaitCursor
                ' データを更新
                _bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex)
                ' フラグの更新
                _textChanged_W = False
                Cursor.Current = Cursors.Default
            End If
        End Sub

        ''' <summary>
        ''' Re-renders _bytesMain_W in the new mode; the bytes themselves do not change.
        ''' </summary>
        Private Sub comboModeW_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboModeW.SelectedIndexChanged
            Cursor.Current = Cursors.WaitCursor

            _mode_W = comboModeW.SelectedIndex

            ' データを整形
            textDataW.Clear()
            textDataW.Text = convertToText(_bytesMain_W, _mode_W, False)

            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' After a session the loop has left _textChanged_R True, so entering this combo turns the
        ''' received text into _bytesMain_R, and a following mode change shows the received data in
        ''' the new mode.
        ''' </summary>
        Private Sub comboModeR_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboModeR.Enter
            ' テキストが変更されていたら処理実行
            If _textChanged_R Then
                Cursor.Current = Cursors.WaitCursor
                ' データを更新
                _bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex)
                ' フラグの更新
                _textChanged_R = False
                Cursor.Current = Cursors.Default
            End If
        End Sub

        ''' <summary>
        ''' Re-renders _bytesMain_R and replaces the buffer with that text, so the buffer and the
        ''' box stay in the same mode.
        ''' </summary>
        Private Sub comboModeR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboModeR.SelectedIndexChanged
            Cursor.Current = Cursors.WaitCursor

            _mode_R = comboModeR.SelectedIndex
            textDataR.Clear()
            textDataR.Text = convertToText(_bytesMain_R, _mode_R, False)
            ' バッファを更新する
            _sbBuff_R.Length = 0
            _sbBuff_R.Append(textDataR.Text)

            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' The combo is locked while continuous sending runs, so the condition cannot change in the
        ''' middle of a run.
        ''' </summary>
        Private Sub comboCondition_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboCondition.SelectedIndexChanged
            ' 送信条件の変更
            _conditionIndex_LW = comboCondition.SelectedIndex
        End Sub

        Private Sub textDataW_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles textDataW.Enter
            _compareText_W = textDataW.Text
        End Sub

        ''' <summary>
        ''' Reparses only when the text differs from the Enter snapshot, so tabbing through the box
        ''' leaves the bytes untouched; the count follows the new parse.
        ''' </summary>
        Private Sub textDataW_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles textDataW.Leave
            ' テキストに変化があった場合に処理を実行する
            If _compareText_W <> textDataW.Text Then
                ' データを更新
                _bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex)
                ' バイト数を更新
                _bytesLen_W = getArrayLength(_bytesMain_W)
                ' カウンタの更新
                setupCounter()
                ' フラグの更新
                _textChanged_W = False
            End If
        End Sub

        ''' <summary>
        ''' While connected with auto-update on, focus moves to the checkbox, so the box the loop
        ''' appends to cannot be edited.
        ''' </summary>
        Private Sub textDataR_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles textDataR.Enter
            If _connected AndAlso checkAutoUpdateR.Checked Then
                checkAutoUpdateR.Focus()
            Else
                _compareText_R = textDataR.Text
            End If
        End Sub

        ''' <summary>
        ''' In that same state Enter took no snapshot, so the comparison is skipped.
        ''' </summary>
        Private Sub textDataR_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles textDataR.Leave
            If _connected AndAlso checkAutoUpdateR.Checked Then
                Return
            End If

            ' テキストに変化があった場合に処理を実行する
            If _compareText_R <> textDataR.Text Then
                ' データを更新
                _bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex)
                ' バイト数を更新
                _bytesLen_R = getArrayLength(_bytesMain_R)
                ' カウンタの更新
                setupCounter()
                ' フラグの更新
                _textChanged_R = False
            End If
        End Sub

#End Region

    End Class
End Namespace
