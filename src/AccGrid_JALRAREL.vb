' Lists the accessories that fit the current unit, inp(ActualPos), in the grid g, and keeps a
' stored piece count for each one. Load calls JALRAREL_SetDataGridParms to empty and lay out the
' grid, then OPENXML_FillData to read the accessory sheet, filter its rows and add one grid row
' per kept record. OPENXML_FillData also fills the shared 1-based array AcsoryRecno, so grid row r
' belongs to record AcsoryRecno(r + 1). Ticking a box or typing a quantity stores the count with
' Set_Accessory_Pieces and refreshes the status bar. The CLICKSTOP field stops these handlers from
' reacting to cells that the code writes itself. Closing the form stores every grid quantity
' again, and CmdExcel exports the list to a temporary workbook.
Imports SpreadsheetLight

Friend Class AccGrid_JALRAREL
    ''' <summary>
    ''' Grid row index of the first row that loads with a positive count. OPENXML_FillData sets it
    ''' to -1 before loading; Load scrolls to this row, or uses row 0 when it is not positive.
    ''' </summary>
    Private FirstAccSelected As Short
    Private Esecuz As Short

    ''' <summary>
    ''' Column indices of g: 0 is the tick image, 1 the quantity, 2 the code, 3 the hidden stock
    ''' code and 4 the description.
    ''' </summary>
    Const ColSelection As Short = 0 : Const colQ As Short = 1
    Const ColSigla As Short = 2
    Const ColCodMag As Short = 3
    Const ColDescr As Short = 4

    ''' <summary>
    ''' Re-entry guard: g_CellValueChanged and OnChkBoxClick act only while it is 0 and set it to -1
    ''' while they write cells. It is also -1 from construction until the end of Load.
    ''' </summary>
    Private CLICKSTOP As Short

    Private GRow As Short
    ''' <summary>
    ''' Header template that JALRAREL_SetDataGridParms splits on "@" into column titles; msg1 and
    ''' Msg2 are the status texts that TellTotalItemsSelected uses.
    ''' </summary>
    Private tit As String
    Private msg1 As String
    Private Msg2 As String
    Private FanType As Short
    ''' <summary>
    ''' Value of Parm.PressedKey before Load overwrote it, restored when no accessory data is found.
    ''' </summary>
    Private PressedKey_AtLoad As Int32
    ''' <summary>
    ''' Jagged array indexed (sheet row)(sheet column); OPENXML_FillData reads the column positions
    ''' from A_MELREMEX and A_JALRAREL.
    ''' </summary>
    Private Accessory_Strings_From_Sheet()() As String
    Private XLS_RowPos As Short

    Private Sub Cmd_NEXT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_NEXT.Click
        MainProg.SetReqNextStep(1, Me)
    End Sub

    Private Sub Cmd_BACK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_BACK.Click
        MainProg.SetReqNextStep(2, Me)
    End Sub

    Private Sub Cmd_EXIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_EXIT.Click
        ' Load already sets the same value, so this button and the title-bar close both reach the
        ' Yes/No prompt in AccGrid_FormClosing.
        Parm.PressedKey = 31111
        Me.Close()
    End Sub

    Private Sub _FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' FormClosed runs only when FormClosing did not cancel, so ExitProg is reached only after
        ' the user answered Yes to the exit prompt.
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            Call MainProg.ExitProg()
        End If
    End Sub

    Private Sub AccGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim AccSelected As Short
        Dim NUMPIECES As Short
        Dim GridRow As Short
        Dim iTotSelected As Short

        ' Closes with any other key value, such as Enter, Escape or the no-data path, skip the
        ' prompt and take the Else branch, which writes the grid quantities back.
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            Dim ANSW = MsgBox("EXIT?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2)
            If Not ANSW = MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
        Else

            ' Blocks the cell handlers while the stored counts are rewritten.
            CLICKSTOP = -1

            iTotSelected = 0

            ' Runs before the loop, so the counts written below are the ones left after it.
            Call Initialize_AccSelected()

            ' AcsoryRecno is 1-based and grid rows are 0-based, so item 1 maps to grid row 0 and
            ' item 5 to row 4.
            For AccSelected = 1 To AccGridNumOfItems
                AcsryRecNum = AcsoryRecno(AccSelected)
                GridRow = AccSelected - 1

                ' Val gives 0 for an empty or non-numeric cell, so such a row is stored with 0
                ' pieces.
                NUMPIECES = Val(g.Rows(GridRow).Cells(colQ).Value)   ' Quantita NUMPIECES  

                iTotSelected = iTotSelected + 1

                Call Set_Accessory_Pieces(AcsryRecNum, NUMPIECES)
            Next AccSelected

            CLICKSTOP = 0
        End If
    End Sub

    ''' <summary>
    ''' Centres the form on its screen on every layout pass. Example: a screen 1920 wide at X 0 and
    ''' a form 800 wide give X = 0 + 960 - 400 = 560; only the location is changed.
    ''' </summary>
    Private Sub MyForm_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ' ============================================================================
        SetBounds(System.Windows.Forms.Screen.GetBounds(Me).X + (System.Windows.Forms.Screen.GetBounds(Me).Width / 2) - (Me.Width / 2), System.Windows.Forms.Screen.GetBounds(Me).Y + (System.Windows.Forms.Screen.GetBounds(Me).Height / 2) - (Me.Height / 2), Me.Width, Me.Height, System.Windows.Forms.BoundsSpecified.Location)
        ' ============================================================================
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Kept so the no-data path below can put it back before closing.
        PressedKey_AtLoad = Parm.PressedKey

        CLICKSTOP = -1

        ' With this value, a user close from the title bar goes through the exit prompt, while
        ' Enter, Escape and the navigation buttons use other paths.
        Parm.PressedKey = 31111

        ' The button that opens AccGrgAll is shown only when User_Internal is True.
        If User_Internal = False Then
            Cmd_AccGridAll.Visible = False
        Else
            Cmd_AccGridAll.Visible = True
        End If

        Me.Label1.Font = New System.Drawing.Font(Me.Label1.Font, FontStyle.Bold)
        Me.Label1.Text = ""
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft

        ' With DialogResult None these buttons do not close the form on their own; their Click
        ' handlers decide.
        Me.CmdClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Cmd_EXIT.DialogResult = System.Windows.Forms.DialogResult.None

        ' set form icon
        Call SetFormIcon(Me)

        'ICONA_LEFT_RIGHT
        FanType = inp(ActualPos).FanType
        ' Esecuz is read by ModelName in its Case Else branch, which JALRAREL_SetDataGridParms
        ' reaches through the group box title.
        Esecuz = inp(ActualPos).Esecuz

        'INITIALIZES DATA GRID PARAMS === GRID MODE ===
        Call JALRAREL_SetDataGridParms()

        ' Must run after JALRAREL_SetDataGridParms, which empties the grid and sets the columns. It
        ' also sets AccGridNumOfItems and FirstAccSelected, which are checked below.
        Call OPENXML_FillData()

        ' Uses msg1 and Msg2, which JALRAREL_SetDataGridParms sets.
        Call TellTotalItemsSelected()

        'USER DOES NOT SELECT SOMETHING UNTIL CLICKSTOP IS SET TO 0
        CLICKSTOP = 0

        ' No rows passed the filters, so Load restores the earlier key value before closing.
        ' Unless that value was 31111, FormClosing takes the Else branch, whose loop runs zero
        ' times.
        If AccGridNumOfItems <= 0 Then
            MsgBox("ACCESSORY DATA NOT FOUND")
            Call Initialize_AccSelected()
            Parm.PressedKey = PressedKey_AtLoad
            Me.Close()
            Exit Sub

        Else

            ' Selects grid row 1 when there are at least two rows, else row 0; the selection on
            ' FirstAccSelected further down replaces it.
            Dim ROW As Integer
            ROW = 1
            If g.Rows.Count = 1 Then
                ROW = 0
            End If

            g.Rows(ROW).Cells(0).Selected = True

            ' Scrolls only when the first ticked row is outside the visible rows. Example: top row
            ' 0 with 10 rows shown gives bottom row 9, so a FirstAccSelected of 15 scrolls row 15
            ' to the top.
            If FirstAccSelected > 0 Then
                ' already defined..don't change

                Dim TopRow As Short
                Dim BottomRow As Short

                TopRow = g.FirstDisplayedScrollingRowIndex
                BottomRow = TopRow + g.DisplayedRowCount(False) - 1

                If FirstAccSelected < TopRow Or FirstAccSelected > BottomRow Then
                    g.FirstDisplayedScrollingRowIndex = FirstAccSelected
                End If

            Else
                ' Covers the -1 that OPENXML_FillData leaves when no row had a positive count, so
                ' the row selected below is never negative.
                FirstAccSelected = 0  ' Display AT TOP if No accessories selected
            End If

            g.Rows(FirstAccSelected).Cells(0).Selected = True

        End If

    End Sub

    ''' <summary>
    ''' Counts selections over all AcsryNumOfRec records, not only the rows in the grid, so a
    ''' selected accessory that is not shown still counts. Str puts a leading space before the
    ''' number, so the text is msg1 followed by " 3" for three items; Msg2 is shown when the count
    ''' is 0.
    ''' </summary>
    Private Sub TellTotalItemsSelected()
        Dim AccSelected As Short
        Dim iTotSelected As Short
        Dim Msg As String

        iTotSelected = 0
        For AccSelected = 1 To AcsryNumOfRec
            If IsAccSelected(AccSelected) Then
                iTotSelected = iTotSelected + 1
            End If
        Next AccSelected

        If iTotSelected > 0 Then
            Msg = msg1 & Str(iTotSelected)
        Else
            Msg = Msg2
        End If

        ToolStripStatusLabel1.Text = Msg

    End Sub

    ''' <summary>
    ''' Clears the grid and rebuilds its five columns, widths, styles, header texts and the group
    ''' box title. It must run before OPENXML_FillData adds rows.
    ''' </summary>
    Private Sub JALRAREL_SetDataGridParms()
        'SET DATA GRID 

        Dim ColIdx As Short         'index of table columns
        Dim GridTotalWidth As Integer
        Dim GridPiecesByPercentageWidth As Integer
        Dim WTABELLE2_STRING As String
        Dim STR_VETT() As String

        ' Removing every row here lets OPENXML_FillData add rows from index 0, matching
        ' AcsoryRecno(1).
        g.RowCount = 0
        g.ColumnCount = 5

        g.RowsDefaultCellStyle.Font = New Font(g.RowsDefaultCellStyle.Font, FontStyle.Bold)

        g.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        g.ColumnHeadersDefaultCellStyle.Font = New Font(g.Font, FontStyle.Bold)

        ' EditOnEnter opens the quantity cell for typing as soon as it becomes current.
        g.EditMode = DataGridViewEditMode.EditOnEnter

        g.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        g.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
        g.CellBorderStyle = DataGridViewCellBorderStyle.Single
        g.GridColor = Color.Black

        g.RowHeadersVisible = False

        g.SelectionMode = DataGridViewSelectionMode.CellSelect
        g.MultiSelect = False

        Dim RowsStyle As DataGridViewCellStyle = g.RowsDefaultCellStyle
        RowsStyle.WrapMode = DataGridViewTriState.True
        RowsStyle.BackColor = Color.White

        'COLUMN'S WIDTH ADJUSTMENT
        g.Columns(ColSelection).Width = 20
        g.Columns(colQ).Width = 30
        g.Columns(ColSigla).Width = 120
        ' The stock code column has zero width and is hidden further down; CmdExcel still reads
        ' its values.
        g.Columns(ColCodMag).Width = 0
        g.Columns(ColDescr).Width = 580

        'COLUMN'S WIDTH ADJUSTMENT
        GridTotalWidth = 0
        ' The design widths sum to 20 + 30 + 120 + 0 + 580 = 750.
        For ColIdx = 0 To g.ColumnCount - 1
            GridTotalWidth = GridTotalWidth + g.Columns(ColIdx).Width
        Next ColIdx

        'Percentuale del testo in pagina
        GridPiecesByPercentageWidth = g.ClientRectangle.Width * 0.98

        'To Shorten or enlarge COLUMNS proportionally  to DataGrid GRIGLIA-.Width
        For ColIdx = 0 To g.ColumnCount - 1
            ' Scales each column to 98% of the client width. Example: a client width of 1000 gives
            ' 980, so 580 becomes 580 * 980 / 750, about 757.9, stored as 758, and 20 becomes 26;
            ' the hidden column stays 0.
            g.Columns(ColIdx).Width = g.Columns(ColIdx).Width * GridPiecesByPercentageWidth / GridTotalWidth
        Next ColIdx

        ' The four FramLin calls below fill, in this order, the group box title, the header
        ' template, msg1 and Msg2; reordering them changes which text goes where.
        Call FrameParm(19)  ' SELECT ACCESSORIES TITLE

        WTABELLE2_STRING = FramLin()

        GroupBox1.Text = WTABELLE2_STRING + "  --  " & ModelName()
        ' The "-@" prefix makes the first split part "-", the title of the tick column. The
        ' FramLin text must hold at least three "@"-separated parts, or STR_VETT(3) is out of
        ' range; a text A@B@C gives {"-", "A", "B", "C"}.
        tit = "-" & "@" & FramLin()
        msg1 = FramLin()
        Msg2 = FramLin()

        STR_VETT = Split(tit, "@")

        'DATA GRID TITLES
        g.Columns(ColSelection).HeaderText = STR_VETT(0)
        g.Columns(colQ).HeaderText = STR_VETT(1)
        g.Columns(ColSigla).HeaderText = STR_VETT(2)
        g.Columns(ColDescr).HeaderText = STR_VETT(3)
        ' This header is fixed text; the column is hidden on the next line.
        g.Columns(ColCodMag).HeaderText = "Code N."

        'CODE
        g.Columns(ColCodMag).Visible = False

        'DESCRIZIONE
        g.Columns(ColDescr).ReadOnly = True

        'SORTING IS NOT ACCEPTABLE TO AVOID MIXING THE SIGLAS
        For ColIdx = 0 To g.ColumnCount - 1
            ' Rows must stay in load order, because grid row r is tied to AcsoryRecno(r + 1);
            ' sorting would pair counts with the wrong records.
            g.Columns(ColIdx).SortMode = DataGridViewColumnSortMode.NotSortable
        Next ColIdx
    End Sub

    ''' <summary>
    ''' Enter and Escape close the form with key values other than 31111, so FormClosing skips the
    ''' prompt and saves the quantities; Space toggles the current row like a click on its tick.
    ''' </summary>
    Private Sub SelAcsory2009_KeyDown(ByVal sender As Object, ByVal EventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode, Shift As Short
        Dim CellRowIdx As Integer

        KeyCode = EventArgs.KeyCode
        ' The modifier bits start at &H10000, so Shift alone gives 1, Ctrl 2, Alt 4 and Shift+Ctrl
        ' 3.
        Shift = EventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.ShiftKey Then
            ' SHIFT
        ElseIf KeyCode = System.Windows.Forms.Keys.Enter Then
            EventArgs.SuppressKeyPress = True
            Parm.PressedKey = 4
            Me.Close()

        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            EventArgs.SuppressKeyPress = True
            Parm.PressedKey = 10
            Me.Close()

        ElseIf KeyCode = System.Windows.Forms.Keys.Space Then
            ' Space toggles only when the current cell is in the tick column; in the quantity cell
            ' it stays ordinary input.
            If g.CurrentCell.ColumnIndex = ColSelection Then
                CellRowIdx = g.CurrentCell.RowIndex
                OnChkBoxClick(CellRowIdx)
            End If
        End If

    End Sub

    Private Sub CmdInizio_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdInizio.Click
        MainProg.SetReqNextStep(3, Me)
    End Sub

    Private Sub CmdClearAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClearAll.Click
        ' After confirmation, every grid quantity is set to 0 and ticked rows are unticked, then
        ' stored selections are reset.
        If MsgBox("Cancel the selection of accesories?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Ok Then

            Dim AccSelected As Short
            Dim GridRow As Short
            ' Prevents the quantity writes below from firing g_CellValueChanged.
            CLICKSTOP = -1

            For AccSelected = 1 To AccGridNumOfItems
                AcsryRecNum = AcsoryRecno(AccSelected)
                GridRow = AccSelected - 1

                g.Rows(GridRow).Cells(colQ).Value = 0

                ' CHECK IF ACCESSORY WAS SELECTED AT ANOTHER TIME
                If IsAccSelected(AcsryRecNum) Then
                    g.Rows(GridRow).Cells(0).Value = LblUnchecked.Image
                End If

            Next AccSelected

            ' Called after the loop because the loop still reads IsAccSelected.
            Call Initialize_AccSelected()

            ' The status bar then shows Msg2 if no selections remain.
            Call TellTotalItemsSelected()
            CLICKSTOP = 0

        End If
    End Sub

    Private Sub g_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles g.CellClick
        ' Header clicks come with RowIndex -1, so only data rows in the tick column toggle.
        If e.ColumnIndex = ColSelection AndAlso e.RowIndex >= 0 Then
            OnChkBoxClick(e.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Runs when an edited quantity is committed, for example after Enter. A value of 0 or less
    ''' clears the stored count and unticks the row, and a negative value is put back to 0; a
    ''' positive value is stored and ticks the row.
    ''' </summary>
    Private Sub g_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles g.CellValueChanged
        Dim AccGridIdx, AccTabIdx As Integer
        Dim NumPieces As Integer

        If e.ColumnIndex <> colQ Then
            Exit Sub
        End If

        If CLICKSTOP <> 0 Then
            Exit Sub
        End If

        ' The quantity and image writes below raise this event again; the -1 makes that nested
        ' call return at once.
        CLICKSTOP = -1

        ' If the cell text cannot be converted, NumPieces keeps its initial 0 and the row is
        ' treated as deselected; the reset of CLICKSTOP at the end still runs.
        On Error Resume Next

        AccGridIdx = e.RowIndex
        AccTabIdx = 1 + AccGridIdx

        ' The conversion parses the text as a number and rounds, so "3" gives 3 and "2.6" gives 3.
        NumPieces = CType(g.Rows(AccGridIdx).Cells(colQ).Value, System.Int32)

        If NumPieces <= 0 Then
            Call Set_Accessory_Pieces(AcsoryRecno(AccTabIdx), 0)
            If NumPieces < 0 Then
                g.Rows(AccGridIdx).Cells(colQ).Value = 0
            End If
            g.Rows(AccGridIdx).Cells(ColSelection).Value = LblUnchecked.Image

        Else
            Call Set_Accessory_Pieces(AcsoryRecno(AccTabIdx), NumPieces)

            ' Writes the converted integer back, so the cell shows 3 rather than the typed "2.6".
            g.Rows(AccGridIdx).Cells(colQ).Value = NumPieces
            g.Rows(AccGridIdx).Cells(ColSelection).Value = LblChecked.Image

        End If

        Call TellTotalItemsSelected()
        CLICKSTOP = 0

    End Sub 'WORKS AFTER TEXT INPUT PRESS ENTER

    Private Sub g_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles g.CellContentClick
    End Sub

    ''' <summary>
    ''' Toggles one row: a positive stored count becomes 0 and the row is unticked; otherwise the
    ''' count is set to the unit quantity, inp(ActualPos).NumUnit, and the row is ticked. Example:
    ''' with NumUnit 2, ticking an empty row stores and shows 2.
    ''' </summary>
    Private Sub OnChkBoxClick(ByVal RowIndex As Integer)
        Dim AccGridIdx, AccTabIdx As Integer
        Dim NumPieces As Integer

        If CLICKSTOP <> 0 Then
            Exit Sub
        End If

        CLICKSTOP = -1

        ' Any failure in the steps below is skipped, so CLICKSTOP is still reset to 0 at the end.
        On Error Resume Next

        AccGridIdx = RowIndex
        AccTabIdx = 1 + AccGridIdx

        'By default set to: "No PIECES NUMBER"
        NumPieces = Give_Acc_Pieces(AcsoryRecno(AccTabIdx))

        If NumPieces > 0 Then
            Call Set_Accessory_Pieces(AcsoryRecno(AccTabIdx), 0)
            g.Rows(AccGridIdx).Cells(colQ).Value = 0
            g.Rows(AccGridIdx).Cells(ColSelection).Value = LblUnchecked.Image

        Else
            ' The default quantity for a new tick is the number of units being selected.
            NumPieces = inp(ActualPos).NumUnit
            Call Set_Accessory_Pieces(AcsoryRecno(AccTabIdx), NumPieces)
            g.Rows(AccGridIdx).Cells(colQ).Value = NumPieces
            g.Rows(AccGridIdx).Cells(ColSelection).Value = LblChecked.Image

        End If

        Call TellTotalItemsSelected()
        CLICKSTOP = 0

    End Sub

    Private Sub Cmd_AccGridAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_AccGridAll.Click
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' ShowDialog is modal, so the wait cursor stays until AccGrgAll closes.
        AccGrgAll.ShowDialog()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the model part of the group box title: SelectedModelName, the empty appif, then
    ''' capstr with " [2T]" or " [4T]". Select Case True runs only the first matching case, so the
    ''' two IsUser("JALRAREL") cases come before the general family cases; cases with no body leave
    ''' capstr empty.
    ''' </summary>
    Private Function ModelName()
        Dim appif As String
        Dim TITLE2_STRING As String
        Dim capstr As String

        ' Writes the shared CoilType from the current unit as a side effect.
        CoilType = inp(ActualPos).CoilType

        TITLE2_STRING = SelectedModelName
        appif = ""

        capstr = ""
        Select Case True
            Case IsUser("JALRAREL") And (IS_CRC() Or IS_CRC_ECM() Or IS_CRSL() Or IS_CRSL_ECM())
                capstr = SelectedEsecuzName

            Case IsUser("JALRAREL") And (IS_CCN() Or IS_CCN_ECM())
                capstr = ""

            Case IS_SK() Or IS_SKECM() Or IS_SKJECM()
                capstr = GET_SK_VERSION_NAME(mdIdx)

            Case IS_CRR_ECM()

            Case IS_CVP() Or IS_CVP_ECM() Or IS_CFR() Or IS_CFF_ECM() Or IS_CRR_ECM()
                capstr = SelectedEsecuzName

            Case IS_CCN() Or IS_CCN_ECM()

            Case IS_MTL() Or IS_MTL_ECM()
                capstr = SelectedEsecuzName

            Case IS_CRSL() Or IS_CRSL_ECM()

            Case Else
                capstr = ExecNam(Esecuz)

        End Select


        ' Only a coil count of exactly 1 gives [2T]; any other count gives [4T].
        If (inp(ActualPos).NumOfCoils = 1) Then
            capstr = capstr & " [2T]"
        Else
            capstr = capstr & " [4T]"
        End If

        ' Because appif is empty, the parts are joined by two spaces. Example: model "M1" with
        ' capstr "VC [2T]" gives "M1  VC [2T]".
        ModelName = TITLE2_STRING & " " & appif & " " & capstr  'VERSION
    End Function

    ''' <summary>
    ''' CLICKSTOP is set before InitializeComponent, so cell events raised while the designer builds
    ''' the controls are ignored until Load sets it to 0.
    ''' </summary>
    Sub New()
        ' ============================================================================
        '   Inserito il 31/05/2010
        '   La variabile CLICKSTOP viene usata per stoppare come primo evento;
        '   se vale -1 non è ammesso un click sul button di oggetti di tipo contestuale
        ' ============================================================================
        Me.PREVIOUS_JALRAREL_XLS_SHEET_NAME = "*" : CLICKSTOP = -1

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub


    ''' <summary>
    ''' Reads the accessory sheet in two passes. The first pass warns about duplicate accessory
    ''' numbers. The second pass filters each row by the unit's connection side, pipe count, size
    ''' and motor or version, then adds the kept rows to the grid and to AcsoryRecno and
    ''' AcsorySIGLA. Rows rejected by the filters get their stored count set to 0. Each row has its
    ''' own error handling, so a bad row sets error code 53 and the loop goes on.
    ''' </summary>
    Private Sub OPENXML_FillData()
        '=============================
        'Load data from the accessories sheet
        '=============================
        '
        Dim models As Short
        Dim FIRST_REC As Integer  'OFFSET number of records to skeep (LIKE  MELREMEX HEADERS)

        ' -1 means no row with a positive count has been found yet.
        FirstAccSelected = -1

        Try
            ' models is the size index used by the size filters below; CRSL_ECM maps it through
            ' ModelSizes_CRSL_ECM, and SK families turn size 0 into 1.
            models = mdIdx

            If IS_CRSL_ECM() Then models = ModelSizes_CRSL_ECM(mdIdx)

            If (IS_SK() Or IS_SKECM()) AndAlso models = 0 Then models = 1

            FanType = inp(ActualPos).FanType
            AccGridNumOfItems = 0
            Esecuz = inp(ActualPos).Esecuz

            ' =====================================================================
            Call A_JALRAREL.JALRAREL_XLSX_ACC_SHEET_PARMS()
            ' JALRAREL_XLSX_ACC_SHEET_PARMS must run first, since it sets the sheet name and the
            ' row and column settings read below.
            Accessory_Strings_From_Sheet = A_JALRAREL_MODELS.JALRAREL_CreateTable(A_JALRAREL.JALRAREL_XLS_SHEET_NAME)
            ' =====================================================================
            Me.PREVIOUS_JALRAREL_XLS_SHEET_NAME = A_JALRAREL.JALRAREL_XLS_SHEET_NAME

            Dim BonifiedString As String = "COMMENT LINE"
            Dim LoadRec As Boolean = True

            Dim versione As String = ""
            Dim MagCode_SAB As String = "" 'codice magazzino SAB identificativo 
            Dim AlfaSIGLA_JALRAREL As String = ""
            Dim SiglaCode As String = ""
            Dim DESCRIPTION As String = ""
            Dim MOTOR As String = ""
            Dim PIPE As String = ""
            Dim CONNECTION_SIDE As String = ""
            Dim PRICE_Field_Data As String

            'ACCESSORY RECORDS 
            Dim REC_COUNTER As Integer
            Dim AccCode_FOUND As Boolean  'TO FOLLOW QUANTITY LINE ACCORDING TO FIRST Acc-CODE VERSION FOUND
            Dim AccNum As Integer 'SIGLA ACCESSORIO NUMERIC_CODE UNIVOCO
            Dim SiglaArrayIndex_4FirstDefined_AccCODE As Integer

            REC_COUNTER = 0
            AccCode_FOUND = False
            AccNum = 0
            SiglaArrayIndex_4FirstDefined_AccCODE = 0
            FIRST_REC = 0

            ' =====================================================================
            Dim itemIndex As Int16
            Dim NumPieces As Short

            Dim RowOfData As Integer
            Dim ColPos As Integer

            ' The loops run from 0 to RowOfData inclusive, so a sheet with start row 5 and end row
            ' 104 gives 100 rows, indices 0 to 99.
            RowOfData = (A_JALRAREL.JALRAREL_END_ROW - A_JALRAREL.JALRAREL_START_ROW)

            ' Holds the accessory numbers seen so far in the first pass.
            Dim versione_list As New List(Of Integer)


            For RowIdx = FIRST_REC To RowOfData

                versione = ""
                ' When no version column is configured, versione stays empty and no row is treated
                ' as a comment line.
                If A_JALRAREL.JALRAREL_Col_VERSION <> "" Then
                    versione = Trim(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_VERSION))
                End If

                If versione <> BonifiedString Then

                    REC_COUNTER = Val(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_ACC_NUM))

                    ' A duplicate accessory number is only reported; the row is still processed in
                    ' the second pass.
                    If versione_list.Contains(REC_COUNTER) Then
                        MsgBox("DOUBLE ACCESSORI SOFTWARE NUMERIC CODE:" & REC_COUNTER)
                    End If
                    versione_list.Add(REC_COUNTER)
                End If
            Next

            For RowIdx = FIRST_REC To RowOfData

                Try
                    LoadRec = True
                    If A_JALRAREL.JALRAREL_Col_VERSION <> "" Then
                        versione = Trim(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_VERSION)) 'Colonna E
                        ' Rows whose version cell reads "COMMENT LINE" are skipped; the second Try
                        ' also ignores them, so their stored count is left as it is.
                        If versione = BonifiedString Then
                            LoadRec = False
                            GoTo NextRec
                        End If
                    End If

                    'Prelevo codice di magazzino
                    MagCode_SAB = Trim(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_MAG_CODE_SAB)) 'Colonna F

                    ' For this user, a stock code ending in "K" has that letter replaced by "HI",
                    ' so "AB12K" becomes "AB12HI".
                    If PROG_USER2 = "DRAVIRIA" Then
                        If MagCode_SAB.EndsWith("K") Then
                            MagCode_SAB = MagCode_SAB.Substring(0, MagCode_SAB.Length - 1) & "HI"
                        End If
                    End If

                    If A_JALRAREL.Table_Col_ALFA_SIGLA_JALRAREL >= 0 Then
                        SiglaCode = Trim(Accessory_Strings_From_Sheet(RowIdx)(A_JALRAREL.Table_Col_ALFA_SIGLA_JALRAREL)) 'Colonna G
                        AlfaSIGLA_JALRAREL = SiglaCode
                    End If

                    DESCRIPTION = Trim(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_DESCR)) 'Colonna H

                    PRICE_Field_Data = Val(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_Price)) 'Colonna I Price

                    REC_COUNTER = Val(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_ACC_NUM)) 'Colonna J
                    ' AcsryRecNum is shared state; the second Try below reads it to store this
                    ' row's record number.
                    AcsryRecNum = REC_COUNTER 'La variabile AcsryRecNum viene usata globalmente vedi prog. set_Accessory Pieces

                    'MOTOR
                    'Colonna M MOTOR
                    If A_JALRAREL.JALRAREL_Col_MOTOR <> "" Then
                        MOTOR = Trim(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_MOTOR))
                    End If


                    If A_JALRAREL.JALRAREL_Col_CONNECTION_SIDE <> "" Then
                        'Colonna N CONNECTION_SIDE
                        If IS_CRC() Or IS_CRC_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                            CONNECTION_SIDE = Trim(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_CONNECTION_SIDE))
                            Dim sx_sx_index As Int32 = inp(ActualPos).Connection_Side
                            If CONNECTION_SIDE = "L" And sx_sx_index <> 0 Then LoadRec = False : GoTo NextRec
                            If CONNECTION_SIDE = "R" And sx_sx_index <> 1 Then LoadRec = False : GoTo NextRec

                        End If
                    End If

                    If A_JALRAREL.JALRAREL_Col_PIPE <> "" Then
                        'PIPE
                        'Colonna O PIPE
                        PIPE = Trim(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_PIPE))
                        ' "2p" rows need one coil and "4p" rows need two; rows with any other pipe
                        ' mark pass.
                        If PIPE = "2p" And inp(ActualPos).NumOfCoils <> 1 Then LoadRec = False : GoTo NextRec
                        If PIPE = "4p" And inp(ActualPos).NumOfCoils <> 2 Then LoadRec = False : GoTo NextRec
                    End If

                    ' ITEM SIZE RANGE
                    Dim SIZE1, SIZE2 As Short

                    ' With no size column configured, both limits are 0 and the range check below
                    ' is skipped.
                    If A_JALRAREL.JALRAREL_Col_SIZE1 = "" Then
                        SIZE1 = 0
                        SIZE2 = 0

                    Else
                        'TEMPORARY as a patch until the data are regularized
                        If IS_CRC() Or IS_CRC_ECM() Or _
                           IS_SK() Or IS_SKECM() Or _
                           IS_CRSL() Or IS_CRSL_ECM() Or _
                           IS_MTL() Or IS_MTL_ECM() Or _
                           IS_CVP() Or IS_CVP_ECM() Or _
                           IS_CCN() Or IS_CCN_ECM() Then

                            ' For these families the sheet has one column per size, and a blank
                            ' cell means the accessory does not fit that size. Example: size
                            ' columns starting at 20 and models 3 give column 22, or 23 for SK,
                            ' which adds models without the -1.
                            ColPos = A_MELREMEX.Table_Col_SIZE1 + models - 1

                            If IS_SK() Or IS_SKECM() Then
                                ColPos = A_MELREMEX.Table_Col_SIZE1 + models
                            End If

                            'Controllo che sia definito una taglia per la TAGLIA
                            If Trim(Accessory_Strings_From_Sheet(RowIdx)(ColPos)) = "" Then
                                LoadRec = False : GoTo NextRec
                            End If
                            SIZE1 = 0
                            SIZE2 = 0

                        Else
                            ' Other families give a size range in two columns; a SIZE2 of 0 means
                            ' a single size.
                            SIZE1 = Val(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_SIZE1))
                            SIZE2 = Val(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_SIZE2))
                        End If
                    End If

                    If SIZE2 = 0 Then SIZE2 = SIZE1

                    ' Example: SIZE1 3 and SIZE2 6 reject models 2 and 7 and keep 4; SIZE1 4 with
                    ' SIZE2 0 becomes 4 to 4, so only model 4 passes.
                    If SIZE1 <> 0 AndAlso models >= 0 Then
                        If models < SIZE1 Then
                            LoadRec = False : GoTo NextRec
                        End If
                        If models > SIZE2 Then
                            LoadRec = False : GoTo NextRec
                        End If

                    End If


                    'SKIP MOTOR if no GO or Enabled
                    If IS_CVP() Or IS_CVP_ECM() Then

                        ' CVP rows need an "S" in the motor cell and CVP_ECM rows an "E"; without
                        ' a GoTo, control still reaches NextRec with LoadRec False.
                        If IS_CVP() And Not MOTOR.Contains("S") Then
                            LoadRec = False

                        ElseIf IS_CVP_ECM() And Not MOTOR.Contains("E") Then
                            LoadRec = False

                        End If

                    ElseIf IS_CCN_ECM() OrElse IS_CCN() Then

                    ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                        'REMEMBER AN ACCESSORY IS DEFINED FOR EACH DIFFERENT VERSION
                        'SO A STANDARD MOTOR ACCESSORY CODE CANNOT BE FITTED FOR AN E-MOTOR
                        If versione <> "" Then
                            Dim VersioneKey As Int16
                            Dim execSK() As String
                            Dim SiglaIsInKey As Boolean

                            VersioneKey = inp(ActualPos).Esecuz

                            'INSERISCO IL PREFISSO PER IDENTIFICARE QUELLA SPECIFICA VERSIONE COMUNQUE MOTORIZZATA
                            If IS_SK() Then
                                execSK = New String() {"STD", "E", "MP", "MP-E", "REB"}
                            ElseIf inp(ActualPos).CoilType = 1 Then
                                execSK = New String() {"xSTD", "xE", "xMP", "xMP-E"}
                            Else
                                execSK = New String() {"xSTD", "xMP"}
                            End If

                            ' Esecuz is 1-based here; a value outside the array throws, and the
                            ' Catch below drops the row with error code 53.
                            Dim execVersion As String = execSK(VersioneKey - 1)

                            Dim arr() As String
                            arr = versione.Split(","c)

                            SiglaIsInKey = False

                            Dim j As Short

                            For j = 0 To arr.Length - 1
                                If execVersion = Trim(arr(j)) Then
                                    SiglaIsInKey = True
                                    Exit For
                                End If
                            Next j

                            If SiglaIsInKey = False Then
                                LoadRec = False
                            End If

                        End If

                    ElseIf (IS_CRC() Or IS_CRC_ECM()) Then

                        'REMEMBER A MELREMEX ACCESSORY IS DEFINED FOR EACH MOTOR
                        'SO A STANDARD MOTOR ACCESSORY CODE CANNOT BE FITTED FOR AN E-MOTOR

                        If versione <> "" Then
                            Dim VersioneKey As Int16
                            Dim SiglaIsInKey As Boolean

                            VersioneKey = inp(ActualPos).Esecuz

                            ' Esecuz values 1 to 4 map to the motor labels VC, HC, CD and VCB,
                            ' matched against the version list the same way as for SK.
                            Dim versionMotvar() As String = {"VC", "HC", "CD", "VCB"}

                            Dim motVersion As String = versionMotvar(VersioneKey - 1)

                            Dim arr() As String
                            arr = versione.Split(","c)

                            SiglaIsInKey = False

                            Dim j As Short

                            For j = 0 To arr.Length - 1
                                If motVersion = Trim(arr(j)) Then
                                    SiglaIsInKey = True
                                    Exit For
                                End If
                            Next j

                            If SiglaIsInKey = False Then
                                LoadRec = False
                            End If

                        End If

                    End If

