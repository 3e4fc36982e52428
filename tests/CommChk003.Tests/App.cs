using System.Windows.Forms;
using CommChk;

/// <summary>Starts 003's window with the shared harness. Under Mono, Application.Run(form) waits
/// for a quit message posted to the closed window, which is at times lost with it; ending the
/// loop from FormClosed lets every run end.</summary>
static class App
{
	public static Ui Start(string ini = null, params string[] answers)
	{
		Ui ui = Ui.Start<FormMain>(ini, answers);
		ui.Get(() => { ui.Form.FormClosed += (s, e) => Application.ExitThread(); return 0; });
		return ui;
	}
}
