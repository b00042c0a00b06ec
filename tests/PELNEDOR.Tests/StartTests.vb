Imports System.IO
Imports System.Windows.Forms
Imports PELNEDOR

''' <summary>
''' Drives the program through its forms by giving ProgramRun.Run a sequence of steps, where each
''' Page step acts on a form of the named type. The tests cover the START page, the user data form,
''' language choice and a new project. Steps run in the order given, so a step that clicks a button
''' sets up the form the next step expects. Tests that change stored settings first keep them in a
''' KeptSettings and restore them in Finally. The language test switches back to English, so later
''' tests start as before.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Start_reads_the_workbook_and_opens_the_START_page()
        ProgramRun.Run(Page(Of START)(
            Sub(f)
                Assert.All({f.Option00, f.Option01, f.Option02, f.Option03}, Sub(o) Assert.NotEqual("", o.Text))
                Assert.True(f.Option04.Visible)
                Assert.Equal("CRR", FC(3).Model)
                Assert.Empty(Application.OpenForms.OfType(Of SPLASH2))
            End Sub))
    End Sub

    <Fact>
    Public Sub User_data_refuses_a_missing_required_field_then_is_saved_and_shown_again()
        ' The label text is read from the form, so the expected message matches the current
        ' language.
        Dim phoneLabel As String = ""
        Dim kept As New KeptSettings
        Try
            ProgramRun.Run(StartOption(3),
                Page(Of UserData)(
                    Sub(f)
                        f.TextNome.Text = "Anna"
                        f.TextCognome.Text = "Rossi"
                        f.TextSocieta.Text = "Studio Rossi"
                        f.TextEmail.Text = "anna@example.org"
                        ' Left blank so the first click is refused and the form stays open for the
                        ' second step, which fills the field in.
                        f.TextTelefono.Text = ""
                        phoneLabel = f.LabelTelefono.Text
                        f.Cmd11.PerformClick()
                    End Sub),
                Page(Of UserData)(
                    Sub(f)
                        f.TextTelefono.Text = "0123 456"
                        f.Cmd11.PerformClick()
                    End Sub))
            ' Distinct collapses repeats, so this refusal must be the only kind of message raised.
            Assert.Equal({"Dare un valore per: " & phoneLabel}, ProgramRun.Messages.Distinct())
            Dim config = File.ReadAllText(KeptSettings.Config)
            Assert.Contains("<value>0123 456</value>", config)

            ' Resetting and then loading makes the next run show what was stored, not what is left
            ' in memory.
            NotDLL.My_Settings.Load_Defaults()
            NotDLL.My_Settings.Load()
            ProgramRun.Run(StartOption(3),
                Page(Of UserData)(
                    Sub(f)
                        Assert.Equal("Anna", f.TextNome.Text)
                        f.Cmd11.PerformClick()
                    End Sub))
        Finally
            kept.PutBack()
        End Try
    End Sub

    ''' <summary>Every text of a control and of the controls it holds.</summary>
    Private Shared Function Texts(c As Control) As IEnumerable(Of String)
        ' The walk is depth-first, with a parent's text before its children's, so the same layout
        ' gives its texts in the same order in any language.
        Return {c.Text}.Concat(c.Controls.Cast(Of Control).SelectMany(Function(k) Texts(k)))
    End Function

    Private Shared Function Language(name As String) As RunStep
        Return Page(Of What_Lang)(
            Sub(f)
                f.LstLang.SelectedItem = name
                f.CmdOK.PerformClick()
            End Sub)
    End Function

    <Fact>
    Public Sub A_language_chosen_in_What_Lang_changes_the_screen_texts()
        Dim english As New List(Of String), italian As String = "", german As New List(Of String)
        ProgramRun.Run(Page(Of START)(Sub(f) english.AddRange(Texts(f))), StartOption(0), Page(Of AskMobil)(Sub(f) english.AddRange(Texts(f))))
        Try
            ProgramRun.Run(StartOption(4), Language("Italian"), Page(Of START)(Sub(f) italian = f.Option00.Text),
                StartOption(4), Language("German"), Page(Of START)(Sub(f) german.AddRange(Texts(f))), StartOption(0), Page(Of AskMobil)(Sub(f) german.AddRange(Texts(f))))
        Finally
            ' Runs even when a step fails, so later tests start in English.
            ProgramRun.Run(StartOption(4), Language("English"))
        End Try
        ' The first START option must read differently in Italian from every English text
        ' collected.
        Assert.DoesNotContain(italian, english)
        ' No text of the START page and of the unit input is blank in German where English shows one.
        Assert.Equal(english.Count, german.Count)
        ' Pairs texts by position, which relies on Texts keeping one order. It keeps each English
        ' text whose German partner is empty, and there must be none: a pair of a non-empty
        ' English text and an empty German one would be reported.
        Assert.Empty(english.Zip(german, Function(e, g) If(g = "", e, "")).Where(Function(e) e <> ""))
        Assert.Equal(1, NotDLL.My_Settings.TextField)
    End Sub

    <Fact>
    Public Sub New_project_opens_the_unit_input_with_one_position()
        ProgramRun.Run(StartOption(0),
            Page(Of AskMobil)(
                Sub(f)
                    Assert.Equal(1, InOff.NumOfPositions)
                    Assert.Equal(1, ActualPos)
                End Sub))
    End Sub
End Class
