' Event handlers and helpers for the AskMobil form that manage its selection lists and start the
' accessories step. A foreground-window check compares handles. The combo handlers record the
' selected index for three specific lists, and one routine owner-draws combo items. A mouse-move
' handler shows per-item tooltips on the made-to-order accessories list. The accessories button
' checks the current calculation, builds a confirmation message from the selected product data
' and, on confirmation, sets AccesoriesSelection and requests the next step.
Imports PELNEDOR.ASKMOBIL_UTIL
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.IntPtr

Partial Class AskMobil
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when the window in the foreground is not this form, by comparing the
    ''' GetForegroundWindow handle with Me.Handle.
    ''' </summary>
    Private Function This_is_not_active_window() As Boolean
        Dim lpClassName As String = Space(255)
        Dim hWnd_actual_wind As Long
        Dim hWnd_this_wnd As Long

        hWnd_actual_wind = GetForegroundWindow()
        hWnd_this_wnd = Me.Handle

        If hWnd_actual_wind <> hWnd_this_wnd Then
            This_is_not_active_window = True
        Else
            This_is_not_active_window = False
        End If
    End Function


    ''' <summary>
    ''' Hides the checked list whenever it loses focus. The flag becomes True only when focus moved
    ''' to the dropdown button; any other destination resets it to False.
    ''' </summary>
    Private Sub CHECKED_COMBO_LIST_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKCOMBO_LIST2.Leave
        CKCOMBO_LIST2.Visible = False
        If Me.ActiveControl Is CHECKED_COMBO_BTN_DROPDOWN Then
            CHECKED_COMBO_LISTLostFocus = True
            Exit Sub
        End If
        CHECKED_COMBO_LISTLostFocus = False
    End Sub

    Private Sub ModelsByCoil_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModelsByCoil.SelectionChangeCommitted
        ' The Tag holds a list index. Only the fan type, ResaMax and speed lists store their
        ' selection; changes in any other list are ignored here.
        Dim lst As MyComboBox = sender
        Dim k As Integer

        k = CInt(lst.Tag)
        If k = idxFanType Then
            Actual_FanType_SelectedIndex = lst.SelectedIndex
        End If
        If k = idxResaMax Then Actual_ResaMax_SelectedIndex = lst.SelectedIndex
        If k = idxSpeed Then Actual_Speed_SelectedIndex = lst.SelectedIndex
    End Sub

    Private Sub LST_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim lst As MyComboBox = sender
        ' An Index of -1, meaning no item, draws nothing.
        If e.Index >= 0 Then
            Dim text As String = lst.Items(e.Index)
            Dim flags As TextFormatFlags
            e.DrawBackground()
            ' The closed combo and its edit area get single-line text cut with an ellipsis. Rows
            ' in the open dropdown get a black border and text inset 6 pixels on each side,
            ' centred vertically.
            If Not lst.DroppedDown Or (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then
                ' draw ComboBox control item
                flags = TextFormatFlags.EndEllipsis
                TextRenderer.DrawText(e.Graphics, text, e.Font, e.Bounds, e.ForeColor, flags)
            Else
                ' draw ComboBox list item
                Using borderPen As New Pen(System.Drawing.Color.Black, 1)
                    e.Graphics.DrawRectangle(borderPen, e.Bounds)
                End Using
                Using f As StringFormat = New StringFormat
                    f.LineAlignment = StringAlignment.Center
                    f.Alignment = StringAlignment.Near
                    Using textBrush As New SolidBrush(e.ForeColor)
                        e.Graphics.DrawString(text, e.Font, textBrush, CType(Rectangle.Inflate(e.Bounds, -6, 0), RectangleF), f)
                    End Using
                End Using
            End If
        End If
    End Sub

    Private Sub MTO_ACCESSORIES_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MTO_ACCESSORIES.MouseMove
        ' The special-order tooltips are shown only for the MELREMEX user.
        If IsUser("MELREMEX") Then
            Dim Help_txt As String
            Dim idx, p As Integer
            idx = MTO_ACCESSORIES.IndexFromPoint(e.Location)
            ' IndexFromPoint returns NoMatches when the pointer is over empty space below the last
            ' item. That case falls to the Else branch and clears the tooltip.
            If idx <> ListBox.NoMatches AndAlso idx < MTO_ACCESSORIES.Items.Count Then
                ' DescrOfVERSION_MT is indexed from 1. For example, the third item has idx 2 and
                ' so p 3.
                p = idx + 1 'p is the position in the list, starting with 1
                Help_txt = DescrOfVERSION_MT(p)
                ' The tooltip is set only when its text changes, so it is not reassigned on every
                ' mouse move.
                If toolTip.GetToolTip(MTO_ACCESSORIES) <> Help_txt Then toolTip.SetToolTip(MTO_ACCESSORIES, Help_txt)
            Else
                ToolTip1.Hide(MTO_ACCESSORIES)
                toolTip.SetToolTip(MTO_ACCESSORIES, "")
            End If
        End If
    End Sub

    Private Sub CmdAccessories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccessories.Click
        Dim Question, selected_model, FanTypeName As String
        Dim help_str As String
        Dim when_VERIFICA_PANORAMICA_type As String
        Dim when_VERIFICA_type As String

        Dim Err As MsgBoxStyle

        FanTypeName = lst(idxFanType).SelectedItem.ToString

        Question = "The accessories will be presented, " & _
                       "for the product line: " & Chr(13) & _
                       "     " & FanTypeName & Chr(13)

        ' Accessories need exactly one position. Any other count shows a critical message and
        ' stops.
        If InOff.NumOfPositions <> 1 Then
            help_str = lbl(idxPosizsList).Text
            Question = "The """ & help_str & """ list must contain only one position." & Chr(13)
            Question = Question & "You have to set up a new calculation with a single position."
            Err = MsgBoxStyle.Critical
            MsgBox(Question, Err)
            Exit Sub
        End If

        SelectedEsecuzName = ""
        ' These calls run before the names are read, because the message below is built from the
        ' names they fill in.
        Give_SelectedEsecuzName()
        Give_Selected_NumOfCoils_Name()
        Give_SelectedMotorTypeName()
        Question = Question & "     " & SelectedMotorTypeName & Chr(13)
        Question = Question & "     " & Trim(Selected_NumOfCoils_Name) & Chr(13)
        Question = Question & "     " & Trim(SelectedEsecuzName) & Chr(13)

        ' DefaultButton2 makes Cancel the default, so pressing Enter does not start the step.
        Err = MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2
        when_VERIFICA_type = s36.TIPO_CALCOLO & " = " & s36.Verifica
        when_VERIFICA_PANORAMICA_type = s36.TIPO_CALCOLO & " = " & s36.Verifica_PANORAMICA

        ' ResaMax -1 means a single chosen size. That size is stored in AccesoriesSelection_Size,
        ' and the message explains how to get all sizes.
        If inp(ActualPos).ResaMax = -1 Then
            AccesoriesSelection_Size = inp(ActualPos).ResaMaxModel
            selected_model = lst(idxResaMaxModel).SelectedItem.ToString
            Question = Question & "for the following size: " & Chr(13) & _
                    "     " & selected_model & Chr(13)

            Question = Question & "To have the accessories for all sizes, you must select" & Chr(13) & _
                       "     " & when_VERIFICA_PANORAMICA_type
        ElseIf inp(ActualPos).ResaMax = -2 Then
            AccesoriesSelection_Size = -1
            InsModels()

            help_str = ""
            For i As Short = 0 To lst(idxResaMaxModel).Items.Count - 1
                help_str = help_str & "     " & lst(idxResaMaxModel).Items(i).ToString & Chr(13)
            Next i

            Question = Question & "for the following sizes: " & Chr(13) & _
                       help_str

            Question = Question & "To have the accessories for one single size, you must select" & Chr(13) & _
                       "     " & when_VERIFICA_type & Chr(13) & _
                       "and choose the desired size."
        Else
            ' Any other ResaMax value replaces the whole message, including the product line
            ' header, with guidance on the two calculation types. It then exits without starting
            ' the step.
            Question = "To have the accessories for all sizes, you must select" & Chr(13) & _
                      "     " & when_VERIFICA_PANORAMICA_type & Chr(13)
            Question = Question & "To have the accessories for one single size, you must select" & Chr(13) & _
                       "     " & when_VERIFICA_type & Chr(13) & _
                       "and choose the desired size."
            Err = MsgBoxStyle.Critical
            MsgBox(Question, Err)
            Exit Sub
        End If

        ' Only a result other than Cancel, which here means OK, sets AccesoriesSelection and calls
        ' SetReqNextStep with 1.
        If (MsgBox(Question, Err) <> MsgBoxResult.Cancel) Then
            AccesoriesSelection = True
            Call SetReqNextStep(1, Me)
        End If
    End Sub

End Class
