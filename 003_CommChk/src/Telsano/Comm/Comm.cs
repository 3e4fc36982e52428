/*
 * Drives a Windows serial port through kernel32 calls. Settings are kept in fields and in a DCB
 * structure, and OpenPort applies them all when it creates the port handle. Reads, writes, buffer
 * purges and queue-size queries then use that shared handle synchronously, so they only work
 * between a successful OpenPort and ClosePort. Queue sizes come from ClearCommError, which refills
 * the shared _comstat on each call.
 */
using System;
using System.Runtime.InteropServices; //DllImport

namespace Telsano.Comm
{
    /// <summary>
    /// Each value is cast to byte and stored in DCB.Parity, so the numbers must stay equal to the
    /// Win32 parity codes, from no parity at 0 to space parity at 4.
    /// </summary>
    public enum AwParity
    {
        None = 0,
        Odd = 1,
        Even = 2,
        Mark = 3,
        Space = 4,
    };

    /// <summary>
    /// Stored as a byte in DCB.StopBits: 0 is one stop bit, 1 is one and a half, 2 is two.
    /// </summary>
    public enum AwStopBits
    {
        One = 0,
        OnePointFive = 1,
        Two = 2,
    };

    /// <summary>
    /// Each value equals its number of data bits, the form DCB.ByteSize takes.
    /// </summary>
    public enum AwDataBits
    {
        Four = 4,
        Five = 5,
        Six = 6,
        Seven = 7,
        Eight = 8,
    };

    public enum AwHandshake
    {
        None = 0,
        XOnXOff = 1,
        RtsCts = 2,
        DtrDsr = 3,
    };


    public class AwCommLE
    {

        //Win32API
        const int PURGE_TXABORT = 0x0001;
        const int PURGE_RXABORT = 0x0002;
        const int PURGE_TXCLEAR = 0x0004;
        const int PURGE_RXCLEAR = 0x0008;

        /// <summary>
        /// Bit masks for the status word that GetCommModemStatus returns, one bit per modem input
        /// line.
        /// </summary>
        const int MS_CTS_ON = 0x0010;
        const int MS_DSR_ON = 0x0020;
        const int MS_RING_ON = 0x0040;
        const int MS_RLSD_ON = 0x0080;

        const int OPEN_EXISTING = 3;

        /// <summary>
        /// Function codes for EscapeCommFunction, which raises or drops a line or sends a break.
        /// </summary>
        const int SETXOFF =	1;
        const int SETXON = 2;
        const int SETRTS = 3;
        const int CLRRTS = 4;
        const int SETDTR = 5;
        const int CLRDTR = 6;
        const int RESETDEV = 7;
        const int SETBREAK = 8;
        const int CLRBREAK = 9;

        /// <summary>
        /// OR'd together in OpenPort to open the port for both reading and writing.
        /// </summary>
        const uint GENERIC_READ = 0x80000000;
        const uint GENERIC_WRITE = 0x40000000;


        const int ONE_K = 1024;
        const int ONE_M = 1048576;

        /// <summary>
        /// Each value is half the bit mask of its flag in DCB.fBitFields, because
        /// set_DCB_fBitFields doubles it; fBinary is 0 and is mapped to bit 0.
        /// </summary>
        enum DCB_fBitFields
        {
            fBinary = 0,
            fParity = 1,
            fOutxCtsFlow = 2,
            fOutxDsrFlow = 4,
            fDtrControl = 8,
            fDsrSensitivity = 32,
            fTXContinueOnXoff = 64,
            fOutX = 128,
            fInX = 256,
            fErrorChar = 512,
            fNull = 1024,
            fRtsControl = 2048,
            fAbortOnError = 8192,
        };

        /// <summary>
        /// Holds the line settings, but only OpenPort hands them to SetCommState, so later changes
        /// need the port reopened.
        /// </summary>
        private DCB _dcb;
        private COMMTIMEOUTS _commtimeouts;
        /// <summary>
        /// Overwritten by every ClearCommError call, so its counts are only current right after
        /// one.
        /// </summary>
        private COMSTAT _comstat;

        private int _portNumber;
        /// <summary>
        /// Zero before the first open and after ClosePort; holds INVALID_HANDLE_VALUE (-1) after
        /// CreateFile fails.
        /// </summary>
        private IntPtr _handle;
        private int _readBufferSize;
        private int _writeBufferSize;
        /// <summary>
        /// Milliseconds, used by OpenPort for the interval and constant parts of every read and
        /// write timeout.
        /// </summary>
        private int _timeOut;

