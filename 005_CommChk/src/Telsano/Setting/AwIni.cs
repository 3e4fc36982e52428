/*
 * Reads and writes section/key string values in one INI file through the Windows profile-string
 * API; the file path is fixed at construction.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Telsano.Setting {
public class AwIni {
	private string _fileName;
	[DllImport("kernel32.dll", EntryPoint = "GetPrivateProfileString", CharSet = CharSet.Ansi)]
	private static extern int apiGetPrivateProfileString(string lpAppName, string lpKeyName, string lpDefault, StringBuilder lpReturnedString, int nSize, string lpFileName);

	[DllImport("kernel32.dll", EntryPoint = "WritePrivateProfileString", CharSet = CharSet.Ansi)]
	private static extern int apiWritePrivateProfileString(string lpAppName, string lpKeyName, string lpString, string lpFileName);

	public AwIni(string fileName) {
		_fileName = fileName;
	}

	public AwIni() {
		// The default file sits beside the executable and is named after the product, with an .ini
		// extension.
		_fileName = Application.StartupPath + "\\" + Application.ProductName + ".ini";
	}

	public string GetValue(string section, string key, string defaultValue) {
		StringBuilder temp = new StringBuilder(256);

		// The 256-character buffer holds at most 255 characters plus the terminator, so longer
		// stored values come back truncated; a missing key yields defaultValue.
		apiGetPrivateProfileString(section, key, defaultValue, temp, 256, _fileName);
		return temp.ToString();
	}

	public void WriteValue(string section, string key, string value) {
		if (value == "") {
			apiWritePrivateProfileString(section, key, "", _fileName);
			return;
		}

		// Non-empty values are stored trimmed, so a value of only whitespace is written as empty.
		value = value.Trim();
		apiWritePrivateProfileString(section, key, value, _fileName);
	}
}
}
