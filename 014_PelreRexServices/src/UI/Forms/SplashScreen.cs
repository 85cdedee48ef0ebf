/*
 * Shows a modeless "please wait" window while the caller works. The static _current ensures there
 * is only one at a time; close it with CloseSplashScreen.
 */
using System.Drawing;
using System.Windows.Forms;

namespace PelreRex.UI.Forms
{
	/// <summary>A small window shown while the licence is checked.</summary>
	public class SplashScreen : Form
	{
		private static SplashScreen _current;

		public SplashScreen()
		{
			FormBorderStyle = FormBorderStyle.FixedSingle;
			ControlBox = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterScreen;
			ClientSize = new Size(320, 80);
			Controls.Add(new Label { Text = "Checking your licence, please wait...", Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter });
		}

		public static void ShowSplashScreen()
		{
			// A second call while one is showing does nothing.
			if (_current != null)
			{
				return;
			}
			_current = new SplashScreen();
			_current.Show();
			// Lets the window paint before the caller's blocking work starts.
			Application.DoEvents();
		}

		public static void CloseSplashScreen()
		{
			_current?.Close();
			// Clearing the field lets the next ShowSplashScreen create a new window.
			_current = null;
		}
	}
}
