' Fin efficiency of the coil model (called from the COILS_ARI41067Mdl_2012 routines).
Module COILS_FinEffic

    ' Sets ARI.RF (fin resistance) from ARI.f and the fin geometry in ARI.
    ' Plate fins on round tubes as equivalent circular fins (AriGeomCalc: XB collar radius, XE
    ' radius of the same fin area per tube, w = XE - XB, RR = XE / XB, all in mm; YF fin thickness
    ' mm, KF W/m K, f W/m2 K). Fin efficiency tanh(m w') / (m w') with m = sqrt(2 f / (KF YF)) and
    ' Schmidt's corrected fin height w' = w (1 + 0.35 ln RR); surface efficiency
    ' Es = 1 - ASUP / AO (1 - fin efficiency). RF is the resistance on the outer area AO that added
    ' to 1 / f gives 1 / (Es f): RF = (1 - Es) / (Es f), m2 K/W.
    Public Sub FinEffic()
        Dim mw, eff, es As Double
        ARI.RF = 0
        If ARI.f <= 0 Or ARI.YF <= 0 Or ARI.KF <= 0 Or ARI.ASUP <= 0 Or ARI.AO <= 0 Or ARI.w <= 0 Or ARI.RR <= 1 Then Exit Sub
        mw = Math.Sqrt(2 * ARI.f / (ARI.KF * ARI.YF / 1000)) * ARI.w / 1000 * (1 + 0.35 * Math.Log(ARI.RR))
        eff = Math.Tanh(mw) / mw
        es = 1 - ARI.ASUP / ARI.AO * (1 - eff)
        ARI.RF = CSng((1 - es) / (es * ARI.f))
    End Sub

End Module
