/*
 * Checks that the fourteen lists are written to the settings file on close and chosen again when
 * the next start reads that text, and that an unreadable value stops the load at that list.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CommChk;
using Xunit;

public class SettingsTests
{
	static readonly string[] Lists = { "comboPort", "comboBaudRate", "comboDataBits", "comboParity", "comboStopBits", "comboHandShake",
		"comboTimeOut", "comboThread", "comboDelimiter", "comboModeW", "comboModeR", "comboMin", "comboMax", "comboCondition" };

	static int[] Chosen(Ui ui)
	{
		return ui.Get(() => Lists.Select(n => ((ComboBox)ui.Find(n)).SelectedIndex).ToArray());
	}

	[Fact]
	public void TheListsAreSavedOnCloseAndChosenAgainAtStart()
	{
		// Min and max take 0x41 and 0x43 as indexes, since those lists run by byte value.
		int[] chosen = { 1, 12, 3, 2, 2, 1, 5, 1, 3, 4, 3, 0x41, 0x43, 2 };
		using (Ui ui = Ui.Start<FormMain>())
		{
			for (int i = 0; i < Lists.Length; i++)
			{
				ui.Select(Lists[i], chosen[i]);
			}
		}
		using (Ui ui = Ui.Start<FormMain>(File.ReadAllText(Ui.IniPath)))
		{
			Assert.Equal(chosen, Chosen(ui));
		}
	}

	[Fact]
	public void ABadValueLeavesThatListAndTheOnesAfterItAtTheirDefaults()
	{
		using (Ui ui = Ui.Start<FormMain>("[User]\nPort=1\nBaudRate=12\nDataBits=x\nParity=2\n"))
		{
			// DataBits=x cannot be read, so DataBits keeps index 4 and Parity stays at 0 even
			// though its value is valid.
			Assert.Equal(new[] { 1, 12, 4, 0 }, Chosen(ui).Take(4));
		}
	}
}
