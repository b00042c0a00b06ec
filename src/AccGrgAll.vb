''' <summary>
''' Full accessory list for internal users (the accessory grids' "View full list" button): every
''' record of the table the current series uses (the "ACC ..." sheet for the AccGrid_NEW series,
''' else AccLins), with its price and "OK" when the grid lists it, else the grid's reason.
''' </summary>
Friend Class AccGrgAll
    ' Runs at every ShowDialog of the default instance, so the list refills each time.
    Private Sub AccGrgAll_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetFormIcon(Me)
        g.Rows.Clear()
        If IS_NEW_ACC() Then
            NEW_ACC_XLSX_ACC_SHEET_PARMS()
            For Each r In NEW_ACC_CreateTable(NEW_ACC_XLS_SHEET_NAME)
                If r IsNot Nothing Then AddRow(Val(r(_Col_ACC_NUM)), r(_Col_ALFA_SIGLA_SAB), r(_Col_MAG_CODE_SAB), r(_Col_DESCR), r(_Col_Price))
            Next
        Else
            For rec = 1 To NumAcc
                If AccLins(rec).INTERNAL_CODE > 0 Then AddRow(rec, AccLins(rec).SIGLA, AccLins(rec).PARTE, AccLins(rec).DESCR, AccLins(rec).Prezzo)
            Next
        End If
    End Sub

    ' GARREREL prices come from SorteList_PRICES by part code, as in the grids and the offer.
    Private Sub AddRow(ByVal Num As Integer, ByVal Sigla As String, ByVal Code As String, ByVal Descr As String, ByVal Price As String)
        If IsUser("GARREREL") Then Price = If(SorteList_PRICES.ContainsKey(Trim(Code)), SorteList_PRICES(Trim(Code)), "")
        Dim Why As String = Why_Not_Included(Num) & ""
        If Array.IndexOf(AcsoryRecno, Num, 1, AccGridNumOfItems) > 0 Then Why = "OK" Else If Why = "OK" Then Why = ""
        g.Rows.Add(Num, Sigla, Code, Descr, Price, Why)
    End Sub

    Private Sub AccGrgAll_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub
End Class
