/*
 * Exercises connect, disconnect, send and receive on the ports named in the class summary,
 * checking how settings lock, how the byte counters move and how each mode formats text. Send
 * types into the write box, presses Write and waits until the receive counter reaches the expected
 * value, so later assertions see every looped-back byte. Hold opens a port directly through
 * AwCommLE, either to occupy it or to act as the far end. Stty runs the stty tool on the port's
 * device path to set or read its line settings. Each test disconnects, or closes any port it
 * holds, so the next test can open it again.
 */
using System.Diagnostics;
using System.Windows.Forms;
using CommChk;
using Telsano.Comm;
using Xunit;

/// <summary>Jobs 3 to 7 on the stand-in ports: COM1 is a loopback plug, COM2 and COM3 a
/// null-modem pair.</summary>
public class SerialTests
{
	/// <summary>
	/// Waiting on labelBytesR rather than on the text box lets callers assert on the full received
	/// text; on failure the message reports the count that was reached.
	/// </summary>
	static void Send(Ui ui, string text, int received)
	{
		ui.Type("textDataW", text);
		ui.Click("buttonWrite");
		Assert.True(ui.WaitFor(() => ui.Find("labelBytesR").Text == received.ToString()), "received " + ui.Text("labelBytesR"));
	}

	/// <summary>
	/// The open is asserted at once, so a busy port fails the test here rather than later; the
	/// caller must call ClosePort on the returned object.
	/// </summary>
	static AwCommLE Hold(int port)
	{
		AwCommLE comm = new AwCommLE();
		comm.PortNumber = port;
		Assert.True(comm.OpenPort(), "COM" + port + " did not open");
		return comm;
	}

	/// <summary>
	/// Runs "stty -F &lt;PortDir&gt;/&lt;port&gt; &lt;settings&gt;" and returns its standard
	/// output, which with "-a" is the full settings report; the output is read to the end before
	/// WaitForExit so the child process cannot block on a full pipe.
	/// </summary>
	static string Stty(string port, string settings)
	{
		Process p = Process.Start(new ProcessStartInfo("stty", "-F " + Ui.PortDir + "/" + port + " " + settings) { UseShellExecute = false, RedirectStandardOutput = true });
		string text = p.StandardOutput.ReadToEnd();
		p.WaitForExit();
		return text;
	}

	[Fact]
	public void ConnectsAt9600_8N1AndLocksTheSettingsUntilDisconnected()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			// A pty takes only the speed and the stop bits; the rest stays 8N.
			Stty("COM1", "19200 cstopb");
			// Connecting must overwrite the 19200 baud and two-stop-bit settings put on the device
			// just before, and the stty report below checks this.
			ui.Connect(1);
			// While connected, the port list, the receive mode and receive Format are disabled and
			// auto update stays checked.
			Assert.Equal(new object[] { false, false, false, true }, ui.Get(() => new object[] { ui.Find("comboPort").Enabled, ui.Find("comboModeR").Enabled, ui.Find("buttonFormatR").Enabled, ((CheckBox)ui.Find("checkAutoUpdateR")).Checked }));
			string tty = Stty("COM1", "-a");
			Assert.Contains("speed 9600 baud", tty);
			Assert.Contains(" -cstopb ", tty);

