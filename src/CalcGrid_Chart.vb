Imports System.Windows.Forms.DataVisualization.Charting
Imports PdfFileWriter
Imports System.Math
Imports System.IO

Public Class CalcGrid_Chart

#Region "declarations"

#Region "PDF"

    Dim PDF_Document As PdfDocument
    Dim BookmarkRoot As PdfBookmark
    Dim PDF_PageHeight As Double = 8.27
    Dim PDF_PageWidth As Double = 11.69

#End Region

#End Region

#Region "Grid to chart"
    Dim CH_GRAPH As DataVisualization.Charting.ChartGraphics
    Dim FirstLevelBookmark As PdfFileWriter.PdfBookmark
    Dim FirstLevelYPos As Double
    Dim PDF_ArialBold As PdfFileWriter.PdfFont
    Dim PDF_ArialBoldItalic As PdfFileWriter.PdfFont
    Dim Pdf_Font_Size As Single = 12
    Dim Contents As PdfFileWriter.PdfContents
    Dim Page As PdfFileWriter.PdfPage
    Dim PDF_SCALE As Double
    Dim PDF_PageHeight_cm As Double
    Dim PDF_PageWidth_cm As Double
    Dim PDF_margin_cm_min As Single
    Dim PDF_margin_x_cm As Single
    Dim PDF_margin_y_cm As Single
    Dim PDF_FileName As String
    Dim Chart_Area_Bounds_Perc As RectangleF
    Dim Chart_Area_Bounds_Pix As RectangleF
    Dim Plot_Bounds_in_Chart_Area_Perc As RectangleF
    Dim Plot_Bounds_Pix As RectangleF
    Dim AxisX_min_pix As Single
    Dim AxisX_max_pix As Single
    Dim AxisY_min_pix As Single
    Dim AxisY_max_pix As Single

    Dim Data_Points_pix(20)() As System.Drawing.PointF
    Dim grid_x_pix() As Single
    Dim gridx_count As Int32
    Dim grid_y_pix() As Single
    Dim gridy_count As Int32
    Dim grid2_x_pix() As Single
    Dim grid2x_count As Int32
    Dim grid2_y_pix() As Single
    Dim grid2y_count As Int32
    Dim lbl_x_pix() As Single
    Dim lbl_x_count As Int32
    Dim intv_lblx As Single
    Dim lbl_y_pix() As Single
    Dim lbl_y_count As Int32
    Dim intv_lbly As Single

    Dim PlotPosition As ElementPosition


