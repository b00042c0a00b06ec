' Loads the stored input record of the current position, inp(ActualPos), into the form's lists and
' text boxes. Out-of-range stored values are clamped, and the corrected values are written back
' into the record. Model checks (IS_xxx) and user checks (IsUser) then lock or unlock lists and
' force fixed values. FixData_atLoad_or_atChangPos drives everything in a fixed order, and the
' helpers after it read selections that the driver has already set. Disabled lists are changed by
' enabling them, setting SelectedIndex and disabling them again, so their enabled state is kept.
Partial Friend Class AskMobil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fan type is resolved before motor type and coils, and ResaMax is normalised before InsSpeeds
    ''' reads it. The model-specific helpers run last, so they override the generic selections made
    ''' earlier.
    ''' </summary>
    Private Sub FixData_atLoad_or_atChangPos()
        Dim CLICK_STOP_SAVED As Short
        CLICK_STOP_SAVED = CLICKSTOP
        ' CLICKSTOP is set to -1 for the whole load. The saved value is restored after the
        ' Try/Catch, so it comes back even when an exception is caught.
        CLICKSTOP = -1
        Try
            '--------------------------------------------------
            If idxEsecuz < 0 Then
                MTO_ACCESSORIES.Visible = False
                CHECKED_COMBO_BTN_DROPDOWN.Visible = False
                CHECKED_COMBO_LABEL.Visible = False
                CHECKED_COMBO_PICT.Visible = False
                CKCOMBO_LIST2.Visible = False

            ElseIf IS_MTL() Or IS_MTL_ECM() Then
                ' For MTL models, MTO_ACCESSORIES replaces the plain Esecuz list and the
                ' checked-combo controls, which are all hidden.
                MTO_ACCESSORIES.Visible = True

                CHECKED_COMBO_BTN_DROPDOWN.Visible = False
                CHECKED_COMBO_LABEL.Visible = False
                CHECKED_COMBO_PICT.Visible = False
                CKCOMBO_LIST2.Visible = False
                lst(idxEsecuz).Visible = False
                Set_MTO_ACCESSORIES_State()

            ElseIf IS_CVP() Or IS_CVP_ECM() Then
                ' These models fill the checked list with version descriptions instead of using
                ' the plain Esecuz list.
                CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CVP()

            ElseIf IS_CFF_ECM() Then
                CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CFF()

            ElseIf (IsUser("MELREMEX")) Then
                If IS_CCN() Or IS_CCN_ECM() Then
                    CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CCN_Melremex()
                ElseIf IS_CRC() Or IS_CRC_ECM() Then
                    CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CRC_Melremex()
                Else
                    SetEsecuzVisible()
                End If
            Else
                SetEsecuzVisible()
            End If

            ' This runs even when idxEsecuz is negative, so the accessory state is still set for
            ' MTL models on forms without an Esecuz list.
            If IS_MTL() Or IS_MTL_ECM() Then
                Set_MTO_ACCESSORIES_State()
            End If
            ' The state is first taken from the stored Esecuz code, and then the code is
            ' recomputed from that state.
            If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Then
                CKCOMBO_LIST2_Set_State_From_Esecuz_Code()
                CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
            End If
            If (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM()) And (IsUser("MELREMEX")) Then
                CKCOMBO_LIST2_Set_State_From_Esecuz_Code()
                CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
            End If

            Dim th As Short
            ' These models skip restoring Esecuz into the plain list. Their versions come from the
            ' checked list or from the MELREMEX calls at the end.
            If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Or IS_CRR_ECM() Then
                'Se il ventilatore è CVP non metto niente
            ElseIf (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM()) And (IsUser("MELREMEX")) Then
                ' Niente, ci pensa CRN_Et al...
            ElseIf idxEsecuz >= 0 Then
                If (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) And IsUser("MELREMEX") Then
                    'NIENTE ci pensa CRN_Et al...
                Else
                    ' Esecuz is 1-based, so a stored 3 selects index 2. A stored 0 gives index -1,
                    ' which clears the selection and triggers the fallback below. Values above the
                    ' item count leave the current selection untouched.
                    th = inp(ActualPos).Esecuz
                    If th <= lst(idxEsecuz).Items.Count Then
                        If lst(idxEsecuz).Enabled Then
                            lst(idxEsecuz).SelectedIndex = th - 1
                        Else
                            lst(idxEsecuz).Enabled = True
                            lst(idxEsecuz).SelectedIndex = th - 1
                            lst(idxEsecuz).Enabled = False
                        End If
                    End If
                    ' If nothing ends up selected, the first entry is chosen and Esecuz is stored
                    ' as 1 to match it.
                    If lst(idxEsecuz).Items.Count > 0 Then
                        If lst(idxEsecuz).SelectedIndex < 0 Then
                            If lst(idxEsecuz).Enabled Then
                                lst(idxEsecuz).SelectedIndex = 0
                            Else
                                lst(idxEsecuz).Enabled = True
                                lst(idxEsecuz).SelectedIndex = 0
                                lst(idxEsecuz).Enabled = False
                            End If
                            inp(ActualPos).Esecuz = 1
                        End If
                    End If
                End If
            End If
            tx1(idxPosizNam).Text = RTrim(inp(ActualPos).Posiz)
            tx1(idxNumUnit).Text = CStr(inp(ActualPos).NumUnit)

            Dim th1, i As Short
            '-----------------------------------------
            lst(idxPosizsList).DropDownHeight = lst(idxPosizsList).ItemHeight * 20
            lst(idxPosizsList).DrawMode = DrawMode.Normal
            lst(idxPosizsList).Items.Clear()
            '-----------------------
            For th = 1 To InOff.NumOfPositions
                'sicurezza aggiunta tempo estivo
                If InStr(inp(th).Posiz, vbNullChar) Then
                    inp(th).Posiz = ""
                End If
                lst(idxPosizsList).Items.Add(Format(th, "0") & ") " & inp(th).Posiz)
            Next th
            ' ActualPos is 1-based, so the label numbers below equal ActualPos.
            lst(idxPosizsList).SelectedIndex = ActualPos - 1
            lbl(idxNumUnit).Text = lblNumUnit & " N." & Format(lst(idxPosizsList).SelectedIndex + 1, "")
            ' For the users in this list, the position-name label is shown without its number.
            If IsUser("DRAVIRIA CARRIER MILAZO TALTAVIO ZENROBEX WELNOTIA ZENVORO CYBETEC SYTANIX GARRINIX MTA") Then
                lbl(idxPosizNam).Text = lblPosizNam
            Else
                lbl(idxPosizNam).Text = lblPosizNam & " N." & Format(lst(idxPosizsList).SelectedIndex + 1, "")
            End If
            '-----------------------------
            '-----------------------------
            If IsUser("MELREMEX") Then
                ' For these users FanType is converted to a display code before the list lookup.
                ' It is converted back after the selection below, so the stored code can differ
                ' from the shown one.
                inp(ActualPos).FanType = MELREMEX_Give_Fantype_NO_Motor()
            End If
            If (IsUser("FAIR")) Then
                inp(ActualPos).FanType = FAIR_Give_Fantype_To_Show()
            End If
            ' Codes above 100 pass through unchanged. Codes up to 100 outside 1..25, for example 0
            ' or 30, become 1.
            If inp(ActualPos).FanType <= 100 AndAlso (inp(ActualPos).FanType < 1 Or inp(ActualPos).FanType > 25) Then
                inp(ActualPos).FanType = 1
            End If
            ' Shown_FanTypes_Codes is 1-based and parallel to the list items, and the last match
            ' wins. With codes {3,5,7}, FanType 5 selects index 1. With no match, the first shown
            ' code is stored and index 0 is selected.
            th1 = -1
            For i = 1 To lst(idxFanType).Items.Count
                If Shown_FanTypes_Codes(i) = inp(ActualPos).FanType Then th1 = i - 1
            Next i
            If th1 < 0 Then
                inp(ActualPos).FanType = Shown_FanTypes_Codes(1)
                th1 = 0
            End If
            lst(idxFanType).SelectedIndex = th1
            '-----------------------------
            '-----------------------------
            If IsUser("MELREMEX") Then
                inp(ActualPos).FanType = MELREMEX_Give_Fantype_from_Motor()
            End If
            If (IsUser("FAIR")) Then
                inp(ActualPos).FanType = FAIR_Give_Fantype_from_Show()
            End If
            '-----------------------------
            If idxMotorType > 0 Then
                ' MotorType is used directly as a 0-based index.
                lst(idxMotorType).SelectedIndex = inp(ActualPos).MotorType
                MELREMEX_Give_Fantype_from_Motor()
            End If
            '-----------------------------
            th1 = inp(ActualPos).NumOfCoils - 1
            If (IS_SK() Or IS_SKECM()) And (IsUser("FAIR")) Then
                FAIR_NumOfCoils_To_Show()
            Else
                If idxNumOfCoils >= 0 Then
                    If lst(idxNumOfCoils).Enabled Then
                        lst(idxNumOfCoils).SelectedIndex = th1
                    Else
                        lst(idxNumOfCoils).Enabled = True
                        lst(idxNumOfCoils).SelectedIndex = th1
                        lst(idxNumOfCoils).Enabled = False
                    End If
                End If
            End If
            '-----------------------------
            ChkQualiFun()

            '-----------------------------
            If inp(ActualPos).ResaMax <> 0 AndAlso inp(ActualPos).ResaMax <> -1 AndAlso inp(ActualPos).ResaMax <> -2 AndAlso inp(ActualPos).ResaMax <> -3 Then
                If IsDLL_TEST Then
                    inp(ActualPos).ResaMax = -1
                ElseIf IsUser("ZENROBEX") Then
                    inp(ActualPos).ResaMax = -1
                Else
                    inp(ActualPos).ResaMax = 0
                End If
            End If
            ' The list index is -ResaMax clamped to the list size. ResaMax -2 with 4 items gives
            ' index 2, and with 2 items gives index 1.
            If idxResaMax < 0 Then
                Actual_ResaMax_SelectedIndex = 1
            Else
                th = -inp(ActualPos).ResaMax
                i = lst(idxResaMax).Items.Count - 1
                If th < 0 Then
                    th = 0
                End If
                If th > i Then
                    th = i
                End If
                lst(idxResaMax).SelectedIndex = th
            End If
            '-----------------------------
            '-----------------------------
            InsSpeeds()
            lst(idxSpeed).SelectedIndex = inp(ActualPos).speed - 1

            SetResaMaxModel()
            SetModelsByCoil()
            InsSpeeds()

            lst(idxSpeed).SelectedIndex = inp(ActualPos).speed - 1
            '-----------------------------
            If inp(ActualPos).PowerDat < 1 Or inp(ActualPos).PowerDat > 2 Then
                inp(ActualPos).PowerDat = 1
            End If
            th1 = inp(ActualPos).PowerDat - 1
            If idxPowerDat < 0 Then
                inp(ActualPos).PowerDat = 1
            Else
                If lst(idxPowerDat).Enabled Then
                    lst(idxPowerDat).SelectedIndex = th1
                Else
                    lst(idxPowerDat).Enabled = True
                    lst(idxPowerDat).SelectedIndex = th1
                    lst(idxPowerDat).Enabled = False
                End If
            End If
            '-----------------------------
            IsTotPower = (inp(ActualPos).PowerDat = 1)
            inp(ActualPos).IsSensPower = (inp(ActualPos).PowerDat = 2)
            '-----------------------------
            lst(idxWaterDat).SelectedIndex = inp(ActualPos).WaterDat - 1
            '-----------------------------
            If idxMaxNoiseLevel > 0 Then
                th1 = inp(ActualPos).dBa_Dat
                th = idxMaxNoiseLevel
                If lst(th).Enabled Then
                    lst(th).SelectedIndex = th1
                Else
                    lst(th).Enabled = True
                    lst(th).SelectedIndex = th1
                    lst(th).Enabled = False
                End If
            Else
                inp(ActualPos).dBa_Dat = 0
            End If
            '-----------------------------
            '-----------------------------
            th1 = inp(ActualPos).GlycolConcIdx
            If lst(idxGlycolDat).Enabled Then
                lst(idxGlycolDat).SelectedIndex = th1
            Else
                lst(idxGlycolDat).Enabled = True
                lst(idxGlycolDat).SelectedIndex = th1
                lst(idxGlycolDat).Enabled = False
            End If
            '-----------------------------
            IsWaterFlow = (inp(ActualPos).WaterDat = 1)
            IsWaterTemp = (inp(ActualPos).WaterDat = 2)
            IsWaterDrop = (inp(ActualPos).WaterDat = 3)


            ' With QualiFun 1, AirDat and the air flags are left as they are. Otherwise AirDat is
            ' clamped to 1..2 and sets exactly one of IsAirRh and IsAirTh.
            If inp(ActualPos).QualiFun = 1 Then
                'niente
            Else
                '-----------------------------
                If inp(ActualPos).AirDat < 1 Or inp(ActualPos).AirDat > 2 Then
                    inp(ActualPos).AirDat = 1
                End If
                th1 = inp(ActualPos).AirDat - 1
                If lst(idxAirDat).Enabled Then
                    lst(idxAirDat).SelectedIndex = th1
                Else
                    lst(idxAirDat).Enabled = True
                    lst(idxAirDat).SelectedIndex = th1
                    lst(idxAirDat).Enabled = False
                End If
                '-----------------------------
                IsAirRh = (inp(ActualPos).AirDat = 1)
                IsAirTh = (inp(ActualPos).AirDat = 2)
            End If
            ' DatAzzer is one value for the whole form, not per position, and defaults to 2 when
            ' there is no list.
            If idxDatAzzer > 0 Then 'NFC
                lst(idxDatAzzer).SelectedIndex = DatAzzer - 1
            Else
                DatAzzer = 2
            End If
            '-----------------------------
            SetExtPress()
            SetEsecuz()
            If idxExtPress > 0 Then

                If EXT_PRESS_BY_TEXT_BOX() Then
                    ExtPressVal.Text = Format(inp(ActualPos).ExtPressIdx, "0")
                Else
                    If lst(idxExtPress).Items.Count > 0 Then
                        lst(idxExtPress).SelectedIndex = inp(ActualPos).ExtPressIdx
                    End If
                    lst(idxExtPress).Refresh()
                End If
            End If
            '-----------------------------
            SetMotorType()
            '--------------------------------------------------------------
            'Se scelgo i ventilatori CVP e CFR rendo LIBERO
            'quindi non modificabile dall'operatore il numero delle batterie
            If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CFR() Or IS_CFF_ECM() Then
                If idxNumOfCoils >= 0 Then
                    lst(idxNumOfCoils).Enabled = True
                    lst(idxNumOfCoils).SelectedIndex = 0
                End If
                inp(ActualPos).NumOfCoils = 1
                If idxNumOfCoils >= 0 Then lst(idxNumOfCoils).Enabled = False
                ChkQualiFun()

            ElseIf IS_CRR() Then
                If idxNumOfCoils >= 0 Then
                    lst(idxNumOfCoils).Enabled = True
                    lst(idxNumOfCoils).SelectedIndex = 0
                End If
                inp(ActualPos).NumOfCoils = 1
                If idxNumOfCoils >= 0 Then lst(idxNumOfCoils).Enabled = False
                ChkQualiFun()

                inp(ActualPos).Esecuz = 1
                If idxEsecuz >= 0 Then
                    lst(idxEsecuz).Enabled = True
                    lst(idxEsecuz).SelectedIndex = 0
                    lst(idxEsecuz).Enabled = False
                End If
                'QualiFun può essere sia umida che secca
            Else
                ' All other models get both lists re-enabled, undoing locks left over from a
                ' previous position.
                If idxNumOfCoils >= 0 Then
                    lst(idxNumOfCoils).Enabled = True
                End If
                If idxEsecuz >= 0 Then
                    lst(idxEsecuz).Enabled = True                 'in seguito: messo a pario
                End If
            End If
            ' The model hooks run after the generic settings, so the values they force win.
            If IS_CCN() Or IS_CCN_ECM() Then
                SetCCNParms()
            End If
            If IS_CRSO() Or IS_CRSL() Then
                Set_CRS_Parms()
            End If
            If IS_CRS_ECM() Or IS_CRSL_ECM() Then
                Set_CRS_Parms()
            End If
            If IS_SK() Then
                SetSkParms2()
            End If
            If IS_SKECM() Then
                SetSkParms2ECM()
            End If
            If IS_SKJECM() Then
                SetSkParms2ECM()
            End If
            If ATLAS_PROGRAM_VERSION Then
                Set_ATLAS_Parms()
            End If
            If IS_MTL() Or IS_MTL_ECM() Then
                Set_MTO_Parms()
            End If
            ' User-specific version and speed-range handling runs last of all.
            If IsUser("MELREMEX") Then
                setEsecuz_Melremex()
                CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            Dim Msg As String = ex.ToString
            DoMsgBox(Msg, 30000)
        End Try

        CLICKSTOP = CLICK_STOP_SAVED
    End Sub

    ''' <summary>
    ''' Only when idxMotorType is positive. Three model cases fix MotorType to 0 or 1 and lock the
    ''' list on the matching index. Every other model just gets the list enabled, keeping the
    ''' current choice.
    ''' </summary>
    Private Sub SetMotorType()
        '-----------------------------
        If idxMotorType > 0 Then
            If IsUser("MELREMEX") And IS_SKJECM() Then
                inp(ActualPos).MotorType = 1 'sempre YEF
                lst(idxMotorType).Enabled = True
                lst(idxMotorType).SelectedIndex = 1
                lst(idxMotorType).Enabled = False
            ElseIf IS_MTL() Then
                inp(ActualPos).MotorType = 0
                lst(idxMotorType).Enabled = True
                lst(idxMotorType).SelectedIndex = 0
                lst(idxMotorType).Enabled = False
                '--
            ElseIf IS_MTL_ECM() Or IS_CFF_ECM() Then
                inp(ActualPos).MotorType = 1      'ECM-YEF: di default YEF
                lst(idxMotorType).Enabled = True
                lst(idxMotorType).SelectedIndex = 1
                lst(idxMotorType).Enabled = False

            Else
                lst(idxMotorType).Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Def_Params_Of_Speed_Input is called before the list is refilled from NunOfInputSpeeds and
    ''' Shown_Speeds. The current selection is captured before the list is cleared, and the stored
    ''' speed minus 1 is used when nothing was selected.
    ''' </summary>
    Private Sub InsSpeeds()
        'inserisce le velocita nella combo delle velocita
        Dim th, thSpeed As Object
        Dim ResaMax As Integer

        '-----------------------------
        Def_Params_Of_Speed_Input()
        '-----------------------------
        th = lst(idxSpeed).SelectedIndex
        If th < 0 Then
            th = inp(ActualPos).speed - 1
        End If
        lst(idxSpeed).Items.Clear()
        For thSpeed = 1 To NunOfInputSpeeds
            lst(idxSpeed).Items.Add(Shown_Speeds(thSpeed))
        Next thSpeed
        ResaMax = inp(ActualPos).ResaMax
        '-----------------------------------MELREMEX----------------------------
        If IsUser("MELREMEX") Then
            ' For CRC with ResaMax 0 or -3, index 1 is forced, speed is stored as 2 and the list
            ' is disabled. The method then returns early, so the list stays disabled.
            If IS_CRC() Then
                'Se il ventilatore è CRC e velocità continua
                If ResaMax = 0 OrElse ResaMax = -3 Then
                    th = 1
                    lst(idxSpeed).SelectedIndex = th
                    inp(ActualPos).speed = th + 1 'NFC??
                    lst(idxSpeed).Enabled = False
                    Exit Sub
                End If
            End If
        End If
        '--------------------------------------------------------------------
        lst(idxSpeed).Enabled = True
        ' An out-of-range index falls back to 1, or to the last item when there are fewer than
        ' two. With one item the result is index 0 and speed 1, and with no items it is index -1
        ' and speed 0. An index already in range is not written back to speed.
        If th > lst(idxSpeed).Items.Count - 1 Or th < 0 Then
            th = 1
            If th > lst(idxSpeed).Items.Count - 1 Then
                th = lst(idxSpeed).Items.Count - 1
            End If
            lst(idxSpeed).SelectedIndex = th
            inp(ActualPos).speed = th + 1
        End If
        lst(idxSpeed).SelectedIndex = th
    End Sub

    ''' <summary>
    ''' The 1-based version comes from the Esecuz list. The two ElecRes versions lock NumOfCoils to
    ''' 1 and QualiFun to 2 (list index 1). Other versions leave both lists enabled with their
    ''' current selection.
    ''' </summary>
    Private Sub SetSkParms2ECM()
        '--------- Adesso  FS
        lst(idxEsecuz).Enabled = True
        lst(idxNumOfCoils).Enabled = True
        lst(idxQualiFun).Enabled = True
        Dim th As Integer = lst(idxEsecuz).SelectedIndex + 1
        If IS_SKJECM() Then
            If (th = SKJ_ECM_VERSION_ElecRes Or th = SKJ_ECM_VERSION_MB_ElecRes) Then

                lst(idxNumOfCoils).Enabled = True
                lst(idxNumOfCoils).SelectedIndex = 0
                inp(ActualPos).NumOfCoils = 1
                lst(idxNumOfCoils).Enabled = False

                lst(idxQualiFun).Enabled = True
                lst(idxQualiFun).SelectedIndex = 1
                inp(ActualPos).QualiFun = 2
                lst(idxQualiFun).Enabled = False
            Else
                lst(idxNumOfCoils).Enabled = True
                lst(idxQualiFun).Enabled = True
            End If
        Else
            If (th = SK_ECM_VERSION_ElecRes Or th = SK_ECM_VERSION_MB_ElecRes) Then

                lst(idxNumOfCoils).Enabled = True
                lst(idxNumOfCoils).SelectedIndex = 0
                inp(ActualPos).NumOfCoils = 1
                lst(idxNumOfCoils).Enabled = False

                lst(idxQualiFun).Enabled = True
                lst(idxQualiFun).SelectedIndex = 1
                inp(ActualPos).QualiFun = 2
                lst(idxQualiFun).Enabled = False


            Else
                lst(idxNumOfCoils).Enabled = True
                lst(idxQualiFun).Enabled = True
            End If
        End If
        '---- Fine Adesso
        SetResaMaxModel()
        ' Model lists are recomputed after the lock, because coil count and QualiFun may have
        ' changed.
        SetModelsByCoil()
        If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            GiveDescrOfVersions()
            If IsUser("MELREMEX") Then
                GiveDescrOfVersions_SK_MELREMEX()
            End If
        End If
    End Sub

    ''' <summary>
    ''' NumOfCoils is set to 1 in the record only, and the coils list is not touched. ATLAS models
    ''' lock QualiFun at 1 and disable AirDat. Others enable both lists and default AirDat to 1 when
    ''' nothing is selected.
    ''' </summary>
    Private Sub Set_ATLAS_Parms()
        inp(ActualPos).NumOfCoils = 1
        If IS_ATLAS() Or IS_ATLAS_ECM() Then
            lst(idxQualiFun).Enabled = True
            lst(idxQualiFun).SelectedIndex = 0
            inp(ActualPos).QualiFun = 1
            lst(idxQualiFun).Enabled = False
            lst(idxAirDat).Enabled = False
        Else
            lst(idxQualiFun).Enabled = True
            lst(idxAirDat).Enabled = True
            If lst(idxAirDat).SelectedIndex < 0 Then
                lst(idxAirDat).SelectedIndex = 0
                inp(ActualPos).AirDat = 1
            End If
        End If

    End Sub
    ''' <summary>
    ''' The ElecRes test matches SetSkParms2ECM but uses the SKVERSION constants. In the WELNOTIA
    ''' branch Esecuz is stored without changing the list selection.
    ''' </summary>
    Private Sub SetSkParms2()
        Dim tt As Short
        ' WELNOTIA always stores SKVERSION_BASE without reading the list. Other users take the
        ' 1-based version from the list.
        If IsUser("WELNOTIA") Then
            '-------------------------------------------
            'SOLO VERSIONE PAR.4.5 - INOLTRE NO FILTRO GRANDE
            '-------------------------------------------
            tt = SKVERSION_BASE
            inp(ActualPos).Esecuz = tt
        Else
            tt = lst(idxEsecuz).SelectedIndex + 1
        End If
        'Fine
        If (tt = SKVERSION_ElecRes Or tt = SKVERSION_MB_ElecRes) Then

            lst(idxNumOfCoils).Enabled = True
            lst(idxNumOfCoils).SelectedIndex = 0
            inp(ActualPos).NumOfCoils = 1
            lst(idxNumOfCoils).Enabled = False

            lst(idxQualiFun).Enabled = True
            lst(idxQualiFun).SelectedIndex = 1
            inp(ActualPos).QualiFun = 2
            lst(idxQualiFun).Enabled = False

        Else
            lst(idxNumOfCoils).Enabled = True
            lst(idxQualiFun).Enabled = True
        End If
        SetResaMaxModel()
        SetModelsByCoil()
    End Sub

    ''' <summary>
    ''' Resets the record's Filter, Plenum and Connection_Side fields to 0, leaving the list
    ''' controls untouched.
    ''' </summary>
    Private Sub Set_MTO_Parms_2()
        ' MTO_ACCESSORIES
        inp(ActualPos).Filter = 0
        inp(ActualPos).Plenum = 0
        inp(ActualPos).Connection_Side = 0
    End Sub

    ''' <summary>
    ''' Locks Esecuz at list index 3, which is stored as Esecuz 4. The list needs at least four
    ''' items, or the assignment throws into the caller's Catch.
    ''' </summary>
    Private Sub Set_MTO_Parms()
        ' MTO_ACCESSORIES
        lst(idxEsecuz).Enabled = True
        lst(idxEsecuz).SelectedIndex = 3
        inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1
        lst(idxEsecuz).Enabled = False
    End Sub

    ''' <summary>
    ''' For FAIR with one coil, Esecuz is limited to the first two entries and reset to Esecuz 1
    ''' when outside them. With more coils it is locked at Esecuz 1.
    ''' </summary>
    Private Sub SetCCNParms()
        '-------------------------------------------
        'SOLO VERSIONE PAR.4.5 - INOLTRE NO FILTRO GRANDE
        '-------------------------------------------
        If IsUser("MELREMEX") Then
            'Non entro qui: Ci pensa CRN_ET al...
        ElseIf IsUser("FAIR") Then
            If inp(ActualPos).NumOfCoils = 1 Then
                lst(idxEsecuz).Enabled = True 'Filtro G
                If lst(idxEsecuz).SelectedIndex < 0 Or lst(idxEsecuz).SelectedIndex > 1 Then
                    lst(idxEsecuz).SelectedIndex = 0
                    inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1
                End If
            Else
                lst(idxEsecuz).Enabled = True 'Filtro G
                lst(idxEsecuz).SelectedIndex = 0
                inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1
                lst(idxEsecuz).Enabled = False
            End If
        Else

            ' Other users get Esecuz locked at 4. When idxEsecuz is not positive, only the record
            ' is set.
            If idxEsecuz > 0 Then
                lst(idxEsecuz).Enabled = True
                lst(idxEsecuz).SelectedIndex = 3
                inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1
                lst(idxEsecuz).Enabled = False
            Else
                inp(ActualPos).Esecuz = 4
            End If
        End If
        'Fine
    End Sub


End Class
