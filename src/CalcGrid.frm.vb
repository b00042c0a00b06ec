' Exports the calculation grid to two targets: a Word document driven through late-bound objects
' (ThisDocument, the WdSln selection and the Wdtbl table) and an XLSX workbook built with
' SpreadsheetLight. The Word helpers share a row cursor (Wd_Tbl_row) and page setup, and the Excel
' path shares XlsRow and XLSX_Document. DO_EXCEL_XLSX runs the Excel steps in a fixed order:
' create the document, add the logo, write the option data, then the table and the footnote, then
' save to a free temp file name and open it. Both paths read column visibility from Col_Wid.
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.IO


Partial Friend Class CalcGrid
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The defaults 2089 and 631 only supply the aspect ratio. The picture is fitted to PercWid
    ''' percent of the usable page width and right-aligned at the top of the page, and any exception
    ''' leaves the document unchanged.
    ''' </summary>
    Private Sub WORD_Add_Picture(ByVal [File_Name] As String, Optional ByVal PercWid As Single = 25, Optional ByVal ImgWid As Single = 2089, Optional ByVal ImgHig As Single = 631)
        Try
            'sometimes it fails perchè non può leggere, Then it jumps the picts
            WdSln.TypeText(" ")
            Dim PAG_WIDTH As Single, LEFT_MARG As Single, right_margin As Single
            Dim USABLE_WIDTH As Single, Image_Width As Single, Image_Height As Single
            Dim Top_Mar As Single, Wdshape As Object
            Dim ImgNam As String, LeftPos As Single, TopPos As Single
            PAG_WIDTH = ThisDocument.PageSetup.PageWidth
            LEFT_MARG = ThisDocument.PageSetup.LeftMargin
            right_margin = ThisDocument.PageSetup.RightMargin
            USABLE_WIDTH = PAG_WIDTH - LEFT_MARG - right_margin
            ' Example: a 595-point page with 72-point margins gives 451 usable points, so 25% is
            ' 112.75 wide, 112.75*631/2089 ≈ 34.06 high, and LeftPos = 451-112.75 = 338.25.
            Image_Width = USABLE_WIDTH * PercWid / 100
            Image_Height = Image_Width * ImgHig / ImgWid
            Top_Mar = ThisDocument.PageSetup.TopMargin
            Wdshape = ThisDocument.Shapes()
            ' A name containing a drive marker is taken as an absolute path, and anything else is
            ' resolved against the current directory.
            If InStr([File_Name], ":\") > 0 Then
                ImgNam = [File_Name]
            Else
                ImgNam = CurDir() & "\" & [File_Name]
            End If
            LeftPos = USABLE_WIDTH - Image_Width
            TopPos = 0

            If File.Exists(ImgNam) Then
                Wdshape.AddPicture([ImgNam], False, True, LeftPos, TopPos, Image_Width, Image_Height)
            End If

        Catch ex As Exception
        End Try


    End Sub

    Private Sub WORD_PRINT_FOOT_NOTE()
        ' One user identity gets its own footer routine and skips the standard footer text below.
        If IsUser("CARRIER") Then
            WORD_PRINT_FOOT_NOTE_CARRIER()
            Return
        End If
        Dim Fr As Object, rngPageURL As Object
        Fr = ThisDocument.Sections(1).Footers(1)
        ' Page numbers are added before the footer range's text is replaced, so they sit in the
        ' same first-section primary footer.
        Fr.PageNumbers.Add(2)
        rngPageURL = Fr.Range
        rngPageURL.Font.Bold = -1
        rngPageURL.Font.Size = 12
        rngPageURL.Font.color = 0
        ' The ATLAS variant prints a single footer line, and the other variant adds a second line
        ' with the certification message and link.
        If ATLAS_PROGRAM_VERSION Then
            rngPageURL.Text = EUROVENT_CERTIFIED & "  --  Software " & ProgramVersionEUROVENT
        Else
            rngPageURL.Text = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT & vbCr & Certif_Message_EUROVENT & " http://" & Certif_Link_EUROVENT
        End If
        rngPageURL.ParagraphFormat.Alignment = 1
        rngPageURL = Nothing
    End Sub

    ''' <summary>
    ''' Appends one row to the Word table. An accessory row fills only the first two cells with
    ''' borders, while other rows pack the visible columns into consecutive cells and get bold,
    ''' centred, coloured text.
    ''' </summary>
    Private Sub WORD_PrintOneLin(ByVal Print_Accessory As Short)
        System.Windows.Forms.Application.DoEvents()
        Dim ncol As Integer
        ' Rows beyond NumOfRows do not exist in the pre-built table, so one is added before
        ' writing.
        If Wd_Tbl_row > NumOfRows Then Wdtbl.Rows.Add()
        If Print_Accessory > 0 Then
            For i = 1 To 2
                Wdtbl.Cell(Wd_Tbl_row, i).Range.Text = Trim(TextAtCol(i))
                Wdtbl.Cell(Wd_Tbl_row, i).Borders.Enable = 1
            Next i
        Else
            ncol = 0
            ' Hidden columns (Col_Wid = 0) are skipped without leaving a gap. For example, widths
            ' 3,0,5 put text columns 1 and 3 into cells 1 and 2.
            For i = 1 To LastTxtsPrint
                If Col_Wid(i) > 0 Then
                    ncol = ncol + 1
                    Wdtbl.Cell(Wd_Tbl_row, ncol).Range.Text = Trim(TextAtCol(i))
                End If
            Next i
            Dim TblRow As Object
            TblRow = Wdtbl.Rows(Wd_Tbl_row).Range
            ' In Word's BGR colour encoding, &HFF0000 is blue and &HFF is red, so Fun = 2 rows are
            ' blue and all others are red.
            If Fun = 2 Then
                TblRow.Font.Color = &HFF0000
            Else
                TblRow.Font.Color = &HFF
            End If
            TblRow.font.Bold = True
            TblRow.ParagraphFormat.Alignment = 1
        End If
        Wd_Tbl_row = Wd_Tbl_row + 1
    End Sub

    Private Sub WORD_Print_TEXT(ByVal a As String)
        WdSln.TypeText(a)
        WdSln.TypeParagraph()
    End Sub

    Private Sub WORD_Header()
        Dim Wdimg As String = ""
        Dim top, left As Single, TitleHeader, Date_Head As String
        Dim hed As Object, Ps As Integer, al As Integer
        Wdimg = "PELNEDOR.Carrier_Standard_CMYK.jpg"
        ' The embedded image is written to a file in the current directory because AddPicture
        ' takes a file name, and the Dir check below then finds that same file.
        Using oStrm As Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Wdimg)
            Using oBmp As Bitmap = Image.FromStream(oStrm)
                oBmp.Save(Wdimg, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        End Using
        left = 78
        top = 42.666668

        TitleHeader = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT
        Date_Head = "Date: " & System.DateTime.Today.ToShortDateString()
        Ps = 1 : al = 2
        ' Header index 1 is the primary header of the first section, and alignment 2 right-aligns
        ' the date and title lines.
        hed = ThisDocument.Sections(1).Headers(Ps) 'PAG SIN
        With hed.Range
            .ParagraphFormat.Alignment = al
            .Font.Size = 12
            .Font.Bold = True
            .Font.ColorIndex = 1
            .Font.Italic = False
            .Text = Date_Head & vbCr & TitleHeader
            ' Collapsing the range to its end keeps the picture insertion from replacing the
            ' header text just written.
            .Collapse(0)

            If Not Wdimg = "" Then
                If Dir(Wdimg) = "" Then
                    MsgBox("image file missing")
                Else
                    hed.Shapes.AddPicture(Wdimg, False, True, 0, 0, left, top)
                End If
            End If

        End With
    End Sub

    Private Sub WORD_PRINT_FOOT_NOTE_CARRIER()
    End Sub

    Private Sub DO_EXCEL_XLSX() Handles CmdExcel.Click
        Dim CNT As Short
        ' A nonzero CLICKSTOP makes the click do nothing.
        If CLICKSTOP <> 0 Then Exit Sub
        OutType = OUT_TYPE.EXCEL_xlsx
        SetPseudoColWidths()
        DisableExports()
        XLSX_Document = New SLDocument
        XLSX_InsertLogo()
        ' Leaves one row after the logo before the option data starts.
        XlsRow = XlsRow + 1
        PRINT_OPT_DATS()

        XLSX_PRINT_TABLE()
        XLSX_FOOT_NOTE()
        EnableExports()
        ' Up to ten numbered names (_0 to _9) are tried in the temp folder, and the workbook is
        ' saved under the first one not in use. If all ten are busy, the user is told and nothing
        ' is opened.
        For CNT = 0 To 9
            ProjArchiv = My.Computer.FileSystem.SpecialDirectories.Temp & If(IsUser("CARRIER"), ProgramVersionEUROVENT, If(IsUser("GARRINIX"), "\OBREVEL_FC_", If(IsUser("JALRAREL") And PROG_USER2 = "DRAVIRIA", "\" & PROG_USER2 & "_FC_", "\" & PROG_USER & "_FC_"))) & "_" & CNT & ".XLSX"
            If Not FileInUse(ProjArchiv) Then
                XLSX_Document.SaveAs(ProjArchiv)
                Exit For
            Else
                If CNT = 9 Then MsgBox("Cannot open the ouput file:" & vbCr & "Please close some of the open " & ProjArchiv & " files") : Exit Sub
            End If
        Next CNT
        OPEN_APPLICATION_TO_SHOW_FILE("xlsx")
    End Sub

    ''' <summary>
    ''' Writes the grid Txts rows 0..NumOfRows starting just below XlsRow, keeps only columns with
    ''' Col_Wid &gt;= 2, then styles the header row, the body and an optional bottom band.
    ''' </summary>
    Private Sub XLSX_PRINT_TABLE()
        Dim xs As Short, ys As Short
        Dim FirRow As Integer, LasRow As Integer, LasCol As Short
        Dim HeaderStyle, STYLE_TABLE_CELLS, STYLE_TABLE_CELLS_CLICK As SLStyle
        STYLE_TABLE_CELLS = XLSX_Document.CreateStyle
        STYLE_TABLE_CELLS.SetFont("Calibri", 12)
        STYLE_TABLE_CELLS.Font.Bold = True
        STYLE_TABLE_CELLS.Alignment.Horizontal = HorizontalAlignmentValues.Center
        STYLE_TABLE_CELLS.Alignment.Vertical = VerticalAlignmentValues.Center
        STYLE_TABLE_CELLS.Border.SetLeftBorder(BorderStyleValues.Thin, SLThemeColorIndexValues.Accent5Color, -0.5)
        STYLE_TABLE_CELLS.Border.SetTopBorder(BorderStyleValues.Thin, SLThemeColorIndexValues.Accent5Color, -0.5)
        STYLE_TABLE_CELLS.Border.SetBottomBorder(BorderStyleValues.Thin, SLThemeColorIndexValues.Accent5Color, -0.5)
        STYLE_TABLE_CELLS.Border.SetRightBorder(BorderStyleValues.Thin, SLThemeColorIndexValues.Accent5Color, -0.5)
        STYLE_TABLE_CELLS.Font.FontColor = System.Drawing.Color.DarkBlue
        ' The click variant is the same style in dark red, and the header variant below is the
        ' same in black with wrapping.
        STYLE_TABLE_CELLS_CLICK = STYLE_TABLE_CELLS.Clone()
        STYLE_TABLE_CELLS_CLICK.Font.FontColor = System.Drawing.Color.DarkRed

        STYLE_HEADER = STYLE_TABLE_CELLS.Clone()
        STYLE_HEADER.Font.FontColor = System.Drawing.Color.Black
        STYLE_HEADER.Alignment.WrapText = True
        FirRow = XlsRow + 1
        ' Example: XlsRow = 5 and NumOfRows = 10 give FirRow = 6 and LasRow = 16, which are the
        ' eleven rows the loop writes.
        LasRow = XlsRow + NumOfRows + 1
        Dim FirCol As Integer = 1, MaxColUsed As Integer = 0
        For ys = 0 To NumOfRows
            XlsRow = XlsRow + 1
            LasCol = 0
            For xs = 1 To LastTxtsPrint
                If Col_Wid(xs) >= 2 Then
                    a = Trim(Txts(xs, ys))
                    If XlsRow = FirRow Then 'è l'header
                        ' Spaces in header text become line feeds so that each word wraps onto its
                        ' own line in the wrapped header style.
                        a = a.Replace(" ", vbLf)
                    End If

                    LasCol = LasCol + 1
                    If Not a = "" Then
                        If IsNumeric(a) Then
                            ' Numeric text is normalised to a dot decimal before being stored as a
                            ' number, so comma-decimal strings parse.
                            a = a.Replace(",", ".")
                            XLSX_Document.SetCellValueNumeric(XlsRow, LasCol, a)
                        Else
                            XLSX_Document.SetCellValue(XlsRow, LasCol, a)
                        End If
                        ' MaxColUsed records the rightmost column that received a non-empty value,
                        ' and it bounds every style range and the autofit.
                        If LasCol > MaxColUsed Then MaxColUsed = LasCol
                    End If
                End If
            Next
        Next ys
        HeaderStyle = STYLE_TABLE_CELLS_CLICK
        Dim HEADER_STYLE = STYLE_TABLE_CELLS
        Dim BodyStyle, BOTTOM_BODY_Style As SLStyle
        BodyStyle = Nothing
        BOTTOM_BODY_Style = Nothing
        ' QualiFun selects which of the dark red and dark blue styles colour the body rows, and
        ' for values 3 to 6 a second, contrasting style for the rows after ymax.
        If inp(ActualPos).QualiFun = 1 Then BodyStyle = HeaderStyle
        If inp(ActualPos).QualiFun = 2 Then BodyStyle = HEADER_STYLE
        If inp(ActualPos).QualiFun = 3 Then BodyStyle = HEADER_STYLE : BOTTOM_BODY_Style = HeaderStyle
        If inp(ActualPos).QualiFun = 4 Then BodyStyle = HeaderStyle : BOTTOM_BODY_Style = HEADER_STYLE
        If inp(ActualPos).QualiFun = 5 Then BodyStyle = HEADER_STYLE : BOTTOM_BODY_Style = HeaderStyle
        If inp(ActualPos).QualiFun = 6 Then BodyStyle = HeaderStyle : BOTTOM_BODY_Style = HEADER_STYLE
        XLSX_Document.SetCellStyle(FirRow, FirCol + 1, FirRow, MaxColUsed, STYLE_HEADER)
        XLSX_Document.SetCellStyle(FirRow, FirCol, FirRow, MaxColUsed, STYLE_HEADER)
        ' The body band covers data rows FirRow+1 to FirRow+ymax from the second column onward,
        ' and the rest down to LasRow forms the bottom band.
        XLSX_Document.SetCellStyle(FirRow + 1, FirCol + 1, FirRow + ymax, MaxColUsed, BodyStyle)
        If BOTTOM_BODY_Style IsNot Nothing Then XLSX_Document.SetCellStyle(FirRow + ymax + 1, FirCol + 1, LasRow, MaxColUsed, BOTTOM_BODY_Style)
        XLSX_Document.AutoFitColumn(FirCol, MaxColUsed)
        XLSX_Document.AutoFitRow(FirRow, LasRow)
    End Sub

End Class
