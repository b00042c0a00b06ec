<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskOperData2
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.t1 = New System.Windows.Forms.TextBox()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Cmd12 = New System.Windows.Forms.Button()
		Me.Cmd11 = New System.Windows.Forms.Button()
		Me.Cmd14 = New System.Windows.Forms.Button()
		Me.CoilCalcMethod1 = New System.Windows.Forms.RadioButton()
		Me.CoilCalcMethod2 = New System.Windows.Forms.RadioButton()
		Me.FrameCoilCalcMethods = New System.Windows.Forms.GroupBox()
		Me.FrameCoilCalcMethods.SuspendLayout()
		Me.SuspendLayout()
		'
		't1
		'
		Me.t1.AcceptsReturn = True
		Me.t1.BackColor = System.Drawing.SystemColors.Window
		Me.t1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.t1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.t1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.t1.Location = New System.Drawing.Point(62, 12)
		Me.t1.MaxLength = 0
		Me.t1.Name = "t1"
		Me.t1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.t1.Size = New System.Drawing.Size(121, 24)
		Me.t1.TabIndex = 2
		Me.t1.TabStop = False
		Me.t1.Text = " t1"
		'
		'Cmd12
		'
		Me.Cmd12.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd12.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.Cmd12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd12.Image = My.Resources.Resources.back_large
		Me.Cmd12.Location = New System.Drawing.Point(18, 114)
		Me.Cmd12.Name = "Cmd12"
		Me.Cmd12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd12.Size = New System.Drawing.Size(64, 38)
		Me.Cmd12.TabIndex = 9
		Me.Cmd12.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Cmd12, "Back")
		Me.Cmd12.UseVisualStyleBackColor = False
		'
		'Cmd11
		'
		Me.Cmd11.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd11.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.Cmd11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd11.Image = My.Resources.Resources.lc06300
		Me.Cmd11.Location = New System.Drawing.Point(114, 114)
		Me.Cmd11.Name = "Cmd11"
		Me.Cmd11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd11.Size = New System.Drawing.Size(64, 38)
		Me.Cmd11.TabIndex = 8
		Me.Cmd11.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Cmd11, "OK")
		Me.Cmd11.UseVisualStyleBackColor = False
		'
		'Cmd14
		'
		Me.Cmd14.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd14.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.Cmd14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd14.Image = My.Resources.Resources.application_exit
		Me.Cmd14.Location = New System.Drawing.Point(210, 114)
		Me.Cmd14.Name = "Cmd14"
		Me.Cmd14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd14.Size = New System.Drawing.Size(64, 38)
		Me.Cmd14.TabIndex = 7
		Me.Cmd14.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Cmd14, "Exit")
		Me.Cmd14.UseVisualStyleBackColor = False
		'
		'CoilCalcMethod1
		'
		Me.CoilCalcMethod1.AutoSize = True
		Me.CoilCalcMethod1.Location = New System.Drawing.Point(4, 12)
		Me.CoilCalcMethod1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
		Me.CoilCalcMethod1.Name = "CoilCalcMethod1"
		Me.CoilCalcMethod1.Size = New System.Drawing.Size(35, 22)
		Me.CoilCalcMethod1.TabIndex = 28
		Me.CoilCalcMethod1.TabStop = True
		Me.CoilCalcMethod1.Text = "1"
		Me.CoilCalcMethod1.UseVisualStyleBackColor = True
		'
		'CoilCalcMethod2
		'
		Me.CoilCalcMethod2.AutoSize = True
		Me.CoilCalcMethod2.Location = New System.Drawing.Point(34, 12)
		Me.CoilCalcMethod2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
		Me.CoilCalcMethod2.Name = "CoilCalcMethod2"
		Me.CoilCalcMethod2.Size = New System.Drawing.Size(35, 22)
		Me.CoilCalcMethod2.TabIndex = 29
		Me.CoilCalcMethod2.TabStop = True
		Me.CoilCalcMethod2.Text = "2"
		Me.CoilCalcMethod2.UseVisualStyleBackColor = True
		'
		'FrameCoilCalcMethods
		'
		Me.FrameCoilCalcMethods.Controls.Add(Me.CoilCalcMethod2)
		Me.FrameCoilCalcMethods.Controls.Add(Me.CoilCalcMethod1)
		Me.FrameCoilCalcMethods.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.FrameCoilCalcMethods.Location = New System.Drawing.Point(292, 114)
		Me.FrameCoilCalcMethods.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
		Me.FrameCoilCalcMethods.Name = "FrameCoilCalcMethods"
		Me.FrameCoilCalcMethods.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
		Me.FrameCoilCalcMethods.Size = New System.Drawing.Size(63, 38)
		Me.FrameCoilCalcMethods.TabIndex = 10
		Me.FrameCoilCalcMethods.TabStop = False
		Me.FrameCoilCalcMethods.Text = "Coil Calc"
		'
		'AskOperData2
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.ClientSize = New System.Drawing.Size(664, 498)
		Me.Controls.Add(Me.FrameCoilCalcMethods)
		Me.Controls.Add(Me.Cmd12)
		Me.Controls.Add(Me.Cmd11)
		Me.Controls.Add(Me.Cmd14)
		Me.Controls.Add(Me.t1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.Name = "AskOperData2"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Form2"
		Me.FrameCoilCalcMethods.ResumeLayout(False)
		Me.FrameCoilCalcMethods.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
	Public WithEvents t1 As System.Windows.Forms.TextBox
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Cmd12 As System.Windows.Forms.Button
	Public WithEvents Cmd11 As System.Windows.Forms.Button
	Public WithEvents Cmd14 As System.Windows.Forms.Button
	Friend WithEvents FrameCoilCalcMethods As System.Windows.Forms.GroupBox
	Friend WithEvents CoilCalcMethod1 As System.Windows.Forms.RadioButton
	Friend WithEvents CoilCalcMethod2 As System.Windows.Forms.RadioButton
End Class
