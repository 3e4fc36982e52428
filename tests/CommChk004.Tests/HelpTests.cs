/*
 * Checks Exit, the Readme and Website items, the update check and About, for the edition that
 * starts behind the licence dialog. The update check reads a file under the harness's site
 * directory. Tests that change that file or the default web proxy restore it in a finally block,
 * so later tests see the shipped state.
 */
using System.IO;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using CommChk;
using Xunit;

public class HelpTests
{
	/// <summary>
	/// The release file the update check is expected to read; TheSameVersionIsTheLatest rewrites it
	/// and puts it back.
	/// </summary>
	static readonly string UpdateFile = Path.Combine(Ui.SiteDir, "en", "update", "00000000-0000-0000-0000-000000000000.txt");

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
	public void ExitAsksFirstAndCancelKeepsTheWindow()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Answers.Enqueue("Cancel");
			ui.Click("menuFileExit");
			Steps.Shown(ui, "Do you permit of closing this software?");
			Assert.True(ui.Get(() => ui.Form.Visible));
			ui.Click("menuFileExit");
			// No second Cancel is queued, and the test expects the window to close within five
			// seconds.
			Assert.True(SpinWait.SpinUntil(() => ui.Closed, 5000));
			// Both Exit clicks asked before anything closed.
			Assert.Equal(2, ui.Messages.FindAll(m => m.StartsWith("Do you permit")).Count);
		}
	}

	[Fact]
	public void ReadmeIsShippedAndHandedToProcessStart()
	{
		Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Readme_En.txt")));
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpReadme");
			// Mono cannot open a document (DESIGN.md): Process.Start fails into the code's own message.
			Steps.Shown(ui, "Readme file is not found.");
		}
	}

	[Fact]
	public void WebsiteEndsQuietly()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpWebsite");
			Assert.True(ui.WaitFor(() => true));
			// The one expected message is the licence notice shown at start; the Website item adds
			// none.
			Assert.Single(ui.Messages);
		}
	}

	[Fact]
	public void ANewerReleaseIsShownAndOffered()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpUpdateCheck");
			Steps.Shown(ui, "The latest release was found.");
			// Index 1, because the licence notice shown at start is at index 0.
			string message = ui.Messages[1];
			Assert.Contains("Updated Date: 2026/12/01", message);
			Assert.Contains("Latest Version: 1.1.0.0", message);
			Assert.Contains("Serial port list is faster.", message);
			// The download question ends the message, padded with spaces.
			Assert.EndsWith("Do you download?      ", message);
		}
	}

	[Fact]
	public void TheSameVersionIsTheLatest()
	{
		string shipped = File.ReadAllText(UpdateFile);
		try
		{
			File.WriteAllText(UpdateFile, shipped.Replace("Version=1.1.0.0", "Version=1.0.0.0"));
			using (Ui ui = Ui.Start<FormMain>())
			{
				ui.Click("menuHelpUpdateCheck");
				Steps.Shown(ui, "This software is the latest.");
			}
		}
		finally
		{
			File.WriteAllText(UpdateFile, shipped);
		}
	}

	[Fact]
	public void AnUnreachableSiteCanNotConfirm()
	{
		IWebProxy proxy = WebRequest.DefaultWebProxy;
		try
		{
			// A proxy on port 9 of the local host makes the request fail; the longer wait below
			// allows for that failure.
			WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:9");
			using (Ui ui = Ui.Start<FormMain>())
			{
				ui.Click("menuHelpUpdateCheck");
				Steps.Shown(ui, "Can not confirm the latest release.", 30000);
			}
		}
		finally
		{
			WebRequest.DefaultWebProxy = proxy;
		}
	}

	[Fact]
	public void AboutShowsProductEditionVersionCompanyAndIcon()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpAbout");
			// Two waits are needed: the About dialog must have been created, and the main window
			// enabled again once the dialog has closed.
			Assert.True(ui.WaitFor(() => ui.Dialogs.Exists(d => d.GetType().Name == "FormDlgAbout")));
			Assert.True(ui.WaitFor(() => ui.Form.Enabled));
			Form about = ui.Dialogs.Find(d => d.GetType().Name == "FormDlgAbout");
			string[] labels = { "labelProduct", "labelEdition", "labelVersion", "labelCompany", "labelCopyright" };
			Assert.Equal(new[] { "CommChk", "Professional Edition", "1.0 ( 1.0.0.0 )", "Telsano", "Copyright (C) Telsano. All rights reserved." },
				ui.Get(() => System.Array.ConvertAll(labels, n => about.Controls.Find(n, true)[0].Text)));
			Assert.NotNull(ui.Get(() => ((PictureBox)about.Controls.Find("pictureAppIcon", true)[0]).Image));
		}
	}
}
