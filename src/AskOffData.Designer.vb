<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskOffData
#Region "Windows Form Designer generated code "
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
	Public WithEvents Cmd12 As System.Windows.Forms.Button
	Public WithEvents Cmd11 As System.Windows.Forms.Button
	Public WithEvents Cmd14 As System.Windows.Forms.Button
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents t1 As System.Windows.Forms.TextBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Cmd12 = New System.Windows.Forms.Button
		Me.Cmd11 = New System.Windows.Forms.Button
		Me.Cmd14 = New System.Windows.Forms.Button
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.t1 = New System.Windows.Forms.TextBox
		Me.Frame3.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.Cmd12.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Cmd12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd12.Image = My.Resources.Resources.back_large
		Me.Cmd12.Location = New System.Drawing.Point(208, 16)
		Me.Cmd12.Name = "Cmd12"
		Me.Cmd12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd12.Size = New System.Drawing.Size(64, 36)
		Me.Cmd12.TabIndex = 5
		Me.Cmd12.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Cmd12, "Back")
		Me.Cmd12.UseVisualStyleBackColor = False
		Me.Cmd11.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Cmd11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd11.Image = My.Resources.Resources.lc06300
		Me.Cmd11.Location = New System.Drawing.Point(320, 16)
		Me.Cmd11.Name = "Cmd11"
		Me.Cmd11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd11.Size = New System.Drawing.Size(64, 36)
		Me.Cmd11.TabIndex = 4
		Me.Cmd11.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Cmd11, "OK")
		Me.Cmd11.UseVisualStyleBackColor = False
		Me.Cmd14.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Cmd14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd14.Image = My.Resources.Resources.application_exit
		Me.Cmd14.Location = New System.Drawing.Point(432, 16)
		Me.Cmd14.Name = "Cmd14"
		Me.Cmd14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd14.Size = New System.Drawing.Size(64, 36)
		Me.Cmd14.TabIndex = 3
		Me.Cmd14.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Cmd14, "Exit")
		Me.Cmd14.UseVisualStyleBackColor = False
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.Cmd12)
		Me.Frame3.Controls.Add(Me.Cmd11)
		Me.Frame3.Controls.Add(Me.Cmd14)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(8, 536)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(625, 59)
		Me.Frame3.TabIndex = 2
		Me.Frame3.TabStop = False
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(8, 464)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(625, 73)
		Me.Frame2.TabIndex = 1
		Me.Frame2.TabStop = False
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.t1)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(625, 337)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.t1.AcceptsReturn = True
		Me.t1.BackColor = System.Drawing.Color.White
		Me.t1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.t1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.t1.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.t1.ForeColor = System.Drawing.Color.Black
		Me.t1.Location = New System.Drawing.Point(568, 16)
		Me.t1.MaxLength = 0
		Me.t1.Name = "t1"
		Me.t1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.t1.Size = New System.Drawing.Size(53, 25)
		Me.t1.TabIndex = 7
		Me.t1.Text = " t1"
		Me.t1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.AcceptButton = Me.Cmd11
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.Cmd12
		Me.ClientSize = New System.Drawing.Size(640, 601)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(10, 13)
		Me.MaximizeBox = False
		Me.Name = "AskOffData"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "AskOffData"
		Me.Frame3.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
