<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QueryBuilder
    Inherits BaseForm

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
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.btnANDOrderClause = New System.Windows.Forms.Button
        Me.cboSortType = New System.Windows.Forms.ComboBox
        Me.cboOrderFields = New System.Windows.Forms.ComboBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.txtOrder = New System.Windows.Forms.TextBox
        Me.txtWhereClause = New System.Windows.Forms.TextBox
        Me.HeaderControl3 = New TD.Eyefinder.HeaderControl
        Me.panelOption = New System.Windows.Forms.Panel
        Me.btnAND = New System.Windows.Forms.Button
        Me.btnOR = New System.Windows.Forms.Button
        Me.panelBetween = New System.Windows.Forms.Panel
        Me.cboValue2 = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cboValue1 = New System.Windows.Forms.ComboBox
        Me.cboOperator = New System.Windows.Forms.ComboBox
        Me.cboFields = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.HeaderControl1 = New TD.Eyefinder.HeaderControl
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.HeaderControl3.SuspendLayout()
        Me.panelOption.SuspendLayout()
        Me.panelBetween.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.HeaderControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnANDOrderClause)
        Me.Panel4.Controls.Add(Me.cboSortType)
        Me.Panel4.Controls.Add(Me.cboOrderFields)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 19)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(430, 33)
        Me.Panel4.TabIndex = 28
        '
        'btnANDOrderClause
        '
        Me.btnANDOrderClause.Location = New System.Drawing.Point(311, 5)
        Me.btnANDOrderClause.Name = "btnANDOrderClause"
        Me.btnANDOrderClause.Size = New System.Drawing.Size(54, 23)
        Me.btnANDOrderClause.TabIndex = 20
        Me.btnANDOrderClause.Text = "AND"
        Me.btnANDOrderClause.UseVisualStyleBackColor = True
        '
        'cboSortType
        '
        Me.cboSortType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSortType.FormattingEnabled = True
        Me.cboSortType.Location = New System.Drawing.Point(178, 7)
        Me.cboSortType.Name = "cboSortType"
        Me.cboSortType.Size = New System.Drawing.Size(110, 21)
        Me.cboSortType.TabIndex = 20
        '
        'cboOrderFields
        '
        Me.cboOrderFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrderFields.FormattingEnabled = True
        Me.cboOrderFields.Items.AddRange(New Object() {"PutAccountOnHoldFieldName", vbTab & vbTab})
        Me.cboOrderFields.Location = New System.Drawing.Point(6, 7)
        Me.cboOrderFields.Name = "cboOrderFields"
        Me.cboOrderFields.Size = New System.Drawing.Size(169, 21)
        Me.cboOrderFields.TabIndex = 19
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnClear)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Controls.Add(Me.btnOK)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 262)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(430, 35)
        Me.Panel3.TabIndex = 8
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(6, 6)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(54, 23)
        Me.btnClear.TabIndex = 23
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(371, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(54, 23)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(311, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(54, 23)
        Me.btnOK.TabIndex = 21
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtOrder
        '
        Me.txtOrder.BackColor = System.Drawing.SystemColors.Info
        Me.txtOrder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOrder.Enabled = False
        Me.txtOrder.Location = New System.Drawing.Point(0, 52)
        Me.txtOrder.Multiline = True
        Me.txtOrder.Name = "txtOrder"
        Me.txtOrder.ReadOnly = True
        Me.txtOrder.Size = New System.Drawing.Size(430, 59)
        Me.txtOrder.TabIndex = 31
        '
        'txtWhereClause
        '
        Me.txtWhereClause.BackColor = System.Drawing.SystemColors.Info
        Me.txtWhereClause.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWhereClause.Location = New System.Drawing.Point(0, 111)
        Me.txtWhereClause.Multiline = True
        Me.txtWhereClause.Name = "txtWhereClause"
        Me.txtWhereClause.ReadOnly = True
        Me.txtWhereClause.Size = New System.Drawing.Size(430, 40)
        Me.txtWhereClause.TabIndex = 30
        '
        'HeaderControl3
        '
        Me.HeaderControl3.BackColor = System.Drawing.SystemColors.Control
        Me.HeaderControl3.Controls.Add(Me.txtWhereClause)
        Me.HeaderControl3.Controls.Add(Me.panelOption)
        Me.HeaderControl3.Controls.Add(Me.panelBetween)
        Me.HeaderControl3.Controls.Add(Me.Panel1)
        Me.HeaderControl3.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderControl3.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.HeaderControl3.HeaderStyle = TD.Eyefinder.HeaderStyle.Line
        Me.HeaderControl3.Location = New System.Drawing.Point(0, 0)
        Me.HeaderControl3.Name = "HeaderControl3"
        Me.HeaderControl3.Size = New System.Drawing.Size(430, 151)
        Me.HeaderControl3.TabIndex = 6
        Me.HeaderControl3.Text = "Report Filtering "
        '
        'panelOption
        '
        Me.panelOption.Controls.Add(Me.btnAND)
        Me.panelOption.Controls.Add(Me.btnOR)
        Me.panelOption.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelOption.Location = New System.Drawing.Point(0, 87)
        Me.panelOption.Name = "panelOption"
        Me.panelOption.Size = New System.Drawing.Size(430, 24)
        Me.panelOption.TabIndex = 29
        '
        'btnAND
        '
        Me.btnAND.Location = New System.Drawing.Point(312, 1)
        Me.btnAND.Name = "btnAND"
        Me.btnAND.Size = New System.Drawing.Size(54, 23)
        Me.btnAND.TabIndex = 20
        Me.btnAND.Text = "AND"
        Me.btnAND.UseVisualStyleBackColor = True
        '
        'btnOR
        '
        Me.btnOR.Location = New System.Drawing.Point(372, 0)
        Me.btnOR.Name = "btnOR"
        Me.btnOR.Size = New System.Drawing.Size(54, 23)
        Me.btnOR.TabIndex = 21
        Me.btnOR.Text = "OR"
        Me.btnOR.UseVisualStyleBackColor = True
        '
        'panelBetween
        '
        Me.panelBetween.Controls.Add(Me.cboValue2)
        Me.panelBetween.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelBetween.Location = New System.Drawing.Point(0, 62)
        Me.panelBetween.Name = "panelBetween"
        Me.panelBetween.Size = New System.Drawing.Size(430, 25)
        Me.panelBetween.TabIndex = 28
        Me.panelBetween.Visible = False
        '
        'cboValue2
        '
        Me.cboValue2.FormattingEnabled = True
        Me.cboValue2.Location = New System.Drawing.Point(292, 2)
        Me.cboValue2.Name = "cboValue2"
        Me.cboValue2.Size = New System.Drawing.Size(133, 21)
        Me.cboValue2.TabIndex = 17
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cboValue1)
        Me.Panel1.Controls.Add(Me.cboOperator)
        Me.Panel1.Controls.Add(Me.cboFields)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(430, 43)
        Me.Panel1.TabIndex = 27
        '
        'cboValue1
        '
        Me.cboValue1.FormattingEnabled = True
        Me.cboValue1.Location = New System.Drawing.Point(291, 20)
        Me.cboValue1.Name = "cboValue1"
        Me.cboValue1.Size = New System.Drawing.Size(135, 21)
        Me.cboValue1.TabIndex = 21
        '
        'cboOperator
        '
        Me.cboOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperator.FormattingEnabled = True
        Me.cboOperator.Location = New System.Drawing.Point(178, 20)
        Me.cboOperator.Name = "cboOperator"
        Me.cboOperator.Size = New System.Drawing.Size(110, 21)
        Me.cboOperator.TabIndex = 20
        '
        'cboFields
        '
        Me.cboFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFields.FormattingEnabled = True
        Me.cboFields.Items.AddRange(New Object() {"PutAccountOnHoldFieldName", vbTab & vbTab})
        Me.cboFields.Location = New System.Drawing.Point(6, 20)
        Me.cboFields.Name = "cboFields"
        Me.cboFields.Size = New System.Drawing.Size(169, 21)
        Me.cboFields.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(290, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Value"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(175, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Operator"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Field"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.HeaderControl1)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.HeaderControl3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(430, 297)
        Me.Panel2.TabIndex = 30
        '
        'HeaderControl1
        '
        Me.HeaderControl1.BackColor = System.Drawing.SystemColors.Control
        Me.HeaderControl1.Controls.Add(Me.txtOrder)
        Me.HeaderControl1.Controls.Add(Me.Panel4)
        Me.HeaderControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderControl1.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.HeaderControl1.HeaderStyle = TD.Eyefinder.HeaderStyle.Line
        Me.HeaderControl1.Location = New System.Drawing.Point(0, 151)
        Me.HeaderControl1.Name = "HeaderControl1"
        Me.HeaderControl1.Size = New System.Drawing.Size(430, 111)
        Me.HeaderControl1.TabIndex = 7
        Me.HeaderControl1.Text = "Report Sorting"
        '
        'QueryBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 297)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "QueryBuilder"
        Me.ShowInTaskbar = False
        Me.Text = "Query Builder"
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.HeaderControl3.ResumeLayout(False)
        Me.HeaderControl3.PerformLayout()
        Me.panelOption.ResumeLayout(False)
        Me.panelBetween.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.HeaderControl1.ResumeLayout(False)
        Me.HeaderControl1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btnANDOrderClause As System.Windows.Forms.Button
    Friend WithEvents cboSortType As System.Windows.Forms.ComboBox
    Friend WithEvents cboOrderFields As System.Windows.Forms.ComboBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtOrder As System.Windows.Forms.TextBox
    Friend WithEvents txtWhereClause As System.Windows.Forms.TextBox
    Friend WithEvents HeaderControl3 As TD.Eyefinder.HeaderControl
    Friend WithEvents panelOption As System.Windows.Forms.Panel
    Friend WithEvents btnAND As System.Windows.Forms.Button
    Friend WithEvents btnOR As System.Windows.Forms.Button
    Friend WithEvents panelBetween As System.Windows.Forms.Panel
    Friend WithEvents cboValue2 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cboValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboOperator As System.Windows.Forms.ComboBox
    Friend WithEvents cboFields As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents HeaderControl1 As TD.Eyefinder.HeaderControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