        [DllImport("kernel32.dll", EntryPoint = "CreateFile", CharSet = CharSet.Ansi)]
        static extern IntPtr apiCreateFile(string lpFileName, uint dwDesiredAccess, int dwShareMode, int lpSecurityAttributes, int dwCreationDisposition, int dwFlagsAndAttributes, IntPtr hTemplateFile);
        
        [DllImport("kernel32.dll", EntryPoint = "CloseHandle")]
        static extern int apiCloseHandle(IntPtr hObject);
        [DllImport("kernel32.dll", EntryPoint = "GetCommState")]
        static extern int apiGetCommState(IntPtr hFile, ref DCB lpDCB);
        [DllImport("kernel32.dll", EntryPoint = "SetCommState")]
        static extern int apiSetCommState(IntPtr hFile, ref DCB lpDCB);
        [DllImport("kernel32.dll", EntryPoint = "GetCommTimeouts")]
        static extern int apiGetCommTimeouts(IntPtr hFile, ref COMMTIMEOUTS lpCommTimeouts);
        [DllImport("kernel32.dll", EntryPoint = "SetCommTimeouts")]
        static extern int apiSetCommTimeouts(IntPtr hFile, ref COMMTIMEOUTS lpCommTimeouts);
        [DllImport("kernel32.dll", EntryPoint = "PurgeComm")]
        static extern int apiPurgeComm(IntPtr hFile, int dwFlags);
        [DllImport("kernel32.dll", EntryPoint = "ClearCommError")]
        static extern int apiClearCommError(IntPtr hFile, ref int lpErrors, ref COMSTAT lpStat);
        [DllImport("kernel32.dll", EntryPoint = "SetupComm")]
        static extern int apiSetupComm(IntPtr hFile, int dwInQueue, int dwOutQueue);
        [DllImport("kernel32.dll", EntryPoint = "EscapeCommFunction")]
        static extern int apiEscapeCommFunction(IntPtr hFile, int dwFunc);
        [DllImport("kernel32.dll", EntryPoint = "GetCommModemStatus")]
        static extern int apiGetCommModemStatus(IntPtr hFile, ref int lpModemStat);
        /// <summary>
        /// The buffer goes by reference to its first byte, so ReadFile fills the managed array in
        /// place; lpOverlapped 0 makes the call block until done or timed out.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "ReadFile")]
        static extern int apiReadFile(IntPtr hFile, ref byte lpBuffer, int nNumberOfBytesToRead, ref int lpNumberOfBytesRead, int lpOverlapped);
        [DllImport("kernel32.dll", EntryPoint = "WriteFile")]
        static extern int apiWriteFile(IntPtr hFile, Byte[] lpBuffer, int nNumberOfBytesToWrite, ref int lpNumberOfBytesWritten, int lpOverlapped);
        [DllImport("kernel32.dll", EntryPoint = "SetCommBreak")]
        static extern int apiSetCommBreak(IntPtr hFile);
        [DllImport("kernel32.dll", EntryPoint = "ClearCommBreak")]
        static extern int apiClearCommBreak(IntPtr hFile);

        /// <summary>
        /// Field order and sizes follow the native DCB, since the structure is passed by reference
        /// to GetCommState and SetCommState.
        /// </summary>
        struct DCB
        {
            public int DCBlength;
            public int BaudRate;
            public int fBitFields; /*   fBinary: 1,    //
                                        fParity: 1,    //無効にした場合は、パリティエラーを無視する
                                        fOutxCtsFlow: 1,    //CTS信号感知
                                        fOutxDsrFlow: 1,    //DSR信号感知
                                        fDtrControl: 2,    //DTRフロー制御の種別
                                        fDsrSensitivity: 1,    //無効にした場合は、DSR信号を無視する
                                        fTXContinueOnXoff: 1,    //
                                        fOutX: 1,    //出力時のXON/XOFNの感知
                                        fInX: 1,    //受信時のXON/XOFNの感知
                                        fErrorChar: 1,    // 有効にした場合は、パリティエラーを 変換する
                                        fNull: 1,    // TRUE に設定すると、NULLバイトを除去する
                                        fRtsControl: 2,    // RTSフロー制御の種別
                                        fAbortOnError: 1,    // 有効にした場合、エラーのある受信はアボートする
                                        fDummy2: 17;    // 未使用
                                    */
            public Int16 wReserved;
            public Int16 XonLim;
            public Int16 XoffLim;
            public Byte ByteSize;
            public Byte Parity;
            public Byte StopBits;
            public char  XonChar;
            public char  XoffChar;
            public char  ErrorChar;
            public char EofChar;
            public char EvtChar;
            public Int16 wReserved1;
        };

