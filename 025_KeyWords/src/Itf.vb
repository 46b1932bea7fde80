' Builds keyword profiles from document text and shows them in a word-count dialog. One dialog and
' one profile creator are kept as shared class-level state. Each SetText or SetKeyWordsDocIds
' overload feeds the title, abstract, claim and description (numbered 1 to 4) or a single text
' (numbered 0) into a fresh TextProfileCreator and stores it. It then pushes that profile to the
' shared dialog only if the dialog already exists, so ShowDialog must be called for anything to
' appear. OpenPasteDialog and ShowNewTextDialog open standalone dialogs that this shared state
' does not track, and GetWordLst returns the top words without any dialog.
Imports System.Windows.Forms

Imports DocDataDownload

Public Class Itf
    ''' <summary>
    ''' The private constructor leaves the shared members as the only way to use the class.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Registers if the dialog is visible.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Visible() As Boolean
        Get
            ' AndAlso short-circuits, so a dialog that was never created reads as not visible
            ' instead of throwing.
            Return Not (m_dlg Is Nothing) AndAlso m_dlg.Visible
        End Get
    End Property

    Public Shared Sub OpenPasteDialog()
        Dim pasteFrm As New CustomTextPasteDialog

        If pasteFrm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim txtProfileCreator As New TextProfileCreator
            ' Pasted text carries no language, so an empty language code and the number 0 are
            ' passed, as in the single-text SetText overload.
            txtProfileCreator.ProcessText("", pasteFrm.PastedText, 0)
            Dim dlg As New WordCountDialog(txtProfileCreator)
            dlg.CreateTextProfile()
            dlg.Show()
            dlg.CreateOutPut()
        End If
    End Sub
    ''' <summary>
    ''' Set the text to show the keywords of.
    ''' </summary>
    ''' <param name="docIds"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetKeyWordsDocIds(ByVal docIds As Integer(), ByVal fullTextLoader As FullTextLoader)
        Dim textProfileCreator As New TextProfileCreator
        ' A document that fails to load or process is reported and skipped without stopping the
        ' loop. Sections already added from it before the failure, such as its title, stay in the
        ' profile.
        For Each docId As Integer In docIds
            Try
                fullTextLoader.LoadFulltext(docId)
                textProfileCreator.ProcessText(fullTextLoader.TitleLng, fullTextLoader.Title, 1)
                textProfileCreator.ProcessText(fullTextLoader.AbstactLng, fullTextLoader.Abstract, 2)
                textProfileCreator.ProcessText(fullTextLoader.ClaimLng, fullTextLoader.Claim, 3)
                textProfileCreator.ProcessText(fullTextLoader.DescriptionLng, fullTextLoader.Description, 4)
            Catch ex As Exception
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        Next

        ' The shared profile is replaced only after every document has been processed. An empty
        ' docIds array still replaces it, with an empty profile.
        m_textProfileCreator = textProfileCreator
        ' RefreshDialog does nothing when no dialog exists, but the stored profile is used by the
        ' next ShowDialog.
        RefreshDialog()
    End Sub
    ''' <summary>
    ''' Set the text to show the keywords of.
    ''' </summary>
    ''' <param name="title"></param>
    ''' <param name="abstract"></param>
    ''' <param name="clm"></param>
    ''' <param name="dsc"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetText(ByVal titleLng As String, ByVal title As String, ByVal abstractLng As String, ByVal abstract As String, ByVal clmLng As String, ByVal clm As String, ByVal descriptionLng As String, ByVal dsc As String)
        Dim textProfileCreator As New TextProfileCreator
        textProfileCreator.ProcessText(titleLng, title, 1)
        textProfileCreator.ProcessText(abstractLng, abstract, 2)
        textProfileCreator.ProcessText(clmLng, clm, 3)
        textProfileCreator.ProcessText(descriptionLng, dsc, 4)

        m_textProfileCreator = textProfileCreator
        RefreshDialog()
    End Sub
    ''' <summary>
    ''' Set the text to show the keywords of.
    ''' </summary>
    ''' <param name="title"></param>
    ''' <param name="abstract"></param>
    ''' <param name="clm"></param>
    ''' <param name="dsc"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetText(ByVal title As String, ByVal abstract As String, ByVal clm As String, ByVal dsc As String)
        Dim textProfileCreator As New TextProfileCreator
        ' This works like the overload above, but with empty language codes for every section.
        textProfileCreator.ProcessText("", title, 1)
        textProfileCreator.ProcessText("", abstract, 2)
        textProfileCreator.ProcessText("", clm, 3)
        textProfileCreator.ProcessText("", dsc, 4)

        m_textProfileCreator = textProfileCreator
        RefreshDialog()
    End Sub
    ''' <summary>
    ''' Set the text to show the keywords of.
    ''' </summary>
    ''' <param name="text">The text to get the top keywords</param>
    ''' <remarks></remarks>
    Public Shared Sub SetText(ByVal text As String, ByVal lng As String)
        Dim textProfileCreator As New TextProfileCreator
        textProfileCreator.ProcessText(lng, text, 0)

        m_textProfileCreator = textProfileCreator
        RefreshDialog()
    End Sub

    ''' <summary>
    ''' The returned dialog is separate from m_dlg, so Visible, RefreshDialog and HideDialog never
    ''' affect it.
    ''' </summary>
    Public Shared Function ShowNewTextDialog(ByVal text As String, ByVal lng As String) As WordCountDialog
        Dim textProfileCreator As New TextProfileCreator
        textProfileCreator.ProcessText(lng, text, 0)
        Dim dlg = New WordCountDialog(textProfileCreator)
        dlg.CreateTextProfile()
        dlg.Show()
        dlg.CreateOutPut()
        Return dlg
    End Function

    Protected Shared m_dlg As WordCountDialog
    Protected Shared m_textProfileCreator As TextProfileCreator

    Public Shared Sub ShowDialog()
        Try
            ' The previous dialog is disposed before being replaced, so repeated calls leave a
            ' single tracked dialog built from the current shared profile.
            If Not (m_dlg Is Nothing) Then
                m_dlg.Dispose()
            End If
            m_dlg = New WordCountDialog(m_textProfileCreator)
            m_dlg.Show()
            m_dlg.CreateOutPut()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            ShowError(ex)
        End Try
    End Sub
    Public Shared Sub RefreshDialog()
        If Not (m_dlg Is Nothing) Then
            m_dlg.SetTextProfile(m_textProfileCreator)
        End If
    End Sub
    Public Shared Sub HideDialog()
        Try
            If Not (m_dlg Is Nothing) Then
                ' Hide keeps the dialog object alive, so later RefreshDialog calls still update it
                ' and Visible turns False.
                m_dlg.Hide()
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            ShowError(ex)
        End Try
    End Sub
    Protected Shared Sub ShowError(ByVal ex As Exception)
    End Sub


    ''' <summary>
    ''' Unlike the SetText overloads, this rebuilds the dialog through ShowDialog when one exists,
    ''' which also shows a hidden dialog again. With no dialog, the profile is only stored.
    ''' </summary>
    Public Shared Sub SetTextProfile(ByVal textP As TextProfileCreator)
        m_textProfileCreator = textP
        If Not (m_dlg Is Nothing) Then
            ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Get Top keywords
    ''' </summary>
    ''' <param name="docIds"></param>
    ''' <param name="fullTextLoader"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWordLst(ByVal docIds() As Integer, ByVal fullTextLoader As FullTextLoader) As Word()
        ' This uses the same per-document loop and error handling as SetKeyWordsDocIds, but the
        ' profile stays local, so the shared dialog and profile are left unchanged.
        Dim textProfileCreator As New TextProfileCreator
        For Each docId As Integer In docIds
            Try
                fullTextLoader.LoadFulltext(docId)
                textProfileCreator.ProcessText(fullTextLoader.TitleLng, fullTextLoader.Title, 1)
                textProfileCreator.ProcessText(fullTextLoader.AbstactLng, fullTextLoader.Abstract, 2)
                textProfileCreator.ProcessText(fullTextLoader.ClaimLng, fullTextLoader.Claim, 3)
                textProfileCreator.ProcessText(fullTextLoader.DescriptionLng, fullTextLoader.Description, 4)
            Catch ex As Exception
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        Next

        Dim textProf As Textprofile = textProfileCreator.GetTextprofile(True, False, False)
        GetWordLst = textProf.GetTop(-1)
    End Function
End Class
