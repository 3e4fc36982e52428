/*
 * Checks that the window opens with no dialog, lists "----" and COM1 to COM3, and enables Connect
 * only once a real port is chosen.
 */
using System.Windows.Forms;
using CommChk;
using Xunit;

public class StartTests
{
	[Fact]
	public void OpensWithoutTheLicenceDialog()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			Assert.Empty(ui.Dialogs);
			Assert.True(ui.Get(() => ui.Form.Visible));
		}
	}

	[Fact]
	public void ListsThePortsThatOpenAndEnablesConnectForARealPort()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ComboBox port = (ComboBox)ui.Find("comboPort");
			Assert.Equal(new object[] { "----", "COM1", "COM2", "COM3" }, ui.Get(() => new object[] { port.Items[0], port.Items[1], port.Items[2], port.Items[3] }));
			// With "----" selected, Connect is disabled.
			Assert.False(ui.Get(() => ui.Find("checkConnect").Enabled));
			ui.Select("comboPort", 1);
			Assert.True(ui.WaitFor(() => ui.Find("checkConnect").Enabled));
		}
	}
}
