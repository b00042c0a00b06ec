''' <summary>
''' Progress window of the calculation and the exports (NotDLL Load_/Update_/Unload_PROGRESS_OF_CALC).
''' Its interrupt button asks the running job to stop.
''' </summary>
Public Class PROGRESS_OF_CALC
    Public ShowButtons As Boolean
    Public InterptReq As Boolean

    Private Sub PROGRESS_OF_CALC_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        SetFormIcon(Me)
        CmdInterrupt.Visible = ShowButtons
        InterptReq = False
    End Sub

    Private Sub CmdInterrupt_Click(sender As Object, e As EventArgs) Handles CmdInterrupt.Click
        InterptReq = True
    End Sub
End Class
