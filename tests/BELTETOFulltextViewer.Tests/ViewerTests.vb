Imports System.Reflection
Imports BELTETO.TextHighlighting
Imports Xunit

' The dialog's localised controls find the language database through Paths.ini beside the program
' (Application.StartupPath), which under the test host is the host's own folder. So each test runs
' its scenario in a child process of this assembly (see ScenarioHost), started from the test's
' output folder.
Public Class ViewerTests

    <Fact>
    Public Sub Show_HighlightsTheSynonymsAndJumpsBetweenSections()
        ' `NameOf` ties the scenario name to the method, so renaming the method keeps the host
        ' call in step.
        RunInHost(GetType(ViewerScenarios), NameOf(ViewerScenarios.HighlightsAndJumps))
    End Sub

    <Fact>
    Public Sub Search_StepsThroughTheHits_AndTellsNoMatchOrNoTerm()
        RunInHost(GetType(ViewerScenarios), NameOf(ViewerScenarios.SearchInText))
    End Sub

End Class

''' <summary>
''' Each public shared method is one scenario the child process runs. It builds its own `Itf` and
''' drives the dialog on its own message loop.
''' </summary>
Public Class ViewerScenarios

    ''' <summary>
    ''' "membrane" appears in the abstract in lower case and in the claim capitalised, and not at
    ''' all in the description, which gives `SearchInText` exactly two hits.
    ''' </summary>
    Private Const Abstract As String = "A fuel cell with a membrane."
    Private Const Claim As String = "1. A Membrane for a fuel cell."
    Private Const Description As String = "The fuel cell described here."

    ' Opens the viewer with the text, runs check on its dialog from the dialog's message loop, and
    ' closes it again.
    Private Shared Sub WithViewer(ByVal itf As Itf, ByVal check As Action(Of Form))
        Dim failure As Exception = Nothing
        Dim t As New Timer With {.Interval = 300}
        ' The timer fires inside the loop started by `Application.Run`. An exception thrown from
        ' the tick would not reach the caller, so it is stored and rethrown, with the original as
        ' inner exception, after `Run` returns.
        AddHandler t.Tick, Sub()
                               ' Stopping first makes the check run only once, even if it takes
                               ' longer than the interval.
                               t.Stop()
                               Try
                                   check(Application.OpenForms.OfType(Of FulltextDialog)().First())
                               Catch ex As Exception
                                   failure = ex
                               End Try
                               itf.Close()
                               Application.ExitThread()
                           End Sub
        itf.SetText("EP1 Fuel cell", Abstract, Claim, Description)
        itf.Show()
        t.Start()
        Application.Run()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private Shared Function Find(ByVal c As Control, ByVal name As String) As Control
        ' Depth-first search by `Name`; it returns `Nothing` when no control matches, and the cast
        ' callers then get `Nothing` too.
        If c.Name = name Then Return c
        For Each child As Control In c.Controls
            Dim found As Control = Find(child, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Sub Click(ByVal c As Control)
        ' Invokes the protected `OnClick` through reflection to raise the control's `Click` event
        ' without real mouse input.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    ' the jump button of a JumpControl
    Private Shared Sub ClickJump(ByVal f As Form, ByVal name As String)
        Click(Find(f, name).Controls.OfType(Of IxsaLix.Controls.SipSimpleButton)().First())
    End Sub

    Public Shared Sub HighlightsAndJumps()
        Dim grp As New SynonymGroup(Schema.Default, "Fuel", Nothing)
        Dim syn As New Synonym(grp, "fuel*", False)
        Dim itf As New Itf
        Dim highlOff As Boolean
        AddHandler itf.DisableHighl, Sub() highlOff = True

        Dim rtf As String = itf.GetHightlightedRtf("A fuel cell, fuels")
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(rtf, "\\highlight[1-9]\d*\\fs\d+\\b fuels?\\").Count)

        WithViewer(itf, Sub(f)
                            Dim box = CType(Find(f, "ShRtfBox1"), RichTextBox)
                            Assert.StartsWith("EP1 Fuel cell", box.Text)

                            ClickJump(f, "JumpToClaim")
                            ' Each jump places the caret at its section's letter-spaced header, so
                            ' the text from `SelectionStart` begins with that header.
                            Assert.StartsWith("< < C l a i m > >", box.Text.Substring(box.SelectionStart))
                            ClickJump(f, "JumpToDescription")
                            Assert.StartsWith("< < D e s c r i p t i o n > >", box.Text.Substring(box.SelectionStart))
                            ClickJump(f, "JumpToAbstract")
                            Assert.StartsWith("< < A b s t r a c t > >" , box.Text.Substring(box.SelectionStart))

                            ' schema off
                            CType(Find(f, "cbEnableSchema"), CheckBox).Checked = False
                            Assert.True(highlOff)
                            Assert.False(CType(box, ShRtfBox).HighlightingEnabled)

                            ' a section switched off leaves the text, and its jump does nothing
                            Find(f, "JumpToClaim").Controls.OfType(Of CheckBox)().First().Checked = False
                            Assert.DoesNotContain("C l a i m", box.Text)
                            ' With the claim section unchecked, its header is gone, so its jump
                            ' must leave the caret where it was.
                            Dim caret As Integer = box.SelectionStart
                            ClickJump(f, "JumpToClaim")
                            Assert.Equal(caret, box.SelectionStart)
                        End Sub)
    End Sub

    Public Shared Sub SearchInText()
        WithViewer(New Itf, Sub(f)
                                Dim box = CType(Find(f, "ShRtfBox1"), RichTextBox)
                                Dim search = CType(Find(f, "txtSearch"), TextBox)
                                Dim hit = Find(f, "lblCurrentHit")
                                Dim cmd = Find(f, "cmdSearch")

                                search.Text = "membrane"
                                ' The search ignores case: hit 1 is "membrane" in the abstract and
                                ' hit 2 is "Membrane" in the claim. A third click goes past the
                                ' last hit and shows "Passed EOD".
                                Click(cmd)
                                Assert.Equal("1/2", hit.Text)
                                Assert.Equal("membrane", box.SelectedText)
                                Click(cmd)
                                Assert.Equal("2/2", hit.Text)
                                Assert.Equal("Membrane", box.SelectedText)
                                Click(cmd)
                                Assert.Equal("Passed EOD", hit.Text)

                                search.Text = "hydrogen"
                                Click(cmd)
                                Assert.Equal("0/0", hit.Text)
                                Assert.Equal(Color.Red, search.BackColor)

                                search.Text = ""
                                Click(cmd)
                                Assert.Equal(Color.Yellow, search.BackColor)
                            End Sub)
    End Sub

End Class
