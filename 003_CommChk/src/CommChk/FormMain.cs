/*
 * Runs a serial-port terminal inside one form: the user picks a detected COM port, and while
 * connected a polling loop on the UI thread writes queued bytes and reads whatever the port has
 * buffered. Send and receive data each exist twice, as a byte array and as text in a chosen mode
 * (hex, decimal, ASCII, and ISO or EIA in the Professional edition), and convertToBinary and
 * convertToText translate between the two using lookup tables built at load. Edits in a text box
 * are parsed back into bytes when it loses focus or a mode combo gains focus, so a mode change
 * re-renders the same bytes. Received text also piles up in a StringBuilder that fills the receive
 * box on demand or live.
 */
extern alias Dialogs;
using System;
using System.Text;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using System.Diagnostics;
using Telsano;
using Telsano.Comm;
using Telsano.ExEncoding;

namespace CommChk
{
	public partial class FormMain : Form
	{
		#region "Delegate Define"

		/// <summary>
		/// Lets the text helpers call themselves again through Invoke when a control's
		/// InvokeRequired is true.
		/// </summary>
		private delegate void Delegate_SetControlText(Control target, string text);
		private delegate void Delegate_AppendText(TextBox target, string text);

		#endregion

		#region "Constant Define"

		private const int ONE_K = 1024;
		private const int ONE_M = 1048576;
		/// <summary>
		/// Line width for rendered bytes: 16 hex bytes of 3 characters, or 12 decimal bytes of 4
		/// characters, make 48 characters plus CRLF, 50 per line in both modes.
		/// </summary>
		private const int LINE_BYTES_HEX = 16;
		private const int LINE_BYTES_DECIMAL = 12;

		private const int PORT_NUM_MAX = 256;

		#endregion

		#region "Class Variable"

		/// <summary>
		/// Port object shared by the probe in setupControls, the Connect handler and the polling
		/// loop.
		/// </summary>
		AwCommLE _comm = new AwCommLE();
		/// <summary>
		/// Placeholder character (code 0x80) shown for byte 0 and for bytes 0x80 to 0xFF; when
		/// parsed back it becomes byte 0x00.
		/// </summary>
		string _charNull;
		bool _connected;
		byte[] _bytesMain_W;
		byte[] _bytesMain_R;
		int _mode_W;
		int _mode_R;
		int _bytesLen_W;
		int _bytesLen_R;
		string _compareText_W;
		string _compareText_R;
		/// <summary>
		/// Full rendered receive history, with more appended on each read; the receive box is
		/// refreshed from it, and its length fixes where the next hex or decimal line wraps.
		/// </summary>
		StringBuilder _sbBuff_R = new StringBuilder();
		bool _textChanged_W;
		bool _textChanged_R;
		/// <summary>
		/// Bytes queued by Send and written by the polling loop on its next pass; null means
		/// nothing is pending.
		/// </summary>
		byte[] _bytesWaiting_W = null;
		bool _autoUpdateEnabled_R = false;
		/// <summary>
		/// Set when a close is asked for while connected, so the close is deferred and later skips
		/// the confirmation.
		/// </summary>
		bool _immediateCloseRequested = false;
		/// <summary>
		/// Render tables indexed directly by a byte value, so each needs 256 entries.
		/// </summary>
		string[] _hex = new string[PORT_NUM_MAX];
		string[] _decimal = new string[PORT_NUM_MAX];
		string[] _ascii = new string[PORT_NUM_MAX];
		AwCodeConvert _codeConvert = new AwCodeConvert();
		Font _fontRegular;
		Font _fontBold;

		#endregion

		#region "Construction"

		public FormMain()
		{
			InitializeComponent();
			// The About box shows the edition from the Dialogs library's own AppValue.
			Dialogs::CommChk.AppValue.EditionName = AppValue.EditionName;
		}

		#endregion

		#region "Private Method"

