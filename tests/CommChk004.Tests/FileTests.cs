/*
 * Checks the File menu's load, save and cancel paths for both boxes against one temporary file.
 * The harness's Answers queue supplies the path the file dialog returns, and an empty answer acts
 * as cancel.
 */
using System.IO;
using CommChk;
using Xunit;

public class FileTests
{
	static readonly string DataPath = Path.Combine(Path.GetTempPath(), "commchk004-data.bin");

	[Theory]
	[InlineData("W")]
	[InlineData("R")]
	public void LoadShowsTheFilesBytesAndTheirNumber(string box)
	{
		File.WriteAllBytes(DataPath, new byte[] { 0x41, 0x42, 0x0D });
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Answers.Enqueue(DataPath);
			ui.Click("menuFileOpen" + box);
			Assert.True(ui.WaitFor(() => ui.Find("textData" + box).Text == "41 42 0D "), ui.Text("textData" + box));
			Assert.Equal(3, Steps.Count(ui, "labelBytes" + box));
		}
	}

	[Theory]
	[InlineData("W", "send")]
	[InlineData("R", "receive")]
	public void SaveFormatsAndReplacesTheFile(string box, string what)
	{
		File.WriteAllBytes(DataPath, new byte[] { 1, 2, 3, 4, 5 });
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Answers.Enqueue(DataPath);
			// 4G is not hex, so formatting before the save turns it into 00.
			ui.Type("textData" + box, "41 4G");
			ui.Click("menuFileSave" + box);
			Steps.Shown(ui, "Saved " + what + " data.");
			Assert.Equal("41 00 ", ui.Text("textData" + box));
		}
		// The file holds exactly the two formatted bytes; the five written before are replaced.
		Assert.Equal(new byte[] { 0x41, 0x00 }, File.ReadAllBytes(DataPath));
	}

	[Theory]
	[InlineData("menuFileOpenW")]
	[InlineData("menuFileSaveR")]
	public void CancelInTheFileDialogChangesNothing(string menu)
	{
		// Deleting the file first lets the last assertion show that a cancelled save wrote
		// nothing.
		File.Delete(DataPath);
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Answers.Enqueue("");
			ui.Type("textDataW", "01");
			ui.Click(menu);
			// The answer being used and the window being enabled again show that the dialog has
			// come and gone.
			Assert.True(ui.WaitFor(() => ui.Answers.Count == 0 && ui.Form.Enabled));
			Assert.Equal("01", ui.Text("textDataW"));
			Assert.Empty(ui.Messages.FindAll(m => m.StartsWith("Saved")));
		}
		Assert.False(File.Exists(DataPath));
	}
}
