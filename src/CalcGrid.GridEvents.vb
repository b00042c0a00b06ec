' Handles the interactive side of a results grid form: keyboard and mouse navigation, row
' highlighting, checkbox-style row selection, column sorting with a drawn header glyph, and the
' buttons that leave the form or start print, PDF and Word exports. The 1-based current row GRow
' and the last highlighted row pRow are shared by the navigation handlers, HideSel and ShowSel;
' ShowSel repaints from pRow to GRow and then copies GRow into pRow. ByCouples switches between a
' layout where rows come in pairs and one where a row can have a partner row in a second block,
' located through ymin, ymax and y2min. CLICKSTOP is raised while repainting or refilling so that
' click, checkbox and header-paint handlers ignore events fired meanwhile. Closing goes through
' FormClosing, which either confirms a full program exit or stores the chosen row and saves the
' selection.
#Region "Imports directives"
Imports VB = Microsoft.VisualBasic
Imports System.IO.Path
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Font
Imports System.Drawing.Color
Imports SpreadsheetLight
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports System

#End Region 'Imports directives

Partial Friend Class CalcGrid
    Inherits System.Windows.Forms.Form
#Region "Variabili"
#End Region 'Variabili

#Region "Key Press"

    Private Sub Me_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Enter leaves the form with code 4 in both ClosingBy and PressedKey, unless one of the
        ' three early exits applies, in which case the key is swallowed and nothing else happens.
        If KeyCode = 13 Then 'KEYPAD ENTER
            eventArgs.Handled = True 'Stop further processing of this (enter) key.
            If IsUser("DRAVIRIA TALTAVIO ZENROBEX WELNOTIA CARRIER RENSALIO ZENVORO CYBETEC SYTANIX MTA") Then Exit Sub
            If PUBLIC_DEFS.ATLAS_PROGRAM_VERSION Then Exit Sub
            If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then Exit Sub
            ClosingBy = 4
            PUBLIC_DEFS.Parm.PressedKey = 4
            Close()
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            eventArgs.Handled = True 'Stop further processing of this key.
            ClosingBy = 10
            PUBLIC_DEFS.Parm.PressedKey = 10
            Close()
            Exit Sub
        ElseIf (KeyCode = 40) Or (KeyCode = 9 And Not eventArgs.Shift) Then 'Keydown = 40
            eventArgs.Handled = True 'Stop further processing of this key.
            Dim y1 As Integer
            Dim inc As Integer
            If ByCouples Then
                y1 = PUBLIC_DEFS.NumOfRows - 2
                inc = 2
            Else
                y1 = PUBLIC_DEFS.ymax
                inc = 1
            End If
            If GRow < y1 Then
                GRow = GRow + inc
                ShowSel()
            Else
                GRow = PUBLIC_DEFS.ymin
                ShowSel()
            End If
        ElseIf (KeyCode = 38) Or (KeyCode = 9 And eventArgs.Shift) Then 'Keydown = 38
            eventArgs.Handled = True 'Stop further processing of this key.
            Dim y0 As Integer, y1 As Integer
            Dim inc As Integer
            If ByCouples Then
                y0 = 2
                y1 = PUBLIC_DEFS.NumOfRows - 1
                inc = 2
            Else
                y0 = PUBLIC_DEFS.ymin
                y1 = PUBLIC_DEFS.ymax
                inc = 1
            End If
            If GRow > y0 Then
                GRow = GRow - inc
                ShowSel()
            Else
                GRow = y1
                ShowSel()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Space Then
            If grd.CurrentCell.ColumnIndex = CCols.Selection Then
                Dim RowIndex As Integer = grd.CurrentCell.RowIndex
                OnChkBoxClick(RowIndex)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Turns a typed Tab character into a zero character and marks it handled, so Tab only acts as
    ''' navigation through Me_KeyDown.
    ''' </summary>
    Private Sub Calcolo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Then KeyAscii = 0
        eventArgs.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