        /// <summary>
        /// All values are milliseconds; a total timeout is the multiplier times the byte count plus
        /// the constant.
        /// </summary>
        struct COMMTIMEOUTS
        {
            public int ReadIntervalTimeout;
            public int ReadTotalTimeoutMultiplier;
            public int ReadTotalTimeoutConstant;
            public int WriteTotalTimeoutMultiplier;
            public int WriteTotalTimeoutConstant;
        };

        /// <summary>
        /// Filled by ClearCommError; cbInQue and cbOutQue are the bytes waiting in the driver's
        /// receive and send queues.
        /// </summary>
        struct COMSTAT
        {
            public int fBitFields; /*     fCtsHold: 1;    // Tx waiting for CTS signal
                                        fDsrHold: 1;    // Tx waiting for DSR signal
                                        fRlsdHold: 1;    // Tx waiting for RLSD signal
                                        fXoffHold: 1;    // Tx waiting, XOFF char rec'd
                                        fXoffSent: 1;    // Tx waiting, XOFF char sent
                                        fEof: 1;    // EOF character sent
                                        fTxim: 1;    // Character waiting for Tx
                                        fReserved: 25;    // Reserved
                                    */
            public int cbInQue;
            public int cbOutQue;
        };

        /// <summary>
        /// Defaults are COM1 at 9600 baud, 8 data bits, no parity, one stop bit, 100 KiB
        /// (102400-byte) queues and a 1000 ms timeout.
        /// </summary>
        public AwCommLE()
        {
            _portNumber = 1;
            _timeOut = 1000;
            _writeBufferSize = ONE_K * 100;
            _readBufferSize = ONE_K * 100;

            // The API checks DCBlength, so it gets the marshaled size of the structure.
            _dcb.DCBlength = Marshal.SizeOf(typeof(DCB));
            _dcb.BaudRate = 9600;
            // Windows only supports binary mode, so this flag must stay set.
            set_DCB_fBitFields(DCB_fBitFields.fBinary, 1);
            // Value 1 in each two-bit field raises DTR and RTS while the port is open, with no
            // hardware flow control.
            set_DCB_fBitFields(DCB_fBitFields.fDtrControl, 1);
            set_DCB_fBitFields(DCB_fBitFields.fRtsControl, 1);
            _dcb.wReserved = 0;
            // XON/XOFF flow thresholds in bytes of the receive queue.
            _dcb.XonLim = ONE_K;
            _dcb.XoffLim = ONE_K;
            _dcb.ByteSize = 8;
            _dcb.Parity = (byte)AwParity.None;
            _dcb.StopBits = (byte)AwStopBits.One;
            // The ASCII XON (DC1) and XOFF (DC3) control codes, used only if software flow control
            // is switched on.
            _dcb.XonChar = (char)0x11;
            _dcb.XoffChar = (char)0x13;
        }

        /// <summary>
        /// Only read by OpenPort, so a new value takes effect on the next open.
        /// </summary>
        public int PortNumber
        {
            get { return _portNumber; }
            set { _portNumber = value; }
        }

        /// <summary>
        /// Stored straight into _dcb, so it reaches the driver only on the next OpenPort.
        /// </summary>
        public int BaudRate
        {
            get { return _dcb.BaudRate; }
            set { _dcb.BaudRate = value; }
        }

        /// <summary>
        /// Passed to SetupComm inside OpenPort; as with ReadBufferSize, changing it later has no
        /// effect until a reopen.
        /// </summary>
        public int WriteBufferSize
        {
            get { return _writeBufferSize; }
            set { _writeBufferSize = value; }
        }

        public int ReadBufferSize
        {
            get { return _readBufferSize; }
            set { _readBufferSize = value; }
        }

