Public Class What_Lang
    Inherits System.Windows.Forms.Form
End Class
