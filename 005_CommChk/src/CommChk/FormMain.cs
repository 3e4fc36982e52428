/*
 * Runs a serial-port test window: the user picks port settings, edits send data as hexadecimal,
 * decimal or text, sends it, and watches received bytes appear in a chosen format. Connecting
 * opens the port through _comm and runs beginCommLoop, either on a worker thread or inline on the
 * UI thread pumped by Application.DoEvents. Each pass of the loop sends any queued data, reads new
 * bytes into the receive view and _sbBuff_R, sends the next continuous-send byte when it is due,
 * and refreshes the CTS/DSR and byte-count labels. convertToBinary and convertToText keep each
 * text box and its byte array in step, using lookup tables that setupDataForConvert fills at load.
 * Combo selections are restored from and saved to an INI store as indices, and the Help menu can
 * download a small INI file to compare the product version.
 */
extern alias Dialogs;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Windows.Forms;

using Telsano.Comm;
using Telsano.ExEncoding;
using Telsano.IO;
using Telsano.Setting;


namespace CommChk
{
	public partial class FormMain : Form
	{
		#region 宣言

		private const Int32 ONE_K =       1024;
		private const Int32 ONE_M = 1048576;

		/// <summary>
		/// Bytes per display line: 16 hexadecimal cells of 3 characters, or 12 decimal cells of 4,
		/// each make 48 characters, the width convertToText wraps at.
		/// </summary>
		private const Int32 LINE_BYTES_HEX     = 16;
		private const Int32 LINE_BYTES_DECIMAL = 12;

		/// <summary>
		/// Used both as the highest COM number probed and as the size of the per-byte lookup
		/// tables, which need one entry for each of the 256 byte values.
		/// </summary>
		private const Int32 PORT_NUM_MAX = 256;

		/// <summary>
		/// Set only while the loop runs on a worker thread (Thread ON); null when disconnected or
		/// when the loop runs inline, which FormMain_FormClosing uses to tell the two modes apart.
		/// </summary>
		private Thread _threadBCL;

		/// <summary>
		/// Key names for the INI store; every setting, including the accepted key, is read and
		/// written under the User section.
		/// </summary>
		private struct ini
		{
			public const String User = "User";
			public const String LicenseKey = "LicenseKey";
			public const String Port = "Port";
			public const String BaudRate = "BaudRate";
			public const String DataBits = "DataBits";
			public const String Parity = "Parity";
			public const String StopBits = "StopBits";
			public const String Handshaking = "Handshaking";
			public const String TimeOut = "TimeOut";
			public const String Thread = "Thread";
			public const String Delimiter = "Delimiter";
			public const String ModeW = "ModeW";
			public const String ModeR = "ModeR";
			public const String Min = "Min";
			public const String Max = "Max";
			public const String Condition = "Condition";
		}

		/// <summary>
		/// Lets the _OnThread helpers re-invoke themselves on the UI thread through Control.Invoke.
		/// </summary>
		private delegate void Delegate_SetControlText(Control target, String text);
		private delegate void Delegate_AppendText(TextBox target, String text);

		#endregion


		#region オブジェクト・変数・構造体

		private AwComm _comm = new AwComm();
		private AwIni _ini = new AwIni();
		private AwCodeConvert _codeConvert = new AwCodeConvert();

		/// <summary>
		/// Full received text in the current receive mode, built up even while auto update is off,
		/// so Update or turning auto update on can show everything received.
		/// </summary>
		private StringBuilder _sbBuff_R = new StringBuilder();

		/// <summary>
		/// The display character that stands for byte 0 and for bytes 0x80 to 0xFF in text modes;
		/// convertToBinary turns it back into 0.
		/// </summary>
		private String _charNull;
		private Boolean _connected;

		/// <summary>
		/// Bytes behind the send text box; Send queues these, and they are rebuilt from the text on
		/// Format, on leaving the box and on load.
		/// </summary>
		private Byte[] _bytesMain_W;
		/// <summary>
		/// Bytes behind the receive text box; the comm loop appends only text to _sbBuff_R, so this
		/// array is rebuilt from the text by Format or on leaving the box.
		/// </summary>
		private Byte[] _bytesMain_R;

		/// <summary>
		/// Mode indices follow the combo order: 0 hex, 1 decimal, 2 ASCII, 3 ISO, 4 EIA.
		/// </summary>
		private Int32 _mode_W;
		private Int32 _mode_R;

		private Int32 _bytesLen_W;
		private Int32 _bytesLen_R;

		/// <summary>
		/// Per-byte display strings indexed by byte value, filled once by setupDataForConvert.
		/// </summary>
		private String[] _hex =     new String[PORT_NUM_MAX];
		private String[] _decimal = new String[PORT_NUM_MAX];
		private String[] _ascii =   new String[PORT_NUM_MAX];

		/// <summary>
		/// Text captured when a box gets focus, compared on leave to decide whether to parse it
		/// again.
		/// </summary>
		private String _compareText_W;
		private String _compareText_R;

		/// <summary>
		/// Marks text that has not yet been parsed into bytes; the mode combo's Enter handler
		/// parses it before the mode changes.
		/// </summary>
		private Boolean _textChanged_W;
		private Boolean _textChanged_R;

		private Byte[] _bytesWaiting_W;
		// The comm loop's take of _bytesWaiting_W and the Send button's append run under this.
		private readonly Object _lockWaiting_W = new Object();

		/// <summary>
		/// Copy of the auto-update check state that the comm loop reads, so the loop never touches
		/// the control itself.
		/// </summary>
		private Boolean _autoUpdateEnabled_R;

		/// <summary>
		/// Continuous-send state shared with the comm loop: whether it is on, the condition index,
		/// the value range, the next value, the start time in ticks and the number of bytes sent
		/// since start.
		/// </summary>
		private Boolean _enabled_LW;
		private Int32 _conditionIndex_LW;
		private Byte _minValue_LW;
		/// <summary>
		/// Starts at 0xFF to match comboMax's default; checkContinuous_CheckedChanged sets the real
		/// range before sending starts.
		/// </summary>
		private Byte _maxValue_LW = 0xFF;
		private Byte _currentValue_LW;
		private Int64 _startTicks_LW;
		private Int32 _wroteCount_LW;

		/// <summary>
		/// When true, FormMain_FormClosing skips the confirmation prompt; it is set by the license
		/// Cancel and by a close requested while the inline loop runs.
		/// </summary>
		private Boolean _immediateCloseRequested;

		/// <summary>
		/// Regular and bold fonts for the toggle buttons, which show bold while pressed; built in
		/// FormMain_Load from the form font.
		/// </summary>
		private Font _fontRegular;
		private Font _fontBold;

		#endregion


		#region コンストラクタ

		public FormMain()
		{
			InitializeComponent();
			// The About box shows the edition from the Dialogs library's own AppValue.
			Dialogs::CommChk.AppValue.EditionName = AppValue.EditionName;
		}

		#endregion


		#region プライベートメソッド