#End Region


    Dim loaded As Boolean = False
    Dim CHRT As DataVisualization.Charting.Chart
    Dim coil_Types As New List(Of Short)(0)
    Dim coil_mdIdx As New List(Of Short)(0)
    Dim coil_Type_of_curve(30) As Int32
    Dim coil_mdIdx_of_curve(30) As Int32
    Dim Legend(30) As String
    Dim Legend_Above(30) As Boolean
    Dim Legend_Start(30) As Int32
    Dim Prec_Pos0 As Int32
    Dim Prec_Pos1 As Int32
    Dim e_chrt As DataVisualization.Charting.Chart
    Dim Series_Idx As Int32
    Dim CHART_NAME(10) As String
    Dim CHART_INDEX As Int32

    Private Sub _Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        KeyPreview = True
        SetFormIcon(Me)
        TabControl1.DrawMode = TabDrawMode.OwnerDrawFixed
        Select Case inp(ActualPos).QualiFun
            Case PUBLIC_DEFS.QualiFun.Raff
                TabControl1.TabPages.Remove(Page_Heating_W)
            Case PUBLIC_DEFS.QualiFun.Risc
                TabControl1.TabPages.Remove(Page_Cooling_W)
                TabControl1.TabPages.Remove(Page_Sensible_W)
        End Select
        If IsUser("MELREMEX") = False Then
            TabControl1.TabPages.Remove(Page_Noise_Rating)
        End If
    End Sub
    Private Sub FILL_CHART()
        SetChartParameters()
        Dim X1 As Single
        Dim Y1 As Single
        Try
            COILS_AriDataTyp_2012.ARI.ErMesg = ""
            CHRT.Annotations.Clear()
            CHRT.ChartAreas(0).AxisX.Title = "Volt"
            Dim i As Int32
            Dim Data_Index As Int32
            Dim coil_Type As Int32
            For i = ymin To ymax
                Data_Index = values_from_calc(i).md
                coil_Type = CoilTypeTab1(i)
                If coil_Types.Contains(coil_Type) = False Then
                    coil_Types.Add(coil_Type)
                End If
                If coil_mdIdx.Contains(Data_Index) = False Then
                    coil_mdIdx.Add(Data_Index)
                End If
            Next
            Dim Data_Points(30)() As PointF
            Dim Serie_Num As Int32 = -1
            Dim Serie As String = "-*."
            Dim SerName As String
            Dim xmin, xmax, ymin1, ymax1 As Short
            Select Case inp(ActualPos).QualiFun
                Case PUBLIC_DEFS.QualiFun.Raff, PUBLIC_DEFS.QualiFun.Risc
                    xmin = ymin : xmax = ymax : ymin1 = ymin : ymax1 = ymax
                Case PUBLIC_DEFS.QualiFun.RaffRisc, PUBLIC_DEFS.QualiFun.RaffRisc_dm3h
                    xmin = ymin : xmax = ymax : ymin1 = y2min : ymax1 = y2max
                Case Else
                    ymin1 = ymin : ymax1 = ymax : xmin = y2min : xmax = y2max
            End Select
            Dim ymin2, ymax2 As Short
            ymin2 = xmin : ymax2 = xmax
            If CHRT Is CHRT_Cooling_W Or CHRT Is CHRT_Sensible_W Then
            ElseIf CHRT Is CHRT_Heating_W Then
                ymin2 = ymin1 : ymax2 = ymax1
            ElseIf CHRT Is CHRT_Motor_W Or CHRT Is CHRT_Lp_dBa Or CHRT Is CHRT_Noise_Rating Then
            ElseIf CHRT Is CHRT_Air_M3h Then
            End If
            Dim PointMinY As Single = 10000000000.0
            For i = ymin2 To ymax2
                SerName = values_from_calc(i).ActualModelName
                ' creates new curve if the model name changes.
                If SerName <> Serie Then
                    Serie_Num += 1
                    Data_Index = 0
                    Serie = SerName
                    ' IF THERE ISN'T ENOUGH SERIES, ADD NEW ONE.
                    If Serie_Num >= CHRT.Series.Count Then
                        Add_Series()
                    End If
                    CHRT.Series(Serie_Num).LegendText = SerName
                    coil_Type_of_curve(Serie_Num) = CoilTypeTab1(i)
                    coil_mdIdx_of_curve(Serie_Num) = values_from_calc(i).md
                End If
                X1 = DecP(values_from_calc(i).SPEED_NAME)
                If CHRT Is CHRT_Cooling_W Then
                    Y1 = values_from_calc(i).Power / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (total)"
                ElseIf CHRT Is CHRT_Sensible_W Then
                    Y1 = values_from_calc(i).PSE / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (sensible)"
                ElseIf CHRT Is CHRT_Heating_W Then
                    Y1 = values_from_calc(i).Power / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (heating)"
                ElseIf CHRT Is CHRT_Motor_W Then
                    Y1 = values_from_calc(i).MotorW
                    CHRT.ChartAreas(0).AxisY.Title = "Motor Watt"
                ElseIf CHRT Is CHRT_Lp_dBa Then
                    Y1 = values_from_calc(i).DBAp
                    CHRT.ChartAreas(0).AxisY.Title = "Lp dB(A)"
                ElseIf CHRT Is CHRT_Noise_Rating Then
                    Y1 = values_from_calc(i).NoiseR
                    CHRT.ChartAreas(0).AxisY.Title = "NR"
                ElseIf CHRT Is CHRT_Air_M3h Then
                    Y1 = values_from_calc(i).AirFlowM3h
                    CHRT.ChartAreas(0).AxisY.Title = "Air m3/h"
                End If
                Data_Index += 1
                ReDim Preserve Data_Points(Serie_Num)(Data_Index - 1)
                Data_Points(Serie_Num)(Data_Index - 1).X = X1
                Data_Points(Serie_Num)(Data_Index - 1).Y = Y1
                ' keep the lowest value for the chart area minimum
                If Y1 < PointMinY Then
                    PointMinY = Y1
                End If
            Next
            If CHRT Is CHRT_Lp_dBa Then
                With CHRT.ChartAreas(0).AxisY
                    PointMinY = Int(PointMinY / 10) * 10
                    .Minimum = PointMinY
                End With
            End If
            For i = 0 To CHRT.Series.Count - 1
                Dim GP As New Drawing2D.GraphicsPath
                GP.AddCurve(Data_Points(i))
                Dim MY_MATRIX As New Drawing2D.Matrix
                MY_MATRIX.Translate(0, 0)
                GP.Flatten(MY_MATRIX, 0.05)
                For ic As Short = 0 To GP.PathPoints.Length - 1
                    CHRT.Series(i).Points.AddXY(GP.PathPoints(ic).X, GP.PathPoints(ic).Y)
                Next
            Next

            For i = 0 To CHRT.Series.Count - 1
                Select Case coil_Types.IndexOf(coil_Type_of_curve(i))
                    Case 0 : CHRT.Series(i).Color = Color.FromArgb(255, 0, 0, 255)
                    Case 2 : CHRT.Series(i).Color = Color.FromArgb(255, 255, 0, 0)
                    Case 1 : CHRT.Series(i).Color = Color.FromArgb(255, 0, 0, 0)
                End Select
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    Private Sub SetChartParameters()
        Try
            CLEAR_CHART()
            Set_CHART_AREAS()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Sub CLEAR_CHART()
        Try
            Dim I As Int32
            For I = 0 To CHRT.Series.Count - 1
                CHRT.Series(I).Points.Clear()
            Next
            CHRT.Series.Clear()
            CHRT.Annotations.Clear()
            CHRT.Titles.Clear()
            CHRT.Legends.Clear()
            CHRT.ChartAreas.Clear()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub Set_CHART_AREAS()
        ' imposto le caratteristiche generali delle Chart Areas (<= pagine)
        Try
            CHRT.Visible = True
            If CHRT.ChartAreas.Count = 0 Then CHRT.ChartAreas.Add("default")
            With CHRT.ChartAreas(0)         ' Settings of the first chart area
                .Position.Auto = False      ' Chart areas in this case are not auto positioned.
                .Position.X = 0.0
                .Position.Y = 0.0           ' These next lines specify the percentage positions and size for the chart area.
                .Position.Height = 100.0    ' Here we set that chart area takes the whole chart.
                .Position.Width = 100.0     ' These next lines specify the percentage positions and size for inner plot position in the chart area.
                PlotPosition = .InnerPlotPosition
                PlotPosition.Auto = False
                PlotPosition.X = 10.0       ' Here we set placement of the plotting area inside chart area.
                PlotPosition.Y = 5.0
                PlotPosition.Width = 95.0 - PlotPosition.X
                PlotPosition.Height = 84.0
            End With
            CHRT.AntiAliasing = AntiAliasingStyles.All
            CHRT.TextAntiAliasingQuality = TextAntiAliasingQuality.High
            CHRT.BackColor = Color.White
            CHRT.BorderColor = Color.Black
            CHRT.BorderDashStyle = ChartDashStyle.Solid
            CHRT.BorderWidth = 1

            With CHRT.ChartAreas(0).AxisX
                .Title = "% of heat exchanged"
            End With
            With CHRT.ChartAreas(0).AxisX
                .TitleFont = Font
            End With
            With CHRT.ChartAreas(0).AxisY
                .TitleFont = Font
            End With
            With CHRT.ChartAreas(0).AxisX
                .TitleAlignment = StringAlignment.Center
            End With
            With CHRT.ChartAreas(0).AxisY
                .TitleAlignment = StringAlignment.Center
            End With

            With CHRT.ChartAreas(0).AxisX
                .LabelStyle.Enabled = 1
            End With
            With CHRT.ChartAreas(0).AxisY
                .LabelStyle.Enabled = 1
            End With
            With CHRT.ChartAreas(0).AxisX
                .LabelStyle.Font = Font
            End With
            With CHRT.ChartAreas(0).AxisY
                .LabelStyle.Font = Font
            End With
            With CHRT.ChartAreas(0).AxisX
                .LabelStyle.Format = "0"
            End With
            With CHRT.ChartAreas(0).AxisY
                .LabelStyle.Format = "0"
            End With
            With CHRT.ChartAreas(0).AxisX
                .MajorTickMark.Enabled = True
            End With
            With CHRT.ChartAreas(0).AxisY
                .MajorTickMark.Enabled = True
            End With
            With CHRT.ChartAreas(0).AxisX
                .MinorGrid.Enabled = True
            End With
            With CHRT.ChartAreas(0).AxisY
                .MinorGrid.Enabled = True
            End With
            With CHRT.ChartAreas(0).AxisX
                .MajorGrid.LineColor = Color.Gray
                .MinorGrid.LineColor = Color.Gray
            End With
            With CHRT.ChartAreas(0).AxisY
                .MajorGrid.LineColor = Color.Gray
                .MinorGrid.LineColor = Color.Gray
            End With
            With CHRT.ChartAreas(0).AxisX
                .MajorTickMark.LineDashStyle = ChartDashStyle.Solid
            End With
            With CHRT.ChartAreas(0).AxisY
                .MajorTickMark.LineDashStyle = ChartDashStyle.Solid
            End With
            With CHRT.ChartAreas(0).AxisX
                .MinorTickMark.LineDashStyle = ChartDashStyle.Solid
            End With
            With CHRT.ChartAreas(0).AxisY
                .MinorTickMark.LineDashStyle = ChartDashStyle.Solid
            End With
            With CHRT.ChartAreas(0).AxisX
                .MajorGrid.LineWidth = 1
            End With
            With CHRT.ChartAreas(0).AxisY
                .MajorGrid.LineWidth = 1
            End With
            With CHRT.ChartAreas(0).AxisX
                .MinorGrid.LineWidth = 1
            End With
            With CHRT.ChartAreas(0).AxisY
                .MinorGrid.LineWidth = 1
            End With
            With CHRT.ChartAreas(0).AxisX
                .MajorGrid.LineDashStyle = ChartDashStyle.Solid
            End With
            With CHRT.ChartAreas(0).AxisY
                .MajorGrid.LineDashStyle = ChartDashStyle.Solid
            End With
            With CHRT.ChartAreas(0).AxisX
                .MinorGrid.LineDashStyle = ChartDashStyle.Solid
            End With
            With CHRT.ChartAreas(0).AxisY
                .MinorGrid.LineDashStyle = ChartDashStyle.Solid
            End With
            With CHRT.ChartAreas(0).AxisX
                .IsMarginVisible = False
            End With
            With CHRT.ChartAreas(0).AxisX
                .LabelStyle.IntervalType = DateTimeIntervalType.Number
                .Maximum = 10.0
                .Minimum = 1.0
                .Interval = 1.0
                .LabelStyle.Interval = 1
            End With

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub Add_Series()
        Dim NewSerIndex As Int32
        NewSerIndex = CHRT.Series.Count
        With CHRT.Series.Add("CURVE" & NewSerIndex)
            .ChartType = SeriesChartType.Line
            .Tag = NewSerIndex
            .BorderDashStyle = ChartDashStyle.Solid
            .BorderWidth = 2
            .IsVisibleInLegend = False
            .Color = Drawing.Color.FromArgb(150, 0, 0, 255)
        End With
    End Sub
    Private Sub Chart1_PostPaint(ByVal sender As Object, ByVal e As DataVisualization.Charting.ChartPaintEventArgs) Handles CHRT_Cooling_W.PostPaint, CHRT_Sensible_W.PostPaint, CHRT_Air_M3h.PostPaint, CHRT_Motor_W.PostPaint, CHRT_Noise_Rating.PostPaint, CHRT_Lp_dBa.PostPaint, CHRT_Heating_W.PostPaint
        Try
            e_chrt = e.Chart
            CH_GRAPH = e.ChartGraphics
            If TypeOf e.ChartElement Is DataVisualization.Charting.Chart Then
                Dim ChartArea_name As String = e_chrt.ChartAreas(0).Name
                Dim xAxis As DataVisualization.Charting.Axis = e_chrt.ChartAreas(0).AxisX
                Dim yAxis As DataVisualization.Charting.Axis = e_chrt.ChartAreas(0).AxisY
                AxisX_min_pix = xAxis.ValueToPixelPosition(xAxis.Minimum)
                AxisX_max_pix = xAxis.ValueToPixelPosition(xAxis.Maximum)
                AxisY_min_pix = yAxis.ValueToPixelPosition(yAxis.Minimum)
                AxisY_max_pix = yAxis.ValueToPixelPosition(yAxis.Maximum)

                Chart_Area_Bounds_Perc = e_chrt.ChartAreas(0).Position.ToRectangleF()
                Chart_Area_Bounds_Pix = CH_GRAPH.GetAbsoluteRectangle(Chart_Area_Bounds_Perc)
                Plot_Bounds_in_Chart_Area_Perc = e_chrt.ChartAreas(0).InnerPlotPosition.ToRectangleF()
                With Plot_Bounds_Pix
                    .Width = Chart_Area_Bounds_Pix.Width * Plot_Bounds_in_Chart_Area_Perc.Width / 100
                    .Height = Chart_Area_Bounds_Pix.Height * Plot_Bounds_in_Chart_Area_Perc.Height / 100
                    .X = Chart_Area_Bounds_Pix.Width * Plot_Bounds_in_Chart_Area_Perc.X / 100
                    .Y = Chart_Area_Bounds_Pix.Height * Plot_Bounds_in_Chart_Area_Perc.Y / 100
                End With
                Dim Axis_x As DataVisualization.Charting.Axis = e_chrt.ChartAreas(0).AxisX
                Dim Axis_y As DataVisualization.Charting.Axis = e_chrt.ChartAreas(0).AxisY
                Dim dummy_bool As Boolean
                intv_lblx = Axis_x.LabelStyle.Interval
                intv_lbly = Axis_y.LabelStyle.Interval

                Dim lblx_ang As Single = Axis_x.LabelStyle.Angle
                Dim lbly_ang As Single = Axis_y.LabelStyle.Angle
                Dim lblx_Font As System.Drawing.Font = Axis_x.LabelStyle.Font
                Dim lbly_Font As System.Drawing.Font = Axis_y.LabelStyle.Font

                lbl_x_count = Abs((Axis_x.Minimum - Axis_x.Maximum) / intv_lblx) + 1
                ReDim lbl_x_pix(lbl_x_count - 1)
                Dim lblx_pos As New System.Drawing.PointF
                For i As Int16 = 0 To lbl_x_count - 1
                    lblx_pos.X = CH_GRAPH.GetPositionFromAxis(ChartArea_name, AxisName.X, Axis_x.Minimum + i * intv_lblx)
                    lblx_pos.Y = 0
                    lbl_x_pix(i) = CH_GRAPH.GetAbsolutePoint(lblx_pos).X
                Next
                dummy_bool = Double.IsNaN(Axis_y.Minimum) Or Double.IsNaN(Axis_y.Maximum)
                If (dummy_bool = False) Then
                    lbl_y_count = Int(Abs((Axis_y.Minimum - Axis_y.Maximum) / intv_lbly) + 1)
                    ReDim lbl_y_pix(lbl_y_count - 1)
                    Dim lblx_pos2 As New PointF
                    For i As Int16 = 0 To lbl_y_count - 1
                        lblx_pos2.X = 0
                        lblx_pos2.Y = CH_GRAPH.GetPositionFromAxis(ChartArea_name, AxisName.Y, Axis_y.Minimum + i * intv_lbly)
                        lbl_y_pix(i) = CH_GRAPH.GetAbsolutePoint(lblx_pos2).Y
                    Next
                End If
                With Axis_x.MajorGrid
                    Dim Gridx_intv As Single = .Interval
                    With Axis_y.MajorGrid
                        Dim Gridy_intv As Single = .Interval
                        If Gridx_intv.ToString = Single.NaN.ToString Then Gridx_intv = intv_lblx
                        gridx_count = Abs((Axis_x.Minimum - Axis_x.Maximum) / Gridx_intv) + 1
                        ReDim grid_x_pix(gridx_count - 1)
                        Dim gridx_pos As New PointF
                        For i As Int16 = 0 To gridx_count - 1
                            gridx_pos.X = CH_GRAPH.GetPositionFromAxis(ChartArea_name, AxisName.X, Axis_x.Minimum + i * Gridx_intv)
                            gridx_pos.Y = 0
                            grid_x_pix(i) = CH_GRAPH.GetAbsolutePoint(gridx_pos).X
                        Next
                        If Double.IsNaN(Axis_y.Minimum) Or Double.IsNaN(Axis_y.Maximum) Then Exit Sub
                        gridy_count = Int(Abs((Axis_y.Minimum - Axis_y.Maximum) / Gridy_intv) + 1)
                        ReDim grid_y_pix(gridy_count - 1)
                        Dim gridy_pos As New PointF
                        For i As Int16 = 0 To gridy_count - 1
                            gridy_pos.X = 0
                            gridy_pos.Y = CH_GRAPH.GetPositionFromAxis(ChartArea_name, AxisName.Y, Axis_y.Minimum + i * Gridy_intv)
                            grid_y_pix(i) = CH_GRAPH.GetAbsolutePoint(gridy_pos).Y
                        Next

                        With Axis_x.MinorGrid
                            Dim Gridx_intv2 As Single = Gridx_intv / 5
                            Dim Gridy_intv2 As Single = Gridy_intv / 5
                            grid2x_count = Int(Abs((Axis_x.Minimum - Axis_x.Maximum) / Gridx_intv2) + 0.01)
                            ReDim grid2_x_pix(grid2x_count - 1)
                            Dim grid2x_pos As New System.Drawing.PointF
                            For i As Int16 = 0 To grid2x_count - 1
                                grid2x_pos.X = CH_GRAPH.GetPositionFromAxis(ChartArea_name, AxisName.X, Axis_x.Minimum + i * Gridx_intv2)
                                grid2x_pos.Y = 0
                                grid2_x_pix(i) = CH_GRAPH.GetAbsolutePoint(grid2x_pos).X
                            Next
                            grid2y_count = Int(Abs((Axis_y.Minimum - Axis_y.Maximum) / Gridy_intv2))
                            ReDim grid2_y_pix(grid2y_count - 1)
                            Dim grid2y_pos As New System.Drawing.PointF
                            For i As Int16 = 0 To grid2y_count - 1
                                grid2y_pos.X = 0
                                grid2y_pos.Y = CH_GRAPH.GetPositionFromAxis(ChartArea_name, AxisName.Y, Axis_y.Minimum + i * Gridy_intv2)
                                grid2_y_pix(i) = CH_GRAPH.GetAbsolutePoint(grid2y_pos).Y
                            Next
                        End With
                    End With
                End With
            End If
            If TypeOf e.ChartElement Is DataVisualization.Charting.Series Then
                Dim serie As DataVisualization.Charting.Series = CType(e.ChartElement, DataVisualization.Charting.Series)
                For i As Int32 = 0 To e_chrt.Series.Count - 1 'appunto che va disegnato
                    If e.ChartElement Is e_chrt.Series(i) Then
                        Series_Idx = i
                        Exit For
                    End If
                Next
                Dim ser As DataVisualization.Charting.Series = e_chrt.Series(Series_Idx)
                Dim N_points As Int32 = ser.Points.Count
                ReDim Data_Points_pix(Series_Idx)(N_points - 1)

                Dim current_point As New System.Drawing.PointF
                Dim DDD As DataPoint
                Dim Name_Chart As String = e_chrt.ChartAreas(0).Name
                For i As Int16 = 0 To N_points - 1
                    DDD = ser.Points(i)
                    current_point.X = CH_GRAPH.GetPositionFromAxis(Name_Chart, AxisName.X, DDD.XValue)
                    current_point.Y = CH_GRAPH.GetPositionFromAxis(Name_Chart, AxisName.Y, DDD.YValues(0))
                    Data_Points_pix(Series_Idx)(i) = CH_GRAPH.GetAbsolutePoint(current_point)
                Next
                Dim PosY1 As Int32 = 0
                Dim PosY2 As Int32 = 0
                Dim PosX_1, PosX_2, PosX_3 As Single
                If Series_Idx = 0 Then
                    Prec_Pos0 = -11 : Prec_Pos1 = -11
                End If
                Dim mdIDX As Int32
                mdIDX = coil_mdIdx.IndexOf(coil_mdIdx_of_curve(Series_Idx))
                Dim [ctype] As Int32
                [ctype] = coil_Types.IndexOf(coil_Type_of_curve(Series_Idx))
                Dim xmax4 As Single = Data_Points_pix(Series_Idx)(serie.Points.Count - 1).X
                Dim xmin4 As Single = Data_Points_pix(Series_Idx)(0).X
                Dim x13 As Single = xmax4 + (xmin4 - xmax4) / 2
                Dim xmax2 As Single = xmax4
                Dim x34 As Single = xmax4 + (xmin4 - xmax4) * 3 / 4
                Dim PosX_1_i, PosX_2_i, PosX_3_i As Int32
                PosX_1_i = Nearest_X(x13)
                PosX_2_i = Nearest_X(xmax2)
                PosX_3_i = Nearest_X(x34)
                If coil_Types.Count = 1 Then
                    If Prec_Pos0 = PosY1 Then
                        PosX_1 = PosX_2_i : PosY1 = 1
                    Else
                        PosX_1 = PosX_1_i : PosY1 = 0
                    End If
                    Prec_Pos0 = PosY1
                    Legend_Start(Series_Idx) = PosX_1
                    If mdIDX = 0 Then
                        Legend_Above(Series_Idx) = False
                    Else
                        Legend_Above(Series_Idx) = True
                    End If
                ElseIf coil_Types.Count = 2 Then
                    If (e_chrt Is CHRT_Cooling_W) Or (e_chrt Is CHRT_Heating_W) Or (e_chrt Is CHRT_Air_M3h) Or (e_chrt Is CHRT_Sensible_W) Then
                        If [ctype] = 0 Then Legend_Start(Series_Idx) = PosX_1_i
                        If [ctype] = 1 Then Legend_Start(Series_Idx) = PosX_2_i
                        If e_chrt Is CHRT_Air_M3h Then
                            If [ctype] = 0 Then Legend_Above(Series_Idx) = True
                            If [ctype] = 1 Then Legend_Above(Series_Idx) = False
                        Else
                            If [ctype] = 0 Then Legend_Above(Series_Idx) = False
                            If [ctype] = 1 Then Legend_Above(Series_Idx) = True
                        End If
                    Else
                        If Series_Idx <= 1 Then Legend_Above(Series_Idx) = False Else Legend_Above(Series_Idx) = True
                        Dim xmax1 As Single = xmax4
                        Dim xmax1_4 As Single = xmax4 + (xmin4 - xmax4) / 4

                        Dim x12 As Single = xmax4 + (xmin4 - xmax4) / 2

                        Dim x123_4 As Single = xmax4 + (xmin4 - xmax4) * 3 / 4
                        Dim PosX_1_i1, PosX_2_i1, PosX_3_i1, PosX_4_i1 As Int32
                        PosX_1_i1 = Nearest_X(xmax1)
                        PosX_2_i1 = Nearest_X(xmax1_4)
                        PosX_3_i1 = Nearest_X(x12)
                        PosX_4_i1 = Nearest_X(x123_4)
                        If [ctype] = 1 Then
                            If Prec_Pos1 = PosY2 Then
                                PosX_3 = PosX_3_i1 : PosY2 = 1
                            Else
                                PosX_3 = PosX_4_i1 : PosY2 = 0
                            End If
                            Prec_Pos1 = PosY2
                            Legend_Start(Series_Idx) = PosX_3
                        Else
                            If Prec_Pos0 = PosY1 Then
                                PosX_1 = PosX_2_i1 : PosY1 = 1
                            Else
                                PosX_1 = PosX_1_i1 : PosY1 = 0
                            End If
                            Prec_Pos0 = PosY1
                            Legend_Start(Series_Idx) = PosX_1
                        End If
                    End If
                ElseIf coil_Types.Count = 3 Then
                    If (e_chrt Is CHRT_Cooling_W) Or (e_chrt Is CHRT_Heating_W) Or (e_chrt Is CHRT_Air_M3h) Or (e_chrt Is CHRT_Sensible_W) Then
                        If [ctype] = 0 Then Legend_Above(Series_Idx) = True : Legend_Start(Series_Idx) = PosX_1_i
                        If [ctype] = 1 Then Legend_Above(Series_Idx) = False : Legend_Start(Series_Idx) = PosX_2_i
                        If (e_chrt Is CHRT_Cooling_W) Or (e_chrt Is CHRT_Sensible_W) Then
                            If [ctype] = 2 Then Legend_Above(Series_Idx) = True : Legend_Start(Series_Idx) = PosX_3_i
                        Else
                            If [ctype] = 2 Then Legend_Above(Series_Idx) = False : Legend_Start(Series_Idx) = PosX_3_i
                        End If
                    Else
                        If mdIDX = 0 Then
                            Legend_Above(Series_Idx) = False
                        Else
                            Legend_Above(Series_Idx) = True
                        End If
                        Dim xmax1 As Single = xmax4
                        Dim xmax1_4 As Single = xmax4 + (xmin4 - xmax4) / 4
                        Dim x12 As Single = xmax4 + (xmin4 - xmax4) / 2
                        Dim x123_4 As Single = xmax4 + (xmin4 - xmax4) * 3 / 4
                        Dim PosX_1_i1, PosX_2_i1, PosX_3_i1, PosX_4_i1 As Int32
                        PosX_1_i1 = Nearest_X(xmax1)
                        PosX_2_i1 = Nearest_X(xmax1_4)
                        PosX_3_i1 = Nearest_X(x12)
                        PosX_4_i1 = Nearest_X(x123_4)
                        If [ctype] = 0 Then
                            If mdIDX Mod 2 = 0 Then
                                PosX_1 = PosX_1_i1
                            Else
                                PosX_1 = PosX_2_i1
                            End If
                        ElseIf [ctype] = 1 Then
                            PosX_1 = PosX_3_i1
                        Else
                            PosX_1 = PosX_4_i1
                        End If
                        Legend_Start(Series_Idx) = PosX_1
                    End If
                Else
                    Legend_Above(Series_Idx) = True
                    Legend_Start(Series_Idx) = PosX_1_i
                End If
                Legend(Series_Idx) = serie.LegendText
                Draw_Text_on_Path(Series_Idx, Legend_Start(Series_Idx), e_chrt.Series(Series_Idx).Color, Legend(Series_Idx), Legend_Above(Series_Idx))
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function Nearest_X(ByVal X As Single) As Object
        Dim serie As DataVisualization.Charting.Series = e_chrt.Series(Series_Idx)
        Dim Dist As Single = 10000000000.0F
        Dim x_val As Single
        Dim DX As Single
        Dim PosX As Int32
        For i As Int32 = 0 To serie.Points.Count - 1
            x_val = Data_Points_pix(Series_Idx)(i).X
            DX = Abs(X - x_val)
            If DX < Dist Then Dist = DX : PosX = i
        Next
        Return PosX
    End Function
    Private Sub Draw_Text_on_Path(ByVal Ser_idx As Int32, ByVal P1 As Int32, ByVal Txt_color As Color, ByVal txt As String, ByVal above As Boolean)
        Try
            Dim is_Effect As Boolean
            If txt.Contains(ChrW(&H2190)) Or txt.Contains(ChrW(&H2192)) Then is_Effect = True Else is_Effect = False
            '----------
            Dim g2d As System.Drawing.Graphics = CH_GRAPH.Graphics
            Using Txt_brush As New SolidBrush(Txt_color)
                Dim Font_Norm, Font_Effect As System.Drawing.Font
                Font_Norm = Me.Font
                Font_Effect = Me.Font
                Dim txtlength As Int32 = txt.Length
                Dim x2, x1 As Single
                x2 = Data_Points_pix(Ser_idx)(P1).X
                x1 = Data_Points_pix(Ser_idx)(P1 - 1).X
                Dim y2, y1 As Single
                y2 = Data_Points_pix(Ser_idx)(P1).Y
                y1 = Data_Points_pix(Ser_idx)(P1 - 1).Y
                Dim minx As Single = x2
                Dim miny As Single = y2
                Dim X As Single
                X = minx
                Dim Y As Single
                Y = miny
                Dim Font_current As System.Drawing.Font
                If is_Effect = True Then
                    Font_current = Font_Effect
                Else
                    Font_current = Font_Norm
                End If
                Dim ang_gr As Single
                Dim m As Single = ((y1 - y2) / (x1 - x2))
                ang_gr = Math.Atan(m)
                For i As Int16 = 0 To txtlength - 1
                    Dim char_curr As String
                    Dim Spacer As Single = 4
                    Dim str_Height As Single
                    Dim str_Width As Single
                    char_curr = txt.Substring(i, 1)
                    str_Height = g2d.MeasureString(txt, Font_current).Height
                    If char_curr = " " Then
                        Spacer = 1
                    End If
                    str_Width = g2d.MeasureString(New String(char_curr, CType(Spacer, Int32)), Font_current).Width / Spacer
                    Dim state As Drawing2D.GraphicsState = g2d.Save()
                    Dim y_curr, x_curr As Single
                    If above Then
                        If is_Effect Then
                            y_curr = Y - str_Height * Cos(ang_gr) / 1.4
                            x_curr = X + str_Height * Sin(ang_gr) / (1.4)
                        Else
                            y_curr = Y - str_Height * Cos(ang_gr) + 4
                            x_curr = X + str_Height * Sin(ang_gr)
                        End If
                    Else 'sotto
                        If is_Effect Then
                            y_curr = Y - str_Height * Cos(ang_gr) * 0.3
                            x_curr = X + str_Height * Sin(ang_gr) * 0.3
                        Else
                            y_curr = Y + str_Height * Sin(ang_gr)
                            x_curr = X + str_Height * Cos(ang_gr)
                        End If
                    End If
                    g2d.TranslateTransform(x_curr, y_curr)
                    g2d.RotateTransform(ang_gr * 180 / PI)
                    g2d.DrawString(char_curr, Font_current, Txt_brush, 0, 0)
                    g2d.Restore(state)
                    Dim dx As Single
                    Dim add_X As Single
                    dx = str_Width * Cos(ang_gr)
                    X = X + dx
                    add_X = X + dx / 2
                    If add_X > x1 Then
                        Do
                            P1 -= 1
                            If P1 - 2 <= 0 Then Exit Do
                            x1 = Data_Points_pix(Ser_idx)(P1 - 1).X
                        Loop While x1 <= add_X
                        If P1 - 2 > 0 Then
                            x2 = Data_Points_pix(Ser_idx)(P1).X
                            y2 = Data_Points_pix(Ser_idx)(P1).Y
                            m = ((Data_Points_pix(Ser_idx)(P1 - 1).Y - y2) / (x1 - x2))
                            ang_gr = Math.Atan(m)
                        End If
                    End If
                    Y = m * (X - x2) + y2
                Next
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    Private Sub CmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
        Me.Close()
    End Sub

