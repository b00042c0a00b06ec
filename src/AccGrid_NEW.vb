' Shows a grid of accessories for the current input's fan and lets the user set a quantity for
' each before the form closes. On load, SetDataGridParms builds the columns and captions, then
' OPENXML_FillData_NEW reads the accessory sheet, filters its rows by model size, pipes, motor
' section and version flags, and adds the rows that pass. Grid rows and the AccessoriesCalcs item
' list share one order: grid row r is item r+1. Checkbox clicks, Space and quantity edits write
' pieces straight into AccessoriesCalcs. FormClosing rebuilds the selection from the Q column, and
' CmdExcel_Click exports the listed rows to a spreadsheet.
Imports VB = Microsoft.VisualBasic

Imports SpreadsheetLight
Friend Class AccGrid_NEW

    ''' <summary>
    ''' Grid column indices; they must match the five columns made in SetDataGridParms, because
    ''' several handlers use the literal indices 0 to 4 instead of these names.
    ''' </summary>
    Const ColSelection As Short = 0 ' c01 --> 1№ column -> Selection
    Const colQ As Short = 1
    Const ColSigla As Short = 2 ' -> ALFA TYPE
    Const ColCodMag As Short = 3 ' ->  Mag Code (old item code)
    Const ColDescr As Short = 4 ' ---

    ''' <summary>
    ''' Re-entrancy guard: non-zero (-1, VB True) while code writes grid cells, so that
    ''' g_CellValueChanged and OnChkBoxClick ignore the events those writes raise; every path that
    ''' sets it must reset it to 0.
    ''' </summary>
    Dim CLICKSTOP As Short ' need this in case of programatic cell value set...

    ''' <summary>
    ''' Grid row of the first listed accessory with pieces above zero; OPENXML_FillData_NEW sets it
    ''' to -1 before filling, and Form1_Load scrolls to this row.
    ''' </summary>
    Dim FirstAccSelected As Short
    Dim Esecuz As Short

    Dim GRow As Short

    Dim tit As String
    Dim msg1, Msg2 As String
    Dim FanType As Short

    Dim PressedKey_AtLoad As Integer

    ''' <summary>
    ''' Sheet contents as rows of cell strings, indexed first by row offset from NEW_ACC_START_ROW
    ''' and then by the A_NEW_ACC column constants.
    ''' </summary>
    Dim Accessory_Strings_From_Sheet As String()()
    Dim XLS_RowPos As Short
    Dim PREVIOUS_NEW_ACC_XLS_SHEET_NAME As String = "*"
    Dim Esec As Short
    ''' <summary>
    ''' Offset added to each accessory record number to get the index used by the AccessoriesCalcs
    ''' piece calls; for example, record 10 is stored at index 8.
    ''' </summary>
    Dim Accessory_SHIFT As Integer = -2

    Private Sub Cmd_NEXT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_NEXT.Click

        ' Passes step code 1 and this form to SetReqNextStep; the Back and CmdInizio handlers do
        ' the same with codes 2 and 3.
        SetReqNextStep(1, Me)

    End Sub

    Private Sub Cmd_BACK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_BACK.Click

        SetReqNextStep(2, Me)

    End Sub

    Private Sub Cmd_EXIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_EXIT.Click

        ' 31111 marks a deliberate exit, so FormClosing asks for confirmation and FormClosed calls
        ' ExitProg.
        Parm.PressedKey = 31111

        Me.Close()

    End Sub

    Private Sub _FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Keep this;  Code finishes before switching off

        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then 'User X or Exit button. WARNING: clicking exzit button causes a message loop
            ' Me.Close() called from code also reports UserClosing, so the PressedKey value is
            ' what tells an exit apart from a Next, Back, Enter or Escape close.
            ExitProg()
        End If

    End Sub

    Private Sub AccGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim I As Short
        Dim V As Short
        Dim ItemPos As Short ' come TotItems
        Dim TotItemSelected As Short

        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then 'User X or Exit button
            ' A Yes answer leaves the sub with e.Cancel unset, so the close proceeds and
            ' _FormClosed runs ExitProg; any other answer reaches the cancel below and keeps the
            ' form open.
            If MsgBox("EXIT?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
            Else
                Exit Sub ' <-- out
            End If
            e.Cancel = True ' <-- Cancel only if NOT Exit button or X
            Exit Sub
        End If

        ' Holds off the cell handlers while this loop reads the grid.
        CLICKSTOP = -1 ' <-- 

        TotItemSelected = 0

        ' Clears the whole selection first, so the quantities in the Q column become the only
        ' source of pieces; accessories the filter left out of the grid end with zero.
        Call AccessoriesCalcs.Initialize_AccSelected()

        ' *****  *** UPDATES ARRAYS "AcsoryPieces()"   (pieces of the selectes accessories) and "AccSelected()" ******
        ' NOTE VERY IMPORTANT THE ACC QUANTITY SELECTED ON THE GUI IS RESET AT EVERY Call of sub LOAD_SELECTION (Main screen)(EVERY STEP Including BACK/NEXT STEPS)
        ' THAT IS IMPORTANT IN ORDER TO HAVE AN UNIQUE SOURCE OF THE QUANTITIES SELECTED
        ' The previous selection disappear if you step back(without pressing ok) because AcsoryPieces() is reset to zero
        For I = 1 To AccessoriesCalcs.AccGridNumOfItems
            ' Grid row I-1 holds item I. Val turns an empty or non-numeric cell into 0, which
            ' stores 0 pieces for that item.
            AcsryRecNum = AccessoriesCalcs.AcsoryRecno(I)
            ItemPos = I - 1

            V = Val(g.Rows(ItemPos).Cells(colQ).Value)

            If V > 0 Then TotItemSelected = TotItemSelected + 1

            Call AccessoriesCalcs.Set_Accessory_Pieces((AcsryRecNum + Accessory_SHIFT), V)

        Next

        ' When accessory selection is the active mode and the close came from Enter (key 4), at
        ' least one row must have a quantity above zero; otherwise the close is cancelled with a
        ' message.
        If AccesoriesSelection AndAlso (Parm.PressedKey = 4) AndAlso (TotItemSelected = 0) Then
            e.Cancel = True ' <-- Exit
            MsgBox("NO ACCESSORY SELECTED")
            CLICKSTOP = 0
            Exit Sub ' <-- out
        End If
        CLICKSTOP = 0
    End Sub

    Private Sub MyForm_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ' Keep this;  Code finishes before switching off
        Me.SetBounds(Screen.GetBounds(Me).X + (Screen.GetBounds(Me).Width / 2) - (Me.Width / 2), Screen.GetBounds(Me).Y + (Screen.GetBounds(Me).Height / 2) - (Me.Height / 2), Me.Width, Me.Height, BoundsSpecified.Location)

    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keep this;  Code finishes before switching off


        PressedKey_AtLoad = Parm.PressedKey


        CLICKSTOP = -1 ' <--

        ' Preset to the exit code so that closing with the window's X is handled as Exit until a
        ' button or key sets another value.
        Parm.PressedKey = 31111

        If Not (User_Internal) Then Cmd_AccGridAll.Visible = False Else Cmd_AccGridAll.Visible = True

        Label1.Font = New System.Drawing.Font(Label1.Font, FontStyle.Bold)
        Label1.Text = ""
        Label1.TextAlign = ContentAlignment.TopLeft

        CmdClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Cmd_EXIT.DialogResult = System.Windows.Forms.DialogResult.None
        ' With no DialogResult on the buttons, a click cannot close the form before its handler
        ' has set the next step.
        Cmd_NEXT.DialogResult = System.Windows.Forms.DialogResult.None ' Mono closes on DialogResult before the Click handler sets the key
        Cmd_BACK.DialogResult = System.Windows.Forms.DialogResult.None

        SetFormIcon(Me)

        FanType = inp(ActualPos).FanType

        Esecuz = inp(ActualPos).Esecuz
        Esec = inp(ActualPos).Esecuz


        ' Order matters: SetDataGridParms clears the rows and loads the status texts msg1 and
        ' Msg2, which the fill and TellTotalItemsSelected then use.
        Call SetDataGridParms()
        Call OPENXML_FillData_NEW()


        Call TellTotalItemsSelected()

        CLICKSTOP = 0 ' <-- 

        ' With no rows added, the previous PressedKey is put back before closing, so FormClosing
        ' does not treat this as an exit and ask for confirmation.
        If AccessoriesCalcs.AccGridNumOfItems <= 0 Then
            MsgBox("ACCESSORY DATA NOT FOUND")
            Call AccessoriesCalcs.Initialize_AccSelected()
            Parm.PressedKey = PressedKey_AtLoad
            Me.Close()
            Exit Sub
        End If

        Dim rw As Integer
        ' Selects row 1 unless the grid has a single row.
        rw = 1
        If g.Rows.Count = 1 Then rw = 0

        g.Rows(rw).Cells(ColSelection).Selected = True

        ' Scrolls only when the first selected row is outside the visible range; for example, with
        ' rows 0 to 14 shown and FirstAccSelected = 20, row 20 becomes the top row.
        If (FirstAccSelected > 0) Then
            Dim i, j As Short
            i = g.FirstDisplayedScrollingRowIndex
            j = i + g.DisplayedRowCount(False) - 1
            If (FirstAccSelected < i Or FirstAccSelected > j) Then
                g.FirstDisplayedScrollingRowIndex = FirstAccSelected
            End If

        Else
            ' A value of -1, meaning nothing selected, falls back to row 0 so the selection below
            ' has a valid row.
            FirstAccSelected = 0
        End If

        g.Rows(FirstAccSelected).Cells(ColSelection).Selected = True


    End Sub

    ''' <summary>
    ''' Counts selected accessories over all AcsryNumOfRec records, not only the listed rows, and
    ''' shows msg1 followed by the count or Msg2 when none; Str puts a leading space before a
    ''' positive count.
    ''' </summary>
    Private Sub TellTotalItemsSelected()
        Dim I, TotItemSelected As Short
        Dim msg As String
        TotItemSelected = 0
        For I = 1 To AcsryNumOfRec
            If AccessoriesCalcs.IsAccSelected(I) Then TotItemSelected = TotItemSelected + 1
        Next
        If TotItemSelected > 0 Then
            msg = msg1 & Str(TotItemSelected)
        Else
            msg = Msg2
        End If
        ToolStripStatusLabel1.Text = msg
    End Sub


    Private Sub SetDataGridParms()
        Dim ColSum As Integer, ColIdx As Short, ColWidth As Integer, FrameLinea As String
        Dim formarr() As String

        ' Setting RowCount to 0 empties the grid, so after this rows added during the fill get
        ' indices 0, 1, 2, … in item order.
        g.RowCount = 0 ' g.rows.Count = 0 da errore

        g.ColumnCount = 5

        g.RowsDefaultCellStyle.Font = New Font(g.RowsDefaultCellStyle.Font, FontStyle.Bold)

        g.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        g.ColumnHeadersDefaultCellStyle.Font = New Font(g.Font, FontStyle.Bold)
        g.EditMode = DataGridViewEditMode.EditOnEnter
        g.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        g.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
        g.CellBorderStyle = DataGridViewCellBorderStyle.Single
        g.GridColor = Color.Black
        g.RowHeadersVisible = False
        g.SelectionMode = DataGridViewSelectionMode.CellSelect
        g.MultiSelect = False
        With g.RowsDefaultCellStyle
            .WrapMode = DataGridViewTriState.True
            .BackColor = Color.White
        End With

        g.Columns(ColSelection).Width = 20
        g.Columns(colQ).Width = 30
        g.Columns(ColSigla).Width = 120
        g.Columns(ColCodMag).Width = 90
        g.Columns(ColDescr).Width = 550

        ' Scales the fixed widths to the grid's client width in proportion. The widths sum to 810,
        ' so a client width of 1215 scales each by 1.5, giving 30, 45, 180, 135 and 825.
        ColSum = 0
        For ColIdx = 0 To g.ColumnCount - 1
            ColSum = ColSum + g.Columns(ColIdx).Width
        Next ColIdx
        ColWidth = g.ClientRectangle.Width
        For ColIdx = 0 To g.ColumnCount - 1
            With g
                .Columns(ColIdx).Width = .Columns(ColIdx).Width * ColWidth / ColSum
            End With
        Next ColIdx

        ' After FrameParm(19), the FramLin calls below fill, in this order, the group box title,
        ' the header string and the two status messages.
        Call FrameParm(19)

        FrameLinea = FramLin()
        GroupBox1.Text = FrameLinea & "  --  " & ModelName()


        ' The header string is "-" joined by "@" to a FramLin text, so formarr(0) is "-" and the
        ' next three parts must come from that text.
        tit = "-@" & FramLin()
        msg1 = FramLin()

        Msg2 = FramLin()

        formarr = Split(tit, "@")

        g.Columns(ColSelection).HeaderText = formarr(0)

        g.Columns(colQ).HeaderText = formarr(1)

        g.Columns(ColSigla).HeaderText = formarr(2)
        g.Columns(ColDescr).HeaderText = formarr(3)
        g.Columns(ColCodMag).HeaderText = "Code N."
        ' For one particular user name the stock code column is hidden.
        If IsUser("JALRAREL MELREMEX") Then g.Columns(ColCodMag).Visible = False
        g.Columns(ColDescr).ReadOnly = True
        'FRAMLIN NOT USED BUT THAT WAY THE NUMBERS ARE LOADED


        For ColIdx = 0 To g.ColumnCount - 1
            ' Sorting is turned off because grid row r must stay matched to item r+1 in
            ' AccessoriesCalcs.
            g.Columns(ColIdx).SortMode = DataGridViewColumnSortMode.NotSortable ' <-
        Next

    End Sub

    Private Sub SelAcsory2009_KeyDown(ByVal sender As Object, ByVal EventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim KeyCode As Short = EventArgs.KeyCode
        ' KeyData divided by &H10000 gives the modifier bits.
        Dim Shift As Short = EventArgs.KeyData \ &H10000

        Select Case KeyCode
            Case Keys.Enter
                ' Enter closes with key 4 and Escape with key 10; FormClosing then stores the
                ' selection from the Q column.
                EventArgs.SuppressKeyPress = True
                Parm.PressedKey = 4
                Me.Close()
            Case Keys.Escape
                EventArgs.SuppressKeyPress = True
                Parm.PressedKey = 10
                Me.Close()

            Case Keys.Space
                ' Space toggles only when the current cell is in the selection column.
                If g.CurrentCell.ColumnIndex <> 0 Then Exit Sub
                Dim RowIndex As Integer = g.CurrentCell.RowIndex
                Call OnChkBoxClick(RowIndex)


        End Select
    End Sub

    Private Sub CmdInizio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInizio.Click

        SetReqNextStep(3, Me)

    End Sub
    Private Sub CmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClearAll.Click


        Dim I As Short
        Dim V As Short
        Dim ItemPos As Short


        ' Anything other than OK leaves the selection untouched.
        If MsgBox("Cancel the selection of accesories?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Ok Then Exit Sub


        CLICKSTOP = -1 ' <--

        For I = 1 To AccessoriesCalcs.AccGridNumOfItems
            AcsryRecNum = AccessoriesCalcs.AcsoryRecno(I)
            ItemPos = I - 1

            ' Every quantity cell is zeroed under the guard so g_CellValueChanged does not react;
            ' the stored pieces and checkbox image are changed only for rows currently selected.
            g.Rows(ItemPos).Cells(colQ).Value = 0

            If AccessoriesCalcs.IsAccSelected(AcsryRecNum + Accessory_SHIFT) Then

                Call AccessoriesCalcs.Set_Accessory_Pieces(AcsryRecNum + Accessory_SHIFT, 0)

                g.Rows(ItemPos).Cells(ColSelection).Value = LblUnchecked.Image


            End If

        Next

        Call TellTotalItemsSelected()
        CLICKSTOP = 0 ' <--

    End Sub


    Private Sub g_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles g.CellClick

        ' Selection column clicks are handled here instead of through CellContentClick.
        If e.ColumnIndex = 0 Then
            Call OnChkBoxClick(e.RowIndex)
        End If

    End Sub

    Private Sub g_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles g.CellValueChanged
        Dim Rw As Integer
        Dim I As Integer
        Dim ItemPos As Integer

        ' Only edits to the Q column are handled; the guard makes writes from code, including the
        ' reset to 0 below, return at once.
        If e.ColumnIndex = 1 Then 'Q
            If CLICKSTOP Then Exit Sub

            CLICKSTOP = -1 ' <--

            ' A value that cannot become an Integer jumps to GestError, which still clears the
            ' guard, so a bad entry leaves the stored pieces unchanged.
            On Error GoTo GestError

            Rw = e.RowIndex
            ' AcsoryRecno is 1-based, so grid row Rw maps to item Rw+1.
            ItemPos = 1 + Rw
            I = g.Rows(Rw).Cells(1).Value

            ' Zero or negative stores 0 pieces and clears the checkbox; a negative entry is also
            ' written back as "0".
            If I <= 0 Then

                Call AccessoriesCalcs.Set_Accessory_Pieces(AcsoryRecno(ItemPos) + Accessory_SHIFT, 0)

                If (I < 0) Then g.Rows(Rw).Cells(1).Value = Str(0)
                g.Rows(Rw).Cells(0).Value = LblUnchecked.Image


            Else

                ' A positive quantity is stored as typed and the row is shown as checked.
                Call AccessoriesCalcs.Set_Accessory_Pieces(AcsoryRecno(ItemPos) + Accessory_SHIFT, I)

                g.Rows(Rw).Cells(0).Value = LblChecked.Image
            End If

            Call TellTotalItemsSelected()

GestError:

            CLICKSTOP = 0 ' <--

        End If

    End Sub

    Private Sub g_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles g.CellContentClick

        ' ********************* toghle does not work... WE sub the click event by suppressing MOUSE DOWN

    End Sub

    ''' <summary>
    ''' Toggles one row. If the item has pieces it is cleared to 0; otherwise it gets the current
    ''' input's NumUnit() pieces. For example, row 3 maps to AcsoryRecno(4), and with NumUnit() = 2
    ''' the Q cell becomes 2 and the image becomes checked.
    ''' </summary>
    Private Sub OnChkBoxClick(ByVal RowIndex As Integer)
        Dim V As Integer
        Dim I As Integer
        Dim PhisicalItemPos As Integer

        ' Skips clicks that happen while code is updating the grid, such as those during load.
        If CLICKSTOP Then Exit Sub

        CLICKSTOP = -1 ' <--

        On Error GoTo GestError

        PhisicalItemPos = 1 + RowIndex

        V = AccessoriesCalcs.Give_Acc_Pieces(AcsoryRecno(PhisicalItemPos) + Accessory_SHIFT)

        If V > 0 Then
            Call AccessoriesCalcs.Set_Accessory_Pieces(AcsoryRecno(PhisicalItemPos) + Accessory_SHIFT, 0)
            g.Rows(RowIndex).Cells(1).Value = Str(0)
            g.Rows(RowIndex).Cells(0).Value = LblUnchecked.Image
        Else
            I = inp(ActualPos).NumUnit()
            Call AccessoriesCalcs.Set_Accessory_Pieces(AcsoryRecno(PhisicalItemPos) + Accessory_SHIFT, I)
            g.Rows(RowIndex).Cells(1).Value = Str(I)
            g.Rows(RowIndex).Cells(0).Value = LblChecked.Image
        End If

        Call TellTotalItemsSelected()

GestError:

        CLICKSTOP = 0 ' <--

    End Sub


    Private Sub Cmd_AccGridAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_AccGridAll.Click

        ' Shows a wait cursor while the AccGrgAll dialog is open modally.
        Me.Cursor = Cursors.WaitCursor
        AccGrgAll.ShowDialog()
        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Builds the group box caption: model name, an empty extension field and a version name, then
    ''' " [2T]" for one coil and " [4T]" otherwise. The version name comes from a different lookup
    ''' for each product family; some branches leave it empty. The global CoilType is also set from
    ''' the current input.
    ''' </summary>
    Private Function ModelName() As Object
        Dim S As Object
        Dim ModeL As String
        Dim ExP As String
        Dim EseczName As String

        CoilType = inp(ActualPos).CoilType

        ModeL = SelectedModelName

        ExP = ""

        ' In accessory selection mode the model name comes from the FC entry of this fan type
        ' instead of SelectedModelName.
        If AccesoriesSelection Then ExP = "": ModeL = FC(FanType).Model

        EseczName = ""
        If IsUser("FAIR") And IS_SK() Then
            EseczName = SkDescrOfVERSIONS(Esecuz)
        ElseIf IsUser("FAIR") And IS_SKECM() Then
            EseczName = Sk_ECM_DescrOfVERSIONS(Esecuz)
        ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            EseczName = GET_SK_VERSION_NAME(mdIdx)
        ElseIf IS_CRR_ECM() Then
        ElseIf IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Or IS_CRR_ECM() Then
            EseczName = SelectedEsecuzName
        ElseIf IS_CCN() Or IS_CCN_ECM() Then
        ElseIf IS_MTL() Or IS_MTL_ECM() Then
            EseczName = SelectedEsecuzName
        ElseIf IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
        Else
            EseczName = ExecNam(Esecuz)
        End If

        If inp(ActualPos).NumOfCoils = 1 Then
            EseczName = EseczName & " [2T]"
        Else
            EseczName = EseczName & " [4T]"
        End If

        S = ModeL & " " & ExP & " " & EseczName

        Return S

    End Function

    Sub New()
        ' Set before InitializeComponent so that grid events raised while the controls are built
        ' are ignored; Form1_Load clears it once the grid is filled.
        CLICKSTOP = True
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads every row of the accessory sheet and adds to the grid and to the AccessoriesCalcs item
    ''' list only the rows that pass the filters for the current input. Comment rows are skipped.
    ''' Rejected accessories get their pieces reset to 0. Accepted ones show their stored pieces and
    ''' mark FirstAccSelected. Any exception sets error code 53 and shows its text.
    ''' </summary>
    Friend Sub OPENXML_FillData_NEW()
        Dim mag_cod_line As String
        Dim sigla_type_line As String
        Dim descr_line As String
        Dim tmp_price As String

        Dim tmp_Size1 As Short
        Dim tmp_Size2 As Short

        Dim tmp_Esecuz_Code As String

        Dim tmp_acc_num As Integer

        Dim Q_tmp As Short
        Dim TOTAL_PRICE_LINE_FOR_NOW As Boolean

        Dim TROVATO_ACCESSORIO_SELEZIONATO As Boolean

        Dim ITEM_POS As Short
        Dim VV As Integer
        Dim Rwx As Short
        Dim ROW_IDX_OF_FIRST_SELECTED_ACC As Short

        Dim TempVal As Integer

        Dim TotAccNumber As Integer

        Dim ADD_THIS_ACC As Boolean

        Dim SECT_STRING As String
        Dim VERS_IDX As Integer
        Dim PIPE_IDX As Integer
        Dim PIPE_STRING As String
        Dim PIPE_E As Integer

        Dim ALWAYS_MOTOR_VERSIONS_NOT_ALLOWED As Boolean
        Dim ECM_MOTOR_VERSIONS_NOT_ALLOWED As Boolean

        Dim MySize As Integer
        Dim mdSearchSz As Short

        Dim ROW_check_string As String ' EX FOR ACC_NUM !!!

        FirstAccSelected = -1

        ' mdSearchSz is the model size compared with each row's size range; one family maps mdIdx
        ' through ModelSizes_CRSL_ECM, and SK or SKECM size 0 is treated as 1.
        mdSearchSz = mdIdx ' <-

        Try

            If IS_CRSL_ECM() Then
                mdSearchSz = ModelSizes_CRSL_ECM(mdIdx)
            Else
                mdSearchSz = mdIdx
            End If

            FanType = inp(ActualPos).FanType


            If (IS_SK() Or IS_SKECM()) AndAlso mdSearchSz = 0 Then mdSearchSz = 1

            AccessoriesCalcs.AccGridNumOfItems = 0



            Esecuz = inp(ActualPos).Esecuz
            Esec = inp(ActualPos).Esecuz

            ' Sets up the sheet name, the row range and the optional column designators tested
            ' below, then loads the sheet into a table of strings.
            Call NEW_ACC_XLSX_ACC_SHEET_PARMS()
            Accessory_Strings_From_Sheet = NEW_ACC_CreateTable(NEW_ACC_XLS_SHEET_NAME)

            mag_cod_line = ""
            tmp_price = ""
            sigla_type_line = ""
            tmp_acc_num = 0
            tmp_Esecuz_Code = ""

            Q_tmp = 0 ' <-

            TROVATO_ACCESSORIO_SELEZIONATO = False

            Dim ix As Integer
            ' The loop runs from 0 to this value inclusive, so END_ROW - START_ROW + 1 sheet rows
            ' are read.
            TotAccNumber = NEW_ACC_END_ROW - NEW_ACC_START_ROW

            Dim list_of_acc_codes As New List(Of Integer)

            ' For SK and SKECM with one user, comment rows are found by the price column and rows
            ' are enabled by a lookup table keyed by the accessory number's position in a fixed
            ' code list. All other cases use the filters in the Else branch.
            If (IS_SK() Or IS_SKECM()) And IsUser("FAIR") Then
                ROW_check_string = "COMMENT LINE"
                mdSearchSz = mdIdx

                list_of_acc_codes = FAIR_SK_ACCESSORY_CODES.ToList()
            Else
                ROW_check_string = "COMMENT"
            End If

            For ix = 0 To TotAccNumber
                TOTAL_PRICE_LINE_FOR_NOW = False
                If (IS_SK() Or IS_SKECM()) And IsUser("FAIR") Then
                    ADD_THIS_ACC = True
                    ' Comment rows set TOTAL_PRICE_LINE_FOR_NOW, which skips both adding the row
                    ' and resetting its pieces.
                    If Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_Price)) = ROW_check_string Then
                        ADD_THIS_ACC = False
                        TOTAL_PRICE_LINE_FOR_NOW = True
                        GoTo SKIP__SECTION_filling_accessory_list_1 ' ======================== CELL CODE stop ===========================
                    End If

                    mag_cod_line = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_MAG_CODE_SAB))
                    sigla_type_line = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_ALFA_SIGLA_SAB))
                    descr_line = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_DESCR))
                    tmp_price = CStr(Val(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_Price)))
                    tmp_acc_num = Val(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_ACC_NUM))
                    AcsryRecNum = tmp_acc_num
                    ' IndexOf gives -1 when the accessory number is not in the code list; that
                    ' index is passed to the table lookup as it is.
                    TempVal = list_of_acc_codes.IndexOf(tmp_acc_num)
                    SECT_STRING = IIf(IS_SK(), 0, 1) ' <- MASTER --> "0"
                    VERS_IDX = inp(ActualPos).Esecuz - 1
                    PIPE_IDX = 1 - inp(ActualPos).SK_Version_ELVIRA

                    CoilType = inp(ActualPos).CoilType


                    PIPE_E = FAIR_SK_PIPE_E()

                    ' The lookup is keyed by pipe count, model index, coil type, SK or SKECM
                    ' section, version, pipe index and code position; a result below 1 leaves the
                    ' accessory out.
                    If FAIR_SK_ACCESSORIES_USE_TABLE(PIPE_E, mdIdx, CoilType - 1, SECT_STRING, VERS_IDX, PIPE_IDX, TempVal) < 1 Then
                        ADD_THIS_ACC = False
                    End If

                Else

                    ADD_THIS_ACC = True

                    ' When the sheet has a motor column, that column holds "COMMENT" on comment
                    ' rows.
                    If NEW_ACC_Col_MOTOR <> "" Then
                        SECT_STRING = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_MOTOR))
                        If SECT_STRING = ROW_check_string Then
                            ADD_THIS_ACC = False
                            TOTAL_PRICE_LINE_FOR_NOW = True
                            GoTo SKIP__SECTION_filling_accessory_list_1 ' ======================== CELL CODE stop ===========================

                        End If
                    End If

                    mag_cod_line = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_MAG_CODE_SAB))
                    sigla_type_line = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_ALFA_SIGLA_SAB))

                    ' For one user with CRSL models, up to two further description columns are
                    ' appended, separated by commas, when they are not empty.
                    If IsUser("SYROTOR") And (IS_CRSL() Or IS_CRSL_ECM()) Then
                        Dim l_1 As String
                        Dim l_2 As String
                        descr_line = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_DESCR))
                        l_1 = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_DESCR + 1))
                        l_2 = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_DESCR + 2))
                        If l_1 <> "" Then descr_line = descr_line & ", " & l_1
                        If l_2 <> "" Then descr_line = descr_line & ", " & l_2
                    Else
                        descr_line = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_DESCR))
                    End If

                    tmp_price = CStr(Val(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_Price)))
                    tmp_acc_num = Val(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_ACC_NUM))


                    tmp_Esecuz_Code = Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_VERSION)
                    AcsryRecNum = tmp_acc_num

                    ' For one user, rows with a price of zero or less are left out.
                    If IsUser("JALRAREL") AndAlso tmp_price <= 0 Then
                        ADD_THIS_ACC = False
                    Else
                        If NEW_ACC_Col_MOTOR <> "" Then
                            SECT_STRING = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_MOTOR))
                        End If
                        If NEW_ACC_Col_PIPE <> "" Then
                            PIPE_STRING = Trim(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_PIPE))
                            ' "2p" rows fit only one-coil units and "4p" rows only two-coil units;
                            ' other pipe values are not filtered.
                            If (PIPE_STRING = "2p") And ((inp(ActualPos).NumOfCoils <> 1)) Then
                                ADD_THIS_ACC = False
                                GoTo SKIP__SECTION_filling_accessory_list_1
                            End If
                            If (PIPE_STRING = "4p") And ((inp(ActualPos).NumOfCoils <> 2)) Then
                                ADD_THIS_ACC = False
                                GoTo SKIP__SECTION_filling_accessory_list_1
                            End If
                        End If

                        ' Without a size column every size fits. A row's upper size of 0 means a
                        ' single size, so Size1 = 3 and Size2 = 0 accept only mdSearchSz = 3, and
                        ' size 4 is rejected.
                        If NEW_ACC_Col_SIZE1 = "" Then
                            tmp_Size1 = 0
                            tmp_Size2 = 0
                        Else
                            tmp_Size1 = CInt(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_SIZE1))
                            tmp_Size2 = CInt(Accessory_Strings_From_Sheet(ix)(A_NEW_ACC._Col_SIZE2))
                        End If
                        If tmp_Size2 = 0 Then tmp_Size2 = tmp_Size1
                        ' A Size1 of 0 turns the range test off for that row.
                        If (tmp_Size1) AndAlso (mdSearchSz >= 0) Then
                            If mdSearchSz < tmp_Size1 Then
                                ADD_THIS_ACC = False
                                GoTo SKIP__SECTION_filling_accessory_list_1
                            End If
                            If mdSearchSz > tmp_Size2 Then
                                ADD_THIS_ACC = False
                                GoTo SKIP__SECTION_filling_accessory_list_1
                            End If
                        End If


                        ' In the CRSL families, rows marked "S" in the motor column fit only the
                        ' non-ECM models and rows marked "E" only the ECM ones.
                        If IS_CRSL() Or IS_CRSL_ECM() Then
                            If (SECT_STRING = "S") And (IS_CRSL() = False) Then
                                ADD_THIS_ACC = False
                                GoTo SKIP__SECTION_filling_accessory_list_1
                            End If
                            If (SECT_STRING = "E") And (IS_CRSL_ECM() = False) Then
                                ADD_THIS_ACC = False
                                GoTo SKIP__SECTION_filling_accessory_list_1
                            End If

                        ElseIf IS_SKJECM() Then
                            ' "SK-100-101-DX" NOT ALLOWED?          "MB #3-4-DX"
                            ALWAYS_MOTOR_VERSIONS_NOT_ALLOWED = (inp(ActualPos).SK_Version_MB > 0)
                            ' For SKJECM, version codes with "NoElecRes-" are left out when the
                            ' input has an electric resistance option, and codes with "IR0-" or
                            ' "IR-" when it has an MB option.
                            ECM_MOTOR_VERSIONS_NOT_ALLOWED = (inp(ActualPos).SK_Version_Eectric_Res > 0)
                            ' A row without a version code passes straight to the price check
                            ' below.
                            If (tmp_Esecuz_Code) = Nothing Then GoTo SKIP__SECTION_filling_accessory_list
                            If tmp_Esecuz_Code.Contains("NoElecRes-") Then
                                If ECM_MOTOR_VERSIONS_NOT_ALLOWED Then
                                    ADD_THIS_ACC = False
                                    GoTo SKIP__SECTION_filling_accessory_list_1
                                End If
                            End If
                            If tmp_Esecuz_Code.Contains("IR0-") Then
                                If ALWAYS_MOTOR_VERSIONS_NOT_ALLOWED Then
                                    ADD_THIS_ACC = False
                                    GoTo SKIP__SECTION_filling_accessory_list_1
                                End If
                            End If
                            If tmp_Esecuz_Code.Contains("IR-") Then
                                If ALWAYS_MOTOR_VERSIONS_NOT_ALLOWED Then
                                    ADD_THIS_ACC = False
                                    GoTo SKIP__SECTION_filling_accessory_list_1
                                End If
                            End If

                        ElseIf IS_CFF_ECM() Then

                            ' For CFF_ECM the version value is a set of bit flags, and each group
                            ' must find its matching tag in the row's version code. For example,
                            ' with the three-way valve bit set, the code must contain "3V"; with
                            ' no valve bit, it must contain "NV".
                            MySize = Esec

                            If (MySize And CFF_CodeOf(CFF_indexof_IV)) <> 0 Then
                                If tmp_Esecuz_Code.Contains("IV") = False Then
                                    ADD_THIS_ACC = False
                                    GoTo SKIP__SECTION_filling_accessory_list_1
                                End If
                            Else
                                If (MySize And CFF_CodeOf(CFF_indexof_MV)) <> 0 Then
                                    If tmp_Esecuz_Code.Contains("MV") = False Then
                                        ADD_THIS_ACC = False
                                        GoTo SKIP__SECTION_filling_accessory_list_1
                                    End If
                                End If
                            End If

                            If (MySize And CFF_CodeOf(CFF_indexof_ThreeWayValve)) <> 0 Then
                                If tmp_Esecuz_Code.Contains("3V") = False Then
                                    ADD_THIS_ACC = False
                                    GoTo SKIP__SECTION_filling_accessory_list_1
                                End If

                            ElseIf (MySize And CFF_CodeOf(CFF_indexof_TwoWayValve)) <> 0 Then
                                If tmp_Esecuz_Code.Contains("2V") = False Then
                                    ADD_THIS_ACC = False
                                    GoTo SKIP__SECTION_filling_accessory_list_1
                                End If
                            Else
                                If tmp_Esecuz_Code.Contains("NV") = False Then
                                    ADD_THIS_ACC = False
                                    GoTo SKIP__SECTION_filling_accessory_list_1
                                End If
                            End If

                            ' Command group: the touch flag needs "CBT", the eco flag needs "CBE",
                            ' and with neither flag the code must contain "NC".
                            If (MySize And CFF_CodeOf(CFF_indexof_Command_TOUCH)) <> 0 Then
                                If tmp_Esecuz_Code.Contains("CBT") = False Then
                                    ADD_THIS_ACC = False
                                    GoTo SKIP__SECTION_filling_accessory_list_1
                                End If
                            Else
                                If (MySize And CFF_CodeOf(CFF_indexof_Command_ECO)) <> 0 Then
                                    If tmp_Esecuz_Code.Contains("CBE") = False Then
                                        ADD_THIS_ACC = False
                                        GoTo SKIP__SECTION_filling_accessory_list_1
                                    End If
                                Else
                                    If tmp_Esecuz_Code.Contains("NC") = False Then
                                        ADD_THIS_ACC = False
                                        GoTo SKIP__SECTION_filling_accessory_list_1
                                    End If
                                End If
                            End If

                        End If
SKIP__SECTION_filling_accessory_list:

                        ' For one user the price comes from SorteList_PRICES by stock code; a code
                        ' that is empty, "-", absent from the list or priced at zero leaves the
                        ' row out.
                        If IsUser("GARREREL") Then

                            Select Case mag_cod_line

                                Case "", "-"
                                    ADD_THIS_ACC = False
                                Case Else
                                    tmp_price = ""
                                    If SorteList_PRICES.ContainsKey(mag_cod_line) Then tmp_price = SorteList_PRICES.Item(mag_cod_line)

                                    If Val(tmp_price) = 0 Then ADD_THIS_ACC = False
                            End Select

                        End If

                    End If

                End If


SKIP__SECTION_filling_accessory_list_1:
                If TOTAL_PRICE_LINE_FOR_NOW = False Then
                    If ADD_THIS_ACC Then

                        ' An accepted row is appended at the next 1-based item index, with its
                        ' record number and type code, and gets a new grid row at that index minus
                        ' one.
                        AccessoriesCalcs.Why_Not_Included(AcsryRecNum) = "OK"

                        AccessoriesCalcs.AccGridNumOfItems = AccessoriesCalcs.AccGridNumOfItems + 1
                        AccessoriesCalcs.AcsoryRecno(AccessoriesCalcs.AccGridNumOfItems) = AcsryRecNum
                        AccessoriesCalcs.AcsorySIGLA(AccessoriesCalcs.AccGridNumOfItems) = sigla_type_line


                        Rwx = g.Rows.Add
                        If ROW_IDX_OF_FIRST_SELECTED_ACC = AcsryRecNum Then VV = Rwx

                        ITEM_POS = AccessoriesCalcs.AccGridNumOfItems - 1
                        ' Grid quantities come from the pieces already stored, so choices made on
                        ' an earlier visit reappear; negative values are shown as 0.
                        Q_tmp = AccessoriesCalcs.Give_Acc_Pieces(AcsryRecNum + Accessory_SHIFT)
                        Dim qtemp As Integer
                        If Q_tmp > 0 Then
                            qtemp = Q_tmp
                        Else
                            qtemp = 0
                        End If
                        g.Rows(Rwx).Cells(1).Value = qtemp
                        g.Rows(Rwx).Cells(2).Value = sigla_type_line
                        g.Rows(Rwx).Cells(4).Value = descr_line
                        g.Rows(Rwx).Cells(3).Value = mag_cod_line

                        If Q_tmp > 0 Then
                            If FirstAccSelected < 0 Then FirstAccSelected = Rwx
                            g.Rows(Rwx).Cells(0).Value = LblChecked.Image
                        Else
                            g.Rows(Rwx).Cells(ColSelection).Value = LblUnchecked.Image
                        End If

                    Else
                        ' An excluded accessory loses any pieces it had, so options that no longer
                        ' fit the unit drop out of the selection.
                        Call AccessoriesCalcs.Set_Accessory_Pieces(AcsryRecNum + Accessory_SHIFT, 0) ' <-

                    End If
                End If
            Next

            If (IS_SK() Or IS_SKECM() Or IS_SKJECM()) AndAlso (AccesoriesSelection = False AndAlso TROVATO_ACCESSORIO_SELEZIONATO = False AndAlso ROW_IDX_OF_FIRST_SELECTED_ACC > 0) Then
                ' Non dovrbbe esistere questoc aso:  per SK quando non c'e' selezione ma c'e' un Acc . preselezionato.
                ' capita qj VA -> OK  mentre SK c'e'la "varn.obligatory" -> si cancella la misura c c'e'l'acc. -> resta con sola varn. selezionata -> 
                ' esce senza accessory selected -> qui ripristino (anche nel caso non voglia spendere dosLo)


                Dim MM As Integer

                MM = inp(ActualPos).NumUnit()
                Call AccessoriesCalcs.Set_Accessory_Pieces(ROW_IDX_OF_FIRST_SELECTED_ACC, MM)

                If FirstAccSelected < 0 Then FirstAccSelected = VV
                g.Rows(VV).Cells(1).Value = MM
                g.Rows(VV).Cells(0).Value = LblChecked.Image
            End If
        Catch ex As Exception
            ' Any failure while reading or filtering sets error code 53 and shows the exception
            ' text through DoMsgBox.
            FANCOIL_SELECTION_ERROR_CODE = 53
            Call DoMsgBox(ex.ToString, 30000)
        End Try


    End Sub


    ''' <summary>
    ''' Exports the listed rows: the program version and the group box caption in rows 3 and 4 of
    ''' column 3, then one line per item from row 6, with the stock code in column 1, the type code
    ''' in column 2 and the description in column 3.
    ''' </summary>
    Private Sub CmdExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExcel.Click

        Dim xlsx As New SLDocument
        Dim stylefirstcol As SLStyle
        Dim styleack As SLStyle

        stylefirstcol = xlsx.CreateStyle()
        stylefirstcol.SetFont("Calibri", 12)
        stylefirstcol.Font.Bold = True
        stylefirstcol.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
        stylefirstcol.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Center)
        stylefirstcol.SetWrapText(True)
        styleack = xlsx.CreateStyle()
        styleack.SetFont("Calibri", 12)
        styleack.Font.Bold = True
        styleack.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
        styleack.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
        styleack.SetWrapText(True)

        Dim row_index As Integer = 2
        row_index = row_index + 1
        Dim col_index As Integer = 3
        Dim cel As Integer = 1
        Dim cel2 As Integer = 2
        Dim valore_cel As String

        valore_cel = "PROGRAM VERSION:   " & PROGRAM_VERSION_TO_PRINTER
        xlsx.SetCellValue(row_index, col_index, valore_cel)
        xlsx.SetCellStyle(row_index, col_index, styleack)

        row_index = row_index + 1
        valore_cel = Me.GroupBox1.Text
        xlsx.SetCellValue(row_index, col_index, valore_cel)
        xlsx.SetCellStyle(row_index, col_index, styleack)

        row_index = row_index + 1


        ' row_index is 5 here, so item 1 is written to sheet row 6.
        For row As Integer = 1 To AccessoriesCalcs.AccGridNumOfItems
            row_index = row_index + 1

            Dim kk As Integer = row - 1

            valore_cel = Me.g.Rows(kk).Cells(4).Value
            xlsx.SetCellValue(row_index, col_index, valore_cel)
            xlsx.SetCellStyle(row_index, col_index, styleack)

            valore_cel = Me.g.Rows(kk).Cells(3).Value
            xlsx.SetCellValue(row_index, cel, valore_cel)
            xlsx.SetCellStyle(row_index, cel, stylefirstcol)

            valore_cel = Me.g.Rows(kk).Cells(2).Value
            xlsx.SetCellValue(row_index, cel2, valore_cel)
            xlsx.SetCellStyle(row_index, cel2, stylefirstcol)


        Next

        ' Fits the widths of columns 1 through 3 to their content.
        xlsx.AutoFitColumn(cel, col_index)

        Dim k As Short


        ' Tries ACCESSORIES_0.XLSX through ACCESSORIES_9.XLSX in the temp folder and saves to the
        ' first one not in use; if all ten are in use, it shows a message and stops without
        ' opening a file.
        For k = 0 To 9 'provo disperatamente a salvar i files excel in up to ten different files
            ProjArchiv = My.Computer.FileSystem.SpecialDirectories.Temp & "\ACCESSORIES_" & CStr(k) & ".XLSX"
            If Not FileInUse(ProjArchiv) Then
                xlsx.SaveAs(ProjArchiv)
                Exit For
            Else
                If k = 9 Then
                    MsgBox("Cannot open the ouput file:" & vbCr & "Please close some of the open " & ProjArchiv & " files")
                    Exit Sub
                End If

            End If
        Next


        XLSX_SHOW_FILE()

    End Sub

End Class