		// 制御情報の初期化
		private void setupControls()
		{
			String altText;

			// Each COM number from 1 to 256 is tried by opening and closing it, and only ports
			// that open are listed, so a port held by another program does not appear; index 0
			// "----" means no port and keeps Connect disabled.
			comboPort.Items.Clear();

			comboPort.Items.Add("----");

			for (Int32 port = 1; port <= PORT_NUM_MAX; port++)
			{
				_comm.PortNumber = port;

				if (_comm.OpenPort())
				{
					comboPort.Items.Add("COM" + port);
					_comm.ClosePort();
				}
			}

			comboPort.SelectedIndex = 0;

			comboBaudRate.Items.Add( "75");
			comboBaudRate.Items.Add("110");
			comboBaudRate.Items.Add("150");
			comboBaudRate.Items.Add("300");
			comboBaudRate.Items.Add("600");
			comboBaudRate.Items.Add("1200");
			comboBaudRate.Items.Add("1800");
			comboBaudRate.Items.Add("2400");
			comboBaudRate.Items.Add("4800");
			comboBaudRate.Items.Add("7200");
			comboBaudRate.Items.Add("9600");
			comboBaudRate.Items.Add("14400");
			comboBaudRate.Items.Add("19200");
			comboBaudRate.Items.Add("38400");
			comboBaudRate.Items.Add("56000");
			comboBaudRate.Items.Add("57600");
			comboBaudRate.Items.Add("115200");
			comboBaudRate.Items.Add("128000");
			comboBaudRate.Items.Add("256000");

			// Index 10 is "9600", matching the default FormMain_Load restores when no value is
			// saved.
			comboBaudRate.SelectedIndex = 10;

			comboDataBits.Items.Add("4");
			comboDataBits.Items.Add("5");
			comboDataBits.Items.Add("6");
			comboDataBits.Items.Add("7");
			comboDataBits.Items.Add("8");

			// Index 4 is "8"; checkConnect parses the item text, not the index, for data bits.
			comboDataBits.SelectedIndex = 4;

			// Parity, stop bits and handshake are passed to _comm as their index cast to the
			// library enums, so these lists must stay in the enums' order.
			comboParity.Items.Add("None");
			comboParity.Items.Add("Odd");
			comboParity.Items.Add("Even");
			comboParity.Items.Add("Mark");
			comboParity.Items.Add("Space");

			comboParity.SelectedIndex = 0;

			comboStopBits.Items.Add("1");
			comboStopBits.Items.Add("1.5");
			comboStopBits.Items.Add("2");

			comboStopBits.SelectedIndex = 0;

			comboHandShake.Items.Add("None");
			comboHandShake.Items.Add("Xon/Xoff");
			comboHandShake.Items.Add("RTS/CTS");
			comboHandShake.Items.Add("DTR/DSR");


			comboHandShake.SelectedIndex = 0;
			
			comboTimeOut.Items.Add( "100");
			comboTimeOut.Items.Add( "200");
			comboTimeOut.Items.Add( "500");
			comboTimeOut.Items.Add("1000");
			comboTimeOut.Items.Add("2000");
			comboTimeOut.Items.Add("5000");
			comboTimeOut.Items.Add("10000");

			comboTimeOut.SelectedIndex = 3;

			comboThread.Items.Add("OFF");
			comboThread.Items.Add("ON");
			
			comboThread.SelectedIndex = 0;

			comboDelimiter.Items.Add("None");
			comboDelimiter.Items.Add("CR");
			comboDelimiter.Items.Add("LF");
			comboDelimiter.Items.Add("CRLF");

			comboDelimiter.SelectedIndex = 0;

			comboModeW.Items.Add("Binary (Hexadecimal)");
			comboModeW.Items.Add("Binary (Decimal)");
			comboModeW.Items.Add("Text (ASCII)");
			// The ISO and EIA modes exist only in this edition, so a saved mode index of 3 or 4 is
			// out of range in other editions and ends the settings restore at that point.
			if (AppValue.EditionName == "Professional Edition")
			{
				comboModeW.Items.Add("Text (ISO)");
				comboModeW.Items.Add("Text (EIA)");
			}

			comboModeW.SelectedIndex = 0;

			comboModeR.Items.Add("Binary (Hexadecimal)");
			comboModeR.Items.Add("Binary (Decimal)");
			comboModeR.Items.Add("Text (ASCII)");
			if (AppValue.EditionName == "Professional Edition")
			{
				comboModeR.Items.Add("Text (ISO)");
				comboModeR.Items.Add("Text (EIA)");
			}

			comboModeR.SelectedIndex = 0;

			// An item's index equals its byte value, for example index 65 reads "0x41 (065)", so
			// checkContinuous casts SelectedIndex straight to Byte.
			for (Int32 value = 0; value < PORT_NUM_MAX; value++)
			{
				altText = "0x" + value.ToString("X2") + " (" + value.ToString("000") + ")";

				comboMin.Items.Add(altText);
				comboMax.Items.Add(altText);
			}

			comboMin.SelectedIndex =   0;
			comboMax.SelectedIndex = 255;

			comboCondition.Items.Add("None");
			comboCondition.Items.Add("CTS-OFF");
			comboCondition.Items.Add("CTS- ON");
			comboCondition.Items.Add("DSR-OFF");
			comboCondition.Items.Add("DSR- ON");

			comboCondition.SelectedIndex = 0;


			// A fixed-width font keeps the hex and decimal cells in aligned columns.
			Font dataFont = new Font("Courier New", 9);

			this.textDataW.Font = dataFont;
			this.textDataR.Font = dataFont;
		}

