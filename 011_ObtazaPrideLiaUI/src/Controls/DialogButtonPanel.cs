/*
 * Shows a strip of dialog buttons docked to the bottom of its form, and reports each press through
 * one event. A layout value decides which buttons are visible. The constructor tags every
 * SimpleButton with its DialogButtonEnum value and routes all ten Click events to button_Click.
 * That handler reads the tag back, raises ButtonClick, and closes the hosting form for No, Cancel,
 * Close and Abort. Setting ButtonLayout stores the value and calls RefreshLayout, which shows or
 * hides the panel wrapping each button; because every panel is docked right, hidden panels drop
 * out and the rest close up against the right edge.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using DevExpress.XtraEditors;

namespace Obtaza.PrideLia.UI.Controls
{
    public class DialogButtonPanel : UserControl
    {
        /// <summary>
        /// Current layout, read by RefreshLayout; change it through ButtonLayout, or the buttons on
        /// screen will not follow the new value.
        /// </summary>
        private DialogButtonPanelLayoutEnum _layout;

        private IContainer components;
        private Panel closePanel;
        private SimpleButton closeButton;
        private Panel cancelPanel;
        private SimpleButton cancelButton;
        private Panel noPanel;
        private SimpleButton noButton;
        private Panel retryPanel;
        private SimpleButton retryButton;
        private Panel abortPanel;
        private SimpleButton abortButton;
        private Panel okPanel;
        private SimpleButton okButton;
        private Panel yesPanel;
        private SimpleButton yesButton;
        private Panel savePanel;
        private SimpleButton saveButton;
        private Panel acceptPanel;
        private SimpleButton acceptButton;
        private Panel applyPanel;
        private SimpleButton applyButton;

        /// <summary>
        /// Raised in button_Click before any automatic close, so handlers run while the form is
        /// still open; if a handler throws, the exception is caught there and the form stays open.
        /// </summary>
        public event ButtonClickEventHandler ButtonClick;

        protected void OnButtonClick(DialogButtonPanelClickEventArgs e)
        {
            if (ButtonClick != null)
            {
                ButtonClick(this, e);
            }
        }

        /// <summary>
        /// The setter re-applies visibility every time, even when the value has not changed.
        /// </summary>
        public DialogButtonPanelLayoutEnum ButtonLayout
        {
            get { return _layout; }
            set
            {
                _layout = value;
                RefreshLayout();
            }
        }


        public DialogButtonPanel()
        {
            InitializeComponent();

            // button_Click casts these tags back to DialogButtonEnum, so every button wired to
            // button_Click needs one.
            applyButton.Tag = DialogButtonEnum.Apply;
            abortButton.Tag = DialogButtonEnum.Abort;
            acceptButton.Tag = DialogButtonEnum.Accept;
            cancelButton.Tag = DialogButtonEnum.Cancel;
            closeButton.Tag = DialogButtonEnum.Close;
            noButton.Tag = DialogButtonEnum.No;
            okButton.Tag = DialogButtonEnum.Ok;
            retryButton.Tag = DialogButtonEnum.Retry;
            saveButton.Tag = DialogButtonEnum.Save;
            yesButton.Tag = DialogButtonEnum.Yes;

            // CloseOnly is the default, so a new panel shows only the Close button.
            _layout = DialogButtonPanelLayoutEnum.CloseOnly;
            RefreshLayout();
            this.Dock = DockStyle.Bottom;

            applyButton.Click += new EventHandler(button_Click);
            abortButton.Click += new EventHandler(button_Click);
            acceptButton.Click += new EventHandler(button_Click);
            cancelButton.Click += new EventHandler(button_Click);
            closeButton.Click += new EventHandler(button_Click);
            noButton.Click += new EventHandler(button_Click);
            okButton.Click += new EventHandler(button_Click);
            retryButton.Click += new EventHandler(button_Click);
            saveButton.Click += new EventHandler(button_Click);
            yesButton.Click += new EventHandler(button_Click);
        }

        /// <summary>
        /// Asks the matching SimpleButton to perform a click, which reaches button_Click through
        /// the same Click subscription as a user press; values not in the switch do nothing.
        /// </summary>
        public void PerformClick(DialogButtonEnum button)
        {
            switch (button)
            {
                case DialogButtonEnum.Accept: acceptButton.PerformClick(); return;
                case DialogButtonEnum.Apply: applyButton.PerformClick(); return;
                case DialogButtonEnum.Yes: yesButton.PerformClick(); return;
                case DialogButtonEnum.Ok: okButton.PerformClick(); return;
                case DialogButtonEnum.Save: saveButton.PerformClick(); return;
                case DialogButtonEnum.No: noButton.PerformClick(); return;
                case DialogButtonEnum.Cancel: cancelButton.PerformClick(); return;
                case DialogButtonEnum.Close: closeButton.PerformClick(); return;
                case DialogButtonEnum.Abort: abortButton.PerformClick(); return;
                case DialogButtonEnum.Retry: retryButton.PerformClick(); return;
            }
        }

        private void button_Click(object sender, EventArgs e)
        {
            try
            {
                // The sender is one of the ten buttons, and its Tag was set in the constructor.
                DialogButtonEnum button = (DialogButtonEnum)((SimpleButton)sender).Tag;
                OnButtonClick(new DialogButtonPanelClickEventArgs(button));
                switch (button)
                {
                    // For No, Cancel, Close and Abort the panel closes its form itself once
                    // ButtonClick has returned; for every other button, closing is left to the
                    // ButtonClick handlers.
                    case DialogButtonEnum.No:
                    case DialogButtonEnum.Cancel:
                    case DialogButtonEnum.Close:
                    case DialogButtonEnum.Abort:
                        this.FindForm().Close();
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // Only the message text is passed on, not the exception object.
                Obtaza.PrideLia.UI.Forms.AdvancedErrorMessageForm.HandleHerror(ex.Message);
            }
        }

        /// <summary>
        /// Each panel's visibility is worked out on its own from _layout, and Cancel and Close
        /// never show together because no layout appears in both lists. Example: YesNoCancel makes
        /// yesPanel, noPanel and cancelPanel visible and hides the other seven; a layout named in
        /// no expression hides all ten.
        /// </summary>
        private void RefreshLayout()
        {
            applyPanel.Visible = _layout == DialogButtonPanelLayoutEnum.ApplyCancel || _layout == DialogButtonPanelLayoutEnum.ApplyClose;
            acceptPanel.Visible = _layout == DialogButtonPanelLayoutEnum.AcceptCancel || _layout == DialogButtonPanelLayoutEnum.AcceptClose;
            savePanel.Visible = _layout == DialogButtonPanelLayoutEnum.SaveCancel || _layout == DialogButtonPanelLayoutEnum.SaveClose;
            yesPanel.Visible = _layout == DialogButtonPanelLayoutEnum.YesCancel || _layout == DialogButtonPanelLayoutEnum.YesNo || _layout == DialogButtonPanelLayoutEnum.YesNoCancel;
            okPanel.Visible = _layout == DialogButtonPanelLayoutEnum.OkCancel;
            abortPanel.Visible = _layout == DialogButtonPanelLayoutEnum.AbortRetryCancel;
            retryPanel.Visible = _layout == DialogButtonPanelLayoutEnum.AbortRetryCancel;
            noPanel.Visible = _layout == DialogButtonPanelLayoutEnum.YesNo || _layout == DialogButtonPanelLayoutEnum.YesNoCancel;
            cancelPanel.Visible = _layout == DialogButtonPanelLayoutEnum.AbortRetryCancel ||
                                  _layout == DialogButtonPanelLayoutEnum.AcceptCancel ||
                                  _layout == DialogButtonPanelLayoutEnum.ApplyCancel ||
                                  _layout == DialogButtonPanelLayoutEnum.OkCancel ||
                                  _layout == DialogButtonPanelLayoutEnum.SaveCancel ||
                                  _layout == DialogButtonPanelLayoutEnum.YesCancel ||
                                  _layout == DialogButtonPanelLayoutEnum.YesNoCancel;
            closePanel.Visible = _layout == DialogButtonPanelLayoutEnum.AcceptClose ||
                                 _layout == DialogButtonPanelLayoutEnum.ApplyClose ||
                                 _layout == DialogButtonPanelLayoutEnum.SaveClose ||
                                 _layout == DialogButtonPanelLayoutEnum.CloseOnly;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Panels are added with Apply first and Cancel last, and right-docked controls are laid
        /// out starting from the last one added. That puts Cancel at the right edge, then leftward
        /// Close, No, Retry, Abort, Ok, Yes, Save, Accept, Apply, as the design-time X positions
        /// show (cancelPanel at 849 + 82 = 931, the 934-pixel width minus 3 padding). Each panel's
        /// 7-pixel left padding leaves room for a 75-pixel button with a gap before it.
        /// </summary>
        private void InitializeComponent()
        {
            this.closePanel = new Panel();
            this.closeButton = new SimpleButton();
            this.cancelPanel = new Panel();
            this.cancelButton = new SimpleButton();
            this.noPanel = new Panel();
            this.noButton = new SimpleButton();
            this.retryPanel = new Panel();
            this.retryButton = new SimpleButton();
            this.abortPanel = new Panel();
            this.abortButton = new SimpleButton();
            this.okPanel = new Panel();
            this.okButton = new SimpleButton();
            this.yesPanel = new Panel();
            this.yesButton = new SimpleButton();
            this.savePanel = new Panel();
            this.saveButton = new SimpleButton();
            this.acceptPanel = new Panel();
            this.acceptButton = new SimpleButton();
            this.applyPanel = new Panel();
            this.applyButton = new SimpleButton();
            this.closePanel.SuspendLayout();
            this.cancelPanel.SuspendLayout();
            this.noPanel.SuspendLayout();
            this.retryPanel.SuspendLayout();
            this.abortPanel.SuspendLayout();
            this.okPanel.SuspendLayout();
            this.yesPanel.SuspendLayout();
            this.savePanel.SuspendLayout();
            this.acceptPanel.SuspendLayout();
            this.applyPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // closePanel
            // 
            this.closePanel.Controls.Add(this.closeButton);
            this.closePanel.Dock = DockStyle.Right;
            this.closePanel.Location = new Point(767, 3);
            this.closePanel.Name = "closePanel";
            this.closePanel.Padding = new Padding(7, 0, 0, 0);
            this.closePanel.Size = new Size(82, 23);
            this.closePanel.TabIndex = 0;
            // 
            // closeButton
            // 
            this.closeButton.Dock = DockStyle.Fill;
            this.closeButton.Location = new Point(7, 0);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new Size(75, 23);
            this.closeButton.TabIndex = 0;
            this.closeButton.Text = "Close";
            // 
            // cancelPanel
            // 
            this.cancelPanel.Controls.Add(this.cancelButton);
            this.cancelPanel.Dock = DockStyle.Right;
            this.cancelPanel.Location = new Point(849, 3);
            this.cancelPanel.Name = "cancelPanel";
            this.cancelPanel.Padding = new Padding(7, 0, 0, 0);
            this.cancelPanel.Size = new Size(82, 23);
            this.cancelPanel.TabIndex = 1;
            // 
            // cancelButton
            // 
            this.cancelButton.Dock = DockStyle.Fill;
            this.cancelButton.Location = new Point(7, 0);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(75, 23);
            this.cancelButton.TabIndex = 0;
            this.cancelButton.Text = "Cancel";
            // 
            // noPanel
            // 
            this.noPanel.Controls.Add(this.noButton);
            this.noPanel.Dock = DockStyle.Right;
            this.noPanel.Location = new Point(685, 3);
            this.noPanel.Name = "noPanel";
            this.noPanel.Padding = new Padding(7, 0, 0, 0);
            this.noPanel.Size = new Size(82, 23);
            this.noPanel.TabIndex = 2;
            // 
            // noButton
            // 
            this.noButton.Dock = DockStyle.Fill;
            this.noButton.Location = new Point(7, 0);
            this.noButton.Name = "noButton";
            this.noButton.Size = new Size(75, 23);
            this.noButton.TabIndex = 0;
            this.noButton.Text = "No";
            // 
            // retryPanel
            // 
            this.retryPanel.Controls.Add(this.retryButton);
            this.retryPanel.Dock = DockStyle.Right;
            this.retryPanel.Location = new Point(603, 3);
            this.retryPanel.Name = "retryPanel";
            this.retryPanel.Padding = new Padding(7, 0, 0, 0);
            this.retryPanel.Size = new Size(82, 23);
            this.retryPanel.TabIndex = 3;
            // 
            // retryButton
            // 
            this.retryButton.Dock = DockStyle.Fill;
            this.retryButton.Location = new Point(7, 0);
            this.retryButton.Name = "retryButton";
            this.retryButton.Size = new Size(75, 23);
            this.retryButton.TabIndex = 0;
            this.retryButton.Text = "Retry";
            // 
            // abortPanel
            // 
            this.abortPanel.Controls.Add(this.abortButton);
            this.abortPanel.Dock = DockStyle.Right;
            this.abortPanel.Location = new Point(521, 3);
            this.abortPanel.Name = "abortPanel";
            this.abortPanel.Padding = new Padding(7, 0, 0, 0);
            this.abortPanel.Size = new Size(82, 23);
            this.abortPanel.TabIndex = 4;
            // 
            // abortButton
            // 
            this.abortButton.Dock = DockStyle.Fill;
            this.abortButton.Location = new Point(7, 0);
            this.abortButton.Name = "abortButton";
            this.abortButton.Size = new Size(75, 23);
            this.abortButton.TabIndex = 0;
            this.abortButton.Text = "Abort";
            // 
            // okPanel
            // 
            this.okPanel.Controls.Add(this.okButton);
            this.okPanel.Dock = DockStyle.Right;
            this.okPanel.Location = new Point(439, 3);
            this.okPanel.Name = "okPanel";
            this.okPanel.Padding = new Padding(7, 0, 0, 0);
            this.okPanel.Size = new Size(82, 23);
            this.okPanel.TabIndex = 5;
            // 
            // okButton
            // 
            this.okButton.Dock = DockStyle.Fill;
            this.okButton.Location = new Point(7, 0);
            this.okButton.Name = "okButton";
            this.okButton.Size = new Size(75, 23);
            this.okButton.TabIndex = 0;
            this.okButton.Text = "Ok";
            // 
            // yesPanel
            // 
            this.yesPanel.Controls.Add(this.yesButton);
            this.yesPanel.Dock = DockStyle.Right;
            this.yesPanel.Location = new Point(357, 3);
            this.yesPanel.Name = "yesPanel";
            this.yesPanel.Padding = new Padding(7, 0, 0, 0);
            this.yesPanel.Size = new Size(82, 23);
            this.yesPanel.TabIndex = 6;
            // 
            // yesButton
            // 
            this.yesButton.Dock = DockStyle.Fill;
            this.yesButton.Location = new Point(7, 0);
            this.yesButton.Name = "yesButton";
            this.yesButton.Size = new Size(75, 23);
            this.yesButton.TabIndex = 0;
            this.yesButton.Text = "Yes";
            // 
            // savePanel
            // 
            this.savePanel.Controls.Add(this.saveButton);
            this.savePanel.Dock = DockStyle.Right;
            this.savePanel.Location = new Point(275, 3);
            this.savePanel.Name = "savePanel";
            this.savePanel.Padding = new Padding(7, 0, 0, 0);
            this.savePanel.Size = new Size(82, 23);
            this.savePanel.TabIndex = 7;
            // 
            // saveButton
            // 
            this.saveButton.Dock = DockStyle.Fill;
            this.saveButton.Location = new Point(7, 0);
            this.saveButton.Name = "saveButton";
            this.saveButton.Size = new Size(75, 23);
            this.saveButton.TabIndex = 0;
            this.saveButton.Text = "Save";
            // 
            // acceptPanel
            // 
            this.acceptPanel.Controls.Add(this.acceptButton);
            this.acceptPanel.Dock = DockStyle.Right;
            this.acceptPanel.Location = new Point(193, 3);
            this.acceptPanel.Name = "acceptPanel";
            this.acceptPanel.Padding = new Padding(7, 0, 0, 0);
            this.acceptPanel.Size = new Size(82, 23);
            this.acceptPanel.TabIndex = 8;
            // 
            // acceptButton
            // 
            this.acceptButton.Dock = DockStyle.Fill;
            this.acceptButton.Location = new Point(7, 0);
            this.acceptButton.Name = "acceptButton";
            this.acceptButton.Size = new Size(75, 23);
            this.acceptButton.TabIndex = 0;
            this.acceptButton.Text = "Accept";
            // 
            // applyPanel
            // 
            this.applyPanel.Controls.Add(this.applyButton);
            this.applyPanel.Dock = DockStyle.Right;
            this.applyPanel.Location = new Point(111, 3);
            this.applyPanel.Name = "applyPanel";
            this.applyPanel.Padding = new Padding(7, 0, 0, 0);
            this.applyPanel.Size = new Size(82, 23);
            this.applyPanel.TabIndex = 9;
            // 
            // applyButton
            // 
            this.applyButton.Dock = DockStyle.Fill;
            this.applyButton.Location = new Point(7, 0);
            this.applyButton.Name = "applyButton";
            this.applyButton.Size = new Size(75, 23);
            this.applyButton.TabIndex = 0;
            this.applyButton.Text = "Apply";
            // 
            // DialogButtonPanel
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.applyPanel);
            this.Controls.Add(this.acceptPanel);
            this.Controls.Add(this.savePanel);
            this.Controls.Add(this.yesPanel);
            this.Controls.Add(this.okPanel);
            this.Controls.Add(this.abortPanel);
            this.Controls.Add(this.retryPanel);
            this.Controls.Add(this.noPanel);
            this.Controls.Add(this.closePanel);
            this.Controls.Add(this.cancelPanel);
            this.Name = "DialogButtonPanel";
            this.Padding = new Padding(3);
            this.Size = new Size(934, 29);
            this.closePanel.ResumeLayout(false);
            this.cancelPanel.ResumeLayout(false);
            this.noPanel.ResumeLayout(false);
            this.retryPanel.ResumeLayout(false);
            this.abortPanel.ResumeLayout(false);
            this.okPanel.ResumeLayout(false);
            this.yesPanel.ResumeLayout(false);
            this.savePanel.ResumeLayout(false);
            this.acceptPanel.ResumeLayout(false);
            this.applyPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
