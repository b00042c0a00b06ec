' Air-side coefficients of the coil model for geometry P5440.
Module COILS_COEFF_P5440

    ' Same contract as Coefficients: sets ARI.RaD, RaW, DPST and DPSW.
    ' Plate fins on staggered round tubes (tube pitch ARI.TubeSpac 54 mm, row pitch ARI.RowSpac
    ' 40 mm, tube ARI.DiamE 22 mm) with air of 1.2 kg/m3 at the face velocity ARI.VA. Heat transfer
    ' by Gray and Webb (1986): j = 0.14 Re^-0.328 (Pt/Pl)^-0.502 (s/Dc)^0.0312 for four or more
    ' rows, with their correction below four; RaD = 1 / h, m2 K/W on the outer area. Dry pressure
    ' drop per row, Pa: fin friction of Gray and Webb, 0.508 Re^-0.521 (Pt/Dc)^1.318, plus the
    ' staggered tube bank of Jakob. Wet: the film coefficient is taken as dry, the pressure drop
    ' rises by 0.8 / fin pitch (mm), the wet-to-dry ratio of the tables in Coefficients.
    Public Sub Coefficients_P5450()
        Const rho As Double = 1.2, mu As Double = 0.0000181, cp As Double = 1006, Pr As Double = 0.71
        Dim dc, s, sigma, g, re, j, n, af, dyn As Double
        dc = ARI.DiamE + 2 * ARI.YF
        s = ARI.FinSpac - ARI.YF
        sigma = (ARI.TubeSpac - dc) * s / (ARI.TubeSpac * ARI.FinSpac)
        g = rho * ARI.VA / sigma
        re = g * dc / 1000 / mu
        j = 0.14 * re ^ -0.328 * (ARI.TubeSpac / ARI.RowSpac) ^ -0.502 * (s / dc) ^ 0.0312
        n = ARI.NR
        If n < 4 Then j = j * 0.991 * (2.24 * re ^ -0.092 * (n / 4) ^ -0.031) ^ (0.607 * (4 - n))
        ARI.RaD = CSng(Pr ^ (2 / 3) / (j * g * cp))
        ' fin area of one row over the face area, both sides of each fin
        af = 2 * (ARI.TubeSpac * ARI.RowSpac - Math.PI / 4 * dc * dc) / (ARI.TubeSpac * ARI.FinSpac)
        dyn = g * g / (2 * rho)
        ARI.DPST = CSng(dyn * (0.508 * re ^ -0.521 * (ARI.TubeSpac / dc) ^ 1.318 * af / sigma _
            + 4 * (0.25 + 0.118 / (ARI.TubeSpac / dc - 1) ^ 1.08) * re ^ -0.16 * (1 - ARI.YF / ARI.FinSpac)))
        ARI.RaW = ARI.RaD
        ARI.DPSW = CSng(ARI.DPST * (1 + 0.8 / ARI.FinSpac))

        ' As in Coefficients: the external surface factor and the special gas derating.
        ARI.RaD = ARI.RaD / ARI.ExtSurfFact
        ARI.DPST = ARI.DPST * ARI.ExtSurfFact
        ARI.RaW = ARI.RaW / ARI.ExtSurfFact
        ARI.DPSW = ARI.DPSW * ARI.ExtSurfFact
        If ARI.IsSpecialGas Then
            ARI.RaD = ARI.RaD / ARI.SpecGasESF
            ARI.DPST = ARI.DPST * ARI.SpecGasDpaMult
            ARI.RaW = ARI.RaW / ARI.SpecGasESF
            ARI.DPSW = ARI.DPSW * ARI.SpecGasDpaMult
        End If
    End Sub

End Module