		// 通信ループの開始
		private void beginCommLoop()
		{
			// One-byte buffer reused for each continuous-send write.
			Byte[] buff_RW = new Byte[1];

			Byte[] bytes;

			// Ticks are 100 ns, so 10,000,000 per second; dividing by the baud rate and
			// multiplying by 10 gives the time of about 10 bits per byte. At 9600 baud, 10000000 /
			// 9600 = 1041 by integer division, times 10 = 10410 ticks, about 1.04 ms per byte.
			Int32 ticksPerByte = 10000000 / _comm.BaudRate * 10;

			while (_connected)
			{
				// In Thread OFF mode this pumps the UI so button clicks and the Connect toggle
				// that ends the loop still run; on a worker thread it has no queue to pump.
				Application.DoEvents();

				// 自動送信データがある場合は送信
				if (_bytesWaiting_W != null)
				{
					// A write queued by the Send button is taken here and the slot is cleared at
					// once, before the write, so a Send meanwhile (Thread ON) fills a new slot.
					// Sleep runs only on an idle pass, so back-to-back sends are not delayed.
					Byte[] waiting;
					lock (_lockWaiting_W)
					{
						waiting = _bytesWaiting_W;
						_bytesWaiting_W = null;
					}
					_comm.WriteBinary(waiting);
				}
				else
				{
					Thread.Sleep(1);
				}


				// 自動取込データがある場合は取込
				if (1 <= _comm.ReadBufferDataSize && _connected)
				{
					// Received bytes are shown in the receive mode read at each pass, appended to
					// the box only when auto update is on, but always kept in _sbBuff_R and the
					// byte count.
					bytes = _comm.ReadBinary();

					String text = convertToText(bytes, _mode_R, true);

					if (_autoUpdateEnabled_R)
					{
						appendText_OnThread(textDataR, text);
					}

					_sbBuff_R.Append(text);

					_textChanged_R = true;

					_bytesLen_R += getArrayLength(bytes);
				}


				// Recomputed each pass, so a condition change on CTS or DSR starts or pauses the
				// byte ramp at once.
				Boolean enabled = false;

				// 連続送信の有無
				if (_enabled_LW)
				{
					// Case numbers follow comboCondition's item order; index 0 "None" sends
					// unconditionally.
					switch (_conditionIndex_LW)
					{
						case 0:
							enabled = true;
							break;
						case 1:	// "CTS-OFF"
							if (_comm.Cts == false)
							{
								enabled = true;
							}
							break;
						case 2:	// "CTS- ON"
							if (_comm.Cts == true)
							{
								enabled = true;
							}
							break;
						case 3:	// "DSR-OFF"
							if (_comm.Dsr == false)
							{
								enabled = true;
							}
							break;
						case 4:	// "DSR- ON"
							if (_comm.Dsr == true)
							{
								enabled = true;
							}
							break;
					}
				}

				if (enabled)
				{
					// Byte n (counting from 0) is due once n x ticksPerByte + 1 ticks have passed
					// since start. At 9600 baud the fourth byte (_wroteCount_LW = 3) waits for
					// 31231 ticks, about 3.1 ms; at most one byte goes out per pass, so a late
					// loop catches up one byte per pass.
					if (((Int64)ticksPerByte * _wroteCount_LW + 1) <= DateTime.Now.Ticks - _startTicks_LW && _connected)
					{
						buff_RW[0] = _currentValue_LW;

						_comm.WriteBinary(buff_RW);
						_wroteCount_LW++;

						// The value ramps up and wraps: with min 0x10 and max 0x12 the bytes sent
						// are 10, 11, 12, 10, 11, and so on.
						if (_currentValue_LW < _maxValue_LW)
						{
							_currentValue_LW++;
						}
						else
						{
							_currentValue_LW = _minValue_LW;
						}
					}
				}

				// Refreshed every pass; from a worker thread these go through Invoke and wait for
				// the UI thread.
				setupCommStateMonitor();
				setupCounter();
			}
		}

		// バイナリに変換
		private Byte[] convertToBinary(String srcText, Int32 srcMode)
		{
			Byte[] destBytes = null;
			Byte[] alt;

			String[] temp = null;

			String data;

			Int32 dataCount;

			switch (srcMode)
			{
				// Hexadecimal tokens are separated by spaces or line breaks; repeated spaces are
				// collapsed so Split yields no empty tokens. A token that is not valid hex or is
				// above FF becomes 0, so "0A ZZ 1" gives 0A 00 01.
				case 0:		// バイナリ(Hex)
					srcText = srcText.Trim();

					if (srcText.Length == 0)
					{
						return null;
					}

					// Line breaks become spaces so the wrapped lines that convertToText writes
					// parse as one token list.
					srcText = srcText.Replace("\r\n", " ").Replace("\n", " ");

					while (0 < srcText.IndexOf("  "))
					{
						srcText = srcText.Replace("  ", " ");
					}

					srcText = srcText.Trim();

					temp = srcText.Split(' ');

					dataCount = getArrayLength(temp);

					destBytes = new Byte[dataCount];

					for (Int32 index2 = 0; index2 < dataCount; index2++)
					{
						try
						{
							destBytes[index2] = Convert.ToByte(temp[index2], 16);
						}
						catch
						{
							destBytes[index2] = 0;
						}
					}

					break;
				// Same as hexadecimal but base 10: "65 300 x" gives 65, 0, 0, since 300 does not
				// fit in a byte.
				case 1:		// バイナリ(Dec)
					srcText = srcText.Trim();

					if (srcText.Length == 0)
					{
						return null;
					}

					srcText = srcText.Replace("\r\n", " ").Replace("\n", " ");

					while (0 < srcText.IndexOf("  "))
					{
						srcText = srcText.Replace("  ", " ");
					}

					temp = srcText.Split(' ');

					dataCount = getArrayLength(temp);

					destBytes = new Byte[dataCount];
					
					for (Int32 index2 = 0; index2 < dataCount; index2++)
					{
						try
						{
							destBytes[index2] = Convert.ToByte(temp[index2], 10);
						}
						catch
						{
							destBytes[index2] = 0;
						}
					}

					break;
				case 2:		// テキスト(ASCII)
					if (srcText.Length == 0)
					{
						return null;
					}

					dataCount = srcText.Length;

					destBytes = new Byte[dataCount];

					for (Int32 index2 = 0; index2 < dataCount; index2++)
					{
						data = srcText.Substring(index2, 1);

						if (data == _charNull)
						{
							destBytes[index2] = 0;
						}
						else
						{
							alt = Encoding.ASCII.GetBytes(data);
							destBytes[index2] = alt[0];
						}
					}

					break;
				case 3:		// テキスト(ISO)
					if (srcText.Length == 0)
					{
						return null;
					}

					dataCount = srcText.Length;

					destBytes = new Byte[dataCount];

					for (Int32 index2 = 0; index2 < dataCount; index2++)
					{
						data = srcText.Substring(index2, 1);

						if (data == _charNull)
						{
							destBytes[index2] = 0;
						}
						else
						{
							alt = Encoding.ASCII.GetBytes(data);
							// The ISO and EIA modes convert the ASCII byte with _codeConvert, with
							// the same null and non-ASCII handling as the ASCII mode.
							destBytes[index2] = _codeConvert.ConvertToIso(alt[0], AwCodeType.Ascii);
						}
					}

					break;
				case 4:		// テキスト(EIA)
					if (srcText.Length == 0)
					{
						return null;
					}

					dataCount = srcText.Length;

					destBytes = new Byte[dataCount];

					for (Int32 index2 = 0; index2 < dataCount; index2++)
					{
						data = srcText.Substring(index2, 1);

						if (data == _charNull)
						{
							destBytes[index2] = 0;
						}
						else
						{
							alt = Encoding.ASCII.GetBytes(data);
							destBytes[index2] = _codeConvert.ConvertToEia(alt[0], AwCodeType.Ascii);
						}
					}

					break;
			}

			return destBytes;
		}

