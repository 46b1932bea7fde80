Imports INavOptions
Imports IxsaLix.Data.Database
''' <summary>
''' Builds the "ass" bracket for the applicant part of the search from the SrchFld4 row and its
''' SrchFld4_1 list rows, either as a parsed organisation text or as an id list column.
''' </summary>
Public Class CMApplicant
    Inherits cSearchConverter.ConditionMaker

    Public Sub New()

    End Sub
    Public Overrides Sub CreateXML(ByRef prs As cSearchConverter.Common.Parse, ByVal pos As Long)
        Dim assIds As String = ""
        Dim names As String = ""
        Dim con As Connector = New Connector
        Dim fct As System.Xml.XmlNode
        Dim att As System.Xml.XmlAttribute
        If con.Connect(dbPath) Then
            Dim recSet As RecordSet = con.GetRecordSet("select * from SrchFld4 where idx = " & srchId.ToString)
            If Not recSet Is Nothing Then
                assIds = ""
                names = ""
                recSet.ReadNext()
                SetOperator(recSet)
                prs.xmlSrch.AddBrk(pos, "ass")
                ' actNde is the "ass" bracket just opened; its type attribute is appended now and
                ' its value set below once the branch is known, and it stays empty if org, OptOAss
                ' and OptTAss are all off.
                fct = prs.xmlSrch.actNde
                att = fct.OwnerDocument.CreateAttribute("type")
                fct.Attributes.Append(att)

                ' names is filled through ByRef with "id#name##" entries, while the return value
                ' is the comma list of the same ids.
                assIds = GetSrchDbAppList(names)

                ' The organisation case parses the free text in txt as a Boolean search and does
                ' not use the id list.
                If recSet.ValBool("org") Then
                    'Organisation
                    att.Value = "3"
                    prs.CreateSrchXml(recSet.ValStr("txt"), "ass", Common.Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, True)
                Else
                    If recSet.ValNum("OptOAss") <> 0 Then
                        'Only real applicants
                        att.Value = "1"
                    ElseIf recSet.ValNum("OptTAss") <> 0 Then
                        'Search subordinate applicants
                        att.Value = "2"
                        ' The ids as chosen are kept in termList before assIds is replaced by the
                        ' related AuId values looked up in the applicant database.
                        att = fct.OwnerDocument.CreateAttribute("termList")
                        att.Value = assIds
                        fct.Attributes.Append(att)
                        assIds = GetAppList(assIds)
                    End If
                    ' The "in" column carries its ids and names as attributes rather than as val
                    ' children.
                    prs.xmlSrch.AddCol("asslst", 0, xmlSearch.compareType.xsIn)
                    prs.xmlSrch.AddMoreAttribute("asslst", assIds)
                    prs.xmlSrch.AddMoreAttribute("assnamelst", names)
                    prs.xmlSrch.CloseCol()

                End If
                prs.xmlSrch.CloseBrk()
                recSet.Close()
            End If
            con.Close()

        End If
    End Sub
    ''' <summary>
    ''' Maps a comma id list to the AuId values of AssRelOrg rows whose AtId is in that list and
    ''' isRel is true, and returns them comma-joined; ids "3,7" with two matches give something like
    ''' "12,15". A blank list or a failed connection returns "".
    ''' </summary>
    Private Function GetAppList(ByVal idList As String) As String
        Dim con As New Connector, res As String = ""

        If con.Connect(ExtendedInterface.Default.ApplicantPath) Then
            If idList.Trim.Length > 0 Then
                Dim rs As RecordSet = con.GetRecordSet("SELECT AuId from AssRelOrg where AssRelOrg.AtId in (" & idList & ") and isRel = true")
                If Not rs Is Nothing Then
                    While rs.ReadNext
                        res &= "," & rs.ValStr("auid")
                    End While
                    rs.Close()
                End If
            End If
            con.Close()
        End If
        If res.Length > 0 Then res = res.Substring(1)
        Return res
    End Function

    ''' <summary>
    ''' Each SrchFld4_1 row adds ",assIdx" to the returned list and "assIdx#name##" to idNameList.
    ''' The name is passed through EntityConverter.Convert and any "#" becomes "&amp;$35;", so "#"
    ''' and "##" stay pure separators. Ids 5 and 9 give "5,9".
    ''' </summary>
    Private Function GetSrchDbAppList(ByRef idNameList As String) As String
        Dim con As New Connector
        Dim retFctId As New System.Text.StringBuilder, retList As String
        Dim rs As RecordSet
        Dim valNameList As New System.Text.StringBuilder
        If con.Connect(dbPath) Then
            rs = con.GetRecordSet("select * from SrchFld4_1 where idx = " & srchId.ToString)
            If Not rs Is Nothing Then
                While rs.ReadNext
                    retFctId.Append("," & rs.ValStr("assIdx"))
                    valNameList.Append(rs.ValStr("assIdx") & "#" & IxsaLix.Data.XML.EntityConverter.Convert(rs.ValStr("asstxt")).Replace("#", "&$35;") & "##")
                End While
                rs.Close()
            End If
            con.Close()
        End If
        retList = retFctId.ToString
        idNameList = valNameList.ToString
        If retList.Length > 0 Then
            retList = retList.Substring(1)
        End If
        Return retList
    End Function

    ''' <summary>
    ''' Returns an open connection to the init database, or Nothing; the caller owns it and must
    ''' close it.
    ''' </summary>
    Private Function ConnectToInit() As Connector
        Dim initCon As New Connector
        If initCon.Connect(INavOptions.ExtendedInterface.Default.InitDbPath) Then
            Return initCon
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Returns the value column of the init row whose Par equals par. It returns "" when the
    ''' connection fails, no record set comes back or no row matches; the Finally closes the record
    ''' set and the connection on both return paths inside the Try.
    ''' </summary>
    Public Function InitPar(ByVal par As String, Optional ByVal noMsg As Boolean = False) As String
        Dim initCon As Connector = Nothing
        initCon = ConnectToInit()
        If initCon Is Nothing Then Return ""
        ' Single quotes are doubled so the text stays one SQL literal: a'b becomes 'a''b'.
        Dim rec As RecordSet = initCon.GetRecordSet("select * from init where Par = '" & Replace(par, "'", "''") & "'")
        If rec Is Nothing Then
            initCon.Close()
            Return ""
        End If

        Try
            If rec.HasRows Then
                rec.ReadNext()
                Return rec.ValStr("value")
            Else
                Return ""
            End If
        Finally
            rec.Close()
            initCon.Close()
        End Try

    End Function

End Class
