<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class What_Lang
    Inherits System.Windows.Forms.Form

    Friend WithEvents LstLang As System.Windows.Forms.ListBox
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LstLang = New System.Windows.Forms.ListBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.LstLang.Location = New System.Drawing.Point(12, 12)
        Me.LstLang.Size = New System.Drawing.Size(200, 160)
        Me.CmdOK.Location = New System.Drawing.Point(137, 182)
        Me.CmdOK.Size = New System.Drawing.Size(75, 26)
        Me.CmdCancel.Location = New System.Drawing.Point(12, 182)
        Me.CmdCancel.Size = New System.Drawing.Size(75, 26)
        Me.AcceptButton = Me.CmdOK
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(224, 220)
        Me.Controls.Add(Me.LstLang)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "What_Lang"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub
End Class
