' Shows the accessories that fit the unit at inp(ActualPos) in grid g and lets the user set how
' many pieces of each are wanted. On load, MELREMEX_SetDataGridParms builds the columns and texts,
' then OPENXML_FillData reads the accessory table and filters each row against the unit's size,
' options, motor, pipes and connection side. Each kept row is appended to the grid, and its record
' number goes into AcsoryRecno, so grid row r maps to AcsoryRecno(r + 1). Check clicks, the Space
' key and quantity edits all store pieces through Set_Accessory_Pieces, with CLICKSTOP keeping
' programmatic cell writes from re-entering those handlers. Parm.PressedKey decides on closing
' whether the quantities are written back or the program is ended, and the list can also be
' exported to a spreadsheet.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports SpreadsheetLight

Friend Class AccGrid_MELREMEX

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "===================== Fields"

    ''' <summary>
    ''' Grid index of the first listed accessory that already holds pieces. OPENXML_FillData starts
    ''' it at -1 for none found, and Load scrolls to it and selects its check cell.
    ''' </summary>
    Private FirstAccSelected As Short

    ''' <summary>
    ''' Execution code of the current unit, copied from inp(ActualPos). It is tested bitwise against
    ''' the CVP_CodeOf and CFF_CodeOf masks and used as an index into Exec and ExecNam.
    ''' </summary>
    Private Esecuz As Short
    ''' <summary>
    ''' Column positions in grid g. Columns 3 and 4 (code and price) are hidden and column 5 is
    ''' read-only; some code below uses the bare numbers 2 to 5 for these same columns.
    ''' </summary>
    Const ColSelection As Short = 0
    Const colQ As Short = 1
    Const colSigla As Short = 2
    Const ColCodMag As Short = 3
    Const ColPrice As Short = 4
    Const ColDescr As Short = 5

    ''' <summary>
    ''' Reentrancy flag, where 0 lets the cell handlers act and -1 makes them return at once. It
    ''' starts at -1 so that the cell values written while rows are filled during Load do not reach
    ''' Set_Accessory_Pieces.
    ''' </summary>
    Private CLICKSTOP As Short = -1

    Private GRow As Short

    ''' <summary>
    ''' texts for title, columns headers, errors and messages
    ''' </summary>
    ''' <remarks></remarks>
    Private tit As String
    ''' <summary>
    ''' Status-bar texts: msg1 is put before the count of selected accessories and Msg2 is shown
    ''' when that count is zero. Both are loaded in MELREMEX_SetDataGridParms.
    ''' </summary>
    Private msg1 As String
    Private Msg2 As String

    ''' <summary>
    ''' Used as the index into FC when ModelName builds the title in accessory-selection mode.
    ''' </summary>
    Private FanType As Short
    ''' <summary>
    ''' Holds the caller's key code so it can be put back when the form closes itself for lack of
    ''' data.
    ''' </summary>
    Private PressedKey_AtLoad As Integer

#End Region

