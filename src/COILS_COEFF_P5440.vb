' Air-side coefficients of the coil model for geometry P5440.
Module COILS_COEFF_P5440

    ' Same contract as Coefficients: sets ARI.RaD, RaW, DPST and DPSW.
    Public Sub Coefficients_P5450()
        Throw New NotImplementedException()
    End Sub

End Module
