' Copies each edit made in the selection form's combo boxes and text fields into the current
' position's record, inp(ActualPos), and rebuilds the lists that depend on it. AtChange is the
' entry point and picks its work by the index of the control that changed. The helpers rebuild the
' model-size list, the execution list and the function-type list, and translate the FAIR coil
' choice. InsModels fills ModelSizes, which maps combo entries to model indices; SetResaMaxModel
' and AtChange read it. All of them share the lst/tx1 control arrays, ActualPos and the CLICKSTOP
' guard.
Option Explicit On
Imports System
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Drawing.Imaging

Partial Class AskMobil
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Does nothing for the CCN, CRC, CVP and CFF families. Otherwise it enables or disables the
    ''' execution combo by family and sets its selection.
    ''' </summary>
    Private Sub setEsecuz_Melremex()
        If Not (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM()) Then
            If Not (IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM()) Then
                Dim cbx As MyComboBox

                cbx = lst(idxEsecuz)
                If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                    cbx.Enabled = True
                ElseIf IS_SK() Then
                    cbx.Enabled = False
                ElseIf IS_CRS_ECM() Or IS_CRSO() Or IS_CRSL_ECM() Or IS_CRSL() Then
                    cbx.Enabled = True
                    Dim fil As Short, con As Short, sel As Short
                    fil = inp(ActualPos).Filter
                    ' Clamps Filter and Connection_Side to 0 or 1 and writes the corrected value
                    ' back, so the selection index computed below stays between 0 and 3.
                    If fil < 0 Or fil > 1 Then fil = 0 : inp(ActualPos).Filter = 0
                    con = inp(ActualPos).Connection_Side
                    If con < 0 Or con > 1 Then con = 0 : inp(ActualPos).Connection_Side = 0

                    ' Packs the two flags into one index, filter*2 + side. For example, filter 1
                    ' with side 0 selects entry 2.
                    If fil = 0 And con = 0 Then sel = 0
                    If fil = 0 And con = 1 Then sel = 1
                    If fil = 1 And con = 0 Then sel = 2
                    If fil = 1 And con = 1 Then sel = 3
                    lst(idxEsecuz).SelectedIndex = sel
                Else
                    cbx.Enabled = False
                End If
                ' A disabled combo forces a fixed execution: 1, or 4 for the MTL families. The
                ' selection is one lower because Esecuz is 1-based and SelectedIndex is 0-based.
                If Not (cbx.Enabled) Then
                    Dim sel As Integer = 1
                    If IS_MTL() Or IS_MTL_ECM() Then sel = 4
                    inp(ActualPos).Esecuz = sel
                    ' Enables the combo just for the assignment, then disables it again so the
                    ' locked state stays.
                    If lst(idxEsecuz).Items.Count > 0 Then cbx.Enabled = True : lst(idxEsecuz).SelectedIndex = sel - 1 : cbx.Enabled = False
                End If
                cbx = Nothing
            End If
         End If
         End Sub


    ''' <summary>
    ''' QualifunNams is read from index 1. Only the first four names are listed when the position
    ''' has two coils, otherwise six.
    ''' </summary>
    Private Sub Fill_QualiFun()
        If idxQualiFun >= 0 Then
            Dim listi As Integer
            listi = 6
            If inp(ActualPos).NumOfCoils = 2 Then listi = 4
            lst(idxQualiFun).Items.Clear()
            For i As Integer = 1 To listi
                lst(idxQualiFun).Items.Add(QualifunNams(i))
            Next i
        End If
    End Sub


    ''' <summary>
    ''' Reads the changed control back into inp(ActualPos) and refreshes what depends on it.
    ''' LastModified records which control was handled last.
    ''' </summary>
    Private Sub AtChange(ByRef Index As Short)
        If CLICKSTOP <> 0 Then Exit Sub
        ' Setting CLICKSTOP here makes any AtChange call raised while the helpers change
        ' selections return at once. It is cleared only at the end of this routine.
        CLICKSTOP = -1
        LastModified = Index
        ' Errors in any branch are skipped, so execution still reaches the line that clears
        ' CLICKSTOP.
        On Error Resume Next
        If Index = idxMotorType Then
            AtChange_MotorType(False)
        ElseIf Index = idxEsecuz Then
            AtChange_Esecuz()
        ElseIf Index = idxPosizNam Then
            inp(ActualPos).Posiz = tx1(idxPosizNam).Text
            ' Positions are 1-based and the position list is 0-based. Position 3 named "A" shows
            ' as "3) A" in entry 2.
            lst(idxPosizsList).Items.Item(ActualPos - 1) = Format(ActualPos, "0") & ") " & RTrim(inp(ActualPos).Posiz)

        ElseIf Index = idxNumUnit Then
            inp(ActualPos).NumUnit = Val(tx1(idxNumUnit).Text)
            If inp(ActualPos).NumUnit < 1 Then inp(ActualPos).NumUnit = 1


        ElseIf Index = idxPosizsList Then
            ' Switching position changes ActualPos first, so the reload then works on the newly
            ' selected record.
            ActualPos = lst(idxPosizsList).SelectedIndex + 1
            FixData_atLoad_or_atChangPos()



        ElseIf Index = idxFanType Then    ' TYPE OF FAN_2
            AtChange_FanType()
        ElseIf Index = idxNumOfCoils Then     ' NUMBER OF COILS
            ' FAIR SK users see a three-entry coil list that also encodes the electric-heater
            ' variant. FAIR_NumOfCoils_from_Show decodes it.
            If (IS_SK() Or IS_SKECM()) And IsUser("FAIR") Then
                FAIR_NumOfCoils_from_Show()
            Else
                inp(ActualPos).NumOfCoils = lst(idxNumOfCoils).SelectedIndex + 1
                
            End If

            If (IS_CCN() Or IS_CCN_ECM()) And IsUser("FAIR") Then
                SetCCNParms()
            End If
            Call ChkQualiFun()
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                GiveDescrOfVersions()
                FillEsecuz()
            End If
            SetResaMaxModel()
            SetModelsByCoil()
            If IsUser("MELREMEX") Then
                If (IS_SK() Or IS_SKECM()) Then
                    GiveDescrOfVersions_SK_MELREMEX()
                    FillEsecuz()
                End If
            End If

        ElseIf Index = idxQualiFun Then
            inp(ActualPos).QualiFun = lst(idxQualiFun).SelectedIndex + 1
            Call ChkQualiFun()
            If IsUser("MELREMEX") Then
                SetResaMaxModel()
                SetModelsByCoil()
            End If

        ElseIf Index = idxSpeed Then     ' SPEED
           
            inp(ActualPos).speed = lst(idxSpeed).SelectedIndex + 1
            If PUBLIC_DEFS.ATLAS_PROGRAM_VERSION Then
                SetResaMaxModel()
                SetModelsByCoil()
            End If

        ElseIf Index = idxResaMax Then     ' ROWS
            ' Rows are stored as the negated list index, so entry 2 is stored as -2.
            inp(ActualPos).ResaMax = -lst(idxResaMax).SelectedIndex
            SetResaMaxModel()
            InsSpeeds()
            SetModelsByCoil()
            CKCOMBO_LIST2_Height_Set()

        ElseIf Index = idxResaMaxModel Then     ' SIZE
            
            FirstMd = GiveFirstMod()
            ' Translates the combo entry through ModelSizes into a model index. Entry 0 reads
            ' ModelSizes(1).
            inp(ActualPos).ResaMaxModel = ModelSizes(lst(idxResaMaxModel).SelectedIndex + 1)
            SetModelsByCoil()
        
        ElseIf Index = idxCoilOption Then     ' COILS OPTIONS
            inp(ActualPos).CoilOption = lst(idxCoilOption).SelectedIndex


        ElseIf Index = idxPowerDat Then
            inp(ActualPos).PowerDat = lst(idxPowerDat).SelectedIndex + 1
            ' Entry 1 means total power and entry 2 means sensible power. Any other choice clears
            ' both flags.
            IsTotPower = (inp(ActualPos).PowerDat = 1)
            inp(ActualPos).IsSensPower = (inp(ActualPos).PowerDat = 2)

        ElseIf Index = idxWaterDat Then
            inp(ActualPos).WaterDat = lst(idxWaterDat).SelectedIndex + 1
            IsWaterFlow = (inp(ActualPos).WaterDat = 1)
            IsWaterTemp = (inp(ActualPos).WaterDat = 2)
            IsWaterDrop = (inp(ActualPos).WaterDat = 3)

        ElseIf Index = idxMaxNoiseLevel Then     ' MAXIMUM NOISE LEVEL
            inp(ActualPos).dBa_Dat = lst(idxMaxNoiseLevel).SelectedIndex

        ElseIf Index = idxGlycolDat Then     ' COOLANT FLUID
            inp(ActualPos).GlycolConcIdx = lst(idxGlycolDat).SelectedIndex

        ElseIf Index = idxExtPress Then     ' PRESS. DROP (EXTERNAL)
            If EXT_PRESS_BY_TEXT_BOX() Then
                inp(ActualPos).ExtPressIdx = DecP(ExtPressVal.Text)
            Else
                inp(ActualPos).ExtPressIdx = lst(idxExtPress).SelectedIndex
            End If

        ElseIf Index = idxAirDat Then
            inp(ActualPos).AirDat = lst(idxAirDat).SelectedIndex + 1
            ' An empty selection gives 0, which is outside the range. It falls back to choice 1
            ' and selects the first entry.
            If inp(ActualPos).AirDat < 1 Or inp(ActualPos).AirDat > 2 Then
                inp(ActualPos).AirDat = 1
                If lst(idxAirDat).Enabled Then
                    lst(idxAirDat).SelectedIndex = 0
                Else
                    lst(idxAirDat).Enabled = True
                    lst(idxAirDat).SelectedIndex = 0
                    lst(idxAirDat).Enabled = False
                End If
            End If
            IsAirRh = (inp(ActualPos).AirDat = 1)
            IsAirTh = (inp(ActualPos).AirDat = 2)
        ElseIf Index = idxDatAzzer Then
            DatAzzer = lst(idxDatAzzer).SelectedIndex + 1

        End If
        CLICKSTOP = 0

    End Sub
    ''' <summary>
    ''' Maps the FAIR list: entry 1 is one coil, entry 2 is one coil with SK_Version_Eectric_Res =
    ''' 1, and entry 3 is two coils.
    ''' </summary>
    Private Sub FAIR_NumOfCoils_from_Show()
        Dim n As Integer = lst(idxNumOfCoils).SelectedIndex + 1
        inp(ActualPos).SK_Version_Eectric_Res = 0
        inp(ActualPos).NumOfCoils = 1
        If n = 2 Then
            inp(ActualPos).SK_Version_Eectric_Res = 1
        ElseIf n = 3 Then
            inp(ActualPos).NumOfCoils = 2
        End If
    End Sub
    ''' <summary>
    ''' Inverse of FAIR_NumOfCoils_from_Show. When there are more than two coils, the selection is
    ''' left unchanged.
    ''' </summary>
    Private Sub FAIR_NumOfCoils_To_Show()
        If inp(ActualPos).NumOfCoils <= 1 Then
            If inp(ActualPos).SK_Version_Eectric_Res = 0 Then
                lst(idxNumOfCoils).SelectedIndex = 0
            Else
                lst(idxNumOfCoils).SelectedIndex = 1
            End If
        ElseIf inp(ActualPos).NumOfCoils = 2 Then
            lst(idxNumOfCoils).SelectedIndex = 2
        End If
    End Sub
    ''' <summary>
    ''' The size combo stays disabled unless OnlyOneSize holds. In that case the list is rebuilt and
    ''' the stored size is selected again.
    ''' </summary>
    Private Sub SetResaMaxModel()
        lst(idxResaMaxModel).Enabled = False
        If OnlyOneSize() Then
            InsModels()
            Dim idxelem As Short = -1
            For i As Short = 1 To lst(idxResaMaxModel).Items.Count
                ' Scans every listed entry, so the last match wins. idxelem is the 0-based combo
                ' position.
                If ModelSizes(i) = inp(ActualPos).ResaMaxModel Then
                    idxelem = i - 1
                End If
            Next
            ' If the stored model is no longer listed, it switches to the first listed one. The
            ' -100 placeholder left by an empty list becomes 1.
            If idxelem < 0 Then
                inp(ActualPos).ResaMaxModel = ModelSizes(1)
                If inp(ActualPos).ResaMaxModel < 0 Then inp(ActualPos).ResaMaxModel = 1
                idxelem = 0
            End If
            lst(idxResaMaxModel).Enabled = True
            If lst(idxResaMaxModel).Items.Count > 0 Then
                lst(idxResaMaxModel).SelectedIndex = idxelem
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the size combo from models FirstMd to LastMd and skips names equal to "-".
    ''' </summary>
    Private Sub InsModels()
        FindModels2()
        ' Marks every slot with -100 first, so slots beyond the list can never match a real model
        ' index.
        For i As Short = 0 To UBound(ModelSizes)
            ModelSizes(i) = -100
        Next
        lst(idxResaMaxModel).Items.Clear()

        For mdIdx = FirstMd To LastMd
            If ModelNamesPlus(mdIdx) <> "-" Then
                lst(idxResaMaxModel).Items.Add(ModelNamesPlus(mdIdx))
                ' ModelSizes is 1-based and follows the combo entries. With FirstMd 3 and model 4
                ' named "-", slot 1 holds 3 and slot 2 holds 5.
                ModelSizes(lst(idxResaMaxModel).Items.Count) = mdIdx
            End If
        Next
    End Sub


End Class