#Region "PDF"

    Private Sub Cmd_Screen_To_PDF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Screen_To_PDF.Click
        Dim PDF_FileName As String
        PDF_FileName = CurDir() & "\" & "CHART" & ".PDF"
        PDF_Document = New PdfDocument(PaperType.A4, True, UnitOfMeasure.Inch, PDF_FileName)
        BookmarkRoot = PDF_Document.GetBookmarksRoot()

        Dim Pdfinfo As PdfInfo = PdfInfo.CreatePdfInfo(PDF_Document)
        Pdfinfo.Title("Garrerel")
        Pdfinfo.Author("N.N.")
        Pdfinfo.Subject("chart export")

        Dim page_height As Single = 8.27
        Dim page_width As Single = 11.69
        Dim ArialPage As New PdfPage(PDF_Document)
        Dim FontArialName As String
        FontArialName = "Arial"
        PDF_ArialBold = PdfFont.CreatePdfFont(PDF_Document, FontArialName, Drawing.FontStyle.Bold, True)
        PDF_ArialBoldItalic = PdfFont.CreatePdfFont(PDF_Document, FontArialName, Drawing.FontStyle.Bold Or Drawing.FontStyle.Italic, True)
        Dim LocXpos(-1) As Double
        ArialPage.AddLocationMarker("INDEX", LocMarkerScope.LocalDest, DestFit.FitB, LocXpos)
        CHART_INDEX = -1

        Select Case inp(ActualPos).QualiFun
            Case PUBLIC_DEFS.QualiFun.Raff
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Cooling_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                If IsUser("MELREMEX") Then PDF_chart(Page_Noise_Rating)
                PDF_chart(Page_Sensible_W)
            Case PUBLIC_DEFS.QualiFun.Risc
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Heating_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                If IsUser("MELREMEX") Then PDF_chart(Page_Noise_Rating)
            Case Else
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Cooling_W)
                PDF_chart(Page_Heating_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                If IsUser("MELREMEX") Then PDF_chart(Page_Noise_Rating)
                PDF_chart(Page_Sensible_W)
        End Select


        Dim Contentsp1 As New PdfContents(ArialPage)
        Dim rect As RectangleF
        rect = CHRT.Bounds
        Dim RECT_x_i, RECT_y_i, RECT_H, RECT_W As Single
        Dim mar As Single
        mar = 0.6
        RECT_x_i = mar : RECT_y_i = mar
        RECT_W = page_width - 2 * mar
        RECT_H = page_height - 2 * mar
        Contentsp1.SetLineWidth(0.02)
        Contentsp1.SetColorStroking(Color.Gray)
        Contentsp1.DrawRectangle(RECT_x_i, RECT_y_i, RECT_W, RECT_H, PaintOp.Stroke)
        With Contentsp1
            Dim TxtB As New PdfFileWriter.TextBox(RECT_W - 1, 0, 0.5)
            TxtB.AddText(PDF_ArialBold, 14, DrawStyle.Underline, Color.DarkBlue, "OPERATING CONDITIONS" & vbCr)
            TxtB.AddText(PDF_ArialBold, 12, lbl_NOTES.Text & vbCr & vbCr)

            TxtB.AddText(PDF_ArialBold, 14, DrawStyle.Underline, Color.DarkBlue, "INDEX OF CHARTS" & vbCr & vbCr)
            Dim y_pos As Single = page_height - mar - 0.5
            .DrawText((page_width - TxtB.BoxWidth) / 2, y_pos, 0, 0, 0, 0, TextBoxJustify.Center, TxtB, Nothing)
            Dim AA As Single = PDF_ArialBoldItalic.LineSpacing(12)
            Contentsp1.DrawText(PDF_ArialBold, 12, page_width / 2, mar - AA, PdfFileWriter.TextJustify.Center, PdfFileWriter.DrawStyle.Normal, Color.Black, Text)
            For i As Int16 = 0 To CHART_INDEX
                y_pos -= AA
                Contentsp1.DrawText(PDF_ArialBoldItalic, 12, page_width / 2, y_pos, PdfFileWriter.TextJustify.Center, PdfFileWriter.DrawStyle.Underline, Color.Blue, CHART_NAME(i))
                Dim recD As PdfFileWriter.PdfRectangle = New PdfFileWriter.PdfRectangle(2, y_pos, RECT_W - 2, y_pos + AA)
                ArialPage.AddLinkAction(CHART_NAME(i), recD)
            Next
        End With
        PDF_Document.CreateFile()
        Dim AC As New ProcessStartInfo(PDF_FileName), PP2 As New Process
        PP2.StartInfo = AC
        Try
            PP2.Start()
        Catch ex As System.ComponentModel.Win32Exception
            ' No program is associated with the file: it stays where it was written.
        End Try

    End Sub
    Private Sub PDF_DRAW_CHART(ByVal TabPage2 As TabPage)
        TabControl1.SelectedTab = TabPage2
        TabPage2.Refresh()
        Application.DoEvents()
        CHRT.Refresh()
        Application.DoEvents()
        PDF_DRAW_CHART(CHRT, PDF_Document, 4, PDF_ArialBold, True, "", "Chart of " & CHRT.ChartAreas(0).AxisY.Title & " vs motor control voltage")

    End Sub

    Sub PDF_DRAW_CHART(ByVal chart1 As Windows.Forms.DataVisualization.Charting.Chart, ByVal document As PdfDocument, ByVal Resolution_Multiplier As  _
                            Single, ByVal Font As PdfFont, Optional Draw_Frame As Boolean = False, Optional Top_Text As String = "", Optional Bottom_Text As String = "")
        ' Description: This procedure draws the supplied chart as an image on a new page of <document>,
        ' adds a "Back to index" link and registers the page in the chart index.

        ' Arguments:
        ' chart1    The chart to be drawn
        ' document  The PDF document to which the new page is added
        ' Resolution_Multiplier      This parameter can be used to increase (>1) or decrease (<1) the resolution of
        '                            the image, therefore its effective size when placed on the page at the same
        '                            (unscaled) size
        ' Font          The font used for the texts
        ' Draw_Frame    A frame will be added to the page around the chart if set to "True"
        ' Top_Text      Any text to be added above the chart
        ' Bottom_Text   Any text to be added beneath the chart

        Dim page = New PdfPage(document)
        Dim PDF_PageHeight As Double = page.PageSize.Height
        Dim PDF_PageWidth As Double = page.PageSize.Width
        Dim Contents As New PdfContents(page)
        ' Test for landscape page orientation
        Dim Landscape As Boolean
        Dim pagewidth As Double
        pagewidth = PDF_PageWidth
        Landscape = (pagewidth > PDF_PageHeight)
        Dim Margin_x As Single
        Dim Margin_y As Single
        Margin_x = 0.6
        Margin_y = 0.8

        Dim Width_pic As Double
        Dim Height_pic As Double
        Width_pic = PDF_PageWidth - Margin_x * 2
        Height_pic = PDF_PageHeight - Margin_x - Margin_y
        Dim Stream As MemoryStream = Nothing
        Using saveStream As New MemoryStream() ' Save the original chart image to a MemoryStream
            chart1.SaveImage(saveStream, ChartImageFormat.Emf)

            ' Create a copy of the MemoryStream to work around a .NET bug
            Stream = New MemoryStream(saveStream.GetBuffer())
        End Using

        ' Resize the chart image (a metafile; the PNG of the stand-in chart under Mono) onto a Bitmap
        Using metaFile As Image = Image.FromStream(Stream)
            Using image As Image = New Bitmap(CType((metaFile.Width * Resolution_Multiplier), Int32), CType((metaFile.Height * Resolution_Multiplier), Int32))
                Using gr As Graphics = Graphics.FromImage(image)
                    gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    Dim sourceRect As New Rectangle(0, 0, metaFile.GetBounds(GraphicsUnit.Pixel).Width, metaFile.GetBounds(GraphicsUnit.Pixel).Height)
                    Dim destRect As New Rectangle(0, 0, image.GetBounds(GraphicsUnit.Pixel).Width, image.GetBounds(GraphicsUnit.Pixel).Height)
                    gr.DrawImage(metaFile, destRect, sourceRect, GraphicsUnit.Pixel)
                    If Not Landscape Then image.RotateFlip(RotateFlipType.Rotate270FlipNone)

                    ' Add the image to the PDF page
                    Dim pdfImageControl As New PdfImageControl()
                    pdfImageControl.SaveAs = SaveImageAs.IndexedImage

                    ' Save the current graphics state before drawing the image in order to reset the current
                    ' transformation matrix after drawing
                    Contents.SaveGraphicsState()

                    Using PdfImg As New PdfImage(document, image, pdfImageControl) : Contents.DrawImage(PdfImg, Margin_x, Margin_y, Width_pic, Height_pic)
                    End Using
                    If Draw_Frame = True Then
                        Contents.SetColorStroking(Color.Gray)
                        Dim lineWidth As Single = 0.03F
                        Contents.SetLineWidth(lineWidth)
                        Contents.DrawRectangle(Margin_x, Margin_y, Width_pic, Height_pic, PdfFileWriter.PaintOp.Stroke)
                        Contents.SetColorStroking(Color.Black)
                    End If
                    If Top_Text <> "" Then
                        Contents.DrawText(Font, 10, PDF_PageWidth / 2, PDF_PageHeight - Margin_x + Font.Descent(10) + 0.02, TextJustify.Center, DrawStyle.Normal, Color.Black, Top_Text)
                    End If
                    If Bottom_Text <> "" Then Contents.DrawText(Font, 10, PDF_PageWidth / 2, Margin_y - Font.LineSpacing(10), TextJustify.Center, DrawStyle.Normal, Color.Black, Bottom_Text)
                    Contents.DrawText(Font, 10, PDF_PageWidth / 2, Margin_y - 2 * Font.LineSpacing(10), TextJustify.Center, DrawStyle.Normal, Color.Black, Text)

                    ' Restore the original transformation matix
                    Contents.RestoreGraphicsState()

                End Using
            End Using
        End Using
        Dim y_pos As Single = Margin_y - Font.LineSpacing(10)
        Dim BackStr As String = "Back to index"
        Contents.DrawText(PDF_ArialBoldItalic, 12, PDF_PageWidth - Margin_x, y_pos, TextJustify.Right, DrawStyle.Underline, Color.Blue, BackStr)
        Dim Ht As Single = PDF_ArialBoldItalic.LineSpacing(12)
        Dim Wdx As Single = PDF_ArialBoldItalic.TextWidth(12, BackStr)
        Dim rec As PdfRectangle = New PdfRectangle(PDF_PageWidth - Margin_x - Wdx - 0.1, y_pos - 0.1, PDF_PageWidth - Margin_x + 0.1, y_pos + Ht + 0.1)
        page.AddLinkAction("INDEX", rec)
        Dim yA As Axis = CHRT.ChartAreas(0).AxisY
        Dim Font_Size As Single = 12
        Dim Ht_Text As Single = PDF_ArialBold.LineSpacing(Font_Size)
        Dim str As String = "Chart of " & yA.Title & " vs motor control voltage"
        CHART_INDEX = CHART_INDEX + 1
        CHART_NAME(CHART_INDEX) = str
        Dim LocXpos(-1) As Double
        page.AddLocationMarker(CHART_NAME(CHART_INDEX), LocMarkerScope.LocalDest, DestFit.Fit, LocXpos)

    End Sub
    Private Sub PDF_chart(ByVal TabPage2 As TabPage)
        PDF_DRAW_CHART(TabPage2)
    End Sub
    Private Sub PDF_Draw_Text_on_Path(ByVal ch As Windows.Forms.DataVisualization.Charting.Chart, ByVal Ser_idx As Int32, ByVal P1 As Int32, ByVal Txt_Color As Drawing.Color, ByVal txt As String, ByVal above As Boolean)
        Dim is_Effect As Boolean
        If txt.Contains(ChrW(&H2190)) Or txt.Contains(ChrW(&H2192)) Then is_Effect = True Else is_Effect = False
        Dim txtlength As Int32 = txt.Length
        Dim Fontapp As Single
        Dim font_dim, font_dim_1 As Single
        font_dim = 12
        font_dim_1 = 24
        If is_Effect Then Fontapp = font_dim_1 Else Fontapp = font_dim
        Dim x2, x1 As Single
        x2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).X
        x1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).X
        Dim y2, y1 As Single
        y2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).Y
        y1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).Y

        Dim minx As Single = x2
        Dim miny As Single = y2
        Dim X, Y As Single
        X = minx : Y = miny
        Dim ang_gr As Single

        Dim m As Single = ((y1 - y2) / (x1 - x2))
        Dim ang_grad_pieta As Single = -Math.Atan(m)
        For i As Int16 = 0 To txtlength - 1
            Dim char_curr As String
            Dim str_Height As Single
            Dim str_Width As Single
            char_curr = txt.Substring(i, 1)
            str_Height = PDF_ArialBold.LineSpacing(Fontapp)
            str_Width = PDF_ArialBold.TextWidth(Fontapp, char_curr)
            If char_curr = " " Then str_Width *= 1.5
            Dim y_curr, x_curr As Single
            If above Then
                If is_Effect Then
                    y_curr = Y + str_Height * Cos(ang_grad_pieta) * 0.1
                    x_curr = X + str_Height * Sin(ang_grad_pieta) * 0.1
                    ang_gr = str_Width * Cos(ang_grad_pieta) + 0.01
                Else
                    y_curr = Y + 0.07
                    x_curr = X
                    ang_gr = str_Width * Cos(ang_grad_pieta) + 0.01
                End If
            Else
                If is_Effect Then
                    y_curr = Y + str_Height * Cos(ang_grad_pieta) * 0.55
                    x_curr = X + str_Height * Sin(ang_grad_pieta) * 0.55
                    ang_gr = str_Width * Cos(ang_grad_pieta) + 0.03
                Else
                    ang_gr = str_Width * Cos(ang_grad_pieta) + 0.03
                    y_curr = Y + str_Height * Cos(ang_grad_pieta) * 1
                    x_curr = X + str_Height * Sin(ang_grad_pieta) * 1
                End If
            End If
            Contents.SaveGraphicsState()
            Contents.TranslateScaleRotate(x_curr, y_curr, 1, -1, ang_grad_pieta)
            Contents.DrawText(PDF_ArialBold, Fontapp, 0, 0.1, TextJustify.Left, DrawStyle.Normal, Txt_Color, char_curr)
            Contents.RestoreGraphicsState()
            X += ang_gr
            Dim add_X As Single = X + ang_gr / 2
            If add_X > x1 Then
                Do
                    P1 -= 1
                    If P1 - 2 <= 0 Then Exit Do
                    x1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).X
                Loop While x1 <= add_X
                If P1 - 2 > 0 Then
                    x2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).X
                    y2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).Y
                    m = ((PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).Y - y2) / (x1 - x2))
                    ang_grad_pieta = -Math.Atan(m)
                End If
            End If
            Y = m * (X - x2) + y2
        Next

    End Sub

    Private Sub Me_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case eventArgs.KeyCode
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub Calc_Grid_Chart_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

    End Sub

