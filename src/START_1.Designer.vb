<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class START
	Inherits System.Windows.Forms.Form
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
    Public WithEvents Cmd_EXIT_PROG As System.Windows.Forms.Button
    Public WithEvents CmdNEXT As System.Windows.Forms.Button
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Option00 As System.Windows.Forms.RadioButton
    Public WithEvents Option01 As System.Windows.Forms.RadioButton
    Public WithEvents Option02 As System.Windows.Forms.RadioButton
    Public WithEvents Option03 As System.Windows.Forms.RadioButton
    Public WithEvents Option04 As System.Windows.Forms.RadioButton
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cmd_EXIT_PROG = New System.Windows.Forms.Button()
        Me.CmdNEXT = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Option00 = New System.Windows.Forms.RadioButton()
        Me.Option01 = New System.Windows.Forms.RadioButton()
        Me.Option02 = New System.Windows.Forms.RadioButton()
        Me.Option03 = New System.Windows.Forms.RadioButton()
        Me.Option04 = New System.Windows.Forms.RadioButton()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmd_EXIT_PROG
        '
        Me.Cmd_EXIT_PROG.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_EXIT_PROG.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_EXIT_PROG.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Cmd_EXIT_PROG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_EXIT_PROG.Image = Global.PELNEDOR.My.Resources.Resources.application_exit
        Me.Cmd_EXIT_PROG.Location = New System.Drawing.Point(119, 19)
        Me.Cmd_EXIT_PROG.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_EXIT_PROG.Name = "Cmd_EXIT_PROG"
        Me.Cmd_EXIT_PROG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_EXIT_PROG.Size = New System.Drawing.Size(71, 38)
        Me.Cmd_EXIT_PROG.TabIndex = 8
        Me.Cmd_EXIT_PROG.TabStop = False
        Me.Cmd_EXIT_PROG.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.Cmd_EXIT_PROG, "Exit")
        Me.Cmd_EXIT_PROG.UseVisualStyleBackColor = False
        '
        'CmdNEXT
        '
        Me.CmdNEXT.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNEXT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNEXT.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CmdNEXT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNEXT.Image = Global.PELNEDOR.My.Resources.Resources.lc06300
        Me.CmdNEXT.Location = New System.Drawing.Point(272, 19)
        Me.CmdNEXT.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdNEXT.Name = "CmdNEXT"
        Me.CmdNEXT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNEXT.Size = New System.Drawing.Size(70, 38)
        Me.CmdNEXT.TabIndex = 7
        Me.CmdNEXT.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdNEXT, "OK")
        Me.CmdNEXT.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Cmd_EXIT_PROG)
        Me.Frame2.Controls.Add(Me.CmdNEXT)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(11, 203)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(534, 68)
        Me.Frame2.TabIndex = 6
        Me.Frame2.TabStop = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Option00)
        Me.Frame1.Controls.Add(Me.Option01)
        Me.Frame1.Controls.Add(Me.Option02)
        Me.Frame1.Controls.Add(Me.Option03)
        Me.Frame1.Controls.Add(Me.Option04)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(11, 10)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(534, 185)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'Option00
        '
        Me.Option00.BackColor = System.Drawing.SystemColors.Control
        Me.Option00.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option00.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Option00.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option00.Location = New System.Drawing.Point(12, 19)
        Me.Option00.Margin = New System.Windows.Forms.Padding(4)
        Me.Option00.Name = "Option00"
        Me.Option00.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option00.Size = New System.Drawing.Size(478, 30)
        Me.Option00.TabIndex = 5
        Me.Option00.Text = "Option1"
        Me.Option00.UseVisualStyleBackColor = False
        '
        'Option01
        '
        Me.Option01.BackColor = System.Drawing.SystemColors.Control
        Me.Option01.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option01.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Option01.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option01.Location = New System.Drawing.Point(12, 50)
        Me.Option01.Margin = New System.Windows.Forms.Padding(4)
        Me.Option01.Name = "Option01"
        Me.Option01.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option01.Size = New System.Drawing.Size(478, 30)
        Me.Option01.TabIndex = 4
        Me.Option01.Text = "Option1"
        Me.Option01.UseVisualStyleBackColor = False
        '
        'Option02
        '
        Me.Option02.BackColor = System.Drawing.SystemColors.Control
        Me.Option02.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option02.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Option02.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option02.Location = New System.Drawing.Point(12, 81)
        Me.Option02.Margin = New System.Windows.Forms.Padding(4)
        Me.Option02.Name = "Option02"
        Me.Option02.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option02.Size = New System.Drawing.Size(478, 30)
        Me.Option02.TabIndex = 3
        Me.Option02.Text = "Option1"
        Me.Option02.UseVisualStyleBackColor = False
        '
        'Option03
        '
        Me.Option03.BackColor = System.Drawing.SystemColors.Control
        Me.Option03.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option03.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Option03.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option03.Location = New System.Drawing.Point(12, 112)
        Me.Option03.Margin = New System.Windows.Forms.Padding(4)
        Me.Option03.Name = "Option03"
        Me.Option03.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option03.Size = New System.Drawing.Size(478, 30)
        Me.Option03.TabIndex = 2
        Me.Option03.Text = "Option1"
        Me.Option03.UseVisualStyleBackColor = False
        '
        'Option04
        '
        Me.Option04.BackColor = System.Drawing.SystemColors.Control
        Me.Option04.Checked = True
        Me.Option04.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option04.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Option04.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option04.Location = New System.Drawing.Point(12, 143)
        Me.Option04.Margin = New System.Windows.Forms.Padding(4)
        Me.Option04.Name = "Option04"
        Me.Option04.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option04.Size = New System.Drawing.Size(478, 30)
        Me.Option04.TabIndex = 1
        Me.Option04.TabStop = True
        Me.Option04.Text = "Option1"
        Me.Option04.UseVisualStyleBackColor = False
        '
        'START
        '
        Me.AcceptButton = Me.CmdNEXT
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(556, 272)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "START"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