		// テキストに変換
		private String convertToText(Byte[] srcBytes, Int32 destMode, Boolean appendText)
		{
			// Null or empty input gives an empty string, which lets mode handlers run before any
			// data or tables exist.
			Int32 count = getArrayLength(srcBytes);

			if (count == 0)
			{
				return "";
			}


			StringBuilder sb = new StringBuilder();

			Byte[] alt = new Byte[1];

			Int32 charCount = 0;

			switch (destMode)
			{
				case 0:		// バイナリ(Hex)
					if (appendText)
					{
						// When appending to received text, the wrap counter resumes where the last
						// line ended: each full line is 48 characters plus "\r\n", 50 in all, so
						// the buffer length modulo 50 is the current column. For example, a buffer
						// of 62 characters gives 12, so 12 more hex cells fit before the break.
						charCount = _sbBuff_R.Length % 50;
					}

					for (Int32 index = 0; index < count; index++)
					{
						sb.Append(_hex[srcBytes[index]] + " ");

						charCount += 3;

						// A break follows every 16th hex cell (48 / 3) or 12th decimal cell (48 /
						// 4).
						if (48 <= charCount)
						{
							sb.Append("\r\n");
							charCount = 0;
						}
					}

					break;
				case 1:		// バイナリ(Dec)
					if (appendText)
					{
						charCount = _sbBuff_R.Length % 50;
					}

					for (Int32 index = 0; index < count; index++)
					{
						sb.Append(_decimal[srcBytes[index]] + " ");

						charCount += 4;

						if (48 <= charCount)
						{
							sb.Append("\r\n");
							charCount = 0;
						}
					}

					break;
				case 2:		// テキスト(ASCII)
					// Text modes do not wrap; control characters such as CR and LF come through as
					// themselves, so received lines break where the device sent line ends.
					for (Int32 index = 0; index < count; index++)
					{
						sb.Append(_ascii[srcBytes[index]]);
					}

					break;
				case 3:		// テキスト(ISO)
					for (Int32 index = 0; index < count; index++)
					{
						// ISO and EIA bytes are converted to ASCII first, then shown through the
						// same _ascii table.
						alt[0] = _codeConvert.ConvertToAscii(srcBytes[index], AwCodeType.Iso);
						sb.Append(_ascii[alt[0]]);
					}

					break;
				case 4:		// テキスト(EIA)
					for (Int32 index = 0; index < count; index++)
					{
						alt[0] = _codeConvert.ConvertToAscii(srcBytes[index], AwCodeType.Eia);
						sb.Append(_ascii[alt[0]]);
					}

					break;
			}

			return sb.ToString();
		}

		// バイナリ変換用表の作成
		private void setupDataForConvert()
		{
			Byte[] alt = new Byte[1];

			// Two-digit uppercase hex ("0A") and three-digit decimal ("010") keep every cell the
			// same width for the wrap arithmetic in convertToText.
			for (Int32 ix = 0; ix <= 0xFF; ix++)
			{
				alt[0] = (Byte)ix;
				_hex[ix] = alt[0].ToString("X2");
			}

			for (Int32 ix = 0; ix <= 0xFF; ix++)
			{
				alt[0] = (Byte)ix;
				_decimal[ix] = alt[0].ToString("D3");
			}

			// _charNull must already be set, which FormMain_Load does before calling this.
			_ascii[0x00] = _charNull;

			for (Int32 ix = 0x01; ix <= 0x7F; ix++)
			{
				alt[0] = (Byte)ix;
				_ascii[ix] = Encoding.ASCII.GetString(alt);
			}

			for (Int32 ix = 0x80; ix <= 0xFF; ix++)
			{
				_ascii[ix] = _charNull;
			}
		}

		// レベル状態の表示
		private void setupCommStateMonitor()
		{
			if (_comm == null)
			{
				return;
			}

			String newStateText;

			if (_comm.Cts)
			{
				newStateText = "CTS- ON";
			}
			else
			{
				newStateText = "CTS-OFF";
			}

			setControlText_OnThread(this.labelCts, newStateText);

			if (_comm.Dsr)
			{
				newStateText = "DSR- ON";
			}
			else
			{
				newStateText = "DSR-OFF";
			}

			setControlText_OnThread(this.labelDsr, newStateText);
		}

		// データサイズの表示
		private void setupCounter()
		{
			// Counts use thousands separators, for example 12345 shows as "12,345".
			setControlText_OnThread(labelBytesW, _bytesLen_W.ToString("#,##0"));
			setControlText_OnThread(labelBytesR, _bytesLen_R.ToString("#,##0"));
		}

		// 配列の要素数の変更
		private Byte[] getNewLengthArray(Byte[] targetArray, Int32 newLength)
		{
			// Copies into a new array of the asked length: a longer length pads with zero bytes, a
			// shorter one truncates. The source array is never changed.
			Byte[] newArray = new Byte[newLength];

			if (targetArray.Length <= newLength)
			{
				Array.Copy(targetArray, newArray, targetArray.Length);
			}
			else
			{
				Array.Copy(targetArray, newArray, newLength);
			}

			return newArray;
		}

		// 配列・長さ取得(byte[])
		private Int32 getArrayLength(Byte[] targetArray)
		{
			if (targetArray == null)
			{
				return 0;
			}
			else
			{
				return targetArray.Length;
			}
		}

		// 配列・長さ取得(String[])
		private Int32 getArrayLength(String[] targetArray)
		{
			if (targetArray == null)
			{
				return 0;
			}
			else
			{
				return targetArray.Length;
			}
		}

		// コントロールのテキストの設定 ※Threadからのプロパティ設定用
		private void setControlText_OnThread(Control target, String text)
		{
			// Invoke blocks the calling thread until the UI thread has run the update.
			if (target.InvokeRequired)
			{
				this.Invoke(new Delegate_SetControlText(setControlText_OnThread), target, text);
			}
			else
			{
				target.Text = text;
				// Update repaints at once, which keeps the labels current while the inline loop
				// runs.
				target.Update();
			}
		}

		// コントロールのテキストの追加 ※Threadからのプロパティ設定用
		private void appendText_OnThread(TextBox target, String text)
		{
			if (target.InvokeRequired)
			{
				this.Invoke(new Delegate_AppendText(appendText_OnThread), target, text);
			}
			else
			{
				target.AppendText(text);
			}
		}

		#endregion


		#region イベントハンドラ

