Imports PELNEDOR.Wtabelle2

Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Office
Imports DocumentFormat.OpenXml.Packaging
Imports PELNEDOR.S_String
Imports System.IO

''' <summary>
''' Holds the model lookup for the MELREMEX range and the accessory sheet layout for each family.
''' All state lives in public module fields shared with the rest of the program.
''' </summary>
Module A_MELREMEX

    Public MELREMEX_XLS_SHEET_NAME As String               ' Nome foglio Excel dove estarre i dati

    ' Definizioni Colonne nel file di input X LS
    Public MELREMEX_Col_MAG_CODE_ELLELIA As String                  ' Colonna Magazzino ELLELIA    da estrarre se sul file xls   
    Public MELREMEX_Col_ALFA_SIGLA_ELLELIA As String            ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
    Public MELREMEX_Col_ALFA_SIGLA_MELREMEX As String          ' Colonna Codice Alfa MELREMEX     da estrarre se sul file xls
    Public MELREMEX_Col_DESCR As String                     ' Colonna Descrizione in inglese       da estrarre se sul file xls   
    Public MELREMEX_Col_Price As String                     ' Colonna Prezzo       da estrarre se sul file xls   
    Public MELREMEX_Col_VERSION As String                   ' Colonna Versione di riferimento   da estrarre se sul file xls
    Public MELREMEX_Col_MOTOR As String                     ' Colonna Compatibilita' con ECM      da estrarre se sul file xls    
    Public MELREMEX_Col_SIZE1 As String                     ' Colonna Taglia minima da estrarre se sul file xls   
    Public MELREMEX_Col_SIZE2 As String                     ' Colonna Taglia Massima   da estrarre se sul file xls   
    Public MELREMEX_Col_PIPE As String                      ' Colonna Codice diametro tubo   da estrarre se sul file xls   
    Public MELREMEX_Col_CONNECTION_SIDE As String               ' Colonna Connection side    da estrarre se sul file xls   
    Public MELREMEX_Col_ACC_NUM As String                   ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
    ' Definizioni Colonne nel file di input X LS
    Public MELREMEX_Col_ITALIAN As String                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls   

    ''' <summary>
    ''' This column letter becomes offset 0 of the in-memory table, and every Table_Col_ value is
    ''' measured from it.
    ''' </summary>
    Public MELREMEX_START_COL As String
    Public MELREMEX_END_COL As String


    Public MELREMEX_START_ROW, MELREMEX_END_ROW As Integer                           ' Segnano Inizio e fine tabella , indici base 1 , limiti inclusi
    ' Definizioni Colonne in Base 0 del foglio espanso in memoria , Start Column = 0
    ' Cosi' puo' andare sull'Array espanso 0 based
    Public Table_Col_MAG_CODE_SAB As Integer                  ' Colonna Magazzino ELLELIA    da estrarre se sul file xls
    Public Table_Col_ALFA_SIGLA_SAB As Integer          ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
    Public Table_Col_ALFA_SIGLA_MELREMEX As Integer          ' Colonna Codice Alfa MELREMEX   da estrarre se sul file xls
    Public Table_Col_DESCR As Integer                    ' Colonna Descrizione in inglese       da estrarre se sul file xls   
    Public Table_Col_Price As Integer                    ' Colonna Prezzo       da estrarre se sul file xls
    Public Table_Col_VERSION As Integer                  ' Colonna Versione di riferimento   da estrarre se sul file xls
    Public Table_Col_MOTOR As Integer                    ' Colonna Compatibilita' con ECM      da estrarre se sul file xls    
    Public Table_Col_SIZE1 As Integer                    ' Colonna Taglia minima da estrarre se sul file xls   
    Public Table_Col_SIZE2 As Integer                    ' Colonna Taglia Massima   da estrarre se sul file xls   
    Public Table_Col_PIPE As Integer                     ' Colonna Codice diametro tubo   da estrarre se sul file xls   
    Public Table_Col_ALARM As Integer                     ' Colonna When Alarmed is "C" close,  "NC" Normally Closed   da estrarre se sul file xls   
    Public Table_Col_CONNECTION_SIDE As Integer              ' Colonna Connection side    da estrarre se sul file xls   
    Public Table_Col_ACC_NUM As Integer                  ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
    ' Definizioni Colonne in Base 0 del foglio espanso in memoria , Start Column = 0

    Public XLSX_MELREMEX_File_Stream As FileStream


    ' handle io to xlsx
    Public MELREMEX_XLSX_document As SpreadsheetDocument
    Public MELREMEX_Workbook_Part As WorkbookPart

    ''' <summary>
    ''' These are the outputs of MELREMEX_MODEL_AND_MODELDESCR: the model code and its description
    ''' for the current unit.
    ''' </summary>
    Public MELREMEX_MODEL As String
    Public MELREMEX_MODELDESCR As String

    '
    ' Esegue test su famiglia e cfg macchina per determiare indice di array di stringhe codice  modello e descrizione modello
    ' estrae stringhe
    Public Sub MELREMEX_MODEL_AND_MODELDESCR()

        ' Each family block writes both MELREMEX_MODEL and MELREMEX_MODELDESCR. The blocks are
        ' separate Ifs, so a later match overwrites an earlier one. When nothing matches, both
        ' keep the values from the previous call. Most tables take mdIdx - 1 and CoilType - 1, so
        ' a value of 1 selects index 0.
        If IS_CRSO() Or IS_CRS_ECM() Then

            Dim idxL As Integer
            Dim idxF As Integer
            Dim idxCS As Integer

            idxF = inp(ActualPos).Filter 'indice di riga
            ' Filter and Connection_Side are used unshifted, unlike the size and coil type
            ' indices.
            idxCS = inp(ActualPos).Connection_Side 'indice di colonna

            If IS_CRSO() Then
                idxL = 0 ' 0/thermoresistance
            Else
                ' 1 selects the ECM entries of the same tables.
                idxL = 1
            End If

            ' The first index of the description table is the language. CRS always reads language
            ' 0, so its description does not follow Lang_Name_Code.
            MELREMEX_MODELDESCR = MELREMEX_CRS_MODELDESCR(0, idxL, mdIdx - 1, CoilType - 1, idxF, idxCS)
            MELREMEX_MODEL = MELREMEX_CRS_MODELS(idxL, mdIdx - 1, CoilType - 1, idxF, idxCS)
        End If

        If IS_CRSL() Or IS_CRSL_ECM() Then

            Dim idxL As Integer
            Dim idxF As Integer
            Dim idxCS As Integer

            idxF = inp(ActualPos).Filter 'indice di riga
            idxCS = inp(ActualPos).Connection_Side 'indice di colonna

            If IS_CRSL() Then
                idxL = 0 ' 0/thermoresistance
            Else
                idxL = 1
            End If

            ' CRSL uses its own tables, indexed in the same order as CRS.
            MELREMEX_MODELDESCR = MELREMEX_CRSL_MODELDESCR(0, idxL, mdIdx - 1, CoilType - 1, idxF, idxCS)
            MELREMEX_MODEL = MELREMEX_CRSL_MODELS(idxL, mdIdx - 1, CoilType - 1, idxF, idxCS)

        End If

        If IS_CVP() Or IS_CVP_ECM() Then

            Dim idxL As Integer
            Dim esCVP As Short
            Dim idx_Remote_control As Integer
            Dim idx_Bypass As Integer
            Dim idx_Valve As Integer

            If IS_CVP() Then
                idxL = 0 ' 0/thermoresistance
            Else
                idxL = 1 ' ecm
            End If

            ' Esecuz is used as a bit mask of CVP options. Each And below gives a non-zero value,
            ' read as True, when that option's bit is set.
            esCVP = inp(ActualPos).Esecuz

            'indice 0/None,1/Remote Control,2/MB

            If esCVP And CVP_CodeOf(CVP_indexof_RemoteControl) Then
                idx_Remote_control = 1
            Else
                idx_Remote_control = 0
            End If

            ' This test runs after the remote control one, so when both option bits are set the MB
            ' board wins with index 2.
            If esCVP And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then
                idx_Remote_control = 2
            End If

            'indice 0/NaN,1/Heater
            idx_Bypass = IIf(esCVP And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)

            'indice 0/NaN,1/ Valve 2 ways,2/ Valve 3 ways,
            idx_Valve = 0
            If esCVP And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                idx_Valve = 1
            End If
            ' This is checked after the two-way valve, so when both bits are set the three-way
            ' valve wins with index 2.
            If esCVP And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                idx_Valve = 2
            End If

            ' CVP tables have no coil type dimension. The model depends on motor, size, valve,
            ' control and heater indices only.
            MELREMEX_MODELDESCR = MELREMEX_CVP_MODELDESCR(0, idxL, mdIdx - 1, idx_Valve, idx_Remote_control, idx_Bypass)
            MELREMEX_MODEL = MELREMEX_CVP_MODELS(idxL, mdIdx - 1, idx_Valve, idx_Remote_control, idx_Bypass)

        End If

        If IS_CFF_ECM() Then

            Dim idxL As Integer
            Dim idxV As Integer
            Dim idxR As Integer
            Dim idxB As Integer

            ' The four indices are assigned only by this call; any it leaves untouched stay 0.
            Call DECODE_CFF_MELREMEX_ESECUZ(idxL, idxV, idxR, idxB)

            Dim test As String
            Dim idxC As Integer
            test = Lang_Name_Code
            ' Array.IndexOf matches these codes exactly and case-sensitively. Any other code falls
            ' back to index 0, and RU is not in this list, so for CFF it also falls back to 0.
            idxC = Array.IndexOf(New String() {"EN", "IT", "FR", "GE"}, test)
            If idxC < 0 Then
                idxC = 0
            End If

            ' The CFF description follows the user language, while the model code has no language
            ' dimension.
            MELREMEX_MODELDESCR = MELREMEX_CFF_MODELDESCR(idxC, idxL, mdIdx - 1, idxV, idxR, idxB)
            MELREMEX_MODEL = MELREMEX_CFF_MODELS(idxL, mdIdx - 1, idxV, idxR, idxB)

        End If

        If IS_CCN() Or IS_CCN_ECM() Then

            Dim idxL As Integer
            Dim idxF As Integer
            Dim idxCSS As Integer
            Dim idxH As Integer
            Dim idxSr As Integer

            idxF = inp(ActualPos).Filter 'indice di riga
            idxCSS = inp(ActualPos).Connection_Side 'indice di colonna

            If IS_CCN() Then
                idxL = 0 ' 0/thermoresistance
            Else
                idxL = 1
            End If
            ' Height and SpeedRange are used as they stand, with no shift, as direct table
            ' indices.
            idxH = inp(ActualPos).Height
            idxSr = inp(ActualPos).SpeedRange

            ' The CCN tables add height and speed range, and take connection side as the last
            ' index.
            MELREMEX_MODELDESCR = MELREMEX_CCN_MODELDESCR(0, idxL, mdIdx - 1, CoilType - 1, idxF, idxH, idxSr, idxCSS)
            MELREMEX_MODEL = MELREMEX_CCN_MODELS(idxL, mdIdx - 1, CoilType - 1, idxF, idxH, idxSr, idxCSS)

        End If


        If IS_SK() Or IS_SKECM() Then

            Dim idxL As Integer
            Dim idxMB As Integer
            Dim idxcfg As Integer

            If IS_SK() Then
                idxL = 0 ' 0/WMC
            Else
                idxL = 1
            End If
            idxMB = inp(ActualPos).SK_Version_MB
            idxcfg = inp(ActualPos).SK_Version_Eectric_Res

            Dim test As String
            Dim idxC As Integer
            test = Lang_Name_Code
            ' This is the same language lookup as for CFF, but here RU is accepted at index 4.
            idxC = Array.IndexOf(New String() {"EN", "IT", "FR", "GE", "RU"}, test)
            If idxC < 0 Then
                idxC = 0
            End If

            ' Unlike the other families, the size index here is mdIdx itself, not mdIdx - 1.
            MELREMEX_MODELDESCR = MELREMEX_SK_MODELDESCR(idxC, mdIdx, CoilType - 1, idxL, idxMB, idxcfg)
            MELREMEX_MODEL = MELREMEX_SK_MODELS(mdIdx, CoilType - 1, idxL, idxMB, idxcfg)

        End If


        ' Only the ECM check is made for SKJ, so its tables have no motor index.
        If IS_SKJECM() Then

            Dim idxMB As Integer
            Dim idxcfg As Integer

            idxMB = inp(ActualPos).SK_Version_MB
            idxcfg = inp(ActualPos).SK_Version_Eectric_Res

            Dim test As String
            Dim idxC As Integer
            test = Lang_Name_Code
            idxC = Array.IndexOf(New String() {"EN", "IT", "FR", "GE", "RU"}, test)
            If idxC < 0 Then
                idxC = 0
            End If

            MELREMEX_MODELDESCR = MELREMEX_SKJ_MODELDESCR(idxC, mdIdx - 1, CoilType - 1, idxMB, idxcfg)
            MELREMEX_MODEL = MELREMEX_SKJ_MODELS(mdIdx - 1, CoilType - 1, idxMB, idxcfg)

        End If

        ' Standard and ECM MTL units use separate tables, so neither has a motor index.
        If IS_MTL() Then

            Dim idxcs As Integer
            idxcs = inp(ActualPos).Connection_Side

            MELREMEX_MODELDESCR = MELREMEX_MT_MODELDESCR(0, mdIdx - 1, CoilType - 1, idxcs)
            MELREMEX_MODEL = MELREMEX_MT_MODELS(mdIdx - 1, CoilType - 1, idxcs)

        End If

        ' The ECM counterpart of the MTL lookup, indexed in the same order.
        If IS_MTL_ECM() Then

            Dim idxcs As Integer
            idxcs = inp(ActualPos).Connection_Side

            MELREMEX_MODELDESCR = MELREMEX_MTLECM_MODELDESCR(0, mdIdx - 1, CoilType - 1, idxcs)
            MELREMEX_MODEL = MELREMEX_MTLECM_MODELS(mdIdx - 1, CoilType - 1, idxcs)

        End If

        If IS_CRC() Or IS_CRC_ECM() Then

            Dim idxL As Integer
            Dim idxF As Integer
            Dim idxsr As Integer
            Dim idxCSS As Integer

            ' Here the motor-type index comes from Esecuz shifted by one, not from the
            ' standard/ECM check used by the other families.
            idxL = inp(ActualPos).Esecuz - 1
            ' Filter 2 maps to row 0 and Filter 3 to row 1. A Filter below 2 gives a negative
            ' index into the CRC tables.
            idxF = inp(ActualPos).Filter - 2
            idxCSS = inp(ActualPos).Connection_Side 'indice di colonna
            idxsr = inp(ActualPos).SpeedRange

            If IS_CRC() Then

                MELREMEX_MODELDESCR = MELREMEX_CRC_MODELDESCR(0, idxL, mdIdx - 1, CoilType - 1, idxF, idxCSS, idxsr)
                MELREMEX_MODEL = MELREMEX_CRC_MODELS(idxL, mdIdx - 1, CoilType - 1, idxF, idxCSS, idxsr)

            End If

            If IS_CRC_ECM() Then

                ' The CRC ECM tables have no speed range dimension, so idxsr plays no part here.
                MELREMEX_MODELDESCR = MELREMEX_CRC_ECM_MODELDESCR(0, idxL, mdIdx - 1, CoilType - 1, idxF, idxCSS)
                MELREMEX_MODEL = MELREMEX_CRC_ECM_MODELS(idxL, mdIdx - 1, CoilType - 1, idxF, idxCSS)

            End If

        End If



    End Sub


    '
    ' Imposta Indici  parametri nomi colonne  del foglio excel in input
    ' La nuova macchina a stati lavora su uno o piu' fogli XLS che vengono acceduti per estrarre Codici MAg ELLELIA. alfa ELLELIA,
    ' quantita', lunghezza e uniste.
    Public Sub MELREMEX_XLSX_ACC_SHEET_PARMS()

        ' The sheet name and most column letters are cleared first, so a family that has no such
        ' column leaves it empty. MELREMEX_Col_ITALIAN, MELREMEX_START_COL and MELREMEX_END_COL
        ' are not cleared, so they keep the previous family's values when no branch below matches.
        MELREMEX_XLS_SHEET_NAME = ""       ' Nome foglio Excel dove estarre i dati

        ' Definizioni Colonne nel file di input X LS
        MELREMEX_Col_MAG_CODE_ELLELIA = ""                      ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
        MELREMEX_Col_ALFA_SIGLA_ELLELIA = ""                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls              
        MELREMEX_Col_ALFA_SIGLA_MELREMEX = ""                   ' Colonna Codice Alfa  MELREMEX  da estrarre se sul file xls            
        MELREMEX_Col_DESCR = ""                   ' Colonna Descrizione da estrarre se sul file xls            
        MELREMEX_Col_Price = ""                   ' Colonna Prezzo da estrarre se sul file xls            
        MELREMEX_Col_VERSION = ""                       ' Colonna Versione di riferimento  da estrarre se sul file xls             
        MELREMEX_Col_MOTOR = ""                         ' Colonna Compatibilita' con ECM      da estrarre se sul file xls          
        MELREMEX_Col_SIZE1 = ""                         ' Colonna Taglia Minima    da estrarre se sul file xls          
        MELREMEX_Col_SIZE2 = ""                         ' Colonna Taglia Massima    da estrarre se sul file xls          
        MELREMEX_Col_PIPE = ""                       ' Colonna Codice diametro tubo   da estrarre se sul file xls          
        MELREMEX_Col_CONNECTION_SIDE = ""                          ' Colonna Connection side    da estrarre se sul file xls          
        MELREMEX_Col_ACC_NUM = ""                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls          

        ' Only the first matching branch applies, so the order of these tests decides the layout
        ' if two family checks are true together.
        If IS_CVP() Or IS_CVP_ECM() Then
            ' Definizioni Colonne nel file di input
            MELREMEX_XLS_SHEET_NAME = "WFx_Acc"       ' Nome foglio Excel dove estarre i dati

            ' Definizioni Colonne nel file di input
            MELREMEX_Col_MAG_CODE_ELLELIA = "B"                       ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "D"                   ' Colonna Codice Alfa MELREMEX   da estrarre se sul file xls
            MELREMEX_Col_DESCR = "E"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_Price = "F"                   ' Colonna Prezzo       da estrarre se sul file xls 
            MELREMEX_Col_VERSION = "G"
            MELREMEX_Col_MOTOR = "H"                           ' Colonna Compatibilita' con ECM   
            MELREMEX_Col_SIZE1 = "I"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "J"                          ' Colonna Misura massima    da estrarre se sul file xls   
            MELREMEX_Col_ACC_NUM = "K"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_ITALIAN = "L"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 

            MELREMEX_END_COL = "K"
            MELREMEX_START_COL = "B"


        ElseIf IS_CFF_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "FRAE ACC"       ' Nome foglio Excel dove estarre i dati

            ' Definizioni Colonne nel file di input
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "A"                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
            ' Both alpha codes read column A, so they resolve to the same offset.
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "A"
            MELREMEX_Col_MAG_CODE_ELLELIA = "B"
            MELREMEX_Col_SIZE1 = "D"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "E"                          ' Colonna Misura massima    da estrarre se sul file xls   
            MELREMEX_Col_ACC_NUM = "F"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_VERSION = "G"                           ' Colonna Versione di riferimento    da estrarre se sul file xls   
            MELREMEX_Col_DESCR = "H"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_ITALIAN = "I"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 

            MELREMEX_END_COL = "K"
            MELREMEX_START_COL = "A"

        ElseIf IS_CCN() Or IS_CCN_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "CFAx_Acc"       ' Nome foglio Excel dove estarre i dati


            ' Definizioni Colonne nel file di input
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"                       ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "B"                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "C"                   ' Colonna Codice Alfa MELREMEX   da estrarre se sul file xls
            MELREMEX_Col_DESCR = "D"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_Price = "E"                   ' Colonna Prezzo       da estrarre se sul file xls 
            MELREMEX_Col_MOTOR = "G"                           ' Colonna Compatibilita' con ECM   
            ' Version and ECM compatibility share column G in this sheet.
            MELREMEX_Col_VERSION = MELREMEX_Col_MOTOR
            MELREMEX_Col_SIZE1 = "H"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "I"                       ' Colonna Misura massima    da estrarre se sul file xls   
            MELREMEX_Col_PIPE = "J"                           ' Colonna Misura codice diametro tubo    da estrarre se sul file xls   
            MELREMEX_Col_ACC_NUM = "K"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_ITALIAN = "L"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 

            MELREMEX_END_COL = "K"
            MELREMEX_START_COL = "A"

        ElseIf IS_SK() Or IS_SKECM() Then


            MELREMEX_XLS_SHEET_NAME = "CWx_ctrl_MB"       ' Nome foglio Excel dove estarre i dati


            ' Definizioni Colonne nel file di input
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"                       ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "D"                   ' Colonna Codice melremex    da estrarre se sul file xls

            MELREMEX_Col_DESCR = "E"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_Price = "F"                   ' Colonna Prezzo      da estrarre se sul file xls 
            MELREMEX_Col_VERSION = "G"
            MELREMEX_Col_MOTOR = "H"                           ' Colonna Compatibilita' con ECM   
            MELREMEX_Col_SIZE1 = "I"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "J"                           ' Colonna Misura massima    da estrarre se sul file xls   
            MELREMEX_Col_PIPE = "K"
            MELREMEX_Col_ACC_NUM = "L"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_ITALIAN = "N"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 

            MELREMEX_END_COL = "L"
            MELREMEX_START_COL = "A"

        ElseIf IS_SKJECM() Then

            MELREMEX_XLS_SHEET_NAME = "CWJ_ACC"       ' Nome foglio Excel dove estarre i dati


            ' Definizioni Colonne nel file di input
            MELREMEX_Col_MAG_CODE_ELLELIA = "C"                       ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "A"                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "B"
            MELREMEX_Col_DESCR = "J"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_Price = "D"                   ' PRezzo       da estrarre se sul file xls 
            MELREMEX_Col_VERSION = "E"

            ' This sheet has no ECM compatibility column, so the letter stays empty.
            MELREMEX_Col_MOTOR = ""                           ' Colonna Compatibilita' con ECM   

            MELREMEX_Col_SIZE1 = "F"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "G"                           ' Colonna Misura massima    da estrarre se sul file xls   
            MELREMEX_Col_PIPE = "H"
            MELREMEX_Col_ACC_NUM = "I"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_ITALIAN = "K"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 

            MELREMEX_END_COL = "J"
            MELREMEX_START_COL = "A"

        ElseIf IS_CRSL() Or IS_CRSL_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "DFxL_acc"     ' Nome foglio Excel dove estarre i dati

            ' Definizioni Colonne nel file di input
            MELREMEX_Col_MAG_CODE_ELLELIA = "D"                      ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "C"                   ' Colonna Codice Alfa MELREMEX   da estrarre se sul file xls

            MELREMEX_Col_DESCR = "B"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_Price = "E"                   ' Colonna Prezzo       da estrarre se sul file xls 

            ' Version and ECM compatibility share column F in this sheet.
            MELREMEX_Col_VERSION = "F"               ' Colonna Versione di riferimento   
            MELREMEX_Col_MOTOR = "F"           ' Colonna Compatibilita' con ECM   

            MELREMEX_Col_SIZE1 = "G"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "H"                           ' Colonna Codice taglia massima    da estrarre se sul file xls   

            MELREMEX_Col_PIPE = "I"
            MELREMEX_Col_ACC_NUM = "J"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_ITALIAN = "K"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 

            MELREMEX_END_COL = "N"
            ' Connection side is given only for CRSL and CRC; the other families leave it empty.
            MELREMEX_Col_CONNECTION_SIDE = "A"
            MELREMEX_START_COL = "A"

        ElseIf IS_MTL() Then

            MELREMEX_XLS_SHEET_NAME = "BFS_acc"       ' Nome foglio Excel dove estarre i dati

            ' Definizioni Colonne nel file di input
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"                       ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "B"                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "C"                   ' Colonna Codice Alfa MELREMEX   da estrarre se sul file xls

            MELREMEX_Col_DESCR = "D"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_Price = "E"                   ' Colonna Prezzo       da estrarre se sul file xls 
            MELREMEX_Col_SIZE1 = "F"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "G"                           ' Colonna Misura massima    da estrarre se sul file xls   
            MELREMEX_Col_ACC_NUM = "H"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_ITALIAN = "K"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 
            MELREMEX_Col_VERSION = "I"
            MELREMEX_Col_PIPE = "J"

            MELREMEX_END_COL = "J"
            MELREMEX_START_COL = "A"


        ElseIf IS_MTL_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "BFEL_acc"       ' Nome foglio Excel dove estarre i dati

            ' Definizioni Colonne nel file di input
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"                       ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
            ' This sheet has no ELLELIA alpha code column, so the letter stays empty.
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = ""                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "B"                   ' Colonna Codice Alfa MELREMEX   da estrarre se sul file xls


            MELREMEX_Col_DESCR = "I"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_Price = "C"                   ' Colonna Prezzo       da estrarre se sul file xls 
            MELREMEX_Col_SIZE1 = "D"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "E"                           ' Colonna Misura massima    da estrarre se sul file xls   
            MELREMEX_Col_ACC_NUM = "G"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_ITALIAN = "J"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 
            MELREMEX_Col_VERSION = "H"
            MELREMEX_Col_PIPE = "F"

            MELREMEX_END_COL = "I"
            MELREMEX_START_COL = "A"


        ElseIf IS_CRC() Or IS_CRC_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "FxAx_Acc_mounted"       ' Nome foglio Excel dove estarre i dati

            ' Definizioni Colonne nel file di input
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"                 ' Colonna Magazzino ELLELIA    da estrarre se sul file xls    
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"                   ' Colonna Codice Alfa di ELLELIA   da estrarre se sul file xls

            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "D"                   ' Colonna Codice Alfa MELREMEX   da estrarre se sul file xls
            MELREMEX_Col_DESCR = "E"                   ' Colonna Descrizione in inglese       da estrarre se sul file xls 
            MELREMEX_Col_Price = "F"                   ' Colonna Prezzo       da estrarre se sul file xls 
            MELREMEX_Col_PIPE = "H"
            MELREMEX_Col_CONNECTION_SIDE = "N"                           ' Colonna Connection side    da estrarre se sul file xls       
            MELREMEX_Col_SIZE1 = "I"                           ' Colonna Misura minima    da estrarre se sul file xls   
            MELREMEX_Col_SIZE2 = "J"                           ' Colonna Misura massima    da estrarre se sul file xls   
            MELREMEX_Col_VERSION = "K"
            MELREMEX_Col_MOTOR = "L"                           ' Colonna Compatibilita' con ECM   
            MELREMEX_Col_ACC_NUM = "M"                       ' Colonna Numero Accessori "[xx]_NUM"       da estrarre se sul file xls   
            MELREMEX_Col_ITALIAN = "O"                   ' Colonna Descrizione in Italiano       da estrarre se sul file xls 

            MELREMEX_END_COL = "N"
            MELREMEX_START_COL = "A"

        End If

        ' trasforma sequenza comprensiva di stringa in numeri d'ordine array base 0
        Dim t1 As Short

        ' Every column offset below is computed relative to this start column.
        t1 = Col_Idx_Base1(MELREMEX_START_COL)

        ' Offsets are measured from MELREMEX_START_COL so they index the in-memory table, whose
        ' first column is 0. For CVP, start column B with magazine code B gives 0, and description
        ' column E gives 3.
        Table_Col_MAG_CODE_SAB = Col_Idx_Base1(MELREMEX_Col_MAG_CODE_ELLELIA) - t1
        Table_Col_ALFA_SIGLA_SAB = Col_Idx_Base1(MELREMEX_Col_ALFA_SIGLA_ELLELIA) - t1
        Table_Col_ALFA_SIGLA_MELREMEX = Col_Idx_Base1(MELREMEX_Col_ALFA_SIGLA_MELREMEX) - t1
        Table_Col_DESCR = Col_Idx_Base1(MELREMEX_Col_DESCR) - t1

        Dim t2 As Short
        ' Italian, French, German and Russian descriptions must sit in consecutive columns
        ' starting at the Italian column. For CVP, with start column B and Italian column L, t2 is
        ' 10, so FR reads offset 11, GE 12 and RU 13.
        t2 = Col_Idx_Base1(MELREMEX_Col_ITALIAN) - t1

        ' Any other language code, EN and unknown codes included, keeps the English description
        ' column computed above.
        If Lang_Name_Code = "IT" Then
            Table_Col_DESCR = t2
        End If
        If Lang_Name_Code = "FR" Then
            Table_Col_DESCR = t2 + 1
        End If
        If Lang_Name_Code = "GE" Then
            Table_Col_DESCR = t2 + 2
        End If
        If Lang_Name_Code = "RU" Then
            Table_Col_DESCR = t2 + 3
        End If


        Table_Col_Price = Col_Idx_Base1(MELREMEX_Col_Price) - t1
        Table_Col_VERSION = Col_Idx_Base1(MELREMEX_Col_VERSION) - t1
        Table_Col_MOTOR = Col_Idx_Base1(MELREMEX_Col_MOTOR) - t1
        Table_Col_SIZE1 = Col_Idx_Base1(MELREMEX_Col_SIZE1) - t1
        Table_Col_SIZE2 = Col_Idx_Base1(MELREMEX_Col_SIZE2) - t1
        Table_Col_PIPE = Col_Idx_Base1(MELREMEX_Col_PIPE) - t1
        Table_Col_CONNECTION_SIDE = Col_Idx_Base1(MELREMEX_Col_CONNECTION_SIDE) - t1
        Table_Col_ACC_NUM = Col_Idx_Base1(MELREMEX_Col_ACC_NUM) - t1


    End Sub

End Module
