' Two routines prepare air-side data for an ARI coil rating, and both read and write the shared
' ARI record. AirInDatCalc turns the entering air state and the flow input into humidity,
' enthalpy, density, mass and volume flow, outlet enthalpy and face velocity ARI.VA. Coefficients
' reads ARI.VA and picks four-point tables by geometry, fin spacing and row count. It fits a power
' law in velocity through them to produce RaD, DPST, RaW and DPSW, then scales these for extended
' surface, special gas and fin spacing. Its result therefore reflects whatever ARI.VA AirInDatCalc
' last wrote. CtoF is a standalone Celsius-to-Fahrenheit conversion.
Imports SpreadsheetLight
Imports PELNEDOR.COILS_AriDataTyp_2012
Imports PELNEDOR.Utils

Partial Module COILS_ARI41067Mdl_2012
    ''' <summary>
    ''' Builds four air-side coefficients from tabulated curves by power-law interpolation in face
    ''' velocity and writes them into ARI.
    ''' </summary>
    Sub Coefficients()

        ' Geometry P5440 is handed entirely to COILS_COEFF_P5440.Coefficients_P5450, so none of
        ' the table logic or scaling below runs for it.
        If ARI.Geometria = ARI.GeoCod.P5440 Then
            COILS_COEFF_P5440.Coefficients_P5450()
            Exit Sub
        End If


        ' Grids with indices 0..3 by 0..2. S arrays hold a log-intercept and N arrays an exponent.
        ' Only cell (1,1) receives a fit below; every other cell keeps its initial 0.
        Dim ArraySphi(3, 2) As Single
        Dim ArraySdpa(3, 2) As Single
        Dim ArraySphw(3, 2) As Single
        Dim ArraySdpw(3, 2) As Single
        Dim ArrayNphi(3, 2) As Single
        Dim ArrayNdpa(3, 2) As Single
        Dim ArrayNphw(3, 2) As Single
        Dim ArrayNdpw(3, 2) As Single

        Dim PhiBase As Single
        Dim DpaBase As Single
        Dim PhwBase As Single
        Dim DpwBase As Single
        Dim FinSpacCorr As Single
        Dim TubeRowsCorr As Single
        Dim SpacMinComp As Single
        Dim RowsMinComp As Single
        Dim IndiceRowMin As Single
        Dim IndiceRowMax As Single
        Dim PhiCalc As Single
        Dim DpaCalc As Single
        Dim PhwCalc As Single
        Dim DpwCalc As Single
        Dim Vmin As Single
        Dim Vmax As Single
        Dim MaxVal As Single
        Dim m As Single
        Dim n As Single
        Dim i As Short
        Dim j As Short
        Dim IndiceVelocita As Short
        Dim IndiceColumn As Short

        ' Arrays are used at indices 1..4, and element 0 stays unused. v and vw hold tabulated
        ' velocities and the other four hold values at those velocities. The dpa and dpw tables
        ' are bracketed on v, and phw and phi on vw.
        Dim v() As Single = New Single(4) {}
        Dim vw() As Single = New Single(4) {}
        Dim phi() As Single = New Single(4) {}
        Dim dpa() As Single = New Single(4) {}
        Dim phw() As Single = New Single(4) {}
        Dim dpw() As Single = New Single(4) {}
        Dim VelBase As Single
        Dim LogVel As Single


        ' VelBase is the face velocity from ARI.VA and LogVel is its natural log; Math.Log returns
        ' negative infinity for zero and NaN for a negative velocity.
        VelBase = ARI.VA
        LogVel = CSng(Math.Log(VelBase))
        ' Each supported geometry fills the same tables in two fin-spacing bands split at 2.0.
        ' Within a band there is one set per row count of 1, 2 or 3, and any other NR (0, negative
        ' or above 3) takes the last set.
        If ARI.Geometria = ARI.GeoCod.P2522 Then
            'Coils con finned tubes  di rame con tubolari Ext = 22 mm e Fins di alluminio

            v(4) = 3.0F
            v(3) = 1.392477F
            v(2) = 0.6463304F
            v(1) = 0.3F

            vw(4) = 3.0F
            vw(3) = 1.392477F
            vw(2) = 0.6463304F
            vw(1) = 0.3F

            ' Spacing below 2.0 selects the 1.8 data. FinSpacCorr and SpacMinComp both take the
            ' band value, and that equality fixes b = 1 later and drives the final spacing
            ' correction.
            If ARI.FinSpac < 2.0F Then
                FinSpacCorr = 1.8F
                SpacMinComp = 1.8F
                ' IndiceRowMin and IndiceRowMax are set equal in every branch, so the row blend
                ' below always takes its a = 1 case.
                If ARI.NR = 1 Then
                    dpa(4) = 0.01667354F
                    dpa(3) = 0.02503023F
                    dpa(2) = 0.03987304F
                    dpa(1) = 0.06304755F
                    dpw(4) = 19.17985F
                    dpw(3) = 5.476939F
                    dpw(2) = 1.565067F
                    dpw(1) = 0.447528F

                    phw(4) = 0.01624082F
                    phw(3) = 0.02574024F
                    phw(2) = 0.04091836F
                    phw(1) = 0.06522407F
                    phi(4) = 28.272F
                    phi(3) = 8.072856F
                    phi(2) = 2.311468F
                    phi(1) = 0.6628495F
                    IndiceRowMin = 1
                    IndiceRowMax = 1

                ElseIf ARI.NR = 2 Then
                    dpa(4) = 0.01232811F
                    dpa(3) = 0.0189862F
                    dpa(2) = 0.02941389F
                    dpa(1) = 0.04549584F

                    dpw(4) = 23.53233F
                    dpw(3) = 6.745129F
                    dpw(2) = 1.932716F
                    dpw(1) = 0.5527228F

                    phw(4) = 0.01407603F
                    phw(3) = 0.02047539F
                    phw(2) = 0.02966573F
                    phw(1) = 0.04601203F
                    phi(4) = 34.1149F
                    phi(3) = 9.789489F
                    phi(2) = 2.821265F
                    phi(1) = 0.813884F
                    IndiceRowMin = 2
                    IndiceRowMax = 2

                ElseIf ARI.NR = 3 Then

                    dpa(4) = 0.01229929F
                    dpa(3) = 0.01894354F
                    dpa(2) = 0.02935519F
                    dpa(1) = 0.04543583F
                    dpw(4) = 23.68199F
                    dpw(3) = 6.794208F
                    dpw(2) = 1.944713F
                    dpw(1) = 0.5548255F

                    phw(4) = 0.01371535F
                    phw(3) = 0.0195232F
                    phw(2) = 0.02832339F
                    phw(1) = 0.04493541F
                    phi(4) = 34.28568F
                    phi(3) = 9.875051F
                    phi(2) = 2.854693F
                    phi(1) = 0.8218648F
                    IndiceRowMin = 3
                    IndiceRowMax = 3

                Else
                    dpa(4) = 0.01229112F
                    dpa(3) = 0.01893319F
                    dpa(2) = 0.02935145F
                    dpa(1) = 0.0454894F

                    dpw(4) = 23.80184F
                    dpw(3) = 6.826663F
                    dpw(2) = 1.950667F
                    dpw(1) = 0.555513F

                    phw(4) = 0.01328027F
                    phw(3) = 0.0186103F
                    phw(2) = 0.02733067F
                    phw(1) = 0.04447509F
                    phi(4) = 34.44938F
                    phi(3) = 9.952667F
                    phi(2) = 2.878075F
                    phi(1) = 0.8253629F
                    IndiceRowMin = 4
                    IndiceRowMax = 4

                End If
            Else
                FinSpacCorr = 2.1F
                SpacMinComp = 2.1F
                If ARI.NR = 1 Then
                    dpa(4) = 0.01664875F
                    dpa(3) = 0.02501214F
                    dpa(2) = 0.03985769F
                    dpa(1) = 0.06304514F

                    dpw(4) = 16.0365F
                    dpw(3) = 4.577096F
                    dpw(2) = 1.307244F
                    dpw(1) = 0.373639F

                    phw(4) = 0.0164905F
                    phw(3) = 0.0258526F
                    phw(2) = 0.0409916F
                    phw(1) = 0.0651376F
                    phi(4) = 22.08965F
                    phi(3) = 6.305344F
                    phi(2) = 1.804224F
                    phi(1) = 0.5169488F
                    IndiceRowMin = 1
                    IndiceRowMax = 1

                ElseIf ARI.NR = 2 Then

                    dpa(4) = 0.01237121F
                    dpa(3) = 0.01906264F
                    dpa(2) = 0.02954554F
                    dpa(1) = 0.04573337F

                    dpw(4) = 19.89907F
                    dpw(3) = 5.700256F
                    dpw(2) = 1.632942F
                    dpw(1) = 0.4671524F

                    phw(4) = 0.01442301F
                    phw(3) = 0.02089487F
                    phw(2) = 0.03032797F
                    phw(1) = 0.04691012F
                    phi(4) = 27.07248F
                    phi(3) = 7.76346F
                    phi(2) = 2.234935F
                    phi(1) = 0.6442655F
                    IndiceRowMin = 2
                    IndiceRowMax = 2

                ElseIf ARI.NR = 3 Then
                    dpa(4) = 0.01234314F
                    dpa(3) = 0.01901736F
                    dpa(2) = 0.0294807F
                    dpa(1) = 0.04565907F
                    dpw(4) = 20.01974F
                    dpw(3) = 5.741308F
                    dpw(2) = 1.643766F
                    dpw(1) = 0.4692946F

                    phw(4) = 0.01407729F
                    phw(3) = 0.02004164F
                    phw(2) = 0.02911712F
                    phw(1) = 0.04565907F
                    phi(4) = 27.20293F
                    phi(3) = 7.827683F
                    phi(2) = 2.26047F
                    phi(1) = 0.6510339F
                    IndiceRowMin = 3
                    IndiceRowMax = 3
                Else
                    dpa(4) = 0.01232295F
                    dpa(3) = 0.01898809F
                    dpa(2) = 0.02944671F
                    dpa(1) = 0.04563047F

                    dpw(4) = 20.11855F
                    dpw(3) = 5.769818F
                    dpw(2) = 1.649645F
                    dpw(1) = 0.4701075F

                    phw(4) = 0.01365432F
                    phw(3) = 0.01918141F
                    phw(2) = 0.02817468F
                    phw(1) = 0.04520326F
                    phi(4) = 27.3281F
                    phi(3) = 7.886066F
                    phi(2) = 2.279316F
                    phi(1) = 0.6543925F
                    IndiceRowMin = 4
                    IndiceRowMax = 4

                End If

            End If

        ElseIf ARI.Geometria = ARI.GeoCod.P2525 Then
            'Coils con finned tubes di rame (Ext = 25 mm) e Fins di alluminio

            v(1) = 0.3F
            ' P2525 fills the arrays in ascending index order and its velocities reach 4.0 instead
            ' of 3.0. As in P2522, dpw and phi rise with index while dpa and phw fall.
            v(2) = 0.7113787F
            v(3) = 1.686866F
            v(4) = 4.0F

            vw(1) = 0.3F
            vw(2) = 0.7113787F
            vw(3) = 1.686866F
            vw(4) = 4.0F

            If ARI.FinSpac < 2.0F Then
                FinSpacCorr = 1.8F
                SpacMinComp = 1.8F

                If ARI.NR = 1 Then
                    dpa(1) = 0.06024243F
                    dpa(2) = 0.03463695F
                    dpa(3) = 0.02016068F
                    dpa(4) = 0.01143122F

                    dpw(1) = 0.4839882F
                    dpw(2) = 1.984041F
                    dpw(3) = 8.135581F
                    dpw(4) = 33.40737F

                    phw(1) = 0.06232989F
                    phw(2) = 0.0355265F
                    phw(3) = 0.02013573F
                    phw(4) = 0.01054101F
                    phi(1) = 0.7178699F
                    phi(2) = 2.930722F
                    phi(3) = 11.99866F
                    phi(4) = 49.30364F
                    IndiceRowMin = 1
                    IndiceRowMax = 1

                ElseIf ARI.NR = 2 Then
                    dpa(1) = 0.05950779F
                    dpa(2) = 0.03515564F
                    dpa(3) = 0.02112204F
                    dpa(4) = 0.01225139F

                    dpw(1) = 0.4461428F
                    dpw(2) = 1.829151F
                    dpw(3) = 7.484071F
                    dpw(4) = 30.63547F

                    phw(1) = 0.06008228F
                    phw(2) = 0.03631704F
                    phw(3) = 0.02344468F
                    phw(4) = 0.01471986F
                    phi(1) = 0.6576219F
                    phi(2) = 2.671735F
                    phi(3) = 10.87646F
                    phi(4) = 44.51046F
                    IndiceRowMin = 2
                    IndiceRowMax = 2

                ElseIf ARI.NR = 3 Then
                    dpa(1) = 0.05947142F
                    dpa(2) = 0.03511341F
                    dpa(3) = 0.02081869F
                    dpa(4) = 0.01224849F

                    dpw(1) = 0.4480965F
                    dpw(2) = 1.841302F
                    dpw(3) = 7.538807F
                    dpw(4) = 30.80729F

                    phw(1) = 0.05875043F
                    phw(2) = 0.03464555F
                    phw(3) = 0.02244327F
                    phw(4) = 0.01441251F
                    phi(1) = 0.6643817F
                    phi(2) = 2.702218F
                    phi(3) = 10.95931F
                    phi(4) = 44.67981F
                    IndiceRowMin = 3
                    IndiceRowMax = 3

                Else
                    dpa(1) = 0.05939269F
                    dpa(2) = 0.03504726F
                    dpa(3) = 0.02077415F
                    dpa(4) = 0.01222165F

                    dpw(1) = 0.4488109F
                    dpw(2) = 1.847883F
                    dpw(3) = 7.576989F
                    dpw(4) = 30.95239F

                    phw(1) = 0.0580298F
                    phw(2) = 0.0333295F
                    phw(3) = 0.02137724F
                    phw(4) = 0.01415923F
                    phi(1) = 0.6676268F
                    phi(2) = 2.725214F
                    phi(3) = 11.0353F
                    phi(4) = 44.84145F
                    IndiceRowMin = 4
                    IndiceRowMax = 4
                End If

            Else
                FinSpacCorr = 2.1F
                SpacMinComp = 2.1F

                If ARI.NR = 1 Then

                    dpa(1) = 0.06009027F
                    dpa(2) = 0.0345372F
                    dpa(3) = 0.02008288F
                    dpa(4) = 0.01137915F

                    dpw(1) = 0.4034701F
                    dpw(2) = 1.654712F
                    dpw(3) = 6.789381F
                    dpw(4) = 27.89473F

                    phw(1) = 0.06202782F
                    phw(2) = 0.03542357F
                    phw(3) = 0.02016689F
                    phw(4) = 0.01091754F
                    phi(1) = 0.5589581F
                    phi(2) = 2.284237F
                    phi(3) = 9.357809F
                    phi(4) = 38.46466F
                    IndiceRowMin = 1
                    IndiceRowMax = 1

                ElseIf ARI.NR = 2 Then

                    dpa(1) = 0.05981379F
                    dpa(2) = 0.03532264F
                    dpa(3) = 0.02092398F
                    dpa(4) = 0.01229662F

                    dpw(1) = 0.3764543F
                    dpw(2) = 1.543091F
                    dpw(3) = 6.317111F
                    dpw(4) = 25.8738F

                    phw(1) = 0.06109126F
                    phw(2) = 0.03701296F
                    phw(3) = 0.02388162F
                    phw(4) = 0.0150794F
                    phi(1) = 0.5197006F
                    phi(2) = 2.113445F
                    phi(3) = 8.613473F
                    phi(4) = 35.27209F
                    IndiceRowMin = 2
                    IndiceRowMax = 2


                ElseIf ARI.NR = 3 Then

                    dpa(1) = 0.05971305F
                    dpa(2) = 0.03524561F
                    dpa(3) = 0.02088074F
                    dpa(4) = 0.0122809F

                    dpw(1) = 0.3783874F
                    dpw(2) = 1.553795F
                    dpw(3) = 6.361242F
                    dpw(4) = 26.01121F

                    phw(1) = 0.05971305F
                    phw(2) = 0.0354762F
                    phw(3) = 0.02300229F
                    phw(4) = 0.01487923F
                    phi(1) = 0.5253189F
                    phi(2) = 2.136404F
                    phi(3) = 8.675794F
                    phi(4) = 35.40132F
                    IndiceRowMin = 3
                    IndiceRowMax = 3

                Else
                    dpa(1) = 0.05967134F
                    dpa(2) = 0.03520195F
                    dpa(3) = 0.02085194F
                    dpa(4) = 0.01226269F

                    dpw(1) = 0.379209F
                    dpw(2) = 1.560072F
                    dpw(3) = 6.393875F
                    dpw(4) = 26.12911F

                    phw(1) = 0.05895421F
                    phw(2) = 0.03432331F
                    phw(3) = 0.02204824F
                    phw(4) = 0.01457782F
                    phi(1) = 0.5283492F
                    phi(2) = 2.154478F
                    phi(3) = 8.732502F
                    phi(4) = 35.52639F
                    IndiceRowMin = 4
                    IndiceRowMax = 4
                End If

            End If

        Else
            'GeoCod NON Implementato
            ARI.RaD = 1000.0F
            ARI.DPST = 1000.0F
            ARI.RaW = 1000.0F
            ARI.DPSW = 1000.0F
            ' Any other geometry code leaves 1000 in all four outputs and skips the interpolation
            ' and every later scaling step.
            Exit Sub

        End If


        'Calcolo Coeff Interpolazione tra 2 velocita
        'Coefficienti per curve a temperatura costante
        IndiceVelocita = 1
        ' These indices select row 1, column 1, the only grid cell that gets a fit.
        IndiceColumn = 1
        ' Finds the first of v(2)..v(4) above VelBase, so i is the upper end of the bracketing
        ' segment. Below v(2) the segment (1,2) is used. At or above v(4) the loop runs out with i
        ' = 4 and segment (3,4) is extrapolated. Example: P2522 with VelBase 1.0 stops at i = 3
        ' (1.0 < 1.392477), bracketing 0.6463304..1.392477.
        For j = 2 To 4
            i = j
            If VelBase < v(i) Then Exit For
        Next j
        Vmin = v(i - 1)
        Vmax = v(i)
        DpaBase = dpa(i - 1)
        MaxVal = dpa(i)
        ' Fits y = exp(n)·V^m exactly through the two bracketing points: m is the slope on log-log
        ' axes and n the log-intercept. Continuing the example with NR = 1 and spacing under 2.0,
        ' dpa 0.03987304 and 0.02503023 give m ≈ ln(1.593)/ln(0.4642) ≈ −0.607.
        m = CSng(Math.Log(DpaBase / MaxVal) / Math.Log(Vmin / Vmax))
        n = CSng(Math.Log(MaxVal) - m * Math.Log(Vmax))
        ArraySdpa(IndiceVelocita, IndiceColumn) = n
        ArrayNdpa(IndiceVelocita, IndiceColumn) = m

        ' dpw reuses the bracket found on v. The search is then repeated on vw for phw and phi; vw
        ' holds the same velocities as v in both geometries, so the bracket is the same.
        DpwBase = dpw(i - 1)
        MaxVal = dpw(i)
        m = CSng(Math.Log(DpwBase / MaxVal) / Math.Log(Vmin / Vmax))
        n = CSng(Math.Log(MaxVal) - m * Math.Log(Vmax))
        ArraySdpw(IndiceVelocita, IndiceColumn) = n
        ArrayNdpw(IndiceVelocita, IndiceColumn) = m

        For j = 2 To 4
            i = j
            If VelBase < vw(i) Then Exit For
        Next j
        Vmin = vw(i - 1)
        Vmax = vw(i)
        PhwBase = phw(i - 1)
        MaxVal = phw(i)
        m = CSng(Math.Log(PhwBase / MaxVal) / Math.Log(Vmin / Vmax))
        n = CSng(Math.Log(MaxVal) - m * Math.Log(Vmax))
        ArraySphw(IndiceVelocita, IndiceColumn) = n
        ArrayNphw(IndiceVelocita, IndiceColumn) = m

        PhiBase = phi(i - 1)
        MaxVal = phi(i)
        m = CSng(Math.Log(PhiBase / MaxVal) / Math.Log(Vmin / Vmax))
        n = CSng(Math.Log(MaxVal) - m * Math.Log(Vmax))
        ArraySphi(IndiceVelocita, IndiceColumn) = n
        ArrayNphi(IndiceVelocita, IndiceColumn) = m

        'Coefficienti per curve a portata costante
        Dim a As Single, b As Single
        ' Evaluates every fitted curve at the actual velocity, replacing each S entry by exp(n +
        ' m·ln V). In the example, dpa at V = 1.0 becomes 0.02503023·(1/1.392477)^−0.607 ≈ 0.0306.
        ' Cells other than (1,1) hold n = m = 0 and so become exp(0) = 1.
        For IndiceVelocita = 1 To 3
            For IndiceColumn = 1 To 2
                ArraySdpa(IndiceVelocita, IndiceColumn) = Math.Exp(ArraySdpa(IndiceVelocita, IndiceColumn) + ArrayNdpa(IndiceVelocita, IndiceColumn) * LogVel)
                ArraySdpw(IndiceVelocita, IndiceColumn) = Math.Exp(ArraySdpw(IndiceVelocita, IndiceColumn) + ArrayNdpw(IndiceVelocita, IndiceColumn) * LogVel)
                ArraySphw(IndiceVelocita, IndiceColumn) = Math.Exp(ArraySphw(IndiceVelocita, IndiceColumn) + ArrayNphw(IndiceVelocita, IndiceColumn) * LogVel)
                ArraySphi(IndiceVelocita, IndiceColumn) = Math.Exp(ArraySphi(IndiceVelocita, IndiceColumn) + ArrayNphi(IndiceVelocita, IndiceColumn) * LogVel)

            Next IndiceColumn
        Next IndiceVelocita

        'Interpolazione tra due spazi alettature
        If IndiceRowMin = IndiceRowMax Then
            ' Equal row bounds give a = 1, so the first row set carries full weight. The two
            ' blending branches below are not reached with the tables above.
            TubeRowsCorr = 0
            a = 1.0F
        ElseIf ARI.NR > IndiceRowMax Then
            TubeRowsCorr = 1
            a = CSng((ARI.NR - RowsMinComp) / (IndiceRowMax - RowsMinComp))
        Else
            TubeRowsCorr = 0
            a = CSng((ARI.NR - IndiceRowMax) / (IndiceRowMin - IndiceRowMax))
        End If

        ' Compares FinSpacCorr and SpacMinComp to one decimal place via Int(x·10). They are equal
        ' in every branch, so b = 1 and column 2 gets no weight; this also keeps the else branch
        ' from dividing by zero.
        If Int(FinSpacCorr * 10) = Int(SpacMinComp * 10) Then
            b = 1.0F
        Else
            b = CSng((ARI.FinSpac - SpacMinComp) / (FinSpacCorr - SpacMinComp))
        End If

        ' Clamps both weights to [0, 1] so the blends below never extrapolate.
        If a < 0.0F Then
            a = 0.0F
        End If

        If a > 1.0F Then
            a = 1.0F
        End If

        If b < 0 Then
            b = 0.0F

        End If

        If b > 1.0F Then
            b = 1.0F
        End If

        ' The Single index expressions are converted to integer indices. With TubeRowsCorr = 0 and
        ' b = 1, these lines read the fitted row 1, column 1 values.
        DpaCalc = ArraySdpa(1.0F + TubeRowsCorr, 1) * b + ArraySdpa(1.0F + TubeRowsCorr, 2) * (1.0F - b)
        DpwCalc = ArraySdpw(1.0F + TubeRowsCorr, 1) * b + ArraySdpw(1.0F + TubeRowsCorr, 2) * (1.0F - b)
        PhwCalc = ArraySphw(1.0F + TubeRowsCorr, 1) * b + ArraySphw(1.0F + TubeRowsCorr, 2) * (1.0F - b)
        PhiCalc = ArraySphi(1.0F + TubeRowsCorr, 1) * b + ArraySphi(1.0F + TubeRowsCorr, 2) * (1.0F - b)

        ' Second-row values are the cells that evaluated to 1; with a = 1 they get zero weight. In
        ' the outputs, RaD comes from dpa, DPST from dpw, RaW from phw and DPSW from phi.
        Dim DpaCalc2 As Single = ArraySdpa(2.0F + TubeRowsCorr, 1) * b + ArraySdpa(2.0F + TubeRowsCorr, 2) * (1.0F - b)
        Dim DpwCalc2 As Single = ArraySdpw(2.0F + TubeRowsCorr, 1) * b + ArraySdpw(2.0F + TubeRowsCorr, 2) * (1.0F - b)
        Dim PhwCalc2 As Single = ArraySphw(2.0F + TubeRowsCorr, 1) * b + ArraySphw(2.0F + TubeRowsCorr, 2) * (1.0F - b)
        Dim PhiCalc2 As Single = ArraySphi(2.0F + TubeRowsCorr, 1) * b + ArraySphi(2.0F + TubeRowsCorr, 2) * (1.0F - b)

        'Interpolazione tra due file tubi consecutive
        ARI.RaD = DpaCalc * a + DpaCalc2 * (1.0F - a)
        ARI.DPST = DpwCalc * a + DpwCalc2 * (1.0F - a)
        ARI.RaW = PhwCalc * a + PhwCalc2 * (1.0F - a)
        ARI.DPSW = PhiCalc * a + PhiCalc2 * (1.0F - a)

        ' The extended-surface factor divides RaD and RaW and multiplies DPST and DPSW. A zero
        ' ExtSurfFact makes the Single divisions infinite rather than raising an error.
        ARI.RaD = ARI.RaD / ARI.ExtSurfFact
        ARI.DPST = ARI.DPST * ARI.ExtSurfFact


        ARI.RaW = ARI.RaW / ARI.ExtSurfFact
        ARI.DPSW = ARI.DPSW * ARI.ExtSurfFact

        'Derating for Special Gas
        If ARI.IsSpecialGas Then
            ' Special gas repeats the same pattern with its own factors, applied on top of the
            ' extended-surface scaling.
            ARI.RaD = ARI.RaD / ARI.SpecGasESF
            ARI.DPST = ARI.DPST * ARI.SpecGasDpaMult

            ARI.RaW = ARI.RaW / ARI.SpecGasESF
            ARI.DPSW = ARI.DPSW * ARI.SpecGasDpaMult


        End If

        'Spacing Max Minore del Minimo
        If ARI.FinSpac < FinSpacCorr Then
            ' Spacing below the band value raises DPST and DPSW by FinSpacCorr/FinSpac and
            ' returns, skipping the next check. For example, FinSpac 1.6 in the 1.8 band
            ' multiplies them by 1.125. Neither spacing correction touches RaD or RaW.
            ARI.DPST = ARI.DPST * (FinSpacCorr / ARI.FinSpac)
            ARI.DPSW = ARI.DPSW * (FinSpacCorr / ARI.FinSpac)
            Exit Sub
        End If

        'Spacing Massimo Maggiore del Massimo
        If ARI.FinSpac > SpacMinComp Then
            ' Spacing above the band value lowers DPST and DPSW by SpacMinComp/FinSpac: 1.9 in the
            ' 1.8 band gives ×0.947 and 2.5 in the 2.1 band gives ×0.84. Spacing exactly at 1.8 or
            ' 2.1 leaves them unchanged.
            ARI.DPST = ARI.DPST * (SpacMinComp / ARI.FinSpac)
            ARI.DPSW = ARI.DPSW * (SpacMinComp / ARI.FinSpac)
        End If

    End Sub

    ''' <summary>
    ''' Fills entering-air properties and flows in ARI from either a relative-humidity input (UR1I
    ''' &gt; 0) or a wet-bulb input, then computes the outlet enthalpy and the face velocity that
    ''' Coefficients reads.
    ''' </summary>
    Sub AirInDatCalc()

        Dim T1min As Single
        Dim TDewPoint As Single
        Dim T1absdif As Single


        ' Pbatter takes PS and is the pressure passed to every psychrometric helper below.
        ARI.Pbatter = ARI.PS

        If ARI.UR1I > 0 Then
            ARI.UR1 = ARI.UR1I
            T1min = ARI.T1_Entering_DryBulb
            ' The wet-bulb search starts at -30. When the dry bulb is at or below -28 it starts 30
            ' below the dry bulb instead, so the start is at least 2 degrees under the dry bulb.
            TDewPoint = -30.0F

            If (T1min - TDewPoint) <= 2.0F Then
                TDewPoint = T1min - 30.0F
            End If

            T1absdif = T1min - TDewPoint
            ARI.T1wb = TDewPoint
            Dim j As Short
            ' Five refinement passes each divide the step by 10 and walk T1wb up until the
            ' computed relative humidity exceeds UR1. Each pass then steps back once, so the next,
            ' finer pass starts below the crossing. For a dry bulb of 20 the span is 50, giving
            ' steps 5, 0.5, 0.05, 0.005 and 0.0005.
            For j = 1 To 5
                T1absdif = T1absdif / 10.0F
                Dim i As Short
                For i = 1 To 10
                    ARI.T1wb = ARI.T1wb + T1absdif
                    ARI.X = ARIAbsUmidity(ARI.T1_Entering_DryBulb, ARI.T1wb, ARI.Pbatter)
                    ARI.EnthJ = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X)
                    ARI.x1 = ARI.X * 1000
                    ARI.J1 = ARI.EnthJ

                    ' X, EnthJ, x1 and J1 are refreshed on each step. X, EnthJ and x1 are
                    ' recomputed after the search from the final T1wb.
                    If ARIRelHum(ARI.T1_Entering_DryBulb, ARI.X, ARI.Pbatter) > ARI.UR1 Then Exit For

                Next i
                ARI.T1wb = ARI.T1wb - T1absdif

            Next j

            ' Exact Single comparison: T1wb ends on the start value only when every pass crossed
            ' UR1 on its first step. That case sets PressedKey to 10 and leaves the routine before
            ' any flow is computed.
            If ARI.T1wb = TDewPoint Then
                ARI.PressedKey = 10   'Dato Inconsistente
                Exit Sub
            End If

        End If


        ' Recomputes humidity and enthalpy from the final wet bulb, whether it came from the
        ' search or was supplied directly.
        ARI.X = ARIAbsUmidity(ARI.T1_Entering_DryBulb, ARI.T1wb, ARI.Pbatter)
        ARI.EnthJ = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X)
        ARI.x1 = ARI.X * 1000.0F

        ' With neither relative humidity nor wet bulb given, x1 is forced to -1 so the next block
        ' treats the air as dry: X and x1 become 0 and enthalpy is recomputed from the dry bulb
        ' alone. A negative computed humidity takes the same path.
        If ARI.UR1I = 0.0F And ARI.T1wb = 0.0F Then ARI.x1 = -1.0F
        If ARI.x1 < 0.0F Then
            ARI.X = 0.0F
            ARI.x1 = 0.0F
            ARI.EnthJ = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X)
        End If

        ARI.h1 = ARI.EnthJ * ARI.F4
        ' Moist-air density follows the ideal gas law. PS/1013.25 converts to atmospheres, 0.08205
        ' is the gas constant in L·atm/(mol·K), and the divisor 1 + x/MolarWeightRatio accounts
        ' for the vapour content.
        ARI.GAMMAU = CSng(ARI.PS / 1013.25 * AirConst.MolarWeightAir / 0.08205 / (273.15 + ARI.T1_Entering_DryBulb) / (1.0F + 1.0F / AirConst.MolarWeightRatio * ARI.x1 / 1000.0F))

        ' Zeroing x1 after the density makes the dry-air conversions and CP below use zero
        ' humidity when a special Cp is set.
        If ARI.IsSpecialCp <> 0 Then ARI.x1 = 0
        ARI.KGARIAU = ARI.QUEF * ARI.GAMMAU
        ' Dry-air mass flow and dry-air density divide the moist values by 1 + x.
        ARI.KGARIAS = ARI.KGARIAU / (1.0F + ARI.x1 / 1000.0F)
        ARI.GAMMASEC = ARI.GAMMAU / (1.0F + ARI.x1 / 1000.0F)

        ' A positive volume flow QUEF yields WA60. When QUEF is zero or negative, QUEF is instead
        ' back-calculated from WA60 with the inverse factor 3.6.
        If ARI.QUEF > 0.0F Then
            ARI.WA60 = CSng(ARI.KGARIAS / 3.6)
        Else
            ARI.QUEF = CSng(ARI.WA60 / ARI.GAMMASEC * 3.6)
        End If

        ' With a wet bulb supplied instead of relative humidity, relative humidity is derived and
        ' stored in both UR and UR1, and J1 takes the entering enthalpy.
        If ARI.UR1I = 0.0F And ARI.T1wb > 0.0F Then
            ARI.J1 = ARI.EnthJ
            ARI.UR = ARIRelHum(ARI.T1_Entering_DryBulb, ARI.X, ARI.Pbatter)
            ARI.UR1 = ARI.UR
        End If

        ARI.WA = ARI.WA60 / 1000.0F

        ' A zero QT is derived from an outlet state at dry bulb UDB and relative humidity URH
        ' percent. The outlet humidity ratio comes from the saturation pressure and is floored at
        ' 0, and QT is the enthalpy drop times WA60.
        If ARI.QT = 0.0F Then
            Dim PS2 As Single = ARI.URH / 100.0F * ARISatVaporPress(ARI.UDB)
            ARI.x2 = AirConst.MolarWeightRatio * PS2 / (ARI.PS - PS2)
            If ARI.x2 < 0 Then ARI.x2 = 0.0F
            ARI.J2 = AirEnthal(ARI.UDB, ARI.x2)
            ARI.QT = (ARI.h1 - ARI.J2 * ARI.F4) * ARI.WA60
        End If

        Dim CoeffSec As Single = 1.2F
        ' Spray coils add QT/WA60 to the entering enthalpy and all others subtract it. A zero WA60
        ' makes this division infinite.
        If ARI.IsSprayCoil <> 0 Then
            ARI.H2 = ARI.h1 + ARI.QT / ARI.WA60
        Else
            ARI.H2 = ARI.h1 - ARI.QT / ARI.WA60
        End If

        ' QA uses the fixed CoeffSec of 1.2, not the computed GAMMASEC. VA, the velocity
        ' Coefficients reads, is QA over the face area H·l/1e6, divided by 1000.
        ARI.QA = ARI.WA60 / CoeffSec
        ARI.SEZFRONT = ARI.H * ARI.l / 1000000.0F
        ARI.VA = ARI.QA / ARI.SEZFRONT / 1000.0F
        ' Specific heat is dry Cp plus a vapour term weighted by x1/1000, scaled by F4. A special
        ' Cp instead takes the negated DecP of Dati.TBU1 times F4.
        ARI.CP = (AirConst.DryCp + AirConst.SteamSensible2 * ARI.x1 / 1000.0F) * ARI.F4
        If ARI.IsSpecialCp <> 0 Then
            ARI.CP = -Utils.DecP(ARI.Dati.TBU1) * ARI.F4
        End If

        ' CPG is CP times the same 1.2 factor used for QA.
        ARI.CPG = CoeffSec * ARI.CP

    End Sub

    ''' <summary>
    ''' Linear conversion, so 20 gives 68; T is passed ByRef but is not modified.
    ''' </summary>
    Function CtoF(ByRef T As Single) As Single
        CtoF = CSng(T * 1.8 + 32.0)
    End Function

End Module
