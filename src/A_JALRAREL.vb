' Picks, for the product family reported by the IS_* checks, which worksheet of the accessory
' price workbook to read and which column letter holds each field. It then turns those letters
' into offsets stored in the Table_Col_* variables. A second routine looks up the model code and
' the model description of the current selection in per-family arrays. Those arrays are indexed by
' mdIdx, CoilType and, for some families, the Esecuz value of inp(ActualPos). Both routines only
' write shared variables, which callers read afterwards.
Imports System.Data.SqlClient
Imports System.IO

Module A_JALRAREL

    ''' <summary>
    ''' Worksheet name chosen by JALRAREL_XLSX_ACC_SHEET_PARMS; it stays empty when no family check
    ''' matches.
    ''' </summary>
    Public JALRAREL_XLS_SHEET_NAME As String
    ''' <summary>
    ''' Column letters of each field on the selected sheet; an empty string means the sheet has no
    ''' such column. Several fields may share a letter, e.g. VERSION and SIZE1 both use A on the CRS
    ''' and MTL sheets.
    ''' </summary>
    Public JALRAREL_Col_MAG_CODE_SAB As String
    Public JALRAREL_Col_ALFA_SIGLA_SAB As String
    Public JALRAREL_Col_ALFA_SIGLA_JALRAREL As String
    Public JALRAREL_Col_DESCR As String
    Public JALRAREL_Col_Price As String
    Public JALRAREL_Col_VERSION As String
    Public JALRAREL_Col_MOTOR As String
    Public JALRAREL_Col_SIZE1 As String
    Public JALRAREL_Col_SIZE2 As String
    Public JALRAREL_Col_PIPE As String
    Public JALRAREL_Col_CONNECTION_SIDE As String
    Public JALRAREL_Col_ALARM As String
    Public JALRAREL_Col_ACC_NUM As String
    Public JALRAREL_Col_ITALIAN As String
    ''' <summary>
    ''' START_COL is the reference column from which the Table_Col_* offsets are measured, and every
    ''' branch sets it to A; the row bounds are not assigned in this module.
    ''' </summary>
    Public JALRAREL_START_COL As String
    Public JALRAREL_END_COL As String
    Public JALRAREL_START_ROW As Integer
    Public JALRAREL_END_ROW As Integer

    ''' <summary>
    ''' Offset of the JALRAREL code column from JALRAREL_START_COL, so it is 0 on the CCN sheet,
    ''' where that code sits in column A itself.
    ''' </summary>
    Public Table_Col_ALFA_SIGLA_JALRAREL As Integer

    Public XLSX_JALRAREL_File_Stream As System.IO.FileStream

    Public JALRAREL_XLSX_document As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument
    Public JALRAREL_Workbook_Part As DocumentFormat.OpenXml.Packaging.WorkbookPart

    ''' <summary>
    ''' Clears the field columns, then fills them from the first matching family branch; because of
    ''' the If/ElseIf order, a selection that satisfies several checks takes the earliest branch.
    ''' MOTOR and ITALIAN are not cleared here, so they keep earlier values unless the CVP or SKJ
    ''' branch runs. START_COL and END_COL keep earlier values only when no branch matches.
    ''' </summary>
    Sub JALRAREL_XLSX_ACC_SHEET_PARMS()

        JALRAREL_XLS_SHEET_NAME = ""
        JALRAREL_Col_MAG_CODE_SAB = ""
        JALRAREL_Col_ALFA_SIGLA_SAB = ""
        JALRAREL_Col_ALFA_SIGLA_JALRAREL = ""
        JALRAREL_Col_DESCR = ""
        JALRAREL_Col_Price = ""
        JALRAREL_Col_VERSION = ""
        JALRAREL_Col_MOTOR = ""
        JALRAREL_Col_SIZE1 = ""
        JALRAREL_Col_SIZE2 = ""
        JALRAREL_Col_PIPE = ""
        JALRAREL_Col_CONNECTION_SIDE = ""
        JALRAREL_Col_ALARM = ""
        JALRAREL_Col_ACC_NUM = ""

        'FIRST PART: SELECT ON MODEL/VERSION

        '##############################################################################################################################################################
        '##############################################################################################################################################################
        '!!!!!! IF IT CHANGES SOMETHING IN THE CONDITIONS TO SEARCH ROWS, PLEASE CHANGE IT ALSO IN SUBROUTINE CHECK_IF_ACC_NEED_TO_BE_INSERTED_IN_JALRAREL_XLSX !!!!!!
        '##############################################################################################################################################################
        '##############################################################################################################################################################

        'FILTER ON ACTUAL MODEL / VERSION
        If IS_CRC() Or IS_CRC_ECM() Then

            ' Both checks are tested in turn, so if both were true the ECM sheet name, assigned
            ' last, would be kept; the CCN branch behaves the same.
            If (IS_CRC()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YFCN(CRC)"
            End If

            If (IS_CRC_ECM()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YFCN-ECM(CRC)"
            End If

            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "K"
            JALRAREL_Col_MAG_CODE_SAB = "L"

            JALRAREL_Col_DESCR = "M"
            JALRAREL_Col_Price = "N"

            JALRAREL_Col_SIZE1 = "B"
            JALRAREL_Col_SIZE2 = "J"
            JALRAREL_Col_ACC_NUM = "O"
            JALRAREL_Col_VERSION = "A"
            JALRAREL_Col_PIPE = "P"
            JALRAREL_Col_ALARM = "Q"

            ' In every branch END_COL equals the right-most field letter (Q here, the ALARM
            ' column).
            JALRAREL_END_COL = "Q"
            JALRAREL_START_COL = "A"

        ElseIf IS_CCN() Or IS_CCN_ECM() Then

            If (IS_CCN()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YFCC(CCN)"
            End If

            If (IS_CCN_ECM()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YFCC-ECM(CCN)"
            End If

            ' ALFA_SIGLA_JALRAREL and VERSION both read column A on this sheet.
            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "A"
            JALRAREL_Col_VERSION = "A"
            JALRAREL_Col_SIZE1 = "B"
            JALRAREL_Col_SIZE2 = "D"
            JALRAREL_Col_MAG_CODE_SAB = "E"

            JALRAREL_Col_DESCR = "F"
            JALRAREL_Col_Price = "G"

            JALRAREL_Col_ACC_NUM = "H"
            JALRAREL_Col_PIPE = "I"
            JALRAREL_Col_ALARM = "J"

            JALRAREL_END_COL = "J"
            JALRAREL_START_COL = "A"

        ElseIf IS_CVP() Or IS_CVP_ECM() Then

            ' CVP and its ECM variant share one sheet; VERSION and MOTOR both read column A, and
            ' no PIPE or ALARM column is set.
            JALRAREL_XLS_SHEET_NAME = "ACC_YHVP(CVP)"
            JALRAREL_Col_MAG_CODE_SAB = "G"
            JALRAREL_Col_ALFA_SIGLA_SAB = ""
            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "F"

            JALRAREL_Col_DESCR = "H"
            JALRAREL_Col_Price = "I"

            JALRAREL_Col_VERSION = "A"
            JALRAREL_Col_MOTOR = "A"
            JALRAREL_Col_SIZE1 = "B"
            JALRAREL_Col_SIZE2 = "E"
            JALRAREL_Col_ACC_NUM = "J"
            JALRAREL_Col_ITALIAN = ""
            JALRAREL_END_COL = "J"
            JALRAREL_START_COL = "A"

        ElseIf IS_SK() Or IS_SKECM() Then

            JALRAREL_XLS_SHEET_NAME = "ACC_YHK(SK)"
            JALRAREL_Col_MAG_CODE_SAB = "J"
            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "I"

            JALRAREL_Col_DESCR = "K"
            JALRAREL_Col_Price = "L"

            JALRAREL_Col_VERSION = "A"
            JALRAREL_Col_SIZE1 = "B"
            JALRAREL_Col_SIZE2 = "H"
            JALRAREL_Col_PIPE = "M"
            JALRAREL_Col_ACC_NUM = "N"
            JALRAREL_Col_ALARM = "O"

            JALRAREL_END_COL = "O"
            JALRAREL_START_COL = "A"

        ElseIf IS_SKJECM() Then

            ' The SKJ sheet has no size or motor columns, so their letters are left empty and
            ' their derived offsets come from empty strings.
            JALRAREL_XLS_SHEET_NAME = "ACC_YHK-ECM(SKJ)"
            JALRAREL_Col_VERSION = "A"
            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "B"
            JALRAREL_Col_MAG_CODE_SAB = "C"
            JALRAREL_Col_DESCR = "D"
            JALRAREL_Col_Price = "E"
            JALRAREL_Col_PIPE = "F"
            JALRAREL_Col_ACC_NUM = "G"

            JALRAREL_END_COL = "G"
            JALRAREL_START_COL = "A"

            JALRAREL_Col_MOTOR = ""
            JALRAREL_Col_SIZE1 = ""
            JALRAREL_Col_SIZE2 = ""
            JALRAREL_Col_ALFA_SIGLA_SAB = ""
            JALRAREL_Col_ITALIAN = ""

        ElseIf IS_CRSL() Or IS_CRSL_ECM() Then

            ' Unlike the CRC and CCN branches, this one uses Else, so the ECM sheet is chosen
            ' whenever IS_CRSL is false; the MTL branch does the same.
            If (IS_CRSL()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YHPL(CRS)"
            Else
                JALRAREL_XLS_SHEET_NAME = "ACC_YHPL-ECM(CRS)"
            End If

            JALRAREL_Col_VERSION = "A"

            JALRAREL_Col_SIZE1 = "A"
            JALRAREL_Col_SIZE2 = "G"
            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "H"
            JALRAREL_Col_MAG_CODE_SAB = "I"

            JALRAREL_Col_DESCR = "J"
            JALRAREL_Col_Price = "K"

            JALRAREL_Col_PIPE = "L"
            JALRAREL_Col_ACC_NUM = "M"
            JALRAREL_Col_ALARM = "N"

            JALRAREL_END_COL = "N"
            JALRAREL_START_COL = "A"

        ElseIf IS_MTL() Or IS_MTL_ECM() Then

            If (IS_MTL()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_RFHP-O(MTL)"
            Else
                JALRAREL_XLS_SHEET_NAME = "ACC_RFHPO-ECM(MTL)"
            End If

            JALRAREL_Col_VERSION = "A"

            JALRAREL_Col_SIZE1 = "A"
            JALRAREL_Col_SIZE2 = "G"
            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "H"
            JALRAREL_Col_MAG_CODE_SAB = "I"

            JALRAREL_Col_DESCR = "J"
            JALRAREL_Col_Price = "K"

            ' The MTL sheet sets no ALARM column, so END_COL stops at the ACC_NUM column M.
            JALRAREL_Col_PIPE = "L"
            JALRAREL_Col_ACC_NUM = "M"

            JALRAREL_END_COL = "M"
            JALRAREL_START_COL = "A"

        End If

        Dim con As Short

        ' Every Table_Col_* value is a column's index minus the start column's index, so the start
        ' column maps to 0 and every other field becomes a position relative to it.
        con = Col_Idx_Base1(JALRAREL_START_COL)

        Table_Col_MAG_CODE_SAB = Col_Idx_Base1(JALRAREL_Col_MAG_CODE_SAB) - con
        Table_Col_ALFA_SIGLA_JALRAREL = Col_Idx_Base1(JALRAREL_Col_ALFA_SIGLA_JALRAREL) - con
        Table_Col_DESCR = Col_Idx_Base1(JALRAREL_Col_DESCR) - con
        Table_Col_Price = Col_Idx_Base1(JALRAREL_Col_Price) - con
        Table_Col_VERSION = Col_Idx_Base1(JALRAREL_Col_VERSION) - con

        Table_Col_SIZE1 = Col_Idx_Base1(JALRAREL_Col_SIZE1) - con
        Table_Col_SIZE2 = Col_Idx_Base1(JALRAREL_Col_SIZE2) - con
        Table_Col_PIPE = Col_Idx_Base1(JALRAREL_Col_PIPE) - con
        Table_Col_ALARM = Col_Idx_Base1(JALRAREL_Col_ALARM) - con
        Table_Col_ACC_NUM = Col_Idx_Base1(JALRAREL_Col_ACC_NUM) - con

    End Sub

    ''' <summary>
    ''' Outputs of JALRAREL_MODEL_AND_MODELDESCR; both are String, and they keep their previous
    ''' values when no family check matches.
    ''' </summary>
    Public JALRAREL_MODEL, JALRAREL_MODELDESCR As String

    ''' <summary>
    ''' Each family block reads its own pair of arrays with matching subscripts for model and
    ''' description. mdIdx and CoilType are reduced by 1 everywhere except in the SK arrays, which
    ''' take mdIdx as is.
    ''' </summary>
    Sub JALRAREL_MODEL_AND_MODELDESCR()

        Dim cvpmodelidx, cvpherval, cvpmotidx, cvpvalvidx As Integer
        Dim cvpesecuz As Short

        If IS_CRSL() Or IS_CRSL_ECM() Then
            ' A first subscript of 0 selects the plain variant and 1 the ECM variant; the MTL
            ' block below uses the same scheme.
            JALRAREL_MODELDESCR = JALRAREL_CRSL_MODELDESCR(IIf(IS_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
            JALRAREL_MODEL = JALRAREL_CRSL_MODELS(IIf(IS_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
        End If

        If IS_MTL_ECM() Or IS_MTL() Then
            JALRAREL_MODELDESCR = JALRAREL_MT_MODELDESCR(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
            JALRAREL_MODEL = JALRAREL_MT_MODELS(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
        End If

        If IS_CVP() Or IS_CVP_ECM() Then
            cvpmodelidx = IIf(IS_CVP(), 0, 1)
            ' Here Esecuz is a set of option bits: each test is a bitwise And with the code of one
            ' option, and it counts as true when the result is nonzero.
            cvpesecuz = inp(ActualPos).Esecuz
            cvpmotidx = 0
            If cvpesecuz And CVP_CodeOf(CVP_indexof_RemoteControl) Then cvpmotidx = 1
            ' This is tested after the remote-control bit, so when both bits are set the board
            ' index 2 wins. The valve tests follow the same rule: with both valve bits set,
            ' cvpvalvidx ends as 2.
            If cvpesecuz And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then cvpmotidx = 2
            ' The heater flag is 1 or 0 and forms the last subscript of both CVP arrays.
            cvpherval = IIf(cvpesecuz And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)
            cvpvalvidx = 0
            If cvpesecuz And CVP_CodeOf(CVP_indexof_TwoWayValve) Then cvpvalvidx = 1
            If cvpesecuz And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then cvpvalvidx = 2
            ' The description array has an extra leading dimension, which is always read at 0
            ' here.
            JALRAREL_MODELDESCR = JALRAREL_CVP_MODELDESCR(0, cvpmodelidx, mdIdx - 1, cvpvalvidx, cvpmotidx, cvpherval)
            JALRAREL_MODEL = JALRAREL_CVP_MODELS(cvpmodelidx, mdIdx - 1, cvpvalvidx, cvpmotidx, cvpherval)
        End If

        If IS_CCN() Then
            JALRAREL_MODELDESCR = JALRAREL_CCN_MODELDESCR(mdIdx - 1, CoilType - 1)
            JALRAREL_MODEL = JALRAREL_CCN_MODELS(mdIdx - 1, CoilType - 1)
        End If

        If IS_CCN_ECM() Then
            JALRAREL_MODELDESCR = JALRAREL_CCN_ECM_MODELDESCR(mdIdx - 1, CoilType - 1)
            JALRAREL_MODEL = JALRAREL_CCN_ECM_MODELS(mdIdx - 1, CoilType - 1)
        End If

        If (IS_CRC() Or IS_CRC_ECM()) Then
            ' For the CRC, SK and SKJ families, Esecuz is a series number rather than option bits,
            ' and it is reduced by 1 to an array index.
            Dim iSeries As Integer = inp(PUBLIC_DEFS.ActualPos).Esecuz - 1
            If IS_CRC() Then
                JALRAREL_MODELDESCR = JALRAREL_CRC_MODELDESCR(iSeries, mdIdx - 1, CoilType - 1)
                JALRAREL_MODEL = JALRAREL_CRC_MODELS(iSeries, mdIdx - 1, CoilType - 1)
            End If
            If IS_CRC_ECM() Then
                JALRAREL_MODELDESCR = JALRAREL_CRC_ECM_MODELDESCR(iSeries, mdIdx - 1, CoilType - 1)
                JALRAREL_MODEL = JALRAREL_CRC_ECM_MODELS(iSeries, mdIdx - 1, CoilType - 1)
            End If
        End If

        If (IS_SK() Or IS_SKECM()) Then
            Dim iSeries As Integer = inp(PUBLIC_DEFS.ActualPos).Esecuz - 1
            Dim iType As Integer = IIf(IS_SK(), 0, 1)
            ' The SK arrays order their subscripts as model, coil type, series, then 0 for SK or 1
            ' for SKECM.
            JALRAREL_MODELDESCR = JALRAREL_SK_MODELDESCR(mdIdx, CoilType - 1, iSeries, iType)
            JALRAREL_MODEL = JALRAREL_SK_MODELS(mdIdx, CoilType - 1, iSeries, iType)
        End If

        If (IS_SKJECM()) Then
            Dim iSeries As Integer = inp(PUBLIC_DEFS.ActualPos).Esecuz - 1
            JALRAREL_MODELDESCR = JALRAREL_SKJ_MODELDESCR(mdIdx - 1, CoilType - 1, iSeries)
            JALRAREL_MODEL = JALRAREL_SKJ_MODELS(mdIdx - 1, CoilType - 1, iSeries)
        End If

    End Sub

End Module
