/*
 * Checks the Help menu: the readme and website items, the update check against rewritten copies of
 * the site's update file and against an unreachable site, and the About dialog. Each update case
 * saves the shipped file text and writes it back in finally. The proxy test restores the default
 * web proxy the same way, so later tests start from the shipped state.
 */
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using CommChk;
using Xunit;

/// <summary>Jobs 15 to 18: the Help menu.</summary>
public class HelpTests
{
	static readonly string UpdateFile = Path.Combine(Ui.SiteDir, "en", "update", "00000000-0000-0000-0000-000000000000.txt");

	// Mono cannot shell-execute a document (DESIGN.md), so the call ends in the code's catch.
	[Fact]
	public void ReadmeIsShippedBesideTheProgramAndHandedToProcessStart()
	{
		Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Readme_En.txt")));
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpReadme");
			Assert.True(ui.WaitForMessage("Readme file is not found."));
		}
	}

	[Fact]
	public void WebsiteEndsQuietly()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpWebsite");
			// The message count must not rise past one within a second of the click.
			Assert.False(ui.WaitFor(() => ui.Messages.Count > 1, 1000));
		}
	}

	[Theory]
	[InlineData(null, "The latest release was found.      \r\n\r\nUpdated Date: 2026/12/01\r\nLatest Version: 1.1.0.0\r\n\r\nSerial port list is faster.\r\n\r\nDo you download?")]
	[InlineData("[Data]\nDate=2027/01/02\nVersion=2.0.0.0\n", "The latest release was found.      \r\n\r\nUpdated Date: 2027/01/02\r\nLatest Version: 2.0.0.0")]
	[InlineData("[Data]\nVersion=1.0.0.0\nURL=http://www.telsano.example/\n", "This software is the latest.")]
	[InlineData("[Data]\nDate=2027/01/02\n", "Can not confirm the latest release.")]
	public void CheckLatestReleaseShowsWhatTheSiteAnswers(string update, string message)
	{
		string shipped = File.ReadAllText(UpdateFile);
		try
		{
			if (update != null)
			{
				File.WriteAllText(UpdateFile, update);
			}
			using (Ui ui = Ui.Start<FormMain>())
			{
				ui.Click("menuHelpUpdateCheck");
				// On failure, every message shown so far is listed, joined by |.
				Assert.True(ui.WaitForMessage(message, 15000), string.Join("|", ui.Messages));
				// Waiting for SerialTests.Answered lets the message box close before the window is
				// disposed.
				Assert.True(ui.WaitFor(SerialTests.Answered));
			}
		}
		finally
		{
			File.WriteAllText(UpdateFile, shipped);
		}
	}

	[Fact]
	public void CheckLatestReleaseCannotConfirmWhenTheSiteIsUnreachable()
	{
		IWebProxy proxy = WebRequest.DefaultWebProxy;
		// Port 1 on the local host is expected to refuse the connection, so the request fails and
		// the check cannot confirm.
		WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:1/");
		try
		{
			using (Ui ui = Ui.Start<FormMain>())
			{
				ui.Click("menuHelpUpdateCheck");
				Assert.True(ui.WaitForMessage("Can not confirm the latest release.", 15000), string.Join("|", ui.Messages));
				Assert.True(ui.WaitFor(SerialTests.Answered));
			}
		}
		finally
		{
			WebRequest.DefaultWebProxy = proxy;
		}
	}

	[Fact]
	public void AboutShowsProductEditionVersionCompanyCopyrightAndIcon()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Click("menuHelpAbout");
			// Index 1, because the list also holds the dialog shown at start; About is read once
			// it has closed.
			Assert.True(ui.WaitFor(() => ui.Dialogs.Count == 2 && !ui.Dialogs[1].Visible));
			Form about = ui.Dialogs[1];
			string[] labels = { "labelProduct", "labelEdition", "labelVersion", "labelCompany", "labelCopyright" };
			Assert.Equal(new[] { "CommChk", "Professional Edition", "1.0 ( 1.0.0.0 )", "Telsano", "Copyright (C) Telsano. All rights reserved." },
				ui.Get(() => labels.Select(n => about.Controls.Find(n, true)[0].Text).ToArray()));
			Assert.NotNull(ui.Get(() => ((PictureBox)about.Controls.Find("pictureAppIcon", true)[0]).Image));
		}
	}
}
