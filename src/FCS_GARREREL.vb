Public Class FCS_GARREREL
    Inherits System.Windows.Forms.Form
    Public VERSION As String = "289"
End Class
