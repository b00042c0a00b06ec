' Builds the input form at load and keeps it in step with later choices. LoadData gives every
' input row a running index and leaves rows absent for the current user profile or program mode at
' -1. It then stacks the rows into three frames and fills labels and list items from the text
' sections s_2_4 and s36. The idx* fields set here are shared state, and the handlers test them
' before touching optional rows in lst, lbl or tx1. AtChange_FanType is the central refresh: it
' decodes the chosen entry into inp(ActualPos).FanType, sets which rows are enabled, rebuilds
' dependent lists and ends with model, speed and pressure recalculation. Fan-type codes are stored
' in one form and shown in another, so conversions in both directions surround any step that works
' on the shown code.
Partial Class AskMobil
    Inherits System.Windows.Forms.Form


    Private Sub LoadData()

        ' KeyPreview lets the form receive key events before the focused control does.
        KeyPreview = True
        Dim i As Int32
        Dim idx As Short
        Dim IdxFrameOfCurVar As Short

        ' These are the pixel gaps used by the layout loop: a frame's first row starts at 3 *
        ' V_gap = 12, and each later row sits V_gap below the previous one.
        V_gap = 4
        H_gap = 8
        CLICKSTOP = True

        ' Until On Error GoTo 0, any failing statement is skipped silently, so a bad index or
        ' control during layout does not stop loading.
        On Error Resume Next
        i = 0


        ' Each present row takes the next value of i, and an absent row gets -1 without advancing
        ' i. With no profile match, no ATLAS_PROGRAM_VERSION and no IsDLL_TEST, the trace is:
        ' Esecuz 4, NumOfCoils 5, QualiFun 6, ResaMax 7, Speed 8, ResaMaxModel 9, CoilOption 10,
        ' PowerDat 11 (third-frame start), WaterDat 12, GlycolDat 13, ExtPress 14, AirDat 15,
        ' DatAzzer 16, so LastInput is 16.
        idxPosizsList = i : i = i + 1
        idxPosizNam = i : i = i + 1
        idxNumUnit = i : i = i + 1
        idxFanType = i : i = i + 1

        ' Section 2_4 must be read before the permission fix-up and the label texts below, which
        ' use s_2_4.
        ReadFrameSection_2_4()

        Give_All_FanTypes_Codes()

        ' The FAIR and MELREMEX codes are turned into their shown form before the permission check
        ' and back again afterwards. Both steps must stay around that check.
        If (IsUser("MELREMEX")) Then inp(ActualPos).FanType = MELREMEX_Give_Fantype_NO_Motor()
        If (IsUser("FAIR")) Then inp(ActualPos).FanType = FAIR_Give_Fantype_To_Show()


        ' A shown code above 100 bypasses the permission check. Otherwise a non-permitted fan type
        ' is replaced by the lowest permitted code from 1 to 25, and if none is permitted the
        ' value stays unchanged.
        If (Shown_FanTypes_Codes(inp(ActualPos).FanType) > 100) Then
        Else
            If (Not PermittedFantypes(inp(ActualPos).FanType)) Then
                For j As Integer = 1 To 25
                    If (PermittedFantypes(j)) Then
                        inp(ActualPos).FanType = j
                        Exit For
                    End If
                Next

            End If

        End If
        If (IsUser("MELREMEX")) Then inp(ActualPos).FanType = MELREMEX_Give_Fantype_from_Motor()
        If (IsUser("FAIR")) Then inp(ActualPos).FanType = FAIR_Give_Fantype_from_Show()


        ' The motor row, when present, is numbered right after FanType, so it falls into the
        ' second frame.
        idxMotorType = -1
        If (IsUser("MELREMEX")) Then idxMotorType = i : i = i + 1

        If (IsUser("WELNOTIA ZENVORO")) Then
            idxEsecuz = -1
        Else
            ' Without its row, Esecuz is fixed to 1 in this mode.
            If (ATLAS_PROGRAM_VERSION) Then
                idxEsecuz = -1
                inp(ActualPos).Esecuz = 1
            Else
                idxEsecuz = i : i = i + 1
                lst(idxEsecuz).Enabled = True
                lst(idxEsecuz).Visible = True
            End If
        End If
        If (ATLAS_PROGRAM_VERSION) Then
            idxNumOfCoils = -1
        Else
            idxNumOfCoils = i : i = i + 1
        End If
        idxQualiFun = i : i = i + 1
        If (IsDLL_TEST) Then
            idxResaMax = -1
        Else
            idxResaMax = i : i = i + 1
        End If

        idxSpeed = i : i = i + 1
        idxResaMaxModel = i : i = i + 1
        If (IsUser("WELNOTIA ZENVORO")) Then
            idxCoilOption = -1
        Else
            idxCoilOption = i : i = i + 1
        End If

        ' idxStartThirdFrame becomes the first present row among PowerDat, MaxNoiseLevel and
        ' WaterDat, in that numbering order.
        idxPowerDat0 = -1
        idxStartThirdFrame = -1


        If (ATLAS_PROGRAM_VERSION) Then
            idxPowerDat = -1
        Else

            If (IsDLL_TEST) Then
                idxPowerDat = -1
            Else
                idxStartThirdFrame = i
                idxPowerDat = i : i = i + 1
            End If

        End If
        If (IsUser("MELREMEX")) Then
            If (idxStartThirdFrame < 0) Then idxStartThirdFrame = i
            idxMaxNoiseLevel = i : i = i + 1
        Else
            idxMaxNoiseLevel = -1
        End If

        If (idxStartThirdFrame < 0) Then idxStartThirdFrame = i
        idxWaterDat = i : i = i + 1

        ' In IsDLL_TEST mode the third frame always starts at the water row.
        If (IsDLL_TEST) Then
            idxStartThirdFrame = idxWaterDat
        End If
        idxGlycolDat = i : i = i + 1

        If (ATLAS_PROGRAM_VERSION) Then
            idxExtPress = -1
        ElseIf (IsUser("TALTAVIO ZENROBEX WELNOTIA ZENVORO")) Then
            idxExtPress = -1
        Else
            idxExtPress = i : i = i + 1
        End If


        idxAirDat = i : i = i + 1

        ' Here the index is set to -i rather than -1, and i is not advanced; because i is
        ' positive, the row is skipped by the idxDatAzzer > 0 check below.
        If (IsDLL_TEST) Then
            idxDatAzzer = -i
        Else
            idxDatAzzer = i : i = i + 1
        End If


        ' LastInput is the highest assigned index, and both loops below walk 0 to LastInput.
        LastInput = i - 1

        For i = 0 To LastInput

            On Error Resume Next
            lbl(i).Visible = True
            lbl(i).Left = H_gap

            ' A row that starts a frame restarts at the top. Every other row is placed below its
            ' predecessor's label, so rows must be laid out in index order.
            If (i = idxPosizsList Or i = idxFanType Or i = idxStartThirdFrame) Then
                lbl(i).Top = 3 * V_gap
            Else
                lbl(i).Top = lbl(i - 1).Top + lbl(i - 1).Height + V_gap
            End If

            If IsDLL_TEST Then
            Else
                ' For the listed profiles, or in ATLAS_PROGRAM_VERSION, the name row is pinned at
                ' 2 * V_gap = 8 instead of stacking.
                If ((IsUser("DRAVIRIA CARRIER MILAZO TALTAVIO ZENROBEX WELNOTIA ZENVORO CYBETEC SYTANIX GARRINIX MTA") OrElse ATLAS_PROGRAM_VERSION) And i = idxPosizNam) Then
                    lbl(i).Top = 2 * V_gap
                End If
            End If

            ' idxPowerDat0 is -1 here, so this empty branch never matches an index in the loop.
            If (i = idxPowerDat0) Then
            ElseIf (i = idxPosizNam Or i = idxNumUnit) Then
                tx1(i).Visible = True
                tx1(i).Top = lbl(i).Top
                If (i = idxPosizNam) Then
                    tx1(i).MaxLength = 16
                End If
                If (i = idxNumUnit) Then
                    tx1(i).MaxLength = 3
                End If
            Else
                lst(i).Visible = True
                lst(i).Top = lbl(i).Top
            End If

            ' Rows before FanType go to Frame1(1), rows up to the third-frame start go to
            ' Frame1(2), and the rest go to Frame1(3). In the default trace that gives rows 0-2,
            ' 3-10 and 11-16.
            If (i < idxFanType) Then
                IdxFrameOfCurVar = 1
            ElseIf (i < idxStartThirdFrame) Then
                IdxFrameOfCurVar = 2
            Else
                IdxFrameOfCurVar = 3
            End If
            lbl(i).Parent = Frame1(IdxFrameOfCurVar)
            lst(i).Parent = Frame1(IdxFrameOfCurVar)
            ' tx1 is reparented only for indices up to 2, which cover the name and unit rows.
            If (i <= 2) Then
                tx1(i).Parent = Frame1(IdxFrameOfCurVar)
            End If

            ' ExtPressVal shares the pressure row's frame and top but stays hidden here.
            If (i = idxExtPress) Then
                ExtPressVal.Parent = Frame1(IdxFrameOfCurVar)
                ExtPressVal.Visible = False
                ExtPressVal.Top = lbl(i).Top
                ExtPressVal.MaxLength = 3
            End If
        Next i

        On Error GoTo 0


        ' This runs after layout and before the list texts are filled; Set_ChekList_Data_at_Load
        ' follows once those lists exist.
        PreSet_ChekList_Data_at_Load()


        ExitNam = s_2_4.ExitNam
        lblPosizNam = s_2_4.lblPosizNam
        lbl(idxPosizsList).Text = s_2_4.idxPosizsList
        lblNumUnit = s_2_4.lblNumUnit
        If (idxEsecuz >= 0) Then lbl(idxEsecuz).Text = s_2_4.idxEsecuz
        ' Val gives 0 when the text does not start with a number.
        NumOfMobilInput = Val(s_2_4.NumOfMobilInput)
        GiveDescrOfVersions()
        If (IsUser("MELREMEX")) Then GiveDescrOfVersions_SK_MELREMEX()
        lbl(idxFanType).Text = Trim(s_2_4.idxFanType)

        ' List entry k-1 shows NamesOfSeries(k), and AtChange_FanType maps the selection back
        ' through Shown_FanTypes_Codes(SelectedIndex + 1).
        For idx = 1 To Nun_Of_Shown_FanTypes

            lst(idxFanType).Items.Add(NamesOfSeries(idx))
        Next idx

        lst(idxFanType).IntegralHeight = True

        lst(idxFanType).DropDownHeight = 440

        ' The fan-type list keeps fixed-height owner drawing, and the restyling loop below skips
        ' it.
        lst(idxFanType).DrawMode = DrawMode.OwnerDrawFixed

        lst(idxFanType).ItemHeight = 20

        If (idxMotorType >= 0) Then
            lbl(idxMotorType).Text = s_2_4.lbl_idxMotorType
            lst(idxMotorType).Items.Add(s_2_4.lst_idxMotorType_1)
            lst(idxMotorType).Items.Add(s_2_4.lst_idxMotorType_2)
        End If
        If (idxNumOfCoils >= 0) Then
            lbl(idxNumOfCoils).Text = s_2_4.lbl_idxNumOfCoils
            Set_NumOfCoils()
        End If
        If (idxQualiFun >= 0) Then lbl(idxQualiFun).Text = s_2_4.lbl_idxQualiFun
        ' All six names are copied into QualifunNams even when the QualiFun row is absent.
        idx = 1
        Do
            QualifunNams(idx) = s_2_4.QualifunNams(idx)
            If (idxQualiFun >= 0) Then lst(idxQualiFun).Items.Add(QualifunNams(idx))
            idx = idx + 1
        Loop Until (idx > 6)
        Read_VelocNam()

        Set_ChekList_Data_at_Load()

        DescrOfVERSION_CRS = s_2_4.DescrOfVERSION_CRS
        DescrOfVERSIONS_CCN_FAIR(1) = s_2_4.lst_CCN_FAIR_standard
        DescrOfVERSIONS_CCN_FAIR(2) = s_2_4.lst_CCN_FAIR_Electric_Heater
        DescrOfVERSIONS_CRS_MELREMEX(0) = s_2_4.lst_CRS_MELREMEX_LeftSide_StandardFilter
        DescrOfVERSIONS_CRS_MELREMEX(1) = s_2_4.lst_CRS_MELREMEX_RightSide_StandardFilter
        DescrOfVERSIONS_CRS_MELREMEX(2) = s_2_4.lst_CRS_MELREMEX_LeftSide_G3Filter
        DescrOfVERSIONS_CRS_MELREMEX(3) = s_2_4.lst_CRS_MELREMEX_RightSide_G3Filter


        ' s36 must be read before its texts are used below; Insert_ResaMax_Items reads it too.
        ReadSection36()
        If (idxResaMax >= 0) Then lbl(idxResaMax).Text = s36.TIPO_CALCOLO
        Insert_ResaMax_Items()
        lbl(idxSpeed).Text = s36.VELOCITA
        lbl(idxResaMaxModel).Text = s36.GRANDEZZA
        ' Checks with > 0 act like >= 0 here, because every optional row after FanType gets an
        ' index of at least 4.
        If (idxCoilOption > 0) Then lbl(idxCoilOption).Text = s36.CoilOption
        If (idxPowerDat >= 0) Then
            lbl(idxPowerDat).Text = s36.POTENZA
            lst(idxPowerDat).Items.Add(s36.totale)
            lst(idxPowerDat).Items.Add(s36.sensibile)
        End If
        If (idxMaxNoiseLevel > 0) Then
            lbl(idxMaxNoiseLevel).Text = s36.dBA
            lst(idxMaxNoiseLevel).Items.Add(s36.dBA_no)
            lst(idxMaxNoiseLevel).Items.Add(s36.dBA_yes)
        End If

        lbl(idxWaterDat).Text = s36.ACQUA
        WaterDat1 = s36.Portata : WaterDat2 = s36.Temperat : WaterDat3 = s36.DeltaP
        lst(idxWaterDat).Items.Add(WaterDat1) : lst(idxWaterDat).Items.Add(WaterDat2) : lst(idxWaterDat).Items.Add(WaterDat3)

        lbl(idxGlycolDat).Text = s36.Glycol

        Get_Glycol_Names()
        ' Glycol_Names is zero-based, so UBound + 1 is its element count; for example, UBound 4
        ' means 5 names.
        Glycols_Count = UBound(Glycol_Names) + 1
        lst(idxGlycolDat).Items.AddRange(Glycol_Names)

        If (idxExtPress > 0) Then lbl(idxExtPress).Text = s36.ExtPress
        If (idxAirDat > 0) Then
            lbl(idxAirDat).Text = s36.ARIA : lst(idxAirDat).Items.Add(s36.Umidit) : lst(idxAirDat).Items.Add(s36.Bulbo_umido)
        End If

        If (idxDatAzzer > 0) Then
            lbl(idxDatAzzer).Text = s36.INPUT : lst(idxDatAzzer).Items.Add(s36.Azzerare) : lst(idxDatAzzer).Items.Add(s36.Conservare)
        End If

        SizeOnTexts()
        Text0.Width = combo_width
        Text1.Width = combo_width
        Text2.Width = combo_width


        ' ExtPress and glycol lists draw normally, and FanType keeps its fixed owner draw. All
        ' other rows switch to variable owner draw with a dropdown 14 pixels wider than the box.
        For i = 0 To LastInput
            If (i = idxExtPress Or i = idxGlycolDat) Then
                lst(i).DrawMode = DrawMode.Normal
            Else
                If (i = idxFanType) Then Continue For
                lst(i).DrawMode = DrawMode.OwnerDrawVariable
                lst(i).DropDownWidth = lst(i).Width + 14
            End If

        Next i
        ' The glycol list shows up to 7 entries before scrolling; the pressure list, when present,
        ' is fixed at 100 pixels with 6 visible entries.
        lst(idxGlycolDat).MaxDropDownItems = 7
        If (idxExtPress > 0) Then
            lst(idxExtPress).MaxDropDownItems = 6
            lst(idxExtPress).Width = 100
            lst(idxExtPress).DropDownWidth = 100

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the coil list while keeping the selection. The previous index comes from the list,
    ''' else from NumOfCoils - 1, else 0. For example, a selection of 2 from an earlier three-entry
    ''' list is out of range for two entries, falls back to 0, and gives NumOfCoils 1.
    ''' </summary>
    Private Sub Set_NumOfCoils()
        Dim prev_NumOfCoils_SelectedIndex As Integer
        prev_NumOfCoils_SelectedIndex = lst(idxNumOfCoils).SelectedIndex
        If (prev_NumOfCoils_SelectedIndex < 0) Then prev_NumOfCoils_SelectedIndex = inp(ActualPos).NumOfCoils - 1
        If (prev_NumOfCoils_SelectedIndex < 0) Then prev_NumOfCoils_SelectedIndex = 0
        lst(idxNumOfCoils).Items.Clear()

        ' The three-entry case returns early and leaves both selection and NumOfCoils to the
        ' called routine, skipping the restore below.
        If ((IsUser("FAIR")) And (IS_SK() Or IS_SKECM() Or (inp(ActualPos).FanType > 100))) Then
            lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_1)
            lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_2)
            lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_3)
            FAIR_NumOfCoils_To_Show()
            Exit Sub
        End If
        lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_1)
        lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_2)
        If (prev_NumOfCoils_SelectedIndex < 0 Or prev_NumOfCoils_SelectedIndex >= lst(idxNumOfCoils).Items.Count) Then prev_NumOfCoils_SelectedIndex = 0
        lst(idxNumOfCoils).SelectedIndex = prev_NumOfCoils_SelectedIndex
        inp(ActualPos).NumOfCoils = lst(idxNumOfCoils).SelectedIndex + 1
    End Sub
    ''' <summary>
    ''' When IS_SK or IS_SKECM holds and SK_Version_ELVIRA is 0, the shown code is offset by 100, so
    ''' 7 becomes 107; otherwise the code is unchanged. That offset is what lets LoadData's
    ''' permission check pass such codes.
    ''' </summary>
    Private Function FAIR_Give_Fantype_To_Show() As Integer
        Dim temp_fantype As Integer

        If (IS_SK() Or IS_SKECM()) Then
            If (inp(ActualPos).SK_Version_ELVIRA = 0) Then
                temp_fantype = inp(ActualPos).FanType + 100
            Else
                temp_fantype = inp(ActualPos).FanType
            End If
        Else
            temp_fantype = inp(ActualPos).FanType
        End If
        Return temp_fantype
    End Function
    ''' <summary>
    ''' This reverses the shown conversion and also records the version. A code above 100 loses the
    ''' offset and sets SK_Version_ELVIRA to 0, so 107 gives 7; a lower code is kept and sets the
    ''' version to 1 when IS_SK or IS_SKECM holds.
    ''' </summary>
    Private Function FAIR_Give_Fantype_from_Show() As Integer

        If (inp(ActualPos).FanType > 100) Then
            inp(ActualPos).SK_Version_ELVIRA = 0
            Return inp(ActualPos).FanType - 100
        Else
            If (IS_SK() Or IS_SKECM()) Then inp(ActualPos).SK_Version_ELVIRA = 1
            Return inp(ActualPos).FanType
        End If

    End Function
    ''' <summary>
    ''' Without the row, the mode index is fixed at 1; otherwise the list is rebuilt and the stored
    ''' index is reapplied.
    ''' </summary>
    Private Sub Insert_ResaMax_Items()
        If (idxResaMax < 0) Then
            Actual_ResaMax_SelectedIndex = 1
            Exit Sub
        End If
        lst(idxResaMax).Items.Clear()
        lst(idxResaMax).Items.Add(s36.Scelta)
        lst(idxResaMax).Items.Add(s36.Verifica)
        lst(idxResaMax).Items.Add(s36.Verifica_PANORAMICA)
        ' The fourth mode exists only for MELREMEX CRC. Switching away from CRC with it selected
        ' resets the selection to 0 through the clamp below.
        If (IsUser("MELREMEX") AndAlso IS_CRC()) Then
            lst(idxResaMax).Items.Add("Verify at fan-speed MED, with corrected external pressure at fan-speeds MIN+MAX")
        End If
        ' This clamp also covers -1, from a list that had no selection.
        If (Actual_ResaMax_SelectedIndex < 0 Or Actual_ResaMax_SelectedIndex > lst(idxResaMax).Items.Count - 1) Then
            Actual_ResaMax_SelectedIndex = 0
        End If
        lst(idxResaMax).SelectedIndex = Actual_ResaMax_SelectedIndex

    End Sub

    Private Sub AtChange_FanType()

        ' The list index is 0-based and the code table is 1-based, hence + 1. The result is a
        ' shown code, and the next two lines convert it to the stored form.
        inp(ActualPos).FanType = Shown_FanTypes_Codes(lst(idxFanType).SelectedIndex + 1)
        If (IsUser("MELREMEX")) Then inp(ActualPos).FanType = MELREMEX_Give_Fantype_from_Motor()
        If (IsUser("FAIR")) Then inp(ActualPos).FanType = FAIR_Give_Fantype_from_Show()

        ' The coil list depends on the fan type for this profile, so it is rebuilt after the
        ' conversion.
        If (IsUser("FAIR")) Then Set_NumOfCoils()


        If (idxQualiFun >= 0) Then lst(idxQualiFun).Enabled = True

        ' For IS_CVP types the noise row is forced to index 0 with dBa_Dat 0 and then locked;
        ' without the row, dBa_Dat is always 0.
        If (idxMaxNoiseLevel > 0) Then
            If (Not (IS_CVP() Or IS_CVP_ECM())) Then
                lst(idxMaxNoiseLevel).Enabled = True
            Else

                lst(idxMaxNoiseLevel).Enabled = True
                lst(idxMaxNoiseLevel).SelectedIndex = 0
                inp(ActualPos).dBa_Dat = 0
                lst(idxMaxNoiseLevel).Enabled = False
            End If
        Else
            inp(ActualPos).dBa_Dat = 0
        End If


        ' Without the Esecuz row, the accessory and checked-combo controls are all hidden.
        ' Otherwise the type decides between the accessory panel, a fixed Esecuz with a filled
        ' checked list, and the plain Esecuz list.
        If (idxEsecuz < 0) Then
            MTO_ACCESSORIES.Visible = False
            CHECKED_COMBO_BTN_DROPDOWN.Visible = False
            CHECKED_COMBO_LABEL.Visible = False
            CHECKED_COMBO_PICT.Visible = False
            CKCOMBO_LIST2.Visible = False

        ElseIf (IS_MTL() Or IS_MTL_ECM()) Then

            MTO_ACCESSORIES.Visible = True
            CHECKED_COMBO_BTN_DROPDOWN.Visible = False
            CHECKED_COMBO_LABEL.Visible = False
            CHECKED_COMBO_PICT.Visible = False

            CKCOMBO_LIST2.Visible = False
            lst(idxEsecuz).Visible = False

            Set_MTO_Parms_2()
            Set_MTO_ACCESSORIES_State()
        ElseIf (IS_CVP() Or IS_CVP_ECM()) Then
            inp(ActualPos).Esecuz = 0
            CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CVP()
        ElseIf (IS_CFF_ECM()) Then
            inp(ActualPos).Esecuz = 1
            CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CFF()
        Else
            If (IsUser("MELREMEX")) Then
                If (IS_CCN() Or IS_CCN_ECM()) Then
                    CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CCN_Melremex()
                    Save_CCN_ESECUZ_MELREMEX()
                ElseIf (IS_CRC() Or IS_CRC_ECM()) Then
                    CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CRC_Melremex()
                ElseIf ((IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) And IsUser("MELREMEX")) Then   'MELREMEX
                    FillEsecuz()
                    setEsecuz_Melremex()
                    SetEsecuzVisible()
                Else
                    SetEsecuzVisible()
                End If
            Else
                SetEsecuzVisible()
            End If

        End If


        ' The mode list is rebuilt here because its fourth entry depends on the new fan type.
        Insert_ResaMax_Items()

        ' These types allow one coil only, so NumOfCoils is set to 1 and the list is locked.
        ' IS_CRR also fixes Esecuz at 1 and locks it, while IS_CRR_ECM leaves it editable.
        If (IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM()) Then
            If (idxNumOfCoils >= 0) Then
                lst(idxNumOfCoils).Enabled = True
                lst(idxNumOfCoils).SelectedIndex = 0
            End If
            inp(ActualPos).NumOfCoils = 1
            If (idxNumOfCoils >= 0) Then lst(idxNumOfCoils).Enabled = False
            ChkQualiFun()
            If (idxEsecuz >= 0) Then lst(idxEsecuz).Enabled = False

            lst(idxGlycolDat).Enabled = True
        ElseIf (IS_CRR_ECM()) Then
            If (idxNumOfCoils >= 0) Then
                lst(idxNumOfCoils).Enabled = True
                lst(idxNumOfCoils).SelectedIndex = 0
            End If
            inp(ActualPos).NumOfCoils = 1
            If (idxNumOfCoils >= 0) Then lst(idxNumOfCoils).Enabled = False
            ChkQualiFun()
            If (idxEsecuz >= 0) Then lst(idxEsecuz).Enabled = True

            lst(idxGlycolDat).Enabled = True
        ElseIf (IS_CRR()) Then
            If (idxNumOfCoils >= 0) Then
                lst(idxNumOfCoils).Enabled = True
                lst(idxNumOfCoils).SelectedIndex = 0
            End If
            inp(ActualPos).NumOfCoils = 1
            If (idxNumOfCoils >= 0) Then lst(idxNumOfCoils).Enabled = False
            ChkQualiFun()

            If (idxEsecuz >= 0) Then
                lst(idxEsecuz).Enabled = True
                lst(idxEsecuz).SelectedIndex = 0
                inp(ActualPos).Esecuz = 1
                lst(idxEsecuz).Enabled = False
            End If
            lst(idxGlycolDat).Enabled = True
        Else
            If (idxNumOfCoils >= 0) Then lst(idxNumOfCoils).Enabled = True
            If (idxEsecuz >= 0) Then lst(idxEsecuz).Enabled = True
            lst(idxGlycolDat).Enabled = True
        End If

        If (IsUser("MELREMEX")) Then
            SetMotorType()
            ' Passing True stops AtChange_MotorType from calling back into this method, which
            ' would otherwise recurse.
            AtChange_MotorType(True)
        End If

        ' The type-specific setters run before the recalculation calls at the end, so those calls
        ' see the updated inp(ActualPos).
        SetEsecuz()
        If (IS_CCN() Or IS_CCN_ECM()) Then SetCCNParms()
        If (IS_CRSO() Or IS_CRSL()) Then Set_CRS_Parms()
        If (IS_CRS_ECM() Or IS_CRSL_ECM()) Then Set_CRS_Parms()

        If (IS_SK()) Then SetSkParms2()
        If (IS_SKECM()) Then SetSkParms2ECM()
        If (IS_SKJECM()) Then SetSkParms2ECM()
        If (ATLAS_PROGRAM_VERSION) Then Set_ATLAS_Parms()

        If (IS_MTL() Or IS_MTL_ECM()) Then Set_MTO_Parms()

        SetResaMaxModel()
        SetModelsByCoil()
        InsSpeeds()
        SetExtPress()

    End Sub


    ''' <summary>
    ''' Splits the 0-based index into two flags: 0 sets neither, 1 sets Connection_Side, 2 sets
    ''' Filter, and 3 sets both. Unlike the generic path, Esecuz here holds the raw index, not index
    ''' + 1.
    ''' </summary>
    Private Sub Decode_Esec_CRS_MELREMEX()
        inp(ActualPos).Filter = 0
        inp(ActualPos).Connection_Side = 0
        Dim esec_by_T As Short
        esec_by_T = lst(idxEsecuz).SelectedIndex
        inp(ActualPos).Esecuz = esec_by_T
        If (esec_by_T = 2 Or esec_by_T = 3) Then inp(ActualPos).Filter = 1
        If (esec_by_T = 1 Or esec_by_T = 3) Then inp(ActualPos).Connection_Side = 1

    End Sub
    Private Sub AtChange_Esecuz()
        ' This branch returns before the generic path, so Esecuz keeps the 0-based index.
        If ((IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) And IsUser("MELREMEX")) Then  'MELREMEX
            Decode_Esec_CRS_MELREMEX()
            SetResaMaxModel()
            SetModelsByCoil()
            Exit Sub
        End If
        Dim prev_Esec As Short
        ' The generic path stores index + 1, and the SK setters below may overwrite it before
        ' SAVE_SK_VERSION runs.
        prev_Esec = lst(idxEsecuz).SelectedIndex + 1

        inp(ActualPos).Esecuz = prev_Esec  'might be overwritten
        If (IS_SK()) Then
            SetSkParms2()
            SAVE_SK_VERSION()
        End If
        If (IS_SKECM()) Then
            SetSkParms2ECM()
            SAVE_SK_VERSION()
        End If
        If (IS_SKJECM()) Then
            SetSkParms2ECM()
            SAVE_SK_VERSION()
        End If
        SetResaMaxModel()
        SetModelsByCoil()
        ' External pressure is refreshed only for these types.
        If (IS_CRT() Or IS_CRTECM() Or IS_CRC() Or IS_CRC_ECM()) Then SetExtPress()
    End Sub
    Private Sub AtChange_MotorType(Optional ByVal from_AtChange_FanType As Boolean = False)
        If (IsUser("MELREMEX")) Then
            ' MotorType is the raw list index. When the change comes from the motor list itself,
            ' the full fan-type refresh runs first, and then the stored fan type is recomputed
            ' from the new motor type.
            inp(ActualPos).MotorType = lst(idxMotorType).SelectedIndex
            If (Not from_AtChange_FanType) Then AtChange_FanType()
            inp(ActualPos).FanType = MELREMEX_Give_Fantype_from_Motor()
            CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()
        End If
    End Sub

End Class