#End Region 'Key Press
#Region "Grid"
    ''' <summary>
    ''' Whitens the row or rows highlighted for pRow without selecting a new one; callers use it
    ''' before the grid layout or order changes. Columns narrower than 2 pixels are skipped, as is
    ''' oldColumn, so the sorted column keeps its colour. On Error Resume Next swallows out-of-range
    ''' row indexes.
    ''' </summary>
    Private Sub HideSel()
        On Error Resume Next
        Dim icol As Short
        For icol = 0 To grd.ColumnCount - 1
            If icol = oldColumn Then Continue For
            If grd.Columns(icol).Width >= 2 Then
                ' pRow is 1-based, so the pair is found by rounding up: pRow 5 or 6 gives r1 = 3,
                ' and grid rows 4 and 5 (0-based) are cleared.
                If ByCouples Then
                    Dim r1 As Integer = (pRow + 1) \ 2
                    Dim r2 As Integer = r1 * 2 - 1
                    Dim r3 As Integer = r2 + 1
                    grd.Rows(r2 - 1).Cells(icol).Style.BackColor = White
                    grd.Rows(r3 - 1).Cells(icol).Style.BackColor = White
                Else
                    Dim RighePrec As Short
                    grd.Rows(pRow - 1).Cells(icol).Style.BackColor = White
                    ' Also clears the partner row in the other block, using the same offsets in
                    ' both directions; indexes outside the grid are ignored.
                    RighePrec = PUBLIC_DEFS.ymax + 1 + pRow - PUBLIC_DEFS.ymin
                    If RighePrec >= 0 And RighePrec <= grd.RowCount - 1 Then
                        grd.Rows(RighePrec).Cells(icol).Style.BackColor = White
                    End If
                    RighePrec = pRow - (PUBLIC_DEFS.ymax + 1 - PUBLIC_DEFS.ymin)
                    If RighePrec >= 0 And RighePrec <= grd.RowCount - 1 Then
                        grd.Rows(RighePrec).Cells(icol).Style.BackColor = White
                    End If
                End If
            End If
        Next icol
    End Sub
    ''' <summary>
    ''' Moves the yellow highlight from pRow to GRow and scrolls it into view. The CLICKSTOP check
    ''' makes it non-reentrant, and pRow is updated only at the end, so HideSel and the next ShowSel
    ''' know which rows to whiten.
    ''' </summary>
    Private Sub ShowSel()
        On Error Resume Next
        Dim R2 As Short, Ri As Short, Cols As Short
        Dim ColSel As Color = Yellow
        If CLICKSTOP Then Exit Sub
        CLICKSTOP = True
        For Cols = 0 To grd.ColumnCount - 1
            If Cols = oldColumn Then Continue For
            If grd.Columns(Cols).Width >= 2 Then
                Dim FirstRowID As Integer = grd.FirstDisplayedCell.RowIndex
                Dim nOfDispRows As Integer = grd.DisplayedRowCount(False)
                Dim LastRowID As Integer = FirstRowID + nOfDispRows - 1
                ' Couples mode highlights both rows of the pair holding GRow: GRow 5 gives A1 = 3
                ' and 0-based rows 4 and 5. The pair is scrolled to the top if it is above the
                ' visible rows, or so that its second row is the last visible one if it is below
                ' them.
                If ByCouples Then
                    Dim A1 As Integer = (GRow + 1) \ 2
                    Dim A2 As Integer = (pRow + 1) \ 2
                    Dim A1Index As Integer = A1 * 2 - 2
                    Dim A11Index As Integer = A1Index + 1
                    Dim A2Index As Integer = A2 * 2 - 2
                    Dim A2Two As Integer = A2Index + 1
                    grd.Rows(A2Index).Cells(Cols).Style.BackColor = White
                    grd.Rows(A1Index).Cells(Cols).Style.BackColor = ColSel
                    grd.Rows(A2Two).Cells(Cols).Style.BackColor = White
                    grd.Rows(A11Index).Cells(Cols).Style.BackColor = ColSel
                    If A1Index < FirstRowID Then
                        grd.FirstDisplayedScrollingRowIndex = A1Index
                    ElseIf A11Index > LastRowID Then
                        Ri = A11Index - nOfDispRows + 1
                        If Ri < 0 Then Ri = 0
                        grd.FirstDisplayedScrollingRowIndex = Ri
                    End If
                Else
                    Dim GRowId As Integer = GRow - 1
                    Dim GRow2Id As Integer = -1
                    grd.Rows(pRow - 1).Cells(Cols).Style.BackColor = White
                    grd.Rows(GRowId).Cells(Cols).Style.BackColor = ColSel
                    ' The partner row lies ymax + 1 - ymin rows below GRow's 0-based index, or
                    ' ymax + 2 - ymin rows above its 1-based number. With ymin = 1 and ymax = 5,
                    ' GRow 2 gets partner index 7, while GRow 8 gets partner index 2 from the
                    ' second formula.
                    Ri = PUBLIC_DEFS.ymax + 1 + GRow - PUBLIC_DEFS.ymin
                    R2 = PUBLIC_DEFS.ymax + 1 + pRow - PUBLIC_DEFS.ymin
                    If R2 >= 0 And R2 <= grd.RowCount - 1 Then
                        grd.Rows(R2).Cells(Cols).Style.BackColor = White
                    End If
                    If Ri >= 0 And Ri <= grd.RowCount - 1 Then
                        GRow2Id = Ri
                        grd.Rows(Ri).Cells(Cols).Style.BackColor = ColSel
                    End If
                    Ri = GRow - (PUBLIC_DEFS.ymax + 2 - PUBLIC_DEFS.ymin)
                    R2 = pRow - (PUBLIC_DEFS.ymax + 2 - PUBLIC_DEFS.ymin)
                    If R2 >= 0 And R2 <= grd.RowCount - 1 Then
                        grd.Rows(R2).Cells(Cols).Style.BackColor = White
                    End If
                    If Ri >= 0 And Ri <= grd.RowCount - 1 Then
                        GRow2Id = Ri
                        grd.Rows(Ri).Cells(Cols).Style.BackColor = ColSel
                    End If
                    ' Scrolls only when neither the main row nor its partner is visible; if either
                    ' can be seen, the view stays put.
                    Dim FirstSel As Boolean = True
                    Dim Sec1Sel As Boolean = True
                    If GRowId < FirstRowID Or GRowId > LastRowID Then
                        FirstSel = False
                    End If
                    If GRow2Id < FirstRowID Or GRow2Id > LastRowID Then
                        Sec1Sel = False
                    End If
                    If Not FirstSel Then
                        If Not Sec1Sel Then
                            grd.FirstDisplayedScrollingRowIndex = GRowId
                            ' Picks whichever of the two rows is closer to an edge of the old
                            ' view. A row nearer the top edge becomes the first displayed row;
                            ' otherwise the view scrolls so that row is the last displayed.
                            ' GRow2Id of -1 means no partner and is never picked.
                            Dim D1 As Integer = Math.Abs(GRowId - FirstRowID)
                            Dim D2 As Integer = Math.Abs(GRowId - LastRowID)
                            If D2 < D1 Then D1 = D2
                            Dim D01 As Integer = Math.Abs(GRow2Id - FirstRowID)
                            Dim D02 As Integer = Math.Abs(GRow2Id - LastRowID)
                            If D02 < D01 Then D01 = D02
                            If GRow2Id >= 0 And D01 < D1 Then
                                GRowId = GRow2Id
                                D1 = D01
                                D2 = D02
                            End If
                            If D1 < D2 Then
                                If GRowId < 0 Then GRowId = 0
                                grd.FirstDisplayedScrollingRowIndex = GRowId
                            Else
                                Ri = GRowId - nOfDispRows + 1
                                If Ri < 0 Then Ri = 0
                                grd.FirstDisplayedScrollingRowIndex = Ri
                            End If
                        End If
                    End If
                End If
            End If
        Next Cols
        pRow = GRow
        CLICKSTOP = False
    End Sub

    ''' <summary>
    ''' PressedKey 31111 is set only by Cmd_EXIT in this code; once FormClosing has accepted that
    ''' close, the whole program is ended here.
    ''' </summary>
    Private Sub _FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If e.CloseReason = CloseReason.UserClosing And PUBLIC_DEFS.Parm.PressedKey = 31111 Then
            ExitProg()
        End If
    End Sub

    ''' <summary>
    ''' An exit through Cmd_EXIT asks for confirmation, with No as the default button, and cancels
    ''' the close unless the answer is Yes. Every other close stores the unit number and model name
    ''' of the highlighted row and the page orientation, then saves the selection.
    ''' </summary>
    Private Sub CalcGrid_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing And PUBLIC_DEFS.Parm.PressedKey = 31111 Then
            If MsgBox("EXIT?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Critical) <> MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
        Else
            ' If the num cell cannot be read or converted, unit 1 is stored instead.
            Try
                PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).SelectedUnit = Val(grd.Rows(GRow - 1).Cells(CCols.num).Value)
            Catch ex As Exception
                PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).SelectedUnit = 1
            End Try
            SelectedModelName = CStr(grd.Rows(GRow - 1).Cells(CCols.Modello).Value)

            If ORIEN_LANDSCAPE.Checked Then
                PUBLIC_DEFS.CalcGrid_LandScape = True
            Else
                PUBLIC_DEFS.CalcGrid_LandScape = False
            End If

            ' Escape (10) skips saving. A nonzero exitform from SaveSelection keeps the form open,
            ' and this must be checked before anything is disposed.
            If PUBLIC_DEFS.Parm.PressedKey <> 10 Then
                Dim exitform As Integer
                SaveSelection(exitform)
                If exitform Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            MyBase.Dispose()
            grd.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Converts the clicked 0-based row to the 1-based GRow. Header clicks give 0 and are ignored.
    ''' In couples mode the last row is pulled back to NumOfRows - 1.
    ''' </summary>
    Private Sub grd_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grd.CellClick
        If CLICKSTOP Then Exit Sub
        Dim newGRow As Short = CShort(e.RowIndex + 1)
        If newGRow <= 0 Then Exit Sub
        If ByCouples Then
            GRow = newGRow
            If GRow = PUBLIC_DEFS.NumOfRows Then
                GRow = PUBLIC_DEFS.NumOfRows - 1
            End If
        Else
            ' Rows above ymin clamp to ymin, and a click on the row right after ymax leaves GRow
            ' unchanged. Rows in the second block map back to the first: with ymin = 1 and y2min =
            ' 8, clicking row 10 sets GRow to 3.
            If newGRow < PUBLIC_DEFS.ymin Then
                GRow = PUBLIC_DEFS.ymin
            ElseIf newGRow = PUBLIC_DEFS.ymax + 1 Then
            ElseIf newGRow > PUBLIC_DEFS.ymax + 1 Then
                GRow = PUBLIC_DEFS.ymin + (newGRow - PUBLIC_DEFS.y2min)
            Else
                GRow = newGRow
            End If
        End If
        If e.ColumnIndex = CCols.Selection Then
            OnChkBoxClick(e.RowIndex)
        Else
            ShowSel()
        End If
    End Sub
