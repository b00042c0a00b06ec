' Shows the numbered positions held in `inp` (1 to `InOff.NumOfPositions`) in a three-column grid
' and lets the user delete, reorder, revise or add a position. Every edit works on the shared
' `inp` and `Values_For_Proj_Saving` arrays first; then `FillList` rebuilds the grid from them and
' `ButtonText` refreshes the caption and buttons. `ActualPos` (1-based) and `GRow` (0-based grid
' row) track the same selected position and are kept one apart. Leaving the form is signalled
' through `Parm.PressedKey`: load sets it to 31111, and each button or key that closes the form
' changes it before calling `Close`. When the user closes the window while the load value is still
' there, the form asks for confirmation and then ends the program.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing

Public Class AskMoreGrid
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Guard flag: -1 while code changes the grid, 0 otherwise. Any nonzero value counts as True in
    ''' the `If CLICKSTOP` tests, so the selection and click handlers ignore the events the code
    ''' itself raises.
    ''' </summary>
    Dim CLICKSTOP As Short
    Dim GRow As Short
    Dim Frame1_Text As String
    Dim CmdDelPos_ToolTip As String
    Dim CmdNewPos_ToolTip As String
    Dim CmdPosDown_ToolTip As String
    Dim CmdPosUp_ToolTip As String
    Dim CmdPosRevision_ToolTip As String
    ''' <summary>
    ''' Created once by `FillList` and reused on every rebuild; it is disposed when the form closes.
    ''' </summary>
    Dim RowsFont As Font

#Region " form evens"
    Private Sub AskMoreGrid_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.lst.Dispose()
        ' `RowsFont` stays Nothing if the form closes before `FillList` has run, hence the test.
        If RowsFont IsNot Nothing Then RowsFont.Dispose()
        Me.Dispose()
    End Sub

    Private Sub AskMoreGrid_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        SetFormIcon(Me)
        ' Events raised while the grid is first filled are ignored until the flag is cleared at
        ' the end of load.
        CLICKSTOP = -1
        Me.KeyPreview = True
        ' The closing handlers compare against this value to tell a window close with no button
        ' pressed from a close started by the form's own buttons or keys.
        Parm.PressedKey = 31111
        Call FillList()
        Call Tool_Tip2_Start()
        ' The six `FramLin` calls after `FrameParm(56)` fill the caption and tooltip fields in
        ' this order, so their sequence must match.
        FrameParm(56)
        Frame1_Text = FramLin()
        CmdDelPos_ToolTip = FramLin()
        CmdNewPos_ToolTip = FramLin()
        CmdPosDown_ToolTip = FramLin()
        CmdPosUp_ToolTip = FramLin()
        CmdPosRevision_ToolTip = FramLin()
        ' Must follow `FillList`, because it reads the cells of row `GRow`, which `FillList`
        ' selects.
        Call ButtonText()
        CLICKSTOP = 0
    End Sub
#End Region

