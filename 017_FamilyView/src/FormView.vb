' Hosts a family view control and lets the user choose documents in it, then hands the chosen
' document ids back to the caller. A filter dialog delivers document ids and representatives
' through its sendDocIds event, and FilterAnalysis uses them to sort the view. Several other
' dialogs change only the selection: a set-to-top dialog checked against the fkdMAt table, a
' patent number dialog, the space key and a context menu. Every path ends in SetEndVisibility or a
' direct Invalidate, so the control repaints. The fields m_docid_lst, m_representative and
' m_manuel are shared by these handlers; OK raises senddocids with the selected ids and then
' closes the form.
Imports LngSelect.LocalisationDb
Imports IxsaLix.Dialogs
Imports IxsaLix.Data.Database
Public Class FormView

    ''' <summary>
    ''' Created on the first filter click and reused afterwards, so the dialog keeps its earlier
    ''' settings; its sendDocIds event fills the two lists below.
    ''' </summary>
    Private WithEvents m_frmfilter As FormFilter
    Private WithEvents m_SetTopTop As SetToTopForm
    Private WithEvents m_PatNoSel As PatNoSelectForm

    ''' <summary>
    ''' Hold the last filter result until the next one replaces it; FilterAnalysis and
    ''' btnSelAll_Click read them, and they are empty before any filter was accepted.
    ''' </summary>
    Private m_docid_lst As New List(Of Long)
    Private m_representative As New List(Of Long)
    ''' <summary>
    ''' Raised only by btnOk_click, just before the form closes with OK.
    ''' </summary>
    Public Event senddocids(ByVal lst() As Integer)
    Private m_manuel As Boolean = True ' legt fest ob nach filter automatisch die Familien angezeigt werden oder nicht

    Sub New()

        InitializeComponent()
        LoadKindOfDocuments.LoadKdDes()

    End Sub

    ''' <summary>
    ''' Runs while the filter dialog is still open, so both lists are already assigned when
    ''' btnFamMem_click calls FilterAnalysis after ShowDialog returns.
    ''' </summary>
    Private Sub GetDocidsFromSearch(ByVal lst As List(Of Long), ByVal representatives As List(Of Long)) Handles m_frmfilter.sendDocIds
        m_docid_lst = lst
        m_representative = representatives
    End Sub

    ''' <summary>
    ''' Sets the localised captions and marks the ids in Glob.DocIdsLst as representatives in the
    ''' control.
    ''' </summary>
    Private Sub FormView_load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        Me.Text = GetLng(2844S)
        btnShowAll.Text = GetLng(7057S)
        AllPatentsOfZenvaTec.Text = GetLng(7052S)
        ttFamMembers.SetToolTip(btnFamMem, GetLng(7055S))
        sd.SetRepresentative(Glob.DocIdsLst)
        Me.BringToFront()
    End Sub


    Private Sub btnClearAll_click(sender As Object, e As System.EventArgs) Handles btnClearAll.Click
        ' The view is cleared and re-rendered only if the user confirms with Yes.
        If SipDialog.Show(GetLng(7074S), "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Dim sd As New SelectedDocuments(FamilyViewCtrl1)
            sd.ClearAll()
            Release(sd)
            SetEndVisibility(sd)
        End If
    End Sub

    Private Sub Release(ByVal sd As SelectedDocuments)
    End Sub

    Private Sub btnFamMem_click(sender As Object, e As System.EventArgs) Handles btnFamMem.Click
        Dim kindOfDocs As New LoadKindOfDocuments(FamilyViewCtrl1)
        If m_frmfilter Is Nothing Then
            ' The ShowDialog call on the next line relies on this call having set m_frmfilter.
            kindOfDocs.InitComponents(m_frmfilter)
        End If
        m_frmfilter.ShowDialog()
        ' The view is refiltered only when the dialog closes with OK; Cancel leaves it unchanged.
        If m_frmfilter.DialogResult = Windows.Forms.DialogResult.OK Then
            FilterAnalysis()
            If m_docid_lst.Count = 0 Then
            End If
        End If
        Me.BringToFront()
    End Sub

    Private Sub btnOk_click(sender As Object, e As System.EventArgs) Handles btnOK.Click

        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        Dim selDocIds() As Integer = Nothing
        ' Nothing means there is no selection: a localised message is shown and the form stays
        ' open.
        selDocIds = sd.GetSelectedDocIds()
        If (selDocIds Is Nothing) Then
            MsgBox(GetLng(623S))
        Else
            RaiseEvent senddocids(selDocIds)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub


    Private Sub FilterAnalysis()
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        ' Orders the view by the filter's ids and representatives, then applies the current show
        ' mode.
        sd.SortByDocIds(m_docid_lst, m_representative)
        SetEndVisibility(sd)
    End Sub


    Private Sub SetEndVisibility(ByVal sd As SelectedDocuments)

        ' In non-manual mode visibility is set to True and then to False before the families are
        ' opened; in both branches families are opened and the control is repainted.
        If Not m_manuel Then
            sd.SetVisible(True)
            sd.SetVisible(False)
            sd.OpenFamily()
        Else
            sd.OpenFamily()
        End If
        FamilyViewCtrl1.Invalidate()
    End Sub

    Private Sub btnShowAll_click(sender As Object, e As System.EventArgs) Handles btnShowAll.Click
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        ' Toggles m_manuel and passes the new value to SetVisible. Example: starting from True,
        ' the first click sets False and shows caption 2561, and a second click restores True and
        ' caption 7057.
        If m_manuel Then
            m_manuel = False
            sd.SetVisible(m_manuel)
            btnShowAll.LngId = 0
            btnShowAll.Text = GetLng(2561S)
        Else
            m_manuel = True
            sd.SetVisible(m_manuel)
            btnShowAll.LngId = 0
            btnShowAll.Text = GetLng(7057S)
        End If
        FamilyViewCtrl1.Invalidate()
    End Sub

    ''' <summary>
    ''' Rebuild de view
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReset_click(sender As Object, e As System.EventArgs) Handles btnReset.Click
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        Dim mg As New FamVwMngr
        ' Clears everything, restores the representatives with SetRepraes, then reapplies the
        ' current show mode.
        sd.ClearAll()
        sd.SetRepraes()
        SetEndVisibility(sd)
    End Sub


    Private Sub btnCancel_click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub FamilyViewCtrl1_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FamilyViewCtrl1.KeyDown

        ' Only the space key selects, and only the documents of families whose Hover flag is set.
        ' Selection is added but never removed, and the control is not invalidated here.
        If Not e.KeyCode = Keys.Space Then
            Exit Sub
        End If
        For Each fam As Family In FamilyViewCtrl1.Families()
            If fam.Hover Then
                For Each member As Member In fam.Members
                    For Each doc As Document In member.Documents
                        doc.IsSelected = True
                    Next
                Next
            End If
        Next

    End Sub

    Private Sub FamilyViewCtrl1_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FamilyViewCtrl1.MouseClick

        ' Only a right click opens the context menu, placed at the cursor's screen position.
        If Not e.Button = Windows.Forms.MouseButtons.Right Then
            Exit Sub
        End If
        cmsSelectAllOfFamily.Show(MousePosition.X, MousePosition.Y)
    End Sub

    Private Sub AllPatentsOfZenvaTec_click(sender As Object, e As System.EventArgs) Handles AllPatentsOfZenvaTec.Click
        ' Context menu action that performs the same selection as the space key for hovered
        ' families.
        For Each fam As Family In FamilyViewCtrl1.Families()
            If fam.Hover Then
                For Each member As Member In fam.Members
                    For Each doc As Document In member.Documents
                        doc.IsSelected = True
                    Next
                Next
            End If
        Next
    End Sub

#Region "setToTop"

    ''' <summary>
    ''' Open dialog for user defined representative selection 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        ' The dialog is reused while it exists and is created again when it is Nothing or
        ' disposed; its list items are converted to strings and used only when it closes with OK.
        If m_SetTopTop Is Nothing Then
            m_SetTopTop = New SetToTopForm(FamilyViewCtrl1)
        End If
        If m_SetTopTop.IsDisposed() Then
            m_SetTopTop = New SetToTopForm(FamilyViewCtrl1)
        End If

        If m_SetTopTop.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim listSetTopTop As New List(Of String)
            For Each item As Object In m_SetTopTop.lstTop.Items
                listSetTopTop.Add(CStr(item))
            Next

            SetToTop_Select(listSetTopTop)
        End If

    End Sub

    ''' <summary>
    ''' Select in view all documenst which correspond user defined selection
    ''' </summary>
    ''' <param name="lst"></param>
    ''' <remarks></remarks>
    Private Sub SetToTop_Select(ByVal lst As List(Of String))
        ' Clears every document and family selection first, so the result reflects only the given
        ' entries.
        For Each fam As Family In FamilyViewCtrl1.Families()
            For Each mem As Member In fam.Members
                For Each doc As Document In mem.Documents
                    doc.IsSelected = False
                Next
            Next
            fam.IsSelected = False
        Next

        Dim listFkdMat As New List(Of FkdMat)()
        Dim cn As New Connector
        ' Loads every fkdMAt row (CC, KD, TYPE) ordered by CC; if the connection fails the list
        ' stays empty and no document can match below.
        If cn.Connect(INavOptions.ExtendedInterface.Default.ConstDbPath, True) = True Then
            Dim rs As RecordSet = cn.GetRecordSet("Select * from fkdMAt order by cc")
            If rs IsNot Nothing Then
                While rs.ReadNext()
                    Dim f As New FkdMat()
                    f.CC = rs.ValStr("CC")
                    f.KD = rs.ValStr("KD")
                    f.Type = rs.ValNum("TYPE")

                    listFkdMat.Add(f)
                End While
                rs.Close()
            End If
            cn.Close()
        End If

        Dim lstFamsel As New List(Of Long)

        For Each str As String In lst
            ' Each entry must contain a space: the text before the first space is the country
            ' part, the rest is a label. Example: "US X" gives strCc "US" and strNo "X".
            Dim strCc As String = str.Substring(0, str.IndexOf(" ", 0))
            Dim strNo As String = str.Substring(str.IndexOf(" ", 0) + 1, str.Length - (str.IndexOf(" ", 0) + 1))
            ' The label is compared with three localised texts that give type 0, 2 or 1; no match
            ' leaves -100, and the entry is skipped.
            Dim iTyp As Long = -100

            If strNo = GetLng(2839S) Then
                iTyp = 0
            End If
            If strNo = GetLng(2841S) Then
                iTyp = 2
            End If
            If strNo = GetLng(2842S) Then
                iTyp = 1
            End If

            If iTyp >= 0 Then
                For Each fam As Family In FamilyViewCtrl1.Families

                    Dim docSelectedInFam As Boolean = False
                    ' lstFamsel spans all entries, so a family that already got a selection from
                    ' an earlier entry is skipped, and each family is selected by at most one
                    ' entry.
                    If lstFamsel.Contains(fam.FamId) Then
                        Continue For
                    End If

                    For Each doc As Document In fam.AllDocs

                        ' When the country part equals localised text 2843, documents of every
                        ' country are checked; otherwise only documents whose CC equals it.
                        If strCc = GetLng(2843S) Then

                            For Each mat As FkdMat In listFkdMat
                                ' A document matches when an fkdMAt row has its CC, its KD and the
                                ' chosen type. For type 0, kind codes A3, A4, A5, D1 and D2
                                ' (compared upper-cased) are excluded.
                                If mat.CC = doc.CC And mat.KD = doc.Kd AndAlso mat.Type = iTyp Then
                                    If iTyp = 0 Then
                                        If Not doc.Kd.ToUpper = "A3" And
                                        Not doc.Kd.ToUpper = "A4" And
                                        Not doc.Kd.ToUpper = "A5" And
                                        Not doc.Kd.ToUpper = "D1" And
                                        Not doc.Kd.ToUpper = "D2" Then
                                            doc.IsSelected = True
                                            docSelectedInFam = True
                                        End If
                                    Else
                                        doc.IsSelected = True
                                        docSelectedInFam = True
                                    End If
                                End If
                            Next
                        Else

                            If strCc = doc.CC Then

                                For Each mat As FkdMat In listFkdMat
                                    If mat.CC = doc.CC And mat.KD = doc.Kd AndAlso mat.Type = iTyp Then
                                        If iTyp = 0 Then
                                            If Not doc.Kd.ToUpper = "A3" And
                                            Not doc.Kd.ToUpper = "A4" And
                                            Not doc.Kd.ToUpper = "A5" And
                                            Not doc.Kd.ToUpper = "D1" And
                                            Not doc.Kd.ToUpper = "D2" Then
                                                doc.IsSelected = True
                                                docSelectedInFam = True
                                            End If
                                        Else
                                            doc.IsSelected = True
                                            docSelectedInFam = True
                                        End If
                                    End If
                                Next

                            End If
                        End If

                    Next
                    ' Recording the family makes later entries skip it.
                    If docSelectedInFam Then
                        lstFamsel.Add(fam.FamId)
                    End If

                Next
            End If
        Next

        FamilyViewCtrl1.Invalidate()

    End Sub