		private void FormMain_Load(Object sender, EventArgs e)
		{
			// The fonts are built before setupControls because selecting combo items there and in
			// the restore can raise handlers.
			_fontRegular = new Font(this.Font.Name, this.Font.Size, FontStyle.Regular);
			 _fontBold   = new Font(this.Font.Name, this.Font.Size, FontStyle.Bold);

			_charNull = Convert.ToString('\u0080');	// ASCII : NULLだと、陰で文字列が省略される場合があることへの対処 ※本当はNULLにしたいが仕方なく

			// Combos are filled before the restore, because saved indices need the lists to exist.
			setupControls();

			try
			{
				// Saved values are combo indices, not values. If any entry is out of range or does
				// not parse, the catch ends the restore, and the remaining combos keep the
				// defaults set in setupControls. The port index depends on which ports were found
				// at startup, so it may point to a different COM port on a later run; one beyond
				// this start's list, such as a removed adapter, leaves "----" selected.
				Int32 portIndex =               Int32.Parse(_ini.GetValue(ini.User, ini.Port,        "0"));
				if (portIndex < comboPort.Items.Count) comboPort.SelectedIndex = portIndex;
				comboBaudRate.SelectedIndex =   Int32.Parse(_ini.GetValue(ini.User, ini.BaudRate,   "10"));
				comboDataBits.SelectedIndex =   Int32.Parse(_ini.GetValue(ini.User, ini.DataBits,    "4"));
				comboParity.SelectedIndex =     Int32.Parse(_ini.GetValue(ini.User, ini.Parity,      "0"));
				comboStopBits.SelectedIndex =   Int32.Parse(_ini.GetValue(ini.User, ini.StopBits,    "0"));
				comboHandShake.SelectedIndex =  Int32.Parse(_ini.GetValue(ini.User, ini.Handshaking, "0"));
				comboTimeOut.SelectedIndex =    Int32.Parse(_ini.GetValue(ini.User, ini.TimeOut,     "3"));
				comboThread.SelectedIndex =     Int32.Parse(_ini.GetValue(ini.User, ini.Thread,      "0"));
				comboDelimiter.SelectedIndex =  Int32.Parse(_ini.GetValue(ini.User, ini.Delimiter,   "0"));
				comboModeW.SelectedIndex =      Int32.Parse(_ini.GetValue(ini.User, ini.ModeW,       "0"));
				comboModeR.SelectedIndex =      Int32.Parse(_ini.GetValue(ini.User, ini.ModeR,       "0"));
				comboMin.SelectedIndex =        Int32.Parse(_ini.GetValue(ini.User, ini.Min,         "0"));
				comboMax.SelectedIndex =        Int32.Parse(_ini.GetValue(ini.User, ini.Max,       "255"));
				comboCondition.SelectedIndex =  Int32.Parse(_ini.GetValue(ini.User, ini.Condition,   "0"));
			}
			catch {}

			// Shows the CTS and DSR levels of a closed port before any connection.
			setupCommStateMonitor();

			// Built after the restore: the mode handlers that fire there see no bytes yet and
			// return before using the tables.
			setupDataForConvert();

			// ライセンスキーの確認
			String key = _ini.GetValue(ini.User, ini.LicenseKey, "");

			// The stored key is compared with the application's own key; a mismatch shows the
			// license dialog.
			if (key != AppValue.LicenseKey)
			{
				var dlg = new FormDlgLicense(AppValue.LicenseKey);
				var result = dlg.ShowDialog(this);

				switch (result)
				{
					// Yes stores the key so the dialog is not shown again; Cancel closes without
					// the exit prompt; any other result leaves nothing stored, so the dialog
					// returns on the next start.
					case DialogResult.Yes:
						_ini.WriteValue(ini.User, ini.LicenseKey, AppValue.LicenseKey);
						break;
					case DialogResult.Cancel:
						_immediateCloseRequested = true;
						this.Close();
						break;
				}
			}
		}

		private void FormMain_FormClosing(Object sender, FormClosingEventArgs e)
		{
			// The exit prompt is skipped when a close was already confirmed or requested
			// internally.
			if (!_immediateCloseRequested)
			{
				DialogResult result = MessageBox.Show("Do you permit of closing this software?    ", "Confirmation", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);

				if (result == DialogResult.Cancel)
				{
					e.Cancel = true;
					return;
				}
			}

			// Under Mono a close inside the Thread OFF loop's DoEvents loses its quit message and
			// the program never ends: the loop is stopped and Connect's handler closes again.
			if (_connected && _threadBCL == null)
			{
				_immediateCloseRequested = true;
				e.Cancel = true;
			}

			// Unchecking Connect runs checkConnect_CheckedChanged, which closes the port and stops
			// the worker thread if any; on the inline path it also ends beginCommLoop.
			this.checkConnect.Checked = false;

			// Settings are stored as combo indices, which FormMain_Load reads back; when an
			// inline-loop close is cancelled here, they are written again on the second close.
			_ini.WriteValue(ini.User, ini.Port,        comboPort.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.BaudRate,    comboBaudRate.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.DataBits,    comboDataBits.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Parity,      comboParity.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.StopBits,    comboStopBits.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Handshaking, comboHandShake.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.TimeOut,     comboTimeOut.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Thread,      comboThread.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Delimiter,   comboDelimiter.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.ModeW,       comboModeW.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.ModeR,       comboModeR.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Min,         comboMin.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Max,         comboMax.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Condition,   comboCondition.SelectedIndex.ToString());
		}

		#endregion


		#region メニューイベントハンドラ

