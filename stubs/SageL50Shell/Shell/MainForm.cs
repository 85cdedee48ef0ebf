// Stand-in for the Sage 50 Accounts shell: its main window, with a menu per module of the add-on.
using System;
using System.Windows.Forms;

namespace SageL50Shell
{
    public class MainForm : Form
    {
        private readonly MenuStrip _menu = new MenuStrip();

        public MainForm()
        {
            Text = "Sage 50 Accounts";
            Width = 1024;
            Height = 700;
            IsMdiContainer = true;
            MainMenuStrip = _menu;

            ToolStripMenuItem file = AddMenu("&File");
            file.DropDownItems.Add("E&xit", null, (s, e) => Close());
            AddMenu("&Retail");
            AddMenu("Fra&nchise");
            AddMenu("Re&ports");
            AddMenu("&Tools");
            Controls.Add(_menu);
        }

        private ToolStripMenuItem AddMenu(string text)
        {
            var item = new ToolStripMenuItem(text);
            _menu.Items.Add(item);
            return item;
        }

        /// <summary>Adds an entry point of the add-on to a module's menu; errors are shown, not thrown.</summary>
        internal void AddEntry(string menu, string text, Action open)
        {
            foreach (ToolStripMenuItem item in _menu.Items)
                if (item.Text.Replace("&", "") == menu)
                    item.DropDownItems.Add(text, null, (s, e) =>
                    {
                        try { open(); }
                        catch (Exception ex) { MessageBox.Show(this, ex.ToString(), text, MessageBoxButtons.OK, MessageBoxIcon.Error); }
                    });
        }
    }
}
