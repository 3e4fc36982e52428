/*
 * Runs the serial window against a loopback port: connect and disconnect, delimiters, send and
 * receive modes, line breaks, auto update, Format, Clear, the worker-thread option, continuous
 * send and the RTS and DTR lines. Most tests send through Steps.Send and then wait on the receive
 * box or a counter, since bytes arrive after the click has returned. One test reads the private
 * worker-thread field by reflection to see that the thread runs and that it ends on disconnect.
 */
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using CommChk;
using Xunit;

public class SerialTests
{
	[Fact]
	public void ConnectLocksTheSettingsAndDisconnectUnlocksThem()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Connect();
			Assert.False(ui.Get(() => ui.Find("comboBaudRate").Enabled || ui.Find("comboModeR").Enabled));
			// Connecting disables the line settings and receive mode, but enables continuous send.
			Assert.True(ui.Get(() => ui.Find("checkContinuous").Enabled && ((CheckBox)ui.Find("checkAutoUpdateR")).Checked));
			ui.Click("checkConnect");
			Assert.True(ui.WaitFor(() => ui.Find("comboBaudRate").Enabled && !ui.Find("buttonWrite").Enabled));
			// Waiting here lets the next Connect click land outside the loop that has just ended.
			Steps.LoopEnded(ui);
			// The port was let go: it opens again.
			ui.Click("checkConnect");
			Assert.True(ui.WaitFor(() => ui.Find("buttonWrite").Enabled));
		}
	}

	[Fact]
	public void APortThatFailsToOpenUnchecksConnect()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			// The first data-bits entry is expected to make the open fail.
			ui.Select("comboDataBits", 0);
			ui.Select("comboPort", 1);
			ui.Click("checkConnect");
			Assert.False(ui.Get(() => ((CheckBox)ui.Find("checkConnect")).Checked));
			Assert.True(ui.Get(() => ui.Find("comboPort").Enabled && !ui.Find("buttonWrite").Enabled));
		}
	}

	/// <summary>
	/// Delimiter 0 adds nothing, 1 adds 0D, 2 adds 0A and 3 adds 0D 0A after the typed 41 42 0D.
	/// The write counter stays 3 because it counts only the typed bytes. The receive count is the
	/// shown length divided by 3; for example, "41 42 0D 0D 0A " is 15 / 3 = 5.
	/// </summary>
	[Theory]
	[InlineData(0, "41 42 0D ")]
	[InlineData(1, "41 42 0D 0D ")]
	[InlineData(2, "41 42 0D 0A ")]
	[InlineData(3, "41 42 0D 0D 0A ")]
	public void SendAddsTheDelimiterAndTheLoopbackShowsIt(int delimiter, string received)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboDelimiter", delimiter);
			ui.Connect();
			Steps.Send(ui, "41 42 0D");
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == received), ui.Text("textDataR"));
			Assert.Equal(3, Steps.Count(ui, "labelBytesW"));
			Assert.Equal(received.Length / 3, Steps.Count(ui, "labelBytesR"));
		}
	}

	[Theory]
	[InlineData(0, 16)]
	[InlineData(1, 12)]
	public void ReceivedLinesBreakAfterSixteenHexOrTwelveDecimalBytesAcrossPieces(int mode, int perLine)
	{
		// Each byte is written in X2 or D3 form with a space, and a CRLF follows every perLine-th
		// byte. In hex the break comes after i = 15 (0F), and in decimal after i = 11 (011); both
		// fall inside the second send, which starts at i = 10.
		string expected = "";
		for (int i = 0; i < 20; i++)
		{
			expected += (mode == 0 ? i.ToString("X2") : i.ToString("D3")) + " " + ((i + 1) % perLine == 0 ? "\r\n" : "");
		}
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboModeR", mode);
			ui.Connect();
			Steps.Send(ui, "00 01 02 03 04 05 06 07 08 09");
			// Waiting for the first ten bytes keeps the two sends as separate pieces.
			Assert.True(ui.WaitFor(() => Steps.Count(ui, "labelBytesR") == 10));
			Steps.Send(ui, "0A 0B 0C 0D 0E 0F 10 11 12 13");
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == expected), ui.Text("textDataR"));
		}
	}

	[Fact]
	public void WithAutoUpdateOffTheBoxKeepsStillUntilUpdate()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Connect();
			ui.Click("checkAutoUpdateR");
			Steps.Send(ui, "41");
			Assert.True(ui.WaitFor(() => Steps.Count(ui, "labelBytesR") == 1));
			Assert.Equal("", ui.Text("textDataR"));
			ui.Click("buttonUpdateR");
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == "41 "));
		}
	}

	/// <summary>
	/// Decimal 065 066 and text AB both send 41 42. Modes 3 and 4 encode the single character C as
	/// one byte, C3 and 73, which the receive box shows in hex.
	/// </summary>
	[Theory]
	[InlineData(1, "065 066", "41 42 ")]
	[InlineData(2, "AB", "41 42 ")]
	[InlineData(3, "C", "C3 ")]
	[InlineData(4, "C", "73 ")]
	public void TheSendModeSetsTheBytesSent(int mode, string typed, string received)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboModeW", mode);
			ui.Connect();
			Steps.Send(ui, typed);
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == received), ui.Text("textDataR"));
		}
	}

	/// <summary>
	/// The reverse of the send table: the same bytes come back in the chosen receive mode, so C3
	/// under mode 3 and 73 under mode 4 both show as C.
	/// </summary>
	[Theory]
	[InlineData(1, "41 42", "065 066 ")]
	[InlineData(2, "41 42", "AB")]
	[InlineData(3, "C3", "C")]
	[InlineData(4, "73", "C")]
	public void TheReceiveModeShowsTheBytesReceived(int mode, string sent, string shown)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboModeR", mode);
			ui.Connect();
			Steps.Send(ui, sent);
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == shown), ui.Text("textDataR"));
		}
	}

	/// <summary>
	/// In hex, 1G is not hex and 100 exceeds FF, so both become 00; in decimal, 300 exceeds 255 and
	/// x is not a number. The newline separates tokens.
	/// </summary>
	[Theory]
	[InlineData("W", 0, "1G 100\n0A", "00 00 0A ")]
	[InlineData("R", 1, "300 x\n10", "000 000 010 ")]
	public void FormatTurnsBadTokensIntoZero(string box, int mode, string typed, string formatted)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboMode" + box, mode);
			ui.Type("textData" + box, typed);
			ui.Click("buttonFormat" + box);
			Assert.True(ui.WaitFor(() => ui.Find("textData" + box).Text == formatted), ui.Text("textData" + box));
			Assert.Equal(3, Steps.Count(ui, "labelBytes" + box));
		}
	}

	[Theory]
	[InlineData("W")]
	[InlineData("R")]
	public void SwitchingTheModeShowsTheSameBytesAgain(string box)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Type("textData" + box, "41 42");
			// Choose focuses the list before it picks, and the box then shows 41 42 again as AB,
			// and next as decimal.
			Steps.Choose(ui, "comboMode" + box, 2);
			Assert.True(ui.WaitFor(() => ui.Find("textData" + box).Text == "AB"), ui.Text("textData" + box));
			Steps.Choose(ui, "comboMode" + box, 1);
			Assert.True(ui.WaitFor(() => ui.Find("textData" + box).Text == "065 066 "), ui.Text("textData" + box));
		}
	}

	[Fact]
	public void ClearEmptiesEachBoxAndItsCounter()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Connect();
			Steps.Send(ui, "41 42");
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == "41 42 "));
			ui.Click("buttonClearW");
			ui.Click("buttonClearR");
			Assert.True(ui.WaitFor(() => ui.Find("textDataW").Text + ui.Find("textDataR").Text == ""));
			// Both counters are zero, so their sum is 0.
			Assert.Equal(0, Steps.Count(ui, "labelBytesW") + Steps.Count(ui, "labelBytesR"));
		}
	}

	[Fact]
	public void ThreadOnRunsTheLoopOnAWorkerThatDisconnectEnds()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboThread", 1);
			ui.Connect();
			// Reads the private _threadBCL field through Get, yielding the worker thread that runs
			// the loop.
			Thread worker = ui.Get(() => (Thread)typeof(FormMain).GetField("_threadBCL", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(ui.Form));
			Assert.True(worker.IsAlive);
			Steps.Send(ui, "41");
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == "41 "));
			ui.Click("checkConnect");
			// Unchecking Connect must end the worker within five seconds.
			Assert.True(worker.Join(5000), "the worker goes on");
		}
	}

	[Fact]
	public void ThreadOnSendsEveryPressMadeWhileTheLoopWrites()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboThread", 1);
			ui.Connect();
			ui.Type("textDataW", "41");
			// Each click sends one byte, so the receive counter reaching 300 shows that no press
			// was lost while the worker was writing.
			for (int i = 0; i < 300; i++)
			{
				ui.Click("buttonWrite");
			}
			Assert.True(ui.WaitFor(() => ui.Find("labelBytesR").Text == "300", 15000), ui.Text("labelBytesR"));
			ui.Disconnect();
		}
	}

	[Fact]
	public void ContinuousSendSweepsMinToMax()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			// A minimum of 0x41 and a maximum of 0x43 make the sweep send 41 42 43 and then start
			// again at 41.
			ui.Select("comboMin", 0x41);
			ui.Select("comboMax", 0x43);
			ui.Connect();
			ui.Click("checkContinuous");
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text.StartsWith("41 42 43 41 42 43 ")), ui.Text("textDataR"));
		}
	}

	/// <summary>
	/// Conditions 1 and 3 send only while their line is off, and 2 and 4 only while it is on; RTS
	/// governs the first pair and DTR the second. Clicking the line flips whether bytes go on
	/// arriving.
	/// </summary>
	[Theory]
	[InlineData(1, "checkRts", true)]
	[InlineData(2, "checkRts", false)]
	[InlineData(3, "checkDtr", true)]
	[InlineData(4, "checkDtr", false)]
	public void ContinuousSendWaitsForItsCondition(int condition, string line, bool sendsWhileOff)
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboCondition", condition);
			ui.Connect();
			ui.Click("checkContinuous");
			Assert.Equal(sendsWhileOff, Sends(ui));
			ui.Click(line);
			Assert.Equal(!sendsWhileOff, Sends(ui));
		}
	}

	/// <summary>Whether bytes go on arriving (a few may still be on their way).</summary>
	static bool Sends(Ui ui)
	{
		int before = Steps.Count(ui, "labelBytesR");
		// More than ten new bytes within a second counts as sending, so the few still in transit
		// after the condition turns false are not mistaken for sending.
		return ui.WaitFor(() => Steps.Count(ui, "labelBytesR") > before + 10, 1000);
	}

	[Fact]
	public void ContinuousSendRefusesMinAboveMax()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboMin", 0x43);
			ui.Select("comboMax", 0x41);
			ui.Connect();
			ui.Click("checkContinuous");
			Steps.Shown(ui, "The relation between the minimum value and maximum value is not right.");
			// The refused start leaves continuous send unchecked and the minimum list enabled.
			Assert.False(ui.Get(() => ((CheckBox)ui.Find("checkContinuous")).Checked || !ui.Find("comboMin").Enabled));
		}
	}

	[Fact]
	public void RtsAndDtrTurnCtsAndDsrOnThroughTheLoopbackPlug()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Select("comboPort", 1);
			ui.Click("checkRts");
			ui.Connect();
			// The loopback plug carries RTS to CTS and DTR to DSR; ON is padded with a space, so
			// both states are seven characters long.
			Assert.True(ui.WaitFor(() => ui.Find("labelCts").Text == "CTS- ON" && ui.Find("labelDsr").Text == "DSR-OFF"));
			ui.Click("checkDtr");
			Assert.True(ui.WaitFor(() => ui.Find("labelDsr").Text == "DSR- ON"));
			ui.Click("checkRts");
			Assert.True(ui.WaitFor(() => ui.Find("labelCts").Text == "CTS-OFF"));
		}
	}
}