		private void menuFileOpenW_Click(Object sender, EventArgs e)
		{
			String filter = "Binary files (*.bin)|*.bin|Data files (*.dat)|*.dat|Text files (*.txt)|*.txt|All files (*.*)|*.*";

			String fileName = AwFileDialog.GetOpenFileName("Load Send Data", "", filter);

			this.Update();

			if (fileName != "")
			{
				Cursor.Current = Cursors.WaitCursor;

				FileStream   fs;

				// A file that cannot be opened, for example because it is locked, shows a message.
				try
				{
					fs = new FileStream(fileName, FileMode.Open, FileAccess.Read);
				}
				catch
				{
					MessageBox.Show("Cannot load this file.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

					return;
				}

				BinaryReader br = new BinaryReader(fs);

				// The whole file is read into one array, and the send count becomes the file size.
				Byte[] bytes = new Byte[fs.Length];
				br.Read(bytes, 0, (Int32)fs.Length);

				br.Close();
				fs.Close();
				br = null;
				fs = null;

				GC.Collect();

				_bytesMain_W = bytes;
				_bytesLen_W = getArrayLength(bytes);

				textDataW.Clear();
				// The loaded bytes are shown in the current send mode, so a text file loaded in
				// hex mode displays its character codes.
				textDataW.Text = convertToText(_bytesMain_W, comboModeW.SelectedIndex, false);

				setupCounter();

				Cursor.Current = Cursors.Default;
			}
		}

		private void menuFileOpenR_Click(Object sender, EventArgs e)
		{
			String filter = "Binary files (*.bin)|*.bin|Data files (*.dat)|*.dat|Text files (*.txt)|*.txt|All files (*.*)|*.*";

			String fileName = AwFileDialog.GetOpenFileName("Load Receive Data", "", filter);

			this.Update();

			if (fileName != "")
			{
				Cursor.Current = Cursors.WaitCursor;

				FileStream   fs;

				// A file that cannot be opened, for example because it is locked, shows a message.
				try
				{
					fs = new FileStream(fileName, FileMode.Open, FileAccess.Read);
				}
				catch
				{
					MessageBox.Show("Cannot load this file.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

					return;
				}

				BinaryReader br = new BinaryReader(fs);

				Byte[] bytes = new Byte[fs.Length];
				br.Read(bytes, 0, (Int32)fs.Length);

				br.Close();
				fs.Close();
				br = null;
				fs = null;

				GC.Collect();

				// Loaded bytes replace the receive data, and _sbBuff_R is reset to the new text so
				// Update and later appends start from it.
				_bytesMain_R = bytes;
				_bytesLen_R = getArrayLength(bytes);

				textDataR.Clear();
				textDataR.Text = convertToText(_bytesMain_R, comboModeR.SelectedIndex, false);

				_sbBuff_R.Length = 0;
				_sbBuff_R.Append(textDataR.Text);

				setupCounter();

				Cursor.Current = Cursors.Default;
			}
		}

		private void menuFileSaveW_Click(Object sender, EventArgs e)
		{
			// Parses the current text box into _bytesMain_W first, so the file holds exactly what
			// the box shows.
			buttonFormatW_Click(null, null);


			String filter = "Binary files (*.bin)|*.bin|Data files (*.dat)|*.dat|Text files (*.txt)|*.txt|All files (*.*)|*.*";

			String fileName = AwFileDialog.GetSaveFileName("Save Send Data", "", "", filter);

			this.Update();

			if (fileName != "")
			{
				Cursor.Current = Cursors.WaitCursor;

				FileStream fs;

				// An existing file is overwritten with Create, and new files use CreateNew. A
				// failure, such as a read-only file or folder, shows a message instead of throwing.
				try
				{
					if (File.Exists(fileName))
					{
						fs = new FileStream(fileName, FileMode.Create, FileAccess.Write);
					}
					else
					{
						fs = new FileStream(fileName, FileMode.CreateNew, FileAccess.Write);
					}
				}
				catch
				{
					MessageBox.Show("Cannot save as this filename.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

					return;
				}

				BinaryWriter bw = new BinaryWriter(fs);

				// With no data the file is still created, empty.
				if (_bytesMain_W != null)
				{
					bw.Write(_bytesMain_W);
				}

				bw.Close();
				fs.Close();
				bw = null;
				fs = null;

				GC.Collect();

				Cursor.Current = Cursors.Default;

				MessageBox.Show("Saved send data.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		private void menuFileSaveR_Click(Object sender, EventArgs e)
		{
			// Rebuilds _bytesMain_R from the received text, since the comm loop never fills that
			// array; Save is disabled while connected.
			buttonFormatR_Click(null, null);


			String filter = "Binary files (*.bin)|*.bin|Data files (*.dat)|*.dat|Text files (*.txt)|*.txt|All files (*.*)|*.*";

			String fileName = AwFileDialog.GetSaveFileName("Save Receive Data", "", "", filter);

			this.Update();

			if (fileName != "")
			{
				Cursor.Current = Cursors.WaitCursor;

				FileStream fs;

				try
				{
					if (File.Exists(fileName))
					{
						fs = new FileStream(fileName, FileMode.Create, FileAccess.Write);
					}
					else
					{
						fs = new FileStream(fileName, FileMode.CreateNew, FileAccess.Write);
					}
				}
				catch
				{
					MessageBox.Show("Cannot save as this filename.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

					return;
				}

				BinaryWriter bw = new BinaryWriter(fs);

				if (_bytesMain_R != null)
				{
					bw.Write(_bytesMain_R);
				}

				bw.Close();
				fs.Close();
				bw = null;
				fs = null;

				GC.Collect();

				Cursor.Current = Cursors.Default;

				MessageBox.Show("Saved receive data.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		private void menuFileExit_Click(Object sender, EventArgs e)
		{
			this.Close();
		}
		
		private void menuHelpReadme_Click(Object sender, EventArgs e)
		{
			try
			{
				// Opens the readme beside the executable with its associated program; a missing
				// file shows a message.
				System.Diagnostics.Process.Start(Application.StartupPath + "\\Readme_En.txt");
			}
			catch
			{
				MessageBox.Show("Readme file is not found.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		private void menuHelpUpdateCheck_Click(Object sender, EventArgs e)
		{
			String message, url;

			// The file name comes from the application's update-check ID in lower case; it is
			// downloaded into the startup folder and deleted after use.
			String path = AppValue.UpdateCheckId.ToString().ToLower() + ".txt";
			String dest = Application.StartupPath + "\\" + path;

			url = @"http://www.vendor-site.example/en/update/" + path;

			Cursor.Current = Cursors.WaitCursor;

			// Clears any leftover copy before downloading; File.Delete does not throw when the
			// file is absent.
			File.Delete(dest);

			try
			{
				HttpWebRequest req = (HttpWebRequest)WebRequest.Create(url);
				HttpWebResponse res = (HttpWebResponse)req.GetResponse();
				Int32 alt = 0;

				// using closes the response and the file also when the download fails, so the
				// delete after the catch can remove it.
				using (Stream resSt = res.GetResponseStream())
				using (FileStream fs = new FileStream(dest, FileMode.Create, FileAccess.Write))
				{
					for (;;)
					{
						alt = resSt.ReadByte();

						if (alt < 0)
						{
							break;
						}

						fs.WriteByte(Convert.ToByte(alt));
					}
				}

				// The downloaded file is read as an INI file with Date, Version, URL and Message
				// keys in the Data section.
				AwIni updateIni = new AwIni(dest);

				String date =    updateIni.GetValue("Data", "Date",    "");
				String version = updateIni.GetValue("Data", "Version", "");
				String address = updateIni.GetValue("Data", "URL",     "");
				String info =    updateIni.GetValue("Data", "Message", "");

				Version currentVer  = new Version(Application.ProductVersion);
				// An empty or malformed Version value throws here and falls to the catch message.
				Version latestV  = new Version(version);

				Int32 compared = currentVer.CompareTo(latestV);

				// Equal or newer local versions count as latest.
				if (0 <= compared)
				{
					message = "This software is the latest.      ";
					MessageBox.Show(message, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
				else
				{
					message =  "The latest release was found.      \r\n\r\n";
					message += "Updated Date: " + date     + "\r\n";
					message += "Latest Version: " + latestV;

					if (info != "")
					{
						message += "\r\n\r\n";
						message +=  info;
					}

					if (address != "")
					{
						message += "\r\n\r\n";
						message += "Do you download?      ";

						DialogResult result = MessageBox.Show(message, "Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
						
						if (result == DialogResult.Yes)
						{
							Uri downloadUri;

							// Only an absolute http or https address is opened in the browser;
							// anything else is ignored.
							if (Uri.TryCreate(address, UriKind.Absolute, out downloadUri)
								&& (downloadUri.Scheme == Uri.UriSchemeHttp || downloadUri.Scheme == Uri.UriSchemeHttps))
							{
								try
								{
									System.Diagnostics.Process.Start(downloadUri.AbsoluteUri);
								}
								catch{}
							}
						}
					}
					else
					{
						MessageBox.Show(message, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					}
				}
			}
			catch
			{
				message =  "Can not confirm the latest release.      \r\n";

				MessageBox.Show(message, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}

			File.Delete(dest);

			Cursor.Current = Cursors.Default;
		}

		private void menuHelpWebsite_Click(Object sender, EventArgs e)
		{
			try
			{
				System.Diagnostics.Process.Start(@"http://www.vendor-site.example/en/");
			}
			catch{}
		}

		private void menuHelpAbout_Click(Object sender, EventArgs e)
		{
			var dlg = new FormDlgAbout();

			dlg.ShowDialog(this);
		}

		#endregion


		#region ボタンイベントハンドラ

		private void buttonFormatW_Click(Object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			// Text is parsed in the current mode and redrawn, so odd spacing is normalised, bad
			// tokens show as 00 and the caret returns to the top.
			_bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex);
			_bytesLen_W = getArrayLength(_bytesMain_W);

			textDataW.Clear();
			textDataW.Text = convertToText(_bytesMain_W, comboModeW.SelectedIndex, false);
			textDataW.SelectionStart = 0;
			textDataW.SelectionLength = 0;

			setupCounter();

			_textChanged_W = false;

			Cursor.Current = Cursors.Default;
		}

		private void buttonFormatR_Click(Object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			// Same as the send side, and _sbBuff_R is replaced by the redrawn text so Update shows
			// the formatted form.
			_bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex);
			_bytesLen_R = getArrayLength(_bytesMain_R);

			textDataR.Clear();
			textDataR.Text = convertToText(_bytesMain_R, comboModeR.SelectedIndex, false);
			textDataR.SelectionStart = 0;
			textDataR.SelectionLength = 0;

			_sbBuff_R.Length = 0;
			_sbBuff_R.Append(textDataR.Text);

			setupCounter();

			_textChanged_R = false;

			Cursor.Current = Cursors.Default;
		}

		private void buttonClearW_Click(Object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			// Clears the stored bytes and the library's pending write buffer; data already queued
			// in _bytesWaiting_W is not touched.
			_bytesMain_W = null;
			_bytesLen_W = 0;

			textDataW.Clear();

			_comm.ClearWriteBuffer();

			setupCounter();

			Cursor.Current = Cursors.Default;
		}

		private void buttonClearR_Click(Object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			_bytesMain_R = null;
			_bytesLen_R = 0;

			textDataR.Clear();

			// _sbBuff_R is emptied too, otherwise Update or turning auto update on would bring the
			// old text back.
			_sbBuff_R.Length = 0;

			_comm.ClearReadBuffer();

			setupCounter();

			Cursor.Current = Cursors.Default;
		}

		private void buttonWrite_Click(Object sender, EventArgs e)
		{
			// Nothing is queued when the send text has no bytes.
			if (getArrayLength(_bytesMain_W) == 0)
			{
				return;
			}

			// With no delimiter the queued array is _bytesMain_W itself; with one,
			// getNewLengthArray builds a longer copy, so the delimiter never enters _bytesMain_W.
			// For example 41 42 with CRLF queues 41 42 0D 0A.
			Byte[] wait = _bytesMain_W;

			Int32 mainLen = getArrayLength(wait);

			switch (comboDelimiter.SelectedIndex)
			{
				case 1:
					wait = getNewLengthArray(wait, mainLen + 1);
					wait[mainLen] = 0x0D;
					break;
				case 2:
					wait = getNewLengthArray(wait, mainLen + 1);
					wait[mainLen] = 0x0A;
					break;
				case 3:
					wait = getNewLengthArray(wait, mainLen + 2);
					wait[mainLen] = 0x0D;
					wait[mainLen + 1] = 0x0A;
					break;
				case 0:
					break;
			}

			lock (_lockWaiting_W)
			{
				// If the loop has not yet taken the previous send, the new bytes are appended to
				// it, for example 3 waiting bytes plus 4 new ones gives one 7-byte write.
				if (_bytesWaiting_W == null)
				{
					_bytesWaiting_W = wait;
				}
				else
				{
					Int32 waitingLength = getArrayLength(_bytesWaiting_W);
					_bytesWaiting_W = getNewLengthArray(_bytesWaiting_W, waitingLength + getArrayLength(wait));
					wait.CopyTo(_bytesWaiting_W, waitingLength);
				}
			}
		}

		private void buttonUpdateR_Click(Object sender, EventArgs e)
		{
			// Shows all received text at once while auto update is off.
			this.textDataR.Text = _sbBuff_R.ToString();
		}
		#endregion


		#region チェックボックスイベントハンドラ

		private void checkAutoUpdateR_CheckedChanged(Object sender, EventArgs e)
		{
			if (checkAutoUpdateR.Checked)
			{
				checkAutoUpdateR.Font = _fontBold;
			}
			else
			{
				checkAutoUpdateR.Font = _fontRegular;
			}

			// The loop reads this copy; the box is then refilled from _sbBuff_R so text received
			// while auto update was off appears before appending resumes.
			_autoUpdateEnabled_R = checkAutoUpdateR.Checked;

			textDataR.Text = _sbBuff_R.ToString();

			// Update has nothing to do while the box updates itself.
			buttonUpdateR.Enabled = !checkAutoUpdateR.Checked;
		}

		private void checkContinuous_CheckedChanged(Object sender, EventArgs e)
		{
			if (checkContinuous.Checked)
			{
				checkContinuous.Font = _fontBold;
			}
			else
			{
				checkContinuous.Font = _fontRegular;
			}


			// Safe as a Byte cast because these combos hold exactly 256 items, index equal to
			// value.
			Byte min = (Byte)this.comboMin.SelectedIndex;
			Byte max = (Byte)this.comboMax.SelectedIndex;

			if (checkContinuous.Checked)
			{
				// The range and condition are locked while sending, and the ramp restarts at min
				// with a fresh start time and count, so pacing does not try to catch up time spent
				// stopped.
				if (min <= max)
				{
					comboMin.Enabled = false;
					comboMax.Enabled = false;
					comboCondition.Enabled = false;

					_minValue_LW =   min;
					_maxValue_LW =   max;
					_currentValue_LW = min;

					_startTicks_LW = DateTime.Now.Ticks;

					_wroteCount_LW = 0;
				}
				else
				{
					// Unchecking here runs this handler again, which re-enables the combos;
					// _enabled_LW then ends false.
					MessageBox.Show("The relation between the minimum value and maximum value is not right.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					checkContinuous.Checked = false;
				}
			}
			else
			{
				comboMin.Enabled = true;
				comboMax.Enabled = true;
				comboCondition.Enabled = true;
			}

			_enabled_LW = checkContinuous.Checked;
		}

		private void checkConnect_CheckedChanged(Object sender, EventArgs e)
		{
			if (checkConnect.Checked)
			{
				checkConnect.Font = _fontBold;
			}
			else
			{
				checkConnect.Font = _fontRegular;
			}

			if (checkConnect.Checked)
			{
				String portStr = comboPort.Text;

				// Port items read "COMn", so the text after the first three characters is the port
				// number, for example "COM12" gives 12.
				_comm.PortNumber   = Int32.Parse(portStr.Substring(3));
				_comm.BaudRate     = Int32.Parse(comboBaudRate.Text);
				_comm.DataBits     = (AwDataBits)Byte.Parse(comboDataBits.Text);
				_comm.Parity       = (AwParity)comboParity.SelectedIndex;
				_comm.StopBits     = (AwStopBits)comboStopBits.SelectedIndex;
				_comm.Handshake    = (AwHandshake)comboHandShake.SelectedIndex;
				_comm.TimeOut      = Int32.Parse(comboTimeOut.Text);

				// On success every setting that affects the open port, file loading and the
				// receive mode is locked until disconnect.
				Boolean opened = _comm.OpenPort();

				if (opened)
				{
					_connected = true;

					_comm.Rts = checkRts.Checked;
					_comm.Dtr = checkDtr.Checked;

					menuFileOpenW.Enabled = false;
					menuFileOpenR.Enabled = false;
					menuFileSaveW.Enabled = false;
					menuFileSaveR.Enabled = false;

					comboPort.Enabled = false;
					comboBaudRate.Enabled = false;
					comboDataBits.Enabled = false;
					comboParity.Enabled = false;
					comboStopBits.Enabled = false;
					comboHandShake.Enabled = false;
					comboTimeOut.Enabled = false;
					comboThread.Enabled = false;
					comboModeR.Enabled = false;
					buttonFormatR.Enabled = false;

					buttonWrite.Enabled = true;
					checkContinuous.Enabled = true;
					// Turning auto update on here also sets _autoUpdateEnabled_R and refills the
					// receive box before the loop starts.
					checkAutoUpdateR.Checked = true;

					//Threadを扱うので基本的にStringはInvokeできない。
					_comm.ClearWriteBuffer();
					_comm.ClearReadBuffer();

					// Thread ON runs the loop on a worker thread and returns at once; Thread OFF
					// runs it here on the UI thread, and this handler does not return until the
					// loop ends.
					if (comboThread.SelectedIndex == 1)
					{
						// 通信をThreadで行う
						_threadBCL = new Thread(new ThreadStart(beginCommLoop));
						_threadBCL.Start();
					}
					else
					{
						beginCommLoop();
						// A close asked for inside the loop is done here, once its DoEvents has returned.
						if (_immediateCloseRequested)
						{
							this.Close();
						}
					}
				}
				else
				{
					// Unchecking after a failed open runs this handler again; with _connected
					// false it only resets the font and the thread check.
					_connected = false;
					checkConnect.Checked = false;
					checkContinuous.Checked = false;
				}
			}
			else
			{
				if (_connected)
				{
					// Cleared before ClosePort so the loop's _connected checks stop further reads
					// and writes, and the inline loop exits when DoEvents returns.
					_connected = false;

					_comm.ClosePort();

					menuFileOpenW.Enabled = true;
					menuFileOpenR.Enabled = true;
					menuFileSaveW.Enabled = true;
					menuFileSaveR.Enabled = true;

					comboPort.Enabled = true;
					comboBaudRate.Enabled = true;
					comboDataBits.Enabled = true;
					comboParity.Enabled = true;
					comboStopBits.Enabled = true;
					comboHandShake.Enabled = true;
					comboTimeOut.Enabled = true;
					comboThread.Enabled = true;
					comboModeR.Enabled = true;
					buttonFormatR.Enabled = true;

					buttonWrite.Enabled = false;
					checkContinuous.Enabled = false;
					checkContinuous.Checked = false;
					checkAutoUpdateR.Checked = false;
				}
				
				// The worker is aborted and joined, so it has ended before the handler returns and
				// a later Connect can start a new one.
				if (_threadBCL != null)
				{
					_threadBCL.Abort();
					_threadBCL.Join();
					_threadBCL = null;
				}
			}

			setupCommStateMonitor();

		}

		private void checkRts_CheckedChanged(Object sender, EventArgs e)
		{
			if (checkRts.Checked)
			{
				checkRts.Font = _fontBold;
			}
			else
			{
				checkRts.Font = _fontRegular;
			}

			// RTS and DTR apply at once on an open port, and Connect also copies them when it
			// opens one.
			_comm.Rts = checkRts.Checked;

			setupCommStateMonitor();
		}

		private void checkDtr_CheckedChanged(Object sender, EventArgs e)
		{
			if (checkDtr.Checked)
			{
				checkDtr.Font = _fontBold;
			}
			else
			{
				checkDtr.Font = _fontRegular;
			}

			_comm.Dtr = checkDtr.Checked;

			setupCommStateMonitor();
		}

		#endregion


		#region オプションイベントハンドラ

		private void comboPort_SelectedIndexChanged(Object sender, EventArgs e)
		{
			Boolean enabled;

			// Index 0 is "----", so the connect and line-control buttons are enabled only when a
			// real port is chosen.
			if (0 < comboPort.SelectedIndex)
			{
				enabled = true;
			}
			else
			{
				enabled = false;
			}

			checkConnect.Enabled = enabled;
			checkRts.Enabled = enabled;
			checkDtr.Enabled = enabled;
		}

		private void comboModeW_Enter(Object sender, EventArgs e)
		{
			// Enter fires before the selection changes, so pending text is parsed in the old mode;
			// the change handler then redraws those bytes in the new mode.
			if (_textChanged_W)
			{
				Cursor.Current = Cursors.WaitCursor;

				_bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex);

				_textChanged_W = false;

				Cursor.Current = Cursors.Default;

			}
		}

		private void comboModeW_SelectedIndexChanged(Object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			_mode_W = comboModeW.SelectedIndex;

			textDataW.Clear();

			// Redraws the same bytes in the new mode; with no bytes the box is cleared.
			textDataW.Text = convertToText(_bytesMain_W, _mode_W, false);

			Cursor.Current = Cursors.Default;

		}

		private void comboModeR_Enter(Object sender, EventArgs e)
		{
			if (_textChanged_R)
			{
				Cursor.Current = Cursors.WaitCursor;

				// Received text is parsed in the old mode before the mode changes, mirroring the
				// send side.
				_bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex);

				_textChanged_R = false;

				Cursor.Current = Cursors.Default;

			}
		}

		private void comboModeR_SelectedIndexChanged(Object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			_mode_R = comboModeR.SelectedIndex;

			textDataR.Clear();

			textDataR.Text = convertToText(_bytesMain_R, _mode_R, false);

			// _sbBuff_R switches to the new mode's text, so later appends in the new mode join
			// text of the same format.
			_sbBuff_R.Length = 0;
			_sbBuff_R.Append(textDataR.Text);

			Cursor.Current = Cursors.Default;
		}

		private void comboCondition_SelectedIndexChanged(Object sender, EventArgs e)
		{
			// The loop reads this copy; the combo is locked while continuous send runs.
			_conditionIndex_LW = comboCondition.SelectedIndex;
		}

		private void textDataW_Enter(Object sender, EventArgs e)
		{
			_compareText_W = textDataW.Text;
		}

		private void textDataW_Leave(Object sender, EventArgs e)
		{
			// Only a changed text is parsed again, which keeps _bytesMain_W and the count in step
			// with manual edits before Send.
			if (_compareText_W != textDataW.Text)
			{
				_bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex);
				_bytesLen_W = getArrayLength(_bytesMain_W);
				setupCounter();
				_textChanged_W = false;
			}
		}
		
		private void textDataR_Enter(Object sender, EventArgs e)
		{
			// While connected with auto update on, focus is moved away, so the user cannot edit
			// text the loop is appending to.
			if (_connected && checkAutoUpdateR.Checked)
			{
				checkAutoUpdateR.Focus();
			}
			else
			{
				_compareText_R = textDataR.Text;
			}

		}

		private void textDataR_Leave(Object sender, EventArgs e)
		{
			// Skipped for the same reason as Enter, since the compare text was never captured in
			// that case.
			if (_connected && checkAutoUpdateR.Checked)
			{
				return;
			}

			if (_compareText_R != textDataR.Text)
			{
				_bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex);
				_bytesLen_R = getArrayLength(_bytesMain_R);
				setupCounter();
				_textChanged_R = false;
			}
		}

		#endregion
	}

}
