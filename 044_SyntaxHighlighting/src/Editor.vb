''' <summary>
''' Creates a ScintillaNET editor control and tries to give it syntax highlighting from an XML file
''' next to the executable. If that fails, it falls back to a plain control. ShowEditor puts that
''' control into a modal FormEditor and copies the trimmed text back into the caller's string only
''' when the dialog reports saved changes. Errors are reported and shown in message boxes rather
''' than rethrown.
''' </summary>
Public Class Editor

    Public Function GetNewEditor() As ScintillaNET.Scintilla
        ' The file name without its extension is the same as the Language value set below.
        Dim ScintillaConfigFile As String = Application.StartupPath & "\sip_syntaxHL.xml"

        Try
            Dim scintilla As ScintillaNET.Scintilla

            Try
                scintilla = New ScintillaNET.Scintilla
            Catch ex As Exception
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
                scintilla = New ScintillaNET.Scintilla
            End Try

            Try
                ' Missing files only raise a warning here, and configuration still runs; any
                ' exception it throws goes to the catch below.
                If System.IO.File.Exists(ScintillaConfigFile) = False Then
                    MsgBox("file not found: " & ScintillaConfigFile)
                End If

                If System.IO.File.Exists(Application.StartupPath & "\SciLexer.dll") = False Then
                    MsgBox("required DLL not found: " & Application.StartupPath & "\SciLexer.dll")
                End If

                scintilla.ConfigurationManager.CustomLocation = ScintillaConfigFile
                scintilla.ConfigurationManager.Language = "sip_syntaxHL"
                scintilla.ConfigurationManager.Configure()
            Catch ex As Exception
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
                ' Disposes the partly configured control and uses a plain one without highlighting.
                scintilla.Dispose()
                scintilla = New ScintillaNET.Scintilla
                MsgBox("(1) syntax highlighting initialisation failed! " & vbNewLine & "error: " & ex.Message)
            End Try

            ' These settings apply to whichever control survived, highlighted or plain.
            scintilla.IsBraceMatching = True
            scintilla.Scrolling.HorizontalWidth = 20
            scintilla.LineWrapping.Mode = ScintillaNET.LineWrappingMode.Word

            scintilla.Scrolling.ScrollBars = System.Windows.Forms.ScrollBars.Both

            scintilla.Dock = DockStyle.Fill

            GetNewEditor = scintilla
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Dim scintilla As New ScintillaNET.Scintilla
            MsgBox("(2) syntax highlighting initialisation failed! " & vbNewLine & "error: " & ex.Message)
            GetNewEditor = scintilla
        End Try
    End Function

    ''' <summary>
    ''' Because txt is ByRef, the edited text replaces the caller's string; it stays unchanged when
    ''' the dialog is cancelled or closed any other way.
    ''' </summary>
    Public Sub ShowEditor(ByRef txt As String)
        Try
            ' The text is read back before the Using block ends, because disposing the form also
            ' disposes the editor placed in its panel.
            Using frmEditor As New FormEditor
            Dim scintilla As ScintillaNET.Scintilla = GetNewEditor()

            scintilla.Font = frmEditor.Font
            scintilla.Text = txt.Trim
            frmEditor.pnlEditor.Controls.Add(scintilla)

            frmEditor.ShowDialog()

            ' sveChngs starts False on each new form and becomes True only through the OK button.
            If frmEditor.sveChngs = True Then
                txt = scintilla.Text.Trim
            End If
            End Using
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
