Public Class PROGRESS_OF_CALC
    Inherits System.Windows.Forms.Form
    Public ShowButtons As Boolean
    Public InterptReq As Boolean
    Public LabelNumCalcs As New System.Windows.Forms.Label
End Class
