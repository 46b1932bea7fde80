Imports IxsaLix
Imports System.Threading

Namespace Download
    ''' <summary>
    ''' Loader that splits each document into one inquiry step for its metadata, then one retrieval
    ''' step per page. The subclass supplies both steps.
    ''' </summary>
    Friend MustInherit Class BaseMTSepLoader
        Inherits BaseMTLoader

        Protected MustOverride Function LoadInquery(ByVal oPat As LoadItem) As Boolean
        Protected MustOverride Function LoadRetrieval(ByVal oPat As LoadItem, ByVal iPgNo As Integer) As Boolean

        Public Sub New(ByVal oDwnld As BaseDownload)
            MyBase.New(oDwnld)
        End Sub
        Public Overrides Sub Close()
            MyBase.Close()
        End Sub

        Protected Overrides Sub loadNow()
            ' With an empty load list there is nothing to pick, so neither pass runs.
            If m_oDwnld.loadData.getLoadCount = 0 Then Exit Sub

            ' Only one inquiry is started before the retrieval pass, so pages of an already
            ' inquired document can start before every inquiry has been dispatched. The remaining
            ' inquiries follow after the retrievals.
            LoadInqueries(1)
            LoadRetrievals()
            LoadInqueries()
            'erreichen wollen wir möglichst schnell das erste Bild, dann müssen die Inqueries gespeichert werden und das erste Bild muss gespeichert werden
            'dies wird  realisiert mit dem loadNow-Boost
            ' laden wiederholt, bis kein Page-Task mehr da ist. die Page-Tasks sind doppelt: canBeLoaded, loadNow
            'bevor nicht alle canNowLoaded-Tasks geladen sind: nicht laden!

            ''laden:
            'Inqueries: Multitask. Das sind die Canban (und andere Füße). Immer was laden, bis alle isLoading sind. (canBeLoaded).
            'Retrievals: single task
        End Sub

        ''' <summary>
        ''' Any response that is not a BaseSepDwnldThreadResponse makes the DirectCast throw.
        ''' Inquiry responses clear Loading on the document, and every other type clears it on page
        ''' iPgNo. Always returns False.
        ''' </summary>
        Protected Overrides Function handleResponse(ByVal oRsp As BaseDwnldThreadResponse) As Boolean
            'das loading abstellen
            Dim oSepRsp As BaseSepDwnldThreadResponse = DirectCast(oRsp, BaseSepDwnldThreadResponse)
            If oSepRsp.lTyp = BaseSepDwnldThreadResponse.eRspTyp.RT_INQ Then
                oRsp.oPat.Loading = False
            Else
                oRsp.oPat(oRsp.iPgNo).Loading = False
            End If

            Return False
        End Function

        ''' <summary>
        ''' lMax limits how many inquiries are started. It is decremented after each one and stops
        ''' only on reaching exactly 0. So 1 starts one, and the default -1 (or 0) goes -2, -3 … and
        ''' never stops on the count.
        ''' </summary>
        Private Sub LoadInqueries(Optional ByVal lMax As Integer = -1)
            ' A Static local in an instance method exists once per loader instance. The mutex
            ' therefore serializes concurrent inquiry passes of this loader only.
            Static oMutxInq As New Mutex

            Dim bOK As Boolean = True
            oMutxInq.WaitOne()

            Try
                Dim oPat As LoadItem = Nothing
                GetNextInqPat(oPat)
                While Not oPat Is Nothing And bOK
                    ' A False result ends the pass, and no further document is picked.
                    bOK = LoadInquery(oPat)
                    lMax -= 1
                    If lMax = 0 Then bOK = False
                    If bOK Then GetNextInqPat(oPat)
                End While
            Finally
                ' Released in Finally so an exception from LoadInquery cannot leave the mutex
                ' held.
                oMutxInq.ReleaseMutex()
            End Try
        End Sub

        Private Sub LoadRetrievals()
            Static oMutxRtv As New Mutex

            Dim bOK As Boolean = True
            oMutxRtv.WaitOne()

            Try
                Dim oPat As LoadItem = Nothing
                Dim iPgNo As Integer
                GetNextRtvPat(oPat, iPgNo)
                While Not oPat Is Nothing And bOK
                    bOK = LoadRetrieval(oPat, iPgNo)
                    If bOK Then
                        ' StartDocLoad is raised before the first page of a document, and again
                        ' whenever pgLoadStartetCount differs from pgRqCnt. Each raise increments
                        ' the document's boost.
                        If oPat.PgLoadStarted = False Or oPat.pgLoadStartetCount <> oPat.pgRqCnt Then
                            'beim 1. Bild das Patent im Load starten ... es hat Laden ...!
                            oPat.boost += 1
                            m_oDwnld.raise_StartDocLoad(oPat, oPat.pgRqCnt)

                            oPat.PgLoadStarted = True
                        End If
                        ' The next page is picked only after a successful start. A False from
                        ' LoadRetrieval ends the pass.
                        GetNextRtvPat(oPat, iPgNo)
                    End If
                End While
            Finally
                oMutxRtv.ReleaseMutex()
            End Try
        End Sub

        ''' <summary>
        ''' loadNow items are chosen by the highest boost. On a tie the earlier one in list order
        ''' wins. With no loadNow item, the first canBeLoaded item is used, otherwise Nothing.
        ''' </summary>
        Private Sub GetNextInqPat(ByRef itm As LoadItemSep)
            Dim FirstUnLoadInq As LoadItemSep = Nothing
            Dim SelectedInq As LoadItemSep = Nothing
            Dim lstPats As IDictionary(Of String, ILoadListItem) = m_oDwnld.loadData.getReadOnlyLoadList
            Dim oPat As LoadItemSep
            Try
                itm = Nothing

                'sich mal alle Inqueries ansehen und schauen, welche geladen werden muss, bzw bereits wird.
                'geladen wird:
                'wir suchen eine, in der canBeLoaded=true ist und loadingNow = true
                'wenn der Boost <> 0 ist und am größten. Der Boost im loadItem erhöhen wir bei jedem load um 1
                'demnach nehmen wir im Prinzip immer das Patent, dass am wenigsten geladen wurde.
                'falls kein Patent Loading = true und Boost <> 0, dann nehmen wir das erste, was wir bekommen können
                'und setzen Loading auf true

                For Each kvp As System.Collections.Generic.KeyValuePair(Of String, ILoadListItem) In lstPats
                    oPat = DirectCast(kvp.Value, LoadItemSep)

                    ' Null entries are skipped here, while the retrieval pass removes them.
                    If Not oPat Is Nothing Then
                        If oPat.loadNow = True Then
                            'hier ab entscheidet nur noch der boost ...
                            'setze den ersten der gefunden wird als Start ... falls mehre mit dem EINEN höchsten Boost da sind, ignorieren wir gleichstände

                            If SelectedInq Is Nothing Then
                                SelectedInq = oPat
                            End If
                            If oPat.boost > SelectedInq.boost Then
                                SelectedInq = oPat
                            End If
                        Else
                            If oPat.canBeLoaded And FirstUnLoadInq Is Nothing Then
                                FirstUnLoadInq = oPat
                            End If
                        End If
                    End If
                Next

                If Not SelectedInq Is Nothing Then
                    ' Es wird prinzipiell immer FirstUnLoadInq geliefert, selbst wenn die SelectedInq
                    ' einen größeren Boost hätte. Das hat dazu geführt, dass Inq1 abgearbeitet wurde und die Bandbreite
                    ' entsprechend geteilt wurde; Die Fußball-Anzeige in der GUI zeigt auf dem grünen Yes-Feld zwei Bälle
                    ' Dokument öffnen lässt das Download-Bild allerdings weiterhin an 2. Stelle stehen!
                    itm = SelectedInq
                Else
                    If Not FirstUnLoadInq Is Nothing Then
                        itm = FirstUnLoadInq
                        'da kann man kein Boostkontrollieren ... wir nehmen einfach einen .. bei dem wir sind!
                    Else
                        itm = Nothing
                    End If
                End If
            Finally
                ' The list is handed back even when the selection throws.
                m_oDwnld.loadData.ungetReadOnlyLoadList(lstPats)
            End Try


        End Sub

        ''' <summary>
        ''' Only documents whose inquiry is done and that are not Loading are considered, and only
        ''' pages that pgNeeded accepts.
        ''' </summary>
        Private Sub GetNextRtvPat(ByRef oRet As LoadItemSep, ByRef iPgNo As Integer)
            '''retrievals: single task
            '''Retrievals ... was im Loading ist das überspringen wir ... lieber das nächste in der Liste
            'Das ist NICHT wie bei inquireis!!!! Hier ist ein Boosten NICHT erwünscht!!!
            'das geht hier RELATIV einfach: die Seite, die am wenigsten Geboostet ist lädt.
            'wir suchen demnach ein loadNow des Typs Page, was am wenigsten geboostet ist.
            'Falls es kein loadNow gibt von der niedrigsten Boostierung nehmen wir ein canBeLoaded.

            Dim oPgSel As LoadItemPage = Nothing
            Dim aOldPids As List(Of String) = Nothing
            Dim oPat As LoadItemSep = Nothing
            Dim oFstAvailPat As LoadItemSep = Nothing
            Dim iFstAvailPg As Integer
            Dim oFstAvailPage As LoadItemPage = Nothing
            Dim iPg As Integer
            Dim oPage As LoadItemPage
            Dim oTools As New iNavTools
            Dim oSelPat As LoadItemSep = Nothing
            Dim oSelPage As LoadItemPage = Nothing
            Dim lstPats As IDictionary(Of String, ILoadListItem) = m_oDwnld.loadData.getReadOnlyLoadList
            Try

                'wir prüfen, ob ein Item "NOW" gestartet werden muss ...
                'in Frage kommen nur noch loadNow ... den mit dem geringsten Boost 
                'falls da zwei Pages dabei sind, die richtigen ... wir laden das kleinere Bild zuerst!
                'falls die Bilder bereits die richtige größe haben erübrigt sich dar Nachladen 0 Bytes ,,,,hier MERKEN!!!!
                For Each p In lstPats
                    oPat = DirectCast(p.Value, LoadItemSep)
                    If oPat Is Nothing Then
                        If aOldPids Is Nothing Then aOldPids = New List(Of String)
                        aOldPids.Add(p.Key)
                        oTools.LogStack("GetNextRtvPat: oPat is nothing!")
                    Else
                        If oPat.inqDone = True And oPat.Loading = False Then
                            For iPg = 1 To oPat.pgCnt
                                If pgNeeded(oPat, iPg) Then
                                    oPage = oPat(iPg)
                                    If oPage.loadNow Then
                                        'da ist ... jetzt hier die Prüfprozedur ob das geboostete größer sein muss ...
                                        ' Prefetch: >= statt > wird geprüft
                                        If oSelPat Is Nothing Then
                                            oSelPat = oPat
                                            oSelPage = oPage
                                        End If
                                        If oPat.boost >= oSelPat.boost Then
                                            ' And binds tighter than Or. A candidate wins on a
                                            ' higher page boost, or on a higher document boost
                                            ' when the selected page has boost 0. With the
                                            ' selected document at 2 and its page at 0, a document
                                            ' at 3 with a page at 0 wins. A page at 1 in a
                                            ' document at 2 also wins, and nothing from a document
                                            ' at 1 does.
                                            If oPage.boost > oSelPage.boost Or oSelPage.boost = 0 And oPat.boost > oSelPat.boost Then
                                                oSelPat = oPat
                                                oSelPage = oPage
                                            End If
                                        End If
                                    Else
                                        ' The fallback is the first canBeLoaded page that is not
                                        ' loadNow, in list and page order.
                                        If oPage.canBeLoaded And oFstAvailPat Is Nothing Then
                                            oFstAvailPat = oPat
                                            oFstAvailPage = oPage
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                'falls aOldPids nicht nothing ist ... dann hurto und rausfilter und neu aufsetzen
                If Not aOldPids Is Nothing Then
                    For Each si As String In aOldPids
                        ' Entries with a null value are removed by key, then the whole selection
                        ' restarts on a fresh list. The outer list is only handed back in Finally
                        ' after the recursive call returns.
                        lstPats.Remove(si)
                    Next
                    GetNextRtvPat(oRet, iPgNo)
                    Exit Sub
                End If

            Finally
                m_oDwnld.loadData.ungetReadOnlyLoadList(lstPats)
            End Try

            ' The result is assigned only after the list is handed back. iPgNo is 0 when nothing
            ' is found.
            If Not oSelPat Is Nothing Then
                oRet = oSelPat
                iPgNo = oSelPage.pgNo
            ElseIf Not oFstAvailPat Is Nothing Then
                oRet = oFstAvailPat
                iPgNo = oFstAvailPage.pgNo
            Else
                oRet = Nothing
                iPgNo = 0
            End If
        End Sub

        ''' <summary>
        ''' Before the inquiry is done, nothing is saved.
        ''' </summary>
        Protected Overloads Sub saveDoc(ByRef opat As LoadItemSep)
            'notwendig immer konvertieren ... interessant kann vor allem loadNow/canBeLoaded und Ticks sein

            If opat.inqDone Then
                MyBase.saveDoc(opat)
            End If

        End Sub
    End Class

    ''' <summary>
    ''' RT_INQ marks an inquiry response. Everything else is handled as a page response using iPgNo.
    ''' </summary>
    Friend Class BaseSepDwnldThreadResponse
        Inherits BaseDwnldThreadResponse
        Enum eRspTyp
            RT_INQ
            RT_RTV
        End Enum
        Public lTyp As eRspTyp
    End Class
End Namespace
