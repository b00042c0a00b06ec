' Builds the form's PDF export with the PdfFileWriter library. PDF_Cmd_OnClick picks the output
' path and calls PDF2_EXPORT. That routine creates an A4 document, draws option data and a
' per-user logo, and sizes table columns from the text column widths. It then fills a PdfTable row
' by row and finishes with a certification footer before saving, viewing or printing the file. The
' table's start and end events toggle Table_Closed, so the end handler can tell a mid-table page
' end from the final close; PDF_Y is the shared vertical cursor in inches, moving down the page.
' The file also opens a three-speed detail dialog that temporarily overrides shared selection
' state, plus a diagram dialog.
Imports System.Math
Imports System.IO
Imports SpreadsheetLight
Imports PdfFileWriter
Imports System.Windows.Forms.DataGridView
Imports System.Reflection

Partial Class CalcGrid
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the TableStartEvent and TableEndEvent handlers below attach to it;
    ''' PDF2_START_TABLE replaces it on every export.
    ''' </summary>
    Dim WithEvents PDF2_Table As PdfTable

    ''' <summary>
    ''' Opens a nested CalcGrid showing three-speed details for the unit in the current grid row.
    ''' Shared selection globals are saved, pointed at that unit, recalculated by ExeCalc, and
    ''' written back in Finally whether or not the calculation or dialog fails, so this form keeps
    ''' its own selection.
    ''' </summary>
    Private Sub Cmd_Melremex_View_3Speeds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Melremex_View_3Speeds.Click
        Try
            ' GRow is 1-based, hence the minus one; if reading the row throws, unit 1 is used
            ' instead.
            inp(ActualPos).SelectedUnit = Val(grd.Rows(GRow - 1).Cells(CCols.num).Value)
        Catch ex As Exception
            inp(ActualPos).SelectedUnit = 1
        End Try

        ' Declared outside the Try so the Finally block can read them back.
        Dim PREV_yPrimFun As Integer, PREV_CoilType As Integer, PREV_inp_CoilType As Integer
        Dim PREV_mdIdx As Integer, PREV_inp_mdIdx As Integer, PREV_ResaMax As Integer, PREV_ResaMaxModel As Integer
        Dim PREV_speed As Integer, PREV_Selected_Speed_Range As Integer, PREV_CoilOption As Integer, PREV_ExtPressIdx As Integer
        Try
            PREV_yPrimFun = yPrimFun
            PREV_CoilType = CoilType
            PREV_inp_CoilType = inp(ActualPos).CoilType
            PREV_mdIdx = mdIdx
            PREV_inp_mdIdx = inp(ActualPos).mdIdx
            PREV_ResaMax = inp(ActualPos).ResaMax
            PREV_ResaMaxModel = inp(ActualPos).ResaMaxModel
            PREV_speed = inp(ActualPos).speed
            PREV_Selected_Speed_Range = Selected_Speed_Range
            PREV_CoilOption = inp(ActualPos).CoilOption
            PREV_ExtPressIdx = inp(ActualPos).ExtPressIdx

            ' The chosen unit number becomes the index into the per-unit tables CoilTypeTab1 and
            ' Values_From_Calc.
            yPrimFun = inp(ActualPos).SelectedUnit
            CoilType = CoilTypeTab1(yPrimFun)
            AirFlowAtSelectionPoint = Values_From_Calc(yPrimFun).AirFlowReal
            Adapt_Ext_Press_With_Air_Flow = True

            inp(ActualPos).CoilType = CoilType
            mdIdx = Values_From_Calc(yPrimFun).md
            inp(ActualPos).mdIdx = mdIdx
            inp(ActualPos).ResaMax = -1
            inp(ActualPos).ResaMaxModel = mdIdx
            inp(ActualPos).speed = InpPosSpeed_3Standard
            Selected_Speed_Range = inp(ActualPos).speed
            ' CoilOption becomes the position (1 to 3) of CoilType in ThisSizeCoilTypes; for
            ' example a match on ThisSizeCoilTypes(2) gives option 2, and with no match the
            ' previous option is kept.
            If CoilType = ThisSizeCoilTypes(1) Then inp(ActualPos).CoilOption = 1 Else If CoilType = ThisSizeCoilTypes(2) Then inp(ActualPos).CoilOption = 2 Else If CoilType = ThisSizeCoilTypes(3) Then inp(ActualPos).CoilOption = 3
            Call ExeCalc() 'SE L'UNITA' NON E' STATA SPECIFICATA AUTOMATICAMENTE LA SCEGLIE !!!
            ' The detail dialog only opens when the calculation left no error message.
            If FANCOIL_SELECTION_ERROR_MESSAGE = "" Then
                Dim CalcFrm2 As New CalcGrid
                CalcFrm2.SHOW_DETAILS_3SPEEDS = True
                CalcFrm2.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' Every overridden field is restored, including ExtPressIdx, which this method never
            ' assigns, so any change made to it during the calculation is also undone.
            yPrimFun = PREV_yPrimFun
            CoilType = PREV_CoilType
            inp(ActualPos).CoilType = PREV_inp_CoilType
            mdIdx = PREV_mdIdx
            inp(ActualPos).mdIdx = PREV_inp_mdIdx
            inp(ActualPos).ResaMax = PREV_ResaMax
            inp(ActualPos).ResaMaxModel = PREV_ResaMaxModel
            inp(ActualPos).speed = PREV_speed
            Selected_Speed_Range = PREV_Selected_Speed_Range
            inp(ActualPos).CoilOption = PREV_CoilOption
            inp(ActualPos).ExtPressIdx = PREV_ExtPressIdx

            Adapt_Ext_Press_With_Air_Flow = False
            ClosingBy = 12
            SetReqNextStep((2), (Me))
        End Try
    End Sub
    ''' <summary>
    ''' Writes the certification lines through PrintOneLin0, which prints the shared variable a;
    ''' only file output gets them, and the message and link lines are left out when
    ''' ATLAS_PROGRAM_VERSION is set.
    ''' </summary>
    Private Sub PRINT_FOOT_NOTE()
        If OutType = OUT_TYPE.FILE Then
            a = ""
            Call PrintOneLin0()
            a = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT
            Call PrintOneLin0()
            If Not ATLAS_PROGRAM_VERSION Then
                a = Certif_Message_EUROVENT
                Call PrintOneLin0()
                a = "http://" & Certif_Link_EUROVENT
                Call PrintOneLin0()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Invalid cell values are swallowed instead of raising an exception from the grid.
    ''' </summary>
    Private Sub grd_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grd.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Does nothing while DPW_CHART is set. OutType LABEL redirects PRINT_OPT_DATS so the option
    ''' data fills the chart form's notes label before that form is shown.
    ''' </summary>
    Private Sub Cmd_Diagram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Diagram.Click
        If DPW_CHART = True Then Exit Sub
        Dim CalcFrmC As New CalcGrid_Chart
        OutType = OUT_TYPE.LABEL
        ' The label reference must be in place before PRINT_OPT_DATS runs, because that routine
        ' writes through LABEL_OF_DIAGRAMS.
        LABEL_OF_DIAGRAMS = CalcFrmC.lbl_NOTES
        LABEL_OF_DIAGRAMS.Text = ""
        LABEL_OF_DIAGRAMS.Dock = DockStyle.Fill
        LABEL_OF_DIAGRAMS.TextAlign = ContentAlignment.BottomCenter
        Call PRINT_OPT_DATS()
        CalcFrmC.ShowDialog()
        CalcFrmC.Dispose()
        CalcFrmC = Nothing
    End Sub

    ''' <summary>
    ''' Scales logical column widths to the printable width, which is the page width minus two
    ''' half-inch margins. Example: page width 9 gives 8; widths 2, 3, 5 (total 10) become 1.6, 2.4
    ''' and 4.0. PDF_ColumnWidth keeps every column, 1-based, while PDF2_ColumnWidth keeps only
    ''' positive widths, 0-based, and is what the table receives.
    ''' </summary>
    Private Sub PDF2_Set_Column_Widths()
        Dim BOX_TOT_WIDTH As Single = PDF2_PageWidth - 1
        Dim TOT_Col_Wid As Single
        Dim TOT_PDF2_ColumnWidth As Single
        TOT_Col_Wid = 0
        For i = 1 To LastTxtsPrint
            TOT_Col_Wid = TOT_Col_Wid + Col_Wid(i)
        Next i

        Dim PX As Integer = 0
        For i = 1 To LastTxtsPrint
            TOT_PDF2_ColumnWidth = BOX_TOT_WIDTH * Col_Wid(i) / TOT_Col_Wid
            PDF_ColumnWidth(i) = TOT_PDF2_ColumnWidth
            If TOT_PDF2_ColumnWidth > 0 Then
                ' Each ReDim Preserve sets the length to PX+1, so after the loop the array holds
                ' exactly the visible columns.
                ReDim Preserve PDF2_ColumnWidth(PX)
                PDF2_ColumnWidth(PX) = TOT_PDF2_ColumnWidth
                PX = PX + 1
            End If
        Next i
        'apparentemente se c'è una colonna con larghezza 0 dà errori
    End Sub

    ''' <summary>
    ''' Sends the current TextAtCol values either into header cells or out as one data row. Only
    ''' columns wider than 0.01 are used, and xx counts them so cell indexes line up with
    ''' PDF2_ColumnWidth. Header text is appended after a space, so repeated header calls stack
    ''' extra lines in the same cell.
    ''' </summary>
    Private Sub PDF2_PrintOneLin(ByVal Is_Header As Boolean)
        Dim xx As Integer
        If Is_Header Then
            xx = 0
            For ii As Short = 1 To LastTxtsPrint
                If PDF_ColumnWidth(ii) > 0.01 Then
                    PDF2_Table.HEADER(xx).Value = PDF2_Table.HEADER(xx).Value + " " + TextAtCol(ii)
                    xx = xx + 1
                End If
            Next ii
        Else
            Dim CCC As Integer, CellColor As System.Drawing.Color, CellValue As String
            ' The row number's parity alternates white and light-gray backgrounds.
            CCC = PDF2_Table.RowNumber

            Dim FontToUse As PdfFont = ArialBold
            Dim TxtDrawStyle As DrawStyle = DrawStyle.Normal
            Dim TxtColor As Color
            ' Text colour depends on Fun: dark blue when it is 2, dark red otherwise.
            If Fun = 2 Then
                TxtColor = Color.DarkBlue
            Else
                TxtColor = Color.DarkRed
            End If

            Dim FontSize As Single = 10

            xx = 0
            For ii As Short = 1 To LastTxtsPrint
                If PDF_ColumnWidth(ii) > 0.01 Then
                    If (CCC Mod 2) = 0 Then
                        CellColor = Color.White
                    Else
                        CellColor = System.Drawing.Color.Gainsboro
                    End If

                    PDF2_Table.Cell(xx).Style.BackgroundColor = CellColor
                    ' box was sized in PDF2_EXPORT to LastTxtsPrint entries, which covers any
                    ' number of visible columns.
                    box(xx) = PDF2_Table.Cell(xx).CreateTextBox()

                    CellValue = Trim(TextAtCol(ii))
                    ' A blank value is replaced by a space so AddText always receives some text.
                    If CellValue = "" Then CellValue = " "
                    box(xx).AddText(FontToUse, FontSize, TxtDrawStyle, TxtColor, CellValue)
                    xx = xx + 1
                End If
            Next ii

            ' Writes the row built above to the table.
            PDF2_Table.DrawRow()
        End If
    End Sub

    ''' <summary>
    ''' The export sequence, where order matters. The document, fonts and first page must exist
    ''' before PRINT_OPT_DATS and the logo draw. Column widths must be computed before
    ''' PDF2_START_TABLE passes them to the table. Table_Closed is set before Close so the end event
    ''' skips the footer, which is then drawn explicitly once.
    ''' </summary>
    Private Sub PDF2_EXPORT()
        OutType = OUT_TYPE.PDF2
        Dim pd As New System.Drawing.Printing.PrintDocument()
        If PDFVIEW = PDF_VIEW.PRINT And pd.PrinterSettings.IsValid Then
            ' For printing, the orientation follows the default printer, when there is one. DoEvents
            ' lets the radio change take effect before it is read.
            If pd.DefaultPageSettings.Landscape Then
                ORIEN_LANDSCAPE.Checked = True
            Else
                ORIEN_PORTRAIT.Checked = True
            End If
            System.Windows.Forms.Application.DoEvents()
        End If

        PDF2_Landscape = False
        If ORIEN_LANDSCAPE.Checked Then PDF2_Landscape = True
        ' The file goes to ProjArchiv, the path chosen in PDF_Cmd_OnClick.
        Document = New PdfDocument(PaperType.A4, PDF2_Landscape, UnitOfMeasure.Inch, ProjArchiv)
        Dim Info As PdfInfo = PdfFileWriter.PdfInfo.CreatePdfInfo(Document)
        Info.Title(PROGRAM_VERSION_TO_PRINTER)
        Info.Author("J.D.")
        Info.Subject(PROG_USER)
        Dim FontName As String = "Arial"
        ArialNormal = PdfFont.CreatePdfFont(Document, FontName, FontStyle.Regular, True)
        ArialBold = PdfFont.CreatePdfFont(Document, FontName, FontStyle.Bold, True)
        Page = New PdfPage(Document)
        Contents = New PdfContents(Page)
        ' Landscape swaps the A4 dimensions.
        If PDF2_Landscape Then
            PDF2_PageHeight = A4_PageWidth
            PDF2_PageWidth = A4_PageHeight
        Else
            PDF2_PageHeight = A4_PageHeight
            PDF2_PageWidth = A4_PageWidth
        End If

        ' The cursor starts half an inch below the top edge and half an inch from the left edge.
        PDF_Y = PDF2_PageHeight - 0.5
        PDF_X = 0.5

        Call PRINT_OPT_DATS()
        PDF2_Insert_Image()


        Call Def_Widths_of_Strings_in_Columns()
        Call PDF2_Set_Column_Widths()

        ReDim box(LastTxtsPrint - 1)
        PDF2_START_TABLE()
        PRINT_TABLE_VALUES() 'STAMPA NORMALMENTE I VALORI NELLA TABLE ( ATTIVARE POI PDF2_Table_TableEndEvent DOPO STA ISTR )
        Table_Closed = True
        PDF2_Table.Close()

        '=========================================
        Call PDF2_PRINT_FOOT_NOTE()
        '=========================================
        Document.CreateFile()
        If PDFVIEW = PDF_VIEW.SAVE_AND_VIEW Then
            XLSX_SHOW_FILE()
        End If
        If PDFVIEW = PDF_VIEW.PRINT Then

            ' Printing hands the saved PDF to the shell's "print" verb in a hidden window.
            Dim psi As New ProcessStartInfo
            With psi
                .UseShellExecute = True
                .Verb = "print"
                .WindowStyle = ProcessWindowStyle.Hidden
                .FileName = ProjArchiv
                .CreateNoWindow = True
            End With
            Dim pro As New System.Diagnostics.Process
            pro.StartInfo = psi
            ' Without a program to print the PDF, the file stays written and the job ends.
            Try
                pro.Start()
            Catch ex As System.ComponentModel.Win32Exception
                Exit Sub
            End Try
            ' Waits at most 20 one-second intervals; a process still running after that is killed,
            ' otherwise its handle is released.
            For Wait_Count As Short = 1 To 20
                If pro.WaitForExit(1000) Then Exit For
                If pro.HasExited Then Exit For
            Next
            If Not pro.HasExited Then
                pro.Kill()
            Else
                pro.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks the logo by user at a default 25% of page width. Names containing "PELNEDOR." are
    ''' embedded resources, and a missing resource leaves no logo.
    ''' </summary>
    Private Sub PDF2_Insert_Image()
        ' The logo width is this percentage of the page width; several users override the default.
        Dim STokenToShow_SIZE_PERC As Integer
        Dim bLogo As System.Drawing.Bitmap = Nothing
        STokenToShow_SIZE_PERC = 25 'DEFAULT PERCENTAGE
        a = ""
        If IsUser("ZENVORO") Then
            a = "PELNEDOR.logo_medio.jpg"
            STokenToShow_SIZE_PERC = 20
        ElseIf IsUser("QUAVEVEL") Then
            a = "PELNEDOR.logo.bmp"
        ElseIf IsUser("RENSALIO") Then
            a = "PELNEDOR.Logo Rensalio Yatay.jpg"
        ElseIf IsUser("CARRIER") Then
            a = "PELNEDOR.Carrier_Standard_CMYK.jpg"
            STokenToShow_SIZE_PERC = 15
        ElseIf IsUser("MILAZO") Then
            a = "PELNEDOR.HO_Logo_4c_rot.jpg"
            STokenToShow_SIZE_PERC = 15
        ElseIf IsUser("WELNOTIA") Then
            a = "PELNEDOR.Logo_Welnotia_nr_4.jpg"
        ElseIf IsUser("SYTANIX") Then
            a = "PELNEDOR.MARCHIO_SYTANIX.jpg"
        ElseIf IsUser("CYRODOR") Then
            a = "PELNEDOR.CYRODOR_logo.jpg"
        ElseIf IsUser("ZENROBEX") Then
            a = "PELNEDOR.Logo_Zenrobex.jpg"
        ElseIf IsUser("GARREREL") Then
            a = "PELNEDOR.LOGO_CATALOGO.JPG"
        ElseIf IsUser("CYBETEC") Then
            a = "PELNEDOR.Logo_CYBETEC.jpg"
            STokenToShow_SIZE_PERC = 15
        ElseIf IsUser("SYROTOR") Then
            a = "PELNEDOR.Syrotor.jpg"
            If ORIEN_LANDSCAPE.Checked Then STokenToShow_SIZE_PERC = 15 Else STokenToShow_SIZE_PERC = 25
        ElseIf IsUser("MELREMEX") Then
            a = "PELNEDOR.LOGO_MELREMEX.jpg"
        ElseIf IsUser("GARRINIX") Then
            a = "PELNEDOR.Logo_Obrevel.jpg"
        ElseIf IsUser("JALRAREL") Then
            If PROG_USER2 = "DRAVIRIA" Then
                a = "PELNEDOR.logo DRAVIRIA.jpg"
            Else
                a = "PELNEDOR.MarchioJALRAREL-1.jpg"
            End If
        ElseIf IsUser("DRAVIRIA") Then
            a = "PELNEDOR.logo DRAVIRIA.jpg"
        End If

        ' Names without the resource prefix would be read as file paths in the next branch.
        If a.Contains("PELNEDOR.") Then 'CARICAMENTO DELL'IMMAGINE INCLUSA IN UNO DEI PROGETTI NELL'ASSEMBLY
            Dim istream As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(a)
            If istream Is Nothing Then
                Exit Sub
            Else
                bLogo = New System.Drawing.Bitmap(istream)
            End If
        ElseIf bLogo Is Nothing Then 'CARICAMENTO DELL'IMMAGINE DISPONIBILE NEL PATH INDICATO
            ' An empty name means no user matched, so no logo is drawn.
            If a = "" Then Exit Sub
            If Dir(a) = "" Then Exit Sub
            bLogo = New System.Drawing.Bitmap(a)
        End If
        ' Height follows width through the aspect ratio. Example: 25% of a 9-inch page is 2.25
        ' inches wide; a 400 by 100 image is then 0.5625 inches high, placed with its right and
        ' top edges half an inch inside the page (x = 9 - 2.25 - 0.5 = 6.25).
        Dim Aspect_Ratio As Single = bLogo.Height / bLogo.Width
        Dim options As PdfImageControl = New PdfImageControl()
        options.ImageQuality = 75
        Dim Logo As PdfImage = New PdfImage(Document, bLogo, options)

        Dim ImageWidth As Single = PDF2_PageWidth * STokenToShow_SIZE_PERC * 0.01
        Dim ImageHeight As Single = ImageWidth * Aspect_Ratio

        Dim ImagePositionX As Single = PDF2_PageWidth - ImageWidth - 0.5
        Dim ImagePositionY As Single = PDF2_PageHeight - ImageHeight - 0.5
        Contents.DrawImage(Logo, ImagePositionX, ImagePositionY, ImageWidth, ImageHeight)

    End Sub
    ''' <summary>
    ''' Starts the table a quarter inch below the cursor. If that leaves less than 2 inches, the
    ''' footer goes on the current page and a new page starts the table 0.6 inches from the top;
    ''' otherwise the table continues on the last page.
    ''' </summary>
    Private Sub PDF2_START_TABLE()
        Dim TABLE_Start_Y As Single = PDF_Y - 0.25
        Dim Std_Top_Y As Single = PDF2_PageHeight - 0.6

        If (TABLE_Start_Y < 2) Then
            Call PDF2_PRINT_FOOT_NOTE()
            TABLE_Start_Y = Std_Top_Y
            Page = New PdfPage(Document)
            Contents = New PdfContents(Page)
        Else
            Page = Document.GetPage(Document.PageCount - 1)
            Contents = Page.GetCurrentContents()
        End If

        ' Must be created after Page and Contents are chosen, since it draws into them.
        PDF2_Table = New PdfTable(Page, Contents, ArialBold, 11)

        Dim headerMarg As New PdfRectangle(0.02, 0.02)

        ' The bottom of the table area leaves room for the footer, with a larger reserve for one
        ' user whose footer carries an image. Std_Top_Y is the top on later pages, while
        ' RowTopPosition sets where the first row starts.
        Dim TableTop As Single = 0.8
        If IsUser("CARRIER") Then TableTop = 1.4
        PDF2_Table.TableArea = New PdfRectangle(0.5, TableTop, PDF2_PageWidth - 0.5, Std_Top_Y)
        PDF2_Table.RowTopPosition = TABLE_Start_Y
        PDF2_Table.CommitToPdfFile = True
        PDF2_Table.CommitGCCollectFreq = 1
        PDF2_Table.SetColumnWidth(PDF2_ColumnWidth)
        ' The header row is repeated on each page.
        PDF2_Table.HeaderOnEachPage = True

        PDF2_Table.DefaultHeaderStyle.MultiLineText = True
        PDF2_Table.DefaultHeaderStyle.Alignment = ContentAlignment.MiddleCenter
        PDF2_Table.DefaultHeaderStyle.TextBoxTextJustify = TextBoxJustify.Center
        PDF2_Table.DefaultHeaderStyle.BackgroundColor = System.Drawing.Color.Bisque
        PDF2_Table.DefaultHeaderStyle.Margin = headerMarg
        PDF2_Table.DefaultHeaderStyle.ForegroundColor = System.Drawing.Color.Blue
        PDF2_Table.DefaultHeaderStyle.Font = ArialBold
        PDF2_Table.DefaultHeaderStyle.FontSize = 10
        PDF2_Table.DefaultHeaderStyle.TextDrawStyle = DrawStyle.Normal

        PDF2_Table.DefaultCellStyle.Margin = headerMarg
        PDF2_Table.DefaultCellStyle.MultiLineText = True
        PDF2_Table.DefaultCellStyle.Alignment = ContentAlignment.MiddleCenter
        PDF2_Table.DefaultCellStyle.TextBoxTextJustify = TextBoxJustify.Center
        PDF2_Table.DefaultCellStyle.Font = ArialBold
        PDF2_Table.DefaultCellStyle.FontSize = 10
        PDF2_Table.DefaultCellStyle.TextDrawStyle = DrawStyle.Normal
    End Sub

    ''' <summary>
    ''' Draws one line at the cursor, then moves down by the font's line spacing. With tabs on, the
    ''' text is split at the first colon: the label goes left at PDF_X and the value is
    ''' right-aligned 5 inches further on. For example, "Air flow  : 500" gives "Air flow" and
    ''' "500". Up to ten passes collapse runs of double spaces in the label.
    ''' </summary>
    Private Sub PDF2_Print_TEXT(ByVal a As String)
        Dim ColFont As PdfFont = ArialBold
        Dim TextColor As System.Drawing.Color = System.Drawing.Color.DarkBlue
        Dim FontSize As Single = 10
        If PDF2_USE_TABS And a.Contains(":") Then
            Dim TABPos As Integer
            TABPos = a.IndexOf(":")
            Dim STRING1 As String = Trim(a.Substring(0, TABPos)) : Dim STRING2 As String = Trim(a.Substring(TABPos + 1))
            For ii As Short = 1 To 10
                If STRING1.Contains("  ") Then STRING1 = STRING1.Replace("  ", " ")
            Next
            Contents.DrawText(ColFont, FontSize, PDF_X, PDF_Y, TextJustify.Left, DrawStyle.Normal, TextColor, STRING1)
            Contents.DrawText(ColFont, FontSize, PDF_X + 5, PDF_Y, TextJustify.Right, DrawStyle.Normal, TextColor, STRING2)
        Else
            Contents.DrawText(ColFont, FontSize, PDF_X, PDF_Y, TextJustify.Left, DrawStyle.Normal, TextColor, a)
        End If
        PDF_Y = PDF_Y - ColFont.LineSpacing(FontSize)
    End Sub

    ''' <summary>
    ''' Export buttons stay disabled during the export. Print mode writes to a fixed PROVA.PDF in
    ''' the current directory; otherwise the user picks the path. When PressedKey comes back as 10,
    ''' no export runs and the key is reset to 4.
    ''' </summary>
    Private Sub PDF_Cmd_OnClick()
        DisableExports()
        File_Is_for_Save_TEXTS = 0
        File_Is_for_Save_PDF = -1
        Call SetPseudoColWidths()
        If PDFVIEW = PDF_VIEW.PRINT Then
            ProjArchiv = CurDir() & "\PROVA.PDF"
        Else
            SelectExportFile("(*.pdf)|*.pdf")
        End If
        If Parm.PressedKey = 10 Then
            Parm.PressedKey = 4
        Else
            PDF2_EXPORT()
        End If
        EnableExports()
    End Sub

    ''' <summary>
    ''' Adopts the table's current page and contents so later drawing lands where the table ended,
    ''' and puts the cursor half an inch below that point. While Table_Closed is False, the end is a
    ''' mid-table page end, so the footer goes on that page. After the final close, the out-of-scope
    ''' note is drawn one line below the table instead.
    ''' </summary>
    Private Sub PDF2_Table_TableEndEvent(ByVal Table As PdfTable, ByVal TableEndPos As Double) Handles PDF2_Table.TableEndEvent
        Contents = Table.Contents
        Page = Table.Page
        PDF_Y = TableEndPos - 0.5
        Dim FontSize As Single = 10

        Dim ColFont As PdfFont = ArialBold

        Dim X As Single = Table.TableArea.Left
        Dim Y As Single = TableEndPos - ColFont.LineSpacing(FontSize)

        If Table_Closed = False Then 'CHIUSURA FORZATA DAL CORPO DELLA ROUTINE
            Call PDF2_PRINT_FOOT_NOTE()
        ElseIf out_of_scope_of_Eurovent Then
            Contents.DrawText(ColFont, FontSize, X, Y, TextJustify.Left, DrawStyle.Normal, Color.Black, out_of_scope_text)
        End If
    End Sub

    ''' <summary>
    ''' Draws the footer in one of two layouts. For one user: a certification text box with a link,
    ''' plus an image to its left. For everyone else: certification lines near the bottom edge and a
    ''' page number at the right.
    ''' </summary>
    Private Sub PDF2_PRINT_FOOT_NOTE()

        Dim StrXRestart_Int As Single = 0.6
        Dim StrYRestart_Ext As Single = 0.6
        Dim StrYRestart As Single = 10

        If IsUser("CARRIER") Then
            Dim StrMaxLen As Integer = 20
            ' The text box takes 80% of the printable width minus a 0.1-inch gap. Example: page
            ' width 9 gives 8 × 0.8 - 0.1 = 6.3, starting at x = 9 - 0.5 - 6.3 = 2.2; the image
            ' takes 20%, 1.6 inches from x 0.5, leaving the gap. StrYRestart is used as a font
            ' size of 10.
            Dim Width As Single = ((PDF2_PageWidth - 1) * (1 - (StrMaxLen / 100))) - 0.1
            Dim box As PdfFileWriter.TextBox = New PdfFileWriter.TextBox(Width, 0, 0.5)
            StrXRestart_Int = PDF2_PageWidth - 0.5 - Width
            Dim TxtDrawStyle As DrawStyle = DrawStyle.Normal
            Dim font4 As PdfFont = PdfFont.CreatePdfFont(Document, "Arial", System.Drawing.FontStyle.Italic, True)

            a = "CONTOSO participates in the ECP program for Fan Coil Units (Ducted and non Ducted). The certified performances, conditions and the certification of the software must be verified at: "
            Dim stxt As String = "http:\\www.eurovent-Certification.com"
            box.AddText(ArialBold, StrYRestart, TxtDrawStyle, a) 'PRINT THE PREVIOUS TWO LINES AS ONE STRING, EVENTUAL LONGER LINES ARE AUTOMATICALLY RESIZED
            box.AddText(font4, StrYRestart, TxtDrawStyle, Color.Blue, stxt, stxt)
            a = ControlChars.CrLf & EUROVENT_CERTIFIED & "  --  " & "Software " & ProgramVersionEUROVENT
            box.AddText(ArialBold, StrYRestart, TxtDrawStyle, a)
            ' PDF_Y + 0.5 is the table's end position, since the end event left the cursor half an
            ' inch below it.
            Dim StrYRestart_Int As Single = PDF_Y + 0.5
            Call Contents.DrawText(StrXRestart_Int, StrYRestart_Int, 0.6, 0, 0, 0, TextBoxJustify.Left, box, Page)
            'AGGIUNTA DELL'IMMAGINE
            Dim bLogo As System.Drawing.Bitmap = Nothing
            a = "PELNEDOR.CARRIER EUROVENT Verde2.jpg"
            Dim istream As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(a)
            bLogo = New System.Drawing.Bitmap(istream)
            If bLogo IsNot Nothing Then
                Dim Aspect_Ratio As Single = bLogo.Height / bLogo.Width
                Dim options As PdfImageControl = New PdfImageControl()
                options.ImageQuality = 75
                Dim Logo As PdfImage = New PdfImage(Document, bLogo, options)

                Dim ImageWidth As Single = (PDF2_PageWidth - 1) * StrMaxLen * 0.01
                Dim ImageHeight As Single = ImageWidth * Aspect_Ratio

                Dim ImagePositionX As Single = 0.5
                Dim ImagePositionY As Single = PDF_Y + 0.5 - ImageHeight - 0.05
                Contents.DrawImage(Logo, ImagePositionX, ImagePositionY, ImageWidth, ImageHeight)
            End If

        Else
            If (ATLAS_PROGRAM_VERSION) Then 'LA STAMPA VIENE FATTA ANCORA NEL PIE DI PAGINA (PROGRAM_VERSION)
                ' Only the version line is drawn, one line spacing below the 0.6-inch baseline.
                StrYRestart_Ext = StrYRestart_Ext - ArialBold.LineSpacing(StrYRestart)
                Contents.DrawText(ArialBold, StrYRestart, StrXRestart_Int, StrYRestart_Ext, TextJustify.Left, DrawStyle.Normal, Color.Black, EUROVENT_CERTIFIED & "  --  " & "Software " & ProgramVersionEUROVENT)
            Else
                Contents.DrawText(ArialBold, StrYRestart, StrXRestart_Int, StrYRestart_Ext, TextJustify.Left, DrawStyle.Normal, Color.Black, EUROVENT_CERTIFIED & " - " & ProgramVersionEUROVENT & " - " & Certif_Message_EUROVENT)
                StrYRestart_Ext = StrYRestart_Ext - ArialBold.LineSpacing(StrYRestart)
                ' The link goes one line below the certification line.
                Contents.DrawWebLink(Page, ArialBold, StrYRestart, StrXRestart_Int, StrYRestart_Ext, Certif_Link_EUROVENT, "http://" & Certif_Link_EUROVENT)
            End If

            StrXRestart_Int = PDF2_PageWidth - 0.8F
            ' Document.PageCount numbers the page, since the footer is always drawn on the latest
            ' page.
            Contents.DrawText(ArialBold, StrYRestart, StrXRestart_Int, StrYRestart_Ext, TextJustify.Left, DrawStyle.Normal, Color.Black, "- " & Document.PageCount & " -")
        End If
    End Sub

    ''' <summary>
    ''' Marks the table as open, so every end event until PDF2_EXPORT sets Table_Closed is treated
    ''' as a page end.
    ''' </summary>
    Private Sub PDF2_Table_TableStartEvent(ByVal Table As PdfTable, ByVal TableStartPos As Double) Handles PDF2_Table.TableStartEvent
        Table_Closed = False
    End Sub

    ''' <summary>
    ''' Saves an embedded image resource as DRAWING.JPG in the user's application data folder; a is
    ''' ByRef and returns holding the saved file's path.
    ''' </summary>
    Private Sub SAVE_FILE(ByRef a As String)
        Dim istream As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(a)
        Dim Graphic = New System.Drawing.Bitmap(istream)
        a = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\DRAWING.JPG"
        Graphic.Save(a, System.Drawing.Imaging.ImageFormat.Jpeg)
    End Sub

End Class
