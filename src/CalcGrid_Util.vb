' Assigns each column of a calculation results grid its index and writes the grid's heading texts.
' Set_Columns_Order numbers the columns one after another in an order that depends on a user check
' and on product checks. It marks columns that are not used with -1 and stores the last index used
' in LastTxts. Set_Columns_HEADING writes into row 0 of Txts at those indices, so
' Set_Columns_Order must run first.
Imports System.Windows.Forms.DataVisualization.Charting

Module CalcGrid_Util
    ''' <summary>
    ''' Each field holds a zero-based grid column index, or -1 when that column is not used.
    ''' </summary>
    Public Structure CalcGridCols
        Dim Selection As Int16
        Dim num As Int16
        Dim Modello As Int16
        Dim Speed As Int16
        Dim Marg As Int16
        Dim AcquaTu As Int16
        Dim Acquadm3s As Int16
        Dim AcquakPa As Int16
        Dim Ariam3s As Int16
        Dim Ext_Press As Int16
        Dim TotaleW As Int16
        Dim SensibW As Int16
        Dim AirLeavingT As Int16
        Dim LpdBA As Int16
        Dim LWdBA As Int16
        Dim LpdBA_in As Int16
        Dim LWdBA_in As Int16
        Dim LpdBA_out As Int16
        Dim LWdBA_out As Int16
        Dim Listino As Int16
        Dim mgm3 As Int16
        Dim NoiseRating As Int16
        Dim NoiseCriteria As Int16
        Dim ThrowDistance As Int16
        Dim motorW As Int16
        Dim DIMENSION As Int16
    End Structure


    ''' <summary>
    ''' A bound of 24 gives 25 elements, indices 0 to 24.
    ''' </summary>
    Public TextAtCol(24) As String
    Public Col_Wid(24) As Single

    Public CCols As CalcGridCols
    Public PDF_ColumnWidth(24) As Single
    ''' <summary>
    ''' A bound of -1 declares an empty array. It must be resized with ReDim before any element is
    ''' used.
    ''' </summary>
    Public PDF2_ColumnWidth(-1) As Double
    Public Tex0tAtCol(24) As String

    ''' <summary>
    ''' i is a running counter: each enabled column takes the current value of i and then increments
    ''' it. Selection always takes index 0.
    ''' </summary>
    Public Sub Set_Columns_Order()
        Dim i As Integer

        i = 0

        ' For this user, capacity and sound columns come right after Marg and water columns come
        ' later. Otherwise, water and air columns come first.
        If IsUser("MELREMEX") Then

            CCols.Selection = i : i = i + 1
            CCols.num = i : i = i + 1
            CCols.Modello = i : i = i + 1
            CCols.Speed = i : i = i + 1
            CCols.Marg = i : i = i + 1
            CCols.TotaleW = i : i = i + 1

            CCols.SensibW = i : i = i + 1
            CCols.LpdBA = i : i = i + 1
            CCols.LWdBA = i : i = i + 1

            ' The four inlet and outlet sound columns exist only when one of these product checks
            ' is true.
            If IS_MTL() Or IS_MTL_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                CCols.LpdBA_out = i : i = i + 1 ' not shown in summay table (for coil graphcs only)
                CCols.LWdBA_out = i : i = i + 1
                CCols.LpdBA_in = i : i = i + 1
                CCols.LWdBA_in = i : i = i + 1
            Else
                CCols.LpdBA_out = -1
                CCols.LWdBA_out = -1
                CCols.LpdBA_in = -1
                CCols.LWdBA_in = -1
            End If

            CCols.NoiseRating = i : i = i + 1
            CCols.NoiseCriteria = i : i = i + 1
            CCols.Acquadm3s = i : i = i + 1
            CCols.AcquakPa = i : i = i + 1

            CCols.AcquaTu = i : i = i + 1
            CCols.Ariam3s = i : i = i + 1

            ' The external pressure column appears only for this product, and only when the
            ' current input's ExtPressIdx is positive. In the other branch it is always -1.
            If IS_CRC() AndAlso inp(ActualPos).ExtPressIdx > 0 Then
                CCols.Ext_Press = i : i = i + 1
            Else
                CCols.Ext_Press = -1
            End If

            CCols.AirLeavingT = i : i = i + 1
            CCols.ThrowDistance = i : i = i + 1

            CCols.motorW = i : i = i + 1

            CCols.Listino = i : i = i + 1
            CCols.mgm3 = i : i = i + 1
        Else

            CCols.Selection = i : i = i + 1
            CCols.num = i : i = i + 1
            CCols.Modello = i : i = i + 1
            CCols.Speed = i : i = i + 1
            CCols.Marg = i : i = i + 1
            CCols.AcquaTu = i : i = i + 1

            CCols.Acquadm3s = i : i = i + 1
            CCols.AcquakPa = i : i = i + 1

            CCols.Ariam3s = i : i = i + 1
            CCols.Ext_Press = -1

            CCols.TotaleW = i : i = i + 1

            CCols.SensibW = i : i = i + 1
            CCols.AirLeavingT = i : i = i + 1
            CCols.LpdBA = i : i = i + 1
            CCols.LWdBA = i : i = i + 1

            If IS_MTL() Or IS_MTL_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                CCols.LpdBA_out = i : i = i + 1 ' not shown in summay table (for coil graphcs only)
                CCols.LWdBA_out = i : i = i + 1
                CCols.LpdBA_in = i : i = i + 1
                CCols.LWdBA_in = i : i = i + 1
            Else
                CCols.LpdBA_out = -1
                CCols.LWdBA_out = -1
                CCols.LpdBA_in = -1
                CCols.LWdBA_in = -1
            End If


            CCols.Listino = i : i = i + 1
            CCols.mgm3 = i : i = i + 1
            CCols.NoiseRating = i : i = i + 1
            CCols.NoiseCriteria = i : i = i + 1

            CCols.ThrowDistance = i : i = i + 1
            CCols.motorW = i : i = i + 1
        End If


        ' DIMENSION is assigned only here. Otherwise it keeps whatever value it had before.
        If IsUser("CARRIER") Then

            CCols.DIMENSION = i : i = i + 1
        End If

        ' For example, without the user check, without the sound columns and without DIMENSION, 20
        ' columns are numbered 0 to 19, so i ends at 20 and LastTxts is 19.
        LastTxts = i - 1


    End Sub

    ''' <summary>
    ''' The headings come from FramLin() calls made in this fixed order after FrameParm(45).
    ''' </summary>
    Public Sub Set_Columns_HEADING()
        Dim s As String
        FrameParm(45)

        Txts(CCols.Modello, 0) = FramLin()

        Txts(CCols.Marg, 0) = FramLin()

        Txts(CCols.AcquaTu, 0) = FramLin()

        Txts(CCols.Acquadm3s, 0) = FramLin()
        ' The water-flow heading is replaced by a litres-per-hour label when either IsDLL_TEST or
        ' Qw_lh is set.
        If IsDLL_TEST Then Txts(CCols.Acquadm3s, 0) = "Water l/h"

        If Qw_lh Then
            Txts(CCols.Acquadm3s, 0) = "Water l/h"
        End If

        Txts(CCols.AcquakPa, 0) = FramLin()

        Txts(CCols.Ariam3s, 0) = FramLin()


        ' Index 0 always belongs to Selection, so a test of > 0 here is the same as testing that
        ' the column was not set to -1.
        If CCols.Ext_Press > 0 Then
            Txts(CCols.Ext_Press, 0) = "Ext. Press. Pa"
        End If

        Txts(CCols.TotaleW, 0) = FramLin()
        Txts(CCols.SensibW, 0) = FramLin()
        Txts(CCols.AirLeavingT, 0) = FramLin()

        Txts(CCols.LpdBA, 0) = FramLin()

        ' The mgm3 heading is first built from FramLin() and then replaced with an empty string,
        ' so that column ends up with no heading.
        Txts(CCols.mgm3, 0) = FramLin() & Str(inp(ActualPos).IAQ.CssReq)
        Txts(CCols.mgm3, 0) = ""

        s = FramLin()
        If IsUser("GARREREL MILAZO") = True Then
            ' A CURRENCY_CODE of 0 adds EUR. Any other value adds CHF.
            If CURRENCY_CODE = 0 Then
                s = s & " EUR"
            Else
                s = s & " CHF"
            End If
        End If

        Txts(CCols.Listino, 0) = s
        Txts(CCols.DIMENSION, 0) = "Dimensions LxIxH"

        s = FramLin()
        ' The speed heading gets an Upper or Standard suffix only when this user check and this
        ' product check are both true.
        If IsUser("MELREMEX") Then
            If IS_CRC() Then
                If Is_Melremex_Special_Speed() Then
                    s = s & " (Upper)"
                Else
                    s = s & " (Standard)"
                End If
            End If
        End If

        Txts(CCols.Speed, 0) = s

        Txts(CCols.LWdBA, 0) = FramLin()

        Txts(CCols.motorW, 0) = "Mot. Watt"

        Txts(CCols.NoiseRating, 0) = "NR"
        Txts(CCols.NoiseCriteria, 0) = "NC"

        Txts(CCols.ThrowDistance, 0) = "Th"

        ' The four sound headings are written only when those columns were numbered, which is the
        ' same product condition used in Set_Columns_Order.
        If CCols.LWdBA_in > 0 Then
            Txts(CCols.LWdBA_in, 0) = "Lwir"
            Txts(CCols.LWdBA_out, 0) = "Lwod"
            Txts(CCols.LpdBA_in, 0) = "Lpir"
            Txts(CCols.LpdBA_out, 0) = "Lpod"
        End If

        ' The "(E)" suffix is added after each heading's base text has been set, so these lines
        ' must stay after the assignments above.
        Txts(CCols.AcquakPa, 0) = Txts(CCols.AcquakPa, 0) & " (E)"
        Txts(CCols.TotaleW, 0) = Txts(CCols.TotaleW, 0) & " (E)"
        Txts(CCols.SensibW, 0) = Txts(CCols.SensibW, 0) & " (E)"
        Txts(CCols.LWdBA, 0) = Txts(CCols.LWdBA, 0) & " (E)"
        Txts(CCols.motorW, 0) = Txts(CCols.motorW, 0) & " (E)"

    End Sub

End Module
