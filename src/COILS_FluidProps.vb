' Properties of glycol mixtures, special fluids and air for the coil model.
Module COILS_FluidProps

    ' Fills side (density, specific heat, viscosity, conductivity, TABLETYPE, ErMesg) at side.TMED.
    Public Sub FluidProps(ByRef side As AriFluidSide, ByVal flag As Boolean)
        Throw New NotImplementedException()
    End Sub

End Module