		/// <summary>
		/// Lists only ports that open and close without failing, probing COM1 to COM256; entry 0 is
		/// a placeholder that keeps Connect disabled.
		/// </summary>
		private void setupControls()
		{
			//set value of communication port
			comboPort.Items.Clear();
			comboPort.Items.Add("----");

			for (int i = 1; i <= PORT_NUM_MAX; i++)
			{
				_comm.PortNumber = i;
				if (_comm.OpenPort())
				{
					comboPort.Items.Add("COM" + i.ToString());
					_comm.ClosePort();
				}
			}
			comboPort.SelectedIndex = 0;

			//set value of character code
			comboDelimiter.Items.Add("None");
			comboDelimiter.Items.Add("CR");
			comboDelimiter.Items.Add("LF");
			comboDelimiter.Items.Add("CRLF");
			comboDelimiter.SelectedIndex = 0;

			//set value of send mode
			comboModeW.Items.Add("Binary (Hexadecimal)");
			comboModeW.Items.Add("Binary (Decimal)");
			comboModeW.Items.Add("Text (ASCII)");
			// Modes 3 and 4 exist only in this edition; convertToBinary and convertToText rely on
			// these index positions.
			if (AppValue.EditionName == "Professional Edition")
			{
				comboModeW.Items.Add("Text (ISO)");
				comboModeW.Items.Add("Text (EIA)");
			}
			comboModeW.SelectedIndex = 0;

			//set value of receive mode
			comboModeR.Items.Add("Binary (Hexadecimal)");
			comboModeR.Items.Add("Binary (Decimal)");
			comboModeR.Items.Add("Text (ASCII)");
			if (AppValue.EditionName == "Professional Edition")
			{
				comboModeR.Items.Add("Text (ISO)");
				comboModeR.Items.Add("Text (EIA)");
			}
			comboModeR.SelectedIndex = 0;

			//set value of format for data view
			Font dataFont = new Font("Courier New", 9);
			textDataW.Font = dataFont;
			textDataR.Font = dataFont;
		}

		/// <summary>
		/// Runs inside the Connect handler and does not return until _connected turns false;
		/// Application.DoEvents keeps the form working, so other handlers, including the one that
		/// disconnects, run nested within this loop.
		/// </summary>
		private void beginCommLoop()
		{
			while (_connected)
			{
				Application.DoEvents();

				if (_bytesWaiting_W != null)
				{
					_comm.WriteBinary(_bytesWaiting_W);
					_bytesWaiting_W = null;
				}
				else
				{
					// Sleeps only when nothing was written, so a queued send is followed by an
					// immediate read check.
					Thread.Sleep(1);
				}

				// _connected is checked again because a handler run by DoEvents may have closed
				// the port.
				if (0 < _comm.ReadBufferDataSize && _connected)
				{
					byte[] byteBuff = _comm.ReadBinary();
					// appendText is true so line wrapping carries on from where the buffered
					// receive text ends rather than starting a fresh line.
					string textBuff = convertToText(byteBuff, _mode_R, true);
					if (_autoUpdateEnabled_R)
					{
						appendText_OnThread(textDataR, textBuff);
					}
					_sbBuff_R.Append(textBuff);

					_textChanged_R = true;
					// The received count only grows here; Clear or Format on the receive side
					// resets it.
					_bytesLen_R += getArrayLength(byteBuff);
				}

				setupCounter();
			}
		}