' Every filter that rejects a row jumps here with LoadRec False; the label lies inside the Try, so
' the jumps stay within it.
NextRec:
                Catch ex As Exception
                    ' Error code 53 is set and the message shown, and the row is not loaded. The
                    ' loop then goes on with the next block and the next row.
                    LoadRec = False
                    FANCOIL_SELECTION_ERROR_CODE = 53
                    DoMsgBox(ex.ToString, 30000)
                End Try

                Try
                    ' Kept rows are appended to the grid with their stored count. Rejected rows
                    ' that are not comment lines get 0 pieces, which clears an earlier selection
                    ' that no longer fits this unit.
                    If versione <> BonifiedString Then
                        If LoadRec Then
                            'Codice magazzino trovato nel listino riferimento per bestseler...
                            Why_Not_Included(AcsryRecNum) = "OK"

                            AccGridNumOfItems = AccGridNumOfItems + 1
                            ' The next grid row has index AccGridNumOfItems - 1, which keeps row r
                            ' tied to AcsoryRecno(r + 1).
                            AcsoryRecno(AccGridNumOfItems) = AcsryRecNum  'this record matches the selected search criteria
                            AcsorySIGLA(AccGridNumOfItems) = AlfaSIGLA_JALRAREL

                            itemIndex = g.Rows.Add()
                            If AccNum = AcsryRecNum Then
                                SiglaArrayIndex_4FirstDefined_AccCODE = itemIndex
                            End If

                            Dim intNumPieces As Int32
                            Dim AccSelected As Short

                            AccSelected = AccGridNumOfItems
                            ' Reloads the stored count, so accessories chosen earlier appear
                            ' ticked with their quantity.
                            NumPieces = Give_Acc_Pieces(AcsoryRecno(AccSelected))

                            If NumPieces > 0 Then
                                intNumPieces = NumPieces
                            Else
                                intNumPieces = 0
                            End If


                            g.Rows(itemIndex).Cells(colQ).Value = intNumPieces

                            If SiglaCode <> "" Then
                                g.Rows(itemIndex).Cells(ColSigla).Value = SiglaCode
                            Else
                                g.Rows(itemIndex).Cells(ColSigla).Value = AlfaSIGLA_JALRAREL
                            End If

                            g.Rows(itemIndex).Cells(ColDescr).Value = DESCRIPTION
                            g.Rows(itemIndex).Cells(ColCodMag).Value = MagCode_SAB

                            If NumPieces > 0 Then
                                'SET FIRST ACCESSORY SELECTED
                                If FirstAccSelected < 0 Then
                                    FirstAccSelected = itemIndex
                                End If
                                g.Rows(itemIndex).Cells(0).Value = LblChecked.Image
                            Else
                                g.Rows(itemIndex).Cells(0).Value = LblUnchecked.Image
                            End If
                            ' A positive value in the alarm column gives the whole row a pink
                            ' background.
                            If A_JALRAREL.JALRAREL_Col_ALARM <> "" Then
                                If CInt(Val(Trim(Accessory_Strings_From_Sheet(RowIdx)(A_MELREMEX.Table_Col_ALARM)))) > 0 Then
                                    g.Rows(itemIndex).DefaultCellStyle.BackColor = Color.Pink
                                End If
                            End If

                        Else 'If LoadRec Then

                            Set_Accessory_Pieces(AcsryRecNum, 0)

                        End If

                    End If

                Catch ex As Exception
                    FANCOIL_SELECTION_ERROR_CODE = 53
                    DoMsgBox(ex.ToString, 30000)
                End Try

            Next

            Try

                ' For SK families, when AccCode_FOUND is False and AccNum is positive, accessory
                ' AccNum gets NumUnit pieces and its grid row is ticked, as OnChkBoxClick would
                ' do.
                If (IS_SK() Or IS_SKECM() Or IS_SKJECM()) Then
                    If Not AccCode_FOUND Then
                        If AccNum > 0 Then
                            Dim X As Integer
                            X = inp(ActualPos).NumUnit

                            Dim ColId As Integer
                            ColId = SiglaArrayIndex_4FirstDefined_AccCODE

                            Set_Accessory_Pieces(AccNum, X)

                            ' stesso procedimento utilizzato nella click...event
                            If FirstAccSelected < 0 Then
                                FirstAccSelected = ColId
                            End If
                            ' Column 1 is the quantity column, colQ.
                            g.Rows(ColId).Cells(1).Value = X
                            g.Rows(ColId).Cells(0).Value = LblChecked.Image

                        End If
                    End If
                End If

            Catch ex As Exception
                FANCOIL_SELECTION_ERROR_CODE = 53
                DoMsgBox(ex.ToString, 30000)
            End Try

        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 53
            DoMsgBox(ex.ToString, 30000)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the program version in row 3 and the group box title in row 4 of column 3. From row 6
    ''' on, each grid row gives one sheet row with the stock code in column 1, the code in column 2
    ''' and the description in column 3.
    ''' </summary>
    Private Sub CmdExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExcel.Click
        Dim sld As New SpreadsheetLight.SLDocument

        Dim HeaderStyle1 As SLStyle
        HeaderStyle1 = sld.CreateStyle()
        With HeaderStyle1
            .SetFont("Calibri", 12)
            .Font.Bold = True
            .SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            .SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Center)
            .SetWrapText(True)

        End With

        Dim HeaderStyle2 As SLStyle
        HeaderStyle2 = sld.CreateStyle()
        With HeaderStyle2
            .SetFont("Calibri", 12)
            .Font.Bold = True
            .SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            .SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
            .SetWrapText(True)
        End With

        Dim r As Integer = 2
        ' r becomes 3 before the first write; the loop adds 1 before each item, so the first
        ' accessory lands in row 6.
        r = r + 1

        Dim CCP As Integer = 3
        Dim CCSIGLA As Integer = 1

        Dim CC_CODE As Integer = 2

        Dim str As String


        str = "PROGRAM VERSION:   " & MainProg.PROGRAM_VERSION_TO_PRINTER
        sld.SetCellValue(r, CCP, str)
        sld.SetCellStyle(r, CCP, HeaderStyle2)

        r = r + 1

        str = Me.GroupBox1.Text
        sld.SetCellValue(r, CCP, str)
        sld.SetCellStyle(r, CCP, HeaderStyle2)

        r = r + 1
        Dim AccSelected, GridRow As Integer
        For AccSelected = 1 To AccGridNumOfItems
            r = r + 1
            GridRow = AccSelected - 1

            str = g.Rows.Item(GridRow).Cells(ColDescr).Value
            sld.SetCellValue(r, CCP, str)
            sld.SetCellStyle(r, CCP, HeaderStyle2)


            str = g.Rows.Item(GridRow).Cells(ColCodMag).Value

            sld.SetCellValue(r, CCSIGLA, str)
            sld.SetCellStyle(r, CCSIGLA, HeaderStyle1)

            str = g.Rows.Item(GridRow).Cells(ColSigla).Value
            sld.SetCellValue(r, CC_CODE, str)
            sld.SetCellStyle(r, CC_CODE, HeaderStyle1)


        Next

        ' Fits the widths of columns 1 to 3.
        sld.AutoFitColumn(CCSIGLA, CCP)

        Dim i As Int16
        i = 0
        ' Tries ACCESSORIES_0.XLSX to ACCESSORIES_9.XLSX in the temp folder and saves to the first
        ' one that is not in use.
        Do
            ProjArchiv = My.Computer.FileSystem.SpecialDirectories.Temp & _
                         "\ACCESSORIES_" & i & ".XLSX"

            If FileInUse(ProjArchiv) = False Then
                sld.SaveAs(ProjArchiv)
                Exit Do
            End If

            ' The check comes before the increment, so ten names are tried; if all are in use the
            ' method returns without saving or opening anything.
            If i = 9 Then
                MsgBox("Cannot open the ouput file:" + Chr(13) + "Please close some of the open " & ProjArchiv & " files")
                Exit Sub
            Else
                i = i + 1
            End If

        Loop While i <= 9

        ' Opens the saved workbook by starting a process on its path.
        Dim prc1 As New Process
        prc1.StartInfo = New ProcessStartInfo(ProjArchiv)
        prc1.Start()

    End Sub

    ''' <summary>
    ''' New sets it to "*" before any sheet is loaded; OPENXML_FillData replaces it with the name of
    ''' the sheet just read.
    ''' </summary>
    Private PREVIOUS_JALRAREL_XLS_SHEET_NAME As String

End Class
