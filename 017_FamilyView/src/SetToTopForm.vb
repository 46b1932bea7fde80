''' <summary>
''' Dialog where the user picks country and kind pairs from the documents in the view and orders
''' them in lstTop.
''' </summary>
Public Class SetToTopForm

    ''' <summary>
    ''' List of all CC and KD Types which should be displayed
    ''' </summary>
    Private m_ccKdTypeLst As List(Of CCKDType)


    ''' <summary>
    ''' Constructor with famView as parameter
    ''' </summary>
    ''' <param name="famView">The familyView where the document which should be the top doc is shown.</param>
    Public Sub New(ByVal famView As FamilyViewCtrl)
        InitializeComponent()

        Dim ccKDType As CCKDType
        Dim curFam As Family
        Dim curMem As Member
        Dim curDoc As Document
        Dim found As Boolean

        ' One entry per distinct CC across every document of every family, with CCCount holding
        ' how many documents carry that CC.
        m_ccKdTypeLst = New List(Of CCKDType)
        For Each curFam In famView.Families
            For Each curMem In curFam.Members
                For Each curDoc In curMem.Documents
                    'suchen ob CC schon vorhanden ist
                    found = False
                    For Each ccKdTemp As CCKDType In m_ccKdTypeLst
                        'Wenn CC schon vorhanden, haben wir einen Treffer -> hochzählen
                        If ccKdTemp.CC = curDoc.CC Then
                            found = True
                            ccKdTemp.CCCount += 1
                            Exit For
                        End If
                    Next
                    'Wenn cc nicht vorhanden hinzufügen
                    If Not found Then
                        ccKDType = New CCKDType
                        ccKDType.CC = curDoc.CC
                        ccKDType.CCCount = 1
                        m_ccKdTypeLst.Add(ccKDType)
                    End If
                Next
            Next
        Next

        ' This extra localised entry is not taken from any document, so its count stays 0. It is
        ' sorted together with the real CCs.
        ccKDType = New CCKDType
        ccKDType.CC = LngSelect.LocalisationDb.GetLng(2843)
        ccKDType.CCCount = 0
        m_ccKdTypeLst.Add(ccKDType)

        'Alphabetisch sortieren
        m_ccKdTypeLst.Sort(New CCKDTypeSorting)

        'Alle ccKDTypen in das lstCC übertragen
        For Each kdTemp As CCKDType In m_ccKdTypeLst
            ' lstCC shows the CC strings only. Later handlers find the matching entry by comparing
            ' strings, not by index.
            lstCC.Items.Add(kdTemp.CC)
        Next
        'Den ersten Eintrag auswählen
        lstCC.SelectedIndex = 0


        Me.Text = LngSelect.LocalisationDb.GetLng(2845)
    End Sub


    Private Sub lstCC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCC.SelectedIndexChanged
        'Items im lstType löschen
        lstType.Items.Clear()

        'Prüfen ob A,G,U in Type vorhanden sind und in lstType eintragen
        Dim curCC As String
        ' Only the type flags that are still set are listed. Types already moved to lstTop were
        ' cleared and stay hidden.
        curCC = lstCC.Items.Item(lstCC.SelectedIndex)
        For Each kdTp As CCKDType In m_ccKdTypeLst
            If kdTp.CC = curCC Then

                'Application / Publication
                If kdTp.AppPublication Then
                    lstType.Items.Add(LngSelect.LocalisationDb.GetLng(2839))
                End If
                'Grant
                If kdTp.Grant Then
                    lstType.Items.Add(LngSelect.LocalisationDb.GetLng(2841))
                End If
                'Utility
                If kdTp.Utility Then
                    lstType.Items.Add(LngSelect.LocalisationDb.GetLng(2842))
                End If
            End If

        Next

        If lstType.Items.Count > 0 Then
            'Den ersten eintrag auswählen wenn Items vorhanden sind
            lstType.SelectedIndex = 0
        End If

    End Sub

    Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
        ' Both a CC and a type must be selected before an entry can be added to the top list.
        If Not (lstCC.SelectedItem Is Nothing) And Not (lstType.SelectedItem Is Nothing) Then

            Dim ccStr As String
            ccStr = lstCC.Items(lstCC.SelectedIndex)
            For Each ccKdType As CCKDType In m_ccKdTypeLst
                'CC searching
                If ccKdType.CC = ccStr Then

                    'Selected type searching
                    If lstType.Items(lstType.SelectedIndex) = LngSelect.LocalisationDb.GetLng(2839) Then
                        ' Clearing the flag keeps this type out of lstType while it sits in
                        ' lstTop. btnDel sets it again.
                        ccKdType.AppPublication = False
                    End If

                    If lstType.Items(lstType.SelectedIndex) = LngSelect.LocalisationDb.GetLng(2841) Then
                        ccKdType.Grant = False
                    End If

                    If lstType.Items(lstType.SelectedIndex) = LngSelect.LocalisationDb.GetLng(2842) Then
                        ccKdType.Utility = False
                        Exit For
                    End If
                    ' Only the first entry with this CC is changed.
                    Exit For
                End If
            Next

            'Selected type was found and disabled > in listbox moven
            lstTop.Items.Add(lstCC.Items.Item(lstCC.SelectedIndex) & " " & lstType.Items(lstType.SelectedIndex))
            'And remove it from type listbox
            lstType.Items.Remove(lstType.Items(lstType.SelectedIndex))

            'Refresh Type list
            lstType.Refresh()
        Else
            MsgBox("Erst was auswählen")
        End If
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' Index 0 cannot move up, and -1 (no selection) is skipped.
        If lstTop.SelectedIndex >= 1 Then
            Dim tempItem As Object
            tempItem = lstTop.Items(lstTop.SelectedIndex - 1)
            lstTop.Items(lstTop.SelectedIndex - 1) = lstTop.Items(lstTop.SelectedIndex)
            lstTop.Items(lstTop.SelectedIndex) = tempItem
        End If
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If lstTop.SelectedIndex >= 0 Then
            ' The last item cannot move down.
            If (lstTop.SelectedIndex <> lstTop.Items.Count - 1) Then
                Dim tempItem As Object
                tempItem = lstTop.Items(lstTop.SelectedIndex + 1)
                lstTop.Items(lstTop.SelectedIndex + 1) = lstTop.Items(lstTop.SelectedIndex)
                lstTop.Items(lstTop.SelectedIndex) = tempItem
            End If
        End If
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        If lstTop.SelectedIndex >= 0 Then

            'CC und Type aus ausgewählten item holen
            Dim tempTopItem As String = lstTop.Items(lstTop.SelectedIndex)

            ' Top items have the form CC, a space, then type text, and the first space splits
            ' them. For "AB T1", curCC is "AB" and curType is "T1". A CC containing a space would
            ' split in the wrong place.
            Dim curCC As String = tempTopItem.Substring(0, tempTopItem.IndexOf(" ", 0))
            Dim curType As String = tempTopItem.Substring(tempTopItem.IndexOf(" ", 0) + 1, tempTopItem.Length - (tempTopItem.IndexOf(" ", 0) + 1))

            For Each kdTp As CCKDType In m_ccKdTypeLst
                If kdTp.CC = curCC Then
                    'Application / Publication
                    If curType = LngSelect.LocalisationDb.GetLng(2839) Then
                        ' Restores the flag cleared in btnMoveRight, so the type is offered in
                        ' lstType again.
                        kdTp.AppPublication = True
                    End If
                    'Grant
                    If curType = LngSelect.LocalisationDb.GetLng(2841) Then
                        kdTp.Grant = True
                    End If
                    'Utility
                    If curType = LngSelect.LocalisationDb.GetLng(2842) Then
                        kdTp.Utility = True
                        Exit For
                    End If
                    Exit For
                End If
            Next
            'Gewählten eintrag löschen
            lstTop.Items.Remove(lstTop.Items(lstTop.SelectedIndex))
            ' Select curCC again and rebuild lstType with the restored type, also when the
            ' selection does not change.
            lstCC.SelectedIndex = 0
            lstCC.SelectedItem = curCC
            lstCC_SelectedIndexChanged(lstCC, EventArgs.Empty)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel reports Abort, not Cancel, so callers must test for Abort.
        Me.DialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
