using System;
using System.Globalization;
using System.Windows.Forms;
using Xunit;

/// <summary>What a user does over and over in the serial tests.</summary>
static class Steps
{
	/// <summary>Waits until the Thread OFF loop has returned: the harness's calls then no longer run
	/// inside its DoEvents. A close or connect that lands there under Mono nests in the loop.</summary>
	public static void LoopEnded(Ui ui)
	{
		Assert.True(ui.WaitFor(() => !Environment.StackTrace.Contains("beginCommLoop")), "the loop goes on");
	}

	/// <summary>Waits for a message box and for it to be gone: while a modal dialog is open the
	/// window is disabled, and Mono drops a close or a click that comes then.</summary>
	public static void Shown(Ui ui, string message, int milliseconds = 5000)
	{
		Assert.True(ui.WaitForMessage(message, milliseconds), "no message " + message);
		Assert.True(ui.WaitFor(() => ui.Form.Enabled), "the message stays");
	}

	public static void Send(Ui ui, string text)
	{
		ui.Type("textDataW", text);
		ui.Click("buttonWrite");
	}

	/// <summary>Picks a list item after entering the list, as a user does with the mouse.</summary>
	public static void Choose(Ui ui, string name, int index)
	{
		ui.Do(() =>
		{
			ComboBox box = (ComboBox)ui.Find(name);
			box.Focus();
			box.SelectedIndex = index;
		});
	}

	public static int Count(Ui ui, string label)
	{
		return int.Parse(ui.Text(label), NumberStyles.AllowThousands, CultureInfo.InvariantCulture);
	}
}
