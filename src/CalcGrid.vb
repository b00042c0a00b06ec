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

    ''' <summary>
    ''' The grid fills the form. Below it Frame1 holds the export buttons, the grouping (GroupBox1)
    ''' and orientation (GroupBox2) choices and, at the right, Back, Exit and Next (Frame2). The
    ''' hidden labels keep the tick and sort-glyph images.
    ''' </summary>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        ToolTip1 = New ToolTip(components)
        SaveFileDialog1 = New SaveFileDialog()
        PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        LblChecked = New Label() With {.Image = My.Resources.apply, .Visible = False}
        LblUnchecked = New Label() With {.Image = My.Resources.b_drop, .Visible = False}
        LblSort = New Label() With {.Image = My.Resources.move_up, .Visible = False}
        Column1 = New DataGridViewImageColumn() With {.ImageLayout = DataGridViewImageCellLayout.Zoom}
        grd = New DataGridView() With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False}
        grd.RowsDefaultCellStyle.Font = New Font("Arial", 15, FontStyle.Bold, GraphicsUnit.Pixel)
        grd.Columns.Add(Column1)
        ToolStripStatusLabel1 = New ToolStripStatusLabel()
        StatusStrip1 = New StatusStrip()
        StatusStrip1.Items.Add(ToolStripStatusLabel1)
        Frame1 = New GroupBox() With {.Dock = DockStyle.Bottom, .Height = 66}
        Frame2 = New GroupBox() With {.Dock = DockStyle.Right, .Width = 166}
        GroupBox1 = New GroupBox() With {.Width = 112, .Height = 62}
        GroupBox2 = New GroupBox() With {.Width = 112, .Height = 62}
        Dim x As Integer = 6
        CmdExport = NewButton(Of Button)(Frame1, x, My.Resources.TXT, "Export (txt)")
        CmdExcel = NewButton(Of Button)(Frame1, x, My.Resources.excel2, "Export (xlsx)")
        CMD_print = NewButton(Of Button)(Frame1, x, My.Resources.lc_print, "Print")
        Cmd_PDF = NewButton(Of Button)(Frame1, x, My.Resources.lch_exportdirecttopdf, "Export (pdf)")
        CMD_PDF_VIEW = NewButton(Of Button)(Frame1, x, My.Resources.lc_exportdirecttopdf, "Export + view (pdf)")
        Cmd_WORD_EXPORT_VISIB = NewButton(Of Button)(Frame1, x, My.Resources.word2, "Export (docx)")
        Cmd_WORD_EXPORT_INVISIB = NewButton(Of Button)(Frame1, x, My.Resources.word_print, "Print (docx)")
        Cmd_Diagram = NewButton(Of Button)(Frame1, x, My.Resources.lc26050, "Fan curves")
        Cmd_Melremex_View_3Speeds = NewButton(Of Button)(Frame1, x, My.Resources.lch10621, "The chosen unit at 3 speeds")
        CmdSelectAll = NewButton(Of Button)(Frame1, x, My.Resources.Select_all, "Select all")
        CmdClearAll = NewButton(Of Button)(Frame1, x, My.Resources.ClearAll, "Clear all")
        GroupBox1.Left = x
        GroupBox2.Left = x + GroupBox1.Width + 4
        Frame1.Controls.AddRange(New Control() {GroupBox1, GroupBox2, Frame2})
        x = 6
        GrupLinesByFunction = NewButton(Of RadioButton)(GroupBox1, x, My.Resources.linee1, "Lines grouped by function")
        GrupLinesByModel = NewButton(Of RadioButton)(GroupBox1, x, My.Resources.linee2, "Lines paired by model")
        x = 6
        ORIEN_PORTRAIT = NewButton(Of RadioButton)(GroupBox2, x, My.Resources.orien_portrait, "Portrait")
        ORIEN_LANDSCAPE = NewButton(Of RadioButton)(GroupBox2, x, My.Resources.orien_landscape, "Landscape")
        x = 6
        Cmd_BACK = NewButton(Of Button)(Frame2, x, My.Resources.back_large, "Back")
        Cmd_EXIT = NewButton(Of Button)(Frame2, x, My.Resources.application_exit, "Exit")
        Cmd_NEXT = NewButton(Of Button)(Frame2, x, My.Resources.lc06300, "Next")
        Controls.AddRange(New Control() {grd, Frame1, StatusStrip1})
        ClientSize = New Size(1200, 700)
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' A 48x40 image button, or a radio button drawn as one, placed at x in Box; x moves past it.
    ''' </summary>
    Private Function NewButton(Of T As {ButtonBase, New})(ByVal Box As Control, ByRef x As Integer, ByVal Img As Image, ByVal Tip As String) As T
        Dim b As New T() With {.Image = Img, .Left = x, .Top = 16, .Size = New Size(48, 40), .TabStop = False}
        If TypeOf b Is RadioButton Then CType(CObj(b), RadioButton).Appearance = Appearance.Button
        Box.Controls.Add(b)
        ToolTip1.SetToolTip(b, Tip)
        x += 52
        Return b
    End Function

    Private Sub CalcGrid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        KeyPreview = True
        SetFormIcon(Me)
        CLICKSTOP = True
        ' Closing with the window's X asks "EXIT?"; the buttons and keys set their own key.
        PUBLIC_DEFS.Parm.PressedKey = 31111
        ORIEN_LANDSCAPE.Checked = CalcGrid_LandScape
        ORIEN_PORTRAIT.Checked = Not CalcGrid_LandScape
        FanType = inp(ActualPos).FanType
        ' Pairing the lines by model needs the two functions of QualiFun 3 to 6.
        GrupLinesByFunction.Checked = True
        GroupBox1.Enabled = inp(ActualPos).QualiFun > 2
        COLUMN_WIDS()
        FORMAT_GRID()
        For i = 1 To LastTxts
            grd.Columns(i).HeaderText = Txts(i, 0)
        Next i
        SetInitialOrder()
        FillData()
        SetColorsByFunction()
        ' The rows come sorted by the num column, ascending.
        nCol = CCols.num
        oldColumn = nCol
        direction = asc
        grd_SortOrder = asc
        grd.Columns(nCol).HeaderCell.SortGlyphDirection = SortOrder.Ascending
        grd.Columns(nCol).HeaderCell.Style.BackColor = ColorSorted
        For i = 0 To grd.RowCount - 1
            grd.Rows(i).Cells(nCol).Style.BackColor = ColorSorted
        Next i
        ' The unit chosen before, or by the calculation, is highlighted; otherwise the first one.
        GRow = inp(ActualPos).SelectedUnit
        If GRow < ymin Or GRow > ymax Then GRow = ymin
        pRow = GRow
        Cmd_Melremex_View_3Speeds.Visible = Not x_SHOW_DETAILS_3SPEEDS
        ' The fan curves are drawn against the control voltage that the speed names give.
        Cmd_Diagram.Visible = Not DPW_CHART AndAlso DecP(Values_From_Calc(ymin).SPEED_NAME) > 0
        CmdSelectAll.Visible = grd.Columns(CCols.Selection).Visible
        CmdClearAll.Visible = CmdSelectAll.Visible
        CLICKSTOP = False
        ShowSel()
        grd.Select()
    End Sub

    ''' <summary>
    ''' The text-file export: the grid as fixed-width text in the .TXT file chosen in the dialog.
    ''' </summary>
    Private Sub CmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExport.Click
        If CLICKSTOP Then Exit Sub
        File_Is_for_Save_TEXTS = -1
        File_Is_for_Save_PDF = 0
        SetPseudoColWidths()
        DisableExports()
        SelectExportFile("(*.txt)|*.txt")
        ' PressedKey 10 (cancelled, or the file could not be opened) skips the export.
        If Parm.PressedKey = 10 Then
            Parm.PressedKey = 4
        Else
            DoPrint(OUT_TYPE.FILE)
            FileClose(1)
        End If
        EnableExports()
    End Sub

    ''' <summary>
    ''' Output widths in characters: the longest text of each column, header included, plus one;
    ''' 0 for the columns the grid hides. The outputs write the columns 1 to LastTxtsPrint.
    ''' </summary>
    Private Sub SetPseudoColWidths()
        LastTxtsPrint = LastTxts
        For i = 0 To LastTxts
            Col_Wid(i) = 0
            If grd.Columns(i).Visible Then
                For r = 0 To NumOfRows
                    If Len(Trim(Txts(i, r))) + 1 > Col_Wid(i) Then Col_Wid(i) = Len(Trim(Txts(i, r))) + 1
                Next r
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The grid as text, n = 0 to file channel 1, n = 3 to documentContents: operating data, the
    ''' table, the notes.
    ''' </summary>
    Private Sub DoPrint(ByVal n As Short)
        OutType = n
        PRINT_OPT_DATS()
        PRINT_TABLE_VALUES()
        If out_of_scope_of_Eurovent Then a = out_of_scope_text : PrintOneLin0()
        PRINT_FOOT_NOTE()
    End Sub

    ''' <summary>
    ''' The grid as a Word document in the temp folder (the first free &lt;user&gt;_FC_n.DOCX):
    ''' operating data, the table coloured by function, the notes. The visible export then opens
    ''' it, the other one prints it.
    ''' </summary>
    Private Sub DOCX_EXPORT_ON_Click()
        Dim CNT As Short
        If CLICKSTOP Then Exit Sub
        OutType = OUT_TYPE.DOCX
        SetPseudoColWidths()
        Def_Widths_of_Strings_in_Columns()
        DisableExports()
        For CNT = 0 To 9
            ProjArchiv = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & PROG_USER & "_FC_" & CNT & ".DOCX"
            If Not FileInUse(ProjArchiv) Then Exit For
        Next CNT
        Dim Fmt = Function(c As Color, b As Boolean) New Novacode.Formatting With {.FontFamily = "Arial", .Size = 10, .Bold = b, .FontColor = c}
        Format_f = Fmt(Color.Black, False)
        Format_black = Fmt(Color.Black, True)
        Format_blue = Fmt(Color.DarkBlue, True)
        Format_red = Fmt(Color.DarkRed, True)
        documentDocX = Novacode.DocX.Create(ProjArchiv)
        ' The logo: for DOCX, Excel_DOCX_Logo_Parameters gives the embedded resource's name.
        Dim Logo As String = "", Scale_Factor As Single = 1
        Excel_DOCX_Logo_Parameters(Logo, Scale_Factor)
        Dim istream As IO.Stream = If(Logo = "", Nothing, System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Logo))
        If istream IsNot Nothing Then
            Dim bLogo As New System.Drawing.Bitmap(istream)
            istream.Position = 0
            documentDocX.InsertParagraph().AppendPicture(documentDocX.AddImage(istream).CreatePicture(CInt(bLogo.Height / Scale_Factor), CInt(bLogo.Width / Scale_Factor)))
        End If
        PRINT_OPT_DATS()
        PRINT_TABLE_VALUES()
        If out_of_scope_of_Eurovent Then a = out_of_scope_text : PrintOneLin0()
        ' The same certification lines as in the workbook.
        XLSX_FOOT_NOTE()
        documentDocX.Save()
        EnableExports()
        OPEN_APPLICATION_TO_SHOW_FILE("docx")
    End Sub

    ''' <summary>
    ''' Sorts the units of the first function by the column nCol, as text for FieldType 2 and as
    ''' numbers otherwise, descending when direction is des; SetInitialOrder then places them.
    ''' </summary>
    Private Sub DO_SORT()
        Dim k As Integer, U(ymax) As Integer
        ReDim CodS(ymax), CodF(ymax)
        For k = 1 To ymax
            U(k) = k
            CodS(k) = Trim(Txts(nCol, k))
            CodF(k) = Val(Replace(Txts(nCol, k), ",", "."))
        Next k
        If FieldType = 2 Then DoSortS(ymax, CodS, U) Else DoSortF(ymax, CodF, U)
        If direction = des Then Array.Reverse(U, 1, ymax)
        SetInitialOrder(U)
    End Sub

    ''' <summary>
    ''' One grid line per Pos1 entry: the texts of that Txts row and, in column 0, its tick.
    ''' </summary>
    Private Sub FillData()
        grd.RowCount = UBound(Pos1)
        For r = 1 To UBound(Pos1)
            For i = 1 To LastTxts
                grd.Rows(r - 1).Cells(i).Value = Txts(i, Pos1(r))
                grd.Rows(r - 1).Cells(i).Style = grd.Rows(r - 1).Cells(i).Style.Clone() ' Mono's new rows share their column's style
            Next i
            grd.Rows(r - 1).Cells(CCols.Selection).Value = If(selecteds(r - 1), LblChecked.Image, LblUnchecked.Image)
        Next r
    End Sub

    ''' <summary>
    ''' Pos1(grid line) = Txts row. The rows 1 to ymax of the first function come in the order U
    ''' (as calculated when U is not given). The row of the same unit in the second function
    ''' (y2min + u - ymin) follows its row when the lines are paired by model, and otherwise takes
    ''' the same place in the second block, after the blank line.
    ''' </summary>
    Private Sub SetInitialOrder(Optional ByVal U() As Integer = Nothing)
        Dim k As Integer, u1 As Integer, y As Integer
        ReDim Pos1(NumOfRows)
        For k = 1 To NumOfRows
            Pos1(k) = If(ByCouples, y2min - 1, k)
        Next k
        For k = 1 To ymax
            u1 = If(U Is Nothing, k, U(k))
            y = y2min + u1 - ymin
            If ByCouples Then
                If 2 * k <= NumOfRows Then Pos1(2 * k - 1) = u1 : Pos1(2 * k) = y
            Else
                Pos1(k) = u1
                If y2min > 0 And k >= ymin And ymax + 2 + k - ymin <= NumOfRows Then Pos1(ymax + 2 + k - ymin) = y
            End If
        Next k
    End Sub

    ''' <summary>
    ''' Sends the line a to the output of OutType.
    ''' </summary>
    Private Sub PrintOneLin0()
        Select Case OutType
            Case OUT_TYPE.FILE
                PrintLine(1, a)
            Case OUT_TYPE.PRINT_NEW
                documentContents &= a & vbCrLf
            Case OUT_TYPE.PDF2
                PDF2_Print_TEXT(a)
            Case OUT_TYPE.LABEL
                LABEL_OF_DIAGRAMS.Text &= a & vbCrLf
            Case OUT_TYPE.EXCEL_xlsx
                XLSX_PrintLine0()
            Case OUT_TYPE.DOCX
                documentDocX.InsertParagraph(a, False, If(XSL_Bold, Format_black, Format_f))
        End Select
    End Sub

    ''' <summary>
    ''' The operating data as the operating data page shows them: the function line, then under
    ''' the cooling and heating headings "label: value unit" for each of its rows. l1Txt holds the
    ''' headings too (2 and 14), so the label of value k is l1Txt(k + 2) or, from the heating
    ''' values on, l1Txt(k + 3).
    ''' </summary>
    Private Sub PRINT_OPT_DATS()
        Dim k As Short
        Set_OPERDATA_NumericFields()
        Dim idx() As Short = {idxRaffPR, idxRaffPS, idxRaffM3h, idxRaffDbA, idxRaffTS, idxUR1, idxTH, idxRaffTE, idxRaffITU, idxRaffIQW, idxRaffIDPW, idxRiscPS, idxRiscM3h, idxRiscDbA, idxRiscTS, idxRiscTE, idxRiscITU, idxRiscIQW, idxRiscIDPW}
        XSL_Bold = True
        PDF2_USE_TABS = False
        a = l1Txt(1) & "  " & RaffText
        PrintOneLin0()
        For k = 1 To 19
            XSL_Bold = True
            PDF2_USE_TABS = False
            If k = 1 And idxRAFFREDD > 0 Then a = l1Txt(2) : PrintOneLin0()
            If k = 12 And idxRISCALD > 0 Then a = l1Txt(14) : PrintOneLin0()
            XSL_Bold = False
            PDF2_USE_TABS = True
            If idx(k - 1) > 0 Then
                a = Replace(l1Txt(k + If(k < 12, 2, 3)), ":", "") & ": " & Trim(l2Txt(k)) & " " & If(Qw_lh And (k = 10 Or k = 18), "l/h", l3Txt(k))
                PrintOneLin0()
            End If
        Next k
        PDF2_USE_TABS = False
        a = ""
        PrintOneLin0()
    End Sub

    ''' <summary>
    ''' PDF widths: the header may wrap at its spaces, so a shown column needs the longest of its
    ''' values and of the words of its header.
    ''' </summary>
    Private Sub Def_Widths_of_Strings_in_Columns()
        For i = 1 To LastTxtsPrint
            If Col_Wid(i) > 0 Then
                Col_Wid(i) = 1
                For r = 1 To NumOfRows
                    Col_Wid(i) = System.Math.Max(Col_Wid(i), Len(Trim(Txts(i, r))) + 1)
                Next r
                For Each s In Split(Trim(Txts(i, 0)))
                    Col_Wid(i) = System.Math.Max(Col_Wid(i), Len(s) + 1)
                Next
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The header and the grid lines in the grid's order (only the ticked ones when the selection
    ''' column is shown), each in the colour of its function: Fun 2 cooling, 1 heating. A model
    ''' name ending in "**" is out of the scope of the certification.
    ''' </summary>
    Private Sub PRINT_TABLE_VALUES()
        Dim rows As New List(Of Integer) From {0}
        For r = 1 To UBound(Pos1)
            If Not grd.Columns(CCols.Selection).Visible OrElse selecteds(r - 1) Then rows.Add(Pos1(r))
        Next r
        If OutType = OUT_TYPE.DOCX Then
            Dim wid As New List(Of Single)
            For i = 1 To LastTxtsPrint
                If Col_Wid(i) > 0 Then wid.Add(Col_Wid(i))
            Next i
            Paragraph1 = documentDocX.InsertParagraph()
            data_table = Paragraph1.InsertTableAfterSelf(rows.Count, wid.Count)
            data_table.SetWidths(wid.ToArray())
            data_table.AutoFit = Novacode.AutoFit.Window
        End If
        out_of_scope_of_Eurovent = False
        For k As Integer = 0 To rows.Count - 1
            For i = 1 To LastTxtsPrint
                TextAtCol(i) = Txts(i, rows(k))
            Next i
            Fun = If(inp(ActualPos).QualiFun = 2 Or inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 5, FUN_COOLING, FUN_HEATING)
            If rows(k) > ymax Then Fun = 3 - Fun
            If Trim(Txts(CCols.Modello, rows(k))).EndsWith("**") Then out_of_scope_of_Eurovent = True
            If OutType = OUT_TYPE.PDF2 Then
                PDF2_PrintOneLin(k = 0)
                Continue For
            End If
            Dim nc As Integer = 0
            a = ""
            For i = 1 To LastTxtsPrint
                If Col_Wid(i) > 0 And OutType = OUT_TYPE.DOCX Then
                    data_table.Rows(k).Cells(nc).Paragraphs.First().InsertText(Trim(TextAtCol(i)), False, If(k = 0, Format_black, If(Fun = FUN_COOLING, Format_blue, Format_red)))
                    nc += 1
                ElseIf Col_Wid(i) > 0 Then
                    a &= RSet(Trim(TextAtCol(i)), Col_Wid(i))
                End If
            Next i
            If OutType <> OUT_TYPE.DOCX Then PrintOneLin0()
        Next k
    End Sub

    ''' <summary>
    ''' Asks for the file to write (PressedKey 10 when cancelled) and keeps its name in
    ''' ProjArchiv. OpenArchDat opens a text file on channel 1; a PDF needs only the name.
    ''' </summary>
    Private Sub SelectExportFile(ByVal filter As String)
        With SaveFileDialog1
            .OverwritePrompt = True
            .Filter = filter
            .RestoreDirectory = True
            If Dir(NotDLL.My_Settings.PercorsoArchiviazioneProgetti, FileAttribute.Directory) <> "" Then .InitialDirectory = NotDLL.My_Settings.PercorsoArchiviazioneProgetti & "\"
            If .ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Parm.PressedKey = 10
                MsgBox("NOT SAVED!")
                Exit Sub
            End If
            ProjArchiv = .FileName
            If Not File_Is_for_Save_PDF Then OpenArchDat()
        End With
    End Sub

    ''' <summary>
    ''' Opens ProjArchiv with the program the system associates with it (the Word print button
    ''' prints it). Without such a program the file just stays where it was written; its name is
    ''' shown in the status bar.
    ''' </summary>
    Private Sub OPEN_APPLICATION_TO_SHOW_FILE(ByVal FileType As String)
        ToolStripStatusLabel1.Text = FileType & ": " & ProjArchiv
        Dim psi As New ProcessStartInfo(ProjArchiv)
        If OutType = OUT_TYPE.DOCX And Not EXPORT_VISIB Then psi.Verb = "print"
        Try
            Process.Start(psi)
        Catch ex As System.ComponentModel.Win32Exception
        End Try
    End Sub
End Class