#Region " List box and buttons"
    Private Sub FillList()
        Dim n As Short
        Dim i As Short
        Dim x As String
        '----------------
        CLICKSTOP = -1
        '
        lst.ColumnCount = 3
        ' Clearing the rows first lets every edit handler call this method again to rebuild the
        ' grid from the arrays.
        lst.RowCount = 0
        lst.BackgroundColor = Color.White
        lst.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        With lst.ColumnHeadersDefaultCellStyle
            .Font = New Font(lst.Font, FontStyle.Bold)
            .WrapMode = DataGridViewTriState.True
            .Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        lst.ColumnHeadersHeight = 32
        ' Cells can't be edited by the user; the grid only displays positions and picks one.
        lst.EditMode = DataGridViewEditMode.EditProgrammatically
        lst.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        lst.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
        lst.CellBorderStyle = DataGridViewCellBorderStyle.Single
        lst.GridColor = Color.Black
        lst.DefaultCellStyle.BackColor = Color.White
        lst.RowHeadersVisible = False
        lst.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        lst.MultiSelect = False

        With lst.RowsDefaultCellStyle
            .WrapMode = DataGridViewTriState.True
            .BackColor = Color.White
            ' A single font shared by all rebuilds, so repeated calls don't create new fonts.
            If RowsFont Is Nothing Then RowsFont = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
            .Font = RowsFont
        End With
        Dim m As DataGridViewCell

        For i = 0 To lst.ColumnCount - 1
            m = New DataGridViewTextBoxCell
            m.Style.BackColor = Color.White
            m.Style.WrapMode = DataGridViewTriState.False
            m.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            lst.Columns(i).CellTemplate = m
        Next

        ' Splits the width 10:10:80 out of 105. For a client width of 840 the columns get 80, 80
        ' and 640, kept as the fill weights: the columns fill the whole width 10:10:80.
        lst.Columns(0).Width = CInt(10 * lst.ClientSize.Width / 105)
        lst.Columns(1).Width = CInt(10 * lst.ClientSize.Width / 105)
        lst.Columns(2).Width = CInt(80 * lst.ClientSize.Width / 105)
        For i = 0 To lst.ColumnCount - 1 : lst.Columns(i).FillWeight = lst.Columns(i).Width : Next

        'Header
        FrameParm(3)
        x = FramLin()
        Me.Label1.Text = x
        '
        lst.Columns(0).HeaderText = FramLin()
        lst.Columns(1).HeaderText = FramLin()
        lst.Columns(2).HeaderText = FramLin()
        'fill lines
        For n = 1 To InOff.NumOfPositions
            ' Each row is the 1-based position number, `NumUnit` and `Posiz`, joined with tabs and
            ' split back into three cells, so a tab inside either value would spread the text over
            ' extra cells.
            x = n & vbTab & inp(n).NumUnit & vbTab & inp(n).Posiz
            lst.Rows.Add(Split(x, vbTab))
        Next
        '
        GRow = ActualPos - 1 : If GRow < 0 Then GRow = 0
        If GRow > lst.RowCount - 1 Then GRow = lst.RowCount - 1
        ActualPos = GRow + 1
        lst.Rows(GRow).Selected = True
        lst.CurrentCell = lst.Rows(GRow).Cells(0)
        '
        CLICKSTOP = 0
    End Sub
    '-------------------------------------------
    Private Sub ButtonText()
        Dim Str1 As String
        Dim Str2 As String
        ' The caption shows the number in column 0 and the `Posiz` text in column 2 of the current
        ' row.
        Str1 = " " & lst.Rows(GRow).Cells(0).Value
        Str2 = CStr(lst.Rows(GRow).Cells(2).Value)
        Me.Frame1.Text = "pos.: " & Str1 & " (Rif= " & Str2 & ")"
        ' With fewer than two positions there is nothing to delete or swap, so those three buttons
        ' are disabled. Adding and revising stay available.
        If InOff.NumOfPositions < 2 Then
            CmdDelPos.Enabled = False
            CmdPosDown.Enabled = False
            CmdPosUp.Enabled = False
        Else
            CmdDelPos.Enabled = True
            CmdPosDown.Enabled = True
            CmdPosUp.Enabled = True
        End If
    End Sub
    '-------------------------------------------
    Private Sub CmdDelPos_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDelPos.Click
        Dim n As Short
        Dim j As Short
        ' The last remaining position can't be deleted.
        If InOff.NumOfPositions > 1 Then
            ActualPos = lst.SelectedRows(0).Index + 1
            ' Moves every later entry down one slot in both arrays, columns 1 to 20. For example,
            ' with 5 positions and row 2 deleted, entries 3 to 5 move to 2 to 4. The count then
            ' drops to 4, so the old slot 5 is no longer shown.
            For n = ActualPos + 1 To InOff.NumOfPositions
                inp(n - 1) = inp(n)
                For j = 1 To 20
                    Values_For_Proj_Saving(n - 1, j) = Values_For_Proj_Saving(n, j)
                Next j
            Next n
            InOff.NumOfPositions = InOff.NumOfPositions - 1
            ' If the deleted entry was the last one, the selection moves to the new last position
            ' before the rebuild.
            If ActualPos > InOff.NumOfPositions Then ActualPos = InOff.NumOfPositions
            lst.RowCount = 0
            Call FillList()
            '
            GRow = lst.SelectedRows(0).Index
            ActualPos = GRow + 1
            Call ButtonText()
        End If
    End Sub
    '-------------------------------------------
    Private Sub CmdPosDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdPosDown.Click
        Dim l As Short
        ActualPos = lst.SelectedRows(0).Index + 1
        ' The last position can't move down.
        If ActualPos < InOff.NumOfPositions Then
            ' Slot `NumOfPositions + 1` in `inp` and row 0 of `Values_For_Proj_Saving` act as
            ' scratch space for the swap. For example, position 3 of 5 swaps with 4, using
            ' `inp(6)` as the temporary slot.
            inp(InOff.NumOfPositions + 1) = inp(ActualPos)
            inp(ActualPos) = inp(ActualPos + 1)
            inp(ActualPos + 1) = inp(InOff.NumOfPositions + 1)
            For l = 1 To 20
                Values_For_Proj_Saving(0, l) = Values_For_Proj_Saving(ActualPos, l)
                Values_For_Proj_Saving(ActualPos, l) = Values_For_Proj_Saving(ActualPos + 1, l)
                Values_For_Proj_Saving(ActualPos + 1, l) = Values_For_Proj_Saving(0, l)
            Next l
            ' The selection follows the moved entry, so `FillList` reselects it at its new row.
            ActualPos = ActualPos + 1
            GRow = ActualPos - 1
            Call FillList()
            Call ButtonText()
        End If
    End Sub
    '-------------------------------------------
    Private Sub CmdPosUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdPosUp.Click
        Dim l As Short
        ActualPos = lst.SelectedRows(0).Index + 1
        ' The first position can't move up. Otherwise this mirrors the move down, swapping with
        ' the previous entry through the same scratch slots.
        If ActualPos > 1 Then
            inp(InOff.NumOfPositions + 1) = inp(ActualPos)
            inp(ActualPos) = inp(ActualPos - 1)
            inp(ActualPos - 1) = inp(InOff.NumOfPositions + 1)
            For l = 1 To 20
                Values_For_Proj_Saving(0, l) = Values_For_Proj_Saving(ActualPos, l)
                Values_For_Proj_Saving(ActualPos, l) = Values_For_Proj_Saving(ActualPos - 1, l)
                Values_For_Proj_Saving(ActualPos - 1, l) = Values_For_Proj_Saving(0, l)
            Next l
            ActualPos = ActualPos - 1
            GRow = ActualPos - 1
            Call FillList()
            Call ButtonText()
        End If
    End Sub
    '--------------------
    Private Sub CmdNewPos_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNewPos.Click
        ' Appends a slot after the last position and starts it with the previous entry's data. The
        ' form then closes with `IsNewPosRequested` set, so the rest of the program can fill the
        ' new position in.
        InOff.NumOfPositions = InOff.NumOfPositions + 1
        ActualPos = InOff.NumOfPositions
        Parm.PressedKey = 4
        Parm.Fase = 4
        inp(ActualPos) = inp(ActualPos - 1)
        IsNewPosRequested = True
        Me.Close()
    End Sub
    '--------------------
    Private Sub CmdPosRevision_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdPosRevision.Click
        ' Records the selected position and closes with -11 in `PressedKey`; nothing in this form
        ' edits the position itself.
        ActualPos = lst.SelectedRows(0).Index + 1
        Parm.PressedKey = -11
        Me.Close()
    End Sub
    '--------------------
    Private Sub AskMoreUnits_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' `KeyPreview` is on, so these keys reach the form even while the grid has focus. Enter
        ' closes with 4, Escape with 10, and Shift alone does nothing.
        Select Case KeyCode
            Case 16 'shift
            Case 13 ' Return
                eventArgs.Handled = True : Parm.PressedKey = 4
                Me.Close()
            Case 27 ' Escape
                eventArgs.Handled = True : Parm.PressedKey = 10
                Me.Close()
        End Select
    End Sub
    '-----------------------------------
    Private Sub AskMoreUnits_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        '-----------------------------
        If KeyAscii = 9 Then KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub grd_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles lst.CellClick
        If CLICKSTOP Then Exit Sub
        ' A row index of -1 means the column header was clicked, which has no position.
        If e.RowIndex < 0 Then Exit Sub
        CLICKSTOP = -1 : GRow = e.RowIndex : ActualPos = GRow + 1
        Call ButtonText()
        CLICKSTOP = 0
    End Sub
    Private Sub lst_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst.SelectionChanged
        If CLICKSTOP Then Exit Sub
        CLICKSTOP = -1
        ' If no row is selected, `SelectedRows(0)` throws. The handler then leaves `GRow` and
        ' `ActualPos` unchanged but still clears the guard.
        Try
            GRow = lst.SelectedRows(0).Index
            ActualPos = GRow + 1
            Call ButtonText()
        Catch ex As Exception

        End Try
        CLICKSTOP = 0
    End Sub

    Private Sub Cmd11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Next.Click
        SetReqNextStep(1, Me)
    End Sub

    Private Sub Cmd12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Back.Click
        SetReqNextStep(2, Me)
    End Sub

    Private Sub Cmd14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Exit.Click
        If MsgBox("EXIT?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
            ' Changing `PressedKey` before `Close` keeps `FormClosing` from asking the same
            ' question a second time.
            Parm.PressedKey = 4
            Me.Close()
            ExitProg()
        End If
    End Sub
    Private Sub CmdInizio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInizio.Click
        SetReqNextStep(3, Me)
    End Sub
    Private Sub _FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs after the `FormClosing` check below has let the close go ahead. Under the same
        ' condition, the program exits.
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            ExitProg()
        End If
    End Sub
    Private Sub AskMoreGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user-initiated close while `PressedKey` still holds the load value asks for
        ' confirmation. Answering anything but Yes cancels the close and keeps the form open.
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            If MsgBox("EXIT?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
                e.Cancel = True
            End If
        End If
    End Sub

    '---------------------------------
#End Region

#Region "Tool Tip 2"
    Dim ToolTip2_Size As Size
    Dim ToolTip2_Text As String
    Private WithEvents toolTip2 As ToolTip
    ''' <summary>
    ''' Creates an owner-drawn tooltip and attaches it to the nine command buttons. `Popup` sizes it
    ''' and `Draw` paints it, both with the same 15-pixel bold font, so the measured size fits the
    ''' drawn text.
    ''' </summary>
    Private Sub Tool_Tip2_Start()
        If components Is Nothing Then components = New System.ComponentModel.Container
        toolTip2 = New ToolTip(components)
        toolTip2.UseFading = False
        toolTip2.OwnerDraw = True
        toolTip2.Active = True
        toolTip2.AutomaticDelay = 500
        toolTip2.ShowAlways = True
        toolTip2.BackColor = Color.LightCyan
        toolTip2.IsBalloon = False

        AddHandler CmdPosRevision.MouseEnter, AddressOf Cmd_MouseEnter
        AddHandler CmdPosUp.MouseEnter, AddressOf Cmd_MouseEnter
        AddHandler CmdPosDown.MouseEnter, AddressOf Cmd_MouseEnter
        AddHandler CmdNewPos.MouseEnter, AddressOf Cmd_MouseEnter
        AddHandler CmdDelPos.MouseEnter, AddressOf Cmd_MouseEnter

        AddHandler Cmd_Exit.MouseEnter, AddressOf Cmd_MouseEnter
        AddHandler CmdInizio.MouseEnter, AddressOf Cmd_MouseEnter
        AddHandler Cmd_Back.MouseEnter, AddressOf Cmd_MouseEnter
        AddHandler Cmd_Next.MouseEnter, AddressOf Cmd_MouseEnter

        AddHandler CmdPosRevision.MouseLeave, AddressOf Cmd_MouseLeave
        AddHandler CmdPosUp.MouseLeave, AddressOf Cmd_MouseLeave
        AddHandler CmdPosDown.MouseLeave, AddressOf Cmd_MouseLeave
        AddHandler CmdNewPos.MouseLeave, AddressOf Cmd_MouseLeave
        AddHandler CmdDelPos.MouseLeave, AddressOf Cmd_MouseLeave

        AddHandler Cmd_Exit.MouseLeave, AddressOf Cmd_MouseLeave
        AddHandler CmdInizio.MouseLeave, AddressOf Cmd_MouseLeave
        AddHandler Cmd_Back.MouseLeave, AddressOf Cmd_MouseLeave
        AddHandler Cmd_Next.MouseLeave, AddressOf Cmd_MouseLeave

    End Sub
    Private Sub Cmd_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        toolTip2.Hide(sender)
    End Sub
    Private Sub Cmd_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Pos As String
        ' Suffix naming the selected position; it is appended for every position button except
        ' New, which has no existing position.
        Pos = " n. " & (lst.SelectedRows(0).Index + 1)
        If sender Is CmdPosRevision Then ToolTip2_Text = CmdPosRevision_ToolTip & Pos
        If sender Is CmdPosUp Then ToolTip2_Text = CmdPosUp_ToolTip & Pos
        If sender Is CmdPosDown Then ToolTip2_Text = CmdPosDown_ToolTip & Pos
        If sender Is CmdNewPos Then ToolTip2_Text = CmdNewPos_ToolTip
        If sender Is CmdDelPos Then ToolTip2_Text = CmdDelPos_ToolTip & Pos
        If sender Is Cmd_Exit Then ToolTip2_Text = "Exit"
        If sender Is CmdInizio Then ToolTip2_Text = "To beginning"
        If sender Is Cmd_Back Then ToolTip2_Text = "Back"
        If sender Is Cmd_Next Then ToolTip2_Text = "OK continue"
        toolTip2_Show(sender)
    End Sub

    Private Sub toolTip2_Show(ByVal sender As Object)
        Dim duration As Integer
        Dim xx_left As Integer
        Dim Xx_position As Integer
        Dim Yy_position As Integer
        Using font As New System.Drawing.Font(Me.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Pixel)
            ToolTip2_Size = TextRenderer.MeasureText(ToolTip2_Text, font)
        End Using

        duration = 10000
        ' Centres the tooltip over the button, then clamps it inside the form's client width. For
        ' example, a 200-wide tip over an 80-wide button at Left 10 gives -100 + 40 = -60. That is
        ' below -10, so it becomes -10 and the tip starts at the form's left edge. For a button at
        ' Left 450, 40 wide, in a 500-wide client, -80 would end at 570, so it becomes 500 - 200 -
        ' 450 = -150.
        Xx_position = -ToolTip2_Size.Width / 2 + sender.Width / 2
        xx_left = sender.Left
        If Xx_position < -xx_left Then
            Xx_position = -xx_left
        ElseIf xx_left + Xx_position + ToolTip2_Size.Width > Me.ClientSize.Width Then
            Xx_position = Me.ClientSize.Width - ToolTip2_Size.Width - xx_left
        End If
        ' A negative Y equal to the tip's height places it directly above the button.
        Yy_position = -ToolTip2_Size.Height
        toolTip2.Show(ToolTip2_Text, sender, Xx_position, Yy_position, duration)
    End Sub
    Private Sub toolTip2_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles toolTip2.Popup
        ' Set the ToolTip size to fit the text.
        Using font As New System.Drawing.Font(Me.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Pixel)
            ' Without this, the owner-drawn tooltip would use the default size computed for its
            ' normal font.
            e.ToolTipSize = TextRenderer.MeasureText(ToolTip2_Text, font)
        End Using
    End Sub
    Private Sub toolTip2_Draw(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs) Handles toolTip2.Draw
        e.DrawBackground()
        e.DrawBorder()
        Using font As New System.Drawing.Font(Me.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Pixel)
            ' Draws the text in blue inside the bounds sized by `Popup`, over the light cyan
            ' background set at creation.
            e.Graphics.DrawString(ToolTip2_Text, font, Brushes.Blue, e.Bounds)
        End Using
        '----------------------------------
    End Sub
#End Region ' Tool Tip 2


End Class
