''' <summary>
''' Shows a frameless splash window with rounded corners, holding the application title, a second
''' title line, a marquee progress bar and an optional logo. The constructor places and styles the
''' controls, and Load makes the back color transparent. Paint then draws three nested rounded fills
''' so the corners in the back color vanish. A left mouse press hands the window to Windows so it
''' can be dragged.
''' </summary>
Class SPLASH2
    Inherits Form

    Private Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Integer
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Private Const HTCAPTION As Integer = 2
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1

    Private Sub SPLASH2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.SuspendLayout()
        ' Any area still showing the back color becomes see-through, so the corners left outside
        ' the rounded fills are not shown.
        Me.TransparencyKey = Me.BackColor
        Me.ResumeLayout()
    End Sub

    Private Sub SPLASH2_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = Me.ClientRectangle
        Dim b As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Cyan)
        Dim radius As Integer = 60
        ' The outer cyan fill covers the whole client area except the rounded-off corners, which
        ' keep the back color.
        FillRoundedRectangle(g, r, radius, b)
        Dim strokeWidth As Integer = 4 '4 is width used for transparency, 4/2=2 is overlap
        ' Each step shrinks the rectangle by 4 and moves it in by 2, so 2 pixels of the previous
        ' fill stay visible as a border. For a 300 by 150 client area, the white fill is 296 by
        ' 146 at (2,2) with radius 59, and the inner cyan fill is 292 by 142 at (4,4) with radius
        ' 58.
        r.Height = r.Height - strokeWidth
        r.Width = r.Width - strokeWidth
        r.X = r.X + strokeWidth / 2
        r.Y = r.Y + strokeWidth / 2
        ' strokeWidth / 4 is a Double division converted back to Integer, so each step takes 1 off
        ' the radius.
        radius = radius - strokeWidth / 4
        ' Each brush is disposed before the variable points to a new one, so no brush is left
        ' undisposed.
        b.Dispose()
        b = New SolidBrush(Color.White)
        FillRoundedRectangle(g, r, radius, b)
        strokeWidth = 4
        r.Height = r.Height - strokeWidth
        r.Width = r.Width - strokeWidth
        r.X = r.X + strokeWidth / 2
        r.Y = r.Y + strokeWidth / 2
        radius = radius - strokeWidth / 4
        b.Dispose()
        b = New SolidBrush(System.Drawing.Color.Cyan)
        FillRoundedRectangle(g, r, radius, b)
        b.Dispose()
    End Sub
    Private Sub SPLASH_FORM2_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        'allow form to be moved anywhere on screen
        If e.Button = MouseButtons.Left Then
            ' sender is the form itself, since this handler only handles the form's own MouseDown,
            ' and its Cursor is reached through late binding.
            sender.Cursor = Cursors.SizeAll
            ' Releasing capture and then sending a caption button press makes Windows run its own
            ' window drag. SendMessage returns only when that drag ends, after which the cursor is
            ' set to Hand.
            Call ReleaseCapture()
            Call SendMessage(Me.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)
            sender.Cursor = Cursors.Hand
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Label1 shows the assembly title and Label2 the title taken from NotDLL.
        Me.Label1.Text = My.Application.Info.Title
        Me.Label2.Text = NotDLL.AppTitle
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.Label1)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SPLASH2))
        Me.SuspendLayout()
        Me.Label2.BackColor = System.Drawing.Color.Cyan
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(30, 91)
        Me.Label2.Size = New System.Drawing.Size(236, 30)
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ProgressBar2.BackColor = System.Drawing.Color.Cyan
        Me.ProgressBar2.Location = New System.Drawing.Point(27, 70)
        Me.ProgressBar2.Size = New System.Drawing.Size(239, 12)
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.Label1.BackColor = System.Drawing.Color.Cyan
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Times", 32.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(64, 25)
        Me.Label1.Size = New System.Drawing.Size(239, 34)
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PictureBox1.BackColor = System.Drawing.Color.Cyan
        ' The logo is loaded only when IsUser returns false for all six listed names; otherwise
        ' the picture box stays empty.
        If Not IsUser("GARRINIX MTA") AndAlso Not IsUser("MELREMEX") AndAlso Not IsUser("CARRIER RENSALIO OEM MTA") AndAlso Not IsUser("FAIR") AndAlso Not IsUser("QUAVEVEL") AndAlso Not IsUser("DRAVIRIA") Then
            Me.PictureBox1.Image = My.Resources.Resources.logo2015.ToBitmap
        End If
        Me.PictureBox1.Location = New System.Drawing.Point(30, 26)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        ' AutoSize makes the box take the bitmap's own size, overriding the 32 by 32 set just
        ' above whenever an image is loaded.
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ResumeLayout()
    End Sub
End Class
