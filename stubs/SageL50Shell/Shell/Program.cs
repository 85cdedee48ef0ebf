// Stand-in for the Sage 50 Accounts shell (its maker's host program, which is not to be had): it starts
// the add-on and opens each of its entry points from a menu.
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
            Application.Run(new MainForm());
        }
    }
}
