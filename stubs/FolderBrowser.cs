// Stand-in for the outside sample class Microsoft.Samples.WinForms.Extras.FolderBrowser, which no
// package registry serves. It holds only the members that MainForm calls and hands the work on to
// System.Windows.Forms.FolderBrowserDialog.
using System.Windows.Forms;

namespace Microsoft.Samples.WinForms.Extras
{
	public class FolderBrowser
	{
		public string Description;
		/// <summary>
		/// FolderBrowserDialog selects folders only; the value is kept and not used.
		/// </summary>
		public bool SelectFiles;
		public string DirectoryPath;

		public DialogResult ShowDialog()
		{
			using (FolderBrowserDialog dialog = new FolderBrowserDialog())
			{
				dialog.Description = Description;
				DialogResult result = dialog.ShowDialog();
				DirectoryPath = dialog.SelectedPath;
				return result;
			}
		}
	}
}
