Imports IxsaLix.Data.Database
''' <summary>
''' Builds the "ev" bracket for evaluations from the SrchFld5 status flags and from the per-id
''' values and comments in SrchFld5_1 and SrchFld5_2.
''' </summary>
Public Class CMEval
    Inherits cSearchConverter.ConditionMaker

    ''' <summary>
    ''' Holds one evaluation id, its comma list of shifted values, and its first comment.
    ''' </summary>
    Private Class TypeEval
        Public id As Long
        Public val As String
        Public cmt As String
    End Class

    Public Sub New()

    End Sub
    Public Overrides Sub CreateXML(ByRef prs As cSearchConverter.Common.Parse, ByVal pos As Long)
        Dim con As Connector = New Connector
        Dim list As ArrayList = Nothing
        Dim val As String = ""
        If con.Connect(dbPath) Then
            Dim rcsMerk As RecordSet = con.GetRecordSet("select * from SrchFld5 where idx = " & srchId.ToString)
            If Not rcsMerk Is Nothing Then
                rcsMerk.ReadNext()
                SetOperator(rcsMerk)
                list = CreateEvalList()

                ' ValNum is used as a Boolean here, so any nonzero flag counts; es0 adds status 0
                ' and es2 adds 16, so both set give "0,16".
                If rcsMerk.ValNum("es0") Then val &= ",0"
                If rcsMerk.ValNum("es2") Then val &= ",16"
                If val.Length > 0 Then val = val.Substring(1)
                prs.xmlSrch.AddBrk(pos, "ev")
                If rcsMerk.ValNum("es1") Then
                    prs.xmlSrch.AddCol("notrel", 0, xmlSearch.compareType.xsDefault)
                    prs.xmlSrch.AddVal("1", 0, xmlSearch.compareType.xsEqual)
                    prs.xmlSrch.CloseCol()
                End If

                If val.Length > 0 Then
                    If rcsMerk.ValNum("es1") Then
                        prs.xmlSrch.AddOp("or", 0)
                    End If
                    prs.xmlSrch.AddCol("evstat", 0, xmlSearch.compareType.xsDefault)
                    ' val can only be "0", "16" or "0,16", so it contains a "0" exactly when es0
                    ' is set; that case uses xsInIs, the "16"-only case xsIs.
                    If val.IndexOf("0") > -1 Then
                        prs.xmlSrch.AddVal(val, 0, xmlSearch.compareType.xsInIs)
                    Else
                        prs.xmlSrch.AddVal(val, 0, xmlSearch.compareType.xsIs)
                    End If
                    prs.xmlSrch.CloseCol()
                End If

                'add the queries depending on the ordering of the entries
                ' with evaluations you could enter different values
                ' indifferently, if the documents have no or any evaluations
                If (Not rcsMerk.ValNum("es1") = 0 Or Len(val) > 0) AndAlso list.Count > 0 Then
                    prs.xmlSrch.AddOp("and", 0)
                End If

                ' All evaluation ids share one bracket, and each id with values or a comment gets
                ' its own pair of brackets; ids with neither are left out.
                If list.Count > 0 Then
                    prs.xmlSrch.AddBrk(0, "")
                    For Each evType As Object In list
                        ' evType is typed Object, so id, val and cmt are resolved at run time
                        ' against TypeEval.
                        If Len(evType.val) > 0 Or Len(evType.cmt) > 0 Then
                            prs.xmlSrch.AddBrk(0, "")
                            prs.xmlSrch.AddBrk(0, "")
                            prs.xmlSrch.AddCol("evid", 0, xmlSearch.compareType.xsMultiTab)
                            ' The inner bracket requires evid equal to the id, and then the values
                            ' with "in" and the comment with like, each joined by "and".
                            prs.xmlSrch.AddVal(evType.id, 0, xmlSearch.compareType.xsEqual)
                            prs.xmlSrch.CloseCol()

                            If evType.val.Length > 0 Then
                                prs.xmlSrch.AddOp("and", 0)
                                prs.xmlSrch.AddCol("evval", 0, xmlSearch.compareType.xsNoTab)
                                prs.xmlSrch.AddVal(evType.val, 0, xmlSearch.compareType.xsIn)
                                prs.xmlSrch.CloseCol()
                            End If

                            If evType.cmt.Length > 0 Then
                                prs.xmlSrch.AddOp("and", 0)
                                prs.xmlSrch.AddCol("evcmt", 0, xmlSearch.compareType.xsNoTab)
                                prs.xmlSrch.AddVal(evType.cmt, 0, xmlSearch.compareType.xsLike)
                                prs.xmlSrch.CloseCol()
                            End If
                            prs.xmlSrch.CloseBrk()

                            'If theres is any 0 - the query value - 
                            'any other query on evid is superflous
                            ' the problem with this query is the AND-operation between
                            ' evid and evval in the document context 
                            If evType.val.IndexOf("0") > -1 Then
                                prs.xmlSrch.AddOp("or", 0)
                                prs.xmlSrch.AddCol("evid", 0, xmlSearch.compareType.xsMultiTab)
                                prs.xmlSrch.AddVal("null", 0, xmlSearch.compareType.xsIs)
                                prs.xmlSrch.CloseCol()
                            End If

                            prs.xmlSrch.CloseBrk()
                        End If


                    Next
                    prs.xmlSrch.CloseBrk()

                End If
                prs.xmlSrch.CloseBrk()

                rcsMerk.Close()
            End If
            con.Close()
        End If
    End Sub

    ''' <summary>
    ''' The group by gives one TypeEval per distinct evId; each entry then runs two more queries,
    ''' and each of those opens its own connection.
    ''' </summary>
    Private Function CreateEvalList() As ArrayList
        Dim con As Connector = New Connector

        Dim list As New ArrayList
        If con.Connect(dbPath) Then
            Dim recSet As RecordSet = con.GetRecordSet("select evId from SrchFld5_1 where idx = " & srchId.ToString & " group by evId")
            If Not recSet Is Nothing Then
                While recSet.ReadNext()
                    Dim typeEv As New TypeEval

                    typeEv.id = recSet.ValNum("evid")
                    typeEv.val = GetEvVal(typeEv.id)
                    typeEv.cmt = GetEvCmt(typeEv.id)
                    list.Add(typeEv)
                End While
                recSet.Close()
            End If
            con.Close()
        End If
        Return list
    End Function

    Private Function GetEvVal(ByVal evId As Long) As String
        Dim con As Connector = New Connector
        Dim retList As String = ""
        If con.Connect(dbPath) Then
            Dim recSet As IxsaLix.Data.Database.RecordSet = con.GetRecordSet("select val from SrchFld5_1 where idx = " & srchId.ToString & " and evId = " & evId.ToString)
            If Not recSet Is Nothing Then
                While recSet.ReadNext()
                    ' Stored values are shifted down by one, so stored 1 and 3 give "0,2".
                    retList &= "," & (recSet.ValNum("val") - 1).ToString
                End While
                recSet.Close()
            End If
            con.Close()
        End If
        If retList.Length > 0 Then retList = retList.Substring(1)
        Return retList
    End Function

    ''' <summary>
    ''' Returns the cmt of the first SrchFld5_2 row for this search and id, or "" when there is none
    ''' or the connection fails.
    ''' </summary>
    Private Function GetEvCmt(ByVal evId As Long) As String
        Dim con As Connector = New Connector
        Dim retCmt As String = ""
        If con.Connect(dbPath) Then
            Dim recSet As IxsaLix.Data.Database.RecordSet = con.GetRecordSet("select cmt from SrchFld5_2 where idx = " & srchId.ToString & " and evId = " & evId.ToString)
            If Not recSet Is Nothing Then
                If recSet.HasRows Then
                    recSet.ReadNext()
                    retCmt = recSet.ValStr("cmt")
                Else
                    retCmt = ""
                End If
                recSet.Close()
            End If
            con.Close()
        End If
        Return retCmt
    End Function
End Class
