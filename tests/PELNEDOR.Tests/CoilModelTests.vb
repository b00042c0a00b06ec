Imports PELNEDOR

''' <summary>
''' The coil model as the selection joins it: the program data loaded by the program's start, then
''' COIL_PERFORMANCE_CALC takes the coil and air flow of the workbook's CRR size 1 (FanType 3) and
''' runs COIL_CALC. Design data are the program defaults: cooling air 27 C / 19 C wet bulb, water
''' 7 -> 12 C; heating air 20 C, water 50 -> 40 C. Glycol index 5 is 30 % ethylene glycol.
''' P and PSE are kcal/h, QW l/h, dpw m H2O.
''' </summary>
Public Class CoilModelTests
    Implements IDisposable

    ' A new project starts from the last project's input: the input the program had is put back after each test.
    Private ReadOnly Kept As PUBLIC_DEFS.InpDatEachUnit

    Public Sub New()
        If PUBLIC_DEFS.batter(3, 1, 1).Rows = 0 Then ProgramRun.Run()   ' start the program once
        Kept = PUBLIC_DEFS.inp(1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        PUBLIC_DEFS.inp(1) = Kept
    End Sub

    ' Rates speed 1 (420 m3/h) or another; flow > 0 fixes the water flow (l/h), drop > 0 the water
    ' pressure drop (m H2O), else the leaving water temperature.
    Private Shared Sub Rate(fun As Short, glycolIdx As Short, Optional speed As Short = 1, Optional flow As Single = 0, Optional drop As Single = 0)
        PUBLIC_DEFS.ActualPos = 1
        Utils.Set_Default_Input()
        PUBLIC_DEFS.inp(1).FanType = 3
        PUBLIC_DEFS.inp(1).NumOfCoils = 1
        PUBLIC_DEFS.inp(1).GlycolConcIdx = glycolIdx
        Speed_Functions.Def_Params_Of_Speed_Input()
        Speed_Functions.Selected_Speed_Range = Speed_Functions.InpPosSpeed_3Standard
        PUBLIC_DEFS.Fun = fun : PUBLIC_DEFS.mdIdx = 1 : PUBLIC_DEFS.CoilType = 1 : Speed_Functions.ActualSpeed = speed
        If fun = PUBLIC_DEFS.FUN_COOLING Then
            Utils.SetRaffVar()
            PUBLIC_DEFS.inp(1).UR1 = CALC_0.RelUmFromWB(PUBLIC_DEFS.TS, PUBLIC_DEFS.inp(1).TH)
        Else
            Utils.SetRiscVar()
        End If
        If flow > 0 Then PUBLIC_DEFS.QW = flow
        PUBLIC_DEFS.IDPW = drop
        PUBLIC_DEFS.AutoWaterFlow = False : PUBLIC_DEFS.IsWaterDrop = (drop > 0) : PUBLIC_DEFS.IsWaterTemp = (flow = 0 And drop = 0)
        CALC_0.COIL_PERFORMANCE_CALC()
    End Sub

    <Theory>
    <InlineData(2S, 0S, 1.0)>
    <InlineData(1S, 0S, 1.0)>
    <InlineData(2S, 5S, 0.9)>
    <InlineData(1S, 5S, 0.9)>
    Public Sub Air_side_and_water_side_heat_agree(fun As Short, glycolIdx As Short, rhoCp As Double)
        Rate(fun, glycolIdx)
        Dim sensible As Double = If(fun = PUBLIC_DEFS.FUN_COOLING, PUBLIC_DEFS.PSE, PUBLIC_DEFS.P)
        Dim airSide As Double = PUBLIC_DEFS.AirFlow * 352.8 / (273 + PUBLIC_DEFS.TS) * 0.24 * Math.Abs(PUBLIC_DEFS.TS - PUBLIC_DEFS.LeavingAirTemp)
        Dim waterSide As Double = PUBLIC_DEFS.QW * rhoCp * Math.Abs(PUBLIC_DEFS.TE - PUBLIC_DEFS.TU)
        Assert.InRange(PUBLIC_DEFS.P, 1500, 3000)                       ' about 2 to 3 kW
        Assert.InRange(sensible / airSide, 0.97, 1.03)
        Assert.InRange(PUBLIC_DEFS.P / waterSide, 0.95, 1.05)
        Assert.InRange(PUBLIC_DEFS.LeavingAirTemp, Math.Min(PUBLIC_DEFS.TS, PUBLIC_DEFS.TE), Math.Max(PUBLIC_DEFS.TS, PUBLIC_DEFS.TE))
        Assert.InRange(PUBLIC_DEFS.dpw, 0.2, 5)                         ' 2 to 50 kPa
        If fun = PUBLIC_DEFS.FUN_COOLING Then Assert.InRange(PUBLIC_DEFS.PSE / PUBLIC_DEFS.P, 0.6, 0.9)
    End Sub

    <Theory>
    <InlineData(2S, 0S)>
    <InlineData(1S, 0S)>
    <InlineData(2S, 5S)>
    <InlineData(1S, 5S)>
    Public Sub More_air_flow_gives_more_capacity(fun As Short, glycolIdx As Short)
        Rate(fun, glycolIdx, speed:=3)
        Dim low As Single = PUBLIC_DEFS.P
        Rate(fun, glycolIdx, speed:=1)
        Assert.True(PUBLIC_DEFS.P > low * 1.1, PUBLIC_DEFS.P & " after " & low)
    End Sub

    <Theory>
    <InlineData(2S, 0S)>
    <InlineData(1S, 0S)>
    <InlineData(2S, 5S)>
    <InlineData(1S, 5S)>
    Public Sub More_water_flow_gives_more_capacity(fun As Short, glycolIdx As Short)
        Rate(fun, glycolIdx, flow:=300)
        Dim low As Single = PUBLIC_DEFS.P
        Rate(fun, glycolIdx, flow:=450)
        Assert.True(PUBLIC_DEFS.P > low * 1.03, PUBLIC_DEFS.P & " after " & low)
    End Sub

    <Fact>
    Public Sub A_given_water_pressure_drop_is_met_by_the_flow_reported()
        Rate(PUBLIC_DEFS.FUN_COOLING, 0, drop:=1.5)
        Dim flow As Single = PUBLIC_DEFS.QW, capacity As Single = PUBLIC_DEFS.P, drop As Single = PUBLIC_DEFS.dpw
        Rate(PUBLIC_DEFS.FUN_COOLING, 0, flow:=flow)
        Assert.Equal(capacity, PUBLIC_DEFS.P, 1)
        Assert.Equal(drop, PUBLIC_DEFS.dpw, 4)
    End Sub

    <Fact>
    Public Sub A_part_row_adds_capacity_by_its_filled_share()
        Dim rows As Single = PUBLIC_DEFS.batter(3, 1, 1).Rows, rated As New List(Of Single)
        Try
            For Each part In {2.25F, 2.5F, 2.75F}
                PUBLIC_DEFS.batter(3, 1, 1).Rows = part
                Rate(PUBLIC_DEFS.FUN_COOLING, 0)
                rated.Add(PUBLIC_DEFS.P)
            Next
        Finally
            PUBLIC_DEFS.batter(3, 1, 1).Rows = rows
        End Try
        Assert.True(rated(0) < rated(1) AndAlso rated(1) < rated(2), String.Join(" < ", rated))
    End Sub
End Class
