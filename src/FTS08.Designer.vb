<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FTS08
  Inherits System.Windows.Forms.Form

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
    Me.cmdAction = New System.Windows.Forms.Button
    Me.lblStatus = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.cmdEnde = New System.Windows.Forms.Button
    Me.cboPortName = New System.Windows.Forms.ComboBox
    Me.pnlCommands = New System.Windows.Forms.Panel
    Me.cmdAufladen = New System.Windows.Forms.Button
    Me.cmdHolen = New System.Windows.Forms.Button
    Me.cmdBringen = New System.Windows.Forms.Button
    Me.cmdAbladen = New System.Windows.Forms.Button
    Me.cmdDrehen = New System.Windows.Forms.Button
    Me.cmdSpur = New System.Windows.Forms.Button
    Me.pnlCommands.SuspendLayout()
    Me.SuspendLayout()
    '
    'cmdAction
    '
    Me.cmdAction.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdAction.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdAction.Location = New System.Drawing.Point(330, 229)
    Me.cmdAction.Name = "cmdAction"
    Me.cmdAction.Size = New System.Drawing.Size(100, 29)
    Me.cmdAction.TabIndex = 0
    Me.cmdAction.Text = "ACTION"
    Me.cmdAction.UseVisualStyleBackColor = True
    '
    'lblStatus
    '
    Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblStatus.Location = New System.Drawing.Point(34, 30)
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(396, 26)
    Me.lblStatus.TabIndex = 1
    Me.lblStatus.Text = "Wenn Interface OK : ACTION"
    Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(40, 245)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(193, 13)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "Abbruch Interface-Betrieb : ESC-Taste"
    '
    'cmdEnde
    '
    Me.cmdEnde.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdEnde.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdEnde.Location = New System.Drawing.Point(330, 194)
    Me.cmdEnde.Name = "cmdEnde"
    Me.cmdEnde.Size = New System.Drawing.Size(100, 29)
    Me.cmdEnde.TabIndex = 3
    Me.cmdEnde.Text = "Abbrechen"
    Me.cmdEnde.UseVisualStyleBackColor = True
    '
    'cboPortName
    '
    Me.cboPortName.DisplayMember = "123"
    Me.cboPortName.FormattingEnabled = True
    Me.cboPortName.Items.AddRange(New Object() {"USB", "COM1", "COM2", "COM3", "COM4"})
    Me.cboPortName.Location = New System.Drawing.Point(330, 165)
    Me.cboPortName.Name = "cboPortName"
    Me.cboPortName.Size = New System.Drawing.Size(99, 21)
    Me.cboPortName.TabIndex = 4
    '
    'pnlCommands
    '
    Me.pnlCommands.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.pnlCommands.Controls.Add(Me.cmdAufladen)
    Me.pnlCommands.Controls.Add(Me.cmdHolen)
    Me.pnlCommands.Controls.Add(Me.cmdBringen)
    Me.pnlCommands.Controls.Add(Me.cmdAbladen)
    Me.pnlCommands.Controls.Add(Me.cmdDrehen)
    Me.pnlCommands.Controls.Add(Me.cmdSpur)
    Me.pnlCommands.Enabled = False
    Me.pnlCommands.Location = New System.Drawing.Point(35, 88)
    Me.pnlCommands.Name = "pnlCommands"
    Me.pnlCommands.Size = New System.Drawing.Size(274, 141)
    Me.pnlCommands.TabIndex = 5
    '
    'cmdAufladen
    '
    Me.cmdAufladen.Location = New System.Drawing.Point(143, 14)
    Me.cmdAufladen.Name = "cmdAufladen"
    Me.cmdAufladen.Size = New System.Drawing.Size(111, 29)
    Me.cmdAufladen.TabIndex = 5
    Me.cmdAufladen.Text = "Aufladen"
    Me.cmdAufladen.UseVisualStyleBackColor = True
    '
    'cmdHolen
    '
    Me.cmdHolen.Location = New System.Drawing.Point(14, 97)
    Me.cmdHolen.Name = "cmdHolen"
    Me.cmdHolen.Size = New System.Drawing.Size(111, 29)
    Me.cmdHolen.TabIndex = 4
    Me.cmdHolen.Text = "Holen"
    Me.cmdHolen.UseVisualStyleBackColor = True
    '
    'cmdBringen
    '
    Me.cmdBringen.Location = New System.Drawing.Point(143, 97)
    Me.cmdBringen.Name = "cmdBringen"
    Me.cmdBringen.Size = New System.Drawing.Size(111, 29)
    Me.cmdBringen.TabIndex = 3
    Me.cmdBringen.Text = "Bringen"
    Me.cmdBringen.UseVisualStyleBackColor = True
    '
    'cmdAbladen
    '
    Me.cmdAbladen.Location = New System.Drawing.Point(143, 54)
    Me.cmdAbladen.Name = "cmdAbladen"
    Me.cmdAbladen.Size = New System.Drawing.Size(111, 29)
    Me.cmdAbladen.TabIndex = 2
    Me.cmdAbladen.Text = "Abladen"
    Me.cmdAbladen.UseVisualStyleBackColor = True
    '
    'cmdDrehen
    '
    Me.cmdDrehen.Location = New System.Drawing.Point(14, 54)
    Me.cmdDrehen.Name = "cmdDrehen"
    Me.cmdDrehen.Size = New System.Drawing.Size(111, 29)
    Me.cmdDrehen.TabIndex = 1
    Me.cmdDrehen.Text = "Drehen"
    Me.cmdDrehen.UseVisualStyleBackColor = True
    '
    'cmdSpur
    '
    Me.cmdSpur.Location = New System.Drawing.Point(14, 14)
    Me.cmdSpur.Name = "cmdSpur"
    Me.cmdSpur.Size = New System.Drawing.Size(111, 29)
    Me.cmdSpur.TabIndex = 0
    Me.cmdSpur.Text = "SpurFahren"
    Me.cmdSpur.UseVisualStyleBackColor = True
    '
    'FTS08
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(452, 290)
    Me.Controls.Add(Me.pnlCommands)
    Me.Controls.Add(Me.cboPortName)
    Me.Controls.Add(Me.cmdEnde)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.lblStatus)
    Me.Controls.Add(Me.cmdAction)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.Name = "FTS08"
    Me.Text = "Mobile Robots II : Fahrerloses Transportsystem"
    Me.pnlCommands.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents cmdAction As System.Windows.Forms.Button
  Friend WithEvents lblStatus As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents cmdEnde As System.Windows.Forms.Button
  Friend WithEvents cboPortName As System.Windows.Forms.ComboBox
  Friend WithEvents pnlCommands As System.Windows.Forms.Panel
  Friend WithEvents cmdAufladen As System.Windows.Forms.Button
  Friend WithEvents cmdHolen As System.Windows.Forms.Button
  Friend WithEvents cmdBringen As System.Windows.Forms.Button
  Friend WithEvents cmdAbladen As System.Windows.Forms.Button
  Friend WithEvents cmdDrehen As System.Windows.Forms.Button
  Friend WithEvents cmdSpur As System.Windows.Forms.Button
End Class
