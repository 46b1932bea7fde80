' Shows a stop word list in an editable grid. The user can add, edit, remove, filter and import
' entries, and can create, open or save the list from the menu. The list passed to the constructor
' is held in m_list, and Init binds it to the grid on Load and again whenever a menu action
' replaces or reloads it. Edits change m_list or the Stopword objects it holds, then update the
' grid with ShowList or row Init. The m_initialising flag keeps cbLngAll and the grid's ShowAll
' state from echoing changes back to each other.
Imports LngSelect
Imports SipControls2

Public Class ManageStopWordDialog
    Inherits Form

    ''' <summary>
    ''' Liste von Stoppwörtern
    ''' </summary>
    Protected m_list As SubWordList

    ''' <summary>
    ''' Legt fest, ob sich der Dialog noch im Initialisierungsprozess befindet
    ''' </summary>
    Protected m_initialising As Boolean

    ''' <summary>
    ''' Erzeugt einen neuen Dialog zusm editieren einer Stopword Liste
    ''' </summary>
    ''' <param name="list">Die zu editierende Stoppwortliste</param>
    Public Sub New(ByVal list As SubWordList)

        ' m_list must be assigned before SetFormTitle runs at the end of the constructor, because
        ' SetFormTitle reads IsDefault, IsProject and FileName from it.
        m_list = list
        ' The flag is raised while the designer builds the controls. Any CheckedChanged or
        ' ShowAllChanged events fired during setup then return early, instead of driving a grid
        ' that has no list bound until Init runs on Load.
        m_initialising = True
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Lng Filter Checkboxes hinzufügen
        Dim cbList As New Generic.List(Of CheckBox)
        ' The grid receives these language checkboxes as one array, in this order. cbLngAll is not
        ' part of it and is handled separately by cbLngAll_CheckedChanged.
        cbList.Add(cbLng1)
        cbList.Add(cbLng2)
        cbList.Add(cbLng3)
        cbList.Add(cbLng4)
        cbList.Add(cbLng5)
        cbList.Add(cbLng7)
        cbList.Add(cbLng8)
        cbList.Add(cbLng9)
        cbList.Add(cbLng10)
        cbList.Add(cbLng11)
        dgvStopWords.AddLngFilterCheckBox(cbList.ToArray)

        ' The flag is cleared before Translate and SetFormTitle. From here on, the checkbox and
        ' grid handlers act on changes.
        m_initialising = False
        Translate()
        SetFormTitle()
    End Sub

    ''' <summary>
    ''' Übersetzt Oberflächenelemente
    ''' </summary>
    Protected Sub Translate()
        ' Menu captions are looked up in LocalisationDb by numeric text id.
        tsmNewProject.Text = LocalisationDb.GetLng(333)
        tsmOpenProject.Text = LocalisationDb.GetLng(13)
        tsmSaveProject.Text = LocalisationDb.GetLng(211)
        tsmImportProject.Text = LocalisationDb.GetLng(4978)
        tsmClose.Text = LocalisationDb.GetLng(1999) '"Schliessen"
        tsmProject.Text = LocalisationDb.GetLng(327) 'Datei
    End Sub

    ''' <summary>
    ''' Setzt den Fensternamen
    ''' </summary>
    Protected Sub SetFormTitle()
        Dim stitle As String = ""

        ' Only a default list gets a localised prefix, and the prefix depends on whether it is the
        ' project list or the global list. Any other list shows just its file name: a non-default
        ' list with FileName "a.txt" gets the title "a.txt".
        If (m_list.IsDefault) Then
            If (m_list.IsProject) Then
                stitle = LocalisationDb.GetLng(5011)
            Else
                stitle = LocalisationDb.GetLng(5012)
            End If
        End If

        stitle &= m_list.FileName

        Me.Text = stitle
    End Sub

    Private Sub ManageStopWordDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    ''' <summary>
    ''' Initialisiert den Inhalt des Dialogfensters
    ''' </summary>
    Public Sub Init()

        ' Rebinds the grid completely from the current m_list, the state of cbLngAll and a new
        ' SimpleFilter built from the filter text. Calling Init after m_list has been replaced
        ' therefore shows the new list with the same filter text and language setting.
        Me.dgvStopWords.List = m_list
        Me.dgvStopWords.ShowAllLng = Me.cbLngAll.Checked
        Me.dgvStopWords.FilterActive = True
        dgvStopWords.Filter = New SimpleFilter
        Me.dgvStopWords.Filter.Expression = Me.txtFilter.Text
        Me.dgvStopWords.ShowList()

    End Sub

    ''' <summary>
    ''' Aktualisiert die Liste 
    ''' </summary>
    Private Sub RefreshList()

        ' Unlike Init, this keeps an existing filter object and only updates its expression. A new
        ' SimpleFilter is created only if none is set.
        If Me.dgvStopWords.Filter Is Nothing Then
            Me.dgvStopWords.Filter = New SimpleFilter
        End If

        Me.dgvStopWords.Filter.Expression = Me.txtFilter.Text
        Me.dgvStopWords.ShowList()

    End Sub

    ''' <summary>
    ''' Fügt ein neues Stoppwort hinzu
    ''' </summary>
    Public Sub AddNewStopword()
        ' Nothing is added when the edit dialog is not confirmed with OK.
        Dim dlg As New EditStopwordDialog
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim stw As New Stopword()
            stw.Lng = dlg.Lng
            stw.StopWord = dlg.Word
            ' The new entry takes IsProject from the list it is added to, so it matches that
            ' list's kind.
            stw.IsProject = Me.m_list.IsProject
            m_list.AddStopWord(stw)
            ' The grid is refreshed with ShowList, the same call Init and RefreshList use to
            ' display the list.
            Me.dgvStopWords.ShowList()

        End If
    End Sub

    ''' <summary>
    ''' Entfernt die Selektierten Stopwörter
    ''' </summary>
    Public Sub RemoveSelected()
        ' With no rows selected, the loop does nothing and only RefeshLngCbCount runs.
        Dim rows() As KeyWords.StopWordRow = Me.dgvStopWords.GetSelectedRows

        Dim stw As Stopword
        For Each row As StopWordRow In rows

            stw = row.Stw
            ' Each entry is removed from m_list and its row is removed from the grid one at a
            ' time, so ShowList is not called here.
            m_list.RemoveStopword(stw)
            row.Remove()
        Next

        ' Called once after all removals rather than once per row.
        Me.dgvStopWords.RefeshLngCbCount()
    End Sub

    ''' <summary>
    ''' Editiert die selektierte Zeile
    ''' </summary>
    Public Sub EditSelectedRow()

        Dim rows() As KeyWords.StopWordRow = Me.dgvStopWords.GetSelectedRows

        Dim stw As Stopword
        ' Editing needs exactly one selected row. With none or several selected, the method
        ' returns without a message.
        If rows.Length = 1 Then
            stw = rows(0).Stw
            Dim row As KeyWords.StopWordRow = rows(0)
            Dim dlg As New EditStopwordDialog()
            dlg.Word = stw.StopWord
            dlg.Lng = stw.Lng
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The Stopword object held by the row is changed in place rather than removed and
                ' re-added through m_list. Then only row.Init is called for that row, not
                ' ShowList.
                stw.StopWord = dlg.Word
                stw.Lng = dlg.Lng
                row.Init()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zeigt die Hilfeseite zu Stoppwörtern an
    ''' </summary>
    Protected Sub ShowHelp()
        ' Failures are reported and shown here and are not rethrown, so the catch blocks in
        ' tsmHelp_Click and the HelpRequested handler never receive them.
        Try

            SipServerComm.HelpLink.OpenHelp("G_Lnk_Help_Stopwords_")
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Setzt den Filter
    ''' </summary>
    Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
        Try

            RefreshList()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Reagiert auf änderungen der All Checkbox
    ''' </summary>
    Private Sub cbLngAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLngAll.CheckedChanged
        Try
            ' While the flag is set, the change comes from the constructor or from
            ' dgvStopWords_ShowAllChanged, and it is not pushed back to the grid.
            If m_initialising Then
                Return
            End If

            ' Copies the checkbox state to the grid and displays the list again.
            Me.dgvStopWords.ShowAllLng = Me.cbLngAll.Checked
            Me.dgvStopWords.ShowList()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Reagiert auf die Änderung der ShowAll Property
    ''' </summary>
    Private Sub dgvStopWords_ShowAllChanged() Handles dgvStopWords.ShowAllChanged
        Try
            ' Skipped during construction, and also when the change was started by this handler
            ' pair itself.
            If m_initialising Then
                Return
            End If

            ' Setting Checked raises cbLngAll_CheckedChanged. Because the flag is raised, that
            ' handler returns early, so the grid's change is mirrored on the checkbox without a
            ' second ShowList call or a loop back to the grid.
            m_initialising = True
            Me.cbLngAll.Checked = Me.dgvStopWords.ShowAllLng
            m_initialising = False
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Importiert eine andere Projektliste
    ''' </summary>
    Public Sub Import()
        ' A file name of Nothing skips the import.
        Dim file As String = WordList.OpenSwDlg("")

        If file IsNot Nothing Then
            ' The chosen file is loaded into a separate SubWordList, and its entries are merged
            ' into m_list with AddStopWords.
            Dim list As New SubWordList()
            list.FileName = file
            list.Load()
            m_list.AddStopWords(list)
        End If
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Liste
    ''' </summary>
    Private Sub tsmNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmNewProject.Click
        Try
            ' Only a default list can be replaced from this menu item; for any other list it does
            ' nothing. m_list is pointed at the new project or global list held by
            ' WordList.Default, and Init rebinds the grid to it.
            If m_list.IsDefault Then
                If m_list.IsProject Then
                    WordList.Default.CreateNewProjectList()
                    m_list = WordList.Default.ProjectList
                Else
                    WordList.Default.CreateNewGlobalList()
                    m_list = WordList.Default.GlobalList
                End If
                Init()
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub tsmOpenProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmOpenProject.Click
        Try
            ' Follows the same pattern as tsmNewProject_Click. The open call and the list swap
            ' apply only to a default list, and the project or global variant is chosen by
            ' IsProject.
            If m_list.IsDefault Then
                If m_list.IsProject Then
                    WordList.Default.OpenProjectList()
                    m_list = WordList.Default.ProjectList
                Else
                    WordList.Default.OpenGlobalList()
                    m_list = WordList.Default.GlobalList
                End If
                Init()
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub tsmSaveProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSaveProject.Click
        Try
            ' Saving keeps the current m_list, and Init is called afterwards to display it again.
            If m_list.IsDefault Then
                If m_list.IsProject Then
                    WordList.Default.SaveProjectList()
                Else
                    WordList.Default.SaveGlobalList()
                End If
                Init()
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub SpeicherunUnterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeicherunUnterToolStripMenuItem.Click
        Try
            ' Save-as variant of tsmSaveProject_Click, with the same default-list check and
            ' project or global choice.
            If m_list.IsDefault Then
                If m_list.IsProject Then
                    WordList.Default.SaveProjectListAs()
                Else
                    WordList.Default.SaveGlobalListAs()
                End If
                Init()
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub tsmImportProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmImportProject.Click
        Try
            ' Unlike the other file menu items, this runs for any list, default or not, and then
            ' displays the list again with Init.
            WordList.Default.AppendToList(m_list)

            Init()

        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub tsmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmClose.Click
        Try
            ' Closes without setting DialogResult, unlike cmdClose_Click.
            Me.Close()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub tsmHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmHelp.Click
        Try
            ShowHelp()

        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ManageStopWordDialog_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try
            ' Pressing help on the form opens the same page as the help menu item.
            ShowHelp()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            EditSelectedRow()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            AddNewStopword()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Try
            RemoveSelected()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            ' DialogResult is set to OK before closing, so a caller of ShowDialog receives OK from
            ' this button.
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
End Class
