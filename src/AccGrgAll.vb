' Full accessory list for internal users (the accessory grids' "all" button).
Public Class AccGrgAll
    Inherits System.Windows.Forms.Form
End Class
