/*
 * Queues one licence dialog answer at start: Exit must close the window with no message box, and a
 * wrong key must be refused.
 */
using System.IO;
using System.Threading;
using CommChk;
using Xunit;

public class LicenceTests
{
	[Fact]
	public void ExitClosesTheProgramAtOnce()
	{
		using (Ui ui = Ui.Start<FormMain>(null, "Exit"))
		{
			Assert.True(SpinWait.SpinUntil(() => ui.Closed, 20000));
			Assert.Empty(ui.Messages);
		}
	}

	[Fact]
	public void AWrongKeyIsRefusedAndTheDialogStays()
	{
		using (Ui ui = Ui.Start<FormMain>(null, "WRONG-KEY"))
		{
			Assert.Equal("Entered license key is not right.    ", ui.Messages[0]);
			Assert.StartsWith("Please buy the license key", ui.Messages[1]);
			Assert.True(ui.Get(() => ui.Form.Visible));
		}
		// Start deleted the ini file first, so this sees only what this run wrote.
		Assert.DoesNotContain("LicenseKey", File.ReadAllText(Ui.IniPath));
	}
}
