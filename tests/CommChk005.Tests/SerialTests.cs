/*
 * Drives the main window against COM1, a loopback plug, so each byte written comes back to be
 * read. Connected picks the write mode, read mode and thread setting before connecting, since a
 * live connection locks them. Send types into the write box and presses Write, and Shows waits for
 * a control's text before asserting it. The tests cover delimiters, display modes and code tables,
 * line breaking, formatting, the worker thread, continuous sending and the control lines.
 */
using System.Linq;
using System.Windows.Forms;
using CommChk;
using Xunit;

/// <summary>Jobs 3 to 10 on the stand-in ports: COM1 (list index 1) is a loopback plug.</summary>
public class SerialTests
{
	/// <summary>
	/// Mode 0 shows bytes as hex and thread 0 runs without the worker, as the expected texts and
	/// the thread tests below show.
	/// </summary>
	static Ui Connected(int modeW = 0, int modeR = 0, int thread = 0)
	{
		Ui ui = Ui.Start<FormMain>();
		ui.Select("comboModeW", modeW);
		ui.Select("comboModeR", modeR);
		ui.Select("comboThread", thread);
		ui.Connect();
		return ui;
	}

	static void Send(Ui ui, string text)
	{
		// Type tabs away from the box, so whatever the window does on leaving it runs before the
		// click.
		ui.Type("textDataW", text);
		ui.Click("buttonWrite");
	}

	/// <summary>True once no message box is open any more.</summary>
	public static bool Answered()
	{
		// Matches Mono's message box form by type name, the same name Ui answers such boxes by.
		return !Application.OpenForms.Cast<Form>().Any(f => f.GetType().Name == "MessageBoxForm");
	}

	internal static void Shows(Ui ui, string name, string text)
	{
		// WaitFor only returns false on a timeout, so the Assert afterwards reports the text
		// actually shown.
		ui.WaitFor(() => ui.Find(name).Text == text, 15000);
		Assert.Equal(text, ui.Text(name));
	}

