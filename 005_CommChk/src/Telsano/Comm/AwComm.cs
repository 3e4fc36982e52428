using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Telsano.Comm
{
	/// <summary>
	/// Class of serial port to control by RS-232C.
	/// </summary>
	public class AwComm
	{
		#region define variables
		// define
		private const int PURGE_TXABORT		= 0x0001;  // Kill the pending/current writes to the comm port.
		private const int PURGE_RXABORT		= 0x0002;  // Kill the pending/current reads to the comm port.
		private const int PURGE_TXCLEAR		= 0x0004;  // Kill the transmit queue if there.
		/// <summary>
		/// These are separate bits, so OpenPort adds them: 1+2+4+8 = 0x0F purges and aborts both
		/// directions.
		/// </summary>
		private const int PURGE_RXCLEAR		= 0x0008;  // Kill the typeahead buffer if there.

		/// <summary>
		/// Bits in the value returned by GetCommModemStatus. The CTS, DSR, RI and CD getters each
		/// test one of them.
		/// </summary>
		private const int MS_CTS_ON			= 0x0010;
		private const int MS_DSR_ON			= 0x0020;
		private const int MS_RING_ON		= 0x0040;
		private const int MS_RLSD_ON		= 0x0080;

		private const int OPEN_EXISTING		= 3;

		/// <summary>
		/// Function codes for EscapeCommFunction. Only the DTR and RTS codes are sent here.
		/// </summary>
		private const int SETXOFF			= 1;   // Simulate XOFF received
		private const int SETXON			= 2;   // Simulate XON received 
		private const int SETRTS			= 3;   // Set RTS high
		private const int CLRRTS			= 4;   // Set RTS low
		private const int SETDTR			= 5;   // Set DTR high
		private const int CLRDTR			= 6;   // Set DTR low
		private const int RESETDEV			= 7;   // Reset device if possibble
		private const int SETBREAK			= 8;	// Set the device break line.
		private const int CLRBREAK			= 9;	// Clear the device break line.

		/// <summary>
		/// These are distinct high bits, so adding them equals OR-ing them: 0xC0000000 requests
		/// both read and write access.
		/// </summary>
		private const uint GENERIC_READ			= 0x80000000;
		private const uint GENERIC_WRITE		= 0x40000000;

		private const int ONE_K = 1024;
		private const int ONE_M = 1024 * 1024;

		// Variables
		private DCB _dcb;
		/// <summary>
		/// Shared by the queue-size properties and ReadBinary(). Each ClearCommError call refreshes
		/// it.
		/// </summary>
		private COMMTIMEOUTS _commtimeouts;
		private COMSTAT _comstat;
		private int _portNumber;
		private IntPtr _handle;
		private int _readBufferSize;
		private int _writeBufferSize;
		private int _timeOut;
		private bool _dtrState;
		private bool _rtsState;

		// Structure
		[StructLayout(LayoutKind.Sequential)]
		private struct DCB
		{
			/// <summary>
			/// Field order and sizes must match the native DCB, because the struct is passed by ref
			/// to SetCommState. The char fields marshal as single bytes under the default Ansi
			/// character set.
			/// </summary>
			public Int32 DCBlength;
			public Int32 BaudRate;
			/// <summary>
			/// Packs fBinary, fParity and the flow-control flags. Bits 4-5 (DTR control) and 12-13
			/// (RTS control) are two-bit fields.
			/// </summary>
			public Int32 fBitFields;
			public Int16 wReserved;
			public Int16 XonLim;
			public Int16 XoffLim;
			public byte ByteSize;
			public byte Parity;
			public byte StopBits;
			public char XonChar;
			public char XoffChar;
			public char ErrorChar;
			public char EofChar;
			public char EvtChar;
			public Int16 wReserved1;
		}
		
		/// <summary>
		/// Each value is half of the bit it selects, because set_DCB_fBitFields doubles it. fBinary
		/// (0) is mapped to bit 0. Example: fRtsControl 0x0800 selects bit 0x1000.
		/// </summary>
		private enum DCB_fBitFields
		{
			fBinary				= 0x0000,
			fParity				= 0x0001,
			fOutxCtsFlow		= 0x0002,
			fOutxDsrFlow		= 0x0004,
			fDtrControl			= 0x0008,
			fDsrSensitivity		= 0x0002 * 16,
			fTXContinueOnXoff	= 0x0001 * 64,
			fOutX				= 0x0002 * 64,
			fInX				= 0x0001 * 256,
			fErrorChar			= 0x0002 * 256,
			fNull				= 0x0001 * 1024,
			fRtsControl			= 0x0002 * 1024,
			fAbortOnError		= 0x0002 * 4096,
		}

		[StructLayout(LayoutKind.Sequential)]
		private struct COMSTAT
		{
			/// <summary>
			/// The hold flags, followed by the byte counts waiting in the input and output queues.
			/// </summary>
			public Int32 fBitFields;
			public Int32 cbInQue;
			public Int32 cbOutQue;
		}

		[StructLayout(LayoutKind.Sequential)]
		private struct COMMTIMEOUTS
		{
			/// <summary>
			/// All values are in milliseconds. OpenPort fills all five from TimeOut.
			/// </summary>
			public Int32 ReadIntervalTimeout;
			public Int32 ReadTotalTimeoutMultiplier;
			public Int32 ReadTotalTimeoutConstant;
			public Int32 WriteTotalTimeoutMultiplier;
			public Int32 WriteTotalTimeoutConstant;
		}

		// API
		//
		[DllImport("kernel32.dll", EntryPoint = "CreateFile", CharSet = CharSet.Ansi)]
		private static extern IntPtr apiCreateFile(
			string lpFileName,             // LPCTSTR lpFileName
			uint dwDesiredAccess,      // DWORD dwDesiredAccess
			int dwShareMode,               // DWORD dwShareMode
			int lpSecurityAttributes,      // LPSECURITY_ATTRIBUTES lpSecurityAttributes
			int dwCreationDisposition,     // DWORD dwCreationDisposition
			int dwFlagsAndAttributes,      // DWORD dwFlagsAndAttributes
			IntPtr hTemplateFile           // HANDLE hTemplateFile
			);

		[DllImport("kernel32.dll", EntryPoint = "CloseHandle")]
		private static extern int apiCloseHandle(
			IntPtr hObject);		// HANDLE hObject

		[DllImport("kernel32.dll", EntryPoint = "GetCommState")]
		private static extern int apiGetCommState(
			IntPtr hFile,		// HANDLE hFile
			ref DCB lpDCB);      // LPDCB lpDCB

		[DllImport("kernel32.dll", EntryPoint = "SetCommState")]
		private static extern int apiSetCommState(
			IntPtr hFile,		// HANDLE hFile
			ref DCB lpDCB);      // LPDCB lpDCB

		[DllImport("kernel32.dll", EntryPoint = "GetCommTimeouts")]
		private static extern int apiGetCommTimeouts(
			IntPtr hFile,					// HANDLE hFile
			ref COMMTIMEOUTS lpCommTimeouts);      // LPCOMMTIMEOUTS lpCommTimeouts

		[DllImport("kernel32.dll", EntryPoint = "SetCommTimeouts")]
		private static extern int apiSetCommTimeouts(
			IntPtr hFile,					// HANDLE hFile
			ref COMMTIMEOUTS lpCommTimeouts);      // LPCOMMTIMEOUTS lpCommTimeouts

		[DllImport("kernel32.dll", EntryPoint = "PurgeComm")]
		private static extern int apiPurgeComm(
			IntPtr  hFile,    // handle to communications resource
			int dwFlags       // action to perform
			);

		[DllImport("kernel32.dll", EntryPoint = "ClearCommError")]
		private static extern int apiClearCommError(
			IntPtr  hFile,    // handle to communications resource
			ref int lpErrors, // error flags
			ref COMSTAT lpStat    // address of status information
			);

		[DllImport("kernel32.dll", EntryPoint = "SetupComm")]
		private static extern int apiSetupComm(
			IntPtr  hFile,    // handle to communications resource
			int dwInQueue,    // size, in bytes, of the device's input buffer
			int dwOutQueue    // size, in bytes, of the device's output buffer
			);

		[DllImport("kernel32.dll", EntryPoint = "EscapeCommFunction")]
		private static extern int apiEscapeCommFunction(
			IntPtr  hFile,    // handle to communications resource
			int dwFunc        // extended function to perform
			);

		[DllImport("kernel32.dll", EntryPoint = "GetCommModemStatus")]
		private static extern int apiGetCommModemStatus(
			IntPtr  hFile,     // handle to communications resource
			ref int lpModemStat  // address of control-register values
			);

		/// <summary>
		/// The first array element is passed by ref so that the native call writes into the managed
		/// array. Passing lpOverlapped as 0 makes the read synchronous.
		/// </summary>
		[DllImport("kernel32.dll", EntryPoint = "ReadFile")]
		private static extern int apiReadFile(
			IntPtr  hFile,                // handle to file
			ref byte lpBuffer,                // data buffer
			int nNumberOfBytesToRead,     // number of bytes to read
			ref int lpNumberOfBytesRead,  // number of bytes read
			int lpOverlapped              // overlapped buffer
			);

		[DllImport("kernel32.dll", EntryPoint = "WriteFile")]
		private static extern int apiWriteFile(
			IntPtr  hFile,                 // handle to file
			byte[] lpBuffer,                 // data buffer
			int nNumberOfBytesToWrite,     // number of bytes to write
			ref int lpNumberOfBytesWritten,  // number of bytes written
			int lpOverlapped         // overlapped buffer
			);

		[DllImport("kernel32.dll", EntryPoint = "SetCommBreak")]
		private static extern int apiSetCommBreak(
			IntPtr hFile  // handle to communications device
			);

		[DllImport("kernel32.dll", EntryPoint = "ClearCommBreak")]
		private static extern int apiClearCommBreak(
			IntPtr hFile  // handle to communications device
			);
		#endregion

		#region constructor
		/// <summary>
		/// Construct this class
		/// </summary>
		public AwComm()
		{
			// Defaults are COM1, 9600 baud, 8 data bits, no parity, one stop bit, a 1000 ms
			// timeout and 102400-byte queues. Nothing touches the port until OpenPort.
			_portNumber = 1;
			_timeOut = 1000;

			_writeBufferSize = 100 * ONE_K;
			_readBufferSize = 100 * ONE_K;

			// DCBlength must hold the marshalled size. The DCB is never read back with
			// GetCommState, so every field not set here or by a property setter goes to the port
			// as zero.
			_dcb.DCBlength = Marshal.SizeOf(typeof(DCB));
			_dcb.BaudRate = 9600;

			// Sets bit 0 (fBinary). Puts 1 (enable) into both the DTR and RTS control fields,
			// which raises both lines once the port is open.
			set_DCB_fBitFields(DCB_fBitFields.fBinary, 1);
			set_DCB_fBitFields(DCB_fBitFields.fDtrControl, 1);
			set_DCB_fBitFields(DCB_fBitFields.fRtsControl, 1);

			_dcb.wReserved = 0;

			_dcb.XonLim = ONE_K;
			_dcb.XoffLim = ONE_K;

			_dcb.ByteSize = 8;
			_dcb.Parity = (byte)AwParity.None;
			_dcb.StopBits = (byte)AwStopBits.One;

			_dcb.XonChar = (char)0x11;		// C-q
			_dcb.XoffChar = (char)0x13;		// C-s
		}
		#endregion


		#region set/get the control parameters for serial port

		/// <summary>
		/// Get or Set a port number. (e.g. COM1, COM2, ...)
		/// </summary>
		public int PortNumber
		{
			get
			{
				return _portNumber;
			}
			set
			{
				_portNumber = value;
			}
		}

		/// <summary>
		/// Get or Set a comunication speed (BaudRate. e.g. 4800,9600, ...)
		/// </summary>
		public int BaudRate
		{
			// Setting this or any other line parameter only changes the cached DCB. The change
			// reaches the port at the next OpenPort, the only place SetCommState is called.
			get
			{
				return _dcb.BaudRate;
			}

			set
			{
				_dcb.BaudRate = value;
			}
		}

		/// <summary>
		/// Get or Set a write buffer size.
		/// </summary>
		public int WriteBufferSize
		{
			get
			{
				return _writeBufferSize;
			}
			set
			{
				_writeBufferSize = value;
			}
		}

		/// <summary>
		/// Get or Set a read buffer size.
		/// </summary>
		public int ReadBufferSize
		{
			get
			{
				return _readBufferSize;
			}
			set
			{
				_readBufferSize = value;
			}
		}

		/// <summary>
		/// Get the size of a data bytes remaind in write buffer.
		/// </summary>
		public int WriteBufferDataSize
		{
			// ClearCommError also clears the port's error state, so reading this property discards
			// any pending error. A result of -1 means the call failed, for example when no port is
			// open.
			get
			{
				int err = 0;

				if (0 == apiClearCommError(_handle, ref err, ref _comstat))
				{
					return -1;
				}

				return _comstat.cbOutQue;
			}
		}

		/// <summary>
		/// Get the size of a data bytes remaind in read buffer.
		/// </summary>
		public int ReadBufferDataSize
		{
			get
			{
				int err = 0;

				// Same rules as WriteBufferDataSize. The count is bytes received but not yet read.
				if (0 == apiClearCommError(_handle, ref err, ref _comstat))
				{
					return -1;
				}

				return _comstat.cbInQue;
			}
		}

		/// <summary>
		/// Get or Set a parity. 
		/// </summary>
		public AwParity Parity
		{
			get
			{
				return (AwParity)_dcb.Parity;
			}
			set
			{
				// Keeps the Parity byte and the fParity flag in step: None clears the flag and
				// every other value sets it.
				_dcb.Parity = (byte)value;
				if (AwParity.None == value)
				{
					set_DCB_fBitFields(DCB_fBitFields.fParity, 0);
				}
				else
				{
					set_DCB_fBitFields(DCB_fBitFields.fParity, 1);
				}
			}
		}

		/// <summary>
		/// Get or Set a data length. 
		/// </summary>
		public AwDataBits DataBits
		{
			get
			{
				return (AwDataBits)_dcb.ByteSize;
			}
			set
			{
				_dcb.ByteSize = (byte)value;
			}
		}

		/// <summary>
		/// Get or Set a stop bits. 
		/// </summary>
		public AwStopBits StopBits
		{
			get
			{
				return (AwStopBits)_dcb.StopBits;
			}
			set
			{
				_dcb.StopBits = (byte)value;
			}
		}

		/// <summary>
		/// Get or Set a Handshake. 
		/// </summary>
		public AwHandshake Handshake
		{
			get
			{
				AwHandshake value;
				// The checks run in this order, so a DCB with both XON/XOFF and a hardware flag
				// reports XOnXOff. 0x0300 tests fOutX/fInX (bits 8-9). 0x2000 tests the handshake
				// value of the RTS field, and 0x0020 that of the DTR field.
				int handshake = _dcb.fBitFields;

				// Xon/Xoff (fOutX, fInX)
				if (0 != (handshake & 0x0300))
				{
					value = AwHandshake.XOnXOff;
				}
				// RTS/CTS (RTS_CONTROL_HANDSHAKE)
				else if (0 != (handshake & 0x2000))
				{
					value = AwHandshake.RtsCts;
				}
				// DTR/DSR (DTR_CONTROL_HANDSHAKE)
				else if (0 != (handshake & 0x0020))
				{
					value = AwHandshake.DtrDsr;
				}
				// None
				else
				{
					value = AwHandshake.None;
				}

				return value;
			}

			set
			{
				//
				// Clear the handshake bits
				//
				_dcb.fBitFields &= 52355;
 
				//
				// Set value
				//
				switch(value)
				{
					// A value outside these four cases leaves every handshake bit cleared, so both
					// control fields end up at 0.
					case (AwHandshake.None):
						// RTS_CONTROL_ENABLE, DTR_CONTROL_ENABLE
						_dcb.fBitFields |= 0x1010;
						break;

					case (AwHandshake.XOnXOff):		
						// RTS_CONTROL_ENABLE, fInX, fOutX, DTR_CONTROL_ENABLE
						_dcb.fBitFields |= 0x1310;
						break;

					case AwHandshake.RtsCts:	
						// RTS_CONTROL_HANDSHAKE, DTR_CONTROL_ENABLE, fOutxCtsFlow
						_dcb.fBitFields |= 0x2014;
						break;

					case AwHandshake.DtrDsr:
						// RTS_CONTROL_ENABLE, fDsrSensitivity, DTR_CONTROL_HANDSHAKE, fOutxDsrFlow
						_dcb.fBitFields |= 0x1068;
						break;
				}
			}
		}

		/// <summary>
		/// Get or Set a time out (milli second).
		/// </summary>
		public int TimeOut
		{
			get
			{
				return _timeOut;
			}
			set
			{
				_timeOut = value;
			}
		}

		#region Modem status
		
		/// <summary>
		/// Get CD(Carrier detect) signal status.
		/// </summary>
		public bool CD
		{
			get
			{
				int no = 0;
				// False is also returned when GetCommModemStatus fails, so false cannot tell a low
				// line apart from an error. RLSD is the carrier-detect line.
				if (0 != apiGetCommModemStatus(_handle, ref no))
				{
					if ( 0 != (no & MS_RLSD_ON) )
					{	
						return true;
					}
					else
					{
						return false;
					}
				}
				else
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Get a state of a data send request .
		/// </summary>
		public bool Dtr
		{
			get
			{
				// Returns the last value EscapeCommFunction accepted, not a reading of the line.
				// It starts as false.
				return _dtrState;
			}
			set
			{
				int dtr;

				if (true == value)
				{
					dtr = SETDTR;
				}
				else
				{
					dtr = CLRDTR;
				}

				// The cached state changes only when the call succeeds, so a failed set keeps the
				// previous value.
				if (0 != apiEscapeCommFunction(_handle, dtr))
				{
					if ( SETDTR == dtr )
					{	
						_dtrState = true;
					}
					else
					{
						_dtrState = false;
					}
				}
			}
		}

		/// <summary>
		/// Get DSR(Data Set Request) signal status.
		/// </summary>
		public bool Dsr
		{
			get
			{
				int no = 0;
				if (0 != apiGetCommModemStatus(_handle, ref no) )
				{
					if ( 0 != (no & MS_DSR_ON) )
					{	
						return true;
					}
					else
					{
						return false;
					}
				}
				else
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Get a state of a send request .
		/// </summary>
		public bool Rts
		{
			get
			{
				// As with Dtr, this is a cached value rather than a line reading.
				return _rtsState;
			}
			set
			{
				int rts;

				if (true == value)
				{
					rts = SETRTS;
				}
				else
				{
					rts = CLRRTS;
				}

				if (0 != apiEscapeCommFunction(_handle, rts))
				{
					if( SETRTS == rts )
					{	
						_rtsState = true;
					}
					else
					{
						_rtsState = false;
					}
				}
			}
		}

		/// <summary>
		/// Get CTS(Clear to Send) signal state.
		/// </summary>
		public bool Cts
		{
			get
			{
				int no = 0;
				if (0 != apiGetCommModemStatus(_handle, ref no))
				{
					if ( 0 != (no & MS_CTS_ON) )
					{	
						return true;
					}
					else
					{
						return false;
					}
				}
				else
				{
					return false;
				}
			}
		}
		
		/// <summary>
		/// Get RI(Ring Indicator) signal state.
		/// </summary>
		public bool RI
		{
			get
			{
				int no = 0;
				if (0 != apiGetCommModemStatus(_handle, ref no))
				{
					if ( 0 != (no & MS_RING_ON) )
					{	
						return true;
					}
					else
					{
						return false;
					}
				}
				else
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Set a line break.
		/// </summary>
		public bool Break
		{
			set
			{
				if (true == value)
				{
					// The line stays in the break state until this is set to false.
					apiSetCommBreak(_handle);
				}
				else
				{
					apiClearCommBreak(_handle);
				}
			}
		}
		#endregion
		#endregion

		#region control method
		/// <summary>
		/// Open serial port and initialize a control parameter.
		/// </summary>
		/// <returns>True... Success,False ... Failure</returns>
		public bool OpenPort()
		{
			string portName;

			// Port numbers become names such as \\.\COM12. The device-namespace prefix lets
			// numbers above 9 open as well. Port 0 or below fails before any call is made.
			if (_portNumber <= 0)
			{
				return false;
			}

			//
			// open serial port
			//
			portName = "\\\\.\\COM" + _portNumber.ToString();

			// Share mode 0 gives exclusive access, so opening a port held by another program
			// fails. OPEN_EXISTING is required for comm devices. A port this object still holds is
			// closed first, so its handle is not lost.
			ClosePort();
			_handle = apiCreateFile(portName, (GENERIC_READ + GENERIC_WRITE), 0, 0, OPEN_EXISTING, 0, IntPtr.Zero);

			// -1 is INVALID_HANDLE_VALUE.
			if (_handle.ToInt32() != -1)
			{
				int[] resultArray = new int[4];

				// All four setup calls run even if an earlier one fails. Any zero result closes
				// the handle and makes OpenPort return false.
				resultArray[0] = apiSetCommState(_handle, ref _dcb);						// initialize port
				resultArray[1] = apiSetupComm(_handle, _readBufferSize, _writeBufferSize);	// buffer size
				resultArray[2] = apiPurgeComm(_handle, PURGE_TXCLEAR + PURGE_RXCLEAR + PURGE_TXABORT + PURGE_RXABORT );
					
				// set max time out
				_commtimeouts.ReadIntervalTimeout = _timeOut;
				// A read waits up to TimeOut between bytes, and up to 10 ms per byte plus TimeOut
				// in total. With 1000 ms, a 50-byte read may take 10*50+1000 = 1500 ms. Writes use
				// the same total formula.
				_commtimeouts.ReadTotalTimeoutMultiplier = 10;
				_commtimeouts.ReadTotalTimeoutConstant = _timeOut;
				_commtimeouts.WriteTotalTimeoutMultiplier = 10;
				_commtimeouts.WriteTotalTimeoutConstant = _timeOut;
					
				resultArray[3] = apiSetCommTimeouts(_handle,ref _commtimeouts);

				for (int i = 0; i <= 3; i++)
				{
					if (resultArray[i] == 0)
					{
						ClosePort();
						return false;
					}
				}

				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Open serial port and initialize a control parameter.
		/// </summary>
		/// <returns>True... Success,False ... Failure</returns>
		public bool OpenPort(byte portNumber)
		{
			// The number is stored even if opening fails. The byte parameter limits this overload
			// to COM1-COM255, and 0 fails.
			this._portNumber = portNumber;

			return OpenPort();
		}
		
		/// <summary>
		/// Close serial port.
		/// </summary>
		/// <returns>True... Success,False ... Failure</returns>
		public bool ClosePort()
		{
			int res=0;

			// Also called by OpenPort after a failed setup step. The handle is dropped after
			// closing, so a second call cannot close a handle that was since reused.
			res = apiCloseHandle(_handle);
			_handle = IntPtr.Zero;
			if (res != 0)
			{		
				return true;
			}
			else
			{
				return false;
			}
		}
		#endregion

		#region data control method

		/// <summary>
		/// Send a data.
		/// </summary>
		/// <param name="srcData">a send data</param>
		/// <returns>True... Success,False ... Failure</returns>
		public bool WriteBinary(byte[] srcData)
		{
			// A null array throws here. Success requires every byte to be written within the write
			// timeout. A partial write returns false, although some bytes may already be on the
			// line. An empty array returns true when WriteFile succeeds.
			int srcLength = srcData.Length;
			int dstLength = 0;
			int res = 0;

			res = apiWriteFile(_handle, srcData, srcLength, ref dstLength, 0);

			// note successfully written all the data to the file
			if( res != 0 && srcLength == dstLength)
			{	
				return true;
			}
			else
			{
				return false;
			}
		}
		
		/// <summary>
		/// Send a data.
		/// </summary>
		/// <param name="srcData">a send data</param>
		/// <returns>True... Success,False ... Failure</returns>
		public bool WriteText(string srcData)
		{
			// Encoding.ASCII replaces characters above 0x7F with '?', so only 7-bit text is sent
			// unchanged.
			byte[] t = Encoding.ASCII.GetBytes(srcData);			// Convert from string to byte[]

			return WriteBinary(t);						// write the data
		}

		/// <summary>
		/// Receive a data (buffer data size of read buffer).
		/// </summary>
		/// <returns>A array of binary data received. .If a receive data is to none, a return value is null.</returns>
		public byte[] ReadBinary()
		{
			int err = 0;

			// Reads exactly what is queued now. An empty queue returns null through the readLength
			// check, the same result as a failure.
			if (0 == apiClearCommError(_handle, ref err, ref _comstat))
			{
				return null;
			}

			return ReadBinary(_comstat.cbInQue);
		}

		/// <summary>
		/// Receive a data (buffer a specific data size).
		/// </summary>
		/// <param name="readLength">A read buffer size.</param>
		/// <returns>A array of binary data received.If a receive data is to none, a return value is null.</returns>
		public byte[] ReadBinary(int readLength)
		{
			int readCount = 0;

			// This check must come before the allocation, because dstData[0] below would throw on
			// an empty array.
			if (readLength <= 0)
			{
				return null;
			}
			
			byte[] dstData = new byte[readLength];

			int res = apiReadFile(_handle, ref dstData[0], readLength, ref readCount, 0);

			// If fewer bytes arrive before the timeout, the bytes already read are discarded and
			// null is returned.
			if( res != 0 && readLength == readCount)
			{
				return dstData;

			}
			else
			{
				return null;
			}
		}
		
		/// <summary>
		/// Receive a data (buffer data size of read buffer).
		/// </summary>
		/// <returns>A string data received. If a receive data is to none, a return value is null.</returns>
		public string ReadText()
		{
			byte[] t = ReadBinary();

			if (t != null)
			{
				// Encoding.ASCII turns bytes above 0x7F into '?', so 8-bit codes need ReadBinary
				// instead.
				return Encoding.ASCII.GetString(t);	// Convert from byte[] to string
			}
			else
			{
				return null;
			}
		}

		/// <summary>
		/// Receive a data (buffer a specific data size).
		/// </summary>
		/// <param name="readLength">A read buffer size.</param>
		/// <returns>A string data received. If a receive data is to none, a return value is null.</returns>
		public string ReadText(int readLength)
		{
			byte[] t = ReadBinary(readLength);

			if (t != null)
			{
				return Encoding.ASCII.GetString(t);	// Convert from byte[] to string
			}
			else
			{
				return null;
			}
		}

		/// <summary>
		/// Clear the write buffer of the serial port.
		/// </summary>
		/// <returns>True... Success,False ... Failure</returns>
		public bool ClearWriteBuffer()
		{
			// Discards queued output without aborting a write in progress, since PURGE_TXABORT is
			// not passed.
			int res = apiPurgeComm(_handle, PURGE_TXCLEAR );

			if (0 != res)
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Clear the read buffer of the serial port.
		/// </summary>
		/// <returns>True... Success,False ... Failure</returns>
		public bool ClearReadBuffer()
		{
			// Discards queued input without aborting a read in progress.
			int res = apiPurgeComm(_handle, PURGE_RXCLEAR );

			if (0 != res)
			{
				return true;
			}
			else
			{
				return false;
			}
		}
		#endregion

		#region private method
		/// <summary>
		/// Set a DCB.fBitFields's value. 
		/// </summary>
		/// <param name="f">A bit mask by DCB_fBitFields enum.</param>
		/// <param name="value">A new value of selected bits.</param>
		private void set_DCB_fBitFields(DCB_fBitFields f, int value)
		{
			// Example: fDtrControl (8) gives mask 16 and mask2bits 48, covering bits 4-5. A value
			// of 2 then writes 32 into that field.
			int mask = ((int)f) * 2;
			if(0 == mask)
			{
				mask = 1;
			}
			int mask2bits = mask + (mask * 2);

			switch(f)
			{
					// it is two bit. (DtrControl and RtsControl)
				case DCB_fBitFields.fDtrControl:
				case DCB_fBitFields.fRtsControl:
					// Two-bit fields are cleared first, so a value of 0, or any value outside 1-3,
					// leaves the field at 0.
					_dcb.fBitFields &= (~mask2bits);
					
					switch(value)
					{
						case 1:
							_dcb.fBitFields |= mask;
							break;
						case 2:
							_dcb.fBitFields |= (mask * 2);
							break;
						case 3:
							_dcb.fBitFields |= mask2bits;
							break;
					}
					break;

					// one bit
				default:
					// For one-bit fields, any nonzero value sets the bit.
					if (0 == value)
					{
						_dcb.fBitFields &= ~mask;
					}
					else
					{
						_dcb.fBitFields |= mask;
					}
					break;
			}
		}
		#endregion
	}

	/// <summary>
	/// Handshake.
	/// </summary>
	public enum AwHandshake
	{
		/// <summary>
		/// The Handshake property maps these values to DCB bits. They are never written to the DCB
		/// as numbers.
		/// </summary>
		None = 0,
		XOnXOff = 1,
		RtsCts = 2,
		DtrDsr = 3
	}

	/// <summary>
	/// Parity Type.
	/// </summary>
	public enum AwParity
	{
		/// <summary>
		/// Cast straight into DCB.Parity, so these must stay the native codes, 0 (none) to 4
		/// (space).
		/// </summary>
		None =	0,
		Odd  =	1,
		Even =	2,
		Mark =	3,
		Space = 4
	}

	/// <summary>
	/// Stop Bits Length.
	/// </summary>
	public enum AwStopBits
	{
		/// <summary>
		/// Cast straight into DCB.StopBits, where 0 means one stop bit, 1 means one and a half, and
		/// 2 means two.
		/// </summary>
		One = 0,
		OnePointFive = 1,
		Two = 2
	}

	/// <summary>
	/// Data Bits Length.
	/// </summary>
	public enum AwDataBits
	{
		/// <summary>
		/// Each value is the bit count itself and is stored directly in DCB.ByteSize.
		/// </summary>
		Four	=	4,
		Five	=	5, 
		Six		=	6,
		Seven	=	7, 
		Eight	=	8	
	}
}
