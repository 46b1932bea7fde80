Imports System.Reflection
Imports SyntaxHighlighting
Imports Xunit

' The editor finds sip_syntaxHL.xml and SciLexer.dll beside the program (Application.StartupPath),
' which under the test host is the host's own folder. So each test runs its scenario in a child
' process of this assembly (see ScenarioHost), started from the test's output folder.
Public Class EditorTests

    <Fact>
    Public Sub ShowEditor_HighlightsTheQueryAndReturnsItOnOk()
        RunInHost(GetType(EditorScenarios), NameOf(EditorScenarios.ShowEditorOk))
    End Sub

    <Fact>
    Public Sub ShowEditor_Cancel_LeavesTheText()
        RunInHost(GetType(EditorScenarios), NameOf(EditorScenarios.ShowEditorCancel))
    End Sub

    <Fact>
    Public Sub GetNewEditor_WithoutTheConfigFile_WarnsAndGivesAPlainEditor()
        RunInHost(GetType(EditorScenarios), NameOf(EditorScenarios.NoConfigFile))
    End Sub

End Class

Public Class EditorScenarios

    ' Runs onTick on the first visible form that isWanted picks, from a timer that the message
    ' loop of the open dialog (or message box) drives.
    Private Shared Function WhenOpen(ByVal isWanted As Func(Of Form, Boolean), ByVal onTick As Action(Of Form)) As Timer
        ' The timer ticks only while a message loop runs; here that is the loop of the dialog or
        ' message box opened by the blocking call under test.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' Return after the first match, so onTick acts on at most one form
                               ' per tick. The timer keeps running until the caller disposes it,
                               ' so onTick can run again on later forms.
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso isWanted(f) Then
                                       onTick(f)
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    Private Shared Sub Click(ByVal c As Control)
        ' GetType(Control) finds the protected OnClick. The invoke dispatches virtually to the
        ' override on the actual button, which raises its Click.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    Private Shared Function Editor(ByVal f As Form) As ScintillaNET.Scintilla
        ' The Scintilla editor is taken to be the first control inside the panel pnlEditor of
        ' FormEditor.
        Return CType(f.Controls("pnlEditor").Controls(0), ScintillaNET.Scintilla)
    End Function

    Public Shared Sub ShowEditorOk()
        ' The spaces at both ends are not in the shown text, so ShowEditor trims the query before
        ' displaying it.
        Dim txt As String = "  (fuel and cell*) or ""fuel cell""  "
        Dim shown As String = Nothing
        Dim andColor, fuelColor As Color
        Dim t = WhenOpen(Function(f) TypeOf f Is FormEditor,
                         Sub(f)
                             Dim sc = Editor(f)
                             shown = sc.Text
                             ' In the trimmed text, index 0 is "(", "fuel" runs from 1 to 4, a
                             ' space is at 5 and "and" from 6 to 8. The first selection therefore
                             ' covers "and", which must be blue, and the second covers "fuel",
                             ' which must not.
                             sc.Select(6, 3)
                             andColor = sc.SelectionColor
                             sc.Select(1, 4)
                             fuelColor = sc.SelectionColor
                             ' The appended " not x " comes back as "... not x" in txt, so OK
                             ' returns the edited, trimmed text through the ByRef argument.
                             sc.Text = sc.Text & " not x "
                             Click(f.Controls("Panel1").Controls("btnOk"))
                         End Sub)
        Try
            ' ShowEditor blocks until the dialog closes. Finally disposes the timer even when the
            ' call throws, so it cannot fire in a later scenario.
            Call New Editor().ShowEditor(txt)
        Finally
            t.Dispose()
        End Try

        Assert.Equal("(fuel and cell*) or ""fuel cell""", shown)
        Assert.Equal(Color.Blue.ToArgb(), andColor.ToArgb())
        Assert.NotEqual(Color.Blue.ToArgb(), fuelColor.ToArgb())
        Assert.Equal("(fuel and cell*) or ""fuel cell"" not x", txt)
    End Sub

    Public Shared Sub ShowEditorCancel()
        Dim txt As String = "fuel or cell"
        Dim t = WhenOpen(Function(f) TypeOf f Is FormEditor,
                         Sub(f)
                             ' The change made in the editor is dropped on Cancel, and txt keeps
                             ' its text.
                             Editor(f).Text = "changed"
                             Click(f.Controls("Panel1").Controls("btnCancel"))
                         End Sub)
        Try
            Call New Editor().ShowEditor(txt)
        Finally
            t.Dispose()
        End Try
        Assert.Equal("fuel or cell", txt)
    End Sub

    Public Shared Sub NoConfigFile()
        Dim cfg As String = IO.Path.Combine(Application.StartupPath, "sip_syntaxHL.xml")
        Dim moved As String = cfg & ".away"
        Dim boxes As Integer = 0
        ' The config file is moved away to make it missing. Finally moves it back even if
        ' GetNewEditor throws, so other scenarios still find it.
        IO.File.Move(cfg, moved)
        ' Matches any visible form other than FormEditor, that is the warning boxes; each one is
        ' counted and closed.
        Dim t = WhenOpen(Function(f) Not TypeOf f Is FormEditor,
                         Sub(f)
                             boxes += 1
                             f.Close()
                         End Sub)
        Dim sc As ScintillaNET.Scintilla
        Try
            sc = New Editor().GetNewEditor()
        Finally
            t.Dispose()
            IO.File.Move(moved, cfg)
        End Try

        ' Without the config file exactly two boxes appear.
        Assert.Equal(2, boxes)
        sc.Text = "fuel and cell"
        sc.Select(5, 3)
        ' "and" covers positions 5 to 7 and is not blue here, so no highlighting is set up, yet
        ' word wrapping is still on.
        Assert.NotEqual(Color.Blue.ToArgb(), sc.SelectionColor.ToArgb())
        Assert.Equal(ScintillaNET.LineWrappingMode.Word, sc.LineWrapping.Mode)
    End Sub

End Class
