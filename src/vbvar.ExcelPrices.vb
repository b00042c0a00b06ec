' Writes the price rows for the current position into an Excel sheet: a reference line, then a
' model row with price, quantity, part code, line total, discount and net cells, followed by one
' row per selected accessory with the same cells. Each row first calls XLS_PrintLine0 and then
' fills the other columns of XlsRow, skipping any column whose index is not positive. Fan coil
' totals by type and accessory totals are accumulated as rows are written. Xls_Apply_NUMBER_FORMAT
' clears a cell before formatting it, so it must run before the cell's value is written.
Option Strict Off
Option Explicit On
Partial Module vbvar
    ''' <summary>
    ''' Errors are suppressed throughout, so a failing cell access skips that statement and the row
    ''' continues with the next cell.
    ''' </summary>
    Private Sub XLS_PrtPrez()
        Dim TIPOSTR As String = ""
        On Error Resume Next
        F = "Rif.: " & inp(ActualPos).Posiz
        Call XLS_PrintLine0(-1, 1, 1)

        'modello
        objSheet.Cells(XlsRow, XlsDescrCol).Font.Bold = True
        ' With an accessory-only selection no model row is written, but TIPOSTR is still set here
        ' because the accessory net formulas below use it as the ROUND digit count.
        If AccesoriesSelection Then
            If IsUser("MELREMEX") Then TIPOSTR = "2" Else TIPOSTR = "1"
        Else
            F = MODEL_NAME_TO_PREZ()
            Call XLS_PrintLine0(-1, 1, 1)
            Dim xC As Integer = XlsSiglaCol
            Dim oC As Object
            oC = objSheet.Cells(XlsRow, xC)
            If IsUser("MELREMEX") Then
                oC.Value = ActualModelName_1speed_GARREREL
            Else
                oC.Value = ModelP_short
            End If

            Call GiveModelPrice()

            xC = XlsPriceCol
            i = inp(ActualPos).FanType
            ' The totals are indexed by the position's FanType and are accumulated even when no
            ' price column is configured. For example, a price of 120 with 3 units adds 360 to the
            ' price total and 3 to the quantity total.
            Tot_fancoil_price(i) = Tot_fancoil_price(i) + ValToPrint * inp(ActualPos).NumUnit
            Tot_fancoil_Quant(i) = Tot_fancoil_Quant(i) + inp(ActualPos).NumUnit
            If XlsPriceCol > 0 Then
                oC = objSheet.Cells(XlsRow, xC)
                Call Xls_Apply_NUMBER_FORMAT(oC)
                oC.Value = ValToPrint
            End If

            If XlsQuantCol > 0 Then
                oC = objSheet.Cells(XlsRow, XlsQuantCol)
                oC.Value = inp(ActualPos).NumUnit
            End If

            If XlsPartCol > 0 Then
                oC = objSheet.Cells(XlsRow, XlsPartCol)
                ' The leading apostrophe makes Excel store the code as text, so leading zeros are
                ' kept.
                oC.Value = "'" & Trim(CodiceMagaz)
            End If

            xC = XlsQxPrCol
            If xC > 0 Then
                oC = objSheet.Cells(XlsRow, xC)
                Call Xls_Apply_NUMBER_FORMAT(oC)
                ' This builds a formula that multiplies the price cell by the quantity cell in the
                ' same row, so the line total follows later edits in the sheet.
                oC.Value = "=" & XLS_ColumnName(XlsPriceCol) & XlsRow & "*" & XLS_ColumnName(XlsQuantCol) & XlsRow
                oC.VerticalAlignment = 2
            End If


            xC = XlsScontoCol
            If xC > 0 Then
                oC = objSheet.Cells(XlsRow, XlsScontoCol)
                Call Xls_Apply_NUMBER_FORMAT(oC)
                ' Sconto is a multiplier that is shown as a percentage discount. For example,
                ' Sconto 0.85 is written as 15.
                oC.Value = 100 - Sconto * 100
                oC.VerticalAlignment = 2
            End If

            xC = XlsNettoCol
            ' TIPOSTR is set even when there is no net column, so the accessory rows still get a
            ' digit count.
            If TYPE2_EXCEL_EXPORT Then TIPOSTR = "2" Else TIPOSTR = "1"
            If xC > 0 Then
                oC = objSheet.Cells(XlsRow, XlsNettoCol)
                Call Xls_Apply_NUMBER_FORMAT(oC)
                If TYPE2_EXCEL_EXPORT Then
                    TIPOSTR = "2"
                    oC.Value = "=" & XLS_ColumnName(XlsQxPrCol) & XlsRow & "*(100-" & XLS_ColumnName(XlsScontoCol) & XlsRow & ")/100"
                Else
                    TIPOSTR = "1"
                    If IsUser("MELREMEX") Then TIPOSTR = "2"
                    ' FormulaLocal is used because the rounding function name comes from
                    ' XCEL_LocalRound for the language setting and its arguments are separated
                    ' with ';'. For example, a line total of 200 with a discount of 15 rounds 170
                    ' to TIPOSTR digits.
                    F = "=" & XCEL_LocalRound(XCEL_LANG_NUM)
                    F = F & "((" & XLS_ColumnName(XlsQxPrCol) & XlsRow
                    F = F & "*(100-" & XLS_ColumnName(XlsScontoCol) & XlsRow & ")/100);" & TIPOSTR & ")"
                    oC.FormulaLocal = F
                End If
                oC.VerticalAlignment = 2
            End If
        End If
        'accessori
        For CodAcc = 1 To GET_Num_Acc()
            ' Accessories that are not selected jump straight to the end of the loop, so they get
            ' no row and add nothing to the totals.
            If Not IsAccSelected(CodAcc) Then GoTo NextAcc

            ValToPrint = AcsrPrice(CodAcc)
            If Not IS_MTL() Then
                ' The factor is skipped when IS_MTL or either CCN check is true. Set_CHANGE and
                ' SetDecimals are then applied in that order, so both the printed price and the
                ' totals use the adjusted value.
                If Not IS_CCN() And Not IS_CCN_ECM() Then ValToPrint = ValToPrint * FattPrezzo
            End If

            ValToPrint = Set_CHANGE(ValToPrint)

            ValToPrint = SetDecimals(ValToPrint)

            F = accNam(0)
            Call XLS_PrintLine0(-1, 1, 1)

            'part.
            If XlsPartCol > 0 Then
                Dim xC As Integer = XlsPartCol
                Dim oC As Object
                oC = objSheet.Cells(XlsRow, xC)
                If IsUser("JALRAREL") Then
                    oC.Value = "-"
                Else
                    oC.Value = "'" & Trim(Get_AccLin("PARTE"))
                End If

                oC.VerticalAlignment = 2
            End If

            'sigla
            Dim xC0 As Integer = XlsSiglaCol
            Dim o0 As Object
            o0 = objSheet.Cells(XlsRow, xC0)
            If IS_NEW_ACC() Then
                a = Get_AccLin_NEW("SIGLA")
            Else
                If IsUser("JALRAREL") Then
                    a = AccLin.SIGLA_USER
                    ' If the user code is blank, the standard code is shown in parentheses
                    ' instead.
                    If Trim(a) = vbNullString Then a = "(" & AccLin.SIGLA & ")"
                ElseIf IsUser("MELREMEX") Then
                    a = Get_AccLin("SIGLA_USER")
                ElseIf IsUser("QUAVEVEL") Then
                    a = AccLin.SIGLA_USER
                Else
                    a = AccLin.SIGLA
                End If
            End If
            If IsUser("RENSALIO OEM") Then
                a = Trim(a)
                ' The Mid statement overwrites the first two characters in place, so "HT123"
                ' becomes "RS123".
                If Left(a, 2) = "HT" Then Mid(a, 1) = "RS"
            ElseIf IsUser("GARRINIX") Then
                a = Trim(a)
                ' Here the prefix is replaced and the rest is kept, so "HTA12" becomes "SPPC12".
                If Left(a, 3) = "HTA" Then a = "SPPC" + Mid(a, 4)
            End If
            o0.Value = a
            o0.VerticalAlignment = 2

            xC0 = XlsPriceCol
            Tot_accessory_price = Tot_accessory_price + (ValToPrint * Give_Acc_Pieces(CodAcc))
            Tot_accessory_Quant = Tot_accessory_Quant + Give_Acc_Pieces(CodAcc)
            If XlsPriceCol > 0 Then
                o0 = objSheet.Cells(XlsRow, xC0)
                Call Xls_Apply_NUMBER_FORMAT(o0)
                o0.Value = ValToPrint
                o0.VerticalAlignment = 2
            End If

            If XlsQuantCol > 0 Then
                o0 = objSheet.Cells(XlsRow, XlsQuantCol)
                o0.Value = Give_Acc_Pieces(CodAcc)
                o0.VerticalAlignment = 2
            End If

            xC0 = XlsQxPrCol
            If xC0 > 0 Then
                o0 = objSheet.Cells(XlsRow, xC0)
                Call Xls_Apply_NUMBER_FORMAT(o0)
                o0.Value = "=" & XLS_ColumnName(XlsPriceCol) & XlsRow & "*" & XLS_ColumnName(XlsQuantCol) & XlsRow
                o0.VerticalAlignment = 2
            End If

            xC0 = XlsScontoCol
            If xC0 > 0 Then
                o0 = objSheet.Cells(XlsRow, xC0)
                Call Xls_Apply_NUMBER_FORMAT(o0)
                o0.Value = 100 - Sconto * 100
                o0.VerticalAlignment = 2
            End If

            xC0 = XlsNettoCol
            If xC0 > 0 Then
                o0 = objSheet.Cells(XlsRow, XlsNettoCol)
                Call Xls_Apply_NUMBER_FORMAT(o0)
                If TYPE2_EXCEL_EXPORT Then
                    o0.Value = "=" & XLS_ColumnName(XlsQxPrCol) & XlsRow & "*(100-" & XLS_ColumnName(XlsScontoCol) & XlsRow & ")/100"
                Else
                    ' This formula uses the TIPOSTR value chosen before the loop, the same digit
                    ' count as the model row.
                    o0.FormulaLocal = "=" & XCEL_LocalRound(XCEL_LANG_NUM) & "((" & XLS_ColumnName(XlsQxPrCol) & XlsRow & "*(100-" & XLS_ColumnName(XlsScontoCol) & XlsRow & ")/100);" & TIPOSTR & ")"
                End If
                o0.VerticalAlignment = 2
            End If
NextAcc:
        Next CodAcc
    End Sub

    ''' <summary>
    ''' This builds a format such as "0.00" for 2 decimals, using the separator from
    ''' ExcelDecimalSeparator. A Decimals value of zero or less gives "0".
    ''' </summary>
    Private Sub Xls_Apply_NUMBER_FORMAT(ByVal Cell1 As Object, Optional ByVal Decimals As Integer = 2)
        Dim SingleNumFormat As String

        If Decimals <= 0 Then
            SingleNumFormat = "0"
        Else
            SingleNumFormat = Space(Decimals)
            SingleNumFormat = Replace(SingleNumFormat, " ", "0")
            SingleNumFormat = "0" & ExcelDecimalSeparator() & SingleNumFormat
        End If

        ' Clear removes both the content and the formatting, so a value written before this call
        ' would be lost.
        Cell1.Clear()
        Cell1.NumberFormat = SingleNumFormat
    End Sub

End Module
