// Stand-in for the Sage 50 Accounts shell (its maker's host program, which is not to be had): it opens
// the add-on's database and the Sage company, starts the add-on and opens each of its entry points
// from a menu.
using System;
using System.Windows.Forms;

namespace SageL50Shell
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            try
            {
                AddIn.Start();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "The add-on could not be started", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            Application.Run(new MainForm());
            AddIn.Stop();
        }
    }
}
