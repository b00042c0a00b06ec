' Owner-draws a checked list where each row is an active choice, a comment or a disabled entry,
' kept in an integer array parallel to Items. The indexer records a row's type and rewrites its
' text, wrapping disabled rows in square brackets and stripping them when a row turns active.
' OnDrawItem reads the same array to pick each row's look, and rows past the end of the array draw
' as active.
Option Explicit On

''' <summary>
''' Custom CheckedListBox
''' </summary>
''' <remarks></remarks>
Friend Class MyCheckedListBox : Inherits CheckedListBox

    ''' <summary>
    ''' Three types of items:
    '''   -2: Disabled
    '''   0: Active
    '''   -1: Comment
    ''' </summary>
    ''' <remarks></remarks>
    Private xMyItemType() As Integer

    Public Sub New()
        MyBase.new()

        ' Starts with one slot, so row 0 is active until set; the indexer grows the array on
        ' demand, and new slots hold 0, which is Active.
        ReDim xMyItemType(0)
    End Sub

    ''' <summary>
    ''' Item types
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MyItemTypeEnum
        Disabled = -2
        Active = 0
        Comment = -1
    End Enum

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        MyBase.OnDrawItem(e)

        Dim rBox As Rectangle
        Dim rBoxBackColor As Rectangle
        Dim rBoxFull As Rectangle
        Dim rItem As Rectangle
        Dim iRadio As Integer

        If e.Index < 0 OrElse e.Index >= Me.Items.Count Then
            'Invalid index
            Exit Sub
        End If

        ' Each row is split by its height: a row 16 high at X 0 and 200 wide gives a 16x16 square
        ' rBox at the start, a 199x15 outline rBoxFull and a 183x15 text area rItem right of the
        ' square.
        iRadio = e.Bounds.Height
        rBox = New Rectangle(e.Bounds.X, e.Bounds.Y, iRadio, iRadio)
        rBoxBackColor = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, iRadio)
        rBoxFull = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, iRadio - 1)
        rItem = New Rectangle(e.Bounds.X + iRadio, e.Bounds.Y, e.Bounds.Width - iRadio - 1, iRadio - 1)

        Dim rbState As System.Windows.Forms.VisualStyles.RadioButtonState
        If Me.GetItemChecked(e.Index) Then
            rbState = VisualStyles.RadioButtonState.CheckedNormal
        Else
            rbState = VisualStyles.RadioButtonState.UncheckedNormal
        End If

        ' Blanks the square that the base call drew into before the radio button or a row
        ' background goes over it.
        Using br As New SolidBrush(MyBase.BackColor)
            e.Graphics.FillRectangle(br, rBox)
        End Using

        Dim x_Active As Boolean = True
        Dim x_Disabled As Boolean = False
        ' Rows with no slot yet keep the defaults and draw as active.
        If xMyItemType IsNot Nothing AndAlso UBound(xMyItemType) >= e.Index Then
            If xMyItemType(e.Index) = MyItemTypeEnum.Comment Then
                x_Active = False
            ElseIf xMyItemType(e.Index) = MyItemTypeEnum.Disabled Then
                x_Active = False
                x_Disabled = True
            End If
        End If

        If x_Active Then
            ' Active rows get a radio button showing the checked state and only a black frame
            ' around the text area.
            RadioButtonRenderer.DrawRadioButton(e.Graphics, rBox.Location, rbState)
            Using p As New Pen(Color.Black, 1)
                e.Graphics.DrawRectangle(p, rItem)
            End Using
        Else
            ' Comment rows use the whole row width with no radio button, while disabled rows keep
            ' their text in rItem beside a blank square.
            If x_Disabled Then
                Using bBack As New SolidBrush(Color.LightGray), p As New Pen(Color.Black, 1), bText As New SolidBrush(Color.DarkOliveGreen)
                    e.Graphics.FillRectangle(bBack, rBoxBackColor)
                    e.Graphics.DrawRectangle(p, rItem)
                    e.Graphics.DrawString(Me.Items.Item(e.Index), e.Font, bText, rItem)
                End Using
            Else
                Using bBack As New SolidBrush(Color.Snow), p As New Pen(Color.DarkBlue, 1), bText As New SolidBrush(Color.DarkBlue)
                    e.Graphics.FillRectangle(bBack, rBoxBackColor)
                    e.Graphics.DrawRectangle(p, rBoxFull)
                    e.Graphics.DrawString(Me.Items.Item(e.Index), e.Font, bText, rBoxBackColor)
                End Using
            End If
        End If
    End Sub

    Default Public Property Item(ByVal idx As Integer) As MyItemTypeEnum
        Get
            Return CType(xMyItemType(idx), MyItemTypeEnum)
        End Get
        Set(ByVal value As MyItemTypeEnum)
            ' -1234 matches no type, so a newly created slot always counts as a change and its
            ' text is rewritten.
            Dim x_Prev As Integer = -1234
            Dim x_Str As String

            ' Out-of-range indexes are clamped to the first or last row instead of failing.
            If idx < 0 Then
                idx = 0
            End If
            If idx > Me.Items.Count - 1 Then
                idx = Me.Items.Count - 1
            End If
            If xMyItemType Is Nothing OrElse UBound(xMyItemType) < idx Then
                ReDim Preserve xMyItemType(idx)
            Else
                x_Prev = xMyItemType(idx)
            End If

            xMyItemType(idx) = value

            ' Only a change of type touches the text, so setting Disabled twice on an existing
            ' slot does not double the brackets.
            If x_Prev <> value Then
                x_Str = Me.Items.Item(idx)

                ' Active removes at most one leading [ and one trailing ], so [abc] becomes abc;
                ' Comment leaves the text unchanged.
                If value = MyItemTypeEnum.Active Then
                    If Strings.Left(x_Str, 1) = "[" Then
                        x_Str = Mid(x_Str, 2)
                    End If
                    If Strings.Right(x_Str, 1) = "]" Then
                        x_Str = Strings.Left(x_Str, Len(x_Str) - 1)
                    End If
                ElseIf value = MyItemTypeEnum.Disabled Then
                    x_Str = "[" & x_Str & "]"
                End If
                Me.Items.Item(idx) = x_Str
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lets code outside the control raise ItemCheck through the protected OnItemCheck, with the
    ''' given index and old and new states.
    ''' </summary>
    Public Sub My_OnItemCheck(ByVal index As Integer, ByVal NewValue As CheckState, ByVal CurrentValue As CheckState)
        Dim e As New System.Windows.Forms.ItemCheckEventArgs(index, NewValue, CurrentValue)
        Me.OnItemCheck(e)
    End Sub

End Class
