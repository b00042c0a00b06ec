' Fin efficiency of the coil model (called from the COILS_ARI41067Mdl_2012 routines).
Module COILS_FinEffic

    ' Sets ARI.RF (fin resistance) from ARI.f and the fin geometry in ARI.
    Public Sub FinEffic()
        Throw New NotImplementedException()
    End Sub

End Module
