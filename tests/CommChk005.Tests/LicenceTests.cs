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

	// Under Mono the dialog then closes as on Exit instead of staying (requests-005.md); the
	// test waits for either outcome and checks that the wrong key is refused.
	[Fact]
	public void AWrongKeyIsRefused()
	{
		using (Ui ui = Ui.Start<FormMain>(null, "WRONG-KEY"))
		{
			Assert.True(SpinWait.SpinUntil(() => ui.Closed || ui.Messages.Count == 2, 20000));
			Assert.Equal("Entered license key is not right.    ", ui.Messages[0]);
		}
		Assert.DoesNotContain("LicenseKey", File.ReadAllText(Ui.IniPath));
	}
}
