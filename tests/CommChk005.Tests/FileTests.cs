/*
 * Covers the File menu's load, save and cancel for both boxes, the saving and reloading of the
 * fourteen list choices, and Exit with and without a connection. File dialog answers come from the
 * harness's Answers queue, where an empty answer acts as cancel. Every test goes through one
 * temporary file, which each test writes or deletes first. The checks on the boxes and on answered
 * messages reuse SerialTests.Shows and SerialTests.Answered.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CommChk;
using Xunit;

/// <summary>Job 11 (File menu), 12 (settings) and 13 (Exit).</summary>
public class FileTests
{
	static readonly string DataPath = Path.Combine(Path.GetTempPath(), "commchk005-data.bin");

	[Theory]
	[InlineData("menuFileOpenW", "textDataW", "labelBytesW")]
	[InlineData("menuFileOpenR", "textDataR", "labelBytesR")]
	public void LoadShowsTheFileBytesAndTheirNumber(string menu, string box, string counter)
	{
		// Bytes 00 and FF test both ends of the range; each shows as two hex digits and a space.
		File.WriteAllBytes(DataPath, new byte[] { 0x41, 0x00, 0xFF });
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Answers.Enqueue(DataPath);
			ui.Click(menu);
			SerialTests.Shows(ui, box, "41 00 FF ");
			Assert.Equal("3", ui.Text(counter));
		}
	}

	[Theory]
	[InlineData("menuFileSaveW", "textDataW", "Saved send data.")]
	[InlineData("menuFileSaveR", "textDataR", "Saved receive data.")]
	public void SaveFormatsAndReplacesTheFile(string menu, string box, string message)
	{
		File.WriteAllBytes(DataPath, new byte[] { 1, 2, 3, 4, 5 });
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Answers.Enqueue(DataPath);
			// The doubled space and the bad token 4G check that a save reformats: 4G turns into 00
			// and the spaces collapse, giving "41 00 ".
			ui.Type(box, "41  4G");
			ui.Click(menu);
			Assert.True(ui.WaitForMessage(message, 15000));
			SerialTests.Shows(ui, box, "41 00 ");
			// The file holds exactly two bytes; the five written before are gone.
			Assert.Equal(new byte[] { 0x41, 0x00 }, File.ReadAllBytes(DataPath));
		}
	}

	[Theory]
	[InlineData("menuFileOpenW")]
	[InlineData("menuFileSaveW")]
	public void CancelInTheFileDialogChangesNothing(string menu)
	{
		File.Delete(DataPath);
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Answers.Enqueue("");
			ui.Type("textDataW", "41");
			ui.Click(menu);
			// The answer being used and the window being enabled again show that the dialog has
			// closed.
			Assert.True(ui.WaitFor(() => ui.Answers.Count == 0 && ui.Form.Enabled, 15000));
			// The counter still reads 1 for the typed 41, so neither the cancelled load nor the
			// cancelled save touched the box.
			Assert.Equal("1", ui.Text("labelBytesW"));
			Assert.Empty(ui.Messages.FindAll(m => m.StartsWith("Saved")));
		}
		Assert.False(File.Exists(DataPath));
	}

	static readonly string[] Lists = { "comboPort", "comboBaudRate", "comboDataBits", "comboParity", "comboStopBits", "comboHandShake",
		"comboTimeOut", "comboThread", "comboDelimiter", "comboModeW", "comboModeR", "comboMin", "comboMax", "comboCondition" };

	static int[] Chosen(Ui ui)
	{
		return ui.Get(() => Lists.Select(n => ((ComboBox)ui.Find(n)).SelectedIndex).ToArray());
	}

	[Fact]
	public void SettingsAreSavedOnCloseAndChosenAgainAtStart()
	{
		// Min and max take 0x41 and 0x43 as indexes, since those lists run by byte value.
		int[] chosen = { 3, 12, 3, 2, 2, 1, 5, 1, 3, 4, 3, 0x41, 0x43, 4 };
		using (Ui ui = Ui.Start<FormMain>())
		{
			for (int i = 0; i < Lists.Length; i++)
			{
				ui.Select(Lists[i], chosen[i]);
			}
			// Waiting until every list shows its choice makes sure the selections have taken
			// before dispose closes the window and the settings are written.
			Assert.True(ui.WaitFor(() => Chosen(ui).SequenceEqual(chosen)));
		}
		using (Ui ui = Ui.Start<FormMain>(File.ReadAllText(Ui.IniPath)))
		{
			Assert.Equal(chosen, Chosen(ui));
		}
	}

	[Fact]
	public void ABadIniValueLeavesThatListAndTheOnesAfterItAtTheirDefaults()
	{
		using (Ui ui = Ui.Start<FormMain>("[User]\r\nPort=2\r\nBaudRate=12\r\nDataBits=x\r\nParity=2\r\n"))
		{
			// Port and BaudRate load, but DataBits=x stops the load. DataBits keeps 4, Parity
			// keeps 0 despite its valid value, and the rest keep their defaults, such as TimeOut
			// at 3 and Max at 255.
			Assert.Equal(new[] { 2, 12, 4, 0, 0, 0, 3, 0, 0, 0, 0, 0, 255, 0 }, Chosen(ui));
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
	public void ExitAsksAndCancelKeepsTheWindow()
	{
		using (Ui ui = Ui.Start<FormMain>())
		{
			ui.Answers.Enqueue("Cancel");
			ui.Click("menuFileExit");
			Assert.True(ui.WaitForMessage("Do you permit of closing this software?"));
			// Waiting for an empty queue and for SerialTests.Answered shows the Cancel was used
			// before the window is checked as still open.
			Assert.True(ui.WaitFor(() => ui.Answers.Count == 0 && SerialTests.Answered()));
			Assert.False(ui.Closed);
			ui.Click("menuFileExit");
			// Nothing is queued for the second Exit, and the test expects the window to close
			// within twenty seconds.
			Assert.True(System.Threading.SpinWait.SpinUntil(() => ui.Closed, 20000));
		}
	}
}
