using System;
using System.Windows.Forms;

namespace Telsano.IO {
public class AwFileDialog {
	/// <summary>
	/// Shows the open dialog and returns the chosen path, or "" when the user cancels.
	/// </summary>
	public static string GetOpenFileName(string title, string initialDirectory, string filter) {
		using (OpenFileDialog dlg = new OpenFileDialog()) {
			dlg.Title = title;
			dlg.InitialDirectory = initialDirectory;
			dlg.Filter = filter;
			if (dlg.ShowDialog() != DialogResult.OK) {
				return "";
			}
			return dlg.FileName;
		}
	}

	/// <summary>
	/// Shows the save dialog and returns the chosen path, or "" when the user cancels. The dialog
	/// asks before an existing file is replaced.
	/// </summary>
	public static string GetSaveFileName(string title, string initialDirectory, string fileName, string filter) {
		using (SaveFileDialog dlg = new SaveFileDialog()) {
			dlg.Title = title;
			dlg.InitialDirectory = initialDirectory;
			dlg.FileName = fileName;
			dlg.Filter = filter;
			if (dlg.ShowDialog() != DialogResult.OK) {
				return "";
			}
			return dlg.FileName;
		}
	}
}
}
