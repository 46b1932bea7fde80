' Turns an XML result of evaluation counts into a list of EvEntry objects and draws it through a
' ChartCreator, either as a chart over years or as a pie. Start replaces the list and then picks
' readYearXML or readXML according to yearChart, so each call charts only the current XML. Both
' readers group 'topEv' rows by evaluation name and reuse an existing entry when a name repeats.
' Search requests from the chart creator are raised again, unchanged, as evalSearch and
' evalPerYearSearch.
Imports System.Xml
Imports IxsaLix.Types.Analyse
Public Class EvaluationAnalise
    Private lst As List(Of EvEntry) = New List(Of EvEntry)
    WithEvents crtr As ChartCreator = New ChartCreator
    Public Event evalSearch(ByVal eval As String, ByVal svrTabId As Long)
    Public Event evalPerYearSearch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long)

    Public Sub Start(ByVal xml As String, ByVal yearChart As Boolean, ByVal dteType As AnalyseDate, ByVal svrTabId As Long)
        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If
        ' A fresh list is needed because both readers look up names in lst; keeping the old list
        ' would merge rows from an earlier call into the new chart.
        lst = New List(Of EvEntry)
        If yearChart Then
            Call readYearXML(xml)
            crtr.CreateEvAnlChartYears(lst, dteType, svrTabId)
        Else
            Call readXML(xml)
            crtr.CreateEvAnlChartPie(lst, svrTabId)
        End If
    End Sub

    Private Sub readYearXML(ByVal xml As String)
        Dim xChild As XmlNode
        Dim xParent As XmlNode
        Dim cnt As Integer = 0
        Dim Eval As EvEntry = New EvEntry

        Dim exists As Boolean = False

        ' All parentheses are removed from the whole XML text before parsing, so names that
        ' contain them are stored and compared without them; readXML strips them the same way.
        xml = xml.Replace("(", "")
        xml = xml.Replace(")", "")

        Dim xDoc As XmlDocument = New XmlDocument()
        xDoc.XmlResolver = Nothing
        xDoc.LoadXml(xml)

        Dim xElm As XmlElement = CType(xDoc.SelectSingleNode("RN"), XmlElement)
        For Each xParent In xElm
            If xParent.Name = "topEv" Then
                For Each xChild In xParent
                    ' Row children are read by position: 0 count, 1 year, 2 evaluation name.
                    Dim evNme As String = xChild.ChildNodes.Item(2).InnerText
                    exists = False

                    ' The lookup runs over lst, which Start renews on each call, so only names
                    ' from the current result are matched.
                    For Each elm In lst
                        If evNme = elm.nme Then
                            Eval = elm
                            exists = True
                            Exit For
                        End If
                    Next
                    If Not exists Then
                        Eval = New EvEntry
                    End If
                    Eval.nme = xChild.ChildNodes.Item(2).InnerText
                    ' Each row adds one year item, so two rows with the same name but different
                    ' years end up as one entry with two year items.
                    Dim el As EvEntry.EvEntryYears = New EvEntry.EvEntryYears
                    el.cnt = CLng(xChild.ChildNodes.Item(0).InnerText)
                    el.year = CLng(xChild.ChildNodes.Item(1).InnerText)
                    Eval.years.Add(el)

                    ' A new entry is appended only after it has been filled; a found entry is
                    ' already in lst and was changed in place.
                    If Not exists Then
                        lst.Add(Eval)
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub readXML(ByVal XML As String)
        Dim xChild As XmlNode
        Dim xParent As XmlNode
        Dim cnt As Integer = 0
        Dim Eval As EvEntry = New EvEntry

        Dim exists As Boolean = False

        XML = XML.Replace("(", "")
        XML = XML.Replace(")", "")

        Dim xDoc As XmlDocument = New XmlDocument()
        xDoc.XmlResolver = Nothing
        xDoc.LoadXml(XML)

        Dim xElm As XmlElement = CType(xDoc.SelectSingleNode("RN"), XmlElement)
        For Each xParent In xElm
            If xParent.Name = "topEv" Then
                For Each xChild In xParent
                    Dim evNme As String = xChild.ChildNodes.Item(2).InnerText
                    exists = False

                    For Each elm In lst
                        If evNme = elm.nme Then
                            Eval = elm
                            exists = True
                            Exit For
                        End If
                    Next
                    If Not exists Then
                        Eval = New EvEntry
                    End If
                    Eval.nme = xChild.ChildNodes.Item(2).InnerText
                    ' Counts of rows that share a name are summed, so counts 3 and 5 for one name
                    ' give a single entry with cnt 8. The text is converted to a number
                    ' implicitly, so a non-numeric count throws.
                    Eval.cnt += xChild.ChildNodes.Item(0).InnerText


                    If Not exists Then
                        lst.Add(Eval)
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Both handlers only pass the chart creator's events through, with the same arguments, to this
    ''' class's subscribers.
    ''' </summary>
    Private Sub evalSrch(ByVal eval As String, ByVal svrTabId As Long) Handles crtr.evalSearch
        RaiseEvent evalSearch(eval, svrTabId)
    End Sub
    Private Sub evalPerYearSrch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long) Handles crtr.evalPerYearSearch
        RaiseEvent evalPerYearSearch(eval, year, svrTabId)
    End Sub

End Class
