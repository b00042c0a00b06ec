<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AccGrgAll
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.g = New System.Windows.Forms.DataGridView()
        Me.Num = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Sigla = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodMag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Descr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Price = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Listed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.g, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'g
        '
        Me.g.AllowUserToAddRows = False
        Me.g.AllowUserToDeleteRows = False
        Me.g.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.g.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.g.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Num, Me.Sigla, Me.CodMag, Me.Descr, Me.Price, Me.Listed})
        Me.g.Dock = System.Windows.Forms.DockStyle.Fill
        Me.g.Name = "g"
        Me.g.ReadOnly = True
        Me.g.RowHeadersVisible = False
        Me.g.RowsDefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.g.TabIndex = 0
        '
        'columns
        '
        Me.Num.HeaderText = "N."
        Me.Num.Name = "Num"
        Me.Num.Width = 50
        Me.Sigla.HeaderText = "Type"
        Me.Sigla.Name = "Sigla"
        Me.Sigla.Width = 140
        Me.CodMag.HeaderText = "Code N."
        Me.CodMag.Name = "CodMag"
        Me.CodMag.Width = 110
        Me.Descr.HeaderText = "Descr"
        Me.Descr.Name = "Descr"
        Me.Descr.Width = 470
        Me.Price.HeaderText = "Price"
        Me.Price.Name = "Price"
        Me.Price.Width = 80
        Me.Listed.HeaderText = "Listed"
        Me.Listed.Name = "Listed"
        Me.Listed.Width = 100
        '
        'AccGrgAll
        '
        Me.ClientSize = New System.Drawing.Size(972, 600)
        Me.Controls.Add(Me.g)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "AccGrgAll"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AccGrgAll"
        CType(Me.g, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents g As System.Windows.Forms.DataGridView
    Friend WithEvents Num As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sigla As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodMag As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Descr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Price As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Listed As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