#Region "===================== Methods"

    ''' <summary>
    ''' Next, Back and Start (CmdInizio) hand the codes 1, 2 and 3 to SetReqNextStep together with
    ''' this form.
    ''' </summary>
    Private Sub Cmd_NEXT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_NEXT.Click
        SetReqNextStep(1, Me)
    End Sub
    Private Sub Cmd_BACK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_BACK.Click
        SetReqNextStep(2, Me)
    End Sub
    Private Sub Cmd_EXIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_EXIT.Click
        ' Marks the close as an exit request before Close, so FormClosing asks for confirmation
        ' and FormClosed calls ExitProg instead of storing quantities.
        Parm.PressedKey = 31111
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs only when FormClosing did not cancel. The program ends only when the user closes the
    ''' form while the exit marker is still in place.
    ''' </summary>
    Private Sub _FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            ExitProg()
        End If
    End Sub
    ''' <summary>
    ''' Handles two kinds of close. With the exit marker it asks for confirmation. Otherwise it
    ''' writes every listed row's quantity back and, in accessory-selection mode, refuses an Enter
    ''' close that has nothing selected.
    ''' </summary>
    Private Sub AccGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        With Me

            Dim qty As Short

            If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
                ' No is the default button, and any answer other than Yes cancels the close.
                If MsgBox("EXIT?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Critical) <> vbYes Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' Blocks the cell handlers while the quantities are read back.
                CLICKSTOP = -1

                ' Runs before the write-back, so after the loop each listed accessory holds
                ' exactly the quantity shown in its row.
                Initialize_AccSelected()
                ' count & send to accessories selection
                Dim gridline As Short
                Dim i As Short
                Dim num_accessories_selected As Short = 0

                ' Grid row i - 1 belongs to record AcsoryRecno(i). Val turns a blank or
                ' non-numeric cell into 0, and "3abc" into 3. CType then rounds to Short, so "2.6"
                ' becomes 3, and a value beyond the Short range throws.
                For i = 1 To AccGridNumOfItems
                    AcsryRecNum = AcsoryRecno(i)

                    gridline = CType(i - 1, Short)
                    qty = CType(VB.Val(.g.Rows(gridline).Cells(colQ).Value), Short)

                    If qty > 0 Then num_accessories_selected = num_accessories_selected + 1
                    Set_Accessory_Pieces(AcsryRecNum, qty)
                Next i

                ' The quantities have already been stored at this point. Only an Enter close (key
                ' 4) in accessory-selection mode with zero selected rows keeps the form open, and
                ' it turns the handlers back on.
                If AccesoriesSelection Then
                    If Parm.PressedKey = 4 AndAlso num_accessories_selected = 0 Then
                        e.Cancel = True
                        MsgBox("NO ACCESSORY SELECTED")
                        CLICKSTOP = 0
                        Exit Sub
                    End If
                End If

                CLICKSTOP = 0
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps the form centred on its screen at every layout pass. For example, a screen at X = 0
    ''' and 1920 wide with an 800-wide form gives a left edge of 960 - 400 = 560, and the top edge
    ''' is found the same way.
    ''' </summary>
    Private Sub MyForm_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        Me.SetBounds(CInt(Screen.GetBounds(Me).X + Screen.GetBounds(Me).Width / 2 - Me.Width / 2), CInt(Screen.GetBounds(Me).Y + Screen.GetBounds(Me).Height / 2 - Me.Height / 2), Me.Width, Me.Height, BoundsSpecified.Location)
    End Sub
    ''' <summary>
    ''' The order of steps matters. The grid must be reset and its texts loaded before
    ''' OPENXML_FillData adds rows and TellTotalItemsSelected uses msg1 and Msg2, and CLICKSTOP
    ''' stays at -1 until all of that is done.
    ''' </summary>
    Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim grid_1_row_count As Integer

        ' Kept so that it can be put back if there is nothing to show.
        PressedKey_AtLoad = Parm.PressedKey
        CLICKSTOP = -1

        ' Default marker: closing with the window's close box counts as EXIT (confirmation, then
        ' ExitProg) unless the Enter or Escape keys replace it.
        Parm.PressedKey = 31111

        ' The button that opens AccGrgAll is shown only to internal users.
        If User_Internal = False Then
            Cmd_AccGridAll.Visible = False
        Else
            Cmd_AccGridAll.Visible = True
        End If

        Label1.Font = New System.Drawing.Font(Label1.Font, FontStyle.Bold)
        Label1.Text = ""
        Label1.TextAlign = ContentAlignment.TopLeft
        ' With DialogResult None, clicking these buttons does not close the form on its own when
        ' it is shown as a dialog, so only their handlers decide.
        CmdClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Cmd_EXIT.DialogResult = System.Windows.Forms.DialogResult.None


        SetFormIcon(Me)

        ' Read from the current unit; OPENXML_FillData reads both again before it filters.
        FanType = inp(ActualPos).FanType
        Esecuz = inp(ActualPos).Esecuz


        ' ****** main form
        MELREMEX_SetDataGridParms()

        ' Runs after MELREMEX_SetDataGridParms, which clears the rows and defines the six columns
        ' that are filled here.
        OPENXML_FillData()
        TellTotalItemsSelected()

        ' The handlers are turned on only now, after the fill has written every quantity and check
        ' image.
        CLICKSTOP = 0

        ' With no accessory to list, the stored selections are cleared, the caller's key code is
        ' put back and the form closes without being used.
        If (AccGridNumOfItems <= 0) Then
            MsgBox("ACCESSORY DATA NOT FOUND")
            Initialize_AccSelected()
            Parm.PressedKey = PressedKey_AtLoad
            Me.Close()
            Exit Sub
        End If


        ' Row 1 is selected, or row 0 when there is just one row. The selection is then moved to
        ' FirstAccSelected.
        grid_1_row_count = 1
        If Me.g.Rows.Count = 1 Then
            grid_1_row_count = 0
        End If
        Me.g.Rows.Item(grid_1_row_count).Cells(0).Selected = True

        ' Scrolls only when the preselected row lies outside the visible range i..j. For example,
        ' with row 0 on top and 10 rows shown, j is 9, and a preselected row 14 becomes the top
        ' row.
        If FirstAccSelected > 0 Then
            Dim i As Short = CType(Me.g.FirstDisplayedScrollingRowIndex, Short)
            Dim j As Short = CType(i + Me.g.DisplayedRowCount(False) - CType(1, Short), Short)
            If FirstAccSelected < i Or FirstAccSelected > j Then
                Me.g.FirstDisplayedScrollingRowIndex = CType(FirstAccSelected, Integer)
            End If
        Else
            ' Both -1 (none preselected) and 0 end up here, so the final selection goes to the
            ' first row.
            FirstAccSelected = 0
        End If
        Me.g.Rows.Item(CType(FirstAccSelected, Integer)).Cells(0).Selected = True
    End Sub
    ''' <summary>
    ''' Counts selections over all AcsryNumOfRec records using IsAccSelected, not just the rows in
    ''' the grid. Str puts a leading space before a positive number, so 3 selections show as msg1
    ''' &amp; " 3".
    ''' </summary>
    Private Sub TellTotalItemsSelected()
        Dim i As Short
        Dim num_of_selected_accessories As Short = 0

        For i = 1 To AcsryNumOfRec
            If IsAccSelected(i) Then
                num_of_selected_accessories = CType(num_of_selected_accessories + 1, Short)
            End If
        Next i

        Dim s As String
        If num_of_selected_accessories > 0 Then
            s = msg1 & Str(num_of_selected_accessories)
        Else
            s = Msg2
        End If
        ToolStripStatusLabel1.Text = s
    End Sub

    ''' <summary>
    ''' Resets and lays out grid g, scaling the fixed column widths to the client width so no
    ''' horizontal scrolling is needed. It then loads the group title, the headers and the two
    ''' status texts from text block 19.
    ''' </summary>
    Private Sub MELREMEX_SetDataGridParms()

        Dim i As Short
        Dim tmp1 As String
        Dim grd_total_width As Integer = 0
        Dim clientRect As Rectangle
        Dim grd_client_width As Integer
        Dim headers() As String

        With Me.g

            ' Setting the row count to 0 removes rows from an earlier load, so this must run
            ' before OPENXML_FillData.
            .RowCount = 0
            .ColumnCount = 6

            With .RowsDefaultCellStyle
                .Font = New System.Drawing.Font(.Font, FontStyle.Bold)
            End With

            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            .ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font(.Font, FontStyle.Bold)
            ' A cell enters edit mode as soon as it gets focus, so the user can type a quantity
            ' straight into colQ.
            .EditMode = DataGridViewEditMode.EditOnEnter
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False

            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False

            With .RowsDefaultCellStyle
                .WrapMode = DataGridViewTriState.True
                .BackColor = Color.White

            End With

            'width exact according to headers width
            .Columns(ColSelection).Width = 20
            ' The sum covers all six columns, including 3 and 4, which are hidden further down.
            .Columns(colQ).Width = 30
            .Columns(colSigla).Width = 120
            .Columns(ColCodMag).Width = 90
            .Columns(ColPrice).Width = 70
            .Columns(ColDescr).Width = 550

            ' antiscroll orizontal
            For i = 0 To .ColumnCount - 1
                grd_total_width = grd_total_width + .Columns.Item(i).Width
            Next i
            clientRect = .ClientRectangle
            grd_client_width = clientRect.Width
            For i = 0 To .ColumnCount - 1
                ' Each width is scaled by client width / total width. For example, a total of 880
                ' with a client width of 660 gives a factor of 0.75, so 20 becomes 15 and 550
                ' becomes 412.5, which CType rounds to 412.
                .Columns.Item(i).Width = CType(.Columns.Item(i).Width * grd_client_width / grd_total_width, Integer)
            Next

            ' After FrameParm(19), the four FramLin calls are read in this order into the group
            ' title, the header string, msg1 and Msg2.
            FrameParm(19)
            tmp1 = FramLin()
            GroupBox1.Text = tmp1 & "  --  " & ModelName()

            ' The "-@" prefix makes headers(0) a dash for the check column. For example, a line
            ' "Q@Code@Description" gives headers "-", "Q", "Code" and "Description", and the last
            ' one goes to column 5. A line with fewer than three parts makes the indexing below
            ' throw.
            tit = "-@" & FramLin()
            msg1 = FramLin()
            Msg2 = FramLin()

            headers = Split(tit, "@")

            .Columns(0).HeaderText = headers(0)
            .Columns(1).HeaderText = headers(1)
            .Columns(2).HeaderText = headers(2)
            .Columns(5).HeaderText = headers(3)

            .Columns(3).HeaderText = "Code N."

            .Columns(3).Visible = False
            .Columns(4).Visible = False
            .Columns(5).ReadOnly = True

            ' With sorting off, the grid keeps the row order that the index mapping i - 1 ↔
            ' AcsoryRecno(i) depends on.
            For i = 0 To .ColumnCount - 1
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End With


    End Sub


    ''' <summary>
    ''' Enter closes with key code 4, which takes the store path in FormClosing, and Escape closes
    ''' with key code 10. Space on the check column toggles the row the same way a click does.
    ''' </summary>
    Private Sub SelAcsory2009_KeyDown(ByVal sender As Object, ByVal EventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = CType(EventArgs.KeyCode, Short)
        Dim Shift As Short = CType(EventArgs.KeyData \ &H10000, Short)

        Select Case KeyCode
            Case System.Windows.Forms.Keys.ShiftKey
            Case System.Windows.Forms.Keys.Enter
                EventArgs.SuppressKeyPress = True
                Parm.PressedKey = 4
                Me.Close()
            Case System.Windows.Forms.Keys.Escape
                EventArgs.SuppressKeyPress = True
                Parm.PressedKey = 10
                Me.Close()
            Case System.Windows.Forms.Keys.Space
                If Me.g.CurrentCell.ColumnIndex = 0 Then
                    Dim RowIndex As Integer = Me.g.CurrentCell.RowIndex
                    OnChkBoxClick(RowIndex)
                End If
        End Select

    End Sub

    Private Sub CmdInizio_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdInizio.Click
        SetReqNextStep(3, Me)
    End Sub
    ''' <summary>
    ''' After an OK confirmation, zeroes colQ on every listed row. Only accessories that
    ''' IsAccSelected reports as selected get their pieces reset and their check image cleared, and
    ''' CLICKSTOP keeps these writes from reaching g_CellValueChanged.
    ''' </summary>
    Private Sub CmdClearAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClearAll.Click
        Dim i As Short
        Dim gridline As Short
        Dim qty As Short

        With Me

            If MsgBox("Cancel the selection of accesories?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Ok Then Exit Sub

            CLICKSTOP = -1
            For i = 1 To AccGridNumOfItems
                AcsryRecNum = AcsoryRecno(i)

                gridline = CType(i - 1, Short)
                .g.Rows(gridline).Cells(colQ).Value = 0
                If IsAccSelected(AcsryRecNum) Then
                    qty = 0
                    Set_Accessory_Pieces(AcsryRecNum, qty)
                    .g.Rows(gridline).Cells(ColSelection).Value = LblUnchecked.Image
                End If
            Next i

            TellTotalItemsSelected()
            CLICKSTOP = 0
        End With

    End Sub
    ''' <summary>
    ''' A click on the check column toggles that row; clicks on other columns do nothing here.
    ''' </summary>
    Private Sub g_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles g.CellClick
        With Me
            If e.ColumnIndex = ColSelection Then    ' check selectpiece column
                OnChkBoxClick(e.RowIndex)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reacts only to edits of colQ while CLICKSTOP is 0. It blocks itself, stores the new quantity
    ''' for the row's record and updates the check image and the status text.
    ''' </summary>
    Private Sub g_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles g.CellValueChanged
        Dim rowSelect As Integer
        Dim recSelect As Integer
        Dim pcs As Integer
        Dim NewSelect As Short

        With Me

            If e.ColumnIndex = colQ Then

                If CLICKSTOP <> 0 Then Exit Sub

                CLICKSTOP = -1

                '	+++++++++++++++++
                On Error Resume Next    'per gestire eventuali input della qty non numerici
                '	+++++++++++++++++

                rowSelect = e.RowIndex
                ' Grid row r maps to AcsoryRecno(r + 1), the same mapping that FormClosing uses.
                recSelect = 1 + rowSelect
                ' Under Resume Next, a failed conversion leaves pcs at its starting 0, so text
                ' like "abc" deselects the row. "3.6" converts to 4 and is stored.
                pcs = CType(.g.Rows(rowSelect).Cells(colQ).Value, Integer)
                If pcs <= 0 Then
                    Set_Accessory_Pieces(AcsoryRecno(recSelect), 0)
                    ' A negative entry such as -2 stores 0 and puts 0 back in the cell. The change
                    ' event this fires is ignored because CLICKSTOP is -1.
                    If pcs < 0 Then .g.Rows(rowSelect).Cells(colQ).Value = 0
                    .g.Rows(rowSelect).Cells(ColSelection).Value = LblUnchecked.Image

                Else
                    Set_Accessory_Pieces(AcsoryRecno(recSelect), CType(pcs, Short))
                    NewSelect = CType(pcs, Short)
                    pcs = NewSelect
                    .g.Rows(rowSelect).Cells(ColSelection).Value = LblChecked.Image

                End If

                TellTotalItemsSelected()
                CLICKSTOP = 0

                Exit Sub
            End If
        End With

    End Sub
    Private Sub g_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles g.CellContentClick
    End Sub

    ''' <summary>
    ''' Toggles by the stored pieces, not by the image shown. A selected accessory drops to 0, and
    ''' an unselected one gets inp(ActualPos).NumUnit pieces; for example, with NumUnit 4 a click
    ''' shows 4 and checks the row, and a second click shows 0.
    ''' </summary>
    Private Sub OnChkBoxClick(ByVal RowIndex As Integer)
        'select or deselect, shows or reset Q 

        Dim RecSelect As Integer
        Dim pcs As Integer
        Dim NewSelect As Short

        With Me

            If CLICKSTOP <> 0 Then Exit Sub

            ' Without this, the write to colQ below would re-enter g_CellValueChanged and store
            ' the quantity a second time.
            CLICKSTOP = -1

            '	+++++++++++++++++
            On Error Resume Next    'per gestire eventuali input della qty non numerici
            '	+++++++++++++++++

            RecSelect = 1 + RowIndex
            pcs = Give_Acc_Pieces(AcsoryRecno(RecSelect))
            If pcs > 0 Then   'will be turned unselected
                Set_Accessory_Pieces(AcsoryRecno(RecSelect), 0)
                .g.Rows(RowIndex).Cells(colQ).Value = 0   'cells 1 = colQb0
                .g.Rows(RowIndex).Cells(ColSelection).Value = LblUnchecked.Image

            Else
                pcs = inp(ActualPos).NumUnit
                Set_Accessory_Pieces(AcsoryRecno(RecSelect), CType(pcs, Short))
                NewSelect = CType(pcs, Short)
                pcs = NewSelect
                .g.Rows(RowIndex).Cells(colQ).Value = pcs   'cells 1 = colQb0
                .g.Rows(RowIndex).Cells(ColSelection).Value = LblChecked.Image

            End If

            TellTotalItemsSelected()
            CLICKSTOP = 0

        End With

    End Sub

    ''' <summary>
    ''' Shows AccGrgAll as a modal dialog with the wait cursor, and restores the cursor after it
    ''' closes.
    ''' </summary>
    Private Sub Cmd_AccGridAll_Click(sender As Object, e As EventArgs) Handles Cmd_AccGridAll.Click

        Me.Cursor = Cursors.WaitCursor
        AccGrgAll.ShowDialog()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds the title text "model extra version [2T]" or "[4T]". The model comes from FC(FanType)
    ''' in accessory-selection mode and from SelectedModelName otherwise. It also sets the shared
    ''' CoilType as a side effect.
    ''' </summary>
    Private Function ModelName() As Object
        CoilType = inp(ActualPos).CoilType

        Dim fanIdx As Integer = FanType
        Dim modelText As String = SelectedModelName
        Dim extraText As String = ""
        If AccesoriesSelection Then
            extraText = ""
            modelText = FC(fanIdx).Model
        End If

        Dim versionText As String = ""
        ' The first family test that matches chooses the version name. Branches with no assignment
        ' leave versionText empty, so the title then carries only the coil tag.
        If IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_CCN() Or IS_CCN_ECM()) Then
            versionText = SelectedEsecuzName
        ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            versionText = GET_SK_VERSION_NAME(mdIdx)
        ElseIf IS_CRR_ECM() Then
        ElseIf IS_CVP() Or IS_CVP_ECM() Or IS_CFR() Or IS_CFF_ECM() Or IS_CRR_ECM() Then
            versionText = SelectedEsecuzName
        ElseIf IS_CCN() Or IS_CCN_ECM() Then
        ElseIf IS_MTL() Or IS_MTL_ECM() Then
            versionText = SelectedEsecuzName
        ElseIf IS_CRSO() Or IS_CRS_ECM() Then
        ElseIf IS_CRSL() Or IS_CRSL_ECM() Then
        Else
            versionText = ExecNam(Esecuz)
        End If

        ' One coil gives " [2T]" and any other count gives " [4T]". Because extraText is empty,
        ' the result holds two spaces, for example "M1  V2 [2T]".
        If inp(ActualPos).NumOfCoils = 1 Then
            versionText = versionText & " [2T]"
        Else
            versionText = versionText & " [4T]"
        End If

        Return modelText & " " & extraText & " " & versionText
    End Function

#End Region

#Region "============== part derivated from OPENXML table reading OPEN XML"

#Region "============================= opdenXML parms"

    ''' <summary>
    ''' Name of the sheet last read into Accessory_Strings_From_Sheet; "*" means none has been read
    ''' yet.
    ''' </summary>
    Private PREVIOUS_MELREMEX_XLS_SHEET_NAME As String = "*"
    ''' <summary>
    ''' Table rows as arrays of cell strings, indexed by the Table_Col_* positions.
    ''' </summary>
    Private Accessory_Strings_From_Sheet As String()()
    Private XLS_RowPos As Short

#End Region
    ''' <summary>
    ''' Reads the accessory table and lists the rows that fit the current unit. A first pass only
    ''' warns about repeated accessory numbers. A second pass filters each row; a kept row is
    ''' appended to the grid and to AcsoryRecno and AcsorySIGLA, and a dropped row gets its pieces
    ''' reset to 0. For SK families, the first "IG" accessory may then be preselected.
    ''' </summary>
    Private Sub OPENXML_FillData()

        ' -1 means no listed row has pieces yet.
        FirstAccSelected = -1

        Try

            Dim CurrentModelSize As Short

            ' The size compared with each row's SIZE1..SIZE2 range. Accessory-selection mode uses
            ' AccesoriesSelection_Size, CRSL_ECM maps mdIdx through ModelSizes_CRSL_ECM, and an SK
            ' size of 0 is raised to 1.
            CurrentModelSize = mdIdx
            If AccesoriesSelection Then
                CurrentModelSize = AccesoriesSelection_Size
            Else
                If IS_CRSL_ECM() Then CurrentModelSize = ModelSizes_CRSL_ECM(mdIdx)
                If IS_SK() Or IS_SKECM() Then
                    If CurrentModelSize = 0 Then
                        CurrentModelSize = 1
                    End If
                End If
            End If

            FanType = inp(ActualPos).FanType
            ' The count restarts at 0 and grows by one for each listed row, matching the grid that
            ' MELREMEX_SetDataGridParms emptied.
            AccGridNumOfItems = 0

            Esecuz = inp(ActualPos).Esecuz

            ' Runs before MELREMEX_CreateTable, which reads the sheet named in
            ' MELREMEX_XLS_SHEET_NAME.
            MELREMEX_XLSX_ACC_SHEET_PARMS()
            Accessory_Strings_From_Sheet = MELREMEX_CreateTable(MELREMEX_XLS_SHEET_NAME)
            PREVIOUS_MELREMEX_XLS_SHEET_NAME = MELREMEX_XLS_SHEET_NAME


            Dim COMMENT_LINE As String = "COMMENT LINE"
            Dim ROW_TO_RESOURCE As Boolean = True

            Dim XLS_VERSION As String = ""
            Dim xlsACC_CODE As String = ""
            Dim xlsSAB_ALFACODE As String = ""
            Dim TRA_ALFACODE As String = ""
            Dim xlsDESCR As String = ""
            Dim xls_price_string As String = ""
            Dim xlsMotor As String = ""
            Dim xlsPipesNumber As String = ""
            Dim xlsConnectionSide As String = ""

            Dim XLS_accessory_number As Integer = 0
            Dim AddDataPiece_TOUCH As Boolean = False
            Dim ACC_FIRST_TOUCH As Integer = 0
            Dim ACC_FIRST_TOUCH_ROW_NUMBER As Integer = 0

            Dim START_ROW As Integer = 0
            ' Both passes index 0 through END - START inclusive; for example, START 5 and END 40
            ' give indexes 0..35, which is 36 rows. An error in the first pass is caught only by
            ' the outer Try and stops the whole fill.
            Dim num_of_items_inside_xls_list As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW

            Dim i As Integer
            Dim AccNumList As New List(Of Integer)

            'BUILD THE ACCNUMLIST AND CHECKS FOR uguaglianze
            For i = START_ROW To num_of_items_inside_xls_list
                ' comma line and last line control
                XLS_VERSION = ""
                ' When no version column is configured, XLS_VERSION stays "", so no row counts as
                ' a comment line.
                If MELREMEX_Col_VERSION <> "" Then
                    XLS_VERSION = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_VERSION))
                End If
                ' Val turns a non-numeric accessory number into 0. A number that repeats triggers
                ' one message each time it reappears; for example, 12, 7, 12 warns once, at the
                ' third row. Repeated rows are still loaded.
                If XLS_VERSION <> COMMENT_LINE Then
                    XLS_accessory_number = CType(Val(Accessory_Strings_From_Sheet(i)(Table_Col_ACC_NUM)), Integer)
                    'controllare se ha duplicati , ed emette avviso ? 
                    If (AccNumList.Contains(XLS_accessory_number)) Then
                        MsgBox("DOUBLE ACCESSORI SOFTWARE NUMERIC CODE:" & XLS_accessory_number)
                    End If
                    AccNumList.Add(XLS_accessory_number)   ' aggiunto
                End If
            Next i

            ' Each row has its own Try, so one bad row is skipped without stopping the rest.
            ' Leaving the row through the label goes straight to the listing step with
            ' ROW_TO_RESOURCE as last set.
            For i = START_ROW To num_of_items_inside_xls_list

                Try
                    ' comma line and last line control
                    ROW_TO_RESOURCE = True

                    If MELREMEX_Col_VERSION <> "" Then
                        XLS_VERSION = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_VERSION))
                        ' Comment rows jump ahead, and since the listing step also tests
                        ' COMMENT_LINE, they are neither listed nor reset.
                        If XLS_VERSION = COMMENT_LINE Then ROW_TO_RESOURCE = False : GoTo SKIP_ACC_LIST_COMPLETION
                    End If


                    xlsACC_CODE = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_MAG_CODE_SAB))
                    xlsSAB_ALFACODE = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_ALFA_SIGLA_SAB))

                    ' A negative column index means there is no second code column. When one
                    ' exists, its code is shown in the grid in place of the other and also fills
                    ' an empty one.
                    If Table_Col_ALFA_SIGLA_MELREMEX >= 0 Then
                        TRA_ALFACODE = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_ALFA_SIGLA_MELREMEX))
                        If xlsSAB_ALFACODE = "" Then
                            xlsSAB_ALFACODE = TRA_ALFACODE
                        End If
                    End If

                    xlsDESCR = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_DESCR))
                    XLS_accessory_number = CType(Val(Accessory_Strings_From_Sheet(i)(Table_Col_ACC_NUM)), Integer)
                    ' The row's accessory number becomes the shared current record number for the
                    ' rest of this iteration.
                    PUBLIC_DEFS.AcsryRecNum = XLS_accessory_number
                    ' Rows whose code is empty or "-" are dropped. Otherwise the price is looked
                    ' up by code, and a missing price or one whose Val is 0 drops the row; Val
                    ' reads only a dot as the decimal sign, so "12.50" gives 12.5.
                    Select Case xlsACC_CODE
                        Case "", "-"
                            ROW_TO_RESOURCE = False
                        Case Else

                            xls_price_string = ""
                            If (SorteList_PRICES.ContainsKey(xlsACC_CODE)) Then xls_price_string = SorteList_PRICES(xlsACC_CODE)

                            If VB.Val(xls_price_string) = 0 Then
                                ROW_TO_RESOURCE = False
                            Else
                                If (MELREMEX_Col_MOTOR <> "") Then
                                    xlsMotor = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_MOTOR))
                                End If
                                ' Connection-side filtering applies only to the CRC and CRSL
                                ' families: "L" needs Connection_Side 0, "R" needs 1, and any
                                ' other value lets the row through.
                                If (MELREMEX_Col_CONNECTION_SIDE <> "") Then
                                    If IS_CRC() Or IS_CRC_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                                        xlsConnectionSide = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_CONNECTION_SIDE))
                                        Select Case xlsConnectionSide
                                            Case "L"
                                                If inp(ActualPos).Connection_Side <> 0 Then ROW_TO_RESOURCE = False : GoTo SKIP_ACC_LIST_COMPLETION
                                            Case "R"
                                                If inp(ActualPos).Connection_Side <> 1 Then ROW_TO_RESOURCE = False : GoTo SKIP_ACC_LIST_COMPLETION
                                        End Select
                                    End If
                                End If
                                ' "2p" rows need one coil and "4p" rows need two. Rows with a
                                ' blank or any other value fit both.
                                If (MELREMEX_Col_PIPE <> "") Then
                                    xlsPipesNumber = Trim(Accessory_Strings_From_Sheet(i)(Table_Col_PIPE))
                                    Select Case xlsPipesNumber
                                        Case "2p"
                                            If inp(ActualPos).NumOfCoils <> 1 Then ROW_TO_RESOURCE = False : GoTo SKIP_ACC_LIST_COMPLETION
                                        Case "4p"
                                            If inp(ActualPos).NumOfCoils <> 2 Then ROW_TO_RESOURCE = False : GoTo SKIP_ACC_LIST_COMPLETION
                                    End Select
                                End If


                                ' A SIZE1 of 0 means no size limit, and a SIZE2 of 0 means the
                                ' single size SIZE1. For example, 3/0 keeps only size 3, 2/5 keeps
                                ' size 4, and a negative model size skips the test.
                                Dim XLS_SIZE1, xls_size2 As Short
                                If MELREMEX_Col_SIZE1 = "" Then
                                    XLS_SIZE1 = 0
                                    xls_size2 = 0
                                Else
                                    XLS_SIZE1 = CType(Val(Accessory_Strings_From_Sheet(i)(Table_Col_SIZE1)), Short)
                                    xls_size2 = CType(Val(Accessory_Strings_From_Sheet(i)(Table_Col_SIZE2)), Short)
                                End If
                                If xls_size2 = 0 Then xls_size2 = XLS_SIZE1
                                If XLS_SIZE1 <> 0 Then
                                    If CurrentModelSize >= 0 Then
                                        If CurrentModelSize < XLS_SIZE1 OrElse CurrentModelSize > xls_size2 Then
                                            ROW_TO_RESOURCE = False
                                            GoTo SKIP_ACC_LIST_COMPLETION
                                        End If
                                    End If
                                End If

                                ' *******               THIS IS AN OLD KIT
                                If IS_CVP() Or IS_CVP_ECM() Then

                                    ' For CVP, a tag with a backslash drops the row when Esecuz
                                    ' has that option bit, and a tag with a slash drops it when
                                    ' the bit is missing. Each chain applies only its first
                                    ' matching test.
                                    If XLS_VERSION.Contains("\MB") AndAlso (Esecuz And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) <> 0 Then
                                        ' OLD ACCESORIO PER DISABILITARE LA SCHEDA MICROELETTRONICA
                                        ROW_TO_RESOURCE = False
                                    ElseIf XLS_VERSION.Contains("\T") AndAlso (Esecuz And CVP_CodeOf(CVP_indexof_RemoteControl)) <> 0 Then
                                        ' OLD ACCESORIO PER DISABILITARE IL TEMPORIZZATORE
                                        ROW_TO_RESOURCE = False
                                    ElseIf XLS_VERSION.Contains("\E") AndAlso (Esecuz And CVP_CodeOf(CVP_indexof_ElectricHeater)) <> 0 Then
                                        ' OLD ACCESORIO PER DISABILITARE LA RESISTENZA
                                        ROW_TO_RESOURCE = False
                                    ElseIf XLS_VERSION.Contains("/E") AndAlso (Esecuz And CVP_CodeOf(CVP_indexof_ElectricHeater)) = 0 Then
                                        ' OLD ACCESORIO PER ABILITARE LA RESISTENZA
                                        ROW_TO_RESOURCE = False
                                    Else   '-------------------------------------------

                                        If XLS_VERSION.Contains("\V") Then
                                            If Esecuz And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                                                ' OLD ACCESORIO PER DISABILITARE LA CONTROLLO MODULANTE PER VALVOLA A DUE VIE
                                                ROW_TO_RESOURCE = False
                                                GoTo SKIP_ACC_LIST_COMPLETION
                                            End If
                                            If Esecuz And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                                                ' OLD ACCESORIO PER DISABILITARE LA CONTROLLO MODULANTE PER VALVOLA A TRE VIE
                                                ROW_TO_RESOURCE = False
                                                GoTo SKIP_ACC_LIST_COMPLETION
                                            End If
                                        End If

                                        ' Motor letter "S" rows stay only for IS_CVP and "E" rows
                                        ' only for IS_CVP_ECM.
                                        If XLS_VERSION.Contains("/MB") AndAlso (Esecuz And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) = 0 Then
                                            ' OLD ACCESORIO PER ABILITARE LA SCHEDA MICROELETTRONICA
                                            ROW_TO_RESOURCE = False
                                        ElseIf XLS_VERSION.Contains("/T") AndAlso (Esecuz And CVP_CodeOf(CVP_indexof_RemoteControl)) = 0 Then
                                            ' OLD ACCESORIO PER ABILITARE IL CONTROLLO DI TEMPERATURA
                                            ROW_TO_RESOURCE = False
                                        ElseIf xlsMotor = "S" And Not (IS_CVP()) Then
                                            ROW_TO_RESOURCE = False
                                        ElseIf xlsMotor = "E" And Not (IS_CVP_ECM()) Then
                                            ROW_TO_RESOURCE = False
                                        End If
                                    End If

                                ElseIf IS_CFF_ECM() Then


                                    ' For CFF_ECM, the version text must hold one tag from each
                                    ' group: IV or MV for control (no requirement if neither bit
                                    ' is set), 3V, 2V or NV for the valve, and CBT, CBE or NC for
                                    ' the command. For example, MV and 2V bits with no command
                                    ' need "MV", "2V" and "NC".
                                    If Esecuz And CFF_CodeOf(CFF_indexof_IV) Then
                                        If XLS_VERSION.Contains("IV") = False Then
                                            ROW_TO_RESOURCE = False
                                            GoTo SKIP_ACC_LIST_COMPLETION
                                        End If
                                    ElseIf Esecuz And CFF_CodeOf(CFF_indexof_MV) Then
                                        If XLS_VERSION.Contains("MV") = False Then
                                            ROW_TO_RESOURCE = False
                                            GoTo SKIP_ACC_LIST_COMPLETION
                                        End If
                                    End If
                                    If Esecuz And CFF_CodeOf(CFF_indexof_ThreeWayValve) Then
                                        If XLS_VERSION.Contains("3V") = False Then
                                            ROW_TO_RESOURCE = False
                                            GoTo SKIP_ACC_LIST_COMPLETION
                                        End If
                                    ElseIf Esecuz And CFF_CodeOf(CFF_indexof_TwoWayValve) Then
                                        If XLS_VERSION.Contains("2V") = False Then
                                            ROW_TO_RESOURCE = False
                                            GoTo SKIP_ACC_LIST_COMPLETION
                                        End If
                                    ElseIf XLS_VERSION.Contains("NV") = False Then
                                        ROW_TO_RESOURCE = False
                                        GoTo SKIP_ACC_LIST_COMPLETION
                                    End If

                                    If Esecuz And CFF_CodeOf(CFF_indexof_Command_TOUCH) Then ' CMD = COMANDO
                                        If XLS_VERSION.Contains("CBT") = False Then
                                            ROW_TO_RESOURCE = False
                                            GoTo SKIP_ACC_LIST_COMPLETION
                                        End If
                                    ElseIf Esecuz And CFF_CodeOf(CFF_indexof_Command_ECO) Then
                                        If XLS_VERSION.Contains("CBE") = False Then
                                            ROW_TO_RESOURCE = False
                                            GoTo SKIP_ACC_LIST_COMPLETION
                                        End If
                                    ElseIf XLS_VERSION.Contains("NC") = False Then
                                        ROW_TO_RESOURCE = False
                                        GoTo SKIP_ACC_LIST_COMPLETION
                                    End If

                                ElseIf IS_CCN() Or IS_CCN_ECM() Then

                                    If xlsMotor = "S" And Not (IS_CCN()) Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf xlsMotor = "E" And Not (IS_CCN_ECM()) Then
                                        ROW_TO_RESOURCE = False
                                    End If

                                ElseIf (IS_SK() Or IS_SKECM()) Then

                                    ' Exact tags: "/MB" rows need a nonzero SK_Version_MB and
                                    ' "/-MB" rows need zero. Among the rows that pass, the first
                                    ' "IG" one is remembered, and any IG or MD row that already
                                    ' holds pieces stops the default preselection after the loop.
                                    Dim WANTED_MAN_BOARD As Short = inp(ActualPos).SK_Version_MB

                                    If XLS_VERSION = "/MB" And WANTED_MAN_BOARD = 0 Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf XLS_VERSION = "/-MB" And WANTED_MAN_BOARD <> 0 Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf xlsMotor = "S" And IS_SKECM() Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf xlsMotor = "E" And IS_SK() Then
                                        ROW_TO_RESOURCE = False
                                    Else
                                        If XLS_VERSION = "IG" Then
                                            If ACC_FIRST_TOUCH = 0 Then ACC_FIRST_TOUCH = AcsryRecNum
                                        End If
                                        If XLS_VERSION = "IG" Or XLS_VERSION = "MD" Then
                                            If Give_Acc_Pieces(AcsryRecNum) > 0 Then AddDataPiece_TOUCH = True
                                        End If
                                    End If

                                ElseIf IS_SKJECM() Then

                                    ' Unlike SK, tags are matched with Contains, there is no motor
                                    ' check, and the IG row is remembered without looking at its
                                    ' pieces, so AddDataPiece_TOUCH stays False for this family.
                                    Dim WANTED_MAN_BOARD As Short = inp(ActualPos).SK_Version_MB

                                    If XLS_VERSION.Contains("/MB") And WANTED_MAN_BOARD = 0 Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf XLS_VERSION.Contains("/-MB") And WANTED_MAN_BOARD <> 0 Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf XLS_VERSION.Contains("IG") Then
                                        If ACC_FIRST_TOUCH = 0 Then ACC_FIRST_TOUCH = AcsryRecNum
                                    End If

                                ElseIf IS_CRSO() Or IS_CRS_ECM() Then
                                    ' The motor letter must fit the family: "S" rows drop for the
                                    ' ECM model and "E" rows for the other.
                                    If xlsMotor = "S" And IS_CRS_ECM() Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf xlsMotor = "E" And IS_CRSO() Then
                                        ROW_TO_RESOURCE = False
                                    End If
                                ElseIf IS_CRSL() Or IS_CRSL_ECM() Then
                                    If xlsMotor = "S" And IS_CRSL_ECM() Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf xlsMotor = "E" And IS_CRSL() Then
                                        ROW_TO_RESOURCE = False
                                    End If
                                ElseIf IS_CRC() Or IS_CRC_ECM() Then

                                    If xlsMotor = "S" And IS_CRC_ECM() Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf xlsMotor = "E" And IS_CRC() Then
                                        ROW_TO_RESOURCE = False
                                    ElseIf XLS_VERSION <> "N.A." Then
                                        Dim ACCTYPE As String
                                        ACCTYPE = RTrim(Exec(Esecuz).STDCode)
                                        Select Case ACCTYPE
                                            Case "MV"
                                                If XLS_VERSION.Contains("FVA") = False Then ROW_TO_RESOURCE = False
                                            Case "MO"
                                                If XLS_VERSION.Contains("FCA") = False Then ROW_TO_RESOURCE = False
                                            Case "IV"
                                                If XLS_VERSION.Contains("FKA") = False Then ROW_TO_RESOURCE = False
                                        End Select

                                    End If

                                ElseIf (IS_MTL() Or IS_MTL_ECM()) AndAlso Not AccesoriesSelection Then
                                    ' For MTL outside accessory-selection mode, G3 and F6 rows are
                                    ' not filtered but have their pieces set from the filter
                                    ' choice. For example, with NumUnit 3 and Filter 2, F6 gets 3
                                    ' and G3 gets 0, and any other Filter value gives both 0. This
                                    ' runs at every load and replaces earlier edits to these rows.
                                    Dim qty As Integer
                                    If XLS_VERSION = "G3" Then
                                        If inp(ActualPos).Filter = 1 Then
                                            qty = inp(ActualPos).NumUnit
                                        Else : qty = 0
                                        End If
                                        Set_Accessory_Pieces(AcsryRecNum, qty)
                                    End If
                                    If XLS_VERSION = "F6" Then
                                        If inp(ActualPos).Filter = 2 Then
                                            qty = inp(ActualPos).NumUnit
                                        Else : qty = 0
                                        End If
                                        Set_Accessory_Pieces(AcsryRecNum, qty)
                                    End If

                                End If

                            End If
                    End Select