		/// <summary>
		/// Parses the text box into bytes using the given mode (0 hex, 1 decimal, 2 ASCII, and 3
		/// ISO, 4 EIA where the Professional edition offers them). It returns null for empty input
		/// and for any other mode index, and a null result counts as zero bytes everywhere it is
		/// used.
		/// </summary>
		private byte[] convertToBinary(string srcText, int srcMode)
		{
			byte[] bytesReturn = null;
			byte[] bytesBuff = null;
			string[] pieceArray = null;
			int len;
			string sBuff;

			switch (srcMode)
			{
				case 0:		//Text (Binary) Hexadecimal
					srcText = srcText.Trim();
					if (srcText.Length == 0)
					{
						return null;
					}
					srcText = srcText.Replace("\r\n", " ").Replace("\n", " ");
					// Collapses runs of spaces to single spaces so Split yields one token per
					// value.
					while (0 < srcText.IndexOf(@"  "))
					{
						srcText = srcText.Replace(@"  ", " ");
					}
					srcText = srcText.Trim();

					pieceArray = srcText.Split(' ');
					len = getArrayLength(pieceArray);
					bytesReturn = new byte[len];
					for (int i = 0; i < len; i++)
					{
						try
						{
							// A token that is not valid hex, or is over FF, becomes 0 rather than
							// aborting the parse, so "1 zz ff" gives 01 00 FF.
							bytesReturn[i] = Convert.ToByte(pieceArray[i], 16);
						}
						catch
						{
							bytesReturn[i] = 0;
						}
					}
					break;

				case 1:		//Text (Binary) Decimal
					srcText = srcText.Trim();
					if (srcText.Length == 0)
					{
						return null;
					}
					srcText = srcText.Replace("\r\n", " ").Replace("\n", " ");
					while (0 < srcText.IndexOf(@"  "))
					{
						srcText = srcText.Replace(@"  ", " ");
					}

					pieceArray = srcText.Split(' ');
					len = getArrayLength(pieceArray);
					bytesReturn = new byte[len];
					for (int j = 0; j < len; j++)
					{
						try
						{
							// Values above 255 or non-numeric tokens overflow or fail, and become
							// 0.
							bytesReturn[j] = Convert.ToByte(pieceArray[j], 10);
						}
						catch
						{
							bytesReturn[j] = 0;
						}
					}
					break;

				case 2:		//Text (Character) ASCII
				case 3:		//Text (Character) ISO
				case 4:		//Text (Character) EIA
					// No trimming happens here, since spaces and line breaks are real data in
					// ASCII mode. Each character maps to one byte, and characters outside ASCII
					// come out as whatever Encoding.ASCII substitutes. ISO and EIA then convert
					// that ASCII code.
					if (srcText.Length == 0)
					{
						return null;
					}
					len = srcText.Length;
					bytesReturn = new byte[len];
					for (int k = 0; k < len; k++)
					{
						sBuff = srcText.Substring(k, 1);
						if (sBuff == _charNull)
						{
							bytesReturn[k] = 0x00;
						}
						else
						{
							bytesBuff = System.Text.Encoding.ASCII.GetBytes(sBuff);
							bytesReturn[k] = bytesBuff[0];
							if (srcMode == 3) bytesReturn[k] = _codeConvert.ConvertToIso(bytesBuff[0], AwCodeType.Ascii);
							if (srcMode == 4) bytesReturn[k] = _codeConvert.ConvertToEia(bytesBuff[0], AwCodeType.Ascii);
						}
					}
					break;
			}

			return bytesReturn;
		}

		/// <summary>
		/// Renders bytes as text with the lookup tables; an empty or null array gives an empty
		/// string.
		/// </summary>
		private string convertToText(byte[] srcBytes, int destMode, bool appendText)
		{
			int len = getArrayLength(srcBytes);
			if (len == 0)
			{
				return "";
			}
			StringBuilder sbReturn = new StringBuilder();
			int boundary = 0;

			switch (destMode)
			{
				case 0:		//Text (Binary) Hexadecimal
					if (appendText)
					{
						// Resumes the column position of the last buffered line. Example: after 20
						// hex bytes the buffer holds 50 + 12 = 62 characters, 62 % 50 = 12, so the
						// next chunk wraps after 12 more bytes.
						boundary = _sbBuff_R.Length % (LINE_BYTES_HEX * 3 + 2);
					}
					for (int i = 0; i < len; i++)
					{
						sbReturn.Append(_hex[srcBytes[i]] + " ");
						boundary += 3;
						if (LINE_BYTES_HEX * 3 <= boundary)
						{
							sbReturn.Append("\r\n");
							boundary = 0;
						}
					}
					break;

				case 1:		//Text (Binary) Decimal
					if (appendText)
					{
						boundary = _sbBuff_R.Length % (LINE_BYTES_DECIMAL * 4 + 2);
					}
					for (int j = 0; j < len; j++)
					{
						sbReturn.Append(_decimal[srcBytes[j]] + " ");
						boundary += 4;
						if (LINE_BYTES_DECIMAL * 4 <= boundary)
						{
							sbReturn.Append("\r\n");
							boundary = 0;
						}
					}
					break;

				case 2:		//Text (Character) ASCII
				case 3:		//Text (Character) ISO
				case 4:		//Text (Character) EIA
					for (int k = 0; k < len; k++)
					{
						byte code = srcBytes[k];
						if (destMode == 3) code = _codeConvert.ConvertToAscii(code, AwCodeType.Iso);
						if (destMode == 4) code = _codeConvert.ConvertToAscii(code, AwCodeType.Eia);
						// Byte 0 and bytes from 0x80 up show as the placeholder character, so this
						// view cannot carry those values back unchanged.
						sbReturn.Append(_ascii[code]);
					}
					break;
			}

			return sbReturn.ToString();
		}

