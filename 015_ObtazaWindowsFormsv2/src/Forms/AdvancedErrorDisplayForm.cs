/*
 * Shows a caught exception in a dialog: the message at the top and, behind a toggle button, a text
 * report of the exception and each inner exception with source, message and stack trace.
 * InitializeForm must be called before the form is shown. It records the time, builds the report
 * into the read-only memo and wires the button and Load handlers. The stored timestamp and the
 * form title feed the report header and the export file name, so Export and Export and Mail both
 * write the memo text to one path in the user's documents folder.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;

namespace Obtaza.Windows.Forms.v2.Forms 
{
    public class AdvancedErrorDisplayForm : FormBase 
  {
    #region Private Variables

    /// <summary>
    /// Set in InitializeForm to the moment of the call and used for the report header, the export
    /// file name and the date in the mail body.
    /// </summary>
    private DateTime _timeStamp;
    private Exception _theException;

    #endregion

    #region Private Properties

    #endregion

    #region Public Properties

    public Exception TheException 
    {
      get { return _theException; }
    }

    /// <summary>
    /// Recomputed on every read from the timestamp and the current title, so changing Text gives a
    /// different path. Dots become underscores, hyphens are removed and one pass turns double
    /// spaces into single: "Save failed - retry." becomes "Save failed retry_", giving
    /// "yyyyMMdd_HHmmss_Save failed retry_.txt".
    /// </summary>
    public string ExportFileName 
    {
      get
      {
        string fileName = String.Format("{0}_{1}",this._timeStamp.ToString("yyyyMMdd_HHmmss"),this.Text);
        fileName = fileName.Replace(".", "_");
        fileName = fileName.Replace("-", "");
        fileName = fileName.Replace("  ", " ");
        fileName = String.Format("{0}.txt", fileName);
        return Obtaza.CodeBase.MyFile.Join(
          Environment.GetFolderPath(Environment.SpecialFolder.Personal),
          fileName);
      }
    }

    #endregion

    #region Constructors

    public AdvancedErrorDisplayForm()
    {
      this.InitializeComponent();
    }

    #endregion

    #region Public Methods

    /// <summary>
    /// The shorter overloads only fill in a default title, form icon and error icon, and all of
    /// them end in the four-argument overload.
    /// </summary>
    public void InitializeForm(Exception ex) 
    {
      this.InitializeForm(ex,"ERROR MESSAGE");
    }

    public void InitializeForm(Exception ex, string title) 
    {
      this.InitializeForm(ex,title,Resources.v2.Icons.EnvisageLogo);
    }

    public void InitializeForm(Exception ex, string title, Icon formIcon)
    {
      this.InitializeForm(ex,title,formIcon,Resources.v2.Icons.Error);
    }

    /// <summary>
    /// Each call attaches the Click and Load handlers again, so call it once per form instance.
    /// </summary>
    public void InitializeForm(Exception ex, string title, Icon formIcon, Icon errorIcon) 
    {
      if(ex == null) 
      {
        throw new System.ArgumentNullException("Exception");
      }

      _timeStamp = DateTime.Now;
      _theException = ex;

      this.Text = title;
      this.Icon = formIcon;
      this.PictureBox1.Image = errorIcon.ToBitmap();
      
      // With wrapping off and vertical auto-size, the label's height follows the number of message
      // lines, and TriggerAdvancedSectionVisibility reads that height to size the form.
      this.errorMessageLabel.Appearance.TextOptions.WordWrap = 
        DevExpress.Utils.WordWrap.NoWrap;
      this.errorMessageLabel.AutoSizeMode = 
        DevExpress.XtraEditors.LabelAutoSizeMode.Vertical;
      this.errorMessageLabel.Appearance.TextOptions.VAlignment = 
        DevExpress.Utils.VertAlignment.Center;

      // Keeps the top panel's height fixed, so resizing the form changes only the details pane.
      this.splitContainer1.FixedPanel = FixedPanel.Panel1;

      this.errorAdvancedDetailsMemoEdit.Font = new Font(this.errorAdvancedDetailsMemoEdit.Font.FontFamily,10,FontStyle.Bold);
      this.errorAdvancedDetailsMemoEdit.Properties.ReadOnly = true;
      this.errorAdvancedDetailsMemoEdit.Properties.WordWrap = false;
      this.errorAdvancedDetailsMemoEdit.BackColor = Color.Black;
      this.errorAdvancedDetailsMemoEdit.ForeColor = Color.White;
      // The Tag holds the expanded state as a boxed bool. The click handler casts it, so it must
      // be a bool before the first click.
      this.showAdvancedButton.Tag = false;

      // Must come after Text and _timeStamp are set, because the report header reads both.
      this.SetErrorDetails();

      this.showAdvancedButton.Click+=new EventHandler(showAdvancedButton_Click);

      this.exportButton.Click+=new EventHandler(exportButton_Click);
      this.exportAndMailButton.Click+=new EventHandler(exportAndMailButton_Click);

      this.Load+=new EventHandler(AdvancedErrorDisplayForm_Load);
    }

    void AdvancedErrorDisplayForm_Load(object sender, EventArgs e)
    {
      // Failures are swallowed so that a sound or layout problem never stops the error dialog from
      // opening.
      try 
      {
        System.Media.SystemSounds.Exclamation.Play();

        this.TriggerAdvancedSectionVisibility(false);
      }
      catch (Exception) 
      {
      }
    }
    void showAdvancedButton_Click(object sender, EventArgs e) 
    {
        try 
        {
          this.CursorBusy();

          // Flips the stored state, then lays out the form for the new state.
          this.showAdvancedButton.Tag = !(bool)this.showAdvancedButton.Tag;

          this.TriggerAdvancedSectionVisibility((bool)this.showAdvancedButton.Tag);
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
    void exportButton_Click(object sender, EventArgs e) 
    {
        try 
        {
          this.CursorBusy();

          // Overwrites any file already at that path. The path is read again for the prompt and
          // for opening the file, and it stays the same as long as the title is unchanged.
          System.IO.File.WriteAllText(this.ExportFileName, this.errorAdvancedDetailsMemoEdit.Text);

          if(MyMessageBox.IsConfirmed(String.Format(
            "File has been saved at the following location:{0}{0}{1}{0}{0}Do you want to open the file now?",
            Environment.NewLine,
            this.ExportFileName))) 
          {
            Obtaza.CodeBase.MyApplication.StartExternalAppForFile(this.ExportFileName);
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
    void exportAndMailButton_Click(object sender, EventArgs e)
    {
        try 
        {
          this.CursorBusy();

          // Writes the file first so the mail can attach it. The subject is the form title, and
          // the body carries the date of the error, not the date of sending.
          System.IO.File.WriteAllText(this.ExportFileName, this.errorAdvancedDetailsMemoEdit.Text);

          string message = String.Format("This message was automatically generated by Envisage software on {0}",
            this._timeStamp.ToLongDateString());

          Obtaza.Windows.Forms.v2.MAPIMail.MapiMailMessage email = 
            new Obtaza.Windows.Forms.v2.MAPIMail.MapiMailMessage(
            this.Text, message);

          email.Recipients.Add("development@product-support.example");

          email.Files.Add(this.ExportFileName);

          email.ShowDialog();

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
    #endregion

    #region Private Methods

    /// <summary>
    /// The report starts with the timestamp and the title, then the main exception, then each inner
    /// exception indented three spaces between START and END marker lines. Any exception while
    /// building is caught and appended with a note, so the memo always receives text.
    /// </summary>
    private void SetErrorDetails() 
    {
      this.errorMessageLabel.Text = this._theException.Message;

      StringBuilder sb = new StringBuilder();

      try 
      {
        sb.AppendLine(this._timeStamp.ToString("dddd dd/MM/yyyy @ HH:mm:ss"));
        sb.AppendLine();
        sb.AppendLine(this.Text);
        sb.AppendLine();

        sb.AppendLine(this.AppenErroDetails("",this._theException));

        if (this._theException.InnerException != null) 
        {
          sb.AppendLine("------- Inner Exceptions - START -------");

          // Follows the InnerException chain until it reaches null, so every level of nesting is
          // listed in order.
          for(Exception ex = this._theException.InnerException; ex != null; ex = ex.InnerException) 
          {
            sb.AppendLine(this.AppenErroDetails("   ",ex));
          }

          sb.AppendLine("-------- Inner Exceptions - END --------");
        }
      }
      catch(Exception exx) 
      { 
        sb.AppendLine("------------------------------------------------");
        sb.AppendLine("UNEXPECTED ERROR WHILE COMPILING ADVANCED DETAILS REPORT");
        sb.AppendLine(exx.Message);
        if(exx.InnerException != null) 
        {
          sb.AppendLine(exx.InnerException.Message);
        }
        sb.AppendLine("REPORT IS NOT COMPLETE!!!!!!!!!");
        sb.AppendLine("------------------------------------------------");

      }
      this.errorAdvancedDetailsMemoEdit.Text = sb.ToString();
    }

    /// <summary>
    /// For source, message and stack trace, writes a padded heading followed by either the text,
    /// indented three more spaces, or a placeholder when the value is null or empty. A dashed line
    /// closes each block.
    /// </summary>
    private string AppenErroDetails(string padding, Exception ex) 
    {
      StringBuilder sb = new StringBuilder();

      sb.AppendLine(String.Format("{0}Source:",padding));
      if(String.IsNullOrEmpty(ex.Source)) 
      {
        sb.AppendLine(String.Format("{0}   <source is blank>",padding));
      }
      else 
      {
        sb.AppendLine(this.AppendMultiLine(String.Format("{0}   ",padding),ex.Source));
      }
      
      sb.AppendLine(String.Format("{0}Error Message:",padding));
      if(String.IsNullOrEmpty(ex.Message)) 
      {
        sb.AppendLine(String.Format("{0}   <error message is blank>",padding));
      }
      else 
      {
        sb.AppendLine(this.AppendMultiLine(String.Format("{0}   ",padding),ex.Message));
      }
      
      sb.AppendLine(String.Format("{0}Stack Trace:",padding));
      if(String.IsNullOrEmpty(ex.StackTrace)) 
      {
        sb.AppendLine(String.Format("{0}   <stack trace is blank>",padding));
      }
      else 
      {
        sb.AppendLine(this.AppendMultiLine(String.Format("{0}   ",padding),ex.StackTrace));
      }
      
      sb.AppendLine(String.Format("{0}-------------------------------------",padding));

      return sb.ToString();
    }

    private string AppendMultiLine(string padding, string message) 
    {
      StringBuilder sb = new StringBuilder();

      // Each newline character is a separate separator, so "a\r\nb" splits into "a", "", "b", and
      // the empty entry is written as a line holding only the padding.
      string[] lines = message.Trim().Split(Environment.NewLine.ToCharArray());
      foreach (string l in lines)
      {
        sb.AppendLine(String.Format("{0}{1}",padding,l.Trim ()));
      }
      return sb.ToString();
    }

    /// <summary>
    /// The label's top is centred above a 25-pixel strip at the bottom of mainPanel, with a minimum
    /// of 7. The height is clamped to 100..250 only after the top is set. For example, a 40-pixel
    /// label gives 46, a top of (150-46-25)/2 = 39, and a clamped 100. The form is then 224 high
    /// collapsed, or 450 expanded with the splitter at 150.
    /// </summary>
    private void TriggerAdvancedSectionVisibility(bool visible) 
    {
      int lblHeight = this.errorMessageLabel.Height + 6;
      int lblTop = (this.mainPanel.Height - lblHeight - 25)/2;
      if(lblTop < 7) 
      {
        lblTop = 7;
      }
      this.errorMessageLabel.Top = lblTop;

      if(lblHeight< 100) 
      {
        lblHeight = 100;
      }
      if(lblHeight> 250) 
      {
        lblHeight = 250;
      }

      this.splitContainer1.Panel2Collapsed = !visible;

      if(visible) 
      { 
        this.Height = lblHeight + 350;
        this.showAdvancedButton.Text = "Hide Advanced Error Details <<<";

        // The top pane gets the clamped height plus 50, and the details pane takes the rest of the
        // 350 added to the form height.
        this.splitContainer1.SplitterDistance = lblHeight + 50;
      }
      else 
      {
        this.Height = lblHeight + 124;
        this.showAdvancedButton.Text = "Show Advanced Error Details >>>";
      }
    }

    #endregion
    #region Windows Form Designer generated code

    private System.ComponentModel.IContainer components = null;

    internal DevExpress.XtraEditors.GroupControl advancedInfoGroupBox;
    internal DevExpress.XtraEditors.MemoEdit errorAdvancedDetailsMemoEdit;
    internal DevExpress.XtraEditors.PanelControl mainPanel;
    internal DevExpress.XtraEditors.SimpleButton showAdvancedButton;
    internal DevExpress.XtraEditors.LabelControl errorMessageLabel;
    internal System.Windows.Forms.PictureBox PictureBox1;
    internal DevExpress.XtraEditors.PanelControl bottomPanel;
    internal DevExpress.XtraEditors.SimpleButton exportAndMailButton;
    internal DevExpress.XtraEditors.SimpleButton closeButton;
    internal DevExpress.XtraEditors.SimpleButton exportButton;
    private System.Windows.Forms.SplitContainer splitContainer1;

    /// <summary>
    /// Disposes the designer container before the base form.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Designer layout: a horizontal split container fills the space above a bottom button strip.
    /// closeButton is both the accept and cancel button and returns Cancel, so Enter or Esc closes
    /// the dialog.
    /// </summary>
    private void InitializeComponent()
    {
      this.advancedInfoGroupBox = new DevExpress.XtraEditors.GroupControl();
      this.errorAdvancedDetailsMemoEdit = new DevExpress.XtraEditors.MemoEdit();
      this.mainPanel = new DevExpress.XtraEditors.PanelControl();
      this.showAdvancedButton = new DevExpress.XtraEditors.SimpleButton();
      this.errorMessageLabel = new DevExpress.XtraEditors.LabelControl();
      this.PictureBox1 = new System.Windows.Forms.PictureBox();
      this.bottomPanel = new DevExpress.XtraEditors.PanelControl();
      this.exportAndMailButton = new DevExpress.XtraEditors.SimpleButton();
      this.closeButton = new DevExpress.XtraEditors.SimpleButton();
      this.exportButton = new DevExpress.XtraEditors.SimpleButton();
      this.splitContainer1 = new System.Windows.Forms.SplitContainer();
      ((System.ComponentModel.ISupportInitialize)(this.advancedInfoGroupBox)).BeginInit();
      this.advancedInfoGroupBox.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.errorAdvancedDetailsMemoEdit.Properties)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.mainPanel)).BeginInit();
      this.mainPanel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bottomPanel)).BeginInit();
      this.bottomPanel.SuspendLayout();
      this.splitContainer1.Panel1.SuspendLayout();
      this.splitContainer1.Panel2.SuspendLayout();
      this.splitContainer1.SuspendLayout();
      this.SuspendLayout();
      // 
      // advancedInfoGroupBox
      // 
      this.advancedInfoGroupBox.Controls.Add(this.errorAdvancedDetailsMemoEdit);
      this.advancedInfoGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
      this.advancedInfoGroupBox.Location = new System.Drawing.Point(0, 0);
      this.advancedInfoGroupBox.Name = "advancedInfoGroupBox";
      this.advancedInfoGroupBox.Size = new System.Drawing.Size(484, 232);
      this.advancedInfoGroupBox.TabIndex = 0;
      this.advancedInfoGroupBox.Text = "Advenced Error Information";
      // 
      // errorAdvancedDetailsMemoEdit
      // 
      this.errorAdvancedDetailsMemoEdit.Dock = System.Windows.Forms.DockStyle.Fill;
      this.errorAdvancedDetailsMemoEdit.Location = new System.Drawing.Point(2, 22);
      this.errorAdvancedDetailsMemoEdit.Name = "errorAdvancedDetailsMemoEdit";
      this.errorAdvancedDetailsMemoEdit.Properties.Appearance.Font = new System.Drawing.Font("Courier New", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
      this.errorAdvancedDetailsMemoEdit.Properties.Appearance.Options.UseFont = true;
      this.errorAdvancedDetailsMemoEdit.Size = new System.Drawing.Size(480, 208);
      this.errorAdvancedDetailsMemoEdit.TabIndex = 0;
      // 
      // mainPanel
      // 
      this.mainPanel.Appearance.BackColor = System.Drawing.Color.White;
      this.mainPanel.Appearance.Options.UseBackColor = true;
      this.mainPanel.Controls.Add(this.showAdvancedButton);
      this.mainPanel.Controls.Add(this.errorMessageLabel);
      this.mainPanel.Controls.Add(this.PictureBox1);
      this.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
      this.mainPanel.Location = new System.Drawing.Point(0, 0);
      this.mainPanel.LookAndFeel.UseDefaultLookAndFeel = false;
      this.mainPanel.LookAndFeel.UseWindowsXPTheme = true;
      this.mainPanel.Name = "mainPanel";
      this.mainPanel.Size = new System.Drawing.Size(484, 150);
      this.mainPanel.TabIndex = 0;
      // 
      // showAdvancedButton
      // 
      this.showAdvancedButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
      this.showAdvancedButton.Location = new System.Drawing.Point(7, 119);
      this.showAdvancedButton.Name = "showAdvancedButton";
      this.showAdvancedButton.Size = new System.Drawing.Size(470, 23);
      this.showAdvancedButton.TabIndex = 1;
      this.showAdvancedButton.Text = "Show Advanced Information >>>";
      // 
      // errorMessageLabel
      // 
      this.errorMessageLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
      this.errorMessageLabel.Appearance.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
      this.errorMessageLabel.Appearance.Options.UseFont = true;
      this.errorMessageLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
      this.errorMessageLabel.Location = new System.Drawing.Point(61, 9);
      this.errorMessageLabel.Name = "errorMessageLabel";
      this.errorMessageLabel.Size = new System.Drawing.Size(416, 104);
      this.errorMessageLabel.TabIndex = 0;
      this.errorMessageLabel.Text = "Error Message";
      // 
      // PictureBox1
      // 
      this.PictureBox1.Location = new System.Drawing.Point(5, 37);
      this.PictureBox1.Name = "PictureBox1";
      this.PictureBox1.Size = new System.Drawing.Size(48, 48);
      this.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
      this.PictureBox1.TabIndex = 0;
      this.PictureBox1.TabStop = false;
      // 
      // bottomPanel
      // 
      this.bottomPanel.Controls.Add(this.exportAndMailButton);
      this.bottomPanel.Controls.Add(this.closeButton);
      this.bottomPanel.Controls.Add(this.exportButton);
      this.bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.bottomPanel.Location = new System.Drawing.Point(0, 383);
      this.bottomPanel.Name = "bottomPanel";
      this.bottomPanel.Size = new System.Drawing.Size(484, 36);
      this.bottomPanel.TabIndex = 0;
      // 
      // exportAndMailButton
      // 
      this.exportAndMailButton.Location = new System.Drawing.Point(86, 5);
      this.exportAndMailButton.Name = "exportAndMailButton";
      this.exportAndMailButton.Size = new System.Drawing.Size(112, 23);
      this.exportAndMailButton.TabIndex = 2;
      this.exportAndMailButton.Text = "Export and Mail";
      // 
      // closeButton
      // 
      this.closeButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
      this.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.closeButton.Location = new System.Drawing.Point(404, 5);
      this.closeButton.Name = "closeButton";
      this.closeButton.Size = new System.Drawing.Size(75, 23);
      this.closeButton.TabIndex = 0;
      this.closeButton.Text = "Close";
      // 
      // exportButton
      // 
      this.exportButton.Location = new System.Drawing.Point(5, 5);
      this.exportButton.Name = "exportButton";
      this.exportButton.Size = new System.Drawing.Size(75, 23);
      this.exportButton.TabIndex = 1;
      this.exportButton.Text = "Export";
      // 
      // splitContainer1
      // 
      this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
      this.splitContainer1.IsSplitterFixed = true;
      this.splitContainer1.Location = new System.Drawing.Point(0, 0);
      this.splitContainer1.Name = "splitContainer1";
      this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
      this.splitContainer1.Panel1.Controls.Add(this.mainPanel);
      this.splitContainer1.Panel2.Controls.Add(this.advancedInfoGroupBox);
      this.splitContainer1.Size = new System.Drawing.Size(484, 383);
      this.splitContainer1.SplitterDistance = 150;
      this.splitContainer1.SplitterWidth = 1;
      this.splitContainer1.TabIndex = 9;
      // 
      // AdvancedErrorDisplayForm
      // 
      this.AcceptButton = this.closeButton;
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.closeButton;
      this.ClientSize = new System.Drawing.Size(484, 419);
      this.Controls.Add(this.splitContainer1);
      this.Controls.Add(this.bottomPanel);
      this.Name = "AdvancedErrorDisplayForm";
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "AdvancedErrorDisplayForm";
      ((System.ComponentModel.ISupportInitialize)(this.advancedInfoGroupBox)).EndInit();
      this.advancedInfoGroupBox.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.errorAdvancedDetailsMemoEdit.Properties)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.mainPanel)).EndInit();
      this.mainPanel.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bottomPanel)).EndInit();
      this.bottomPanel.ResumeLayout(false);
      this.splitContainer1.Panel1.ResumeLayout(false);
      this.splitContainer1.Panel2.ResumeLayout(false);
      this.splitContainer1.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    #endregion

  }
}