#End Region 'Grid

#Region "Buttons etc"
    ''' <summary>
    ''' Next and Back record closing codes 11 and 12 and pass steps 1 and 2 to SetReqNextStep
    ''' together with this form.
    ''' </summary>
    Private Sub Cmd_NEXT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_NEXT.Click
        ClosingBy = 11
        SetReqNextStep(1, Me)
    End Sub
    Private Sub Cmd_BACK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_BACK.Click
        ClosingBy = 12
        SetReqNextStep(2, Me)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Marks the close as a program exit so FormClosing asks for confirmation and FormClosed calls
    ''' ExitProg.
    ''' </summary>
    Private Sub Cmd_EXIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_EXIT.Click
        PUBLIC_DEFS.Parm.PressedKey = 31111
        Close()
    End Sub
    ''' <summary>
    ''' If printing throws, the export buttons are enabled again before the exception text is shown.
    ''' </summary>
    Private Sub print_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_print.Click
        If CLICKSTOP Then Exit Sub
        Try
            PDFVIEW = Utils.PDF_VIEW.PRINT
            PDF_Cmd_OnClick()
        Catch ex As Exception
            EnableExports()
            DoMsgBox(ex.ToString, 30000)
        End Try
    End Sub
    ''' <summary>
    ''' Clears documentContents before DoPrint runs and then copies whatever it holds into
    ''' stringToPrint for the PrintDocument.
    ''' </summary>
    Private Sub ReadDocument()
        SetPseudoColWidths()
        ' Set the text for the PrintDocument object.
        Dim FileName = "testPage.txt"
        PrintDocument1.DocumentName = FileName
        documentContents = ""
        DoPrint(OUT_TYPE.PRINT_NEW)
        stringToPrint = documentContents
    End Sub
    ''' <summary>
    ''' Both PDF buttons call the same handler with no arguments; they differ only in the PDFVIEW
    ''' mode set first, SAVE here and SAVE_AND_VIEW below.
    ''' </summary>
    Private Sub Cmd_PDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_PDF.Click
        OutType = OUT_TYPE.PDF2
        PDFVIEW = Utils.PDF_VIEW.SAVE
        PDF_Cmd_OnClick()
    End Sub

    Private Sub CMD_PDF_VIEW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_PDF_VIEW.Click
        OutType = OUT_TYPE.PDF2
        PDFVIEW = Utils.PDF_VIEW.SAVE_AND_VIEW
        PDF_Cmd_OnClick()
    End Sub
#End Region 'Buttons etc

#Region "Exports"
    ''' <summary>
    ''' Turns off the seven export and print buttons; EnableExports turns on exactly the same set,
    ''' so a new export button must be added to both.
    ''' </summary>
    Private Sub DisableExports()
        CmdExport.Enabled = False
        CMD_print.Enabled = False
        CmdExcel.Enabled = False
        Cmd_PDF.Enabled = False
        CMD_PDF_VIEW.Enabled = False
        Cmd_WORD_EXPORT_INVISIB.Enabled = False
        Cmd_WORD_EXPORT_VISIB.Enabled = False
    End Sub
    Private Sub EnableExports()
        CmdExport.Enabled = True
        CMD_print.Enabled = True
        CmdExcel.Enabled = True
        Cmd_PDF.Enabled = True
        CMD_PDF_VIEW.Enabled = True
        Cmd_WORD_EXPORT_INVISIB.Enabled = True
        Cmd_WORD_EXPORT_VISIB.Enabled = True
    End Sub

    ''' <summary>
    ''' Both Word buttons share DOCX_EXPORT_ON_Click and differ only in the EXPORT_VISIB flag set
    ''' beforehand.
    ''' </summary>
    Private Sub Cmd_WORD_EXPORT_VISIB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmd_WORD_EXPORT_VISIB.Click
        EXPORT_VISIB = True
        DOCX_EXPORT_ON_Click()
    End Sub

    Private Sub Cmd_WORD_EXPORT_INVISIB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmd_WORD_EXPORT_INVISIB.Click
        EXPORT_VISIB = False
        DOCX_EXPORT_ON_Click()
    End Sub
#End Region 'Export

#Region "Selezioni"
    ''' <summary>
    ''' RowIndex is the 0-based grid row, which is also the index into selecteds. Any positive value
    ''' counts as selected and becomes 0; anything else becomes 1. The checkbox image is updated
    ''' only when Col_Wid reports the Selection column as shown.
    ''' </summary>
    Private Sub OnChkBoxClick(ByVal RowIndex As Integer)
        If CLICKSTOP Then Exit Sub
        CLICKSTOP = True
        If selecteds(RowIndex) > 0 Then
            selecteds(RowIndex) = 0
            If Col_Wid(CCols.Selection) Then
                grd.Rows(RowIndex).Cells(CCols.Selection).Value = LblUnchecked.Image
            End If
        Else
            selecteds(RowIndex) = 1
            If Col_Wid(CCols.Selection) Then
                grd.Rows(RowIndex).Cells(CCols.Selection).Value = LblChecked.Image
            End If
        End If
        CLICKSTOP = False
    End Sub

    ''' <summary>
    ''' Loops over the 1-based row numbers, converts each to a 0-based index, and touches only rows
    ''' that are still selected.
    ''' </summary>
    Private Sub CmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClearAll.Click
        Dim RowIndex As Short
        For RowIndex = 1 To PUBLIC_DEFS.NumOfRows
            Dim RowId As Integer = RowIndex - 1
            If selecteds(RowId) = 0 Then Continue For
            selecteds(RowId) = 0
            If Col_Wid(CCols.Selection) Then
                grd.Rows(RowId).Cells(CCols.Selection).Value = LblUnchecked.Image
            End If
        Next

    End Sub
    ''' <summary>
    ''' Any nonzero entry is treated as already selected and left as it is.
    ''' </summary>
    Private Sub SelectAllRows()
        Dim RowIndex As Short
        For RowIndex = 1 To PUBLIC_DEFS.NumOfRows
            Dim RowId As Integer = RowIndex - 1
            If selecteds(RowId) Then Continue For
            selecteds(RowId) = 1
            If Col_Wid(CCols.Selection) Then
                grd.Rows(RowId).Cells(CCols.Selection).Value = LblChecked.Image
            End If
        Next

    End Sub
    Private Sub SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSelectAll.Click
        SelectAllRows()
    End Sub
#End Region 'Selezioni

    Private Sub MyForm_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout

    End Sub

#Region "Sort"
    ''' <summary>
    ''' Sets FieldType to 1 or 2 for the sortable columns and leaves 0 for the rest; Speed, Modello
    ''' and DIMENSION get 2. Header clicks and header painting both stop when FieldType is 0.
    ''' </summary>
    Private Sub GiveFieldType(ByVal nCol As Object)

        FieldType = 0
        If nCol = CCols.num Then
            FieldType = 1
        End If
        If nCol = CCols.Ariam3s Then
            FieldType = 1
        End If
        If nCol = CCols.Listino Then
            FieldType = 1
        End If
        If nCol = CCols.AcquakPa Then
            FieldType = 1
        End If
        If nCol = CCols.LpdBA Then
            FieldType = 1
        End If
        If nCol = CCols.LWdBA Then
            FieldType = 1
        End If
        If nCol = CCols.LpdBA_in Then
            FieldType = 1
        End If
        If nCol = CCols.LWdBA_in Then
            FieldType = 1
        End If
        If nCol = CCols.LpdBA_out Then
            FieldType = 1
        End If
        If nCol = CCols.LWdBA_out Then
            FieldType = 1
        End If
        If nCol = CCols.AirLeavingT Then
            FieldType = 1
        End If
        If nCol = CCols.Speed Then
            FieldType = 2
        End If
        If nCol = CCols.TotaleW Then
            FieldType = 1
        End If
        If nCol = CCols.Marg Then
            FieldType = 1
        End If
        If nCol = CCols.Modello Then
            FieldType = 2
        End If
        If nCol = CCols.DIMENSION Then
            FieldType = 2
        End If

    End Sub
    ''' <summary>
    ''' Clicking the same column again flips ascending to descending; a descending column, or any
    ''' newly clicked column, sorts ascending, and the old column's glyph is cleared.
    ''' </summary>
    Private Sub grd_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grd.ColumnHeaderMouseClick
        Try
            nCol = e.ColumnIndex
            ' If selection different, reset glyph.
            GiveFieldType(nCol)
            If FieldType = 0 Then Exit Sub
            grd.Cursor = Cursors.WaitCursor
            direction = asc
            If oldColumn > -1 Then
                If oldColumn = nCol And grd_SortOrder = asc Then
                    direction = des
                Else
                    direction = asc
                    grd.Columns(oldColumn).HeaderCell.SortGlyphDirection = SortOrder.None
                End If
            Else
                direction = asc
            End If
            DO_SORT()
            HideSel()
            ' Remembers the num value of the highlighted row before the grid is refilled, then
            ' looks through the new order in Pos1 for the same item, so the highlight stays with
            ' the item instead of the row position.
            Dim GRowID As Double = Val(grd.Rows(GRow - 1).Cells(CCols.num).Value)
            Dim RowNum As Short
            For RowNum = 1 To PUBLIC_DEFS.NumOfRows
                If Val(Txts(CCols.num, Pos1(RowNum))) = GRowID Then
                    GRow = RowNum
                    Exit For
                End If
            Next RowNum
            ' CLICKSTOP stays raised while FillData repaints, so clicks and header painting are
            ' ignored until ShowSel runs at the end.
            CLICKSTOP = True
            FillData()
            Try
                ' Set the glyph direction to the new sort order.
                If direction = asc Then
                    grd.Columns(nCol).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Else
                    grd.Columns(nCol).HeaderCell.SortGlyphDirection = SortOrder.Descending
                End If
                ' When the sort column changes, every cell of the old column goes back to white
                ' and the new column and its header take ColorSorted; ShowSel skips oldColumn, so
                ' that colour survives later highlighting.
                If oldColumn <> nCol Then
                    For i = 0 To PUBLIC_DEFS.NumOfRows - 1
                        grd.Rows(i).Cells(oldColumn).Style.BackColor = White
                        grd.Rows(i).Cells(nCol).Style.BackColor = ColorSorted
                    Next i
                    grd.Columns(oldColumn).HeaderCell.Style.BackColor = grd.ColumnHeadersDefaultCellStyle.BackColor
                    grd.Columns(nCol).HeaderCell.Style.BackColor = ColorSorted
                End If
            Catch ex As Exception
                FANCOIL_SELECTION_ERROR_CODE = 54
                DoMsgBox(ex.ToString, 30000)
            End Try
            oldColumn = nCol
            grd_SortOrder = direction
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString, 30000)
            CLICKSTOP = False
        End Try
        CLICKSTOP = False
        ShowSel()
        grd.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Ascending bubble sort over 1-based Sort1(1..NumOf) that swaps Pos1 in step, so Pos1(k) ends
    ''' up holding the original position of the k-th smallest key. Equal keys keep their order
    ''' because only a strict &lt; swaps. For keys 3, 1, 2 with positions 1, 2, 3, the result is 1,
    ''' 2, 3 with positions 2, 3, 1.
    ''' </summary>
    Private Sub DoSortS(ByRef NumOf As Integer, ByRef Sort1() As String, ByRef Pos1() As Integer)
        Dim l2 As Integer
        Dim Modelli As String = Sort1(1)
        For i = 1 To NumOf
            For l2 = 1 To NumOf - i
                If Sort1(l2 + 1) < Sort1(l2) Then
                    Modelli = Sort1(l2 + 1)
                    Sort1(l2 + 1) = Sort1(l2)
                    Sort1(l2) = Modelli
                    j = Pos1(l2 + 1)
                    Pos1(l2 + 1) = Pos1(l2)
                    Pos1(l2) = j
                End If
            Next l2
        Next i
    End Sub
    ''' <summary>
    ''' Same algorithm as DoSortS, applied to Single keys.
    ''' </summary>
    Private Sub DoSortF(ByRef NumOf As Integer, ByRef Sort1() As Single, ByRef Pos1() As Integer)
        Dim l2 As Integer
        Dim Modelli As Single = Sort1(1)
        For i = 1 To NumOf
            For l2 = 1 To NumOf - i
                If Sort1(l2 + 1) < Sort1(l2) Then
                    Modelli = Sort1(l2 + 1)
                    Sort1(l2 + 1) = Sort1(l2)
                    Sort1(l2) = Modelli
                    j = Pos1(l2 + 1)
                    Pos1(l2 + 1) = Pos1(l2)
                    Pos1(l2) = j
                End If
            Next l2
        Next i
    End Sub
