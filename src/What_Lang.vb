''' <summary>
''' Language dialog of the START page: lists the languages of this build and, on OK, makes the
''' chosen one current as the start does (MainProg.Main). Cancel changes nothing.
''' </summary>
Public Class What_Lang

    Private Sub What_Lang_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        SetFormIcon(Me)
        CmdOK.Text = OkNam
        CmdCancel.Text = AnnullaNam
        LstLang.Items.Clear()
        For I As Short = 1 To NumOfLangNames
            LstLang.Items.Add(LangNamesShown(I))
        Next
        LstLang.SelectedIndex = Lang - 1
    End Sub

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click, LstLang.DoubleClick
        Dim I As Short = LstLang.SelectedIndex + 1
        If I > 0 Then
            Lang = I
            Actual_Texts_Field = Texts_Field(I)
            ALT_Texts_Field = Texts_Field_ALT(I)
            Lang_Name_Code = LangNamesCode(I)
        End If
        Close()
    End Sub

    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles CmdCancel.Click
        Close()
    End Sub
End Class
