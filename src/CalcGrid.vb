Imports SpreadsheetLight
Imports DocumentFormat.OpenXml

Partial Friend Class CalcGrid
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are Nothing until InitializeComponent runs in the constructor.
    ''' </summary>
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CommonDialog1Font As System.Windows.Forms.FontDialog
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents CmdExcel As System.Windows.Forms.Button
    Public WithEvents Cmd_BACK As System.Windows.Forms.Button
    Public WithEvents Cmd_NEXT As System.Windows.Forms.Button
    Public WithEvents Cmd_EXIT As System.Windows.Forms.Button
    Public WithEvents CmdExport As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents CMD_print As System.Windows.Forms.Button
    Public WithEvents Cmd_PDF As System.Windows.Forms.Button
    Public WithEvents CMD_PDF_VIEW As System.Windows.Forms.Button
    Public WithEvents Cmd_WORD_EXPORT_INVISIB As System.Windows.Forms.Button
    Public WithEvents Cmd_WORD_EXPORT_VISIB As System.Windows.Forms.Button
    Public WithEvents CmdClearAll As System.Windows.Forms.Button
    Public WithEvents CmdSelectAll As System.Windows.Forms.Button
    Public WithEvents Cmd_Melremex_View_3Speeds As System.Windows.Forms.Button
    Public WithEvents Cmd_Diagram As System.Windows.Forms.Button

    ''' <summary>
    ''' This is built once, when the form is created, so a later change to
    ''' PUBLIC_DEFS.out_of_scope_of_Certif is not picked up.
    ''' </summary>
    Dim out_of_scope_text As String = "** " + PUBLIC_DEFS.out_of_scope_of_Certif 'string used for diagonal out of scope lable: ** Out of scope of certification
    ''' <summary>
    ''' Per the note below, this flag chooses whether the grid print or PDF covers a single function
    ''' or all 3 speeds.
    ''' </summary>
    Dim x_SHOW_DETAILS_3SPEEDS As Boolean = False

    Dim des As Short = 2
    Dim asc As Short = 1
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 405 flags at indexes 0 to 404. An index of 405
    ''' or more raises IndexOutOfRangeException.
    ''' </summary>
    Dim selecteds(404) As Byte
    ''' <summary>
    ''' This holds three entries, at indexes 0 to 2.
    ''' </summary>
    Dim fncts(2) As Integer

    ''' <summary>
    ''' This holds three names, at indexes 0 to 2.
    ''' </summary>
    Dim FunzNam(2) As String
    Dim ColorSorted As System.Drawing.Color = Color.LightGray

    'Define at form level so it will retain its values (KEEP IN MIND THAT THE FORM RESERVES SOME PAGE
    'AREA FOR MARGINS).
    Dim A4_PageHeight As Double = 11.69 'A4_landscape page height , in iNCHES(29.7 cm = 11.69 inches)
    ''' <summary>
    ''' Both sizes are in inches. In the hundredths of an inch used by System.Drawing.Printing they
    ''' become 1169 and 827.
    ''' </summary>
    Dim A4_PageWidth As Double = 8.27 'A4_landscape page width , in iNCHES (21 cm = 8.27 inches)
    Dim PDF2_Landscape As Boolean = False 'just an initialization
    ''' <summary>
    ''' This holds 51 positions at indexes 0 to 50. Per the note below, it is sized for the
    ''' all-3-speeds PDF, even when only one function is printed.
    ''' </summary>
    Dim PDF_Horizlin_Ypos(50) As Single
    'This Dimension statement is used after pressing Print PDF button in DIAGRAM 3 Speeds . SINCE
    'X_SHOW_DETAIL_3SPEEDS flag is USED TO SELECT WHETHER THE PRINT/PDF OF THE GRID IS THAT OF A SINGLE 
    'FUNCT. OR THAT OF ALL 3 SPEEDS. 
    'The code was developed having in mind the structure of PDF for ALL 3 SPEEDS,
    'so the vector of lines is sized for that case also when generating the PDF of a single function.

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property SHOW_DETAILS_3SPEEDS() As Boolean
        Get
            Return x_SHOW_DETAILS_3SPEEDS
        End Get
        Set(ByVal value As Boolean)
            x_SHOW_DETAILS_3SPEEDS = value
        End Set
    End Property

    Private Sub InitializeComponent()
        Throw New NotImplementedException()
    End Sub

    Private Sub SetPseudoColWidths()
        Throw New NotImplementedException()
    End Sub

    Private Sub DoPrint(ByVal n As Short)
        Throw New NotImplementedException()
    End Sub

    Private Sub DOCX_EXPORT_ON_Click()
        Throw New NotImplementedException()
    End Sub

    Private Sub DO_SORT()
        Throw New NotImplementedException()
    End Sub

    Private Sub FillData()
        Throw New NotImplementedException()
    End Sub

    Private Sub SetInitialOrder()
        Throw New NotImplementedException()
    End Sub

    Private Sub PrintOneLin0()
        Throw New NotImplementedException()
    End Sub

    Private Sub PRINT_OPT_DATS()
        Throw New NotImplementedException()
    End Sub

    Private Sub Def_Widths_of_Strings_in_Columns()
        Throw New NotImplementedException()
    End Sub

    Private Sub PRINT_TABLE_VALUES()
        Throw New NotImplementedException()
    End Sub

    Private Sub SelectExportFile(ByVal filter As String)
        Throw New NotImplementedException()
    End Sub

    Private Sub OPEN_APPLICATION_TO_SHOW_FILE(ByVal FileType As String)
        Throw New NotImplementedException()
    End Sub
End Class
