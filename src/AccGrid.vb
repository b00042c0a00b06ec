' Accessory grid of the series outside the AccGrid_NEW group (MainProg.ASKACSORIES).
Public Class AccGrid
    Inherits System.Windows.Forms.Form
End Class
