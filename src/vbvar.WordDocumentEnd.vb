' Finishes a generated Word report for the current position and supplies helper text for its rows.
' Give_Dimensions fills one description/value/note row depending on the user and product family.
' The smaller helpers adjust currency text, trim the shared string F and map the filter and
' connection options to a version description. WORD_END_DOC runs last: it adds the drawing page,
' writes the header and footer, then either shows Word or prints, closes and quits it. Afterwards
' it clears the shared Application, ThisDocument, Selection and WdRng references and revokes
' MessageFilter, so no WORD_ routine can run after it.
Partial Module vbvar




    ''' <summary>
    ''' Resets all three outputs first, so any output a branch does not set stays empty. The final
    ''' Else also clears DESCR, which leaves the whole row blank.
    ''' </summary>
    Private Sub Give_Dimensions(ByRef DESCR As String, ByRef VALUE As String, ByRef NOTE As String)

        DESCR = "Dimensions (mm) Width, Depth, Height"

        NOTE = ""
        VALUE = ""
        ' OEM users get H_DIMENSION. MELREMEX users with these families get the size-specific
        ' dimension.
        If ((IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM() Or IS_CVP() Or IS_CVP_ECM() Or IS_MTL() Or IS_MTL_ECM())) Or IsUser("OEM")) Then
            ' The note is set only in this first branch. For example, a CRC family with Esec = 5
            ' gets "(Without feet)", while Esec = 3 leaves NOTE empty.
            If (IS_CRC() Or IS_CRC_ECM() Or IS_CRT() Or IS_CRTECM()) Then
                If (Esec = 1 Or Esec = 5 Or Esec = 2) Then
                    NOTE = "(Without feet)"
                End If
            ElseIf IS_SK() Or IS_SKECM() Then
                NOTE = "(Without grid)"
            End If

            If IsUser("MELREMEX") Then
                VALUE = FC(FanType).SZ(mdIdx).DIMENSION
            Else
                VALUE = H_DIMENSION
            End If
            Exit Sub
        ElseIf (IsUser("MELREMEX") And (IS_CCN() Or IS_CCN_ECM())) Then
            VALUE = H_DIMENSION
            Exit Sub
        ElseIf (IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM())) Then
            VALUE = H_DIMENSION
            Exit Sub

        ElseIf (IsUser("MELREMEX") And (IS_SK() Or IS_SKECM())) Then
            VALUE = H_DIMENSION
            Exit Sub
        Else
            DESCR = ""
            VALUE = ""
            NOTE = ""
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Only CURRENCY_CODE 1 changes the text, so "Price (€)" becomes "Price (CHF)". Any other code
    ''' returns the input unchanged.
    ''' </summary>
    Private Function REPLACE_CARRENCY_SYMBOLS(ByVal A As String) As String
        If CURRENCY_CODE = 1 Then
            A = A.Replace("(€)", "(CHF)")
            A = A.Replace("€", "CHF")
        End If

        Return A
    End Function

    ''' <summary>
    ''' Cuts the shared F at its first "|", so "ABC|12" becomes "ABC". A string with no "|", or one
    ''' that starts with it, is left whole. The shared i is overwritten as a side effect.
    ''' </summary>
    Private Sub Pulisci()
        i = InStr(F, "|")
        If (i > 1) Then F = Left(F, i - 1)
    End Sub



    ''' <summary>
    ''' Builds the index as Filter*2 + Connection_Side, so Filter 1 with Connection 0 gives 2. Any
    ''' pair outside 0/1 leaves VERS at its default of 0.
    ''' </summary>
    Private Function VERSIONS_CRS_MELREMEX() As String

        Dim POS As Short
        Dim FILTER As Short
        Dim CONNECTION As Short
        Dim VERS As Short

        POS = ActualPos
        FILTER = inp(POS).Filter
        CONNECTION = inp(POS).Connection_Side

        If (FILTER = 0 And CONNECTION = 0) Then VERS = 0
        If (FILTER = 0 And CONNECTION = 1) Then VERS = 1
        If (FILTER = 1 And CONNECTION = 0) Then VERS = 2
        If (FILTER = 1 And CONNECTION = 1) Then VERS = 3

        VERSIONS_CRS_MELREMEX = DescrOfVERSIONS_CRS_MELREMEX(VERS)

    End Function

    Private Sub WORD_END_DOC()


        ' LOGO

        If Not IsUser("MELREMEX") Then WORD_Add_Picture()

        WORD_HeaderFooter()

        ' The visible path hands the open document to the user and restores screen updating and
        ' alerts.
        If OutType = OUT_TYPE.MS_WORD_VISIB Then
            Dim wh As Integer = 3
            Dim Unit As Integer = 1
            Selection.GoTo(wh, Unit)
            Application.Visible = True
            Application.ScreenUpdating = True
            Application.DisplayAlerts = -1
        Else

            System.Windows.Forms.Application.DoEvents()
            Application.Application.PrintPreview = False

            Dim Range As Integer = 0
            Dim pages As Integer = 0
            Dim pagetype As Integer = 0
            ' With Background:=False, the call does not return while Word is still printing in the
            ' background.
            ThisDocument.PrintOut(Background:=False, Append:=False, Range:=Range, Item:=pages, Copies:=1, PageType:=pagetype, PrintToFile:=False, ManualDuplexPrint:=False)

            ' Pumps messages for about one second before closing, and again before quitting.
            Dim Time As Double = DateAndTime.Timer + 1
            While (DateAndTime.Timer < Time)
                System.Windows.Forms.Application.DoEvents()
            End While
            Dim SaveChanges As Integer = 0
            ThisDocument.Close(SaveChanges)

            Time = DateAndTime.Timer + 1
            While (DateAndTime.Timer < Time)
                System.Windows.Forms.Application.DoEvents()
            End While
            Dim Do_Not_Save_Changes As Integer = 0
            Application.Application.Quit(Do_Not_Save_Changes)
        End If

        ' Both paths end here, so the shared Word objects are released whether Word was shown or
        ' closed.
        Application = Nothing
        ThisDocument = Nothing
        Selection = Nothing
        WdRng = Nothing
        MessageFilter.Revoke()

    End Sub





    Private Sub WORD_Add_Picture()
        ' Nothing is added for an accessory selection, when StampoDISE is off, or when no drawing
        ' file name is returned.
        If AccesoriesSelection Then Exit Sub
        If InOff.StampoDISE = FALSE Then Exit Sub
        b = Get_Drawing_File_Name()

        If b = "" Then Exit Sub
        Dim PictureFile As String = b
        ' Names containing "PELNEDOR." are embedded resources. They are extracted to DRAWING.jpg
        ' in the user's application-data folder, overwriting any earlier copy; WORD_HeaderFooter
        ' writes to the same name in upper case.
        If PictureFile.Contains("PELNEDOR.") Then
            Dim s As System.IO.Stream
            s = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(PictureFile)
            Dim bmp As Bitmap = New Bitmap(s)
            PictureFile = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "DRAWING.jpg")
            bmp.Save(PictureFile, Imaging.ImageFormat.Jpeg)
            bmp.Dispose()
            s.Dispose()
        Else
            If System.IO.File.Exists(PictureFile) = False Then Exit Sub
        End If
        ' Moves to the end of the document and adds a paragraph, the break in BreakType and
        ' another paragraph before inserting the picture.
        Selection.EndOf(wdStory, wdMove)
        Dim Count As Integer = 0
        Selection.Collapse(Direction:=Count)
        Selection.TypeParagraph()
        Selection.TypeText(" ")

        Dim BreakType As Integer = 7
        Selection.InsertBreak(BreakType)
        Selection.TypeParagraph()
        Selection.TypeText(" ")


        Dim pw As Single = ThisDocument.PageSetup.PageWidth
        Dim lm As Single = ThisDocument.PageSetup.LeftMargin
        Dim rm As Single = ThisDocument.PageSetup.RightMargin
        ' Usable width is the page minus both margins; for example, 595 - 56 - 56 = 483.
        Dim x As Single = pw - lm - rm

        Dim ph As Single = ThisDocument.PageSetup.PageHeight
        Dim tm As Single = ThisDocument.PageSetup.TopMargin
        Dim bm As Single = ThisDocument.PageSetup.BottomMargin
        Dim y As Single = ph - bm - tm


        ' The picture is not linked, is saved with the document, and is stretched to the whole
        ' usable area from 0,0.
        ThisDocument.Shapes.AddPicture(PictureFile, False, True, 0F, 0F, x, y)

        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=Count)
        Selection.TypeParagraph()

        ' The trailing break is skipped for the last position, so the document does not end with
        ' an empty page.
        If ActualPos <> InOff.NumOfPositions Then
            Selection.InsertBreak(BreakType)
        End If

    End Sub


    Private Sub WORD_HeaderFooter()


        Dim LOGO As String = ""
        Dim w As Single
        Dim h As Single
        ' Each user branch picks a logo and its size. Two users get no logo, and any other user
        ' loads logo.bmp from the current directory.
        If IsUser("JALRAREL") Then
            If PROG_USER2 = "DRAVIRIA" Then
                LOGO = "PELNEDOR.logo DRAVIRIA.jpg"
                w = 117
                h = 43
            Else
                LOGO = "PELNEDOR.MarchioJALRAREL-1.jpg"
                w = 124
                h = 42
            End If
        ElseIf IsUser("QUAVEVEL") Then
            LOGO = "PELNEDOR.logo.bmp"
            w = 102
            h = 37.5
        ElseIf IsUser("MELREMEX") Then
            LOGO = "PELNEDOR.LOGO_MELREMEX.jpg"
            w = 150
            h = 50.25
        ElseIf IsUser("GARRINIX") Then
            LOGO = "PELNEDOR.Logo_Obrevel.jpg"
            w = 140
            h = 29.2
        ElseIf IsUser("SYROTOR") Then
            LOGO = "PELNEDOR.Syrotor.jpg"
            w = 75
            h = 21.760798
        ElseIf IsUser("MILAZO") Then
            LOGO = "PELNEDOR.HO_Logo_4c_rot.jpg"
            w = 80
            h = 28.4
        ElseIf IsUser("GARREREL") Then
            LOGO = "PELNEDOR.LOGO_CATALOGO.JPG"
            w = 75
            h = 42.5

        ElseIf IsUser("RENSALIO OEM") Then
            LOGO = ""
        ElseIf IsUser("FAIR") Then
            LOGO = ""
        Else
            LOGO = CurDir() & "\logo.bmp"
            w = 29.25
            h = 48.5
        End If
        Dim line As String
        Dim Temp As Short = 39
        FrameParm(Temp)
        line = "                   " & FramLin()
        line = line & " " & InOff.NumOff & "  "

        ' Blanks the leading text and offer number with spaces of the same length, so the field
        ' after it keeps its place.
        If IsUser("GARRINIX") Then line = Space(Len(line))

        line = line & "    " & FramLin() & " "

        Dim thisSection As Integer = 1
        Dim pageObj As Object = ThisDocument.Sections(1).Headers(thisSection)
        Dim From As Integer = 2
        Dim range As Object

        range = pageObj.Range
        With range.ParagraphFormat
            .Alignment = From

        End With
        With range.Font
            .Size = 12
            .Bold = True
            .Italic = True
        End With
        range.Text = line  ' instruction also re-send cursor at the beginning and in this way the logo go at the end of the line
        range.Collapse(0)

        ' If the field cannot be added, the error is shown and the header is still finished.
        Try
            range.Fields.Add(range, 33)
        Catch E As Exception
            MsgBox(E.ToString())
        End Try

        pageObj.Range.Move(6)
        pageObj.Range.insertAfter(" -")



        ' Only disk paths are checked for existence; embedded resource names skip the Dir$ test.
        If Not LOGO.Contains("PELNEDOR.") And LOGO <> "" And Dir$(LOGO) = "" Then
            MsgBox("image file missing")
        ElseIf LOGO <> "" Then

            If LOGO.Contains("PELNEDOR.") Then
                Dim s As System.IO.Stream
                s = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(LOGO)
                Dim bm As Bitmap = New Bitmap(s)
                ' The logo resource overwrites the same DRAWING file used by WORD_Add_Picture,
                ' which ran earlier.
                LOGO = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "DRAWING.JPG")
                bm.Save(LOGO, System.Drawing.Imaging.ImageFormat.Jpeg)
                bm.Dispose()
                s.Dispose()
            End If

            pageObj.Shapes.AddPicture(LOGO, False, True, 0, 0, w, h)
        End If


        ' A partire da qui sotto vado a formattare il piede

        thisSection = 2
        Dim pageObj2 As Object = ThisDocument.Sections(1).Headers(thisSection)
        pageObj2.Range.ParagraphFormat.Alignment = 2

        WORD_PRINT_FOOT_NOTE()


        ' LOGO now holds either the extracted file or the disk path, so the second header gets the
        ' same image only if that file exists.
        If LOGO <> "" AndAlso Dir$(LOGO) <> "" Then
            pageObj2.Shapes.AddPicture(LOGO, False, True, 0, 0, w, h)
        End If

    End Sub


End Module
