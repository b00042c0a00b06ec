Module WTAB_VARIE
    Dim FanTyp As Short, SizeIdx As Short, CoilIdx As Short, CoilTypeIdx As Short, XLS_tb As DataTable
    Dim RowPos As Short
    '
    Public Sub ReadTable()
        ReadDefaults()

    End Sub
    Private Sub ReadDefaults()

        With inp(ActualPos)
            .Risc.PS = 3000 : .Risc.PSI = .Risc.PS / 0.86
            .Raff.PR = 2000 : .Raff.PRI = .Raff.PR / 0.86
            .Raff.PS = 1500 : .Raff.PSI = .Raff.PS / 0.86
            .Esecuz = 1 : If IsUser("CARRIER") Then .Esecuz = 0
            .FanType = 1 : .NumOfCoils = 1 : .QualiFun = 3 : .ResaMax = 1
            .speed = 2 : .WaterDat = 2 : .GlycolConcIdx = 0 : .ExtPressIdx = 0
            .AirDat = 1 : .NumUnit = 1
        End With

    End Sub
End Module

Module WTAB_PERS2

    Dim RowPos As Short
    Dim XLS_tb As String()(), a As String, b As String, User_Column As Short, i As Short
    Public Sub ReadPersonalizes()
        XLS_tb = WORK_BOOK(11)
        RowPos = 1
        For i = 0 To 7
            PriceFactorVals(i) = ValFromField(2)
            CurrencyNames(i) = StringFromField(1)
            RowPos += 1 : 
        Next
        RowPos = RowPos + 6
        DataBaseVersion = StringFromField(1)
        CreateLangFile()
        RowPos = 1 : a = ""
        Do
            a = Left(StringFromField(0), 2)
            If (a = "/*") Then Exit Do
            RowPos += 1 : 
        Loop
        If (a <> "/*") Then FANCOIL_SELECTION_ERROR_CODE = 51 : Exit Sub
        RowPos = RowPos + 2
        b = ""
        If IsUser("CLIMAVEN") Then User_Column = 20
        If IsUser("SABIANA") Then User_Column = 0
        If IsUser("ROVER") Then User_Column = 1
        If IsUser("JALRAREL") Then
            If PROG_USER2 = "HITACHI" Then
                User_Column = 19
            Else : 
                User_Column = 2
            End If
        End If
        If IsUser("ROCA") Then User_Column = 3
        If IsUser("OEM") Then User_Column = 4
        If IsUser("ALARKO") Then User_Column = 17
        If IsUser("CARRIER") Then User_Column = 18
        If IsUser("HIDRIA") Then User_Column = 12
        If IsUser("AIRWELL") Then User_Column = 13
        If IsUser("FLAKT") Then User_Column = 5
        If IsUser("FAIR") Then User_Column = 6 : b = " "
        If IsUser("MELREMEX") Then User_Column = 7
        If IsUser("LENNOX") Then User_Column = 8
        If IsUser("VENTERRA") Then User_Column = 9
        If IsUser("MTA") Then User_Column = 10
        If IsUser("KAMPMANN") Then User_Column = 11
        If IsUser("RHOSS") Then User_Column = 14
        If IsUser("HOVAL") Then User_Column = 15
        If IsUser("ARBONIA") Then User_Column = 16
        User_Column = User_Column + 3
        For i = 1 To 25
            PermittedFantypesDLL(i) = PersPermittedDLL(User_Column)
            PermittedFantypes(i) = PersPermitted(User_Column)
        Next
        If ATLAS_PROGRAM_VERSION Then
            For i = 1 To 25
                PermittedFantypes(i) = False
            Next
            PermittedFantypes(15) = True
            PermittedFantypes(16) = True
            PermittedFantypes(17) = True
            PermittedFantypes(18) = True
        End If
        PermittedLingua = PersPermitted(User_Column)
    End Sub
    Public Sub ReadModels()
        For i = 1 To 25
            a = Trim(StringFromField(User_Column)) : FC(i).Model = a + b
            RowPos += 1 : 
        Next
        RowPos = RowPos + 1 : RowPos = RowPos + 1
        Dim j, n, s As Short
        Dim k, p, q As Short : Dim tv1 As Integer()
        For j = 1 To 4
            For s = 1 To 7
                a = Trim(StringFromField(User_Column)) : FC(2).SZ(s).Nam(j) = a
                a = Format(s, "0") : If IsUser("ROCA") Then a = a + "0"
                If IsUser("VENTERRA") Then a = "-0" + a + "-2"
                FC(3).SZ(s).Nam(j) = a
                k = -1 : k = Val(StringFromField(2))
                If Not IsUser("MELREMEX") AndAlso k <> s Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CRT", 30000)
                RowPos += 1 : 
            Next
        Next
        RowPos = RowPos + 1
        'SK 1 e 3 FILE
        For n = 1 To 3
            If n = 1 Then j = 1
            If n = 1 Then s = 0
            If n = 2 Then j = 2
            If n = 2 Then s = 3
            If n = 3 Then j = 4
            If n = 3 Then s = 5
            For k = 0 To 6
                a = Trim(StringFromField(User_Column)) : FC(5).SZ(k).Nam(j) = a
                If s > 0 Then FC(5).SZ(k).Nam(s) = a
                p = -1 : p = Val(StringFromField(2))
                If p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS SK", 30000)
                RowPos += 1 : 
            Next
        Next
        'ECM
        For n = 1 To 2
            If n = 1 Then j = 1
            If n = 1 Then s = 0
            If n = 2 Then j = 2
            If n = 2 Then s = 3
            For k = 1 To 5
                a = Trim(StringFromField(User_Column)) : FC(13).SZ(k).Nam(j) = a
                If s > 0 Then FC(13).SZ(k).Nam(s) = a
                p = -1 : p = Val(StringFromField(2))
                If p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS SK-ECM", 30000)
                RowPos += 1 : 
            Next
        Next
        RowPos = RowPos + 1
        For j = 1 To 6
            For k = 1 To 5
                RowPos += 1 : 
            Next
        Next
        RowPos = RowPos + 1
        For j = 1 To 5
            For k = 1 To 9
                a = Trim(StringFromField(User_Column)) : FC(1).SZ(k).Nam(j) = a
                p = -1 : p = Val(StringFromField(2))
                If Not IsUser("MELREMEX") AndAlso p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CRC", 30000)
                RowPos += 1 : 
            Next
        Next
        For j = 1 To 5
            For k = 1 To 4
                a = Trim(StringFromField(User_Column)) : FC(4).SZ(k).Nam(j) = a : FC(9).SZ(k).Nam(j) = a
                p = -1 : p = Val(StringFromField(2))
                If Not IsUser("MELREMEX") AndAlso p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CRS", 30000)
                RowPos += 1 : 
            Next
        Next
        For j = 1 To 5
            n = NumModel(6)
            For k = 1 To n
                a = Trim(StringFromField(User_Column)) : FC(6).SZ(k).Nam(j) = a : FC(11).SZ(k).Nam(j) = a
                p = -1 : p = Val(StringFromField(2))
                If Not IsUser("MELREMEX") AndAlso p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CCN", 30000)
                RowPos += 1 : 
            Next
        Next
        'ECM
        For j = 1 To 4
            For k = 1 To 7
                a = Trim(StringFromField(User_Column)) : FC(8).SZ(k).Nam(j) = a : a = Format(k, "0")
                If IsUser("ROCA") Then a = a + "0"
                p = -1 : p = Val(StringFromField(2))
                If Not IsUser("MELREMEX") AndAlso p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CRT-ECM", 30000)
                RowPos += 1 : 
            Next
        Next
        For j = 1 To 5
            For k = 1 To 9
                a = Trim(StringFromField(User_Column)) : FC(10).SZ(k).Nam(j) = a
                p = -1 : p = Val(StringFromField(2))
                If p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CRC-ECM", 30000)
                RowPos += 1 : 
            Next
        Next
        RowPos = RowPos + 1
        For j = 1 To 6
            n = NumModel(12)
            For k = 1 To n
                a = Trim(StringFromField(User_Column)) : FC(12).SZ(k).Nam(j) = a
                p = -1 : p = Val(StringFromField(2))
                If p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS MTO", 30000)
                RowPos += 1 : 
            Next
        Next
        j = 1 : n = NumModel(7)
        For k = 1 To n
            a = Trim(StringFromField(User_Column)) : FC(7).SZ(k).Nam(j) = a : FC(14).SZ(k).Nam(j) = a
            p = -1 : p = Val(StringFromField(2))
            If p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CVP", 30000)
            RowPos += 1 : 
        Next
        For j = 1 To 3
            n = NumModel(15)
            For k = 1 To n
                FC(15).SZ(k).Nam(j) = CStr(k) + CStr(j)
            Next
        Next
        For j = 1 To 3
            n = NumModel(16)
            For k = 1 To n
                FC(16).SZ(k).Nam(j) = CStr(k) + CStr(j)
            Next
        Next
        For j = 1 To 3
            n = NumModel(17)
            Dim Rows1() As Integer = New Integer() {0, 2, 4, 6, 9}
            Dim ROWS2() As Integer = New Integer() {0, 2, 3, 4, 0, 0, 0}
            For k = 1 To n
                FC(17).SZ(k).Nam(j) = CStr(Rows1(k)) + CStr(ROWS2(j))
            Next
        Next
        For j = 1 To 3
            n = NumModel(18)
            Dim Rows1() As Integer = New Integer() {0, 2, 4, 6}
            Dim ROWS2() As Integer = New Integer() {0, 2, 3, 4, 0, 0, 0}
            For k = 1 To n
                FC(18).SZ(k).Nam(j) = CStr(Rows1(k)) + CStr(ROWS2(j))
            Next
        Next
        For j = 1 To 1
            n = NumModel(19)
            For k = 1 To n
                a = Trim(StringFromField(User_Column))
                FC(19).SZ(k).Nam(j) = a : FC(20).SZ(k).Nam(j) = a
                p = -1 : p = Val(StringFromField(2))
                If p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CFR_ECM", 30000)
                RowPos += 1 : 
            Next
        Next
        j = 1 : n = NumModel(21)
        For k = 1 To n
            a = Trim(StringFromField(User_Column))
            FC(21).SZ(k).Nam(j) = a : p = -1 : p = Val(StringFromField(2))
            If p <> k Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CRR_ECM", 30000)
            RowPos += 1 : 
        Next
        RowPos = RowPos + 1
        For n = 1 To 2
            If n = 1 Then j = 1
            If n = 1 Then s = 0
            If n = 2 Then j = 2
            If n = 2 Then s = 3
            k = NumModel(22)
            For p = 1 To k
                a = Trim(StringFromField(User_Column))
                FC(22).SZ(p).Nam(j) = a
                If s > 0 Then FC(22).SZ(p).Nam(s) = a
                q = -1 : q = Val(StringFromField(2))
                If q <> p Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS SKJ-ECM", 30000)
                RowPos += 1 : 
            Next
        Next
        For j = 1 To 5
            k = NumModel(23)
            For p = 1 To k
                a = Trim(StringFromField(User_Column))
                FC(23).SZ(p).Nam(j) = a : q = -1 : q = Val(StringFromField(2))
                If Not IsUser("MELREMEX") AndAlso q <> p Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS CRSL", 30000)
                RowPos += 1 : 
            Next
        Next
        RowPos = RowPos + 1
        For j = 1 To 5
            k = NumModel(24)
            For p = 1 To k
                a = Trim(StringFromField(User_Column))
                FC(24).SZ(p).Nam(j) = a : q = -1 : q = Val(StringFromField(2))
                RowPos += 1 : 
            Next
        Next
        tv1 = New Integer() {0, 1, 2, 3, 4, 5, 6}
        For n = 1 To 6
            j = tv1(n)
            k = NumModel(25)
            For p = 1 To k
                a = Trim(StringFromField(User_Column))
                FC(25).SZ(p).Nam(j) = a : q = -1 : q = Val(StringFromField(2))
                If q <> p Then FANCOIL_SELECTION_ERROR_CODE = 51 : DoMsgBox("ERR.COILS MTL_ECM", 30000)
                RowPos += 1 : 
            Next
        Next
    End Sub
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        Return XLS_tb(RowPos)(FieldIndex)

    End Function
    Private Function PersPermitted(ByRef k As Short) As Boolean
        Dim v As String : PersPermitted = False
        v = UCase(Trim(StringFromField(k))) : If v.Contains("Y") Then PersPermitted = True
        RowPos += 1 : 
    End Function
    Private Function PersPermittedDLL(ByRef k As Short) As Boolean
        Dim v As String
        v = UCase(Trim(StringFromField(k))) : If v.Contains("D") Then PersPermittedDLL = True Else PersPermittedDLL = False
    End Function
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        Return Val(XLS_tb(RowPos)(FieldIndex))

    End Function
End Module
