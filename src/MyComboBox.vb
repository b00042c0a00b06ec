' Sizes the drop-down list of a variable-height owner-drawn combo box to fit the per-item heights
' stored through the ItemHeight indexer. When the open list first sends its color message, WndProc
' records the list window handle, sums the heights and resizes that window in place. Closing the
' drop-down clears the handle so the next opening resizes again.
Option Explicit On

''' <summary>
''' Customized version of ComboBox
''' </summary>
''' <remarks></remarks>
Friend Class MyComboBox : Inherits System.Windows.Forms.ComboBox

    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Private Declare Sub SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer)

    Private Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure

    Private Const SWP_NOZORDER As Integer = 4
    Private Const SWP_NOACTIVATE As Integer = 16
    Private Const SWP_FRAMECHANGED As Integer = 32
    Private Const SWP_NOOWNERZORDER As Integer = 512
    Private Const WM_CTLCOLORLISTBOX As Integer = 308

    ''' <summary>
    ''' Nonzero while an open drop-down has been resized, which stops later color messages from
    ''' resizing it again.
    ''' </summary>
    Private _hwndDropDown As Integer = 0
    Private x_My_Items_Height() As Integer

    <System.Diagnostics.DebuggerStepThrough()> _
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim r As RECT
        Dim iHeightTmp As Integer
        Dim i As Short

        If Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable _
        AndAlso m.Msg = WM_CTLCOLORLISTBOX _
        AndAlso _hwndDropDown = 0 Then
            ' For this message lParam carries the list window handle; its screen rectangle
            ' supplies the position SetWindowPos keeps.
            _hwndDropDown = m.LParam.ToInt32
            Call GetWindowRect(_hwndDropDown, r)

            ' The height is 3 plus each stored item height, so items of 15, 15 and 20 give a
            ' 53-pixel list at DropDownWidth.
            iHeightTmp = 3
            For i = 0 To Me.Items.Count - 1
                ' Every item needs a height set through ItemHeight first.
                iHeightTmp += x_My_Items_Height(i)
            Next
            Call SetWindowPos(_hwndDropDown, 0, r.Left, r.Top, Me.DropDownWidth, iHeightTmp, SWP_NOOWNERZORDER Or SWP_FRAMECHANGED Or SWP_NOACTIVATE Or SWP_NOZORDER)
        End If
        MyBase.WndProc(m)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub OnDropDownClosed(ByVal e As System.EventArgs)
        If Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable Then
            _hwndDropDown = 0
        End If
        MyBase.OnDropDownClosed(e)
    End Sub

    Default Friend Overloads Property ItemHeight(ByVal Index As Short) As Integer
        Get
            ' Items with no stored height read as 0.
            If x_My_Items_Height Is Nothing _
            OrElse Index > UBound(x_My_Items_Height) Then
                ItemHeight = 0
            Else
                ItemHeight = x_My_Items_Height(Index)
            End If
        End Get
        Set(ByVal value As Integer)
            ' Grows the array to reach Index, keeping earlier heights; skipped slots hold 0.
            If x_My_Items_Height Is Nothing _
            OrElse Index > UBound(x_My_Items_Height) Then
                ReDim Preserve x_My_Items_Height(Index)
            End If
            x_My_Items_Height(Index) = value
        End Set
    End Property

End Class
