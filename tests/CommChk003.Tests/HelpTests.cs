/*
 * Drives the main window through the harness to check the confirmation on the Exit menu item and
 * the close box, the Readme and Website menu items, and the About dialog. Each test starts its own
 * window and disposes it at the end. Opening the readme fails under Mono, so the program's own
 * error message is the expected result.
 */
using System.IO;
using System.Windows.Forms;
using CommChk;
using Xunit;

/// <summary>Jobs 13, 15, 17 and 18: Exit and the close box, and the Help menu.</summary>
public class HelpTests
{
	/// <summary>
	/// Every Exit path shows this text; the assertion trims each message before comparing.
	/// </summary>
	const string Confirmation = "Do you permit of closing this software?";

	[Fact]
	public void ExitAndTheCloseBoxAskAndCancelKeepsTheWindow()
	{
		// The two Cancel answers given to Start are meant for the two confirmations below, one
		// from the menu and one from Form.Close.
		using (Ui ui = Ui.Start<FormMain>(null, "Cancel", "Cancel"))
		{
			ui.Click("menuFileExit");
			Assert.True(ui.WaitForMessage(Confirmation));
			ui.Do(() => ui.Form.Close());
			// A second message shows that Form.Close went through the same confirmation as the
			// menu item.
			Assert.True(ui.WaitFor(() => ui.Messages.Count == 2));
			Assert.True(ui.Get(() => ui.Form.Visible));
			Assert.Equal(new[] { Confirmation, Confirmation }, ui.Messages.ConvertAll(m => m.Trim()));
			// Dispose closes it once more, answers OK, and fails unless the window closes.
		}
	}

	[Fact]
	public void ExitWhileConnectedEndsTheProgram()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Connect();
			ui.Click("menuFileExit");
			Assert.True(ui.RunEnded(10000));
		}
	}

	[Fact]
	public void ReadmeHandsTheShippedReadmeToTheShell()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Readme_En.txt")));
			ui.Click("menuHelpReadme");
			// Mono cannot open a document: the program's own catch answers.
			Assert.True(ui.WaitForMessage("Readme file is not found."));
		}
	}

	[Fact]
	public void WebsiteGoesOnQuietlyWhereTheBrowserCannotStart()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpWebsite");
			Assert.True(ui.Get(() => ui.Form.Visible));
			// No message appears, and the window stays open even though no browser can be started.
			Assert.Empty(ui.Messages);
		}
	}

	[Fact]
	public void AboutShowsTheLightEdition()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpAbout");
			// The dialog is counted once it has appeared and closed again; its labels are then
			// read through Get.
			Assert.True(ui.WaitFor(() => ui.Dialogs.Count == 1 && !ui.Dialogs[0].Visible));
			Form about = ui.Dialogs[0];
			string[] labels = { "labelProduct", "labelEdition", "labelVersion", "labelCompany", "labelCopyright" };
			Assert.Equal(new[] { "CommChk", "Light Edition", "1.0 ( 1.0.0.0 )", "Telsano", "Copyright (C) Telsano. All rights reserved." },
				ui.Get(() => System.Array.ConvertAll(labels, n => about.Controls.Find(n, true)[0].Text)));
			Assert.NotNull(ui.Get(() => ((PictureBox)about.Controls.Find("pictureAppIcon", true)[0]).Image));
		}
	}
}
