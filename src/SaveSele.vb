''' <summary>
''' Copies the calculation results chosen for the current input position (ActualPos) from
''' Values_From_Calc into that position's row of Values_For_Proj_Saving, with one column per fan
''' speed. SaveSelection is the only public entry point. It clears the row, works out which speed
''' indices have results for the selected unit's md and coil type, and then saves either the single
''' selected speed or every speed column. The fields speed and speed_Dest, and the globals yPrimFun,
''' ySecFun, yRisc and yRaff, carry state between the helpers, so each lookup must set them before
''' DoSav, SaveRisc or SaveRaff reads them. QualiFun decides whether one or two result rows are
''' saved per column, and which row fills the Risc side and which the Raff side.
''' </summary>
Module SaveSele
    ''' <summary>
    ''' Working copy of the caller's cancel flag. Do1Speed may set it, and SaveSelection copies it
    ''' back to Cancel at the end; True stored in a Short becomes -1.
    ''' </summary>
    Private Cancel2 As Short
    ''' <summary>
    ''' Message text read at the start of SaveSelection. Do1Speed shows it when no secondary result
    ''' row exists.
    ''' </summary>
    Private msg1$
    ''' <summary>
    ''' speed is the speed value that GiveYPrimFun and GiveYSecFun match on, and it is also the loop
    ''' counter in ClearValues and DoManySpeeds. speed_Dest is the column of Values_For_Proj_Saving
    ''' that SaveRisc and SaveRaff write.
    ''' </summary>
    Private speed, speed_Dest As Short
    ''' <summary>
    ''' Cancel comes back unchanged unless the single-speed path finds no secondary result, in which
    ''' case it comes back as -1.
    ''' </summary>
    Public Sub SaveSelection(ByRef Cancel As Short)

        Cancel2 = Cancel

        ' Clearing first means that any column not written below holds zeros and empty strings
        ' instead of data from an earlier selection.
        ClearValues()

        Dim speedx As Short

        FrameParm(41)
        msg1 = FramLin()

        '---------------------------------------------------------------------------------------------------
        yPrimFun = inp(ActualPos).SelectedUnit
        ' The selected unit's coil type and md index become the filter for every later lookup;
        ' they are stored in inp and also kept in the shared CoilType and mdIdx.
        CoilType = CoilTypeTab1(yPrimFun)
        inp(ActualPos).CoilType = CoilType
        mdIdx = Values_From_Calc(yPrimFun).md
        inp(ActualPos).mdIdx = mdIdx
        inp(ActualPos).SelectSpeedValue = Values_From_Calc(yPrimFun).ForTo_Speed_Value
        '---------------------------------------------------------------------------------------------------
        inp(ActualPos).FirstSpeed_FILLED = 999
        inp(ActualPos).LastSpeed_FILLED = -1
        '---------------------------------------------------------------------------------------------------
        inp(ActualPos).FirstSpeed = Values_From_Calc(yPrimFun).FirstSpeed
        inp(ActualPos).LastSpeed = Values_From_Calc(yPrimFun).LastSpeed
        '---------------------------------------------------------------------------------------------------
        For speedx = ymin To ymax
            If Values_From_Calc(speedx).md = mdIdx AndAlso CoilType = CoilTypeTab1(speedx) Then
                If Values_From_Calc(speedx).ActualSpeedIdx_of_Calc2 < inp(ActualPos).FirstSpeed_FILLED Then
                    inp(ActualPos).FirstSpeed_FILLED = Values_From_Calc(speedx).ActualSpeedIdx_of_Calc2
                End If

                If Values_From_Calc(speedx).ActualSpeedIdx_of_Calc2 > inp(ActualPos).LastSpeed_FILLED Then
                    inp(ActualPos).LastSpeed_FILLED = Values_From_Calc(speedx).ActualSpeedIdx_of_Calc2
                End If
            End If
        Next
        '---------------------------------------------------------------------------------------------------
        inp(ActualPos).SELECTED_SPEED_COLUMN = Values_From_Calc(yPrimFun).Progressive_of_Speed - (inp(ActualPos).FirstSpeed - inp(ActualPos).FirstSpeed_FILLED)

        ' The 3-speed, 5-speed, all-speed and 1-to-10V ranges, and ResaMax -3, save every speed
        ' column; any other range saves only the selected speed. Or evaluates every test and does
        ' not short-circuit.
        If Selected_Speed_Range = InpPosSpeed_3Standard Or Selected_Speed_Range = InpPosSpeed_5Standard Or inp(ActualPos).ResaMax = -3 Or Selected_Speed_Range = InpPosSpeed_ALL Then
            DoManySpeeds()
        ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
            DoManySpeeds()
        Else
            Do1Speed()
        End If

        ' Hands the possibly updated flag back through the ByRef parameter.
        Cancel = Cancel2

    End Sub
    ''' <summary>
    ''' Saves the selected result row only. The column is the row's speed value itself, not shifted
    ''' by FirstSpeed_FILLED as in DoManySpeeds.
    ''' </summary>
    Private Sub Do1Speed()
        '-----------------------------------------------------------------------------------------
        speed = Values_From_Calc(yPrimFun).ForTo_Speed_Value
        speed_Dest = speed
        ySecFun = 0
        '-----------------------------------------------------------------------------------------
        If inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 5 Or inp(ActualPos).QualiFun = 6 Then
            ySecFun = GiveYSecFun()
            If ySecFun = 0 Then
                DoMsgBox(msg1, 0)
                Cancel2 = True
                Exit Sub
            End If
        End If
        '-----------------------------------------------------------------------------------------
        DoSav()
        '-----------------------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Fills one column per speed, from 1 to the upper bound of the second dimension. The column is
    ''' speed_Dest = speed - FirstSpeed_FILLED + 1, so the first filled speed lands in column 1.
    ''' With FirstSpeed_FILLED 3, speed 3 goes to column 1 and speed 5 to column 3, while speeds 1
    ''' and 2 give 0 or less and are skipped.
    ''' </summary>
    Private Sub DoManySpeeds()
        '-----------------------------------------------------------------------------------------
        Dim TotSpeedNumTot As Short = UBound(Values_For_Proj_Saving, 2)
        For speed = 1 To TotSpeedNumTot
            speed_Dest = (speed - inp(ActualPos).FirstSpeed_FILLED) + 1
            If speed_Dest > 0 Then
                ySecFun = 0
                ' The loop counter speed is the module field, so GiveYPrimFun and GiveYSecFun
                ' match on the current speed. When no row matches they return 0, and DoSav then
                ' works with row 0.
                yPrimFun = GiveYPrimFun()
                If inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 5 Or inp(ActualPos).QualiFun = 6 Then
                    ySecFun = GiveYSecFun()
                End If
                '-----------------------------------------------------------------------------------------
                DoSav()
                '-----------------------------------------------------------------------------------------
            End If
        Next
        '-----------------------------------------------------------------------------------------
        yPrimFun = inp(ActualPos).SelectedUnit
        speed = Values_From_Calc(yPrimFun).ForTo_Speed_Value
        ySecFun = GiveYSecFun()
        '-----------------------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Returns the first index from ymin to ymax whose md, coil type and speed value equal mdIdx,
    ''' CoilType and the field speed, or 0 if none does.
    ''' </summary>
    Private Function GiveYPrimFun() As Short
        Dim ret As Short = 0
        Dim y As Short
        For y = ymin To ymax
            If Values_From_Calc(y).md = mdIdx AndAlso CoilType = CoilTypeTab1(y) AndAlso speed = Values_From_Calc(y).ForTo_Speed_Value Then
                ret = y
                Exit For
            End If
        Next
        GiveYPrimFun = ret
    End Function
    ''' <summary>
    ''' Runs the same search as GiveYPrimFun over the y2min to y2max range. The result is an Object
    ''' holding a Short, or 0 when nothing matches, and it is converted when stored in ySecFun.
    ''' </summary>
    Private Function GiveYSecFun()
        Dim ret As Object = 0
        Dim y2 As Short
        For y2 = y2min To y2max
            If Values_From_Calc(y2).md = mdIdx AndAlso CoilType = CoilTypeTab1(y2) AndAlso speed = Values_From_Calc(y2).ForTo_Speed_Value Then
                ret = y2
                Exit For
            End If
        Next
        GiveYSecFun = ret
    End Function
    ''' <summary>
    ''' Resets every result field of row ActualPos for columns 1 up to the 0-based upper bound of
    ''' dimension 1, the same bound that UBound(..., 2) gives in DoManySpeeds; column 0 is not
    ''' touched. It uses the field speed as its loop counter, which both save paths overwrite
    ''' afterwards.
    ''' </summary>
    Private Sub ClearValues()
        Dim TotSpeedNumTot As Short = Values_For_Proj_Saving.GetUpperBound(1)
        For speed = 1 To TotSpeedNumTot
            Values_For_Proj_Saving(ActualPos, speed).Raffdpw = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffLAT = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffPower = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffPSE = 0
            Values_For_Proj_Saving(ActualPos, speed).Raffqw = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffRows = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffSpeed = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffTU = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAp = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAp_in = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAp_out = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAW = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAW_in = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAW_out = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffNoiseCriteria = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffNoiseR = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffThrowDistance = 0

            Values_For_Proj_Saving(ActualPos, speed).Riscdpw = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscLAT = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscPower = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscPSE = 0
            Values_For_Proj_Saving(ActualPos, speed).Riscqw = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscRows = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscSpeed = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscTU = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAp = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAp_in = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAp_out = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAW = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAW_in = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAW_out = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscNoiseCriteria = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscNoiseR = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscThrowDistance = 0
            Values_For_Proj_Saving(ActualPos, speed).MotorW = 0
            Values_For_Proj_Saving(ActualPos, speed).VOLT = 0

            Values_For_Proj_Saving(ActualPos, speed).AirFlowM3h = 0
            Values_For_Proj_Saving(ActualPos, speed).md = 0
            Values_For_Proj_Saving(ActualPos, speed).PREZ = 0
            Values_For_Proj_Saving(ActualPos, speed).CodiceMagaz = ""
            Values_For_Proj_Saving(ActualPos, speed).MODEL_DESCR_BY_EXECUTION = ""
            Values_For_Proj_Saving(ActualPos, speed).DIMENSION = ""

            Values_For_Proj_Saving(ActualPos, speed).SPEED_NAME = ""

            Values_For_Proj_Saving(ActualPos, speed).ActualModelName = ""
            Values_For_Proj_Saving(ActualPos, speed).ActualModelName_GARREREL = ""

            Values_For_Proj_Saving(ActualPos, speed).Condensed_water = 0

        Next
    End Sub
    ''' <summary>
    ''' Chooses which rows fill the Risc and Raff fields: QualiFun 1 saves yPrimFun as Risc only and
    ''' 2 as Raff only, while 3 and 5 save yPrimFun as Raff and ySecFun as Risc, and 4 and 6 do the
    ''' reverse. Any other value saves nothing. Fields that both sides write, such as MotorW, VOLT,
    ''' SPEED_NAME, the model names, md, PREZ and DIMENSION, end up holding the second row saved.
    ''' </summary>
    Private Sub DoSav()
        If inp(ActualPos).QualiFun = 1 Then
            ' SaveRisc and SaveRaff read yRisc and yRaff, so each index is set just before its
            ' call.
            yRisc = yPrimFun
            SaveRisc()
        End If

        If inp(ActualPos).QualiFun = 2 Then
            yRaff = yPrimFun
            SaveRaff()
        End If

        If inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 5 Then
            yRaff = yPrimFun
            SaveRaff()
            yRisc = ySecFun
            SaveRisc()
        End If
        If inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 6 Then
            yRisc = yPrimFun
            SaveRisc()
            yRaff = ySecFun
            SaveRaff()
        End If
    End Sub
    ''' <summary>
    ''' Copies row yRisc of Values_From_Calc into the Risc fields and the shared fields of column
    ''' speed_Dest in row ActualPos. Condensed_water is not written here, so after a Risc-only save
    ''' it keeps the zero set by ClearValues.
    ''' </summary>
    Private Sub SaveRisc()
        'trasferisco dati della soluzione
        Values_For_Proj_Saving(ActualPos, speed_Dest).Riscdpw = Values_From_Calc(yRisc).dpw
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscLAT = Values_From_Calc(yRisc).LAT
        Values_For_Proj_Saving(ActualPos, speed_Dest).MotorW = Values_From_Calc(yRisc).MotorW
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscPower = Values_From_Calc(yRisc).Power
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscPSE = Values_From_Calc(yRisc).PSE
        Values_For_Proj_Saving(ActualPos, speed_Dest).Riscqw = Values_From_Calc(yRisc).qw
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscRows = Values_From_Calc(yRisc).Nr
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscSpeed = Values_From_Calc(yRisc).ForTo_Speed_Value

        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscTU = Values_From_Calc(yRisc).TU
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAp = Values_From_Calc(yRisc).DBAp
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAp_in = Values_From_Calc(yRisc).DBAp_in
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAp_out = Values_From_Calc(yRisc).DBAp_out
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAW = Values_From_Calc(yRisc).DBAW
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAW_in = Values_From_Calc(yRisc).DBAW_in
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAW_out = Values_From_Calc(yRisc).DBAW_out
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscNoiseCriteria = Values_From_Calc(yRisc).NoiseCriteria
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscNoiseR = Values_From_Calc(yRisc).NoiseR
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscThrowDistance = Values_From_Calc(yRisc).ThrowDistance
        Values_For_Proj_Saving(ActualPos, speed_Dest).SPEED_NAME = Values_From_Calc(yRisc).SPEED_NAME
        Values_For_Proj_Saving(ActualPos, speed_Dest).VOLT = Values_From_Calc(yRisc).VOLT

        Values_For_Proj_Saving(ActualPos, speed_Dest).ActualModelName = Values_From_Calc(yRisc).ActualModelName
        Values_For_Proj_Saving(ActualPos, speed_Dest).ActualModelName_GARREREL = Values_From_Calc(yRisc).ActualModelName_GARREREL

        'trasf elemineti
        Values_For_Proj_Saving(ActualPos, speed_Dest).AirFlowM3h = Values_From_Calc(yRisc).AirFlowM3h
        Values_For_Proj_Saving(ActualPos, speed_Dest).md = Values_From_Calc(yRisc).md
        Values_For_Proj_Saving(ActualPos, speed_Dest).PREZ = Values_From_Calc(yRisc).PREZ
        'trasf elemineti: variab. stringa
        Values_For_Proj_Saving(ActualPos, speed_Dest).CodiceMagaz = Values_From_Calc(yRisc).CodiceMagaz
        Values_For_Proj_Saving(ActualPos, speed_Dest).MODEL_DESCR_BY_EXECUTION = Values_From_Calc(yRisc).MODEL_DESCR_BY_EXECUTION
        Values_For_Proj_Saving(ActualPos, speed_Dest).DIMENSION = Values_From_Calc(yRisc).DIMENSION

    End Sub
    ''' <summary>
    ''' Mirror of SaveRisc for row yRaff and the Raff fields. It also copies Condensed_water, which
    ''' SaveRisc leaves alone.
    ''' </summary>
    Private Sub SaveRaff()
        'trasferisco dati della soluzione
        Values_For_Proj_Saving(ActualPos, speed_Dest).Raffdpw = Values_From_Calc(yRaff).dpw
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffLAT = Values_From_Calc(yRaff).LAT
        Values_For_Proj_Saving(ActualPos, speed_Dest).MotorW = Values_From_Calc(yRaff).MotorW
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffPower = Values_From_Calc(yRaff).Power
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffPSE = Values_From_Calc(yRaff).PSE
        Values_For_Proj_Saving(ActualPos, speed_Dest).Raffqw = Values_From_Calc(yRaff).qw
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffRows = Values_From_Calc(yRaff).Nr
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffSpeed = Values_From_Calc(yRaff).ForTo_Speed_Value

        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffTU = Values_From_Calc(yRaff).TU
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAp = Values_From_Calc(yRaff).DBAp
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAp_in = Values_From_Calc(yRaff).DBAp_in
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAp_out = Values_From_Calc(yRaff).DBAp_out
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAW = Values_From_Calc(yRaff).DBAW
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAW_in = Values_From_Calc(yRaff).DBAW_in
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAW_out = Values_From_Calc(yRaff).DBAW_out
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffNoiseCriteria = Values_From_Calc(yRaff).NoiseCriteria
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffNoiseR = Values_From_Calc(yRaff).NoiseR
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffThrowDistance = Values_From_Calc(yRaff).ThrowDistance
        Values_For_Proj_Saving(ActualPos, speed_Dest).SPEED_NAME = Values_From_Calc(yRaff).SPEED_NAME
        Values_For_Proj_Saving(ActualPos, speed_Dest).VOLT = Values_From_Calc(yRaff).VOLT

        Values_For_Proj_Saving(ActualPos, speed_Dest).ActualModelName = Values_From_Calc(yRaff).ActualModelName
        Values_For_Proj_Saving(ActualPos, speed_Dest).ActualModelName_GARREREL = Values_From_Calc(yRaff).ActualModelName_GARREREL


        'trasf elemineti
        Values_For_Proj_Saving(ActualPos, speed_Dest).AirFlowM3h = Values_From_Calc(yRaff).AirFlowM3h
        Values_For_Proj_Saving(ActualPos, speed_Dest).md = Values_From_Calc(yRaff).md
        Values_For_Proj_Saving(ActualPos, speed_Dest).PREZ = Values_From_Calc(yRaff).PREZ
        'trasf elemineti: variab. stringa
        Values_For_Proj_Saving(ActualPos, speed_Dest).CodiceMagaz = Values_From_Calc(yRaff).CodiceMagaz
        Values_For_Proj_Saving(ActualPos, speed_Dest).MODEL_DESCR_BY_EXECUTION = Values_From_Calc(yRaff).MODEL_DESCR_BY_EXECUTION
        Values_For_Proj_Saving(ActualPos, speed_Dest).DIMENSION = Values_From_Calc(yRaff).DIMENSION
        Values_For_Proj_Saving(ActualPos, speed_Dest).Condensed_water = Values_From_Calc(yRaff).Condensed_water
    End Sub
End Module
