<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CalcGrid
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SaveFileDialog1 As SaveFileDialog

    Friend WithEvents grd As System.Windows.Forms.DataGridView
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As PrintPreviewDialog
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents Column1 As DataGridViewImageColumn
    Friend WithEvents Quant As DataGridViewTextBoxColumn
    Friend WithEvents Code As DataGridViewTextBoxColumn
    Friend WithEvents Descr As DataGridViewTextBoxColumn
    Friend WithEvents LblChecked As Label
    Friend WithEvents LblUnchecked As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GrupLinesByModel As RadioButton
    Friend WithEvents GrupLinesByFunction As RadioButton
    Friend WithEvents LblSort As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ORIEN_LANDSCAPE As RadioButton
    Friend WithEvents ORIEN_PORTRAIT As RadioButton

    Private Format_f As Novacode.Formatting
    Private documentDocX As Novacode.DocX
    Private Paragraph1 As Novacode.Paragraph
    Private data_table As Novacode.Table
    Private Format_red As Novacode.Formatting
    Private Format_blue As Novacode.Formatting
    Private Format_black As Novacode.Formatting
    Private FULL_DOC_CELL As Novacode.Cell
    Private Previous_Is_Header As Boolean
    Private LABEL_OF_DIAGRAMS As System.Windows.Forms.Label
    Private out_of_scope_of_Eurovent As Boolean
    Private AllowSelectionOfRows As Boolean
    Private PREC_PDF_OUTLINE As Boolean
    Private PDFVIEW As Utils.PDF_VIEW
    Private EXPORT_VISIB As Boolean
    Private LastTxtsPrint As Short
    Private ClosingBy As Integer
    Private documentContents As String
    Private PrinterFont As System.Drawing.Font
    Private stringToPrint As String
    Private i As Short
    Private fldLen As Short
    Private a As String
    Private j As Short
    Private r As Short
    Private QFun As Short
    Private Fun As Short
    Private IsAirRh As Short
    Private IsAirTh As Short
    Private GlycolConcIdx As Short
    Private ExtPressIdx As Short
    Private OutType As Short
    Private CLICKSTOP As Short
    Private gRows As Short
    Private GRow As Short
    Private pRow As Short
    Private XlsRow As Short
    Private XlsFirstRow As Short
    Private XlsFirstRowTable As Short
    Private XSL_Bold As Boolean
    Private XlsLastRow As Short
    Private w As Single
    Private H As Single
    Private FanType As Short
    Private LeftPrintPos As Single
    Private ByCouples As Boolean
    Private LineIndex As Integer
    Private Shared oldColumn As Integer
    Private Shared direction As Integer
    Private Shared nCol As Integer
    Private Shared grd_SortOrder As Integer
    Private Shared FieldType As Integer
    Private Pos1() As Integer
    Private CodS() As String
    Private CodF() As Single
    Private PDF2_USE_TABS As Boolean
    Private Document As PdfFileWriter.PdfDocument
    Private Contents As PdfFileWriter.PdfContents
    Private Page As PdfFileWriter.PdfPage
    Private ArialNormal As PdfFileWriter.PdfFont
    Private ArialBold As PdfFileWriter.PdfFont
    Private PDF2_PageHeight As Double
    Private PDF2_PageWidth As Double
    Private box() As PdfFileWriter.TextBox
    Private PDF_PREC_X As Single
    Private PDF_PREC_Y As Single
    Private PDF_Page_Num As Short
    Private PDF_Horizlin_Num As Short
    Private PDF_FONT_SIZE_BOLD As Single
    Private PDF_FONT_SIZE As Single
    Private PDF_FONT_SIZE_NORMAL As Single
    Private CHAR_HORIZ_SCALE_PERC As Short
    Private CHAR_SPACING As Single
    Private PDF_Y As Single
    Private PDF_X As Single
    Private Table_Closed As Boolean
    Private Application As Object
    Private ThisDocument As Object
    Private WdSln As Object
    Private WdRng As Object
    Private Wdtbl As Object
    Private Wd_Tbl_row As Integer
    Private XLSX_Document As SpreadsheetLight.SLDocument
    Private STYLE_HEADER As SpreadsheetLight.SLStyle
    Private OPT_DATS_STYLE As SpreadsheetLight.SLStyle
    Private OPT_DATS_STYLE_BOLD As SpreadsheetLight.SLStyle

End Class
