Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' The rating runs only for a spray coil or when T21 is at least TW1; otherwise no outputs are
    ''' computed.
    ''' </summary>
    Sub calc4109_DO()

        ' CALCOLO LA RAPPORTO SUPERFICIE/AREA E ALTEZZA
        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR
        ' CALCOLO LA SEZIONE INTERNA DEI TUBI
        ARI.AIX = Math.Pow(ARI.DI, 2) * 3.1416 / 4.0 * ARI.NC / 1000000.0
        ' CALCOLO LA LUNGHEZZA EFFETTIVA DEI TUBI
        ARI.LE = 0.001 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.TotNT / ARI.NC - 1))

        ' CALCOLO L'UMIDITA', L'ENTALPIA E LA TEMPERATURA DI RUGIADA DELL'ARIA IN USCITA
        EnteringDewPoint()

        ' se batteria estate -> verifico temp ingresso acqua > di temp.rugiada input / inviluppo satur
        If (ARI.IsSprayCoil <> 0 OrElse CBool(ARI.T21 >= ARI.TW1)) Then

            ' CALCOLA I COEFF.DI COP., PREST. E CAL.SENS.
            AriCoeffs()


            ' QUESTI SONO I 3 PARAM CON CUI SI RICAVA IL FATT. DI BY-PASS
            Dim RIS1 As Single
            With ARI
                ' RIS1 keeps RaW from before the surface and fin-pitch corrections below. The
                ' first approach coefficient CAppr in the loop uses this raw value, while C uses
                ' the corrected RaW.
                RIS1 = .RaW

                ' simple versione di ARI (ne' complKANTHAL...)
                .RaD = .RaD * .SurfFactVal
                .RaW = .RaW * .SurfFactVal

                '...correzione RaD e RaW per passo alette
                .RaD = .RaD / .CROSS_FACTOR
                .RaW = .RaW / .CROSS_FACTOR
                ' f starts as 1/RaD for the first FinEffic call; inside the loop it is replaced by
                ' FAW before FinEffic is called again.
                .FA = 1 / .RaD
                .f = .FA
            End With

            ' CALCOLA EFFICIENZA FIN:
            FinEffic()

            ' COEFF. CORRETTIVI DELLA RESIST.TERM.PER LE INCROST.
            ARI.RMD = ARI.RF + ARI.RT
            ARI.WA = ARI.WA60 'portata aria standard indip da qt e altezza sito

            ' Zero means no mean temperature was given, so an input mean of exactly 0 falls back
            ' to the TW1/TW2 average.
            If Not (ARI.GlycolTwmInp = 0) Then
                ' a Tw è già assegnata la Tmedia di Input
                ARI.TWMforFW = ARI.GlycolTwmInp
                ' Speciale and Olio skip the property routines, so their glycol properties, and
                ' TubeWallVisc inside the loop, must already be set.
                If Not (ARI.FluidoInt = ARI.FluidCod.Speciale Or ARI.FluidoInt = ARI.FluidCod.Olio) Then
                    ' simple versione di ARI (ne' complKANTHAL...)
                    GlycAtTwmInp()
                End If
            Else
                ' a Tw è già assegnata la Tmedia acqua
                ARI.TWMforFW = (ARI.TW1 + ARI.TW2) / 2
                If Not (ARI.FluidoInt = ARI.FluidCod.Speciale Or ARI.FluidoInt = ARI.FluidCod.Olio) Then
                    ' simple versione di ARI (ne' complKANTHAL...)
                    GlycAtTMED()
                End If
            End If

            ' DETERMINO DELTA TEMPERATURA ACQUA
            If CBool(ARI.WWI <= 0) Then
                ' With no flow given, flow is derived from the duty, so TW1 and TW2 must differ.
                ' Example: QT 20, DTW 5 and CpGlycol 4.186 give WW ≈ 0.955.
                ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2)
                ARI.WW = ARI.QT / ARI.DTW / ARI.CpGlycol
            Else
                ARI.WW = ARI.WWI * 1000 * ARI.DensGlycol
            End If

            'CALCOLA LA PORTATA SPECIFICA DELL'ACQUA 
            ARI.GlycolMassVel = ARI.WW / ARI.AIX

            ' CALCOLA LA VELOCITA' DELL'ACQUA
            ARI.VW = ARI.GlycolMassVel / ARI.DensGlycol / 1000000.0

            ' CALCOLA I NUMERI ADIMENSIONALI per il calcolo del coeff. termico
            ARI.Reynolds = 1000.0 * ARI.VW * ARI.DI * ARI.DensGlycol / ARI.VisGlycol
            ARI.Prandtl = ARI.CpGlycol * ARI.VisGlycol / ARI.kGlycol

            ' calcolo colburn col metodo precedente
            Dim a1, b1, c1 As Single
            ' The largest of three correlations is used: turbulent (a1), transitional (b1) and
            ' laminar (c1).
            a1 = 0.023 * (ARI.Reynolds ^ 0.8)
            ' b1 is negative while Reynolds^0.666 is below 125, that is below about Re 1400, so it
            ' can only win above that.
            b1 = 0.116 * ((ARI.Reynolds ^ 0.666) - 125) * (1.0 + (ARI.DI / ARI.LS) ^ 0.666)
            c1 = 1.86 * ((ARI.Reynolds * (ARI.DI / ARI.LS)) ^ 0.333)

            Dim maxcolb As Single
            maxcolb = a1
            If maxcolb < b1 Then maxcolb = b1
            If maxcolb < c1 Then maxcolb = c1

            ' Example: Re 10000 with DI/LS 0.01 gives a1 36.5, b1 40.8 and c1 8.6, so Colburn =
            ' 40.8 / 10000 = 0.00408.
            ARI.Colburn = maxcolb / ARI.Reynolds

            ' CALCOLA IL COEFFICIENTE TERMICO LATO ACQUA
            If Not ARI.WWI <= 0.0 Then
                ' With a given flow, TW2 is recomputed from the duty instead of being taken as
                ' input; a spray coil puts it below TW1.
                ARI.DTW = ARI.QT / (ARI.WW * ARI.CpGlycol)
                ARI.TW2 = ARI.TW1 + ARI.DTW
                ' per umidificatore evaporativo
                If ARI.IsSprayCoil <> 0 Then ARI.TW2 = ARI.TW1 - ARI.DTW
            End If

            ' rapporto bagnamento specifico prima iterazione
            ' simple versione di ARI (ne' complKANTHAL...)
            ARI.y = (ARI.TW2 - ARI.TW1) / (ARI.h1 - ARI.H2)

            ' INIZIO DEL CICLO DI CONVERGENZA PER LA TEMP.SUPERF. DEI TUBI
            '  SE IL BAGNAMENTO AVVIENE NELLA PRIMA FILA(COSTRUZ.SOTTOSOPRA)
            '  åAUMENTARE L'INDICE SUPERIORE DEL CICLO DEL 1'LOOP DI CONVERGENZA

            Dim j As Short
            Dim NewMinTubeWTemp As Single
            j = 0 'contatore

            NewMinTubeWTemp = ARI.TWMforFW ' assegno la Tw media da glycAtMedTemp
            ARI.TubeWallTemp = NewMinTubeWTemp

            ' The loop runs at most 21 passes and ends early once TubeWallTemp moves less than 1.0
            ' between passes. If it never converges, the values of the last pass are kept and
            ' nothing marks this.
            Do
                j = j + 1
                '** DETERMINO IL NUMERO DI PRANDTL, L'ENTALPIA, IL PESO DI VAP.A SAT. E IL CP
                '   PER LA MISCELA LIQUIDA E VAPOR D'ACQUA ALL'INTERFACCIA DEL TUBO (TW)
                If Not (ARI.FluidoInt = ARI.FluidCod.Speciale Or ARI.FluidoInt = ARI.FluidCod.Olio) Then
                    ' simple versione di ARI (ne' complKANTHAL...)
                    GlycAtWallTemp()
                End If

                ARI.ViscRatio = (ARI.TubeWallVisc / ARI.VisGlycol) ^ 0.14

                'CALCOLA IL COEFFICIENTE TERMICO LATO ACQUA
                'calcola coeff di Colburn col metodo precedente
                ARI.FW = ARI.Colburn * ARI.CpGlycol * ARI.GlycolMassVel / (ARI.ViscRatio * ARI.Prandtl ^ (2 / 3))

                'questo è il coeff unitario che potrebbe essere inserito direttamente nella proc di Calcolo
                If ARI.HiInput > 0 Then ARI.FW = ARI.HiInput

                ARI.RW = ARI.b * (1 / ARI.FW + ARI.FF)

                '** CALCOLA I COEFF.BLAN.PER LE PARZ.AS.E DA UTILIZZ.INIZIALM.
                '** IL PROC. RELATIVO AL FATT.DI EFFIC.DELLE ALETTE PER TROVARE
                ' Tase temporaneo
                ARI.CAppr = (ARI.RW + ARI.RMD) / (1.018 * RIS1)

                ' *** ARI questo per misura umidif(sempre coil cooling con spray):
                If ARI.IsSprayCoil <> 0 Then ARI.HB = ARI.h1
                ' The boundary enthalpy comes from the water/air balance with slope y and is
                ' divided by CAppr + y.
                If ARI.IsSprayCoil = 0 Then ARI.HB = (ARI.T21 - ARI.TW2 + ARI.y * ARI.h1 + ARI.CAppr * ARI.H21) / (ARI.CAppr + ARI.y)

                ' VERIFICO IL TIPO DI BAGNAMENTO
                ARI.BAGN = "PAR"
                ' Each pass classifies the coil: HB at or above h1 is all wet, and HB below H2 is
                ' dry with HB clamped to H2. Anything else is partial, with TWB interpolated along
                ' y. A spray coil always comes out all wet, since its HB equals h1.
                If CBool(ARI.HB >= ARI.h1) Then
                    ARI.BAGN = "TOT"
                    SetAllWet()
                End If
                If ARI.IsSprayCoil <> 0 Then
                    'umidificazione adiabatica TABLE 2 ARI pag.31
                    'rapporto bagnamento specifico prima iterazione
                    ARI.TWB = ARI.TW2
                Else
                    If Not CBool(ARI.HB >= ARI.H2) Then
                        ARI.HB = ARI.H2
                        ARI.BAGN = "DRY"
                        ARI.TWB = ARI.TW1
                    Else
                        ' simple versione di ARI (ne' complKANTHAL...)
                        ARI.TWB = ARI.TW2 - ARI.y * (ARI.h1 - ARI.HB)
                    End If
                End If

                ' Inizio calcolo DELLE medie e tubetemp
                ARI.HB1 = ARI.HB
                ARI.TWB1 = ARI.TWB
                ARI.TWm = (ARI.TW1 + ARI.TWB) / 2.0
                ARI.HM = (ARI.HB + ARI.H2) / 2.0

                '***TROVA LA TEMP. SUPERF. IN ARI.TSM PER L'ARIA E HUM ASS..., HSM:
                FindSurfTemp()

                '   DETERMINO IL SURRISCALDAM. DELL'ARIA E L'ENTALPIA A FONDO SCALA/NON
                '   UTILIZZATA..IL SURRIS.AVR É Cp RELATIVO A JM (LIQUIDA-VAPORE)
                'Cp è valore al punto a Temsatur
                '** IL CALORE SPEC.VAP.SAT.PUò ESSERE e' LETTO DA EDP_SET.NITS:'1.86, PER IP
                'simple versione di ARI (ne' complKANTHAL...)

                'calcolo Enth J con Temperature nuove (aria a terra)
                ARI.X = ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TSM, ARI.X)
                ARI.J1 = ARI.EnthJ

                'simple versione di ARI (ne' complKANTHAL...)
                'calcolo X e EnthJ Aria, e Temperature nuove (aria a terra)
                Dim DCp As Single
                ' DCp takes X at TSM, so it must be computed before X is recomputed at TSM + 0.1.
                DCp = AirConst.DryCp + AirConst.SteamSensible2 * ARI.X
                ARI.T = ARI.TSM + 0.1
                ARI.X = ARIAbsUmidity(ARI.T, ARI.T, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.T, ARI.X)
                ARI.J2 = ARI.EnthJ
                ' This is the slope of saturated enthalpy over 0.1 degree divided by DCp. For
                ' example, J1 50.00, J2 50.28 and DCp 1.02 give M2CP = 0.28 / 0.102 ≈ 2.75.
                ARI.M2CP = (ARI.J2 - ARI.J1) / (0.1 * DCp)

                'CALCOLO IL RAPP.TRA SUPERF. DESUM.(SENZ'ALETTE) & AREA AUTOS.DELLE ALETTE
                ARI.FAW = ARI.M2CP / ARI.RaW
                ARI.f = ARI.FAW

                ' CALCOLA LA MEDIA DELL'EFFIC.TOT.DELLE ALETTE
                FinEffic()

                ' VALUTO IL COEFF. DELLA RESIST.TERM. PER LE INCROST. DEL LATO ACQUA
                ARI.RMW = ARI.RF + ARI.RT

                ' CALCOLA IL COEFFICIENTE DI SICUREZZA
                ' simple versione di ARI (ne' complKANTHAL...)
                ARI.C = (ARI.RW + ARI.RMW) / (1.018 * ARI.RaW)

                'SE ASPERSIONE Vedi [A modified equation for humidifier efficiency]
                'ASHRAE 1998 Volume 63, Number 1 avg di 3 valori previsti
                'prima iterazione adiabatico TABLE 2 ARI pag.31
                '[par_A.modif_equat.for_humidif.eff]
                If ARI.IsSprayCoil <> 0 Then
                    ARI.HB = ARI.h1
                End If

                'ricalcolo rapp HB e TWB in caso di Batt X Cooling
                If ARI.IsSprayCoil = 0 Then ARI.HB = (ARI.T21 - ARI.TW2 + ARI.y * ARI.h1 + ARI.C * ARI.H21) / (ARI.C + ARI.y)

                'USATO IN CICLO RISC per calc SURFTEMP ATTRAVERSO TUBI e ALETTE
                'Mean Air Enthalpy in test section
                ARI.MeanAirEnth = 0.5 * (ARI.h1 + ARI.H2)
                '----------

                '* DETERMINO LE TEMP. SUPERF. ALLA RADICE E ALL'ESTREMITA'DELLE ALETTE
                '   åSTIMO IL PROBLEMA PER IL CASO DI BAGN. DI TUTTE LE ALETTE
                '   åCALC. LA TEMP. SUPERF. SU ENTRAMBE LE FACCE DELL'ALETTA
                '   åCALC. LA RAPPRES. MEDIA DELLA TEMP. SUPERF. PER OGNUNA DELLE 2 FACCE
                '   åVERIF.CHE LA TEMP. SUPERF. SIA LA STESSA A OGNI DATO RAPP DI BAGN.SPEC.
                '   åVERIF.VALIDITA' DEL CONCETTO DI1-VALORE MEDIO PER LE TEMP SUPERF.
                '   åCALC.LA TEMP.MEDIA SUPERF.DELL'ALETTA TRAMITE IL COEFF.DI CORREZ.
                '   åSTIMO LA TMEP.MEDIA DELLESUPERFICIE UTILIZZ.ECCETTO IL CASO DI BAGN TOTALE
                '** Qui Tw è la Tw media23/03/2010
                '** CERCA LA TEMP. SUPERF. DEL TUBO (TW) E L'ENTALPIA,L'UMIDITA',TA.R-FIN
                '  DETERMINO Ta @ parete fin e  Ta @ sur tubo in caso di bagn parz
                If ARI.BAGN = "DRY" Then
                    ' se Bagnamento DRY non calcolo JAA1, ma imposto Ta@totalbagn
                    ARI.AirTempAtTgm = 0.0
                    ' TubeWallTemp is set to TWMforFW, the same value the comparison starts from,
                    ' so a coil found dry on the first pass leaves the loop at once.
                    ARI.TubeWallTemp = ARI.TWMforFW
                    ARI.SurfTempAtTgm = 0.0
                    GoTo NextIterat
                End If

                If ARI.BAGN = "PAR" And ARI.MeanAirEnth >= ARI.HB Then
                    'calcola J1, Tase, e Tfin attorno tubo (JFA1,JTB1,JFTW,J4WM,JAA1)
                    ARI.AirTempAtTgm = ARI.T1_Entering_DryBulb - 0.5 * ARI.QT / (1.018 * ARI.WA60)
                    ARI.TubeWallTemp = ARI.TWMforFW + ARI.RW * (ARI.AirTempAtTgm - ARI.TWm) / (ARI.RaD + ARI.RMD + ARI.RW)
                    ARI.SurfTempAtTgm = 0.0
                Else
                    'verifico nella prox iterazione se è veramente bagn totale (HB>h1)
                    'calcola J1, Taev,Tw,e relativo Tsm (JFA1,JTB1,JFTW,J4WM,JAA1)
                    'in pratica il ciclo calcola:
                    ' TW fin
                    'X tsm
                    'T effect su tubo CONTROO
                    'prox temp effect in funz del T
                    'prox J1  in funz della Tase
                    'J4wm in funz di TW fin
                    '******************************* NUOVO CICLO
                    'ho in ARI.T21 = temp aria entrata
                    'ho in TWMforFW = temp di convergenza per effetto stratif

                    Dim Tsmax, t1, de As Single
                    Dim a4, a5 As Short

                    'CHECK SURF TEMP FROM ENTERING WB TO ENTERING DB
                    'PER VERIFICARE CHE ARIAJ> JM
                    'Setta a TFWM o viceversa

                    Tsmax = ARI.T21
                    ' The search runs from the mean water temperature up to T21; a spray coil
                    ' searches in the opposite direction.
                    t1 = ARI.TWMforFW

                    If ARI.IsSprayCoil <> 0 Then
                        Tsmax = ARI.TWMforFW
                        t1 = ARI.T21
                    End If

                    de = Tsmax - t1

                    ARI.SurfTempAtTgm = t1
                    ' This is a coarse-to-fine search: four passes, each with a step a tenth of
                    ' the one before. Each pass takes up to ten steps and steps back one after the
                    ' first overshoot. A range of 10 degrees gives steps of 1, 0.1, 0.01 and
                    ' 0.001. A pass that never overshoots still ends nine steps further on.
                    For a5 = 1 To 4
                        de = de / 10.0

                        For a4 = 1 To 10
                            ARI.SurfTempAtTgm = ARI.SurfTempAtTgm + de
                            'calcolo Umidità Ambiente
                            ARI.X = ARIAbsUmidity(ARI.SurfTempAtTgm, ARI.SurfTempAtTgm, ARI.Pbatter)
                            'calcolo entalpia
                            ARI.EnthJ = AirEnthal(ARI.SurfTempAtTgm, ARI.X)
                            ARI.AirEnthAtTgm = ARI.EnthJ * ARI.F4

                            ' devo cercare la temperatura Superf alette
                            ' superando il range di Tsmax e usarla come Tempsup in caso bagn totale
                            If (ARI.TWMforFW + ARI.C * (ARI.MeanAirEnth - ARI.AirEnthAtTgm) - ARI.SurfTempAtTgm) * de < 0 Then
                                Exit For
                            End If
                        Next
                        'piu' indietro per la prox iterazione
                        ARI.SurfTempAtTgm = ARI.SurfTempAtTgm - de
                    Next

                    ' AirEnthAtTgm still holds the value from the last point tested, which is
                    ' always one step beyond the stepped-back SurfTempAtTgm.
                    ARI.TubeWallTemp = ARI.TWMforFW + ARI.RW * (ARI.MeanAirEnth - ARI.AirEnthAtTgm) / (1.018 * ARI.RaW)
                End If

