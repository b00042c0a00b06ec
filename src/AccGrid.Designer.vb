Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AccGrid
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.g = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Quant = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Code = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodMag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Descr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cmd_AccGridAll = New System.Windows.Forms.Button()
        Me.CmdClearAll = New System.Windows.Forms.Button()
        Me.CmdInizio = New System.Windows.Forms.Button()
        Me.Cmd_EXIT = New System.Windows.Forms.Button()
        Me.Cmd_BACK = New System.Windows.Forms.Button()
        Me.Cmd_NEXT = New System.Windows.Forms.Button()
        Me.CmdExcel = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.LblChecked = New System.Windows.Forms.Label()
        Me.LblUnchecked = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.g, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'g
        '
        Me.g.AllowUserToAddRows = False
        Me.g.AllowUserToDeleteRows = False
        Me.g.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.g.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Quant, Me.Code, Me.CodMag, Me.Descr})
        Me.g.Dock = System.Windows.Forms.DockStyle.Top
        Me.g.Location = New System.Drawing.Point(4, 21)
        Me.g.Margin = New System.Windows.Forms.Padding(4)
        Me.g.Name = "g"
        Me.g.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.g.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.g.MultiSelect = False
        Me.g.RowHeadersVisible = False
        Me.g.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.g.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.g.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.g.RowTemplate.Height = 24
        Me.g.Size = New System.Drawing.Size(1083, 509)
        Me.g.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.FillWeight = 0.6656961!
        Me.Column1.HeaderText = "Select"
        Me.Column1.Image = My.Resources.Resources.orien_landscape
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.ToolTipText = "Click to select accessory"
        Me.Column1.Width = 26
        '
        'Quant
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Format = "0"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.Quant.DefaultCellStyle = DataGridViewCellStyle5
        Me.Quant.FillWeight = 0.6656961!
        Me.Quant.HeaderText = "Quant"
        Me.Quant.MaxInputLength = 3
        Me.Quant.Name = "Quant"
        Me.Quant.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Quant.ToolTipText = "Input num. of pieces"
        Me.Quant.Width = 40
        '
        'Code
        '
        Me.Code.HeaderText = "Code"
        Me.Code.Name = "Code"
        Me.Code.ReadOnly = True
        Me.Code.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Code.Width = 160
        '
        'CodMag
        '
        Me.CodMag.HeaderText = "Code N."
        Me.CodMag.Name = "CodMag"
        Me.CodMag.ReadOnly = True
        Me.CodMag.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CodMag.Width = 120
        '
        'Descr
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Descr.DefaultCellStyle = DataGridViewCellStyle6
        Me.Descr.FillWeight = 24.89703!
        Me.Descr.HeaderText = "Descr"
        Me.Descr.Name = "Descr"
        Me.Descr.ReadOnly = True
        Me.Descr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Descr.Width = 715
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.g)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(1091, 532)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'Cmd_AccGridAll
        '
        Me.Cmd_AccGridAll.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_AccGridAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_AccGridAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_AccGridAll.Image = My.Resources.Resources.lc038
        Me.Cmd_AccGridAll.Location = New System.Drawing.Point(58, 16)
        Me.Cmd_AccGridAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_AccGridAll.Name = "Cmd_AccGridAll"
        Me.Cmd_AccGridAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_AccGridAll.Size = New System.Drawing.Size(42, 48)
        Me.Cmd_AccGridAll.TabIndex = 22
        Me.Cmd_AccGridAll.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_AccGridAll, "View full list")
        Me.Cmd_AccGridAll.UseVisualStyleBackColor = False
        '
        'CmdClearAll
        '
        Me.CmdClearAll.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClearAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClearAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClearAll.Image = My.Resources.Resources.ClearAll
        Me.CmdClearAll.Location = New System.Drawing.Point(8, 16)
        Me.CmdClearAll.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdClearAll.Name = "CmdClearAll"
        Me.CmdClearAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClearAll.Size = New System.Drawing.Size(42, 48)
        Me.CmdClearAll.TabIndex = 18
        Me.CmdClearAll.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdClearAll, "Clear All Selected ")
        Me.CmdClearAll.UseVisualStyleBackColor = False
        '
        'CmdInizio
        '
        Me.CmdInizio.BackColor = System.Drawing.SystemColors.Control
        Me.CmdInizio.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdInizio.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdInizio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdInizio.Image = My.Resources.Resources.lc06303
        Me.CmdInizio.Location = New System.Drawing.Point(924, 16)
        Me.CmdInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdInizio.Name = "CmdInizio"
        Me.CmdInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdInizio.Size = New System.Drawing.Size(42, 48)
        Me.CmdInizio.TabIndex = 17
        Me.CmdInizio.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdInizio, "To beginning")
        Me.CmdInizio.UseVisualStyleBackColor = False
        '
        'Cmd_EXIT
        '
        Me.Cmd_EXIT.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_EXIT.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_EXIT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_EXIT.Image = My.Resources.Resources.application_exit
        Me.Cmd_EXIT.Location = New System.Drawing.Point(874, 16)
        Me.Cmd_EXIT.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_EXIT.Name = "Cmd_EXIT"
        Me.Cmd_EXIT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_EXIT.Size = New System.Drawing.Size(42, 48)
        Me.Cmd_EXIT.TabIndex = 6
        Me.Cmd_EXIT.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_EXIT, "Exit")
        Me.Cmd_EXIT.UseVisualStyleBackColor = False
        '
        'Cmd_BACK
        '
        Me.Cmd_BACK.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_BACK.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_BACK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_BACK.Image = My.Resources.Resources.back_large
        Me.Cmd_BACK.Location = New System.Drawing.Point(974, 16)
        Me.Cmd_BACK.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_BACK.Name = "Cmd_BACK"
        Me.Cmd_BACK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_BACK.Size = New System.Drawing.Size(42, 48)
        Me.Cmd_BACK.TabIndex = 5
        Me.Cmd_BACK.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_BACK, "Back")
        Me.Cmd_BACK.UseVisualStyleBackColor = False
        '
        'Cmd_NEXT
        '
        Me.Cmd_NEXT.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_NEXT.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_NEXT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_NEXT.Image = My.Resources.Resources.lc06300
        Me.Cmd_NEXT.Location = New System.Drawing.Point(1024, 16)
        Me.Cmd_NEXT.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_NEXT.Name = "Cmd_NEXT"
        Me.Cmd_NEXT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_NEXT.Size = New System.Drawing.Size(42, 48)
        Me.Cmd_NEXT.TabIndex = 4
        Me.Cmd_NEXT.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_NEXT, "OK")
        Me.Cmd_NEXT.UseVisualStyleBackColor = False
        '
        'CmdExcel
        '
        Me.CmdExcel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExcel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdExcel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdExcel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdExcel.Image = My.Resources.Resources.excel2
        Me.CmdExcel.Location = New System.Drawing.Point(824, 16)
        Me.CmdExcel.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdExcel.Name = "CmdExcel"
        Me.CmdExcel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdExcel.Size = New System.Drawing.Size(42, 48)
        Me.CmdExcel.TabIndex = 23
        Me.CmdExcel.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdExcel, "Export (xls)")
        Me.CmdExcel.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.CmdExcel)
        Me.Frame2.Controls.Add(Me.Cmd_AccGridAll)
        Me.Frame2.Controls.Add(Me.LblChecked)
        Me.Frame2.Controls.Add(Me.LblUnchecked)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.CmdClearAll)
        Me.Frame2.Controls.Add(Me.CmdInizio)
        Me.Frame2.Controls.Add(Me.Cmd_EXIT)
        Me.Frame2.Controls.Add(Me.Cmd_BACK)
        Me.Frame2.Controls.Add(Me.Cmd_NEXT)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(12, 551)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(1072, 71)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        '
        'LblChecked
        '
        Me.LblChecked.Image = My.Resources.Resources.apply
        Me.LblChecked.Location = New System.Drawing.Point(-4, 16)
        Me.LblChecked.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblChecked.Name = "LblChecked"
        Me.LblChecked.Size = New System.Drawing.Size(31, 23)
        Me.LblChecked.TabIndex = 21
        Me.LblChecked.Visible = False
        '
        'LblUnchecked
        '
        Me.LblUnchecked.Image = My.Resources.Resources.b_drop
        Me.LblUnchecked.Location = New System.Drawing.Point(-4, 47)
        Me.LblUnchecked.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblUnchecked.Name = "LblUnchecked"
        Me.LblUnchecked.Size = New System.Drawing.Size(39, 16)
        Me.LblUnchecked.TabIndex = 20
        Me.LblUnchecked.Visible = False
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(108, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(709, 49)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.Khaki
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 625)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1091, 24)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(174, 19)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'AccGrid
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1091, 649)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "AccGrid"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AccGrid"
        CType(Me.g, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents g As System.Windows.Forms.DataGridView
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents CmdClearAll As System.Windows.Forms.Button
    Public WithEvents CmdInizio As System.Windows.Forms.Button
    Public WithEvents Cmd_EXIT As System.Windows.Forms.Button
    Public WithEvents Cmd_BACK As System.Windows.Forms.Button
    Public WithEvents Cmd_NEXT As System.Windows.Forms.Button
    Friend WithEvents LblChecked As System.Windows.Forms.Label
    Friend WithEvents LblUnchecked As System.Windows.Forms.Label
    Public WithEvents Cmd_AccGridAll As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Quant As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Code As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodMag As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Descr As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents CmdExcel As System.Windows.Forms.Button
#End Region
End Class