        /// <summary>
        /// Returns the bytes still waiting to be sent, or -1 when ClearCommError fails, as with no
        /// open port; the call also clears any pending line error.
        /// </summary>
        public int WriteBufferDataSize
        {
            get {
                int iError=0;
                if(apiClearCommError(_handle, ref iError, ref this._comstat) == 0) {
                    return -1;
                }
                return _comstat.cbOutQue;
            }
        }

        public int ReadBufferDataSize
        {
            get {
                int iError = 0;
                if(apiClearCommError(_handle, ref iError, ref this._comstat) == 0) {
                    return -1;
                }
                return _comstat.cbInQue;
            }
        }

        /// <summary>
        /// Returns false for port numbers of zero or less, when CreateFile fails, or when any setup
        /// step fails, and in the last case the port is closed again.
        /// </summary>
        public bool OpenPort()
        {
            if (_portNumber <= 0) {
                return false;
            }

            // The \\.\ device prefix lets ports above COM9 open, e.g. port 12 gives \\.\COM12.
            string portName = "\\\\.\\COM" + _portNumber.ToString(); 

            // Share mode 0 opens the port exclusively, so this fails while another program holds
            // it. A port this object still holds is closed first, so its handle is not lost.
            ClosePort();
            _handle = apiCreateFile(portName, GENERIC_READ | GENERIC_WRITE, 0, 0, OPEN_EXISTING, 0, IntPtr.Zero);
            // A failed CreateFile returns INVALID_HANDLE_VALUE, which is -1.
            if (_handle.ToInt32() != -1) {
                // All four setup calls run before any result is checked, in the order settings,
                // queue sizes, purge, timeouts; a zero entry marks a failed call.
                int[] res = new int[4];
                res[0] = apiSetCommState(_handle, ref _dcb);
                res[1] = apiSetupComm(_handle, _readBufferSize, _writeBufferSize);
                // Aborts pending transfers and empties both queues so no stale data from before
                // the open is read.
                res[2] = apiPurgeComm(_handle, PURGE_TXABORT | PURGE_TXCLEAR | PURGE_RXABORT | PURGE_RXCLEAR);
                // With the 1000 ms default a gap of 1000 ms between bytes ends a read, and reading
                // 100 bytes may take up to 10 × 100 + 1000 = 2000 ms in total.
                _commtimeouts.ReadIntervalTimeout = _timeOut;
                _commtimeouts.ReadTotalTimeoutMultiplier = 10;
                _commtimeouts.ReadTotalTimeoutConstant = _timeOut;
                _commtimeouts.WriteTotalTimeoutMultiplier = 10;
                _commtimeouts.WriteTotalTimeoutConstant = _timeOut;
                res[3] = apiSetCommTimeouts(_handle, ref _commtimeouts);

                for (int i = 0; i <= 3; i++) {
                    if (res[i] == 0) {
                        this.ClosePort();
                        return false;
                    }
                }
                return true;
            } else {
                return false;
            }
        }

        /// <summary>
        /// Stores the number for later opens as well; a byte argument limits ports to 0–255, and 0
        /// is rejected.
        /// </summary>
        public bool OpenPort(Byte portNumber)
        {
            _portNumber = portNumber;
            return OpenPort();
        }

        /// <summary>
        /// Returns true only when CloseHandle succeeds, so calling it with no port open returns
        /// false; OpenPort ignores that result.
        /// </summary>
        public bool ClosePort()
        {
            int res;

            res = apiCloseHandle(_handle);
            // The handle is dropped, so a second call cannot close a handle that was since reused.
            _handle = IntPtr.Zero;

            if(res != 0) {
                return true;
            } else {
                return false;
            }
        }

        /// <summary>
        /// Writes the whole array synchronously and succeeds only when every byte was accepted; a
        /// write that times out part way returns false. A null array throws NullReferenceException.
        /// </summary>
        public bool WriteBinary(Byte[] srcData)
        {
            int iNumTx = srcData.Length;
            int iResult=0;

            int res = apiWriteFile(_handle, srcData, iNumTx, ref iResult, 0);
            if(res !=0 && iNumTx == iResult) {
                return true;
            } else {
                return false;
            }
        }

