<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PROGRESS_OF_CALC
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelNumCalcs As System.Windows.Forms.Label
    Friend WithEvents CmdInterrupt As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelNumCalcs = New System.Windows.Forms.Label()
        Me.CmdInterrupt = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.LabelNumCalcs.Location = New System.Drawing.Point(12, 12)
        Me.LabelNumCalcs.Size = New System.Drawing.Size(296, 40)
        Me.LabelNumCalcs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CmdInterrupt.Location = New System.Drawing.Point(120, 60)
        Me.CmdInterrupt.Size = New System.Drawing.Size(80, 26)
        Me.CmdInterrupt.Text = "STOP"
        Me.ClientSize = New System.Drawing.Size(320, 98)
        Me.Controls.Add(Me.LabelNumCalcs)
        Me.Controls.Add(Me.CmdInterrupt)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "PROGRESS_OF_CALC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
    End Sub
End Class
