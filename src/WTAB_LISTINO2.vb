''' <summary>
''' Loads price-list rows from the jagged string table returned by WORK_BOOK(13) into the Exec, CVP
''' and CFF arrays. ReadPriceTable first sets the per-execution code strings, which IsUser profile
''' checks adjust. It then walks the table with the shared row cursor RowPos. Before each OneLin,
''' OneGrup or CopyPrecGrup call it sets SerIdx, ExecIdx, modelIdx, Coil and Sizes as module fields,
''' which those routines read as implicit parameters. OneLin consumes exactly one row. OneGrup calls
''' it in a fixed model/coil order, and CopyPrecGrup fills one execution from another without
''' consuming rows. No row is located by its content, so the order and number of calls must match
''' the table layout row for row, and one added or removed call shifts every later series.
''' </summary>
Module WTAB_LISTINO2
    Dim FanTyp, SizeIdx, CoilIdx, SerIdx As Int16
    ''' <summary>
    ''' Rows of the table as string arrays, indexed (row)(column); StringFromField and ValFromField
    ''' read only the row at RowPos.
    ''' </summary>
    Dim XLS_tb As String()()
    ''' <summary>
    ''' Row cursor into XLS_tb. OneLin and the explicit skips in ReadPriceTable move it forward, and
    ''' nothing moves it back.
    ''' </summary>
    Dim RowPos As Int16
    Dim a As String
    ''' <summary>
    ''' Coil is the coil index OneLin stores under. Coil1..Coil2 and Coil3..Coil4 are the two
    ''' inclusive coil ranges that OneGrup and CopyPrecGrup walk, and Sizes is their model count.
    ''' </summary>
    Dim Coil, Coil1, Coil2, Coil3, Coil4, Sizes As Int16
    ''' <summary>
    ''' When False, OneLin stores nothing but still advances RowPos.
    ''' </summary>
    Dim TakeData As Boolean
    ''' <summary>
    ''' ExecIdx and modelIdx act as hidden arguments to OneLin, OneGrup and CopyPrecGrup. UserIdx is
    ''' also CopyPrecGrup's loop counter, so that routine overwrites it.
    ''' </summary>
    Dim ExecIdx, modelIdx, UserIdx, CostructionIdx, k, i As Int16
    Dim v As Single

    Sub ReadPriceTable()
        ' Shadows the module field; it is only the last index of CVP_Price, 0 for the profile
        ' price column and 1 for the extra column.
        Dim CoilIdx As Integer

        TakeData = True
        'SERIE MV MO ACQUA
        '-----------------
        Exec(1).STDCode = "MV"
        Exec(2).STDCode = "MO"
        Exec(3).STDCode = "IV"
        Exec(4).STDCode = "IO"
        Exec(5).STDCode = "MVB"
        Exec(6).STDCode = "MVBG"
        'CODICE ORDINAZIONE
        '-----------------
        Exec(1).CFR_Code = "MV"
        Exec(2).CFR_Code = "MVR"
        Exec(3).CFR_Code = "IV-IO"

        '----------------------   RCB ------------------------------
        Exec(1).CRR_Code = "MV"
        Exec(2).CRR_Code = "IV"

        ' Profile overrides come after the defaults so that they win.
        If IsUser("VENTERRA") Then
            Exec(1).CRR_Code = "F"
            Exec(2).CRR_Code = "C"
        End If

        'CODICE EXECUTION  
        '-----------------
        If Not IsUser("ALARKO OEM") Then
            If IsUser("HOVAL") Then
                Exec(1).Code = "GV"
                Exec(2).Code = "GH"
                Exec(3).Code = "EV"
                Exec(4).Code = "EH"
            ElseIf IsUser("MTA") Then
                Exec(1).Code = "M"
                Exec(2).Code = "M" 'Output (IM= Input Mandata, IR= Input Ritorno, M = Valvola motorizzata) 
                Exec(3).Code = "E"
                Exec(4).Code = "C"
                Exec(1).Code2 = " V"
                Exec(2).Code2 = " H"
                Exec(3).Code2 = ""
                Exec(4).Code2 = ""
                ' This branch also replaces STDCode for executions 1-4, so the standard codes
                ' differ from the defaults set at the top. Executions 5 and 6 keep their default
                ' codes.
                Exec(1).STDCode = "MV"
                Exec(2).STDCode = "MO"
                Exec(3).STDCode = "IV"
                Exec(4).STDCode = "MVB"
            ElseIf IsUser("VENTERRA") Then
                Exec(1).Code = "B"
                Exec(2).Code = "F"
                Exec(3).Code = "C" 'Input(BR = Ritorno, B = Mandata, F = Ricircolo, C = Condotta per piu macchine, A = Ausiliario) 
                Exec(4).Code = "C"
                Exec(5).Code = "F"  '---Cond
            ElseIf IsUser("LENNOX") Then
                Exec(1).Code = "V"
                Exec(2).Code = "H"
                Exec(3).Code = "N"
                Exec(4).Code = "N"
                Exec(5).Code = "B"
            ElseIf IsUser("FLAKT") Then
                Exec(1).Code = "F"
                Exec(2).Code = "F"
                Exec(3).Code = "T"
                Exec(4).Code = "A"
                Exec(5).Code = "A"
                Exec(6).Code = "M"  'VMV
                Exec(1).STDCode = "MV"
                Exec(2).STDCode = "MV"
                Exec(3).STDCode = "MO"
                Exec(4).STDCode = "IV"
                Exec(5).STDCode = "IO"
                Exec(6).STDCode = "MVB"
            ElseIf IsUser("FAIR") Then
                Exec(1).Code = "Allège"
                Exec(2).Code = "Plafond"
                Exec(3).Code = "NC"
                Exec(4).Code = "NC"
                Exec(5).Code = "Sol"
                Exec(6).Code = "...."
            ElseIf IsUser("JALRAREL HITACHI") Then
                Exec(1).Code = "VC"
                Exec(2).Code = "HC"
                Exec(3).Code = "CD"
                Exec(4).Code = "CD"
                Exec(5).Code = ".."
                Exec(6).Code = "...."
            Else
                ' The fallback copies STDCode into Code for executions 1-6, so STDCode must
                ' already be set above.
                For ExecIdx = 1 To 6
                    Exec(ExecIdx).Code = Exec(ExecIdx).STDCode 'TUTTI I USER in attesa di etichetta
                Next ExecIdx
            End If
        End If

        'CODICE CONTROLLO  
        '-----------------
        Exec(1).SKCode = ""
        ' These are default control codes for executions 1-4. The profile blocks below overwrite
        ' some entries, so they must stay after the defaults.
        Exec(2).SKCode = "E"
        Exec(3).SKCode = ""
        Exec(4).SKCode = "E"

        'CODICE CONTROLLO  
        '-----------------
        Exec(1).SK_ECMCode = ""
        Exec(2).SK_ECMCode = "E"
        Exec(3).SK_ECMCode = ""
        Exec(4).SK_ECMCode = "E"
        '-----------------
        Exec(1).SKCode0 = ""
        Exec(2).SKCode0 = ""
        Exec(3).SKCode0 = "MB"
        Exec(4).SKCode0 = "MB"

        Exec(1).SK_ECMCode0 = ""
        Exec(2).SK_ECMCode0 = ""
        Exec(3).SK_ECMCode0 = "MB"
        Exec(4).SK_ECMCode0 = "MB"

        '-------------------
        Exec(1).SKCode0JALRAREL = ""
        Exec(2).SKCode0JALRAREL = ""
        Exec(3).SKCode0JALRAREL = "MP"
        Exec(4).SKCode0JALRAREL = "MP"

        Exec(1).SK_ECMCode0JALRAREL = ""
        Exec(2).SK_ECMCode0JALRAREL = "MP"

        '-------------------
        Exec(1).SKCode0VTERRA = ""
        Exec(2).SKCode0VTERRA = ""
        Exec(3).SKCode0VTERRA = "MB"
        Exec(4).SKCode0VTERRA = "MB"

        Exec(1).SK_ECMCode0VTERRA = ""
        Exec(2).SK_ECMCode0VTERRA = "MB"

        '-------------------
        Exec(1).SKCode0FAIR = "Deco SR"
        Exec(2).SKCode0FAIR = "Deco SR-E"
        Exec(3).SKCode0FAIR = "Deco IR"
        Exec(4).SKCode0FAIR = "Deco IR-E"

        Exec(1).SK_ECMCode0FAIR = "Deco SR"
        Exec(2).SK_ECMCode0FAIR = "Deco IR"

        If IsUser("MTA") Then
            Exec(1).SKCode = ""
            Exec(2).SKCode = "T"
            Exec(1).SKCode0 = ""
            Exec(2).SKCode0 = "T"
            Exec(1).SK_ECMCode = ""
            Exec(2).SK_ECMCode = "T"
            Exec(1).SK_ECMCode0 = ""
            Exec(2).SK_ECMCode0 = "T"
        End If
        If IsUser("RHOSS") Then
            Exec(1).SKCode0 = ""
            Exec(2).SKCode0 = "RE"
            Exec(1).SK_ECMCode0 = ""
        End If

        If Not IsUser("MTA") Then
            XLS_tb = WORK_BOOK(13)
            ' RowPos starts at 2, so rows 0 and 1 are never read.
            RowPos = 1
            RowPos += 1

            ' Series 1 has 9 models. With coils 1-2 and then 3-5, each OneGrup call consumes 9×2 +
            ' 9×3 = 45 rows.
            Sizes = 9
            SerIdx = 1
            Coil1 = 1
            Coil2 = 2
            Coil3 = 3
            Coil4 = 5

            ExecIdx = 1
            Call OneGrup()

            ExecIdx = 2
            Call OneGrup()

            ExecIdx = 3
            Call OneGrup()

            ExecIdx = 4
            ' Execution 4 is copied from execution 3 (ExecIdx − 1) and reads no rows, so the next
            ' OneGrup starts on the row after execution 3's block.
            Call CopyPrecGrup()

            ExecIdx = 5
            Call OneGrup()

            'SERIE EWAA NOVA
            Coil1 = 1
            Coil2 = 1
            Coil3 = 3
            Coil4 = 3

            SerIdx = 2
            Sizes = NumModel(SerIdx)

            'EWAA

            ExecIdx = 1
            Call OneGrup()      '2,3,4,5 TO TAKE

            ExecIdx = 2
            Call OneGrup()

            ExecIdx = 5
            ' Execution 5 is copied explicitly from execution 2, because the default source would
            ' be execution 4, which is not yet filled for this series.
            Call CopyPrecGrup(2)

            ExecIdx = 3
            Call OneGrup()

            ExecIdx = 4
            Call CopyPrecGrup()

            'SERIE CTT
            Sizes = 4
            SerIdx = 3
            ExecIdx = 1
            Coil = 1
            For modelIdx = 1 To Sizes
                Call OneLin()
            Next modelIdx

            'SERIE ESTRO
            Sizes = 4
            SerIdx = 4

            Coil1 = 1
            Coil2 = 2
            Coil3 = 3
            Coil4 = 5

            ExecIdx = 4
            Call OneGrup()

            'SERIE C
            SerIdx = 5
            Sizes = 6

            ' Executions 1 and 3 only (Step 2). Models start at 0, so each execution reads 7
            ' coil-1 rows and then 7×2 rows for coils 2 and 3, which is 21 rows.
            For ExecIdx = 1 To 3 Step 2
                Coil = 1
                For modelIdx = 0 To Sizes
                    Call OneLin()
                Next modelIdx
                For modelIdx = 0 To Sizes
                    For Coil = 2 To 3
                        Call OneLin()
                    Next Coil
                Next modelIdx
            Next ExecIdx

            'SERIE ESTRIMPORT
            SerIdx = 12
            ExecIdx = 4
            ' Models 1-5 of series 12 take six rows each, in the coil order 1, 2, 3, 5, 4, 6 as
            ' the sheet lists them. Models 6 and 7 are read further down with four rows each.
            For modelIdx = 1 To 5
                Coil = 1
                Call OneLin()
                Coil = 2
                Call OneLin()
                Coil = 3
                Call OneLin()
                Coil = 5
                Call OneLin()
                Coil = 4
                Call OneLin()
                Coil = 6
                Call OneLin()
            Next modelIdx

            'SERIE CN
            SerIdx = 5
            Sizes = 6
            For ExecIdx = 2 To 4 Step 2
                Coil = 1
                For modelIdx = 0 To Sizes
                    Call OneLin()
                Next modelIdx
            Next ExecIdx
            'SERIE RCM
            SerIdx = 13
            Sizes = 5
            ExecIdx = 1

            Coil = 1
            For modelIdx = 1 To Sizes
                Call OneLin()
            Next modelIdx
            Coil = 2
            For modelIdx = 1 To Sizes
                Call OneLin()
            Next modelIdx
            ExecIdx = 3
            If IsUser("MTA") Then
                ExecIdx = 2
            End If
            Coil = 1
            For modelIdx = 1 To Sizes
                Call OneLin()
            Next modelIdx
            Coil = 2
            For modelIdx = 1 To Sizes
                Call OneLin()
            Next modelIdx

            ExecIdx = 2
            If IsUser("MTA") Then
                ExecIdx = 3
            End If
            Coil = 1
            For modelIdx = 1 To Sizes
                Call OneLin()
            Next modelIdx

            ExecIdx = 4
            Coil = 1
            For modelIdx = 1 To Sizes
                Call OneLin()
            Next modelIdx

            'SERIE CBV
            SerIdx = 6
            Sizes = NumModel(SerIdx)

            Coil1 = 1
            Coil2 = 2
            Coil3 = 3
            Coil4 = 5

            ExecIdx = 4
            Call OneGrup()

            'SERIE CBM
            SerIdx = 11
            Sizes = NumModel(SerIdx)

            Coil1 = 1
            Coil2 = 2
            Coil3 = 3
            Coil4 = 5

            ExecIdx = 4
            Call OneGrup()

            'SERIE EWAL-R
            Coil1 = 1
            Coil2 = 1
            Coil3 = 3
            Coil4 = 3

            SerIdx = 8
            Sizes = NumModel(SerIdx)

            ExecIdx = 1
            Call OneGrup()      '2,3,4,5 TO TAKE

            ExecIdx = 2
            Call OneGrup()

            ExecIdx = 5
            Call CopyPrecGrup(2)

            ExecIdx = 3
            Call OneGrup()

            ExecIdx = 4
            Call CopyPrecGrup()

            'SERIE FCR
            SerIdx = 10
            ' SeqS and SeqC give the execution and coil order as the sheet lists them. Index 0 is
            ' never read, because both loops start at 1.
            Dim SeqS() As Integer = {0, 3, 2, 1, 5}
            Dim SeqC() As Integer = {0, 1, 3, 4, 2, 5}
            ' Only models 2, 4, 6, 7 and 9 are read, each taking 5 coils × 4 executions = 20 rows,
            ' 100 in all. For model 2, the first row goes to coil 1 and execution 3, the second to
            ' coil 1 and execution 2, and the fifth to coil 3 and execution 3.
            For modelIdx = 2 To 9
                If Not (modelIdx = 3 Or modelIdx = 5 Or modelIdx = 8) Then
                    For SeqCIdx As Int16 = 1 To 5 Step 1
                        Coil = SeqC(SeqCIdx)
                        For SeqSIdx As Int16 = 1 To 4 Step 1
                            ExecIdx = SeqS(SeqSIdx)
                            Call OneLin()
                        Next SeqSIdx
                    Next SeqCIdx
                End If
            Next modelIdx

            'SERIE FWR-C
            ExecIdx = 4
            Sizes = NumModel(SerIdx)

            Coil1 = 1
            Coil2 = 2
            Coil3 = 3
            Coil4 = 5

            Call CopyPrecGrup(3)

            'SERIE HCR
            ExecIdx = 4
            ' Series 9 reads 3 models × coils 1-5 = 15 rows, all stored under execution 4.
            SerIdx = 9
            For modelIdx = 1 To 3
                For Coil = 1 To 5 Step 1
                    Call OneLin()
                Next Coil
            Next modelIdx

            'SERIE ESTRIMPORT
            SerIdx = 12
            ExecIdx = 4
            ' Series 12 continues with models 6 and 7, using coils 1, 2, 3 and 5 only.
            For modelIdx = 6 To 7
                Coil = 1
                Call OneLin()
                Coil = 2
                Call OneLin()
                Coil = 3
                Call OneLin()
                Coil = 5
                Call OneLin()
            Next modelIdx


            'CVP SERIE C
            RowPos += 1
            Call Set_Base_Values_For_CVP_Version()
            ' The CVP price column is chosen per profile. It must be taken after the last
            ' CopyPrecGrup call, which reuses UserIdx as its loop counter.
            UserIdx = Get_PricesField()
            ' 2 series × 18 × 4 sizes = 144 rows, each filling one (SerIdx, SizeIdx,
            ' CostructionIdx) cell.
            For SerIdx = 0 To 1
                For i = 1 To 18
                    For SizeIdx = 1 To 4
                        ' The construction index is built from the text in column 0: each token
                        ' found ORs in its CVP_CodeOf value. A code containing "-MB" and "-3V"
                        ' gives the MB board code Or the three-way valve code. InStr returns a
                        ' position, and any nonzero position counts as True.
                        a = StringFromField(0)
                        CostructionIdx = 0
                        If InStr(a, "-T") Then CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_RemoteControl)
                        If InStr(a, "-MB") Then CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_MBelectronicBoard)
                        ' The heater token must be followed by "-" or a space, so "-E" at the very
                        ' end of the text sets no bit. For one profile, heater rows jump to Skip
                        ' and store nothing, but RowPos still advances.
                        If InStr(a, "-E-") > 0 Or InStr(a, "-E ") > 0 Then
                            CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_ElectricHeater)
                            If IsUser("JALRAREL") Then GoTo Skip
                        End If
                        If InStr(a, "-2V") Then CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_TwoWayValve)
                        If InStr(a, "-3V") Then CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_ThreeWayValve)
                        CoilIdx = 0
                        ' The profile's price column goes under CoilIdx 0. One profile also stores
                        ' column 16 under CoilIdx 1.
                        CVP_Price(SerIdx, SizeIdx, CostructionIdx, CoilIdx) = ValFromField(UserIdx)
                        If IsUser("ARBONIA") Then
                            CoilIdx = 1
                            CVP_Price(SerIdx, SizeIdx, CostructionIdx, CoilIdx) = ValFromField(16)
                        End If
                        CVP_MODEL_GARREREL(SerIdx, SizeIdx, CostructionIdx) = Trim(StringFromField(6))
                        CVP_DIMENSION(SerIdx, SizeIdx, CostructionIdx) = Trim(StringFromField(15))
                        ' The model-name and store-code columns depend on the profile. Profiles
                        ' matching none of these checks get only the store code, from column 5,
                        ' and no model name.
                        If IsUser("ARBONIA HOVAL") Then
                            If IsUser("ARBONIA") Then
                                a = Trim(StringFromField(8))
                            Else
                                a = Trim(StringFromField(12))
                            End If
                            CVP_MODEL(SerIdx, SizeIdx, CostructionIdx) = a
                            If IsUser("ARBONIA") Then
                                CVP_CodiceMagaz(SerIdx, SizeIdx, CostructionIdx) = StringFromField(7)
                            Else
                                CVP_CodiceMagaz(SerIdx, SizeIdx, CostructionIdx) = StringFromField(11)
                            End If
                        ElseIf IsUser("CARRIER") Then
                            CVP_MODEL(SerIdx, SizeIdx, CostructionIdx) = Trim(StringFromField(17))
                        ElseIf IsUser("CLIMAVEN") Then
                            CVP_MODEL(SerIdx, SizeIdx, CostructionIdx) = Trim(StringFromField(21))
                        Else
                            CVP_CodiceMagaz(SerIdx, SizeIdx, CostructionIdx) = StringFromField(5)
                        End If
                        If IsUser("VENTERRA") Then
                            ' The description for each (series, construction) pair is set once,
                            ' from the first row with text in column 22, joined with column 23 as
                            ' "col22|col23". Later rows do not replace it.
                            If CVP_MODEL_DESCR_BY_EXECUTION(SerIdx, CostructionIdx) = "" Then
                                a = StringFromField(22)
                                If a <> "" Then
                                    a += "|" + StringFromField(23)
                                    CVP_MODEL_DESCR_BY_EXECUTION(SerIdx, CostructionIdx) = a
                                End If
                            End If
                        End If
Skip:
                        ' RowPos advances after every row, including skipped ones, which keeps the
                        ' 144-row count aligned.
                        RowPos += 1
                    Next SizeIdx
                Next i
            Next SerIdx
            ' Reads the row just after the CVP block without advancing; the next line moves past
            ' it.
            MELREMEX_G3_Filter_Price_CRS = ValFromField(UserIdx)

            RowPos += 1
            SerIdx = 21
            Sizes = NumModel(SerIdx)
            Coil = 1
            ' Series 21 uses coil 1 for executions 1 and 2, with one separator row after each
            ' execution's models.
            For ExecIdx = 1 To 2
                For modelIdx = 1 To Sizes
                    Call OneLin()
                Next modelIdx
                RowPos += 1
            Next ExecIdx

            'ELT
            SerIdx = 22
            Sizes = NumModel(SerIdx)

            ' Series 22 reads coil 1 and then coil 2 for all models, followed by one separator
            ' row, which is 2×Sizes + 1 rows per execution.
            For ExecIdx = 1 To 4
                Coil = 1
                For modelIdx = 1 To Sizes
                    Call OneLin()
                Next modelIdx
                Coil = 2
                For modelIdx = 1 To Sizes
                    Call OneLin()
                Next modelIdx
                RowPos += 1
            Next ExecIdx

            'SERIE AQUASTAR
            SerIdx = 23
            Sizes = NumModel(SerIdx)

            ExecIdx = 4
            ' The first pass reads coils 1 and 2 per model and the second reads coils 3, 5 and 4,
            ' followed by a separator, which is 5×Sizes + 1 rows.
            For modelIdx = 1 To Sizes
                Coil = 1
                Call OneLin()
                Coil = 2
                Call OneLin()
            Next modelIdx
            For modelIdx = 1 To Sizes
                Coil = 3
                Call OneLin()
                Coil = 5
                Call OneLin()
                Coil = 4
                Call OneLin()
            Next modelIdx
            RowPos += 1

            'SERIE AQUASTAR MV-MO
            SerIdx = 24
            Sizes = NumModel(SerIdx)

            ExecIdx = 4
            For modelIdx = 1 To Sizes
                Coil = 1
                Call OneLin()
                Coil = 2
                Call OneLin()
            Next modelIdx
            For modelIdx = 1 To Sizes
                Coil = 3
                Call OneLin()
                Coil = 5
                Call OneLin()
                Coil = 4
                Call OneLin()
            Next modelIdx
            RowPos += 1

            'SERIE AQUASTAR IV
            SerIdx = 25
            Sizes = NumModel(SerIdx)

            ExecIdx = 4
            For modelIdx = 1 To Sizes
                Coil = 1
                Call OneLin()
                Coil = 2
                Call OneLin()
            Next modelIdx
            ' Series 25 adds coil 6 to the second pass and has no trailing separator. The single
            ' skip before the CFF block follows directly.
            For modelIdx = 1 To Sizes
                Coil = 3
                Call OneLin()
                Coil = 5
                Call OneLin()
                Coil = 4
                Call OneLin()
                Coil = 6
                Call OneLin()
            Next modelIdx

            'CFF - SERIE EUROCLIMA
            '---------------------
            RowPos += 1
            SerIdx = 20     'SERIE EUROCLIMA INDUSTRIAL
            Sizes = NumModel(SerIdx)
            Call Set_Base_Values_For_CFF_Version()
            UserIdx = Get_PricesField()
            ' 12 × Sizes rows, with Sizes taken from NumModel(20).
            For i = 1 To 12
                For SizeIdx = 1 To Sizes
                    a = StringFromField(0)
                    CostructionIdx = 0
                    ' These tokens have no leading dash, so a code containing "MV" anywhere, "MVB"
                    ' included, sets the MV bit.
                    If InStr(a, "MV") Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_MV)
                    If InStr(a, "IV") Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_IV)
                    If InStr(a, "2V") Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_TwoWayValve)
                    If InStr(a, "3V") Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_ThreeWayValve)
                    If InStr(a, "CB-E") Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_Command_ECO)
                    If InStr(a, "CB-T") Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_Command_TOUCH)
                    CFF_Price(SizeIdx, CostructionIdx) = ValFromField(UserIdx)
                    CFF_MODEL_GARREREL(SizeIdx, CostructionIdx) = Trim(StringFromField(0))
                    ' Unlike OneLin, only this single profile check selects between column 14 and
                    ' column 5.
                    If IsUser("OEM") Then CFF_CodiceMagaz(SizeIdx, CostructionIdx) = StringFromField(14) Else CFF_CodiceMagaz(SizeIdx, CostructionIdx) = StringFromField(5)
                    RowPos += 1
                Next SizeIdx
            Next i

        End If
    End Sub

    ''' <summary>
    ''' Makes two passes over models 1..Sizes, first for coils Coil1..Coil2 and then for
    ''' Coil3..Coil4, with one OneLin per (model, coil). It consumes Sizes×(Coil2−Coil1+1) +
    ''' Sizes×(Coil4−Coil3+1) rows, and a pass whose upper coil is below its lower one reads
    ''' nothing.
    ''' </summary>
    Private Sub OneGrup()
        For modelIdx = 1 To Sizes
            For Coil = Coil1 To Coil2
                Call OneLin()
            Next Coil
        Next modelIdx
        For modelIdx = 1 To Sizes
            For Coil = Coil3 To Coil4
                Call OneLin()
            Next Coil
        Next modelIdx
    End Sub

    ''' <summary>
    ''' Stores the current row into Exec(ExecIdx) at (Coil, modelIdx, SerIdx). The local UserIdx
    ''' shadows the module field, so the caller's value is left alone.
    ''' </summary>
    Private Sub OneLin()
        Dim FieldIdx, UserIdx As Integer

        If TakeData Then

            If IsUser("VENTERRA") Then
                ' Descriptions are kept per (Coil, SerIdx), not per model, and are filled only
                ' while the column-22 text is still empty, so the first row with text wins. If
                ' column 22 stays empty, later rows can keep rewriting the column-23 text.
                If Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx) = "" Then
                    FieldIdx = 22
                    If StringFromField(FieldIdx) <> "" Then Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx) = StringFromField(FieldIdx)
                    FieldIdx = 23
                    If StringFromField(FieldIdx) <> "" Then Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_ENGL(Coil, SerIdx) = StringFromField(FieldIdx)
                End If
            End If

            ' Price slots 1-3 come from columns 2-4. Slots 1 and 2 are overwritten below for one
            ' profile, so these assignments must come first.
            FieldIdx = 3
            UserIdx = 2
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = ValFromField(FieldIdx)

            FieldIdx = 2
            UserIdx = 1
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = ValFromField(FieldIdx)

            FieldIdx = 4
            UserIdx = 3
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = ValFromField(FieldIdx)

            If IsUser("ARBONIA") Then
                FieldIdx = 9
                UserIdx = 1
                ' Math.Round(value, 2) rounds midpoints to the even digit.
                Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Math.Round(ValFromField(FieldIdx), 2)

                FieldIdx = 16
                UserIdx = 2
                Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Math.Round(ValFromField(FieldIdx), 2)

            End If

            'CODICE MAGAZ
            If IsUser("ARBONIA") Then
                FieldIdx = 7
            ElseIf IsUser("HOVAL") Then
                FieldIdx = 11
            ElseIf IsUser("OEM") Then
                FieldIdx = 14
            Else
                FieldIdx = 5
            End If
            Dim CodiceMag As String = StringFromField(FieldIdx)
            Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = CodiceMag

            'LISTINO BASE
            If IsUser("HOVAL") Then 'CAMBIATO IN DA (FieldIdx = 10) PERCHé GLOVEN PRECARICA L'IMPORTO NETTO invece del Listino
                FieldIdx = 10
            ElseIf IsUser("MELREMEX") Then
                FieldIdx = 13
            Else
                FieldIdx = 1
            End If
            UserIdx = 0
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = ValFromField(FieldIdx)
            If IsUser("ARBONIA HOVAL") Then Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Math.Round(Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx), 2)

            'COSTRUZIONI DIVERSE
            If IsUser("ARBONIA") Then
                FieldIdx = 8
                Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Trim(StringFromField(FieldIdx))
            End If

            If IsUser("HOVAL") Then
                FieldIdx = 12
                Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Trim(StringFromField(FieldIdx))
            End If

            If IsUser("CLIMAVEN") Then
                FieldIdx = 21
                Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Trim(StringFromField(FieldIdx))
            End If

            ' Columns 6 and 15 are stored for every profile.
            FieldIdx = 6
            Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Trim(StringFromField(FieldIdx))

            FieldIdx = 15
            Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Trim(StringFromField(FieldIdx))

        End If
        ' This sits outside the TakeData check so that the cursor stays aligned even when nothing
        ' is stored.
        RowPos += 1
    End Sub

    ''' <summary>
    ''' Copies price slots 0-6 and the string fields from execution start into ExecIdx over the same
    ''' model and coil ranges OneGrup uses, reading no rows. The source defaults to ExecIdx − 1, so
    ''' ExecIdx 4 copies from 3, and a positive fromExecIdx overrides it, so CopyPrecGrup(2) with
    ''' ExecIdx 5 copies from 2. The source must already be filled for the current SerIdx, Sizes and
    ''' coil ranges.
    ''' </summary>
    Private Sub CopyPrecGrup(Optional ByVal fromExecIdx As Short = 0)    'COPIA i prezzi dalla (prec)riga precedente
        Dim start As Int16 = ExecIdx - 1
        If fromExecIdx > 0 Then start = fromExecIdx
        For modelIdx = 1 To Sizes
            For Coil = Coil1 To Coil2
                ' The loop counter is the module-level UserIdx, which holds 7 on return.
                For UserIdx = 0 To 6
                    Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Exec(start).Price(Coil, modelIdx, SerIdx, UserIdx)
                    Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = Exec(start).CodiceMagaz(Coil, modelIdx, SerIdx)
                    If IsUser("ARBONIA HOVAL") Then Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Exec(start).MODEL(Coil, modelIdx, SerIdx)
                    If IsUser("VENTERRA") Then
                        ' These descriptions are indexed by (Coil, SerIdx) only, so every model in
                        ' the series shares them.
                        Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_ENGL(Coil, SerIdx) = Exec(start).MODEL_DESCR_BY_EXECUTION_ENGL(Coil, SerIdx)
                        Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx) = Exec(start).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx)
                    End If
                    Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Exec(start).MODEL_GARREREL(Coil, modelIdx, SerIdx)
                    Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Exec(start).DIMENSION_OEM(Coil, modelIdx, SerIdx)
                Next UserIdx
            Next Coil
        Next modelIdx
        For modelIdx = 1 To Sizes
            For Coil = Coil3 To Coil4
                For UserIdx = 0 To 6
                    Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Exec(start).Price(Coil, modelIdx, SerIdx, UserIdx)
                    Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = Exec(start).CodiceMagaz(Coil, modelIdx, SerIdx)
                    If IsUser("ARBONIA HOVAL") Then Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Exec(start).MODEL(Coil, modelIdx, SerIdx)
                    If IsUser("VENTERRA") Then
                        Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_ENGL(Coil, SerIdx) = Exec(start).MODEL_DESCR_BY_EXECUTION_ENGL(Coil, SerIdx)
                        Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx) = Exec(start).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx)
                    End If
                    Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Exec(start).MODEL_GARREREL(Coil, modelIdx, SerIdx)
                    Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Exec(start).DIMENSION_OEM(Coil, modelIdx, SerIdx)
                Next UserIdx
            Next Coil
        Next modelIdx
    End Sub
    ''' <summary>
    ''' Reads column FieldIndex of the row at RowPos. A row with fewer than FieldIndex + 1 cells
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Int16) As String
        StringFromField = XLS_tb(RowPos)(FieldIndex)
    End Function
    ''' <summary>
    ''' Val parses the leading number, always with "." as the decimal separator, and yields 0 when
    ''' the text has no leading number, so a blank price cell stores 0.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Int16) As Double
        ValFromField = Val(XLS_tb(RowPos)(FieldIndex))
    End Function
    ''' <summary>
    ''' Picks the price column for the CVP and CFF blocks. The first matching profile check wins,
    ''' and the default is column 1; columns 9, 10 and 13 match the columns OneLin uses under the
    ''' same checks.
    ''' </summary>
    Private Function Get_PricesField() As Int16
        If IsUser("JALRAREL") Then
            Get_PricesField = 4
        ElseIf IsUser("ROCA") Then
            Get_PricesField = 3
        ElseIf IsUser("FAIR") Then
            Get_PricesField = 2
        ElseIf IsUser("ARBONIA") Then
            Get_PricesField = 9
        ElseIf IsUser("HOVAL") Then
            Get_PricesField = 10
        ElseIf IsUser("MELREMEX") Then
            Get_PricesField = 13
        Else
            Get_PricesField = 1
        End If
    End Function
End Module
