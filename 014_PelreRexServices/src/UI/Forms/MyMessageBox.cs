/*
 * Wraps MessageBox.Show with a single OK button and the fixed caption; the three methods differ
 * only by icon.
 */
using System.Windows.Forms;

namespace PelreRex.UI.Forms
{
	/// <summary>The licence client's message boxes.</summary>
	public static class MyMessageBox
	{
		private const string CAPTION = "Licence";

		public static void Show(string message)
		{
			MessageBox.Show(message, CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		public static void Warning(string message)
		{
			MessageBox.Show(message, CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		public static void ErrorBox(string message)
		{
			MessageBox.Show(message, CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
	}
}
