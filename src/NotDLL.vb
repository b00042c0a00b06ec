' Gathers application-level helpers: a progress form that a running calculation can update and
' interrupt, opening and reading saved project files, the window title, and small drawing, string,
' fade and file-lock utilities. ReadCalcData drives the project load. It first calls OpenArchDat
' to open ProjArchiv on file number 1, then reads the offer header and two records per position.
' Older per-speed records are upgraded through TRASFER_VALUES. Failures are signalled by setting
' Parm.PressedKey to 10, which callers test after each call.
Imports System
Imports System.Windows.Forms


Module NotDLL
    '----------------------------------------------------------------------------
    'This file will contains subroutines and definitions not contained in the DLL
    '(either located here or in FanCoil project)
    '-----------------------------------------------------------------------------
    Public My_Settings As New My_Settings_BASE


    '**************
    Public Sub Load_PROGRESS_OF_CALC(Optional ShowButtons As Boolean = True)
        ' Must be set before Show so the form can lay out its buttons when it appears.
        PROGRESS_OF_CALC.ShowButtons = ShowButtons

        PROGRESS_OF_CALC.Show()
        PROGRESS_OF_CALC.BringToFront()
        ' Lets the form paint before the caller starts a long calculation loop that would
        ' otherwise block the message pump.
        Application.DoEvents()

    End Sub
    '************************************************
    'UPDATE LOADING FORM / PROGRESS BAR
    '************************************************
    Public Function Update_PROGRESS_OF_CALC(ByRef ProgressText As String) As Boolean

        ' The caller should stop its loop when this returns True.
        Update_PROGRESS_OF_CALC = False
        'False: continue
        'True: interrupt

        If ProgressText <> "" Then PROGRESS_OF_CALC.LabelNumCalcs.Text = ProgressText

        ' InterptReq is set by the form; it is cleared here so the next calculation does not stop
        ' at once.
        If PROGRESS_OF_CALC.InterptReq Then
            PROGRESS_OF_CALC.InterptReq = False
            PROGRESS_OF_CALC.Close()
            Update_PROGRESS_OF_CALC = True
            FANCOIL_SELECTION_ERROR_MESSAGE = "Interrupted by user"
        End If

    End Function
    '***************************
    Public Sub Unload_PROGRESS_OF_CALC()
        ' Hides rather than closes, so the same form can be shown again by Load_PROGRESS_OF_CALC.
        PROGRESS_OF_CALC.Hide()
    End Sub
    'UPDATE LOADING FORM / PROGRESS BAR

    '*****************
    Public Function OpenArchDat() As String

        Dim Str As String
        Dim ln As Short

        ' Builds the archive path from ProjArchiv, replacing any extension with one chosen by the
        ' save-mode flags.
        Str = ProjArchiv
        ln = InStrRev(Str, ".")

        'Added 23-10-06
        If ln > 1 AndAlso ln > InStrRev(Str, "\") Then
            Str = Left(Str, ln - 1)
        End If

        ' ln is 1 only when the path's first character is a dot.
        ln = InStr(Left(Str, 1), ".")

        If File_Is_for_Save_PDF Then
            Str = Str & ".pdf"
        ElseIf File_Is_for_Save_TEXTS Then
            Str = Str & ".TXT"
        Else
            Str = Str & ".vco"
        End If


        On Error GoTo errore

        ' A name that starts with a dot is not trimmed above, so it is rejected here.
        If ln > 0 Then
            Err.Raise(222)
        End If

        ' Frees file number 1 in case an earlier open was left behind, since FileOpen fails on a
        ' number in use.
        FileClose(1)

        If File_Is_for_Save_TEXTS Or File_Is_for_Save_PDF Then
            FileOpen(1, Str, OpenMode.Output)
        Else
            ' Project files are random-access, so the current ArchivRecordLength fixes the record
            ' size; ReadCalcData later reopens with the size the file's version needs.
            FileOpen(1, Str, OpenMode.Random, OpenAccess.ReadWrite, , ArchivRecordLength)
        End If

Zero:
        ' Reached on the error path too, so the path is returned even when opening failed; callers
        ' must check Parm.PressedKey.
        OpenArchDat = Str

        Exit Function

errore:
        'LOAD FILE OPENING ERROR MESSAGE
        Call FrameParm(53)
        MsgBox(FramLin() & ": " & ProjArchiv)
        ' Marks the failure for callers such as ReadCalcData, which exit when they see 10.
        Parm.PressedKey = 10
        Resume Zero
        'LOAD FILE OPENING ERROR MESSAGE

    End Function
    ''' <summary>
    ''' Upgrades one per-speed record from the older layout. Matching fields are copied, and every
    ''' other field is reset to zero or an empty string. The destination array is reused for each
    ''' position, so without the reset values from the previous position would remain.
    ''' </summary>
    Private Sub TRASFER_VALUES(ByRef From_OneSpeedVals_288 As SavDatEachSpeed_288, ByRef To_OneSpeedVals As SavDatEachSpeed)
        With From_OneSpeedVals_288
            To_OneSpeedVals.RiscSpeed = .RiscSpeed
            To_OneSpeedVals.RiscRows = .RiscRows
            To_OneSpeedVals.Riscqw = .Riscqw
            To_OneSpeedVals.RiscTU = .RiscTU
            To_OneSpeedVals.Riscdpw = .Riscdpw
            To_OneSpeedVals.RiscPower = .RiscPower
            To_OneSpeedVals.RiscPSE = .RiscPSE
            To_OneSpeedVals.RaffSpeed = .RaffSpeed
            To_OneSpeedVals.RaffRows = .RaffRows
            To_OneSpeedVals.Raffqw = .Raffqw
            To_OneSpeedVals.RaffTU = .RaffTU
            To_OneSpeedVals.Raffdpw = .Raffdpw
            To_OneSpeedVals.RaffPower = .RaffPower
            To_OneSpeedVals.RaffPSE = .RaffPSE
            To_OneSpeedVals.RiscLAT = .RiscLAT
            To_OneSpeedVals.RaffLAT = .RaffLAT
            To_OneSpeedVals.MotorW = .MotorW
            To_OneSpeedVals.md = .md
            To_OneSpeedVals.VOLT = .VOLT
            To_OneSpeedVals.ActualModelName = .ActualModelName
            To_OneSpeedVals.SPEED_NAME = .SPEED_NAME
            To_OneSpeedVals.PREZ = .PREZ
            To_OneSpeedVals.AirFlowM3h = .AirFlowM3h
            To_OneSpeedVals.CodiceMagaz = .CodiceMagaz
            To_OneSpeedVals.DIMENSION = .DIMENSION
            To_OneSpeedVals.RaffDBAp = .RaffDBAp
            To_OneSpeedVals.RaffDBAp_in = .RaffDBAp_in
            To_OneSpeedVals.RaffDBAp_out = .RaffDBAp_out
            To_OneSpeedVals.RaffDBAW = .RaffDBAW
            To_OneSpeedVals.RaffDBAW_in = .RaffDBAW_in
            To_OneSpeedVals.RaffDBAW_out = .RaffDBAW_out
            To_OneSpeedVals.RaffNoiseR = .RaffNoiseR
            To_OneSpeedVals.RaffNoiseCriteria = .RaffNoiseCriteria
            To_OneSpeedVals.RaffThrowDistance = .RaffThrowDistance
            To_OneSpeedVals.RiscDBAp = .RiscDBAp
            To_OneSpeedVals.RiscDBAp_in = .RiscDBAp_in
            To_OneSpeedVals.RiscDBAp_out = .RiscDBAp_out
            To_OneSpeedVals.RiscDBAW = .RiscDBAW
            To_OneSpeedVals.RiscDBAW_in = .RiscDBAW_in
            To_OneSpeedVals.RiscDBAW_out = .RiscDBAW_out
            To_OneSpeedVals.RiscNoiseR = .RiscNoiseR
            To_OneSpeedVals.RiscNoiseCriteria = .RiscNoiseCriteria
            To_OneSpeedVals.RiscThrowDistance = .RiscThrowDistance
            To_OneSpeedVals.ActualModelName_GARREREL = .ActualModelName_GARREREL
            To_OneSpeedVals.Condensed_water = .Condensed_water
        End With

        To_OneSpeedVals.MODEL_DESCR_BY_EXECUTION = ""
        To_OneSpeedVals.VAL0 = 0
        To_OneSpeedVals.VAL1 = 0
        To_OneSpeedVals.VAL2 = 0
        To_OneSpeedVals.VAL3 = 0
        To_OneSpeedVals.VAL4 = 0
        To_OneSpeedVals.VAL5 = 0
        To_OneSpeedVals.VAL6 = 0
        To_OneSpeedVals.VAL7 = 0
        To_OneSpeedVals.VAL8 = 0
        To_OneSpeedVals.VAL9 = 0
        To_OneSpeedVals.STR0 = ""
        To_OneSpeedVals.STR1 = ""
        To_OneSpeedVals.STR2 = ""
        To_OneSpeedVals.STR3 = ""
        To_OneSpeedVals.STR4 = ""
        To_OneSpeedVals.STR5 = ""
        To_OneSpeedVals.STR6 = ""
        To_OneSpeedVals.STR7 = ""
        To_OneSpeedVals.STR8 = ""
        To_OneSpeedVals.STR9 = ""
        To_OneSpeedVals.INT0 = 0
        To_OneSpeedVals.INT1 = 0
        To_OneSpeedVals.INT2 = 0
        To_OneSpeedVals.INT3 = 0
        To_OneSpeedVals.INT4 = 0
        To_OneSpeedVals.INT5 = 0
        To_OneSpeedVals.INT6 = 0
        To_OneSpeedVals.INT7 = 0
        To_OneSpeedVals.INT8 = 0
        To_OneSpeedVals.INT9 = 0

    End Sub

    '*******************
    Public Sub ReadCalcData(ByRef C As OpenFileDialog)

        ' Used as the file number for FileGet; the record number is the third argument.
        Const RecToRead As Integer = 1

        Dim act, NudSpeed As Short
        Dim VersIn As Short
        Dim ArchivFile As String

        Dim SavDat As InpDatEachUnit            '2049 bytes
        Dim InOffOld As InpDatOffer             '150 bytes
        Dim Needs_Logout As Boolean = False
        ' Both arrays are sized from Values_For_Proj_Saving's second dimension so one FileGet
        ' fills every speed slot.
        Dim SavDat_each_speed(Values_For_Proj_Saving.GetUpperBound(1)) As SavDatEachSpeed '21.10.2019 from 80 to 88
        Dim SavDat_each_speed_288(Values_For_Proj_Saving.GetUpperBound(1)) As SavDatEachSpeed_288

        ForSave = 0

        With C

            .CheckFileExists = True
            .Filter = "(*.vco)|*.vco"
            .RestoreDirectory = True
            .InitialDirectory = My_Settings.PercorsoArchiviazioneProgetti & "\"

            ' Cancelling reports failure through PressedKey 10, the same signal OpenArchDat uses.
            If .ShowDialog() <> DialogResult.OK Then
                Parm.PressedKey = 10
                MsgBox("OPERATION CANCELLED BY THE USER!")
                Exit Sub
            End If

            ProjArchiv = .FileName

        End With

        ' Clearing both flags makes OpenArchDat append ".vco" and open in random mode.
        File_Is_for_Save_PDF = 0
        File_Is_for_Save_TEXTS = 0

        ArchivFile = OpenArchDat()

        If Parm.PressedKey = 10 Then
            Exit Sub
        End If

        'INPUT OFFER DATA
        InOffOld = InOff
        ' Record 1 starts at byte 0 whatever the record length, so the header can be read before
        ' the version-specific length is known.
        FileGet(RecToRead, InOffOld, 1)
        'INPUT OFFER DATA

        If InOffOld.ProgramName <> "FCS" Then
            Call ErrMsg1()
            FileClose(1)

            Exit Sub
        End If

        InOff = InOffOld

        VersIn = CShort(Val(InOff.ProgramVersion))

        ' The record length is fixed when a file is opened, so the file is closed and reopened
        ' with the size this file version was written with.
        If VersIn < 276 Then 'SPLIT 04/04/2017
            ArchivRecordLength = 4000
            FileClose(1)
            FileOpen(1, ArchivFile, OpenMode.Random, OpenAccess.ReadWrite, , ArchivRecordLength)
        Else
            ArchivRecordLength = 8000
            FileClose(1)
            FileOpen(1, ArchivFile, OpenMode.Random, OpenAccess.ReadWrite, , ArchivRecordLength)
        End If

        Call SetProgVersion()

        ' Reorders the month-day-year DateString into day-month-year.
        InOff.Dat = Mid(DateString, 4, 3) & Left(DateString, 3) & Mid(DateString, 7)

        'MAIN CICLE OF POSITIONS
        For act = 1 To InOff.NumOfPositions

            ' Stops with the read error when the file ends before record 2*act+1 of the current
            ' length starts, so a cut-off project is not loaded halfway.
            If 2 * act * ArchivRecordLength >= LOF(1) Then
                Call ErrMsg1()
                FileClose(1)
                Exit Sub
            End If

            ' Each position uses two records. With act = 3, the input data is record 6 and the
            ' per-speed array is record 7.
            FileGet(RecToRead, SavDat, 2 * act)


            If VersIn < 289 Then
                FileGet(RecToRead, SavDat_each_speed_288, 2 * act + 1)
            Else
                FileGet(RecToRead, SavDat_each_speed, 2 * act + 1)
            End If

            For NudSpeed = 1 To Values_For_Proj_Saving.GetUpperBound(1)

                If VersIn < 289 Then
                    ' Files older than version 289 hold the older per-speed layout, which is
                    ' converted into the current array before it is stored.
                    TRASFER_VALUES(SavDat_each_speed_288(NudSpeed), SavDat_each_speed(NudSpeed))
                End If

                Values_For_Proj_Saving(act, NudSpeed) = SavDat_each_speed(NudSpeed)
            Next

            ' Out-of-range values are reset to 0 rather than rejected: CoilOption must be 0 to 4
            ' and m3h 0 to 10000.
            If (SavDat.CoilOption < 0 Or SavDat.CoilOption > 4) Then SavDat.CoilOption = 0
            If (SavDat.m3h < 0 Or SavDat.m3h > 10000) Then SavDat.m3h = 0

            Call SET_LENGTH_AccSelected(SavDat)

            If VersIn < 3 Then SavDat.GlycolConcIdx = 0

            If VersIn < 8 Then
                MsgBox("CHECK ALL INPUT DATA: DATA WERE RECORDED WITH OUT-OF-DATE VERSION OF PROGRAM")
                ' Stops loading further positions; act then remains at or below NumOfPositions,
                ' which the check after the loop relies on.
                Exit For
            End If

            If VersIn < 9 Then
                Call Initialize_AccSelected2(SavDat)
            End If

            'MAY 2008. The quality functions have been modified adding n°2 choices at tab_6
            'at the previous 3rd position. Recorded values must be increased of n°2 in that
            'position.
            If VersIn < 10 AndAlso SavDat.QualiFun > 2 Then
                SavDat.QualiFun = SavDat.QualiFun + 2
            End If

            ' Each position record carries its own program name, so a file that passed the header
            ' check can still be rejected here. Positions already copied into inp keep their new
            ' values.
            If SavDat.ProgramName <> "FCS" Then
                Call ErrMsg1()
                FileClose(1)
                Exit Sub
            End If

            inp(act) = SavDat

            ' Accessory data is patched only for this user profile; older files with fan types 7
            ' or 14 produce one warning after the loop.
            If IsUser("MELREMEX") Then

                If inp(act).FanType = 7 Or inp(act).FanType = 14 Then
                    If VersIn < 12 Then
                        Needs_Logout = True
                    End If
                End If

                If VersIn < 11 Then

                    Call Initialize_AccSelected3(inp(act))

                    If act = 1 Then
                        MsgBox("CHECK ALL INPUT DATA:" & Chr(13) & "DATA WERE SAVED WITH AN OUT-OF-DATE VERSION OF PROGRAM")
                    End If

                End If

            End If

            'DATA CHECK
            If VersIn < 286 Then
                If inp(act).FanType = 13 Then 'FCV
                    If inp(act).Esecuz = 2 Then
                        If IsUser("GARREREL") Then inp(act).Esecuz = 3
                    End If
                End If
            End If
            'DATA CHECK

        Next act
        'MAIN CICLE OF POSITIONS

        FileClose(1)

        ' Applies only when the loop was left through Exit For. After a full loop act is
        ' NumOfPositions + 1, so this block is skipped.
        If IsUser("MELREMEX") AndAlso VersIn < 11 AndAlso act <= InOff.NumOfPositions Then
            Call Initialize_AccSelected3(inp(act))
            If act = 1 Then
                MsgBox("CHECK ALL INPUT DATA:" & Chr(13) & _
                       "DATA WERE SAVED WITH AN OUT-OF-DATE VERSION OF PROGRAM")
            End If
        End If

        If Needs_Logout Then
            MsgBox("CHECK ACCESSORIES INPUT DATA for WFS-WFE units:" & Chr(13) &
                   "DATA WERE SAVED WITH AN OUT-OF-DATE VERSION OF PROGRAM")
        End If

        ' Files written before version 276 are scanned for positions using the 1 to 10 volt speed
        ' range.
        If VersIn < 276 Then
            CHECK_SPEED_RANGE_1_to_10()
        End If

    End Sub
    '*********************************************
    Private Sub CHECK_SPEED_RANGE_1_to_10()

        Dim msg As String = ""
        Dim SeparatoreX As String

        ' Uses the shared ActualPos as the loop variable, so every routine reading it sees the
        ' position being checked.
        For ActualPos = 1 To InOff.NumOfPositions

            ' Called for each position before InpPosSpeed_1_TO_10V is compared, with ActualPos
            ' already pointing at that position.
            Call Def_Params_Of_Speed_Input()

            Selected_Speed_Range = inp(ActualPos).speed

            If Selected_Speed_Range = InpPosSpeed_1_TO_10V Then

                ' Builds a dash-separated list. With positions 1 and 3 the result is "1- 3".
                If msg = "" Then
                    SeparatoreX = ""
                Else
                    SeparatoreX = "- "
                End If

                msg = msg & SeparatoreX & ActualPos

            End If

        Next

        If msg <> "" Then
            MsgBox( _
             "WARNING: in positions " & msg & " selected speed range is 1-2...10 Volt." & vbCrLf & _
             "It is necessary to go through the input and calculation phases for these " &
             "positions and then save the project again.")
        End If

        ' Restores ActualPos to the first position, since the loop left it past the last one.
        ActualPos = 1

    End Sub
    '*******************
    Private Sub ErrMsg1()
        Call FrameParm(54)
        MsgBox(FramLin() & ": " & ProjArchiv)
        ' Same failure signal as OpenArchDat, so ReadCalcData's callers see one code for every
        ' read error.
        Parm.PressedKey = 10
    End Sub
    '*******************
    Public Sub ExitProgImmediate()

        MainProg.ExitProg()

    End Sub
    '*******************
    Public Sub SetFormIcon(ByVal F As Form)
        ' Gives every form the main icon and the title computed below.
        F.Icon = MainProg.App_Icon
        F.Text = AppTitle()
    End Sub

    Public Function AppTitle() As String
        ' The title depends on the user profile and, for some profiles, on ATLAS_PROGRAM_VERSION;
        ' any other user gets PROGRAM_VERSION_TO_PRINTER.
        If IsUser("QUAVEVEL") Then
            AppTitle = MainProg.PROGRAM_VERSION_TO_PRINTER
        ElseIf IsUser("GARRINIX") Then
            AppTitle = "Obrevel (" & ShownProgramVersion & ")"
            If ATLAS_PROGRAM_VERSION Then AppTitle &= " - ATLAS"
        ElseIf IsUser("GARREREL") Then

            If ATLAS_PROGRAM_VERSION Then
                AppTitle = "ATLAS Garrerel – " & ShownProgramVersion
            Else
                AppTitle = MainProg.PROGRAM_VERSION_TO_PRINTER
            End If

        Else
            AppTitle = MainProg.PROGRAM_VERSION_TO_PRINTER
        End If

    End Function

    'Add rounded rectangles
    'http://forums.codeguru.com/showthread.php?258175-Add-rounded-rectangles-to-C
    Public Sub FillRoundedRectangle(ByVal g As Graphics, ByVal r As Rectangle, ByVal d As Integer, ByVal b As Brush)
        ' d is the corner diameter. Each corner arc sweeps 90 degrees, starting at the top-left
        ' corner and going clockwise, and straight edges join the arc ends. For r = (0,0,100,50)
        ' with d = 20, the top edge runs from x = 10 to x = 90.
        g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
        Dim gp As New Drawing2D.GraphicsPath()
        gp.AddArc(r.X, r.Y, d, d, 180, 90)
        gp.AddLine(CInt(r.X + d / 2), r.Y, CInt(r.X + r.Width - d / 2), r.Y)
        gp.AddArc(r.X + r.Width - d, r.Y, d, d, 270, 90)
        gp.AddLine(r.X + r.Width, CInt(r.Y + d / 2), r.X + r.Width, CInt(r.Y + r.Height - d / 2))
        gp.AddArc(r.X + r.Width - d, r.Y + r.Height - d, d, d, 0, 90)
        gp.AddLine(CInt(r.X + d / 2), r.Y + r.Height, CInt(r.X + r.Width - d / 2), r.Y + r.Height)
        gp.AddArc(r.X, r.Y + r.Height - d, d, d, 90, 90)
        gp.AddLine(r.X, CInt(r.Y + d / 2), r.X, CInt(r.Y + r.Height - d / 2))
        ' FillPath closes the figure, so the last edge needs no explicit close.
        g.FillPath(b, gp)
        gp.Dispose()
    End Sub

    Public Function REFORMAT(ByVal C As String) As String
        ' The replacements run in order: trailing zeros before a space go first, then runs of
        ' spaces shrink, then commas become dots. For example, "12,500 " becomes "12,5 " and then
        ' "12.5 ".
        C = Replace(C, "000 ", " ")
        C = Replace(C, "00 ", " ")
        C = Replace(C, "0 ", " ")
        C = Replace(C, "    ", " ")
        C = Replace(C, "   ", " ")
        C = Replace(C, "  ", " ")
        C = Replace(C, ", ", " ")
        C = Replace(C, ",", ".")
        REFORMAT = C
    End Function

    Public Function My_Settings_ExcelLanguage() As String
        My_Settings_ExcelLanguage = My_Settings.ExcelLanguage
    End Function

    Public Function ExcelDecimalSeparator() As String
        ExcelDecimalSeparator = My_Settings.ExcelDecimalSeparator
    End Function

    Public Sub FadeAtShown(ByRef TheForm As Form)
        ' Runs on the calling thread and blocks it for about 250 ms while opacity rises from 0
        ' toward 1.
        Dim duration As Single = 250 'duration of fade animation
        Dim sw As System.Diagnostics.Stopwatch = New System.Diagnostics.Stopwatch
        sw.Start()
        TheForm.Refresh()
        Do While sw.ElapsedMilliseconds < duration
            Dim progress As Single = sw.ElapsedMilliseconds / duration
            TheForm.Opacity = progress
        Loop
        sw.Stop()
        ' The loop ends with opacity still below 1, so it is set to full here.
        TheForm.Opacity = 1
    End Sub

    Public Sub FadeSetAtLoad(ByRef TheForm As Form)
        ' Pairs with FadeAtShown: the form is hidden at load and faded in when shown.
        TheForm.Opacity = 0
    End Sub

    Public Function FileInUse(ByVal File_Name As String) As Boolean
        If IO.File.Exists(File_Name) Then
            Try
                ' Opening with FileShare.None fails if any other handle is open. Any exception,
                ' such as a lock or a permission error, is reported as in use, and a missing file
                ' counts as not in use.
                Using stream As New IO.FileStream(File_Name, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                End Using
                FileInUse = False
            Catch
                FileInUse = True
            End Try
        Else
            FileInUse = False
        End If
    End Function
End Module