		/// <summary>
		/// Fills the three render tables; _charNull must already be set, since the ASCII table
		/// copies it.
		/// </summary>
		private void setupDataForConvert()
		{
			byte[] bytesBuff = new byte[1];
			for (int hexLoop = 0x00; hexLoop <= 0xff; hexLoop++)
			{
				bytesBuff[0] = (byte)hexLoop;
				_hex[hexLoop] = bytesBuff[0].ToString("X2");
			}
			for (int decimalLoop = 0x00; decimalLoop <= 0xff; decimalLoop++)
			{
				bytesBuff[0] = (byte)decimalLoop;
				// Decimal values are zero-padded to three digits so every byte takes the same 4
				// characters, including its space.
				_decimal[decimalLoop] = bytesBuff[0].ToString("D3");
			}
			_ascii[0x00] = _charNull;
			for (int asciiLoop = 0x01; asciiLoop <= 0x7f; asciiLoop++)
			{
				bytesBuff[0] = (byte)asciiLoop;
				_ascii[asciiLoop] = System.Text.Encoding.ASCII.GetString(bytesBuff);
			}
			for (int iso88591Loop = 0x80; iso88591Loop <= 0xff; iso88591Loop++)
			{
				_ascii[iso88591Loop] = _charNull;
			}
		}

		private void setupCounter()
		{
			setControlText_OnThread(labelBytesW, _bytesLen_W.ToString("#,##0"));
			setControlText_OnThread(labelBytesR, _bytesLen_R.ToString("#,##0"));
		}

		/// <summary>
		/// Returns a new array of newLength holding the old contents, padded with zero bytes or cut
		/// short; the source is left untouched.
		/// </summary>
		private byte[] getNewLengthArray(byte[] targetArray, int newLength)
		{
			byte[] returnArray = new byte[newLength];

			if (targetArray.Length <= newLength)
			{
				Array.Copy(targetArray, returnArray, targetArray.Length);
			}
			else
			{
				Array.Copy(targetArray, returnArray, newLength);
			}

			return returnArray;
		}

		private int getArrayLength(byte[] targetArray)
		{
			if (targetArray == null)
			{
				return 0;
			}
			return targetArray.Length;
		}

		private int getArrayLength(string[] targetArray)
		{
			if (targetArray == null)
			{
				return 0;
			}
			return targetArray.Length;
		}

		/// <summary>
		/// Sets a control's text from any thread, invoking onto the form's thread when needed, and
		/// calls Update so the label repaints even while the polling loop is busy.
		/// </summary>
		private void setControlText_OnThread(Control target, string text)
		{
			if (target.InvokeRequired)
			{
				Delegate_SetControlText del = new Delegate_SetControlText(setControlText_OnThread);
				base.Invoke(del, new object[] { target, text });
			}
			else
			{
				target.Text = text;
				target.Update();
			}
		}

		private void appendText_OnThread(TextBox target, string text)
		{
			if (target.InvokeRequired)
			{
				Delegate_AppendText del = new Delegate_AppendText(appendText_OnThread);
				base.Invoke(del, new object[] { target, text });
			}
			else
			{
				target.AppendText(text);
			}
		}

		#endregion

		#region "Event Handler"

		private void FormMain_Load(object sender, EventArgs e)
		{
			_fontRegular = new Font(this.Font.Name, this.Font.Size, FontStyle.Regular);
			_fontBold = new Font(this.Font.Name, this.Font.Size, FontStyle.Bold);

			// Must run before setupDataForConvert, which stores this placeholder in the ASCII
			// table.
			_charNull = Convert.ToString((char)0x80);
			setupControls();
			setupDataForConvert();
		}

		private void FormMain_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (!_immediateCloseRequested)
			{
				string sMessg = "Do you permit of closing this software?    ";
				DialogResult result = MessageBox.Show(sMessg, "Confirmation", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);
				if (result == DialogResult.Cancel)
				{
					e.Cancel = true;
					return;
				}
			}

			// Under Mono a close inside the loop's DoEvents loses its quit message and the program
			// never ends: the loop is stopped and Connect's handler closes again.
			if (_connected)
			{
				_immediateCloseRequested = true;
				e.Cancel = true;
			}

			// Unchecking Connect runs its handler, which closes the port and clears _connected so
			// the polling loop ends.
			checkConnect.Checked = false;
		}

