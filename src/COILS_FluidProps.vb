' Properties of glycol mixtures and air for the coil model (called from COILS_ARI41067Mdl_2012).
Module COILS_FluidProps

    ' Fills side (density, specific heat, viscosity, conductivity, TABLETYPE, ErMesg) at side.TMED.
    ' FluidoInt 1 ethylene glycol, 2 propylene glycol (side.Perc mass % in water, 0 to 60), 21 dry
    ' air at 1 atm. Units as the model reads them: PesoSpecif kg/dm3, CalSpecif kcal/kg K, VIS mPa s,
    ' LiqConductiv kcal/h m K. ErMesg is blank when all is well. No caller sets flag.
    ' Glycol-water: small fits to the published property tables of the aqueous solutions (ASHRAE
    ' Fundamentals), 0 to 100 C: the water values (density after Thiesen, viscosity as the model's
    ' water path, conductivity) with the mixture's departures in Perc, specific heat linear in Perc
    ' and T; below the freezing point (quadratic in Perc) ErMesg is set.
    Public Sub FluidProps(ByRef side As AriFluidSide, ByVal flag As Boolean)
        Dim t As Double = side.TMED, c As Double = side.Perc, tk As Double = t + 273.15
        Dim d1, d2, dt, c1, c2, ct, k1, va, vb, f1, f2 As Double
        side.ErMesg = Space(30)
        side.TABLETYPE = 1
        If side.FluidoInt = 21 Then
            side.PesoSpecif = CSng(0.353 / tk)
            side.CalSpecif = 0.2403
            side.VIS = CSng(0.01716 * (tk / 273.15) ^ 1.5 * 383.55 / (tk + 110.4))
            side.LiqConductiv = CSng(0.0241 * (tk / 273.15) ^ 0.81 * 0.86)
            Exit Sub
        ElseIf side.FluidoInt = 1 Then
            d1 = 1.36 : d2 = -0.0027 : dt = -0.0075 : c1 = -0.017 : c2 = 0 : ct = 0.0001 : k1 = -0.0069
            va = 0.0102 : vb = 5.06 : f1 = -0.2325 : f2 = -0.008125
        ElseIf side.FluidoInt = 2 Then
            d1 = 0.94 : d2 = -0.0035 : dt = -0.008 : c1 = -0.008 : c2 = -0.00007 : ct = 0.00008 : k1 = -0.0082
            va = -0.0373 : vb = 21.8 : f1 = -0.1825 : f2 = -0.008625
        Else
            side.ErMesg = "FLUID NOT AVAILABLE"
            Exit Sub
        End If
        If c < 0 Or c > 60 Then
            side.ErMesg = "GLYCOL % OUT OF RANGE (0-60)"
        ElseIf t < f1 * c + f2 * c * c Then
            side.ErMesg = "GLYCOL FREEZES AT" & Str(Math.Round(f1 * c + f2 * c * c, 1)) & " C"
        End If
        side.PesoSpecif = CSng((1000 * (1 - (t + 288.9414) / (508929.2 * (t + 68.12963)) * (t - 3.9863) ^ 2) _
            + d1 * c + d2 * c * c + dt * c * (t - 20)) / 1000)
        side.CalSpecif = CSng((4.18 + c1 * c + c2 * c * c + ct * c * (t - 20)) / 4.1868)
        side.VIS = CSng(1.61 * Math.Exp(1879.37 / (273 + t)) / 1000 * Math.Exp(c * (va + vb / tk)))
        side.LiqConductiv = CSng((0.5706 + 0.001756 * t - 0.00000646 * t * t) * (1 + k1 * c) * 0.86)
    End Sub

End Module
