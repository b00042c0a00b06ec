Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports PELNEDOR

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program once from its start (its main form FCS_GARREREL: splash, then MainProg.Main)
''' on a UI thread of its own, and lets each test use it as a user would, starting at the START
''' page: each step waits for a window of its type and acts on it. Message boxes are answered with
''' their first button and their texts kept in Messages. When a test's steps are done, the window
''' on top, unless a step is still acting on it (a step may pump messages), is closed with
''' PressedKey -10, the program's restart key, until the START page is back for the next test.
''' ExitProg, which ends the process, is never reached.
''' </summary>
Friend Module ProgramRun
    Public Messages As New List(Of String)

    Public Class RunStep
        Public WindowType As Type
        Public Act As Action(Of Form)
    End Class

    ''' <summary>A step for the next window of type T.</summary>
    Public Function Page(Of T As Form)(act As Action(Of T)) As RunStep
        Return New RunStep With {.WindowType = GetType(T), .Act = Sub(f) act(DirectCast(f, T))}
    End Function

    ''' <summary>A step that picks option n (0 new, 1 open, 2 revise, 3 user data, 4 language) of the START page.</summary>
    Public Function StartOption(n As Integer) As RunStep
        Return Page(Of START)(
            Sub(f)
                CType(f.Controls.Find("Option0" & n, True)(0), RadioButton).Checked = True
                f.CmdNEXT.PerformClick()
            End Sub)
    End Function

    ''' <summary>A step that answers the open or save file dialog d with the file name path.</summary>
    Public Function FileDialogStep(d As Func(Of FileDialog), path As String) As RunStep
        Return New RunStep With {
            .WindowType = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic),
            .Act = Sub(f)
                       Dim field = Function(name As String) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d())
                       CType(field("fileNameComboBox"), ComboBox).Text = path
                       CType(field("openSaveButton"), Button).PerformClick()
                   End Sub}
    End Function

    ''' <summary>A user's click on a control.</summary>
    Public Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>A user's click on a grid cell.</summary>
    Public Sub ClickCell(g As DataGridView, row As Integer, col As Integer)
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New DataGridViewCellEventArgs(col, row)})
    End Sub

    ''' <summary>The first combo box in c that lists item.</summary>
    Public Function ComboWith(c As Control, item As String) As ComboBox
        For Each k As Control In c.Controls
            Dim found = If(TypeOf k Is ComboBox AndAlso CType(k, ComboBox).Items.Contains(item), k, ComboWith(k, item))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The texts drawn in a PDF of the stand-in: each string's glyph codes mapped back to characters through the fonts' ToUnicode tables.</summary>
    Public Function PdfText(file As String) As String
        Dim streams = PdfSharpCore.Pdf.IO.PdfReader.Open(file, PdfSharpCore.Pdf.IO.PdfDocumentOpenMode.Import).Internals.GetAllObjects().OfType(Of PdfSharpCore.Pdf.PdfDictionary).Where(Function(d) d.Stream IsNot Nothing).Select(Function(d) Text.Encoding.GetEncoding(28591).GetString(d.Stream.UnfilteredValue)).ToList()
        Dim map = streams.SelectMany(Function(s) Regex.Matches(s, "<(\w{4})><\w{4}><(\w{4})>").Cast(Of Match)).GroupBy(Function(m) m.Groups(1).Value).ToDictionary(Function(g) g.Key, Function(g) ChrW(Convert.ToInt32(g.First().Groups(2).Value, 16)))
        Return String.Join(vbLf, streams.SelectMany(Function(s) Regex.Matches(s, "<([0-9A-F\s]+)> Tj").Cast(Of Match)).Select(
            Function(m) String.Concat(Regex.Matches(Regex.Replace(m.Groups(1).Value, "\s", ""), "\w{4}").Cast(Of Match).Select(Function(g) map(g.Value)))))
    End Function

    Private UiThread As Thread
    Private Steps As New Queue(Of RunStep)
    Private Pending As Boolean
    Private Failure As Exception

    Public Sub Run(ParamArray script As RunStep())
        SyncLock Steps
            Messages.Clear()
            Failure = Nothing
            For Each s In script
                Steps.Enqueue(s)
            Next
            Pending = True
        End SyncLock
        If UiThread Is Nothing Then
            UiThread = New Thread(AddressOf ProgramThread) With {.IsBackground = True}
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim limit = DateTime.Now.AddMinutes(3)
        Do While Pending AndAlso UiThread.IsAlive AndAlso DateTime.Now < limit
            Thread.Sleep(100)
        Loop
        If Failure IsNot Nothing Then Throw New Exception("program run failed", Failure)
        If Pending Then Throw New TimeoutException("the program did not come back to the START page")
    End Sub

    Private Sub ProgramThread()
        Dim busy As Boolean = False, actingOn As New List(Of Form)
        Dim answered As Form = Nothing
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(w) w.Visible)
                If f Is Nothing OrElse busy OrElse Not Pending Then Exit Sub
                If f Is answered Then Exit Sub
                If f.GetType().Name = "MessageBoxForm" Then
                    answered = f
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    CType(f.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Button())(0).PerformClick()
                ElseIf Not CBool(GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)) Then
                    Exit Sub ' still loading
                ElseIf Steps.Count > 0 Then
                    If Not Steps.Peek().WindowType.IsInstanceOfType(f) Then Exit Sub
                    Dim s As RunStep = Steps.Dequeue()
                    busy = True
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            busy = False
                            actingOn.Add(f)
                            Try
                                s.Act(f)
                            Catch ex As Exception
                                Failure = ex
                                Steps.Clear()
                            End Try
                            actingOn.Remove(f)
                        End Sub))
                ElseIf actingOn.Contains(f) Then
                    Exit Sub
                ElseIf TypeOf f Is START Then
                    If actingOn.Count = 0 Then Pending = False
                ElseIf f.Modal Then
                    Parm.PressedKey = -10
                    f.Close()
                End If
            End Sub
        timer.Start()
        Try
            Application.Run(PELNEDOR.My.MyProject.Forms.FCS_GARREREL)
        Catch ex As Exception
            Failure = ex
        End Try
    End Sub
End Module

''' <summary>The settings in use and their CONFIG.XML, kept when made and put back by PutBack.</summary>
Public Class KeptSettings
    Private Shared ReadOnly Properties As PropertyInfo() = GetType(My_Settings_BASE).GetProperties()
    Public Shared ReadOnly Config As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\PELNEDOR_OEM4.exe\CONFIG.XML"
    Private ReadOnly Saved As Byte() = If(File.Exists(Config), File.ReadAllBytes(Config), Nothing)
    Private ReadOnly Values As Object() = Properties.Select(Function(p) p.GetValue(NotDLL.My_Settings)).ToArray()

    Public Sub PutBack()
        For i = 0 To Properties.Length - 1
            Properties(i).SetValue(NotDLL.My_Settings, Values(i))
        Next
        If Saved Is Nothing Then File.Delete(Config) Else File.WriteAllBytes(Config, Saved)
    End Sub
End Class
