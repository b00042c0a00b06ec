Namespace My
Partial Friend Class My_Settings
    Inherits My_Settings_BASE


End Class
End Namespace