		private void menuFileExit_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void menuHelpReadme_Click(object sender, EventArgs e)
		{
			try
			{
				Process.Start(Application.StartupPath + @"\Readme_En.txt");
			}
			catch
			{
				string sMessg = "Readme file is not found.    ";
				MessageBox.Show(sMessg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		private void menuHelpWebsite_Click(object sender, EventArgs e)
		{
			try
			{
				Process.Start("http://www.telsano.example/en/");
			}
			catch
			{
			}
		}

		private void menuHelpAbout_Click(object sender, EventArgs e)
		{
			FormDlgAbout dlg = new FormDlgAbout();
			dlg.ShowDialog(this);
		}

		/// <summary>
		/// Normalizes the send box: parses it to bytes and renders them again in the same mode, so
		/// bad tokens show up as 00. Example: hex "41   4" becomes "41 04 ".
		/// </summary>
		private void buttonFormatW_Click(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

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

		private void buttonFormatR_Click(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			_bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex);
			_bytesLen_R = getArrayLength(_bytesMain_R);
			textDataR.Clear();
			textDataR.Text = convertToText(_bytesMain_R, comboModeR.SelectedIndex, false);
			textDataR.SelectionStart = 0;
			textDataR.SelectionLength = 0;
			// Reseeds the receive history with the reformatted text so later appended chunks
			// continue its line layout.
			_sbBuff_R.Length = 0;
			_sbBuff_R.Append(textDataR.Text);
			setupCounter();
			_textChanged_R = false;

			Cursor.Current = Cursors.Default;
		}

		private void buttonClearW_Click(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			_bytesMain_W = null;
			_bytesLen_W = 0;
			textDataW.Clear();
			// Also discards whatever the port still holds to send.
			_comm.ClearWriteBuffer();
			setupCounter();

			Cursor.Current = Cursors.Default;
		}

		private void buttonClearR_Click(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			_bytesMain_R = null;
			_bytesLen_R = 0;
			textDataR.Clear();
			_sbBuff_R.Length = 0;
			_comm.ClearReadBuffer();
			setupCounter();

			Cursor.Current = Cursors.Default;
		}

		private void buttonWrite_Click(object sender, EventArgs e)
		{
			if (getArrayLength(_bytesMain_W) == 0)
			{
				return;
			}

			// Appends the chosen delimiter. Example: bytes 41 42 with CRLF are sent as 41 42 0D
			// 0A.
			byte[] sendingBytes = _bytesMain_W;
			int len = getArrayLength(sendingBytes);

			switch (comboDelimiter.SelectedIndex)
			{
				case 0:
					break;

				case 1:
					sendingBytes = getNewLengthArray(sendingBytes, len + 1);
					sendingBytes[len] = 0x0d;
					break;

				case 2:
					sendingBytes = getNewLengthArray(sendingBytes, len + 1);
					sendingBytes[len] = 0x0a;
					break;

				case 3:
					sendingBytes = getNewLengthArray(sendingBytes, len + 2);
					sendingBytes[len] = 0x0d;
					sendingBytes[len + 1] = 0x0a;
					break;
			}

			if (_bytesWaiting_W == null)
			{
				_bytesWaiting_W = sendingBytes;
			}
			else
			{
				// If the loop has not yet written the previous send, the new bytes are added to
				// its end instead of replacing it.
				int waitLen = getArrayLength(_bytesWaiting_W);
				_bytesWaiting_W = getNewLengthArray(_bytesWaiting_W, waitLen + getArrayLength(sendingBytes));
				sendingBytes.CopyTo(_bytesWaiting_W, waitLen);
			}
		}

		private void buttonUpdateR_Click(object sender, EventArgs e)
		{
			textDataR.Text = _sbBuff_R.ToString();
		}

		private void checkAutoUpdateR_CheckedChanged(object sender, EventArgs e)
		{
			if (checkAutoUpdateR.Checked)
			{
				checkAutoUpdateR.Font = _fontBold;
			}
			else
			{
				checkAutoUpdateR.Font = _fontRegular;
			}

			_autoUpdateEnabled_R = checkAutoUpdateR.Checked;
			textDataR.Text = _sbBuff_R.ToString();
			buttonUpdateR.Enabled = !checkAutoUpdateR.Checked;
		}

		private void checkConnect_CheckedChanged(object sender, EventArgs e)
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
				string text = comboPort.Text;
				// Port entries read "COMn", so the text after the first three characters is the
				// number, as in "COM12" giving 12.
				_comm.PortNumber = int.Parse(text.Substring(3));
				bool opened = _comm.OpenPort();

				if (opened)
				{
					_connected = true;
					comboPort.Enabled = false;
					// Receive mode and Format stay locked while connected, because the buffered
					// text is rendered in _mode_R and a change would mix two layouts.
					comboModeR.Enabled = false;
					buttonFormatR.Enabled = false;
					buttonWrite.Enabled = true;
					checkAutoUpdateR.Checked = true;

					_comm.ClearWriteBuffer();
					_comm.ClearReadBuffer();

					// Blocks here until a disconnect; any code after this call runs only once the
					// loop has ended.
					beginCommLoop();
					// A close asked for inside the loop is done here, once its DoEvents has returned.
					if (_immediateCloseRequested)
					{
						this.Close();
					}
				}
				else
				{
					_connected = false;
					// Unchecking re-enters this handler, which does nothing while _connected is
					// false.
					checkConnect.Checked = false;
				}
			}
			else
			{
				if (_connected)
				{
					_connected = false;
					_comm.ClosePort();
					comboPort.Enabled = true;
					comboModeR.Enabled = true;
					buttonFormatR.Enabled = true;
					buttonWrite.Enabled = false;
					checkAutoUpdateR.Checked = false;
				}
			}
		}

		private void comboPort_SelectedIndexChanged(object sender, EventArgs e)
		{
			bool allowConnect;
			if (0 < comboPort.SelectedIndex)
			{
				allowConnect = true;
			}
			else
			{
				allowConnect = false;
			}
			checkConnect.Enabled = allowConnect;
		}

		/// <summary>
		/// Enter fires before the selection changes, so pending edits are parsed with the old mode
		/// and SelectedIndexChanged can show those bytes in the new one. Example: hex "41 42"
		/// switched to ASCII shows "AB".
		/// </summary>
		private void comboModeW_Enter(object sender, EventArgs e)
		{
			if (_textChanged_W)
			{
				Cursor.Current = Cursors.WaitCursor;

				_bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex);

				_textChanged_W = false;

				Cursor.Current = Cursors.Default;
			}
		}