	[Fact]
	public void ConnectLocksTheSettingsAndDisconnectUnlocksThem()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboPort", 1);
			ui.Select("comboBaudRate", 12);
			ui.Select("comboParity", 2);
			ui.Select("comboStopBits", 2);
			ui.Select("comboHandShake", 1);
			ui.Select("comboTimeOut", 0);
			ui.Click("checkConnect");
			Assert.True(ui.WaitFor(() => ui.Find("buttonWrite").Enabled && ui.Find("checkContinuous").Enabled));
			Assert.False(ui.Get(() => ui.Find("comboPort").Enabled || ui.Find("comboBaudRate").Enabled || ui.Find("comboThread").Enabled));
			Assert.True(ui.Get(() => ((CheckBox)ui.Find("checkAutoUpdateR")).Checked));
			ui.Disconnect();
			Assert.True(ui.Get(() => ui.Find("comboBaudRate").Enabled));
			Assert.False(ui.Get(() => ui.Find("buttonWrite").Enabled));
		}
	}

	[Fact]
	public void APortThatFailsToOpenUnchecksConnect()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboPort", 1);
			ui.Select("comboDataBits", 0);	// 4 data bits: the port refuses them
			ui.Click("checkConnect");
			// A failed open leaves Connect unchecked and the settings unlocked again.
			Assert.True(ui.WaitFor(() => !((CheckBox)ui.Find("checkConnect")).Checked && ui.Find("comboPort").Enabled));
			Assert.False(ui.Get(() => ui.Find("buttonWrite").Enabled));
		}
	}

	[Theory]
	[InlineData(0, "41 42 0D ")]
	[InlineData(1, "41 42 0D 0D ")]
	[InlineData(2, "41 42 0D 0A ")]
	[InlineData(3, "41 42 0D 0D 0A ")]
	public void SendAddsTheDelimiterAndTheLoopbackReceivesIt(int delimiter, string received)
	{
		using (Ui ui = Connected())
		{
			ui.Select("comboDelimiter", delimiter);
			Send(ui, "41 42 0D");
			Shows(ui, "textDataR", received);
			Assert.Equal("3", ui.Text("labelBytesW"));
			// Each byte shows as two hex digits and a space, so the 15 characters of "41 42 0D 0D
			// 0A " make 5 bytes received, while the write counter above stays 3, the bytes typed,
			// without the delimiter.
			Assert.Equal(((received.Length / 3)).ToString(), ui.Text("labelBytesR"));
		}
	}

	[Theory]
	[InlineData(1, "065 066", "065 066 ")]
	[InlineData(2, "AB", "AB")]
	[InlineData(3, "C", "C")]		// ISO
	[InlineData(4, "C", "C")]		// EIA
	public void EachModeSendsAndShowsItsText(int mode, string sent, string received)
	{
		// Both sides use the same mode, so the text comes back as sent; decimal adds a trailing
		// space as hex does.
		using (Ui ui = Connected(mode, mode))
		{
			Send(ui, sent);
			Shows(ui, "textDataR", received);
		}
	}

	[Theory]
	[InlineData(3, "C3 ")]	// ISO: even parity in bit 7
	[InlineData(4, "73 ")]	// EIA
	public void IsoAndEiaConvertThroughTheCodeTables(int modeW, string hex)
	{
		// Written in ISO or EIA and read as hex, the raw byte shows: 'C' is 0x43 with three bits
		// set, so the ISO parity bit makes it 0xC3.
		using (Ui ui = Connected(modeW, 0))
		{
			Send(ui, "C");
			Shows(ui, "textDataR", hex);
		}
	}

	[Theory]
	[InlineData(0, "00 01 02 03 04 05 06 07 08 09 0A 0B 0C 0D 0E 0F \r\n10 11 12 13 ")]
	[InlineData(1, "000 001 002 003 004 005 006 007 008 009 010 011 \r\n012 013 014 015 016 017 018 019 ")]
	public void ReceivedLinesBreakAfter16HexOr12DecimalBytesAcrossPieces(int mode, string received)
	{
		using (Ui ui = Connected(0, mode))
		{
			Send(ui, "00 01 02 03 04 05 06 07 08 09");
			// Waiting for the count splits the data into two received pieces, so the break must
			// count the ten bytes already on the line: the 16th hex byte, 0F, or the 12th decimal
			// one, 011, ends the line.
			Shows(ui, "labelBytesR", "10");
			Send(ui, "0A 0B 0C 0D 0E 0F 10 11 12 13");
			Shows(ui, "textDataR", received);
		}
	}

	[Fact]
	public void WithAutoUpdateOffTheBoxKeepsStillUntilUpdate()
	{
		using (Ui ui = Connected())
		{
			// Auto update is on after connecting, so this click turns it off.
			ui.Click("checkAutoUpdateR");
			Send(ui, "41");
			Shows(ui, "labelBytesR", "1");
			// The counter rises while the box stays empty.
			Assert.Equal("", ui.Text("textDataR"));
			ui.Click("buttonUpdateR");
			Shows(ui, "textDataR", "41 ");
		}
	}

	[Fact]
	public void FormatTurnsBadTokensIntoZeroAndModesReshowTheBytes()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			// "1G" is no hex byte and hex 100 is 256, above a byte, so both become 00; runs of
			// spaces and line breaks only separate tokens.
			ui.Type("textDataW", "1G\n100  41\r\n42");
			ui.Click("buttonFormatW");
			Shows(ui, "textDataW", "00 00 41 42 ");
			ui.Select("comboModeW", 1);
			Shows(ui, "textDataW", "000 000 065 066 ");
			ui.Select("comboModeR", 1);
			// In decimal, x and 300, above 255, become 000.
			ui.Type("textDataR", "x 300\n65");
			ui.Click("buttonFormatR");
			Shows(ui, "textDataR", "000 000 065 ");
			ui.Select("comboModeR", 2);
			// In text mode each zero byte shows as U+0080 and 65 as A; the counter still counts
			// three bytes.
			Shows(ui, "textDataR", "\u0080\u0080A");
			Assert.Equal("3", ui.Text("labelBytesR"));
		}
	}

	[Fact]
	public void ClearEmptiesEachBoxAndItsCounter()
	{
		using (Ui ui = Connected())
		{
			Send(ui, "41 42");
			Shows(ui, "textDataR", "41 42 ");
			ui.Click("buttonClearW");
			ui.Click("buttonClearR");
			Assert.True(ui.WaitFor(() => ui.Find("textDataW").Text == "" && ui.Find("textDataR").Text == ""));
			Assert.True(ui.WaitFor(() => ui.Find("labelBytesW").Text == "0" && ui.Find("labelBytesR").Text == "0"));
		}
	}

	[Fact]
	public void ThreadOnRunsTheLoopOnAWorkerThatDisconnectEnds()
	{
		using (Ui ui = Connected(thread: 1))
		{
			Send(ui, "41 42");
			Shows(ui, "textDataR", "41 42 ");
			ui.Click("checkConnect");
			Assert.True(ui.WaitFor(() => ui.Find("comboPort").Enabled));
			// Reads the private worker field on the UI thread; it is null once unchecking Connect
			// has ended the loop.
			Assert.Null(ui.Get(() => typeof(FormMain).GetField("_threadBCL", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(ui.Form)));
		}
	}

	[Fact]
	public void ThreadOnSendsEveryPressMadeWhileTheLoopWrites()
	{
		using (Ui ui = Connected(thread: 1))
		{
			ui.Type("textDataW", "41");
			for (int i = 0; i < 300; i++)
			{
				ui.Click("buttonWrite");
			}
			// Each press sends one byte, so 300 received means no press was lost while the worker
			// loop was writing.
			Shows(ui, "labelBytesR", "300");
			ui.Disconnect();
		}
	}

	[Fact]
	public void ContinuousSendSweepsFromMinToMax()
	{
		using (Ui ui = Connected())
		{
			// The combo index equals the byte value here, 0x41 to 0x43.
			ui.Select("comboMin", 0x41);
			ui.Select("comboMax", 0x43);
			ui.Click("checkContinuous");
			// Twelve characters are four hex bytes, enough to see the sweep wrap from 43 back to
			// 41.
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text.Length >= 12));
			Assert.StartsWith("41 42 43 41 ", ui.Text("textDataR"));
			Assert.False(ui.Get(() => ui.Find("comboMin").Enabled || ui.Find("comboCondition").Enabled));
		}
	}

	// The loopback plug wires RTS to CTS and DTR to DSR.
	[Theory]
	[InlineData(1, "checkRts", true)]	// CTS-OFF
	[InlineData(2, "checkRts", false)]	// CTS- ON
	[InlineData(3, "checkDtr", true)]	// DSR-OFF
	[InlineData(4, "checkDtr", false)]	// DSR- ON
	public void ContinuousSendWaitsForItsCondition(int condition, string line, bool lineOnAtStart)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboPort", 1);
			ui.Select("comboCondition", condition);
			// For the OFF conditions the line is turned on first, so the condition is false when
			// sending starts.
			if (lineOnAtStart)
			{
				ui.Click(line);
			}
			ui.Click("checkConnect");
			ui.Click("checkContinuous");
			Assert.True(ui.WaitFor(() => ((CheckBox)ui.Find("checkContinuous")).Checked));
			// Nothing may arrive for half a second; WaitFor returning false shows the send is
			// held.
			Assert.False(ui.WaitFor(() => ui.Find("labelBytesR").Text != "0", 500));
			// Toggling the line meets the condition, and bytes start arriving.
			ui.Click(line);
			Assert.True(ui.WaitFor(() => ui.Find("labelBytesR").Text != "0"));
		}
	}

	[Fact]
	public void MinAboveMaxIsRefused()
	{
		using (Ui ui = Connected())
		{
			ui.Select("comboMin", 0x43);
			ui.Select("comboMax", 0x41);
			ui.Click("checkContinuous");
			// The refusal comes as a message box, answered OK by Ui; sending stays off and the
			// settings stay unlocked.
			Assert.True(ui.WaitForMessage("The relation between the minimum value and maximum value is not right."));
			Assert.False(ui.Get(() => ((CheckBox)ui.Find("checkContinuous")).Checked));
			Assert.True(ui.Get(() => ui.Find("comboMin").Enabled));
		}
	}

	[Fact]
	public void RtsAndDtrTurnCtsAndDsrOnAndOff()
	{
		using (Ui ui = Connected())
		{
			// Each toggle shows on the paired input line through the plug.
			ui.Click("checkRts");
			Shows(ui, "labelCts", "CTS- ON");
			ui.Click("checkDtr");
			Shows(ui, "labelDsr", "DSR- ON");
			ui.Click("checkRts");
			Shows(ui, "labelCts", "CTS-OFF");
			ui.Click("checkDtr");
			Shows(ui, "labelDsr", "DSR-OFF");
		}
	}
}
