<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MailServerTestForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MailServerTestUserControl1 = New Obtaza.Windows.Forms.MailServerTestUserControl()
        Me.SuspendLayout()
        '
        'MailServerTestUserControl1
        '
        Me.MailServerTestUserControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailServerTestUserControl1.Location = New System.Drawing.Point(0, 0)
        Me.MailServerTestUserControl1.Name = "MailServerTestUserControl1"
        Me.MailServerTestUserControl1.Size = New System.Drawing.Size(495, 447)
        Me.MailServerTestUserControl1.TabIndex = 0
        '
        'MailServerTestForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 447)
        Me.Controls.Add(Me.MailServerTestUserControl1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MailServerTestForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Test Mail Server Setup"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MailServerTestUserControl1 As Obtaza.Windows.Forms.MailServerTestUserControl
End Class