        /// <summary>
        /// Encoding.ASCII turns any character outside 0–127 into '?', so one byte is sent per
        /// character.
        /// </summary>
        public bool WriteText(string srcData)
        {
            Byte[] Buffer;
            Buffer = System.Text.Encoding.ASCII.GetBytes(srcData);

            return WriteBinary(Buffer);
        }

        /// <summary>
        /// Reads exactly what is queued right now; an empty queue gives a length of 0, so null
        /// means both "no data" and failure.
        /// </summary>
        public Byte[] ReadBinary()
        {
            int iError=0;

            int res = apiClearCommError(_handle, ref iError, ref _comstat);
            if(res == 0) {
                return null;
            }

            return ReadBinary(_comstat.cbInQue);
        }

        /// <summary>
        /// Blocks until readLength bytes arrive or the timeout ends, and returns null unless all of
        /// them arrived; e.g. asking for 10 when only 6 come in times out, and the 6 bytes are
        /// consumed and lost.
        /// </summary>
        public Byte[] ReadBinary(int readLength)
        {
            int iResult = 0;

            // A zero or negative length returns null before any buffer is made, since Buffer[0]
            // would not exist for an empty array.
            if (readLength <= 0) {
                return null;
            }

            Byte[] Buffer = new Byte[readLength];

            int res = apiReadFile(_handle, ref Buffer[0], readLength, ref iResult, 0);
            if(res != 0 && readLength == iResult) {
                 return Buffer;
            } else {
                return null;
            }
        }

        /// <summary>
        /// Returns null when ReadBinary() does; bytes above 0x7F decode as '?'.
        /// </summary>
        public string ReadText()
        {
            Byte[] Buffer;
            Buffer = ReadBinary();


            if (Buffer != null) {
                return System.Text.Encoding.ASCII.GetString(Buffer);
            } else {
                return null;
            }
        }

        /// <summary>
        /// Same decoding as ReadText(), applied to a fixed-length read.
        /// </summary>
        public string ReadText(int readLength)
        {
            Byte[] Buffer;
            Buffer = ReadBinary(readLength);
            if (Buffer != null) {
                return System.Text.Encoding.ASCII.GetString(Buffer);
            } else {
                return null;
            }
        }

        /// <summary>
        /// Empties only the send queue of the driver; transfers already under way are not aborted.
        /// </summary>
        public bool ClearWriteBuffer()
        {
            int CommAccess;

            CommAccess = apiPurgeComm(_handle, (PURGE_TXCLEAR));
            if (CommAccess != 0) { 
                return true; 
            } else {
                return false;
            }
        }

        /// <summary>
        /// Discards received bytes not yet read, leaving pending transfers alone.
        /// </summary>
        public bool ClearReadBuffer()
        {
            int CommAccess;

            CommAccess = apiPurgeComm(_handle, (PURGE_RXCLEAR));
            if (CommAccess != 0) { 
                return true; 
            } else {
                return false;
            }
        }

        //_dcb.fBitFieldsの操作
        private void set_DCB_fBitFields(DCB_fBitFields f, int value)
        {
            // Doubling the enum value gives the flag's bit mask, e.g. fDtrControl 8 gives 16 (bit
            // 4) and fRtsControl 2048 gives 4096 (bit 12); fBinary 0 would give 0, so it becomes
            // 1.
            int mask = (int)f * 2;
            if( mask == 0) {
                mask = 1;
            }

            // Covers the mask bit and the one above it, e.g. 16 + 32 = 48 for DTR control in bits
            // 4–5.
            int mask2bits = mask + mask * 2;

            switch (f) {
                case DCB_fBitFields.fDtrControl:
                case DCB_fBitFields.fRtsControl:
                    // The two-bit field is cleared first, so value 1 sets only the low bit, 2 only
                    // the high bit, 3 both, and any other value leaves it 0.
                    _dcb.fBitFields &= ~mask2bits;
                    switch (value) {
                        case 1:
                            _dcb.fBitFields |= mask;
                            break;
                        case 2:
                            _dcb.fBitFields |= mask * 2;
                            break;
                        case 3:
                            _dcb.fBitFields |= mask2bits;
                            break;
                        default:
                            break;
                    }
                    break;
                default:
                    // One-bit flags are set by any nonzero value and cleared only by 0.
                    if (value == 0) {
                        _dcb.fBitFields &= ~mask;
                    } else {
                        _dcb.fBitFields |= mask;
                    }
                    break;
            }
        }

    }
}