NextIterat:

                '----------- ARI questo per tutti 3 i casi
                If Math.Abs(ARI.TubeWallTemp - NewMinTubeWTemp) < 1.0# Then Exit Do

                NewMinTubeWTemp = ARI.TubeWallTemp
            Loop Until j > 20

            ' * SE IL BAGN NON é TOTALE VERIFICA CHE IL VALORE DI APPRCH SIA < DI OGNI
            '   PARZ.DI dTLM CON APPRCH CONSTANTE ABOVE VALUE é "OK".-
            ' * SE BAGN TOTALE é CONSIDERATO "OK"

            ' DETERMINO IL TIPO DI BAGNAMENTO
            ARI.BAGN = "PAR"
            ' The final classification repeats the per-pass rules on HB from the last pass. For
            ' partial and dry coils it splits the duty into a dry part QTD and a wet part QTW.
            If CBool(ARI.HB >= ARI.h1) Then
                ARI.BAGN = "TOT"
                SetAllWet()
            Else
                If CBool(ARI.HB < ARI.H2) Then
                    ARI.HB = ARI.H2
                    ARI.BAGN = "DRY"
                    ARI.TWB = ARI.TW1
                End If

                ' ARI-ME
                ' se solo sensib , calcolo AlettaTemp,AC &Criterio Rivest
                ' LE VARIABILI SONO CONDENSATE E SCARICATE
                ARI.QTD = ARI.WA * (ARI.h1 - ARI.HB)
                ARI.TB = ARI.T1_Entering_DryBulb - ARI.QTD / (1.018 * ARI.WA)
                ' This is the log-mean temperature difference of the dry section, so both end
                ' differences must have the same sign and must differ. Example: T1 30, TW2 12, TB
                ' 18 and TWB 7 give (18 - 11) / ln(18/11) ≈ 14.2.
                ARI.DTM = (ARI.T1_Entering_DryBulb - ARI.TW2 - (ARI.TB - ARI.TWB)) / Math.Log((ARI.T1_Entering_DryBulb - ARI.TW2) / (ARI.TB - ARI.TWB))

                'calcola Area superf umidita
                ARI.ACD = ARI.QTD * (ARI.RW + ARI.RaD + ARI.RMD) / ARI.DTM

                ' calcola Qtot umidita
                ARI.QTW = ARI.QT - ARI.QTD
                ARI.TS1 = ARI.T21
            End If

            '--- prima di FIND1PT DEVO CHIAMARE QUESTE SUBROUTINES--------
            SurfTempAtInlet()
            '-------------------------------------------------------------------------------------
            ' setta stdcalc Cmen - ARI DEFINISCO IL BAGN FISICO:
            ARI.BAGN = "PAR"
            ' A non-spray coil counts as all wet only if TS1 is below T21. Otherwise TS1 is held
            ' at T21 and wetting stays partial.
            If CBool(ARI.HB >= ARI.h1) Then
                If CBool(ARI.IsSprayCoil <> 0) Then
                    'Spray coil 1st iterat
                    ARI.BAGN = "TOT"
                    SetAllWet()
                ElseIf CBool(ARI.TS1 < ARI.T21) Then
                    ARI.BAGN = "TOT"
                    SetAllWet()
                Else
                    ' not spray and TS1 >= T21
                    ARI.TS1 = ARI.T21 ' Surface Temp
                End If
            End If 'If ARI.HB >= ARI.h1 Then

            If ARI.IsSprayCoil = 0 Then
                If CBool(ARI.HB < ARI.H2) Then
                    ARI.HB = ARI.H2
                    ARI.BAGN = "DRY"
                End If
            End If

            '---- funzione OK ------
            SurfTemAtOutlet()

            'No la confronto con HSur-out quindi non posso assegnare HS1 e HS2
            If ARI.QTD > 0 Then
                ARI.HS1 = ARI.H21
            End If

            ' CALCOLA LA FORZA MOTRICE MEDIA COI CALORI AL FRONTE
            Dim DhmRatio As Single
            ' This is the log-mean enthalpy difference over the wet part. Example: HB - HS1 = 20
            ' and H2 - HS2 = 10 give DHM = 10 / ln 2 ≈ 14.4. A ratio of zero or below has no log,
            ' so ACW gets 999999 instead, and a dry coil then resets ACW to 0.
            DhmRatio = (ARI.HB - ARI.HS1) / (ARI.H2 - ARI.HS2)
            ' Per sicurezza per valori ESTREMI di temperatura (es: 160°C)
            If DhmRatio > 0 Then
                ARI.DHM = (ARI.HB - ARI.HS1 - (ARI.H2 - ARI.HS2)) / Math.Log(DhmRatio)
                If ARI.IsSprayCoil <> 0 Then ARI.DHM = -ARI.DHM
                ' CALCOLA LA SUP.DI SCAMB. NECESSARIA PER RAFFREDD. DELL'UMIDITA'
                ' simple versione di ARI (ne' complKANTHAL...)
                ARI.ACW = 1.018 * ARI.RaW * ARI.QTW / ARI.DHM
            Else
                ARI.ACW = 999999
            End If

            'CALCOLA IL COEFF. PER STIMARE IL FATTORE DI BYPASS (by-pass se CC<5)
            If ARI.BAGN = "DRY" Then ARI.ACW = 0.0

            'CALCOLA LA SUP.DI SCAMBIO TOTALE E IL NR
            ARI.AC = ARI.ACD + ARI.ACW
            ' CALCOLA IL NR DI FILE
            ARI.NrReq = ARI.NR * ARI.AC / ARI.AO

            ' DETERMINO IL FATTORE DI BYPASS E LE CONDIZIONI DI USCITA DELL'ARIA
            ARI.CC = ARI.ACW / (1.0182 * ARI.RaW * ARI.WA60)
            ' EC = exp(-CC) is the bypass factor; for example, CC 2 gives EC ≈ 0.135.
            ARI.EC = Math.Exp(-ARI.CC)

            'DETERMINO IL PTO DI SATUR VIRTUALE FITTIZIO
            If CBool(ARI.EC = 1) Then
                ' With no wet area, EC is 1 and the formula below would divide by zero, so HES is
                ' set to 0.
                ARI.HES = 0
            Else
                ' Example: HB 60, H2 40 and EC 0.135 give HES = 60 - 20 / 0.865 ≈ 36.9.
                ARI.HES = ARI.HB - (ARI.HB - ARI.H2) / (1.0 - ARI.EC) 'inviluppo del by-pass
            End If

            ' DETERMINO LA TEMP.EFFETT.DELLA SUP.DEL CIL.
            ARI.GlycolFricFac = 0.01! ' per mancanza laminarflow solo se pitch<18 else 0.005
            EffectSurfTemp()

            'DETERMINO LE TEMP.DI USCITA
            ARI.T2_Leaving_dry_bulb = ARI.TES + (ARI.TB - ARI.TES) * ARI.EC
            LeavingCondit()


            ' CALCOLA LE CADUTE DI PRESSIONE ARIA ACQUA
            If Not CBool(ARI.IsCHC410Program = 0) Then
                ' A nonzero IsCHC410Program uses only the wet pressure drop. Otherwise, when
                ' StandardCalc is set, the dry and wet drops are weighted by their shares of AC.
                ARI.DPAJ = WetAirDP()
            Else
                ' Standard in CH print HC410
                If CBool(ARI.StandardCalc <> 0) Then
                    ARI.DPAJ = DryAirDP() * ARI.ACD / ARI.AC + WetAirDP() * ARI.ACW / ARI.AC
                Else '                ". Simple standard HC420GENE
                    ARI.DPAJ = WetAirDP()
                End If
            End If
            ' Spray coils add 30% to the air pressure drop whichever branch was taken.
            If CBool(ARI.IsSprayCoil <> 0) Then
                ' ++ per batt a spruzzo
                ARI.DPAJ = ARI.DPAJ * 1.3
            End If

            ' DETERMINO LA PORTATA UNITARIA D'ACQUA:
            If Not CBool(ARI.StandardCalc = 0) Then ARI.dpw = WaterDP()

            ' determino il sensible factor batt raffredd
            ARI.RC = Math.Abs(ARI.CP * (ARI.T1_Entering_DryBulb - ARI.T2_Leaving_dry_bulb) / (ARI.h1 - ARI.H2))
            ' RC non oltre 1
            If (ARI.RC > 1) Then ARI.RC = 1
        End If  ' T21>=Tw1
    End Sub

    Public Sub AriCoeffs()
        ' *****************************************************
        ' ****  CALCOLO DEI COEFFICIENTI DI CONVEZIONE ****
        ' ****       IN BASE ALLA SUP.ANTERIORE        ****
        ' *****************************************************
        Coefficients()
    End Sub

End Module
