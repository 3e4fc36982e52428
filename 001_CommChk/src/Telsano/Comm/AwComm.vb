' Wraps one Win32 serial port handle through kernel32 calls. Settings are staged in a private DCB
' structure and a timeout value, and they reach the driver only when OpenPort opens the port and
' applies them together with queue sizes, a purge and timeouts. After that, the read, write,
' line-control and status members all work on that same handle until ClosePort releases it.
' Setters for baud rate, framing, handshake, buffer sizes and timeout therefore take effect at the
' next OpenPort, not on a port already open. The queue-size properties and ReadBinary() share one
' COMSTAT field, which each ClearCommError call overwrites.
Imports System.Text

Namespace Telsano.Comm
''' <summary>
''' Telsano Comm - Library for Serial Port access
''' </summary>
''' <remarks></remarks>
Public Class AwComm
    ''' <summary>
    ''' Flags for PurgeComm: OpenPort combines all four to discard queued data and abort pending
    ''' transfers, and each clear method uses one of them.
    ''' </summary>
    Private Const PURGE_TXABORT As Integer = &H1
    Private Const PURGE_RXABORT As Integer = &H2
    Private Const PURGE_TXCLEAR As Integer = &H4
    Private Const PURGE_RXCLEAR As Integer = &H8
    ''' <summary>
    ''' Bits of the word GetCommModemStatus returns; CD, Dsr, Cts and RI each test one of them.
    ''' </summary>
    Private Const MS_CTS_ON As Integer = &H10
    Private Const MS_DSR_ON As Integer = &H20
    Private Const MS_RING_ON As Integer = &H40
    Private Const MS_RLSD_ON As Integer = &H80
    Private Const OPEN_EXISTING As Integer = &H3
    ''' <summary>
    ''' Function codes for EscapeCommFunction; the Dtr and Rts setters use SETDTR/CLRDTR and
    ''' SETRTS/CLRRTS.
    ''' </summary>
    Private Const SETXOFF As Integer = &H1
    Private Const SETXON As Integer = &H2
    Private Const SETRTS As Integer = &H3
    Private Const CLRRTS As Integer = &H4
    Private Const SETDTR As Integer = &H5
    Private Const CLRDTR As Integer = &H6
    Private Const RESETDEV As Integer = &H7
    Private Const SETBREAK As Integer = &H8
    Private Const CLRBREAK As Integer = &H9
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    ''' <summary>
    ''' 1024 bytes, used as both XonLim and XoffLim by the constructor.
    ''' </summary>
    Private Const ONE_K As Integer = &H400
    Private Const ONE_M As Integer = &H100000

    ''' <summary>
    ''' Declared without a character set, so VB marshals the port name as an ANSI string and binds
    ''' the ANSI form of CreateFile.
    ''' </summary>
    Private Declare Function apiCreateFile Lib "kernel32.dll" Alias "CreateFile" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, _
        ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    Private Declare Function apiCloseHandle Lib "kernel32.dll" Alias "CloseHandle" (ByVal hObject As IntPtr) As Integer
    Private Declare Function apiGetCommState Lib "kernel32.dll" Alias "GetCommState" (ByVal hFile As IntPtr, ByRef lpDCB As DCB) As Integer
    Private Declare Function apiSetCommState Lib "kernel32.dll" Alias "SetCommState" (ByVal hFile As IntPtr, ByRef lpDCB As DCB) As Integer
    Private Declare Function apiGetCommTimeouts Lib "kernel32.dll" Alias "GetCommTimeouts" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Integer
    Private Declare Function apiSetCommTimeouts Lib "kernel32.dll" Alias "SetCommTimeouts" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Integer
    Private Declare Function apiPurgeComm Lib "kernel32.dll" Alias "PurgeComm" (ByVal hFile As IntPtr, ByVal dwFlags As Integer) As Integer
    Private Declare Function apiClearCommError Lib "kernel32.dll" Alias "ClearCommError" (ByVal hFile As IntPtr, ByRef lpErrors As Integer, ByRef lpStat As COMSTAT) As Integer
    Private Declare Function apiSetupComm Lib "kernel32.dll" Alias "SetupComm" (ByVal hFile As IntPtr, ByVal dwInQueue As Integer, ByVal dwOutQueue As Integer) As Integer
    Private Declare Function apiEscapeCommFunction Lib "kernel32.dll" Alias "EscapeCommFunction" (ByVal hFile As IntPtr, ByVal dwFunc As Integer) As Integer
    Private Declare Function apiGetCommModemStatus Lib "kernel32.dll" Alias "GetCommModemStatus" (ByVal hFile As IntPtr, ByRef lpModemStat As Integer) As Integer
    ''' <summary>
    ''' The buffer is passed as a reference to its first byte and lpOverlapped as an Integer that
    ''' callers pass as 0, so reads are synchronous and end when the count is met or the timeouts
    ''' set in OpenPort expire.
    ''' </summary>
    Private Declare Function apiReadFile Lib "kernel32.dll" Alias "ReadFile" (ByVal hFile As IntPtr, ByRef lpBuffer As Byte, ByVal nNumberOfBytesToRead As Integer, _
        ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
    ''' <summary>
    ''' Writes are likewise synchronous, with 0 for the overlapped pointer.
    ''' </summary>
    Private Declare Function apiWriteFile Lib "kernel32.dll" Alias "WriteFile" (ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToWrite As Integer, _
        ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Integer
    Private Declare Function apiSetCommBreak Lib "kernel32.dll" Alias "SetCommBreak" (ByVal hFile As IntPtr) As Integer
    Private Declare Function apiClearCommBreak Lib "kernel32.dll" Alias "ClearCommBreak" (ByVal hFile As IntPtr) As Integer

    ''' <summary>
    ''' Each value is half the bit mask it stands for. set_DCB_fBitFields doubles it (0 becomes 1),
    ''' so fDtrControl 8 addresses bits 4-5 (0x30) and fRtsControl 2048 addresses bits 12-13
    ''' (0x3000).
    ''' </summary>
    Private Enum DCB_fBitFields
        fBinary = 0
        fParity = 1
        fOutxCtsFlow = 2
        fOutxDsrFlow = 4
        fDtrControl = 8
        fDsrSensitivity = 32
        fTXContinueOnXoff = 64
        fOutX = 128
        fInX = 256
        fErrorChar = 512
        fNull = 1024
        fRtsControl = 2048
        fAbortOnError = 8192
    End Enum
    'Public DCBLength As Integer          'DCB長
    '   CbrBaudRate As Integer            'ボーレート
    '   CfBitFields As Integer            '各種フラグ
    '    Bit01 fBinary As Boolean        '常にTRUE
    '    Bit02 fParity As Boolean        'パリティによるエラーの検査 TURE 検査する
    '    Bit03 fOutxCtsFlow As Boolean   'CTS(送信可)信号チェック FALSE チェックしない
    '    Bit04 fOutxDsrFlow As Boolean   'DST(送信可)信号チェック FALSE チェックしない
    '    Bit05 fDtrControl As Integer    '00:DSR(送信待機) 01:DTR常時ON 10:DTR制御
    'Bit09 fDsrSensitivity As Boolean    'DSR信号に感じる FALSE 感じる
    'Bit10 fTXContinueOnXoff As Boolean  'Xoffを送信中にバッファが一杯になったときの
    'Bit11 fOutX As Boolean              'XON/XOFF方式の制御 フロー制御 for 送信 >TRUE 制御する
    'Bit12 fInX As Boolean               'XON/XOFF方式の制御 フロー制御 for 受信 >TRUE 制御する 
    'Bit13 fErrorChar As Boolean         '   FALSEなら不明な文字を無視
    'Bit14 fNull As Boolean              'ヌル　破棄 FALSEなら無視
    'Bit15,16 fRtsControl As Integer     '00:無条件でRTS OFF 01：無条件にON 10:ディスエーブル時RTS OFF
    'Bit18 fAbortOnError As Boolean      'エラー時にバッファをクリア

    '   wReserved As Integer              '常にゼロ

    '   XonLim As Integer                 '使用可能バイト数が指定した値より大きい場合、XON文字が送られる
    '   XoffLim As Integer                '使用可能バイト数が指定した値より小さい場合、XOFF文字が送られる
    '   ByteSize As Byte                  '送受信する１バイト中のビット数（4から8）
    '   Parity As Byte                    'パリティ属性を指定する
    '                                     '0 が NONE
    '                                     '1 が Odd
    '                                     '2 が　Even
    '                                     '3 が Mark
    '                                     '4 が　Space
    '   StopBits As Byte                  'ビット長を指定
    '                                     '0 1 bit
    '                                     '1 1.5 bit
    '                                     '2 2 bit
    '                                     'If ByteSize = 5 And StopBits = 2 then, 1.5bit.
    '   XonChar As Char                   'XonCharで定義されたコードがXON文字
    '   XoffChar As Char                  'XoffCharで定義されたコードがXOFF文字
    '   ErrorChar As Char                 'fErrorCharが TRUE だと パリティ判定エラーに際し ErrorChar文字に変換
    '   EofChar As Char                   'EofCharが入力されると、データの終了になる。
    '   EvtChar As Char                   'EvtCharが入力されると、イベントを発生する
    '   wReserved1 As Short               '常にゼロ

    '  ReadIntervalTimeout As Integer     ' ２つの文字が到着する最大の間隔ミリ秒 0で未使用
    '  ReadTotalTimeoutMultiplier As Integer '  read操作ごとのミリ秒での乗数 0で未使用
    '  ReadTotalTimeoutConstant As Integer   ' read操作ごとのミリ秒での定数 0で未使用
    '  WriteTotalTimeoutMultiplier As Integer ' write操作ごとのミリ秒での乗数 0で未使用
    '  WriteTotalTimeoutConstant As Integer   'write操作ごとのミリ秒での定数 0で未使用

    '  cbInQue: Integer                  'Receive queueに入っているバイト数（文字数）
    '  cbOutQue: Integer                 'transmit queueに入っているバイト数（文字数）

    Private _dcb As DCB
    ''' <summary>
    ''' Refilled from _timeOut by OpenPort each time the port is opened.
    ''' </summary>
    Private _commtimeouts As COMMTIMEOUTS
    ''' <summary>
    ''' Scratch space for ClearCommError; WriteBufferDataSize, ReadBufferDataSize and ReadBinary()
    ''' each overwrite it just before reading it.
    ''' </summary>
    Private _comstat As COMSTAT
    Private _portNumber As Integer
    ''' <summary>
    ''' Zero before the first OpenPort and after ClosePort, and -1 after a failed CreateFile. The
    ''' other members pass it to the API without checking it, so on a port that is not open their
    ''' calls fail and they report False, -1 or Nothing.
    ''' </summary>
    Private _handle As IntPtr
    Private _readBufferSize As Integer
    Private _writeBufferSize As Integer
    ''' <summary>
    ''' Milliseconds; OpenPort uses it as the read interval timeout and as the constant part of both
    ''' total timeouts.
    ''' </summary>
    Private _timeOut As Integer

    ''' <summary>
    ''' Cached line states that change only when EscapeCommFunction succeeds; they are never read
    ''' back from the device.
    ''' </summary>
    Private _dtrState As Boolean = False
    Private _rtsState As Boolean = False
    ''' <summary>
    ''' Defaults are COM1, 9600 baud, 8 data bits, no parity, StopBits 0 and a 1000 ms timeout. The
    ''' three flag calls leave fBitFields at 0x1011: binary mode (bit 0), DTR control 1 (bit 4) and
    ''' RTS control 1 (bit 12).
    ''' </summary>
    Public Sub New()
        _portNumber = 1
        _timeOut = 1000
        _writeBufferSize = 102400 '100K Byte
        _readBufferSize = 102400 '100K Byte 受信はこの4倍以上の領域を確保しておくこと
        'DCB初期化
        _dcb.DCBlength = Runtime.InteropServices.Marshal.SizeOf(GetType(DCB))
        _dcb.BaudRate = 9600
        set_DCB_fBitFields(DCB_fBitFields.fBinary, 1)
        set_DCB_fBitFields(DCB_fBitFields.fDtrControl, 1)
        set_DCB_fBitFields(DCB_fBitFields.fRtsControl, 1)
        _dcb.wReserved = 0
        _dcb.XonLim = ONE_K
        _dcb.XoffLim = ONE_K
        _dcb.ByteSize = 8
        _dcb.Parity = 0
        _dcb.StopBits = 0
        ' 0x11 and 0x13 are the usual DC1/DC3 control codes for XON and XOFF.
        _dcb.XonChar = ChrW(&H11)
        _dcb.XoffChar = ChrW(&H13)
    End Sub

    ''' <summary>
    ''' OpenPort builds the device name from this; a value of 0 or less makes OpenPort return False.
    ''' </summary>
    Public Property PortNumber() As Integer
        Get
            Return _portNumber
        End Get
        Set(ByVal value As Integer)
            _portNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Only the staged DCB changes; an open port keeps its current rate until OpenPort runs again.
    ''' </summary>
    Public Property BaudRate() As Integer
        Get
            Return _dcb.BaudRate
        End Get
        Set(ByVal value As Integer)
            _dcb.BaudRate = value
        End Set
    End Property

    ''' <summary>
    ''' OpenPort passes this to SetupComm as the recommended output queue size in bytes.
    ''' </summary>
    Public Property WriteBufferSize() As Integer
        Get
            Return _writeBufferSize
        End Get
        Set(ByVal value As Integer)
            _writeBufferSize = value
        End Set
    End Property

    ''' <summary>
    ''' OpenPort passes this to SetupComm as the recommended input queue size in bytes.
    ''' </summary>
    Public Property ReadBufferSize() As Integer
        Get
            Return _readBufferSize
        End Get
        Set(ByVal value As Integer)
            _readBufferSize = value
        End Set
    End Property

    ''' <summary>
    ''' Bytes still waiting to be sent. ClearCommError reports the queue counts and also clears the
    ''' device's pending error state; the error code it returns is discarded. The result is -1 when
    ''' the call fails, for example on a port that is not open.
    ''' </summary>
    Public ReadOnly Property WriteBufferDataSize() As Integer
        Get
            Dim errorValue As Integer = 0
            If apiClearCommError(_handle, errorValue, _comstat) = 0 Then
                Return -1
            End If
            Return _comstat.cbOutQue
        End Get
    End Property

    ''' <summary>
    ''' Bytes received but not yet read, taken from the same ClearCommError call; -1 on failure.
    ''' </summary>
    Public ReadOnly Property ReadBufferDataSize() As Integer
        Get
            Dim errorValue As Integer = 0
            If apiClearCommError(_handle, errorValue, _comstat) = 0 Then
                Return -1
            End If
            Return _comstat.cbInQue
        End Get
    End Property


    ''' <summary>
    ''' The setter keeps the fParity flag in step with the parity byte: None clears it so the driver
    ''' skips parity checking, and any other value sets it.
    ''' </summary>
    Public Property Parity() As AwParity
        Get
            Return CType(_dcb.Parity, AwParity)
        End Get
        Set(ByVal value As AwParity)
            _dcb.Parity = CByte(value)
            If value = AwParity.None Then
                set_DCB_fBitFields(DCB_fBitFields.fParity, 0)
            Else
                set_DCB_fBitFields(DCB_fBitFields.fParity, 1)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The enum's numeric value is stored unchanged as the DCB ByteSize byte and converted back the
    ''' same way.
    ''' </summary>
    Public Property DataBits() As AwDataBits
        Get
            Return CType(_dcb.ByteSize, AwDataBits)
        End Get
        Set(ByVal value As AwDataBits)
            _dcb.ByteSize = CByte(value)
        End Set
    End Property

    ''' <summary>
    ''' The enum's numeric value is stored unchanged as the DCB StopBits byte.
    ''' </summary>
    Public Property StopBits() As AwStopBits
        Get
            Return CType(_dcb.StopBits, AwStopBits)
        End Get
        Set(ByVal value As AwStopBits)
            _dcb.StopBits = CByte(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter tests, in this order, the XON/XOFF bits 8-9 (0x300), the high RTS-control bit 13
    ''' (0x2000) and the high DTR-control bit 5 (0x20). It converts 1, 2 or 3 respectively to
    ''' AwHandshake, or 0 when none of them is set.
    ''' </summary>
    Public Property Handshake() As AwHandshake
        Get
            Dim b As Byte
            If (_dcb.fBitFields And &H300) <> 0 Then
                b = 1
            ElseIf (_dcb.fBitFields And &H2000) <> 0 Then
                b = 2
            ElseIf (_dcb.fBitFields And &H20) <> 0 Then
                b = 3
            Else
                b = 0
            End If
            Return CType(b, AwHandshake)
        End Get
        Set(ByVal value As AwHandshake)
            ' 0xCC83 keeps bits 0, 1, 7, 10, 11, 14 and 15. It clears every bit the cases below
            ' may set: CTS/DSR output flow (2, 3), DTR control (4-5), DSR sensitivity (6),
            ' XON/XOFF (8-9) and RTS control (12-13).
            _dcb.fBitFields = _dcb.fBitFields And &HCC83
            ' Each case writes a complete flag set. None 0x1010 turns DTR and RTS on. XOnXOff
            ' 0x1310 adds outgoing and incoming XON/XOFF (bits 8, 9). RtsCts 0x2014 sets CTS
            ' output flow (bit 2), DTR on and RTS handshaking (bit 13). DtrDsr 0x1068 sets DSR
            ' output flow (bit 3), DTR handshaking (bit 5) and DSR sensitivity (bit 6), with RTS
            ' on.
            Select Case value
                Case AwHandshake.None
                    _dcb.fBitFields = _dcb.fBitFields Or &H1010I
                Case AwHandshake.XOnXOff
                    _dcb.fBitFields = _dcb.fBitFields Or &H1310I
                Case AwHandshake.RtsCts
                    _dcb.fBitFields = _dcb.fBitFields Or &H2014I
                Case AwHandshake.DtrDsr
                    _dcb.fBitFields = _dcb.fBitFields Or &H1068I
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds; only OpenPort reads it, so a change applies at the next open.
    ''' </summary>
    Public Property TimeOut() As Integer
        Get
            Return _timeOut
        End Get
        Set(ByVal value As Integer)
            _timeOut = value
        End Set
    End Property

    ''' <summary>
    ''' Carrier detect, from the MS_RLSD_ON bit. False comes back both when the line is off and when
    ''' GetCommModemStatus fails.
    ''' </summary>
    Public ReadOnly Property CD() As Boolean
        Get
            Dim ret As Integer
            Dim stat As Integer = 0
            ret = apiGetCommModemStatus(_handle, stat)
            ' The Integer result converts to Boolean, so any nonzero return counts as success, as
            ' in the other API checks here.
            If ret Then
                If (stat And MS_RLSD_ON) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the last state that was set successfully, starting at False, not the line
    ''' read back from the device.
    ''' </summary>
    Public Property Dtr() As Boolean
        Get
            Return _dtrState
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Integer
            Dim dtrCommand As Integer
            If value Then
                dtrCommand = SETDTR
            Else
                dtrCommand = CLRDTR
            End If
            ret = apiEscapeCommFunction(_handle, dtrCommand)
            If ret Then
                If dtrCommand = SETDTR Then
                    _dtrState = True
                Else
                    _dtrState = False
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Data-set-ready from the MS_DSR_ON bit; False also when the status call fails.
    ''' </summary>
    Public ReadOnly Property Dsr() As Boolean
        Get
            Dim ret As Integer
            Dim stat As Integer = 0

            ret = apiGetCommModemStatus(_handle, stat)
            If ret Then
                If (stat And MS_DSR_ON) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as Dtr, using SETRTS and CLRRTS and caching into _rtsState.
    ''' </summary>
    Public Property Rts() As Boolean
        Get
            Return _rtsState
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Integer
            Dim rtsCommand As Integer
            If value Then
                rtsCommand = SETRTS
            Else
                rtsCommand = CLRRTS
            End If
            ret = apiEscapeCommFunction(_handle, rtsCommand)
            If ret Then
                If rtsCommand = SETRTS Then
                    _rtsState = True
                Else
                    _rtsState = False
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clear-to-send from the MS_CTS_ON bit; False also when the status call fails.
    ''' </summary>
    Public ReadOnly Property Cts() As Boolean
        Get
            Dim ret As Integer
            Dim stat As Integer = 0
            ret = apiGetCommModemStatus(_handle, stat)
            If ret Then
                If (stat And MS_CTS_ON) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Ring indicator from the MS_RING_ON bit; False also when the status call fails.
    ''' </summary>
    Public ReadOnly Property RI() As Boolean
        Get
            Dim ret As Integer
            Dim stat As Integer = 0
            ret = apiGetCommModemStatus(_handle, stat)
            If ret Then
                If (stat And MS_RING_ON) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' True holds the transmit line in the break state and False releases it; neither call's result
    ''' is returned to the caller.
    ''' </summary>
    Public WriteOnly Property Break() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                apiSetCommBreak(_handle)
            Else
                apiClearCommBreak(_handle)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opens \\.\COMn, then applies the staged DCB, the queue sizes, a full purge and the timeouts.
    ''' It returns True only when all four setup steps succeed; otherwise it closes the port again.
    ''' </summary>
    Public Overloads Function OpenPort() As Boolean
        If _portNumber <= 0 Then
            Return False
        End If
        ' The \\.\ device-namespace prefix lets the same form reach ports numbered 10 and above;
        ' port 3 gives \\.\COM3.
        Dim portName As String = "\\.\COM" + _portNumber.ToString

        ' Share mode 0 opens the port exclusively, so this fails while another handle holds it.
        ' Comm devices must be opened with OPEN_EXISTING. A port this object still holds is
        ' closed first, so its handle is not lost.
        ClosePort()
        _handle = apiCreateFile(portName, (GENERIC_READ Or GENERIC_WRITE), 0, 0, OPEN_EXISTING, 0, IntPtr.Zero)
        ' -1 is INVALID_HANDLE_VALUE, the failure result of CreateFile.
        If _handle.ToInt32 <> -1 Then
            ' All four setup calls run even if an earlier one fails; the loop below checks their
            ' results together.
            Dim ret(3) As Integer
            'DCB設定
            ret(0) = apiSetCommState(_handle, _dcb)
            ret(1) = apiSetupComm(_handle, _readBufferSize, _writeBufferSize)
            ret(2) = apiPurgeComm(_handle, (PURGE_RXCLEAR Or PURGE_TXCLEAR Or PURGE_TXABORT Or PURGE_RXABORT))

            ' Read and write totals allow 10 ms per byte plus _timeOut. With the default 1000,
            ' reading 50 bytes may take up to 10 × 50 + 1000 = 1500 ms, and a gap of more than
            ' 1000 ms between bytes also ends a read.
            With _commtimeouts
                .ReadIntervalTimeout = _timeOut
                .ReadTotalTimeoutMultiplier = 10
                .ReadTotalTimeoutConstant = _timeOut
                .WriteTotalTimeoutMultiplier = 10
                .WriteTotalTimeoutConstant = _timeOut
            End With
            ret(3) = apiSetCommTimeouts(_handle, _commtimeouts)

            For i As Integer = 0 To 3
                If ret(i) = 0 Then
                    ClosePort()
                    Return False
                End If
            Next
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The number is stored as PortNumber, so later OpenPort() calls reuse it. A Byte limits it to
    ''' 0-255, and 0 fails.
    ''' </summary>
    Public Overloads Function OpenPort(ByVal portNumber As Byte) As Boolean
        _portNumber = portNumber
        Return OpenPort()
    End Function

    Public Function ClosePort() As Boolean
        Dim ret As Integer
        ' Returns False when CloseHandle fails, for example when no port was opened. The handle
        ' is dropped, so a second call cannot close a handle that was since reused.
        ret = apiCloseHandle(_handle)
        _handle = IntPtr.Zero
        If ret Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns True only when WriteFile succeeds and writes every byte. If the write timeout cuts
    ''' the transfer short, it returns False even though some bytes may already be queued. A Nothing
    ''' array throws at Length.
    ''' </summary>
    Public Function WriteBinary(ByVal srcData() As Byte) As Boolean
        Dim size As Integer = srcData.Length
        Dim ret As Integer
        Dim written As Integer = 0
        ret = apiWriteFile(_handle, srcData, size, written, 0)
        If ret Then
            If size = written Then
                Return True
            End If
            Return False
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ASCII encoding replaces every character outside 0-127 with '?' before the bytes go to
    ''' WriteBinary.
    ''' </summary>
    Public Function WriteText(ByVal srcData As String) As Boolean

        Dim writeData() As Byte
        writeData = System.Text.Encoding.ASCII.GetBytes(srcData)

        Return WriteBinary(writeData)
    End Function

    ''' <summary>
    ''' Reads exactly the number of bytes queued at this moment. An empty queue passes 0 to the
    ''' overload, which returns Nothing, the same result as a failed ClearCommError.
    ''' </summary>
    Public Overloads Function ReadBinary() As Byte()
        Dim errorValue As Integer = 0
        Dim ret As Integer
        ret = apiClearCommError(_handle, errorValue, _comstat)
        If ret = 0 Then
            Return Nothing
        End If
        Return ReadBinary(_comstat.cbInQue)
    End Function

    ''' <summary>
    ''' Waits until readLength bytes arrive or the timeouts set in OpenPort expire. A short read
    ''' returns Nothing and drops the bytes it did receive; a length of 0 or less returns Nothing at
    ''' once.
    ''' </summary>
    Public Overloads Function ReadBinary(ByVal readLength As Integer) As Byte()
        Dim ret As Integer
        Dim bytesRead As Integer = 0
        Dim buf() As Byte
        If readLength <= 0 Then
            Return Nothing
        End If
        ' Sizes the array to exactly readLength bytes; ReadFile fills it starting at element 0.
        ReDim buf(readLength - 1)
        ret = apiReadFile(_handle, buf(0), readLength, bytesRead, 0)
        If ret Then
            If readLength = bytesRead Then
                Return buf
            Else
                Return (Nothing)
            End If
        Else
            Return (Nothing)
        End If
    End Function

    ''' <summary>
    ''' Decodes whatever is queued as ASCII, where bytes above 0x7F become '?'. Returns Nothing when
    ''' the queue is empty or the read fails.
    ''' </summary>
    Public Overloads Function ReadText() As String
        Dim buff() As Byte
        buff = ReadBinary()
        If Not (buff Is Nothing) Then
            Return (System.Text.Encoding.ASCII.GetString(buff))
        Else
            Return (Nothing)
        End If
    End Function

    ''' <summary>
    ''' Fixed-length form that returns Nothing unless all readLength bytes arrive within the
    ''' timeout.
    ''' </summary>
    Public Overloads Function ReadText(ByVal readLength As Integer) As String
        Dim data() As Byte
        data = ReadBinary(readLength)
        If Not (data Is Nothing) Then
            Return (System.Text.Encoding.ASCII.GetString(data))
        Else
            Return (Nothing)
        End If
    End Function

    ''' <summary>
    ''' Discards output still queued in the driver without sending it; True on success.
    ''' </summary>
    Public Function ClearWriteBuffer() As Boolean
        Dim ret As Integer
        ret = apiPurgeComm(_handle, PURGE_TXCLEAR)
        If ret Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Discards received bytes that have not been read yet; True on success.
    ''' </summary>
    Public Function ClearReadBuffer() As Boolean
        Dim ret As Integer
        ret = apiPurgeComm(_handle, PURGE_RXCLEAR)
        If ret Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Turns an enum value into a bit by doubling it, with 0 mapped to 1 for fBinary, so fParity 1
    ''' gives offset 2 (bit 1). mask covers that bit and the one above it, and only the two-bit
    ''' fields use it. For example, fRtsControl with value 2 gives offset 4096 and mask 12288; both
    ''' bits are cleared, then 8192 (bit 13) is set.
    ''' </summary>
    Private Sub set_DCB_fBitFields(ByVal f As DCB_fBitFields, ByVal value As Integer)
        Dim offset As Integer = CInt(f) * 2
        If offset = 0 Then
            offset = 1
        End If
        Dim mask As Integer = offset + (offset * 2)

        Select Case f
            ' Two-bit fields are cleared first. Then value 1 sets the low bit, 2 the high bit and
            ' 3 both. Any other value, including 0, leaves both bits cleared.
            Case DCB_fBitFields.fDtrControl, DCB_fBitFields.fRtsControl
                _dcb.fBitFields = _dcb.fBitFields And Not mask
                Select Case value
                    Case 1
                        _dcb.fBitFields = _dcb.fBitFields Or offset
                    Case 2
                        _dcb.fBitFields = _dcb.fBitFields Or (offset * 2)
                    Case 3
                        _dcb.fBitFields = _dcb.fBitFields Or mask
                End Select
            ' Single-bit fields: zero clears the bit and any other value sets it.
            Case Else
                If value = 0 Then
                    _dcb.fBitFields = _dcb.fBitFields And Not offset
                Else
                    _dcb.fBitFields = _dcb.fBitFields Or offset
                End If
        End Select
    End Sub
#Region " 構造体定義 "
    ''' <summary>
    ''' Field order and sizes follow the Win32 structures, because these are passed by reference to
    ''' kernel32 in the default sequential layout.
    ''' </summary>
    Private Structure COMMTIMEOUTS
        Dim ReadIntervalTimeout As Integer
        Dim ReadTotalTimeoutMultiplier As Integer
        Dim ReadTotalTimeoutConstant As Integer
        Dim WriteTotalTimeoutMultiplier As Integer
        Dim WriteTotalTimeoutConstant As Integer
    End Structure
    ''' <summary>
    ''' cbInQue and cbOutQue receive the input and output queue counts; fBitFields receives the
    ''' status flag word.
    ''' </summary>
    Private Structure COMSTAT
        Dim fBitFields As Integer
        Dim cbInQue As Integer
        Dim cbOutQue As Integer
    End Structure

    ''' <summary>
    ''' Structures marshal Char as one ANSI byte by default, so Marshal.SizeOf returns 28. The
    ''' constructor stores that value in DCBlength, which the API requires to hold the structure's
    ''' size.
    ''' </summary>
    Private Structure DCB
        Dim DCBlength As Integer
        Dim BaudRate As Integer
        Dim fBitFields As Integer
        Dim wReserved As Short
        Dim XonLim As Short
        Dim XoffLim As Short
        Dim ByteSize As Byte
        Dim Parity As Byte
        Dim StopBits As Byte
        Dim XonChar As Char
        Dim XoffChar As Char
        Dim ErrorChar As Char
        Dim EofChar As Char
        Dim EvtChar As Char
        Dim wReserved1 As Short
    End Structure
#End Region

End Class

End Namespace