SKIP_ACC_LIST_COMPLETION:
                Catch ex As Exception
                    ' An error on one row is reported, the row is not loaded, and the loop goes on
                    ' with the next row.
                    ROW_TO_RESOURCE = False
                    FANCOIL_SELECTION_ERROR_CODE = 53
                    DoMsgBox(ex.ToString, 30000)
                End Try

                '       ++++++++++++    FILL LIST ONLY WITH ACCESSORI CHE ENTRANO IN TUTTI I TEST...++++++++++++++++++++++++++++++++++++++++++++++
                Try
                    ' A kept row is marked "OK" in Why_Not_Included and stored at the next 1-based
                    ' AcsoryRecno slot. A dropped row has its pieces set to 0, so an accessory
                    ' that no longer fits loses an earlier quantity.
                    If XLS_VERSION <> COMMENT_LINE Then
                        If ROW_TO_RESOURCE = True Then
                            Why_Not_Included(AcsryRecNum) = "OK"
                            AccGridNumOfItems = CType((AccGridNumOfItems + 1), Short)
                            AcsoryRecno(AccGridNumOfItems) = AcsryRecNum

                            AcsorySIGLA(AccGridNumOfItems) = xlsSAB_ALFACODE
                            ' Because the grid was emptied before the fill, w always equals
                            ' AccGridNumOfItems - 1.
                            Dim w As Short = CType(Me.g.Rows.Add(), Short)
                            If ACC_FIRST_TOUCH = AcsryRecNum Then ACC_FIRST_TOUCH_ROW_NUMBER = w


                            Dim pcs As Integer
                            Dim pieces As Short

                            pieces = CType(Give_Acc_Pieces(AcsoryRecno(AccGridNumOfItems)), Short)
                            If pieces > 0 Then
                                pcs = pieces
                            Else : pcs = 0
                            End If

                            Me.g.Rows(w).Cells(colQ).Value = pcs

                            ' The code from the second code column is shown in preference to the
                            ' other when it is present.
                            If TRA_ALFACODE <> "" Then  'TRA_ALFACODE = CODE TO BE SHOWN
                                Me.g.Rows(w).Cells(colSigla).Value = TRA_ALFACODE
                            Else
                                Me.g.Rows(w).Cells(colSigla).Value = xlsSAB_ALFACODE
                            End If

                            Me.g.Rows(w).Cells(5).Value = xlsDESCR

                            Me.g.Rows(w).Cells(3).Value = xlsACC_CODE

                            Dim NewPrice As String
                            ' The price is shown with two decimals in hidden column 4; for
                            ' example, "12.5" becomes "12.50".
                            NewPrice = Format(Val(xls_price_string), "0.00")

                            Me.g.Rows(w).Cells(4).Value = NewPrice

                            If pieces > 0 Then
                                If FirstAccSelected < 0 Then FirstAccSelected = w
                                Me.g.Rows(w).Cells(ColSelection).Value = LblChecked.Image
                            Else
                                Me.g.Rows(w).Cells(ColSelection).Value = LblUnchecked.Image
                            End If


                            '^^^^^^^^    END FILL LIST ONLY WITH ACCESSORI CHE ENTRANO IN TUTTI I TEST...++++++++++++++++++
                        Else
                            Set_Accessory_Pieces(AcsryRecNum, 0)
                        End If
                    End If

                Catch ex As Exception
                    FANCOIL_SELECTION_ERROR_CODE = 53
                    DoMsgBox(ex.ToString, 30000)
                End Try

            Next
            Try

                ' For SK families outside accessory-selection mode, if no IG or MD row already had
                ' pieces, the remembered IG row gets NumUnit pieces and is checked. For example,
                ' with NumUnit 2 and the IG row at index 5, that row shows 2 and becomes
                ' FirstAccSelected if no earlier row was selected.
                If (IS_SK() Or IS_SKECM() Or IS_SKJECM()) AndAlso Not AccesoriesSelection AndAlso Not AddDataPiece_TOUCH Then
                    If ACC_FIRST_TOUCH > 0 Then
                        Dim pcs As Integer
                        pcs = inp(ActualPos).NumUnit
                        Dim rw As Integer = ACC_FIRST_TOUCH_ROW_NUMBER
                        Set_Accessory_Pieces(ACC_FIRST_TOUCH, pcs)
                        If FirstAccSelected < 0 Then FirstAccSelected = CType(rw, Short)
                        Me.g.Rows(rw).Cells(colQ).Value = pcs
                        Me.g.Rows(rw).Cells(ColSelection).Value = LblChecked.Image
                    End If
                End If
            Catch ex As Exception
                FANCOIL_SELECTION_ERROR_CODE = 53
                DoMsgBox(ex.ToString, 30000)
            End Try

        Catch ex As Exception
            ' Reached only by errors outside the per-row blocks, such as in the first pass; the
            ' rows already added stay in the grid.
            FANCOIL_SELECTION_ERROR_CODE = 53
            DoMsgBox(ex.ToString, 30000)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the listed accessories to a new workbook and opens it. The version line and the group
    ''' title go in column 3 from row 3, row 5 stays empty, and each grid row follows from row 6
    ''' with its description in column 3, its hidden code in column 1 and its shown code in column
    ''' 2.
    ''' </summary>
    Private Sub CmdExcel_Click(sender As Object, e As EventArgs) Handles CmdExcel.Click


        '
        ' definizione formattazione celle del foglio excel 
        '

        With New SLDocument

            ' Two bold, wrapped, vertically centred styles: the centred one for the two code
            ' columns and the left-aligned one for titles and descriptions.
            Dim xlsStyle As SLStyle = .CreateStyle()
            xlsStyle.SetFont("Calibri", 12)
            xlsStyle.Font.Bold = True
            xlsStyle.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            xlsStyle.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.[Center])
            xlsStyle.SetWrapText(True)


            Dim xlsStyleLeft As SLStyle = .CreateStyle()
            xlsStyleLeft.SetFont("Calibri", 12)
            xlsStyleLeft.Font.Bold = True
            xlsStyleLeft.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            xlsStyleLeft.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.[Left])
            xlsStyleLeft.SetWrapText(True)

            '
            ' scrivo numero progetto in alto e titolo 
            '

            Dim rowIdx As Integer = 2
            'work around to do nnot print in row 2 / check issue on spreadsheet light github
            rowIdx += 1
            Dim colIdx As Integer = 3

            Dim thecolqname As Integer = 1
            Dim thecolint As Integer = 2

            Dim s As String


            s = "PROGRAM VERSION:   " & PROGRAM_VERSION_TO_PRINTER
            .SetCellValue(rowIdx, colIdx, s)
            .SetCellStyle(rowIdx, colIdx, xlsStyleLeft)

            rowIdx += 1
            s = GroupBox1.Text
            .SetCellValue(rowIdx, colIdx, s)
            .SetCellStyle(rowIdx, colIdx, xlsStyleLeft)

            rowIdx += 1

            Dim i As Integer
            Dim gridline As Integer

            For i = 1 To AccGridNumOfItems

                rowIdx += 1

                gridline = i - 1

                'FIRST COLUMN
                s = Me.g.Rows(gridline).Cells(5).Value
                .SetCellValue(rowIdx, colIdx, s)
                .SetCellStyle(rowIdx, colIdx, xlsStyleLeft)


                'SECOND COLUMN
                s = Me.g.Rows(gridline).Cells(3).Value

                .SetCellValue(rowIdx, thecolqname, s)
                .SetCellStyle(rowIdx, thecolqname, xlsStyle)

                'THIRD COLUMN
                s = Me.g.Rows(gridline).Cells(2).Value

                .SetCellValue(rowIdx, thecolint, s)
                .SetCellStyle(rowIdx, thecolint, xlsStyle)

            Next

            ' Fits the widths of columns 1 through 3.
            .AutoFitColumn(thecolqname, colIdx)


            Dim fname As Short
            For fname = 0 To 9
                ' Tries ACCESSORIES_0 through ACCESSORIES_9 in the temp folder and saves to the
                ' first one that FileInUse reports as free. If all ten are busy, a message is
                ' shown and nothing is opened.
                ProjArchiv = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "ACCESSORIES_" & CStr(fname) & ".XLSX"

                If FileInUse(ProjArchiv) = False Then
                    .SaveAs(ProjArchiv)
                    Exit For
                ElseIf fname = 9 Then
                    MsgBox("Cannot open the ouput file:" & vbCr &
                           "Please close some of the open " & ProjArchiv & " files")
                    Exit Sub
                End If
            Next

        End With

        ' ProjArchiv still holds the path just saved, and that path is handed to a new process to
        ' open the workbook.
        Dim PrintReport As New System.Diagnostics.Process()
        PrintReport.StartInfo = New System.Diagnostics.ProcessStartInfo(ProjArchiv)
        PrintReport.Start()

    End Sub

#End Region

End Class
