using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Obtaza.Windows.Forms.v2.Controls;

namespace Obtaza.Diagnostics.v2.Controls
{
    /// <summary>
    /// Read-only view of an HTML log file: its entry rows in a list, with a filter by entry type
    /// (the same filter the page's own script offers in a browser).
    /// </summary>
    public class HTMLogFileViewer : UserControlBase
    {
        #region Private Fields

        /// <summary>
        /// One entry row as HTMLLogFile writes it: a tr and six plain td cells (No, Time, Type,
        /// Message, ProcessName, Additional Notes). Header, footer and separator rows do not match.
        /// </summary>
        private static readonly Regex _entryRow = new Regex(
            "<tr[^>]*>" + String.Concat(Enumerable.Repeat(@"\s*<td>((?:[^<]|<br />)*)</td>", 6)) + @"\s*</tr>");

        private const string ALL_TYPES = "All";

        private readonly ComboBox _typeFilterComboBox = new ComboBox();
        private readonly ListView _entriesListView = new ListView();
        private readonly List<string[]> _entries = new List<string[]>();

        #endregion

        public HTMLogFileViewer()
        {
            Panel filterPanel = new Panel();
            filterPanel.Dock = DockStyle.Top;
            filterPanel.Height = 28;
            Label filterLabel = new Label();
            filterLabel.Text = "Show entries of type:";
            filterLabel.AutoSize = true;
            filterLabel.Location = new Point(3, 7);
            _typeFilterComboBox.Name = "typeFilterComboBox";
            _typeFilterComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            _typeFilterComboBox.Location = new Point(130, 3);
            _typeFilterComboBox.Width = 150;
            filterPanel.Controls.Add(filterLabel);
            filterPanel.Controls.Add(_typeFilterComboBox);

            _entriesListView.Name = "entriesListView";
            _entriesListView.Dock = DockStyle.Fill;
            _entriesListView.View = View.Details;
            _entriesListView.FullRowSelect = true;
            _entriesListView.GridLines = true;
            _entriesListView.Columns.Add("No", 40);
            _entriesListView.Columns.Add("Time", 65);
            _entriesListView.Columns.Add("Type", 100);
            _entriesListView.Columns.Add("Message", 350);
            _entriesListView.Columns.Add("Process Name", 150);
            _entriesListView.Columns.Add("Additional Notes", 300);

            Controls.Add(_entriesListView);
            Controls.Add(filterPanel);
        }

        #region Public Methods

        /// <summary>
        /// Fills the type filter (All, then each entry type) and docks the viewer in its parent.
        /// </summary>
        public void InitializeControl()
        {
            Dock = DockStyle.Fill;
            _typeFilterComboBox.Items.Add(ALL_TYPES);
            _typeFilterComboBox.Items.AddRange(Enum.GetNames(typeof(LogEntryTypeEnum)));
            _typeFilterComboBox.SelectedIndex = 0;
            _typeFilterComboBox.SelectedIndexChanged += new EventHandler(typeFilterComboBox_SelectedIndexChanged);
        }

        /// <summary>
        /// Reads the entries of the log file; null clears the viewer.
        /// </summary>
        public void RefreshControl(LogFile.LogFile logFile)
        {
            _entries.Clear();
            if (logFile != null)
            {
                foreach (Match m in _entryRow.Matches(File.ReadAllText(logFile.FullFileName)))
                {
                    string[] cells = new string[6];
                    for (int i = 0; i < 6; i++)
                    {
                        cells[i] = WebUtility.HtmlDecode(m.Groups[i + 1].Value.Replace("<br />", Environment.NewLine));
                    }
                    _entries.Add(cells);
                }
            }
            ShowEntries();
        }

        #endregion

        #region Private Methods

        private void typeFilterComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                ShowEntries();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Lists the entries of the chosen type, coloured as the page colours them.
        /// </summary>
        private void ShowEntries()
        {
            string type = Convert.ToString(_typeFilterComboBox.SelectedItem);
            _entriesListView.BeginUpdate();
            _entriesListView.Items.Clear();
            foreach (string[] cells in _entries)
            {
                if (type != ALL_TYPES && cells[2] != type)
                    continue;

                ListViewItem item = new ListViewItem(cells);
                switch (cells[2])
                {
                    case "Comment":
                        item.ForeColor = Color.Green;
                        break;
                    case "Warning":
                        item.ForeColor = Color.DarkOrange;
                        break;
                    case "Error":
                        item.ForeColor = Color.Red;
                        break;
                    case "UnexpectedError":
                        item.ForeColor = Color.Red;
                        item.Font = new Font(_entriesListView.Font, FontStyle.Bold);
                        break;
                }
                _entriesListView.Items.Add(item);
            }
            _entriesListView.EndUpdate();
        }

        #endregion
    }
}