#End Region 'Sort
    ''' <summary>
    ''' Custom painting applies only to header cells of sortable columns, and only when the grid has
    ''' at least 12 rows. In every other case, and while CLICKSTOP is raised, the default painting
    ''' is used.
    ''' </summary>
    Private Sub grd_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles grd.CellPainting
        ' Handles the CellPainting event for the
        ' DataGridView Control. 
        If CLICKSTOP Then Exit Sub
        If e.RowIndex <= -1 Then
            If PUBLIC_DEFS.NumOfRows < 12 Then Exit Sub
            ' Paint the background, content, and borders.
            GiveFieldType(e.ColumnIndex)
            If FieldType = 0 Then Exit Sub
            e.Paint(e.CellBounds, DataGridViewPaintParts.All)
            ' Get the maximum size for the sort image.
            Dim iconHeight = CInt(LblSort.Image.Height * 0.6666)
            Dim iconWidth = CInt(LblSort.Image.Width * 0.6666)
            ' Set the percent to approx 2/3 of total area. 
            ' Set the cell bounds for the sort glyph.
            Dim glyphRectangle As Rectangle = _
                New Rectangle(e.CellBounds.X + _
                grd.Columns(e.ColumnIndex).Width - _
                iconWidth - 1, _
                e.CellBounds.Y, _
                iconWidth, _
                iconHeight)
            ' Draw the sort glyph.
            e.Graphics.DrawImage(LblSort.Image, glyphRectangle)
            ' We can handle the paint 
            ' behavior from here.
            e.Handled = True
        End If
    End Sub

#Region "GroupBox"
    ''' <summary>
    ''' Switches between the couples layout and the single layout. The highlighted item's num value
    ''' is converted to its row in the new layout, which assumes rows are in initial order after
    ''' SetInitialOrder: num 4 becomes row 7 in couples mode or row 4 otherwise. pRow is set equal
    ''' to GRow so ShowSel does not whiten a row from the old layout.
    ''' </summary>
    Private Sub GrupLinesByFunction_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrupLinesByFunction.CheckedChanged
        If CLICKSTOP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        HideSel()
        If GrupLinesByFunction.Checked Then
            ByCouples = False
        Else
            ByCouples = True
        End If
        Dim GRowID As Double = Val(grd.Rows(GRow - 1).Cells(CCols.num).Value)
        If ByCouples Then
            GRow = CShort(GRowID * 2 - 1)
        Else
            GRow = CShort(GRowID)
        End If
        pRow = GRow
        SetInitialOrder()
        FillData()
        SetColorsByFunction()
        ' After regrouping, the sort state is reset to the num column, ascending, and the column
        ' colours are moved to it as in the header-click handler.
        nCol = CCols.num
        direction = 1
        grd_SortOrder = direction
        grd.Columns(nCol).HeaderCell.SortGlyphDirection = SortOrder.Ascending
        If oldColumn <> nCol Then
            grd.Columns(oldColumn).HeaderCell.SortGlyphDirection = SortOrder.None
            For i = 0 To PUBLIC_DEFS.NumOfRows - 1
                grd.Rows(i).Cells(oldColumn).Style.BackColor = White
                grd.Rows(i).Cells(nCol).Style.BackColor = ColorSorted
            Next i
            grd.Columns(oldColumn).HeaderCell.Style.BackColor = grd.ColumnHeadersDefaultCellStyle.BackColor
            grd.Columns(nCol).HeaderCell.Style.BackColor = ColorSorted
        End If
        oldColumn = nCol
        ShowSel()
        grd.Select()
        grd.Focus()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' These option clicks only hand focus back to the grid so the keyboard keeps working on it.
    ''' </summary>
    Private Sub GrupLinesByModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrupLinesByModel.Click
        grd.Select()
        grd.Focus()
    End Sub
    Private Sub ORIEN_LANDSCAPE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ORIEN_LANDSCAPE.Click
        grd.Select()
        grd.Focus()
    End Sub
    Private Sub ORIEN_PORTRAIT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ORIEN_PORTRAIT.Click
        grd.Select()
        grd.Focus()
    End Sub

    Private Sub GrupLinesByFunction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrupLinesByFunction.Click
        grd.Select()
        grd.Focus()
    End Sub
#End Region 'GroupBox

End Class
