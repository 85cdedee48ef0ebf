<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrowseRecordsForm
    Inherits Obtaza.Windows.Forms.BaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonPanel1 = New Obtaza.Windows.Forms.ButtonPanel
        Me.SuspendLayout()
        '
        'ButtonPanel1
        '
        Me.ButtonPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel1.LayoutType = Obtaza.Windows.Forms.ButtonPanelLayoutType.OkCancel
        Me.ButtonPanel1.Location = New System.Drawing.Point(0, 522)
        Me.ButtonPanel1.Name = "ButtonPanel1"
        Me.ButtonPanel1.Size = New System.Drawing.Size(930, 40)
        Me.ButtonPanel1.TabIndex = 0
        '
        'BrowseRecordsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(930, 562)
        Me.Controls.Add(Me.ButtonPanel1)
        Me.Name = "BrowseRecordsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Browse Records"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel1 As Obtaza.Windows.Forms.ButtonPanel
End Class
