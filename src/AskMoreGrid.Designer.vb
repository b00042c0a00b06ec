<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskMoreGrid
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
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
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.CmdInizio = New System.Windows.Forms.Button
        Me.Cmd_Exit = New System.Windows.Forms.Button
        Me.Cmd_Next = New System.Windows.Forms.Button
        Me.Cmd_Back = New System.Windows.Forms.Button
        Me.CmdNewPos = New System.Windows.Forms.Button
        Me.CmdPosRevision = New System.Windows.Forms.Button
        Me.CmdPosDown = New System.Windows.Forms.Button
        Me.CmdPosUp = New System.Windows.Forms.Button
        Me.CmdDelPos = New System.Windows.Forms.Button
        Me.Frame0 = New System.Windows.Forms.GroupBox
        Me.lst = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Quant = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Code = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Descr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Frame0.SuspendLayout()
        CType(Me.lst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdInizio
        '
        Me.CmdInizio.BackColor = System.Drawing.SystemColors.Control
        Me.CmdInizio.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdInizio.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdInizio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdInizio.Image = My.Resources.Resources.lc06303
        Me.CmdInizio.Location = New System.Drawing.Point(601, 20)
        Me.CmdInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdInizio.Name = "CmdInizio"
        Me.CmdInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdInizio.Size = New System.Drawing.Size(64, 49)
        Me.CmdInizio.TabIndex = 16
        Me.CmdInizio.TabStop = False
        Me.CmdInizio.UseVisualStyleBackColor = False
        '
        'Cmd_Exit
        '
        Me.Cmd_Exit.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_Exit.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_Exit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_Exit.Image = My.Resources.Resources.application_exit
        Me.Cmd_Exit.Location = New System.Drawing.Point(529, 20)
        Me.Cmd_Exit.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_Exit.Name = "Cmd_Exit"
        Me.Cmd_Exit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_Exit.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_Exit.TabIndex = 15
        Me.Cmd_Exit.TabStop = False
        Me.Cmd_Exit.UseVisualStyleBackColor = False
        '
        'Cmd_Next
        '
        Me.Cmd_Next.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_Next.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_Next.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_Next.Image = My.Resources.Resources.lc06300
        Me.Cmd_Next.Location = New System.Drawing.Point(745, 20)
        Me.Cmd_Next.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_Next.Name = "Cmd_Next"
        Me.Cmd_Next.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_Next.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_Next.TabIndex = 14
        Me.Cmd_Next.TabStop = False
        Me.Cmd_Next.UseVisualStyleBackColor = False
        '
        'Cmd_Back
        '
        Me.Cmd_Back.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_Back.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_Back.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_Back.Image = My.Resources.Resources.back_large
        Me.Cmd_Back.Location = New System.Drawing.Point(673, 20)
        Me.Cmd_Back.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_Back.Name = "Cmd_Back"
        Me.Cmd_Back.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_Back.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_Back.TabIndex = 13
        Me.Cmd_Back.TabStop = False
        Me.Cmd_Back.UseVisualStyleBackColor = False
        '
        'CmdNewPos
        '
        Me.CmdNewPos.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNewPos.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNewPos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNewPos.Image = My.Resources.Resources.add_position
        Me.CmdNewPos.Location = New System.Drawing.Point(231, 20)
        Me.CmdNewPos.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdNewPos.Name = "CmdNewPos"
        Me.CmdNewPos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNewPos.Size = New System.Drawing.Size(64, 49)
        Me.CmdNewPos.TabIndex = 12
        Me.CmdNewPos.UseVisualStyleBackColor = False
        '
        'CmdPosRevision
        '
        Me.CmdPosRevision.BackColor = System.Drawing.SystemColors.Control
        Me.CmdPosRevision.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdPosRevision.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPosRevision.Image = My.Resources.Resources.lc038
        Me.CmdPosRevision.Location = New System.Drawing.Point(159, 20)
        Me.CmdPosRevision.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdPosRevision.Name = "CmdPosRevision"
        Me.CmdPosRevision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdPosRevision.Size = New System.Drawing.Size(64, 49)
        Me.CmdPosRevision.TabIndex = 4
        Me.CmdPosRevision.UseVisualStyleBackColor = False
        '
        'CmdPosDown
        '
        Me.CmdPosDown.BackColor = System.Drawing.SystemColors.Control
        Me.CmdPosDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdPosDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPosDown.Image = My.Resources.Resources.move_down
        Me.CmdPosDown.Location = New System.Drawing.Point(87, 20)
        Me.CmdPosDown.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdPosDown.Name = "CmdPosDown"
        Me.CmdPosDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdPosDown.Size = New System.Drawing.Size(64, 49)
        Me.CmdPosDown.TabIndex = 3
        Me.CmdPosDown.UseVisualStyleBackColor = False
        '
        'CmdPosUp
        '
        Me.CmdPosUp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdPosUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdPosUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPosUp.Image = My.Resources.Resources.move_up
        Me.CmdPosUp.Location = New System.Drawing.Point(15, 20)
        Me.CmdPosUp.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdPosUp.Name = "CmdPosUp"
        Me.CmdPosUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdPosUp.Size = New System.Drawing.Size(64, 49)
        Me.CmdPosUp.TabIndex = 2
        Me.CmdPosUp.UseVisualStyleBackColor = False
        '
        'CmdDelPos
        '
        Me.CmdDelPos.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDelPos.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDelPos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDelPos.Image = My.Resources.Resources.lc26050
        Me.CmdDelPos.Location = New System.Drawing.Point(303, 20)
        Me.CmdDelPos.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdDelPos.Name = "CmdDelPos"
        Me.CmdDelPos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDelPos.Size = New System.Drawing.Size(64, 49)
        Me.CmdDelPos.TabIndex = 1
        Me.CmdDelPos.UseVisualStyleBackColor = False
        '
        'Frame0
        '
        Me.Frame0.BackColor = System.Drawing.SystemColors.Control
        Me.Frame0.Controls.Add(Me.lst)
        Me.Frame0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame0.Location = New System.Drawing.Point(16, 64)
        Me.Frame0.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame0.Name = "Frame0"
        Me.Frame0.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame0.Size = New System.Drawing.Size(823, 425)
        Me.Frame0.TabIndex = 10
        Me.Frame0.TabStop = False
        '
        'lst
        '
        Me.lst.AllowUserToAddRows = False
        Me.lst.AllowUserToDeleteRows = False
        Me.lst.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.lst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Quant, Me.Code, Me.Descr})
        Me.lst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst.Location = New System.Drawing.Point(0, 15)
        Me.lst.Margin = New System.Windows.Forms.Padding(4)
        Me.lst.Name = "lst"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.lst.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.lst.RowTemplate.Height = 24
        Me.lst.Size = New System.Drawing.Size(823, 410)
        Me.lst.TabIndex = 2
        '
        'Column1
        '
        Me.Column1.FillWeight = 0.6656961!
        Me.Column1.HeaderText = "Select"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.ToolTipText = "Click to select accessory"
        '
        'Quant
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Format = "0"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.Quant.DefaultCellStyle = DataGridViewCellStyle2
        Me.Quant.FillWeight = 0.6656961!
        Me.Quant.HeaderText = "Quant"
        Me.Quant.MaxInputLength = 3
        Me.Quant.Name = "Quant"
        Me.Quant.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Quant.ToolTipText = "Input num. of pieces"
        '
        'Code
        '
        Me.Code.HeaderText = "Code"
        Me.Code.Name = "Code"
        Me.Code.ReadOnly = True
        Me.Code.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Descr
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Descr.DefaultCellStyle = DataGridViewCellStyle3
        Me.Descr.FillWeight = 24.89703!
        Me.Descr.HeaderText = "Descr"
        Me.Descr.Name = "Descr"
        Me.Descr.ReadOnly = True
        Me.Descr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.CmdInizio)
        Me.Frame1.Controls.Add(Me.Cmd_Exit)
        Me.Frame1.Controls.Add(Me.Cmd_Next)
        Me.Frame1.Controls.Add(Me.Cmd_Back)
        Me.Frame1.Controls.Add(Me.CmdNewPos)
        Me.Frame1.Controls.Add(Me.CmdPosRevision)
        Me.Frame1.Controls.Add(Me.CmdPosDown)
        Me.Frame1.Controls.Add(Me.CmdPosUp)
        Me.Frame1.Controls.Add(Me.CmdDelPos)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(15, 496)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(823, 73)
        Me.Frame1.TabIndex = 11
        Me.Frame1.TabStop = False
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(821, 53)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AskMoreGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(851, 583)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame0)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "AskMoreGrid"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AskMoreGrid"
        Me.Frame0.ResumeLayout(False)
        CType(Me.lst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Frame0 As System.Windows.Forms.GroupBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents CmdInizio As System.Windows.Forms.Button
    Public WithEvents Cmd_Exit As System.Windows.Forms.Button
    Public WithEvents Cmd_Next As System.Windows.Forms.Button
    Public WithEvents Cmd_Back As System.Windows.Forms.Button
    Public WithEvents CmdNewPos As System.Windows.Forms.Button
    Public WithEvents CmdPosRevision As System.Windows.Forms.Button
    Public WithEvents CmdPosDown As System.Windows.Forms.Button
    Public WithEvents CmdPosUp As System.Windows.Forms.Button
    Public WithEvents CmdDelPos As System.Windows.Forms.Button
    Friend WithEvents lst As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Quant As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Code As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Descr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
#End Region
End Class
