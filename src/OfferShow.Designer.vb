<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OfferShow
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Rich_Text As System.Windows.Forms.RichTextBox
	Public WithEvents Frame0 As System.Windows.Forms.GroupBox
	Public WithEvents CmdEXIT As System.Windows.Forms.Button
	Public WithEvents CmdBACK As System.Windows.Forms.Button
	Public WithEvents Cmd_PRINT As System.Windows.Forms.Button
	Public WithEvents CmdSave As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents CmdInizio As System.Windows.Forms.Button
    Public WithEvents CmdExportXLS As System.Windows.Forms.Button
    Public WithEvents Cmd_WORD_EXPORT_VISIB As System.Windows.Forms.Button
    Public WithEvents Cmd_WORD_EXPORT_INVISIB As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cmd_WORD_EXPORT_INVISIB = New System.Windows.Forms.Button()
        Me.Cmd_WORD_EXPORT_VISIB = New System.Windows.Forms.Button()
        Me.CmdExportXLS = New System.Windows.Forms.Button()
        Me.CmdInizio = New System.Windows.Forms.Button()
        Me.CmdEXIT = New System.Windows.Forms.Button()
        Me.CmdBACK = New System.Windows.Forms.Button()
        Me.Cmd_PRINT = New System.Windows.Forms.Button()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.CMD_PDF_VIEW = New System.Windows.Forms.Button()
        Me.Cmd_PDF = New System.Windows.Forms.Button()
        Me.ExcelDecimalSeparatorComma = New System.Windows.Forms.RadioButton()
        Me.ExcelDecimalSeparatorPoint = New System.Windows.Forms.RadioButton()
        Me.Rich_Text = New System.Windows.Forms.RichTextBox()
        Me.Frame0 = New System.Windows.Forms.GroupBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Frame0.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmd_WORD_EXPORT_INVISIB
        '
        Me.Cmd_WORD_EXPORT_INVISIB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmd_WORD_EXPORT_INVISIB.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_WORD_EXPORT_INVISIB.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_WORD_EXPORT_INVISIB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_WORD_EXPORT_INVISIB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_WORD_EXPORT_INVISIB.Image = My.Resources.Resources.word_print
        Me.Cmd_WORD_EXPORT_INVISIB.Location = New System.Drawing.Point(447, 8)
        Me.Cmd_WORD_EXPORT_INVISIB.Name = "Cmd_WORD_EXPORT_INVISIB"
        Me.Cmd_WORD_EXPORT_INVISIB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_WORD_EXPORT_INVISIB.Size = New System.Drawing.Size(48, 40)
        Me.Cmd_WORD_EXPORT_INVISIB.TabIndex = 8
        Me.Cmd_WORD_EXPORT_INVISIB.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_WORD_EXPORT_INVISIB, "Print by MS Word invisible")
        Me.Cmd_WORD_EXPORT_INVISIB.UseVisualStyleBackColor = False
        '
        'Cmd_WORD_EXPORT_VISIB
        '
        Me.Cmd_WORD_EXPORT_VISIB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmd_WORD_EXPORT_VISIB.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_WORD_EXPORT_VISIB.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_WORD_EXPORT_VISIB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_WORD_EXPORT_VISIB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_WORD_EXPORT_VISIB.Image = My.Resources.Resources.word2
        Me.Cmd_WORD_EXPORT_VISIB.Location = New System.Drawing.Point(501, 8)
        Me.Cmd_WORD_EXPORT_VISIB.Name = "Cmd_WORD_EXPORT_VISIB"
        Me.Cmd_WORD_EXPORT_VISIB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_WORD_EXPORT_VISIB.Size = New System.Drawing.Size(48, 40)
        Me.Cmd_WORD_EXPORT_VISIB.TabIndex = 7
        Me.Cmd_WORD_EXPORT_VISIB.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_WORD_EXPORT_VISIB, "Export DOC")
        Me.Cmd_WORD_EXPORT_VISIB.UseVisualStyleBackColor = False
        '
        'CmdExportXLS
        '
        Me.CmdExportXLS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdExportXLS.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExportXLS.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdExportXLS.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CmdExportXLS.ForeColor = System.Drawing.Color.Red
        Me.CmdExportXLS.Image = My.Resources.Resources.excel2
        Me.CmdExportXLS.Location = New System.Drawing.Point(285, 8)
        Me.CmdExportXLS.Name = "CmdExportXLS"
        Me.CmdExportXLS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdExportXLS.Size = New System.Drawing.Size(48, 40)
        Me.CmdExportXLS.TabIndex = 6
        Me.CmdExportXLS.TabStop = False
        Me.CmdExportXLS.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.CmdExportXLS, "Export XLS")
        Me.CmdExportXLS.UseVisualStyleBackColor = False
        '
        'CmdInizio
        '
        Me.CmdInizio.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdInizio.BackColor = System.Drawing.SystemColors.Control
        Me.CmdInizio.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdInizio.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdInizio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdInizio.Image = My.Resources.Resources.lc06303
        Me.CmdInizio.Location = New System.Drawing.Point(717, 8)
        Me.CmdInizio.Name = "CmdInizio"
        Me.CmdInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdInizio.Size = New System.Drawing.Size(48, 40)
        Me.CmdInizio.TabIndex = 5
        Me.CmdInizio.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdInizio, "To beginning")
        Me.CmdInizio.UseVisualStyleBackColor = False
        '
        'CmdEXIT
        '
        Me.CmdEXIT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdEXIT.BackColor = System.Drawing.SystemColors.Control
        Me.CmdEXIT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdEXIT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEXIT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEXIT.Image = My.Resources.Resources.application_exit
        Me.CmdEXIT.Location = New System.Drawing.Point(609, 8)
        Me.CmdEXIT.Name = "CmdEXIT"
        Me.CmdEXIT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdEXIT.Size = New System.Drawing.Size(48, 40)
        Me.CmdEXIT.TabIndex = 4
        Me.CmdEXIT.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdEXIT, "EXIT")
        Me.CmdEXIT.UseVisualStyleBackColor = False
        '
        'CmdBACK
        '
        Me.CmdBACK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdBACK.BackColor = System.Drawing.SystemColors.Control
        Me.CmdBACK.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdBACK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBACK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdBACK.Image = My.Resources.Resources.back_large
        Me.CmdBACK.Location = New System.Drawing.Point(771, 8)
        Me.CmdBACK.Name = "CmdBACK"
        Me.CmdBACK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdBACK.Size = New System.Drawing.Size(48, 40)
        Me.CmdBACK.TabIndex = 3
        Me.CmdBACK.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdBACK, "BACK")
        Me.CmdBACK.UseVisualStyleBackColor = False
        '
        'Cmd_PRINT
        '
        Me.Cmd_PRINT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmd_PRINT.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_PRINT.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_PRINT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_PRINT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_PRINT.Image = My.Resources.Resources.lc_print
        Me.Cmd_PRINT.Location = New System.Drawing.Point(555, 8)
        Me.Cmd_PRINT.Name = "Cmd_PRINT"
        Me.Cmd_PRINT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_PRINT.Size = New System.Drawing.Size(48, 40)
        Me.Cmd_PRINT.TabIndex = 2
        Me.Cmd_PRINT.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_PRINT, "PRINT")
        Me.Cmd_PRINT.UseVisualStyleBackColor = False
        '
        'CmdSave
        '
        Me.CmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSave.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSave.ForeColor = System.Drawing.Color.Black
        Me.CmdSave.Image = My.Resources.Resources.lc_saveas
        Me.CmdSave.Location = New System.Drawing.Point(663, 8)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSave.Size = New System.Drawing.Size(48, 40)
        Me.CmdSave.TabIndex = 1
        Me.CmdSave.TabStop = False
        Me.CmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.CmdSave, "SAVE")
        Me.CmdSave.UseVisualStyleBackColor = False
        '
        'CMD_PDF_VIEW
        '
        Me.CMD_PDF_VIEW.BackColor = System.Drawing.SystemColors.Control
        Me.CMD_PDF_VIEW.Cursor = System.Windows.Forms.Cursors.Default
        Me.CMD_PDF_VIEW.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_PDF_VIEW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CMD_PDF_VIEW.Image = My.Resources.Resources.lc_exportdirecttopdf
        Me.CMD_PDF_VIEW.Location = New System.Drawing.Point(339, 8)
        Me.CMD_PDF_VIEW.Name = "CMD_PDF_VIEW"
        Me.CMD_PDF_VIEW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CMD_PDF_VIEW.Size = New System.Drawing.Size(48, 40)
        Me.CMD_PDF_VIEW.TabIndex = 13
        Me.CMD_PDF_VIEW.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CMD_PDF_VIEW, "Export + view (pdf)")
        Me.CMD_PDF_VIEW.UseVisualStyleBackColor = False
        Me.CMD_PDF_VIEW.Visible = False
        '
        'Cmd_PDF
        '
        Me.Cmd_PDF.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_PDF.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_PDF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_PDF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_PDF.Image = My.Resources.Resources.lch_exportdirecttopdf
        Me.Cmd_PDF.Location = New System.Drawing.Point(393, 8)
        Me.Cmd_PDF.Name = "Cmd_PDF"
        Me.Cmd_PDF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_PDF.Size = New System.Drawing.Size(48, 40)
        Me.Cmd_PDF.TabIndex = 12
        Me.Cmd_PDF.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_PDF, "Export (PDF)")
        Me.Cmd_PDF.UseVisualStyleBackColor = False
        Me.Cmd_PDF.Visible = False
        '
        'ExcelDecimalSeparatorComma
        '
        Me.ExcelDecimalSeparatorComma.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorComma.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ExcelDecimalSeparatorComma.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.ExcelDecimalSeparatorComma.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorComma.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorComma.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExcelDecimalSeparatorComma.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExcelDecimalSeparatorComma.ForeColor = System.Drawing.Color.DarkRed
        Me.ExcelDecimalSeparatorComma.Location = New System.Drawing.Point(23, 11)
        Me.ExcelDecimalSeparatorComma.Margin = New System.Windows.Forms.Padding(0)
        Me.ExcelDecimalSeparatorComma.Name = "ExcelDecimalSeparatorComma"
        Me.ExcelDecimalSeparatorComma.Size = New System.Drawing.Size(18, 40)
        Me.ExcelDecimalSeparatorComma.TabIndex = 29
        Me.ExcelDecimalSeparatorComma.TabStop = True
        Me.ExcelDecimalSeparatorComma.Text = ","
        Me.ExcelDecimalSeparatorComma.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.ExcelDecimalSeparatorComma, ", = Excel Decimal Separator")
        Me.ExcelDecimalSeparatorComma.UseVisualStyleBackColor = False
        '
        'ExcelDecimalSeparatorPoint
        '
        Me.ExcelDecimalSeparatorPoint.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorPoint.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.BorderSize = 2
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExcelDecimalSeparatorPoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExcelDecimalSeparatorPoint.ForeColor = System.Drawing.Color.DarkRed
        Me.ExcelDecimalSeparatorPoint.Location = New System.Drawing.Point(5, 11)
        Me.ExcelDecimalSeparatorPoint.Margin = New System.Windows.Forms.Padding(0)
        Me.ExcelDecimalSeparatorPoint.Name = "ExcelDecimalSeparatorPoint"
        Me.ExcelDecimalSeparatorPoint.Size = New System.Drawing.Size(18, 40)
        Me.ExcelDecimalSeparatorPoint.TabIndex = 28
        Me.ExcelDecimalSeparatorPoint.TabStop = True
        Me.ExcelDecimalSeparatorPoint.Text = "."
        Me.ExcelDecimalSeparatorPoint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ExcelDecimalSeparatorPoint.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.ToolTip1.SetToolTip(Me.ExcelDecimalSeparatorPoint, ". = Excel Decimal Separator")
        Me.ExcelDecimalSeparatorPoint.UseVisualStyleBackColor = False
        '
        'Rich_Text
        '
        Me.Rich_Text.AcceptsTab = True
        Me.Rich_Text.BackColor = System.Drawing.Color.White
        Me.Rich_Text.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Rich_Text.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rich_Text.Location = New System.Drawing.Point(0, 15)
        Me.Rich_Text.Name = "Rich_Text"
        Me.Rich_Text.Size = New System.Drawing.Size(826, 482)
        Me.Rich_Text.TabIndex = 6
        Me.Rich_Text.Text = "RichTextBox1"
        '
        'Frame0
        '
        Me.Frame0.BackColor = System.Drawing.SystemColors.Control
        Me.Frame0.Controls.Add(Me.Rich_Text)
        Me.Frame0.Dock = System.Windows.Forms.DockStyle.Top
        Me.Frame0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame0.Location = New System.Drawing.Point(0, 0)
        Me.Frame0.Name = "Frame0"
        Me.Frame0.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame0.Size = New System.Drawing.Size(826, 497)
        Me.Frame0.TabIndex = 5
        Me.Frame0.TabStop = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.CMD_PDF_VIEW)
        Me.Frame1.Controls.Add(Me.Cmd_PDF)
        Me.Frame1.Controls.Add(Me.Cmd_WORD_EXPORT_INVISIB)
        Me.Frame1.Controls.Add(Me.Cmd_WORD_EXPORT_VISIB)
        Me.Frame1.Controls.Add(Me.CmdExportXLS)
        Me.Frame1.Controls.Add(Me.CmdInizio)
        Me.Frame1.Controls.Add(Me.CmdEXIT)
        Me.Frame1.Controls.Add(Me.CmdBACK)
        Me.Frame1.Controls.Add(Me.Cmd_PRINT)
        Me.Frame1.Controls.Add(Me.CmdSave)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 500)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(826, 57)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.ExcelDecimalSeparatorComma)
        Me.GroupBox1.Controls.Add(Me.ExcelDecimalSeparatorPoint)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(232, 500)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(47, 56)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'OfferShow
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(826, 553)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame0)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(10, -6)
        Me.MaximizeBox = False
        Me.Name = "OfferShow"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OfferShow "
        Me.Frame0.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents CMD_PDF_VIEW As System.Windows.Forms.Button
    Public WithEvents Cmd_PDF As System.Windows.Forms.Button
    Friend WithEvents ExcelDecimalSeparatorComma As System.Windows.Forms.RadioButton
    Friend WithEvents ExcelDecimalSeparatorPoint As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
#End Region
End Class
