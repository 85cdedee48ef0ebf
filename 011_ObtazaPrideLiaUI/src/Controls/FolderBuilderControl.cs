/*
 * Builds a set of folder paths from a chosen root folder, a folder name and a subfolder name for
 * each editor, and can create those folders on disk. Callers fill BrowseButtons, each editor
 * holding its subfolder name in Tag and having at least one data binding. They then call
 * InitializeControl, which wires up the change and build handlers. Edits to the root or name
 * editor rerun ctrl_Change, which rewrites every listed editor's text and pushes it to its
 * binding; the Build button then creates whichever of those paths are missing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Obtaza.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;

namespace Obtaza.PrideLia.UI.Controls
{
    public class FolderBuilderControl : UserControlBase
    {
        private string _defaultFolderName;
        private List<BrowseButtonEdit> _browseButtons;

        private IContainer components;
        private TextEdit textEdit1;
        private BrowseButtonEdit browseButtonEdit5;
        private SimpleButton buildButton;
        private GroupControl groupControl1;
        private LabelControl labelControl2;
        private LabelControl labelControl1;

        /// <summary>
        /// The getter reads only the name editor's flag; the setter also disables the root browser
        /// and the Build button, and ctrl_Change does nothing while it is true.
        /// </summary>
        public bool ReadOnly
        {
            get { return textEdit1.Properties.ReadOnly; }
            set
            {
                browseButtonEdit5.Enabled = !value;
                textEdit1.Properties.ReadOnly = value;
                buildButton.Enabled = !value;
            }
        }

        /// <summary>
        /// Created on first access, so it is never null; this control only reads the list and never
        /// adds to it.
        /// </summary>
        public List<BrowseButtonEdit> BrowseButtons
        {
            get
            {
                if (_browseButtons == null)
                {
                    _browseButtons = new List<BrowseButtonEdit>();
                }
                return _browseButtons;
            }
        }

        public FolderBuilderControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Handlers are attached here rather than in the constructor, so nothing reacts to edits
        /// until this runs, and each further call attaches them again. A null or empty name falls
        /// back to the built-in default.
        /// </summary>
        public void InitializeControl(string defaultFolderName)
        {
            this._defaultFolderName = defaultFolderName;
            if (string.IsNullOrEmpty(_defaultFolderName))
            {
                _defaultFolderName = "PrideLiaions (for Example Restaurants)";
            }
            browseButtonEdit5.EditValueChanged += new EventHandler(ctrl_Change);
            browseButtonEdit5.Validated += new EventHandler(ctrl_Change);
            textEdit1.EditValueChanged += new EventHandler(ctrl_Change);
            textEdit1.Validated += new EventHandler(ctrl_Change);
            buildButton.Click += new EventHandler(buildButton_Click);
        }

        /// <summary>
        /// Subscribed to both EditValueChanged and Validated on both editors, so it runs several
        /// times per edit; each run recomputes every path from scratch.
        /// </summary>
        private void ctrl_Change(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();
                if (ReadOnly) { return; }
                // Without a root no path is built, and the editors keep their old text.
                if (string.IsNullOrEmpty(browseButtonEdit5.Text)) { return; }
                if (string.IsNullOrEmpty(textEdit1.Text))
                {
                    textEdit1.Text = _defaultFolderName;
                }
                string root = browseButtonEdit5.Text.Trim();
                string sub1 = textEdit1.Text.Trim();
                // Only one trailing backslash is removed.
                if (root.EndsWith(@"\"))
                {
                    root = root.Substring(0, root.Length - 1);
                }
                foreach (BrowseButtonEdit button in this.BrowseButtons)
                {
                    string appendFolderName = string.Empty;
                    if (button.Tag != null)
                    {
                        appendFolderName = button.Tag.ToString();
                    }
                    // sub1 can be empty here only when the name was whitespace, because an empty
                    // name was already replaced by the default.
                    if (string.IsNullOrEmpty(sub1))
                    {
                        button.Text = string.Format(@"{0}\{1}", root, appendFolderName);
                    }
                    else
                    {
                        // Example: root C:\Data\ trimmed to C:\Data, name Shop and Tag Logs give
                        // C:\Data\Shop\Logs; a null Tag gives C:\Data\Shop\ with a trailing
                        // backslash.
                        button.Text = string.Format(@"{0}\{1}\{2}", root, sub1, appendFolderName);
                    }
                    // Pushes the new text to the first data binding at once; an editor with no
                    // bindings makes this throw, which ends the loop and goes to HandleError.
                    button.DataBindings[0].WriteValue();
                }
            }
            catch (Exception ex)
            {
                this.HandleError(ex);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        private void buildButton_Click(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();
                // Declining the prompt returns before any folder is touched, and the finally block
                // still restores the cursor.
                if (!MyMessageBox.IsConfirmed("Do you want to create the missing folders?"))
                {
                    return;
                }
                foreach (BrowseButtonEdit button in this.BrowseButtons)
                {
                    // This inner catch reports one failing path and lets the loop carry on with
                    // the next editor.
                    try
                    {
                        if (!System.IO.Directory.Exists(button.Text))
                        {
                            // CreateDirectory also creates any missing parent folders along the
                            // path.
                            System.IO.Directory.CreateDirectory(button.Text);
                        }
                    }
                    catch (Exception ex)
                    {
                        this.HandleError(new Exception(string.Format("Unable to create folder:{0}{1}{0}{0}Error Details:{0}{2}", System.Environment.NewLine, button.Text, ex.Message)));
                    }
                }
                MyMessageBox.Show("Folder have been created successfully!");
            }
            catch (Exception ex)
            {
                this.HandleError(ex);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.textEdit1 = new TextEdit();
            this.browseButtonEdit5 = new BrowseButtonEdit();
            this.buildButton = new SimpleButton();
            this.groupControl1 = new GroupControl();
            this.labelControl1 = new LabelControl();
            this.labelControl2 = new LabelControl();
            ((ISupportInitialize)(this.textEdit1.Properties)).BeginInit();
            ((ISupportInitialize)(this.browseButtonEdit5.Properties)).BeginInit();
            ((ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // textEdit1
            // 
            this.textEdit1.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
            this.textEdit1.Location = new Point(150, 52);
            this.textEdit1.Name = "textEdit1";
            this.textEdit1.Size = new Size(301, 20);
            this.textEdit1.TabIndex = 12;
            // 
            // browseButtonEdit5
            // 
            this.browseButtonEdit5.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
            this.browseButtonEdit5.BrowseType = BrowseButtonEditTypeEnum.BrowseFolders;
            this.browseButtonEdit5.Filter = null;
            this.browseButtonEdit5.Location = new Point(150, 26);
            this.browseButtonEdit5.Name = "browseButtonEdit5";
            this.browseButtonEdit5.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton()});
            this.browseButtonEdit5.ReadOnly = false;
            this.browseButtonEdit5.Size = new Size(382, 20);
            this.browseButtonEdit5.TabIndex = 11;
            this.browseButtonEdit5.Title = null;
            // 
            // buildButton
            // 
            this.buildButton.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.buildButton.Location = new Point(457, 52);
            this.buildButton.Name = "buildButton";
            this.buildButton.Size = new Size(75, 23);
            this.buildButton.TabIndex = 13;
            this.buildButton.Text = "Build";
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.labelControl2);
            this.groupControl1.Controls.Add(this.labelControl1);
            this.groupControl1.Controls.Add(this.browseButtonEdit5);
            this.groupControl1.Controls.Add(this.buildButton);
            this.groupControl1.Controls.Add(this.textEdit1);
            this.groupControl1.Dock = DockStyle.Fill;
            this.groupControl1.Location = new Point(0, 0);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new Size(537, 80);
            this.groupControl1.TabIndex = 14;
            this.groupControl1.Text = "Default Folder Builder";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new Point(5, 29);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new Size(139, 13);
            this.labelControl1.TabIndex = 14;
            this.labelControl1.Text = "Select a root folder location :";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new Point(5, 55);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new Size(128, 13);
            this.labelControl2.TabIndex = 15;
            this.labelControl2.Text = "Select a root folder name :";
            // 
            // FolderBuilderControl
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.groupControl1);
            this.Name = "FolderBuilderControl";
            this.Size = new Size(537, 80);
            ((ISupportInitialize)(this.textEdit1.Properties)).EndInit();
            ((ISupportInitialize)(this.browseButtonEdit5.Properties)).EndInit();
            ((ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            this.groupControl1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
