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
			Steps.Connect(ui);
			Assert.False(ui.Get(() => ui.Find("comboBaudRate").Enabled || ui.Find("comboModeR").Enabled));
			Assert.True(ui.Get(() => ui.Find("checkContinuous").Enabled && ((CheckBox)ui.Find("checkAutoUpdateR")).Checked));
			ui.Click("checkConnect");
			Assert.True(ui.WaitFor(() => ui.Find("comboBaudRate").Enabled && !ui.Find("buttonWrite").Enabled));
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
			ui.Select("comboDataBits", 0);
			ui.Select("comboPort", 1);
			ui.Click("checkConnect");
			Assert.False(ui.Get(() => ((CheckBox)ui.Find("checkConnect")).Checked));
			Assert.True(ui.Get(() => ui.Find("comboPort").Enabled && !ui.Find("buttonWrite").Enabled));
		}
	}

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
			Steps.Connect(ui);
			Steps.Send(ui, "41 42 0D");
			Assert.True(ui.WaitFor(() => ui.Find("textDataR").Text == received), ui.Text("textDataR"));
			Assert.Equal(3, Steps.Count(ui, "labelBytesW"));
			Assert.Equal(received.Length / 3, Steps.Count(ui, "labelBytesR"));
		}
	}
}