		private void comboModeW_SelectedIndexChanged(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			_mode_W = comboModeW.SelectedIndex;
			textDataW.Clear();
			textDataW.Text = convertToText(_bytesMain_W, _mode_W, false);

			Cursor.Current = Cursors.Default;
		}

		private void comboModeR_Enter(object sender, EventArgs e)
		{
			if (_textChanged_R)
			{
				Cursor.Current = Cursors.WaitCursor;

				_bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex);

				_textChanged_R = false;

				Cursor.Current = Cursors.Default;
			}
		}

		private void comboModeR_SelectedIndexChanged(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			_mode_R = comboModeR.SelectedIndex;
			textDataR.Clear();
			textDataR.Text = convertToText(_bytesMain_R, _mode_R, false);
			// Resets the receive history to the re-rendered text so later chunks use the new
			// mode's layout.
			_sbBuff_R.Length = 0;
			_sbBuff_R.Append(textDataR.Text);

			Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Snapshot used by Leave to tell whether the user edited the text.
		/// </summary>
		private void textDataW_Enter(object sender, EventArgs e)
		{
			_compareText_W = textDataW.Text;
		}

		private void textDataW_Leave(object sender, EventArgs e)
		{
			if (_compareText_W != textDataW.Text)
			{
				_bytesMain_W = convertToBinary(textDataW.Text, comboModeW.SelectedIndex);
				_bytesLen_W = getArrayLength(_bytesMain_W);
				setupCounter();

				_textChanged_W = false;
			}
		}

		private void textDataR_Enter(object sender, EventArgs e)
		{
			if (_connected && checkAutoUpdateR.Checked)
			{
				// While live updates run, focus is moved away so the receive box cannot be edited.
				checkAutoUpdateR.Focus();
			}
			else
			{
				_compareText_R = textDataR.Text;
			}
		}

		private void textDataR_Leave(object sender, EventArgs e)
		{
			if (_connected && checkAutoUpdateR.Checked)
			{
			}
			else
			{
				if (_compareText_R != textDataR.Text)
				{
					// Only edited text is parsed back, so the byte count and bytes reflect what
					// the box now shows.
					_bytesMain_R = convertToBinary(textDataR.Text, comboModeR.SelectedIndex);
					_bytesLen_R = getArrayLength(_bytesMain_R);
					setupCounter();
					_textChanged_R = false;
				}
			}
		}

		#endregion
	}
}