#End Region

    Private Sub TabControl1_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        Dim tc As TabControl = DirectCast(sender, TabControl)
        Dim g As Graphics = e.Graphics

        ' Get the real bounds for the tab rectangle.
        Dim tabBounds As RectangleF
        Dim txtBrush As Brush
        Dim bckBrush As Brush
        Dim _tabFont As Font = tc.Font

        e.DrawBackground()
        tabBounds = tc.GetTabRect(e.Index)
        If tc.SelectedIndex = e.Index Then
            txtBrush = Brushes.DarkRed
            bckBrush = Brushes.White
        Else
            txtBrush = Brushes.Black
            bckBrush = Brushes.LightGray

        End If
        g.FillRectangle(bckBrush, e.Bounds) ' repaint background of button
        ' Draw string.
        g.DrawString(tc.TabPages(e.Index).Text, _tabFont, txtBrush, tabBounds)
        If e.Index = tc.SelectedIndex Then
            Dim rt As New Rectangle
            rt = tc.GetTabRect(e.Index)
            rt.Inflate(-1, -1)
            ControlPaint.DrawFocusRectangle(e.Graphics, rt)
            rt.Inflate(-1, -1)
            ControlPaint.DrawFocusRectangle(e.Graphics, rt)
        End If
    End Sub

    Private Sub Chart1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles CHRT_Air_M3h.Paint, CHRT_Cooling_W.Paint, CHRT_Sensible_W.Paint, CHRT_Motor_W.Paint, CHRT_Noise_Rating.Paint, CHRT_Lp_dBa.Paint, CHRT_Heating_W.Paint
        Try
            Dim chart As DataVisualization.Charting.Chart = CType(sender, DataVisualization.Charting.Chart)
            Dim sf As New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Center
            Dim rect As New RectangleF(0, 0, chart.ClientSize.Width, 32)
            e.Graphics.DrawString(Me.Text, Me.Font, Brushes.DarkBlue, rect, sf)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    Private Sub Page1_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Page_Cooling_W.VisibleChanged
        If Page_Cooling_W.Visible Then
            CHRT = CHRT_Cooling_W
            FILL_CHART()
        End If
    End Sub

    Private Sub Page2_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Page_Air_m3h.VisibleChanged
        If Page_Air_m3h.Visible Then
            CHRT = CHRT_Air_M3h
            FILL_CHART()
        End If
    End Sub

    Private Sub Page3_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Page_Motor_W.VisibleChanged
        If Page_Motor_W.Visible Then
            CHRT = CHRT_Motor_W
            FILL_CHART()
        End If
    End Sub

    Private Sub Page4_VisibleChanged(sender As Object, e As EventArgs) Handles Page_Noise_Rating.VisibleChanged
        If Page_Noise_Rating.Visible Then
            CHRT = CHRT_Noise_Rating
            FILL_CHART()
        End If
    End Sub

    Private Sub Page5_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Page_Lp_dBA.VisibleChanged
        If Page_Lp_dBA.Visible Then
            CHRT = CHRT_Lp_dBa
            FILL_CHART()
        End If
    End Sub

    Private Sub Page6_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Page_Heating_W.VisibleChanged
        If Page_Heating_W.Visible Then
            CHRT = CHRT_Heating_W
            FILL_CHART()
        End If
    End Sub

    Private Sub Page7_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Page_Sensible_W.VisibleChanged
        If Page_Sensible_W.Visible Then
            CHRT = CHRT_Sensible_W
            FILL_CHART()
        End If
    End Sub

    Private Sub Custom_axis_labels()
        Dim ytemp As DataVisualization.Charting.Axis = CHRT.ChartAreas(0).AxisY
        Dim xtemp As DataVisualization.Charting.Axis = CHRT.ChartAreas(0).AxisX
        For X As Int32 = -4 To 7
            Dim basevalue As Single = 10 ^ X
            Dim values() As Single = New Single() {1, 1.2, 1.4, 1.6, 1.8, 2, 2.5, 3, 3.5, 4, 5, 6, 7, 8, 9}
            Dim lblformat As String = "0.0"
            If X < 0 Then
                lblformat = "0." & StrDup(0 - X, "0")
            End If
            For i As Int16 = 0 To values.GetUpperBound(0)
                Dim label As Single
                label = values(i) * basevalue
                If label >= ytemp.Minimum And label <= ytemp.Maximum Then
                    Dim labelpos As Double = Math.Log10(label)
                    ytemp.CustomLabels.Add(labelpos - 0.05, labelpos + 0.05, Format(label, lblformat), 0, LabelMarkStyle.LineSideMark, GridTickTypes.All)
                End If
                If label >= xtemp.Minimum And label <= xtemp.Maximum Then
                    Dim labelpos As Double = Math.Log10(label)
                    xtemp.CustomLabels.Add(labelpos - 0.05, labelpos + 0.05, Format(label, "0"), 0, LabelMarkStyle.LineSideMark, GridTickTypes.All)
                End If
            Next
        Next
    End Sub

End Class
