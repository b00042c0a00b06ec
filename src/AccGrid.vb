Imports SpreadsheetLight

''' <summary>
''' Accessory grid of the old accessory table (sheet ACCESSORYES, AccLins) for the series that
''' MainProg.ASKACSORIES does not send to AccGrid_NEW; same layout and jobs as its copies
''' AccGrid_NEW and AccGrid_MELREMEX. Pieces are stored at the record number CodAcc =
''' INTERNAL_CODE - 2, the index the offer's name and price lookups use.
''' </summary>
''' <remarks>
''' A record is listed when it fits the unit of the current position:
''' * its size pair for the series: SIZE1CRR/SIZE2CRR (CRR, CRR_ECM), SIZE1SK/SIZE2SK (SK, SKECM),
'''   SIZE1MT/SIZE2MT (MTL), SIZE1CCN/SIZE2CCN (CCN, CCN_ECM), SIZE1FSL/SIZE2FSL (CRSO, CRS_ECM),
'''   SIZE1/SIZE2 (the other series). SIZE1 empty: not for this series; 0: every size; else the
'''   model size mdIdx lies in SIZE1..SIZE2 (SIZE2 empty or 0: SIZE1 only);
''' * for GARREREL, its part code (PARTE) has a nonzero price in SorteList_PRICES.
''' </remarks>
Friend Class AccGrid
    Const ColSelection As Short = 0, colQ As Short = 1
    Dim CLICKSTOP As Boolean = True ' code is writing cells: the cell events do nothing
    Dim PressedKey_AtLoad As Integer
    Dim msg1, Msg2 As String

    ' Runs at every ShowDialog of the default instance, so the grid refills each time.
    Private Sub AccGrid_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PressedKey_AtLoad = Parm.PressedKey
        Parm.PressedKey = 31111 ' closing by the X counts as Exit
        CLICKSTOP = True
        Cmd_AccGridAll.Visible = User_Internal
        Label1.Text = ""
        SetFormIcon(Me)
        FrameParm(19)
        GroupBox1.Text = FramLin() & "  --  " & SelectedModelName & "  " & ExecNam(inp(ActualPos).Esecuz) & If(inp(ActualPos).NumOfCoils = 1, " [2T]", " [4T]")
        Dim heads() As String = Split("-@" & FramLin(), "@") ' "Q@Type@Descr"
        g.Columns(0).HeaderText = heads(0) : g.Columns(1).HeaderText = heads(1)
        g.Columns(2).HeaderText = heads(2) : g.Columns(4).HeaderText = heads(3)
        msg1 = FramLin()
        Msg2 = FramLin()
        FillData()
        TellTotalItemsSelected()
        CLICKSTOP = False
        If AccGridNumOfItems <= 0 Then
            MsgBox("ACCESSORY DATA NOT FOUND")
            Initialize_AccSelected()
            Parm.PressedKey = PressedKey_AtLoad ' no Exit prompt: the main loop skips the page
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Lists the records that fit (AccGridNumOfItems, AcsoryRecno, AcsorySIGLA, a row each with
    ''' its stored pieces), gives every record its reason in Why_Not_Included ("OK" when listed)
    ''' and zeroes the pieces of the others. AccessoriesFillData runs it without showing the form.
    ''' </summary>
    Friend Sub FillData()
        g.Rows.Clear()
        AccGridNumOfItems = 0
        For rec = 1 To NumAcc
            Why_Not_Included(rec) = WhyNotListed(AccLins(rec))
            If Why_Not_Included(rec) <> "OK" Then
                Set_Accessory_Pieces(rec, 0)
            Else
                AccGridNumOfItems += 1
                AcsoryRecno(AccGridNumOfItems) = rec
                AcsorySIGLA(AccGridNumOfItems) = AccLins(rec).SIGLA
                Dim Q As Short = Give_Acc_Pieces(rec)
                g.Rows.Add(If(Q > 0, LblChecked.Image, LblUnchecked.Image), Q, AccLins(rec).SIGLA, AccLins(rec).PARTE, AccLins(rec).DESCR)
            End If
        Next
    End Sub

    Private Function WhyNotListed(ByRef A As AccLinData) As String
        Dim S1, S2 As String
        If A.INTERNAL_CODE <= 0 Then Return "no record"
        If IS_CRR() Or IS_CRR_ECM() Then
            S1 = A.SIZE1CRR : S2 = A.SIZE2CRR
        ElseIf IS_SK() Or IS_SKECM() Then
            S1 = A.SIZE1SK : S2 = A.SIZE2SK
        ElseIf IS_MTL() Then
            S1 = A.SIZE1MT : S2 = A.SIZE2MT
        ElseIf IS_CCN() Or IS_CCN_ECM() Then
            S1 = A.SIZE1CCN : S2 = A.SIZE2CCN
        ElseIf IS_CRSO() Or IS_CRS_ECM() Then
            S1 = A.SIZE1FSL : S2 = A.SIZE2FSL
        Else
            S1 = A.SIZE1 : S2 = A.SIZE2
        End If
        If Trim(S1) = "" Then Return "other series"
        If Val(S2) = 0 Then S2 = S1
        If Val(S1) > 0 AndAlso (mdIdx < Val(S1) Or mdIdx > Val(S2)) Then Return "other size"
        If IsUser("GARREREL") AndAlso Not (SorteList_PRICES.ContainsKey(A.PARTE) AndAlso Val(SorteList_PRICES(A.PARTE)) <> 0) Then Return "no price"
        Return "OK"
    End Function

    ' Stores the pieces of a grid row and shows them (quantity and check image).
    Private Sub SetRow(ByVal RowIndex As Integer, ByVal Q As Integer)
        CLICKSTOP = True
        Set_Accessory_Pieces(AcsoryRecno(RowIndex + 1), Q)
        g.Rows(RowIndex).Cells(colQ).Value = Q
        g.Rows(RowIndex).Cells(ColSelection).Value = If(Q > 0, LblChecked.Image, LblUnchecked.Image)
        TellTotalItemsSelected()
        CLICKSTOP = False
    End Sub

    ' A row with pieces is cleared; a row without gets the number of units of the position.
    Private Sub OnChkBoxClick(ByVal RowIndex As Integer)
        If CLICKSTOP Then Exit Sub
        SetRow(RowIndex, If(Give_Acc_Pieces(AcsoryRecno(RowIndex + 1)) > 0, 0, inp(ActualPos).NumUnit))
    End Sub

    Private Sub g_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles g.CellClick
        If e.ColumnIndex = ColSelection AndAlso e.RowIndex >= 0 Then OnChkBoxClick(e.RowIndex)
    End Sub

    ' A typed quantity; a negative or non-numeric one becomes 0.
    Private Sub g_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles g.CellValueChanged
        If e.ColumnIndex <> colQ OrElse e.RowIndex < 0 OrElse CLICKSTOP Then Exit Sub
        SetRow(e.RowIndex, Math.Max(0, CInt(Val(g.Rows(e.RowIndex).Cells(colQ).Value))))
    End Sub

    Private Sub TellTotalItemsSelected()
        Dim n As Integer = 0
        For I = 1 To AccGridNumOfItems
            If IsAccSelected(AcsoryRecno(I)) Then n += 1
        Next
        ToolStripStatusLabel1.Text = If(n > 0, msg1 & Str(n), Msg2)
    End Sub

    Private Sub CmdClearAll_Click(sender As Object, e As EventArgs) Handles CmdClearAll.Click
        If MsgBox("Cancel the selection of accesories?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Ok Then Exit Sub
        For r = 0 To g.Rows.Count - 1
            SetRow(r, 0)
        Next
    End Sub

    Private Sub Cmd_AccGridAll_Click(sender As Object, e As EventArgs) Handles Cmd_AccGridAll.Click
        Me.Cursor = Cursors.WaitCursor
        AccGrgAll.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Cmd_NEXT_Click(sender As Object, e As EventArgs) Handles Cmd_NEXT.Click
        SetReqNextStep(1, Me)
    End Sub

    Private Sub Cmd_BACK_Click(sender As Object, e As EventArgs) Handles Cmd_BACK.Click
        SetReqNextStep(2, Me)
    End Sub

    Private Sub CmdInizio_Click(sender As Object, e As EventArgs) Handles CmdInizio.Click
        SetReqNextStep(3, Me)
    End Sub

    Private Sub Cmd_EXIT_Click(sender As Object, e As EventArgs) Handles Cmd_EXIT.Click
        Parm.PressedKey = 31111
        Close()
    End Sub

    ' Enter = Next, Esc = Back, Space toggles a row in the selection column.
    Private Sub AccGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Escape
                e.SuppressKeyPress = True
                Parm.PressedKey = If(e.KeyCode = Keys.Enter, 4, 10)
                Close()
            Case Keys.Space
                If g.CurrentCell IsNot Nothing AndAlso g.CurrentCell.ColumnIndex = ColSelection Then OnChkBoxClick(g.CurrentCell.RowIndex)
        End Select
    End Sub

    ' The Exit button or the X asks first (No keeps the form open); any other close rebuilds the
    ' stored pieces of the position from the grid's quantities.
    Private Sub AccGrid_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            e.Cancel = MsgBox("EXIT?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes
            Exit Sub
        End If
        g.EndEdit()
        Initialize_AccSelected()
        For I = 1 To AccGridNumOfItems
            Set_Accessory_Pieces(AcsoryRecno(I), Val(g.Rows(I - 1).Cells(colQ).Value))
        Next
    End Sub

    Private Sub AccGrid_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then ExitProg()
    End Sub

    ' The listed rows to %TEMP%\ACCESSORIES_<0-9>.XLSX (the first not in use), opened by the shell:
    ' row 3 the program version, row 4 the title, from row 6 code no., type and description.
    Private Sub CmdExcel_Click(sender As Object, e As EventArgs) Handles CmdExcel.Click
        Dim xlsx As New SLDocument, st(1) As SLStyle
        For i = 0 To 1
            st(i) = xlsx.CreateStyle()
            st(i).SetFont("Calibri", 12)
            st(i).Font.Bold = True
            st(i).SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            st(i).SetHorizontalAlignment(If(i = 0, DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left, DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Center))
            st(i).SetWrapText(True)
        Next
        xlsx.SetCellValue(3, 3, "PROGRAM VERSION:   " & PROGRAM_VERSION_TO_PRINTER)
        xlsx.SetCellValue(4, 3, GroupBox1.Text)
        xlsx.SetCellStyle(3, 3, 4, 3, st(0))
        For r = 0 To g.Rows.Count - 1
            xlsx.SetCellValue(r + 6, 1, CStr(g.Rows(r).Cells(3).Value)) : xlsx.SetCellStyle(r + 6, 1, st(1))
            xlsx.SetCellValue(r + 6, 2, CStr(g.Rows(r).Cells(2).Value)) : xlsx.SetCellStyle(r + 6, 2, st(1))
            xlsx.SetCellValue(r + 6, 3, CStr(g.Rows(r).Cells(4).Value)) : xlsx.SetCellStyle(r + 6, 3, st(0))
        Next
        xlsx.AutoFitColumn(1, 3)
        For k = 0 To 9
            ProjArchiv = My.Computer.FileSystem.SpecialDirectories.Temp & "\ACCESSORIES_" & CStr(k) & ".XLSX"
            If Not FileInUse(ProjArchiv) Then Exit For
            If k = 9 Then
                MsgBox("Cannot open the ouput file:" & vbCr & "Please close some of the open " & ProjArchiv & " files")
                Exit Sub
            End If
        Next
        xlsx.SaveAs(ProjArchiv)
        XLSX_SHOW_FILE()
    End Sub

    ' Recentres on every layout pass.
    Private Sub AccGrid_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        SetBounds(Screen.GetBounds(Me).X + (Screen.GetBounds(Me).Width - Width) / 2, Screen.GetBounds(Me).Y + (Screen.GetBounds(Me).Height - Height) / 2, Width, Height, BoundsSpecified.Location)
    End Sub
End Class