#End Region

#Region "patno select"
    Private Sub cmdPatNoSelect_Click(sender As System.Object, e As System.EventArgs) Handles cmdPatNoSelect.Click
        If m_PatNoSel Is Nothing Then
            m_PatNoSel = New PatNoSelectForm()
        End If
        If m_PatNoSel.IsDisposed Then
            m_PatNoSel = New PatNoSelectForm()
        End If
        m_PatNoSel.ShowDialog()
        If m_PatNoSel.DialogResult = Windows.Forms.DialogResult.OK Then
            DoPatNoSelection(m_PatNoSel.txtPatNo.Text)
        End If

    End Sub

    Private Sub DoPatNoSelection(ByVal patNos As String)

        ' Parses the free text into entries holding country code, number and kind code.
        Dim pnLst As System.Collections.ArrayList = PatentNumberParser.GetPatNoList(patNos)

        ' All earlier selections are cleared before the numbers are applied.
        For Each fam As Family In FamilyViewCtrl1.Families()
            For Each mem As Member In fam.Members
                For Each doc As Document In mem.Documents
                    doc.IsSelected = False
                Next
            Next
            fam.IsSelected = False
        Next


        For Each typ As PatentNumberParser.typePatNo In pnLst

            For Each fam As Family In FamilyViewCtrl1.Families()

                For Each doc As Document In fam.AllDocs
                    ' All three parts must be equal; one number can select documents in several
                    ' families, and numbers that match nothing are ignored.
                    If doc.CC = typ.cc And doc.DocNo = typ.docNo And doc.Kd = typ.kd Then
                        doc.IsSelected = True
                    End If

                Next
            Next

        Next
        FamilyViewCtrl1.Invalidate()


    End Sub
#End Region

    Private Sub btnSelAll_Click(sender As Object, e As System.EventArgs) Handles btnSelAll.Click
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        ' Selects the documents of the last filter result, then applies the current show mode;
        ' before any filter this list is empty.
        sd.SelectAll(m_docid_lst)
        SetEndVisibility(sd)

    End Sub
End Class