			ui.Disconnect();
			// After disconnecting, receive mode and Format come back, Write is disabled and auto
			// update is cleared.
			Assert.Equal(new object[] { true, true, false, false }, ui.Get(() => new object[] { ui.Find("comboModeR").Enabled, ui.Find("buttonFormatR").Enabled, ui.Find("buttonWrite").Enabled, ((CheckBox)ui.Find("checkAutoUpdateR")).Checked }));
			// Opening COM1 directly shows that the program let the port go.
			Hold(1).ClosePort();
		}
	}

	[Fact]
	public void APortHeldByAnotherProgramUnchecksConnect()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			// Holding COM2 first makes the program's own open of it fail.
			AwCommLE other = Hold(2);
			try
			{
				ui.Select("comboPort", 2);
				ui.Click("checkConnect");
				Assert.Equal(new object[] { false, true, false }, ui.Get(() => new object[] { ((CheckBox)ui.Find("checkConnect")).Checked, ui.Find("comboPort").Enabled, ui.Find("buttonWrite").Enabled }));
			}
			finally
			{
				other.ClosePort();
			}
		}
	}

	/// <summary>
	/// Mode 0 reads hex, 1 decimal and 2 text, and delimiter 1 adds 0D, 2 adds 0A and 3 adds 0D 0A.
	/// The second row, for example, sends decimal 65 66 as 41 42 and then 0D. The write counter
	/// counts only the typed bytes, so it reads "2" there.
	/// </summary>
	[Theory]
	[InlineData(0, "41 42 0D", 0, "3", "41 42 0D ")]
	[InlineData(1, "65 66", 1, "2", "41 42 0D ")]
	[InlineData(2, "AB", 2, "2", "41 42 0A ")]
	[InlineData(0, "41 42", 3, "2", "41 42 0D 0A ")]
	public void SendWritesTheTypedBytesAndTheDelimiter(int mode, string typed, int delimiter, string count, string received)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboModeW", mode);
			ui.Select("comboDelimiter", delimiter);
			ui.Connect(1);
			// Each received byte shows as two hex digits and a space, so received.Length / 3 is
			// the byte count: "41 42 0D " gives 9 / 3 = 3.
			Send(ui, typed, received.Length / 3);
			Assert.Equal(received, ui.Text("textDataR"));
			Assert.Equal(count, ui.Text("labelBytesW"));
			ui.Disconnect();
		}
	}

	[Fact]
	public void WhatCOM2SendsArrivesAtCOM3()
	{
		// COM3 is held directly as the far end of the pair; the finally block releases it even
		// when an assertion fails.
		AwCommLE com3 = Hold(3);
		try
		{
			using (Ui ui = Ui.Start<FormMain>())
			{
				ui.Connect(2);
				ui.Type("textDataW", "41 42");
				ui.Click("buttonWrite");
				// Waiting until both bytes are in COM3's buffer keeps ReadBinary from seeing only
				// part of them.
				Assert.True(ui.WaitFor(() => com3.ReadBufferDataSize == 2));
				Assert.Equal(new byte[] { 0x41, 0x42 }, com3.ReadBinary());
				// A byte written from COM3 travels back to COM2 and shows in the receive box.
				com3.WriteBinary(new byte[] { 0x43 });
				Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == "43 "));
				ui.Disconnect();
			}
		}
		finally
		{
			com3.ClosePort();
		}
	}

	/// <summary>
	/// Twenty bytes arrive in two sends of ten. The line break falls inside the second piece, so
	/// the count per line must carry over between pieces: in hex the 17th byte, 06, starts the
	/// second line, and in decimal the 13th byte, 002.
	/// </summary>
	[Theory]
	[InlineData(0, "00 01 02 03 04 05 06 07 08 09 00 01 02 03 04 05 \r\n06 07 08 09 ")]
	[InlineData(1, "000 001 002 003 004 005 006 007 008 009 000 001 \r\n002 003 004 005 006 007 008 009 ")]
	public void ReceivedLinesBreakAfter16HexOr12DecimalAcrossPieces(int mode, string received)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboModeR", mode);
			ui.Connect(1);
			Send(ui, "00 01 02 03 04 05 06 07 08 09", 10);
			// The same ten bytes are sent again, making twenty in all.
			ui.Click("buttonWrite");
			Assert.True(ui.WaitFor(() => ui.Find("labelBytesR").Text == "20"));
			Assert.Equal(received, ui.Text("textDataR"));
			ui.Disconnect();
		}
	}

	[Fact]
	public void WithAutoUpdateOffTheReceiveBoxWaitsForUpdate()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Connect(1);
			// Unchecking auto update enables the Update button.
			ui.Click("checkAutoUpdateR");
			Assert.True(ui.WaitFor(() => ui.Find("buttonUpdateR").Enabled));
			Send(ui, "41", 1);
			// The counter has reached 1, but the box stays empty until Update is pressed.
			Assert.Equal("", ui.Text("textDataR"));
			ui.Click("buttonUpdateR");
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == "41 "));
			ui.Disconnect();
		}
	}

	[Fact]
	public void SwitchingABoxsModeReShowsItsBytes()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Connect(1);
			Send(ui, "41 42", 2);
			// The bytes already in the box are shown again in the new mode: 41 42 become decimal
			// 065 066, and then text AB.
			ui.Select("comboModeW", 1);
			Assert.True(ui.WaitFor(() => ui.Find("textDataW").Text == "065 066 "));
			ui.Select("comboModeW", 2);
			Assert.True(ui.WaitFor(() => ui.Find("textDataW").Text == "AB"));

			ui.Disconnect();
			// A user picks the mode in the list, which focuses it first.
			ui.Do(() => ui.Find("comboModeR").Focus());
			// The receive box holds the looped-back 41 42, now shown in decimal.
			ui.Select("comboModeR", 1);
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == "065 066 "));
		}
	}

	/// <summary>
	/// Bad tokens become 0. In hex, 1G is not hex and 100 is over FF; in decimal, 300 is over 255
	/// and x is not a number. A newline separates tokens as a space does. In text mode, é is
	/// expected back as ? while U+0080 stays as it is.
	/// </summary>
	[Theory]
	[InlineData("W", 0, "1G 100\n0A", "00 00 0A ")]
	[InlineData("R", 1, "65\n300 x", "065 000 000 ")]
	[InlineData("W", 2, "A\u00e9\u0080", "A?\u0080")]
	public void FormatReParsesTheTextAndBadTokensBecome0(string box, int mode, string typed, string shown)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboMode" + box, mode);
			ui.Type("textData" + box, typed);
			ui.Click("buttonFormat" + box);
			Assert.True(ui.WaitFor(() => ui.Find("textData" + box).Text == shown), ui.Text("textData" + box));
			// Every row yields three bytes, so each counter reads 3.
			Assert.Equal("3", ui.Text("labelBytes" + box));
		}
	}

	[Fact]
	public void ClearEmptiesEachBoxAndItsCounter()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Connect(1);
			Send(ui, "41", 1);
			ui.Click("buttonClearR");
			ui.Click("buttonClearW");
			Assert.True(ui.WaitFor(() => ui.Find("labelBytesR").Text == "0" && ui.Find("labelBytesW").Text == "0"));
			Assert.Equal(new[] { "", "" }, ui.Get(() => new[] { ui.Find("textDataW").Text, ui.Find("textDataR").Text }));
			// Nothing is left to send, and what comes next starts the receive box afresh.
			ui.Click("buttonWrite");
			Send(ui, "42", 1);
			// Only 42 shows, because the cleared receive box does not bring back the earlier 41.
			Assert.Equal("42 ", ui.Text("textDataR"));
			ui.Disconnect();
		}
	}
}
