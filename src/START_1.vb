' A start-up form offers five radio-button choices and acts on the chosen one when the form
' closes. On load it fills the option array from designer controls, sets their captions and checks
' the option held in SelectedOpt. It then enables, disables or hides options depending on program
' state. The FormClosing handler runs FormClose unless the close is a user close with
' Parm.PressedKey at 31111, and FormClose may cancel the close. When a user close happens with
' that value set, FormClosed calls ExitProg.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting


Partial Friend Class START

#Region "Variable definitions"

    ''' <summary>
    ''' Indices 0 to 4 match the option constants below; the array is empty until Loads assigns the
    ''' designer controls.
    ''' </summary>
    Private Option1(4) As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Option that was checked at load; the dialog-only choices restore it afterwards.
    ''' </summary>
    Private PrecSelected As Short
    ''' <summary>
    ''' Stays 0 until a button is pressed; FormClose does nothing when it is 4.
    ''' </summary>
    Private SelectedCmd As Short  ' 1=Forward; 4=Exit
    Private Const NumOfOptions As Short = 4

    '------------ Options -----------------
    Private Const Nuovo_progetto As Short = 0
    Private Const Revisione_progetto_esistente As Short = 1
    Private Const Revisione_progetto_attuale As Short = 2
    Private Const Configurazione_iniziale As Short = 3
    Private Const Lingua As Short = 4
#End Region
    ''' <summary>
    ''' The buttons are right-aligned with a gap of 10: Frame2 width 500 and CmdNEXT width 80 give
    ''' CmdNEXT.Left 410, and an exit button of width 80 then gets 320.
    ''' </summary>
    Private Sub ST_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        FCS_GARREREL.CloseSplash()
        Loads()
        Dim Dist As Single
        Dist = 10
        CmdNEXT.Left = CInt(Frame2.Width - CmdNEXT.Width - Dist)
        Cmd_EXIT_PROG.Left = CInt(CmdNEXT.Left - Cmd_EXIT_PROG.Width - Dist)

    End Sub

    Private Sub Cmd_EXIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_EXIT_PROG.Click
        SelectedCmd = 4
        ' With this value set, a user close skips FormClose in FormClosing and reaches ExitProg in
        ' FormClosed.
        Parm.PressedKey = 31111
        Me.Close()
    End Sub

    Private Sub SetTexts()

        ' The captions are assigned in option order after FrameParm(95), so reordering these lines
        ' would change which option gets which text.
        FrameParm(95)
        Option1(0).Text = FramLin()
        Option1(1).Text = FramLin()
        Option1(2).Text = FramLin()
        Option1(3).Text = FramLin()
        Option1(4).Text = FramLin()


    End Sub

    Private Sub Loads()

        ' This must run before SetTexts and before indexing with SelectedOpt.
        Option1(0) = Option00
        Option1(1) = Option01
        Option1(2) = Option02
        Option1(3) = Option03
        Option1(4) = Option04

        SetTexts()

        SetFormIcon(Me)

        ' Set at load so that closing the window before any button is pressed goes to ExitProg.
        Parm.PressedKey = 31111

        ' SelectedOpt keeps its value from earlier visits and must lie between 0 and 4.
        Option1(SelectedOpt).Checked = True
        PrecSelected = SelectedOpt

        If At_prog_start Then
            Option1(Revisione_progetto_attuale).Enabled = False
        Else
            Option1(Revisione_progetto_attuale).Enabled = True
        End If

        If (PermittedLingua = True) Then
            Option1(Lingua).Visible = True
        Else
            Option1(Lingua).Visible = False

        End If
        ' The checks below only disable options, so they override the enabling done above.
        If IsUser("CARRIER MTA") Then
            Option1(Revisione_progetto_esistente).Enabled = False
        End If


        If ATLAS_PROGRAM_VERSION = True Then
            Option1(Revisione_progetto_esistente).Enabled = False
            Option1(Revisione_progetto_attuale).Enabled = False
        End If

    End Sub

    Private Sub _FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            ExitProg()
        End If
    End Sub

    Private Sub ST_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim CANC As Short

        ' Any other close lets FormClose act on the selection, and a nonzero CANC keeps the form
        ' open.
        If Not (e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111) Then
            FormClose(Me, CANC, CommonDialog1Open, CmdNEXT)

            If CANC Then
                e.Cancel = True
            End If

        End If


    End Sub

    Private Sub FormClose(ByRef theform As System.Windows.Forms.Form, ByRef CANC As Short, ByRef CommonDialog1Open As System.Windows.Forms.OpenFileDialog, ByRef Cmd11 As System.Windows.Forms.Button)
        Dim i As Short
        If SelectedCmd <> 4 Then

            ' The loop is inclusive, covering all five options. If none is checked, SelectedOpt
            ' keeps its previous value.
            For i = 0 To NumOfOptions
                If Option1(i).Checked Then
                    SelectedOpt = i
                End If
            Next i

            If SelectedOpt = Revisione_progetto_esistente Then ' progetto esistente
                ActualPos = 1
                ' ReadCalcData is called with PressedKey at 4. A result of 10 cancels the close
                ' and restores the exit value.
                Parm.PressedKey = 4
                RevisioCalc = -1
                ReadCalcData(CommonDialog1Open)

                If Parm.PressedKey = 10 Then
                    CANC = -1
                    Parm.PressedKey = 31111
                    Exit Sub
                End If

                FirstTime4T = False
                FirstTime2T = False

            Else
                If SelectedOpt = Nuovo_progetto Then 'nuovo progetto
                    ' A new project starts with one position holding one unit and an empty Posiz.
                    InOff.NumOfPositions = 1
                    ActualPos = 1
                    RevisioCalc = 0
                    inp(ActualPos).NumUnit = 1
                    Initialize_AccSelected()
                    inp(ActualPos).Posiz = ""

                Else
                    If SelectedOpt = Revisione_progetto_attuale Then 'revisione progetto attuale

                        RevisioCalc = 0

                    Else
                        If SelectedOpt = Configurazione_iniziale Then ' dati utente
                            ' This choice and Lingua only open dialogs. Afterwards the previous
                            ' selection is restored and the close is cancelled, so the form stays
                            ' on screen.
                            Dim frm As New PELNEDOR.UserData()

                            frm.ShowDialog()
                            frm.Dispose()

                            SelectedOpt = PrecSelected
                            Option1(SelectedOpt).Checked = True
                            CANC = -1

                        Else
                            If SelectedOpt = Lingua Then
                                Dim prevLang As Short = Lang
                                What_Lang.ShowDialog()


                                ' Only a changed language triggers the save and the reload of
                                ' tables and texts, with a wait cursor and the Next button
                                ' disabled meanwhile.
                                If prevLang <> Lang Then '--- salvo lingua e ricarico
                                    My_Settings.TextField = Actual_Texts_Field
                                    My_Settings.Save()

                                    theform.Cursor = Cursors.WaitCursor
                                    Cmd11.Enabled = False
                                    ReadAccessoryTable()
                                    CreateLangFile()
                                    OpenFrames()
                                    ReadPriceTable()
                                    theform.Cursor = Cursors.Default
                                    Cmd11.Enabled = True


                                    SetTexts()
                                    CalcGrid_LandScape = True

                                End If

                                SelectedOpt = PrecSelected
                                Option1(SelectedOpt).Checked = True
                                CANC = -1

                            End If


                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub Cmd11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNEXT.Click
        ' Recording Forward makes FormClose act on the selection instead of returning at once.
        SelectedCmd = 1        'Forward
        SetReqNextStep(1, Me)
    End Sub

End Class
