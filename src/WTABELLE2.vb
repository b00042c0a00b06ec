Imports System.IO
Imports System.Reflection
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet


Module Wtabelle2
  ' Module Wtabelle2
  ' legge in memoria workbook "SAB.XLSX"
  ' e ricerca dati 
  '--------------------------------------------
  Dim SpeedIdx As Short
  Dim FanTyp As Short
  Dim SizeIdx As Short
  Dim CoilIdx As Short
  Dim CoilTypeIdx As Short
  Dim SerIdx As Short

  Dim TEXTSINDEX()() As String ' tabella con indice colonne della tabella dei testi
  'tabella dei testi in una delle 5 lingue
  Dim TEXTS()() As String
  Dim TEXTS_col As Integer
  Dim TEXTS_ALT()() As String
  Dim TEXTS_ALT_col As Integer
  Dim XLS_tb As String()()
  Dim RowPos As Short
  Dim Fld(36) As String ' dim buffer where to put line data
  Dim a As String
  Dim Coil As Short
  Dim Coil1, Coil2, Coil3, Coil4 As Short
  Dim Sizes As Short
  Dim TakeData As Boolean
  Dim ExecIdx As Short
  Dim modelIdx As Short
  Dim CodAcc, UserIdx, J, k, i As Short
  Dim v As Single
  Dim FLDShift As Short
  Public WORK_BOOK(23)()() As String
  Public Enum WorkSheets
    ACCESSORYES
    CERTIF
    CRS_ECM
    CRS_ECM_DBA
    CRSL
    CRSL2
    CRSL_ECM
    CRSL_ECM2
    CRSO
    CRSO2
    DatiTec
    Generale
    GEOM_DAT
    LISTINO
    MTO
    MTO2
    MTL_ECM
    MTL_ECM2
    TEXTS
    TxtIndex
    XLS_FUN_NAMES
    SAB_FR
    FAIR_SK
    ListGen21
    ''' <summary>
    ''' UBOUND equals the last sheet index, 23, so WORK_BOOK and the They list each hold 24 sheets.
    ''' </summary>
    UBOUND = 23
  End Enum


  Sub ReadExcelLanguages()
    Dim TotNumOfLanguages As Integer
    XLS_tb = WORK_BOOK(WorkSheets.XLS_FUN_NAMES)
    ' Row 0 is the header and the languages occupy rows 1 to the upper bound. Index 0 of the three
    ' arrays stays unused.
    TotNumOfLanguages = XLS_tb.GetUpperBound(0)
    ReDim PUBLIC_DEFS.XCEL_LANGS(TotNumOfLanguages)
    ReDim PUBLIC_DEFS.XCEL_LocalRound(TotNumOfLanguages)
    ReDim PUBLIC_DEFS.XCEL_LocalSum(TotNumOfLanguages)
    For RowPos = 1 To TotNumOfLanguages
      PUBLIC_DEFS.XCEL_LANGS(RowPos) = StringFromField(0)
      ' XCEL_LANG_NUM changes only on a match, and the last matching row wins. With no match it
      ' keeps its earlier value.
      If PUBLIC_DEFS.XCEL_LANGS(RowPos) = My_Settings_ExcelLanguage() Then
        PUBLIC_DEFS.XCEL_LANG_NUM = RowPos
      End If
      PUBLIC_DEFS.XCEL_LocalRound(RowPos) = StringFromField(1)
      PUBLIC_DEFS.XCEL_LocalSum(RowPos) = StringFromField(2)
    Next


  End Sub
  Sub CreateLangFile()
    Dim Errore As Boolean
    Dim ErrMessage As String
    Dim i As Short ' indice che tiene conto dei tentativi in caso di crash generato da spreadsheetlight
    ErrMessage = ""

    ' Up to four attempts are made, and the loop stops at the first one without an exception.
    ' Error code 51 is set after all four fail.
    For i = 1 To 4 ' tento un paio di volte la riapertura (a volte non chiude bene il file)
      Try
        Errore = False
        ErrMessage = ""
        ' open the WorkBook page that contains texts in the required language
        TEXTS = WORK_BOOK(WorkSheets.TEXTS)
        ' The language number is used directly as the column index in TEXTS.
        TEXTS_col = PUBLIC_DEFS.Actual_Texts_Field
        RowPos = 1
      Catch ex As System.Exception
        Errore = True
        ErrMessage = ex.ToString
      End Try
      If Not Errore Then
        Exit For
      End If
    Next
    If Errore Then
      PUBLIC_DEFS.ERROR_MESSAGE = ErrMessage
      PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_CODE = 51 '
    Else '
      ' The fallback texts are a second column of the same TEXTS table, read by FramLin when the
      ' main column is empty.
      If PUBLIC_DEFS.ALT_Texts_Field > 0 Then ' se esiste testo alternativo lo apro (mancanza traduzione) 
        TEXTS = WORK_BOOK(WorkSheets.TEXTS)
        TEXTS_ALT_col = PUBLIC_DEFS.ALT_Texts_Field
      End If
    End If

  End Sub

  ''' <summary>
  ''' Converts column letters to a 1-based index. "C" gives 3, "AA" gives 26 + 0 + 1 = 27 and "AB"
  ''' gives 28. Lowercase is accepted.
  ''' </summary>
  Function Col_Idx_Base1(columnName As String) As Short
    columnName = columnName.ToUpper()
    Dim sum As Short = 0
    Dim PowIdx As Integer = columnName.Length - 1
    For i As Integer = 0 To columnName.Length - 1
      Dim cVal As Integer = (Asc(columnName(i)) - 64)
      Dim iPow As Integer = 0
      If PowIdx = 0 Then
        iPow = cVal - 1
      Else
        If (cVal = 0) Then
          iPow = 26 * PowIdx
        Else
          iPow = cVal * 26 * PowIdx
        End If
      End If
      sum += iPow
      PowIdx -= 1
    Next
    Return sum + 1
  End Function


  Sub OpenFrames()
    Dim Lin As String
    Dim i, j As Short

    '-----------------------
    ' OPEN TEXTS FRAMES
    PUBLIC_DEFS.IsLangItalian = False
    Dim LanguageSelection As Short = PUBLIC_DEFS.Actual_Texts_Field
    ' Language numbers 2, 13 and 21 count as Italian.
    If LanguageSelection = 2 Then PUBLIC_DEFS.IsLangItalian = True
    If LanguageSelection = 21 Then PUBLIC_DEFS.IsLangItalian = True
    If LanguageSelection = 13 Then PUBLIC_DEFS.IsLangItalian = True

    Dim FactorIdx As Short = 0
    ' Later checks override earlier ones, and FAIR overrides all. The same index selects both the
    ' price factor and the currency, so the two arrays must stay parallel.
    If IsUser("GARREREL") AndAlso LanguageSelection = 4 Then FactorIdx = 5

    If IsUser("JALRAREL") AndAlso LanguageSelection = 13 Then FactorIdx = 3
    If IsUser("JALRAREL") AndAlso LanguageSelection = 14 Then FactorIdx = 4
    If IsUser("JALRAREL") AndAlso LanguageSelection = 15 Then FactorIdx = 7

    If IsUser("FAIR") Then FactorIdx = 1

    PUBLIC_DEFS.FattPrezzo = PUBLIC_DEFS.PriceFactorVals(FactorIdx)
    PUBLIC_DEFS.Valuta = PUBLIC_DEFS.CurrencyNames(FactorIdx)

    FrameParm(37) ' 'FAIR SELECTION MODULE
    For i = 1 To 6 ' executive models texts
      Lin = FramLin()
      j = InStr(Lin, "=") + 1
      ' N.B.: je 2eme en principe solo la 1°
      If j <= 1 Then j = 6
      PUBLIC_DEFS.ExecNam(i) = RTrim(Mid(Lin, j))
    Next
    ' 'SK MODULE
    FrameParm(1)
    ' The first line of the frame is skipped, and so is the line between the two option lists.
    Lin = FramLin()
    For i = 1 To 4 ' executive  models
      ExecNamSK_4_options(i) = FramLin()
    Next
    Lin = FramLin()
    For i = 1 To 2 ' executive  models
      ExecNamSK_2_options(i) = FramLin()
    Next

  End Sub
  Sub FrameParm(ByRef FramCode As Short)
    ' ricerca codice di inizio per frame selezion.
    If TEXTSINDEX Is Nothing Then TEXTSINDEX = WORK_BOOK(WorkSheets.TxtIndex)
    ActualFramNum = FramCode
    ' Column 2 of TxtIndex row FramCode + 1 holds the first TEXTS row of the group. The next row's
    ' start minus 1 is the group's last row. TxtIndex is loaded once and kept.
    TextsActualPos = CShort(TEXTSINDEX(FramCode + 1)(2))
    StartOfNextTextGrup = CShort(TEXTSINDEX(FramCode + 2)(2) - 1)
  End Sub
  Function FramLin() As String
    ' Reading stops only at the end of TEXTS, not at StartOfNextTextGrup, so callers must read
    ' exactly the group's line count.
    If TextsActualPos > TEXTS.GetUpperBound(0) Then
      FramLin = "eof"
      Exit Function
    End If

    Dim y = TEXTS(TextsActualPos)(TEXTS_col)
    If y = "" AndAlso PUBLIC_DEFS.ALT_Texts_Field > 0 Then
      y = TEXTS(TextsActualPos)(TEXTS_ALT_col) ' se manca testo, aggiungo traduzione 
    End If
    FramLin = y
    TextsActualPos += 1

  End Function

  Function CCN_STD_SPEED(SpeedIdx As Short, mdIdx As Short, CoilType As Short) As Short
    ' ritorna velocita' standard/speciale di ventilazione per modello CCN

    Dim CoilIdx = GiveXLS_COIL_IDX(6, 2, CoilType)
    CCN_STD_SPEED = CCN_standard_speed(SpeedIdx, mdIdx, CoilIdx)
    ' For MELREMEX with special speed, the special value replaces the standard one, which is still
    ' computed first.
    If IsUser("MELREMEX") AndAlso Is_Melremex_Special_Speed() Then
      CCN_STD_SPEED = CCN_special_speed(SpeedIdx, mdIdx, CoilIdx)

    End If

  End Function

#Region "SAB_READ_XLSX"
  Private Sub READ_THE_WHOLE_SHARED_STRING_TABLE(Spreadsheet_document As SpreadsheetDocument)
    Dim workbookPart As WorkbookPart = Spreadsheet_document.WorkbookPart
    Dim SharedStringTable As SharedStringTablePart = workbookPart.SharedStringTablePart
    ' The array gets one slot more than the item count. Items are stored in table order, which is
    ' the order the cell indexes refer to.
    ReDim Shared_String_Array(SharedStringTable.SharedStringTable.Elements(Of SharedStringItem).Count)
    Dim IDX As Integer = 0
    ' turn opensmlpack per leggere la tabella delle stringhe condivise
    For Each part As DocumentFormat.OpenXml.OpenXmlElement In SharedStringTable.SharedStringTable.ChildElements

      ' decodifico il valore della stringa associata alla stringItem i-esima
      Shared_String_Array(IDX) = part.InnerText
      IDX += 1
    Next

  End Sub
  Public Shared_String_Array As String() ' tabella stringhe condivise per tempi lettura veloci
  Sub READ_WORKBOOK()
    Dim XLS_item As String = ""
    For Each ResName As String In Assembly.GetExecutingAssembly.GetManifestResourceNames
      ' Takes the first resource whose name contains SAB.XLSX, ignoring case.
      If ResName.ToUpper.Contains("SAB.XLSX") Then
        XLS_item = ResName
        Exit For
      End If
    Next
    ' Entry order must match the WorkSheets enum, because WORK_BOOK(i) is filled by position.
    ' Sheet names may differ from the enum names (CRS-ECM-DBA, LISTINO_SAB_FR). The part after "|"
    ' is the cell that holds that sheet's area descriptor.
    Dim They As String() = {
      "ACCESSORYES|C1",
      "CERTIF|B1",
      "CRS_ECM|B1",
      "CRS-ECM-DBA|A1",
      "CRSL|B1",
      "CRSL2|A1",
      "CRSL_ECM|B1",
      "CRSL_ECM2|A1",
      "CRSO|B1",
      "CRSO2|A1",
      "DatiTec|B1",
      "Generale|A1",
      "GEOM_DAT|S1",
      "LISTINO|B1",
      "MTO|B1",
      "MTO2|A1",
      "MTL_ECM|B1",
      "MTL_ECM2|A1",
      "TEXTS|B1",
      "TxtIndex|B1",
      "XLS_FUN_NAMES|B1",
      "LISTINO_SAB_FR|B1",
      "FAIR_SK|B1",
      "ListGen21|B1"
    }


    Dim i As Integer
    Dim CurRowIdx, colIdx, InternalColIdx As Integer ' Questi usano indici che PARTONO da 0
    Dim ActualSheetId As String
    Using XLS_Stream As Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream(XLS_item)
      Using Spreadsheet_document As SpreadsheetDocument = SpreadsheetDocument.Open(XLS_Stream, False)
        ' This must run before any sheet is read, because shared-string cells hold only an index
        ' into this table.
        READ_THE_WHOLE_SHARED_STRING_TABLE(Spreadsheet_document)
        Dim workbookPart As WorkbookPart = Spreadsheet_document.WorkbookPart

        'For each XLS work sheet
        '############################################
        For i = 0 To WorkSheets.UBOUND
          Dim SheetFields As String() = They(i).Split(New Char() {"|"c})
          Dim SheetName As String = SheetFields(0)
          Dim sheet = (From s In workbookPart.Workbook.Descendants(Of Sheet)() Where s.Name = SheetName).FirstOrDefault()
          Dim worksheetPart As WorksheetPart = workbookPart.GetPartById(sheet.Id)
          Dim ActualCellRef As String = SheetFields(1)
          Dim cell = (From c In worksheetPart.Worksheet.Descendants(Of Cell)() Where c.CellReference = ActualCellRef).FirstOrDefault()

          ActualSheetId = cell.InnerText

          ' A text descriptor is stored as a shared-string index and is resolved through the
          ' table.
          If cell.DataType.Value = CellValues.SharedString Then
            ActualSheetId = Shared_String_Array(Integer.Parse(ActualSheetId))
          End If

          Dim Hdrs As String() = ActualSheetId.Split(New Char() {"|"c})
          For ii As Short = 0 To Hdrs.GetUpperBound(0)
            Hdrs(ii) = Trim(Hdrs(ii))
          Next
          ' The descriptor cell holds "firstCol|lastCol|firstRow|lastRow". For "B|D|3|10" the
          ' table gets 8 rows and 3 columns, and cell C5 lands at (2)(1).
          Dim Col1 As Integer = Col_Idx_Base1(Hdrs(0))
          Dim Col2 As Integer = Col_Idx_Base1(Hdrs(1))
          Dim Row1 As Integer = CInt(Hdrs(2))
          Dim Row2 As Integer = CInt(Hdrs(3))
          Dim cells = worksheetPart.Worksheet.Descendants(Of Cell)()
          Dim FirstColIdx As Integer = Col2 - Col1
          Dim FirstRowIdx As Integer = Row2 - Row1


          ' Allocate rows and colum of zerooooooos depending on the Xls area
          ' used to classify data collected from the whole excel table
          Dim ReturnWorkSheet(FirstRowIdx)() As String
          For k As Integer = 0 To FirstRowIdx
            ' Prefilled with "" so cells missing from the sheet read as empty strings, not
            ' Nothing.
            ReturnWorkSheet(k) = Enumerable.Repeat("", FirstColIdx + 1).ToArray()
          Next
          Dim charsToTrim() As Char = "0123456789".ToCharArray()
          Dim searchResult As Integer
          Dim Hdr As String
          Dim Rig As Integer
          ' Col1 = I number of the first column, so that after referencing
          '        this number to 0, we also know how many columns are available 
          '        into the excel area that I want to catch
          ' GO and catch n columns :
          '###################################################################
          For Each AreaCell As Cell In cells
            Hdr = CStr(AreaCell.CellReference)
            searchResult = Hdr.IndexOfAny(charsToTrim)
            colIdx = Col_Idx_Base1(Hdr.Substring(0, searchResult))
            Rig = Integer.Parse(Hdr.Substring(searchResult))
            CurRowIdx = Rig - Row1

            ' set the column number to zero and check if is smaller than zero
            InternalColIdx = colIdx - Col1
            ' The loop walks every cell of the sheet and skips those outside the descriptor area.
            If InternalColIdx < 0 Then Continue For
            If InternalColIdx > FirstColIdx Then Continue For

            If CurRowIdx >= 0 AndAlso CurRowIdx <= FirstRowIdx AndAlso AreaCell.ChildElements.Count <> 0 Then
              If AreaCell.DataType IsNot Nothing AndAlso AreaCell.DataType.Value = CellValues.SharedString Then
                ReturnWorkSheet(CurRowIdx)(InternalColIdx) = Shared_String_Array(Integer.Parse(AreaCell.InnerText))
              Else
                ' Cell values that are not shared strings use the
                ' cellValue.InnerText of the cell to get the value of the cell
                If AreaCell.CellValue Is Nothing Then
                  ReturnWorkSheet(CurRowIdx)(InternalColIdx) = AreaCell.InnerText
                Else
                  ReturnWorkSheet(CurRowIdx)(InternalColIdx) = AreaCell.CellValue.InnerText
                End If
              End If
              ' For DRAVIRIA, texts pass through SUBST as they load, so the stored texts are
              ' already substituted.
              If PUBLIC_DEFS.PROG_USER2 = "DRAVIRIA" AndAlso SheetName = "TEXTS" Then
                ReturnWorkSheet(CurRowIdx)(InternalColIdx) = PUBLIC_DEFS.SUBST(ReturnWorkSheet(CurRowIdx)(InternalColIdx))
              End If
            End If
          Next
          WORK_BOOK(i) = ReturnWorkSheet
        Next
        Spreadsheet_document.Close()
      End Using
    End Using

  End Sub

#End Region
  Private Function StringFromField(ByVal FieldIndex As Short) As String
    ' Reads the row at the module's RowPos, which the caller must set first.
    StringFromField = XLS_tb(RowPos)(FieldIndex)
  End Function

End Module


Module WTAB_ACSRY2

  ' legge in memoria workbook "SAB.XLSX"
  ' e ricerca dati 
  '--------------------------------------------


  Dim XLS_tb As String()()
  Dim RowPos As Short
  Dim J, k, i As Short

  Sub ReadAccessoryTable()
    Dim AccRecNum As Integer

    XLS_tb = WORK_BOOK(WorkSheets.ACCESSORYES)
    PUBLIC_DEFS.AcsryNumOfRec = XLS_tb.GetUpperBound(0)
    ReDim PUBLIC_DEFS.AccLins(PUBLIC_DEFS.AcsryNumOfRec)


    ' Rows 0 and 1 are skipped. Each row must span the highest field read, up to index 81 for
    ' SYROTOR.
    For RowPos = 2 To PUBLIC_DEFS.AcsryNumOfRec
      ' GET DATA OF THE CURRENT ROW OF DATA
      ' ########################################
      GetFileAcsrySAB()

      ' ENTER THE RECORD IN THE DATA TABLE
      '#########################################

      AccRecNum = PUBLIC_DEFS.AccLin.INTERNAL_CODE - 2
      ' Records land at slot INTERNAL_CODE - 2, whatever their sheet row. Code 50 goes to slot 48.
      ' A code beyond the current bound grows the array.
      If AccRecNum > UBound(PUBLIC_DEFS.AccLins) Then ' This record has a bigger code, need to increase the array
        ReDim Preserve PUBLIC_DEFS.AccLins(AccRecNum)
        PUBLIC_DEFS.AccLins(AccRecNum) = PUBLIC_DEFS.AccLin
      Else ' New record has smaller code fit in the hole of an older record with no data
        If AccRecNum >= 1 Then ' New record has smaller code fit in the hole of an older record with no data
          If PUBLIC_DEFS.AccLins(AccRecNum).INTERNAL_CODE <= 0 Then
            PUBLIC_DEFS.AccLins(AccRecNum) = PUBLIC_DEFS.AccLin
          End If
        End If
      End If
    Next '''''''''
    ' NB L'ultimo acc ha codice  999 c'e' o meno ? 
    ' e' piu' sicuro loopare come segue: 
    PUBLIC_DEFS.AcsryNumOfRec = UBound(PUBLIC_DEFS.AccLins) 'NB si suppone che ultimo ABS.ACC CODE IS HIGHER == 999 ? 
    PUBLIC_DEFS.NumAcc = PUBLIC_DEFS.AcsryNumOfRec
  End Sub

  Private Sub GetFileAcsrySAB()
    Dim m, a, GARREREL_TAGS, RENSANEX_TAGS, SYTANIX_TAGS As String
    Dim ACC_DESCR_Field, j As Short
    PUBLIC_DEFS.ACC_DESCR_Field_ALT = 0

    'initialize the TAG variables
    'to "" since  only length >0 will be DISPLAYED 
    GARREREL_TAGS = UCase(StringFromField(25))
    RENSANEX_TAGS = ""
    m = ""
    SYTANIX_TAGS = ""
    ' "[SK]!RC[-2]=""F"
    If GARREREL_TAGS = "F" Then RENSANEX_TAGS = "F"
    If InStr(GARREREL_TAGS, "S") <> 0 Then RENSANEX_TAGS = "S"
    If InStr(GARREREL_TAGS, "L") <> 0 Then m = "L"
    If InStr(GARREREL_TAGS, "R") <> 0 Then SYTANIX_TAGS = "R"

    ' The field names cross the tag variables: GARREREL gets "F" or "S", sytanix gets "L" and
    ' rensanex gets "R". "S" overrides "F", and "F" is set only when the whole cell is exactly "F".
    AccLin.GARREREL = RENSANEX_TAGS
    AccLin.sytanix = m
    AccLin.rensanex = SYTANIX_TAGS ' 
    ' nb As2T_CRC and 4T + 3 new parameters would go to
    ' getfilesabsizesandmodels() because if we do not find the coil
    ' index we want to write the sizes element of the coil with 3 zeroes i.e.  "000  000  000"
    AccLin.INTERNAL_CODE = CShort(ValFromField(0))
    AccLin.SERIE = StringFromField(1)
    AccLin.SIGLA = StringFromField(2)

    ' ################################################
    AccLin.Sizes2T_CRT = StringFromField(6)
    AccLin.Sizes2T_CRR = StringFromField(7)
    AccLin.Sizes2T_SLIM = StringFromField(8)

    AccLin.Sizes2T_CRC = StringFromField(9)
    AccLin.Sizes4T_CRT = StringFromField(10)
    AccLin.Sizes4T_SLIM = StringFromField(11)

    AccLin.Sizes4T_CRC = StringFromField(12)
    AccLin.Prezzo = StringFromField(26)
    AccLin.prezzo2 = StringFromField(27)
    AccLin.prezzo3 = StringFromField(28)
    AccLin.PriceJalrarel = StringFromField(29)

    AccLin.PriceCMLSpanish = StringFromField(30) 'N.B. for SAMSUB Price = "spanish"

    ' ################################################
    AccLin.SIZE1 = StringFromField(13)
    AccLin.SIZE2 = StringFromField(14)
    AccLin.SIZE1CRR = StringFromField(15)
    AccLin.SIZE2CRR = StringFromField(16)
    AccLin.SIZE1FSL = StringFromField(17)
    AccLin.SIZE2FSL = StringFromField(18)
    AccLin.SIZE1SK = StringFromField(19)
    AccLin.SIZE2SK = StringFromField(20)
    ' ################################################
    AccLin.VERS = StringFromField(5)

    If IsUser("GARRINIX") Then
      a = StringFromField(3)
      If Trim(a) <> "" Then AccLin.SIGLA = a
    End If

    If IsUser("JALRAREL") Then
      AccLin.SIGLA_USER = StringFromField(32)
    End If
    AccLin.ORDINAM = StringFromField(35)

    AccLin.SIZE1MT = StringFromField(21)
    AccLin.SIZE2MT = StringFromField(22)
    AccLin.SIZE1CCN = StringFromField(23)
    AccLin.SIZE2CCN = StringFromField(24)

    AccLin.IsForMelremex = StringFromField(33)

    If IsUser("QUAVEVEL") Then
      AccLin.SIGLA_USER = StringFromField(34)
    End If

    AccLin.PARTE = StringFromField(4)

    ' Column 31 holds "SIGLA/PARTE" and is split at the first slash. "AB12/Filter kit" gives SIGLA
    ' "AB12" and PARTE "Filter kit". Without a slash both stay as read.
    If IsUser("RENSALIO OEM") Then
      a = Trim(StringFromField(31))
      If a <> "" Then
        j = InStr(a, "/")
        If j > 0 Then
          AccLin.PARTE = Trim(Mid(a, j + 1))
          AccLin.SIGLA = Left(a, j - 1)
        End If
      End If
    End If

    If IsUser("MILAZO") Then
      AccLin.PARTE = StringFromField(75) + " - " + StringFromField(76)
      AccLin.Prezzo = StringFromField(77)
    End If

    If IsUser("MELREMEX") Then
      AccLin.SIGLA_USER = StringFromField(79)
      ' This runs after the GARRINIX and RENSALIO overrides, so the bracketed fallback shows the
      ' code as those overrides left it.
      If AccLin.SIGLA_USER = "" Then
        AccLin.SIGLA_USER = "[" + AccLin.SIGLA + "]"
      End If

      AccLin.Prezzo = StringFromField(78)
      AccLin.PARTE = StringFromField(80)
    End If


    If IsUser("SYROTOR") Then
      AccLin.SIGLA_USER = StringFromField(72)
      AccLin.PARTE = StringFromField(71)
      AccLin.Price_SYROTOR_D = StringFromField(73)
      AccLin.prezzo2 = StringFromField(81)

    End If

    ACC_DESCR_Field = 36
    Select Case PUBLIC_DEFS.Actual_Texts_Field
      Case 3 ' =german
        ACC_DESCR_Field = 38
      Case 4 ' =french  
        ACC_DESCR_Field = 39
      Case 2 ' =italian  
        ACC_DESCR_Field = 37
      Case 5 ' =spanish
        ACC_DESCR_Field = 40
      Case 6 ' =czech
        ACC_DESCR_Field = 41

      Case 7 ' =hungarian
        ACC_DESCR_Field = 42

      Case 8 ' =polish
        ACC_DESCR_Field = 59

      Case 9 ' =romanian
        ACC_DESCR_Field = 60

      Case 10 ' =serbian
        ACC_DESCR_Field = 51
      Case 15 ' =greek
        ACC_DESCR_Field = 61
      Case 16 ' =croatian
        ACC_DESCR_Field = 64
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 39
      Case 17 ' =slovakian
        ACC_DESCR_Field = 65
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 40

      Case 13 ' = korean
        ACC_DESCR_Field = 62
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 37

      Case 14 ' = slovenian
        ACC_DESCR_Field = 63
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 36

      Case 18 ' =thai
        ACC_DESCR_Field = 66
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 38

      Case 11 ' =portuguese
        ACC_DESCR_Field = 43

      Case 12 ' =russian
        ACC_DESCR_Field = 44

      Case 19 ' bulgarian
        ACC_DESCR_Field = 45
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 36
      Case 20 ' turkish
        ACC_DESCR_Field = 46
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 36
      Case 21 ' chinese
        ACC_DESCR_Field = 47
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 37
      Case 22 ' chinese
        ACC_DESCR_Field = 48
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 40
      Case 23 ' chinese
        ACC_DESCR_Field = 49
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 38
      Case 24 ' chinese
        ACC_DESCR_Field = 50
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 39
      Case 26 ' slovenian surce #2
        ACC_DESCR_Field = 51
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 36
      Case 25 ' romanian  
        ACC_DESCR_Field = 41
      Case 27 ' chinese
        ACC_DESCR_Field = 52
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 39
      Case 28 ' slovenian
        ACC_DESCR_Field = 53
        PUBLIC_DEFS.ACC_DESCR_Field_ALT = 36
      Case 29 ' romanian  
        ACC_DESCR_Field = 41
    End Select
    ' For MELREMEX this block replaces the column chosen above. Its Case Else sets fallback column
    ' 36 for every other language.
    If IsUser("MELREMEX") Then
      Select Case PUBLIC_DEFS.Actual_Texts_Field
        Case 31 ' GIAPPONESE
          ACC_DESCR_Field = 54
          PUBLIC_DEFS.ACC_DESCR_Field_ALT = 36
        Case 38 ' CROATIAN_MONTENEGRIN
          ACC_DESCR_Field = 55
        Case 34 ' RUSSIAN_2
          ACC_DESCR_Field = 58
          PUBLIC_DEFS.ACC_DESCR_Field_ALT = 39
        Case 33 ' HUNGARIAN_2
          ACC_DESCR_Field = 57
          PUBLIC_DEFS.ACC_DESCR_Field_ALT = 38
        Case 32 ' CHINESE_UK
          ACC_DESCR_Field = 56
          PUBLIC_DEFS.ACC_DESCR_Field_ALT = 37
        Case Else
          ACC_DESCR_Field = 54
          PUBLIC_DEFS.ACC_DESCR_Field_ALT = 36
      End Select
    End If
    ' These fixed languages override both selections above, but they keep any fallback column
    ' already set.
    If PUBLIC_DEFS.Actual_Texts_Field = 30 Then
      ACC_DESCR_Field = 67
      PUBLIC_DEFS.ACC_DESCR_Field_ALT = 36
    End If
    ' prisma surce = 45 ; 
    If PUBLIC_DEFS.Actual_Texts_Field = 45 Then ' Norway1
      ACC_DESCR_Field = 68
    End If
    If PUBLIC_DEFS.Actual_Texts_Field = 46 Then ' Norway2
      ACC_DESCR_Field = 69
    End If
    If PUBLIC_DEFS.Actual_Texts_Field = 65 Then ' BOSNIA_accent
      ACC_DESCR_Field = 70
    End If
    ' OS LITHUANIANO UKR
    If PUBLIC_DEFS.Actual_Texts_Field = 63 Then ' UKRANIAN cyrillic
      ACC_DESCR_Field = 74
    End If
    ' # Uzbek south
    If PUBLIC_DEFS.Actual_Texts_Field = 62 Then ' 
      ACC_DESCR_Field = 37 'italiano
    End If
    ' # Uzbek north
    If PUBLIC_DEFS.Actual_Texts_Field = 64 Then ' 
      ACC_DESCR_Field = 39
    End If
    ' AZERI 
    If PUBLIC_DEFS.Actual_Texts_Field = 61 Then ' 
      ACC_DESCR_Field = 36
    End If
    AccLin.DESCR = StringFromField(ACC_DESCR_Field)

    ' The fallback column is read only when the chosen one is blank after trimming.
    ' ACC_DESCR_Field_ALT is reset to 0 at the start of each row.
    If PUBLIC_DEFS.ACC_DESCR_Field_ALT > 0 _
    AndAlso Trim(AccLin.DESCR) = "" Then
      ' gestione campo reserva

      AccLin.DESCR = StringFromField(PUBLIC_DEFS.ACC_DESCR_Field_ALT)
    End If

    ' GENERALE38, TEST TEXT IS CADUTO SU 3 RIGHE 
    AccLin.RowPos = RowPos
  End Sub

  Private Function StringFromField(ByVal FieldIndex As Short) As String
    StringFromField = XLS_tb(RowPos)(FieldIndex)
  End Function


  Private Function ValFromField(ByVal FieldIndex As Short) As Double
    ValFromField = Val(XLS_tb(RowPos)(FieldIndex))
  End Function


End Module
