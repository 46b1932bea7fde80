''' <summary>
''' Builds XML requests that read and write a user's analysis option lists, and parses option tables
''' from a reply. CreateGetOptionsXML writes one "par" row with the user id and the GetOptions
''' action. CreateSetOptionsXML writes the user id, the SetOptions action and the count of each of
''' the three lists. It then calls CreateColorList once per list, which adds an AppOpt, CtyOpt or
''' EvalOpt table with one id/hex row per option. CreateOptionsList reads the named table back from
''' a response, reading the fields "ID" and "HEX". It appends to the list it is given without
''' clearing it, and invalid XML or a missing table leaves the list unchanged. The server interface
''' is stored from the constructor.
''' </summary>
Public Class ServerAnalyseOptions
    Private meSimpleItf As SimpleInterface = Nothing

    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    Public Function GetOptions(ByVal userId As Long, _
        ByRef appLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
        ByRef ctyLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
        ByRef evalLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options)) As Boolean

        Return True
    End Function

    Public Function SetOptions(ByVal userId As Long, _
    ByVal appLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
    ByVal ctyLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
    ByVal evalLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
    ByRef resStr As String) As Boolean

        Return False
    End Function

    Private Function CreateGetOptionsXML(ByVal userId As Long) As String
        Dim inxml As New IxsaLix.Data.XML.Manager
        inxml.AddTable("par")
        inxml.AddField("UserId")
        inxml.AddField("Action")
        inxml.AddNew()
        inxml.ValNum("UserId") = userId
        inxml.ValNum("Action") = ServerObject.Action.GetOptions

        Return inxml.Source()
    End Function

    Private Function CreateSetOptionsXML(ByVal userId As Long, _
    ByVal appLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
    ByVal ctyLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
    ByVal evalLst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options)) As String

        ''init parameter
        Dim inxml As New IxsaLix.Data.XML.Manager
        inxml.AddTable("par")
        inxml.AddField("UserId")
        inxml.AddField("Action")
        inxml.AddField("AppCnt")
        inxml.AddField("CtyCnt")
        inxml.AddField("EvalCnt")
        inxml.AddNew()
        inxml.ValNum("UserId") = userId
        inxml.ValNum("Action") = ServerObject.Action.SetOptions
        inxml.ValNum("AppCnt") = appLst.Count
        inxml.ValNum("CtyCnt") = ctyLst.Count
        inxml.ValNum("EvalCnt") = evalLst.Count
        CreateColorList(inxml, appLst, "AppOpt")
        CreateColorList(inxml, ctyLst, "CtyOpt")
        CreateColorList(inxml, evalLst, "EvalOpt")

        Return inxml.Source()
    End Function

    Private Sub CreateColorList(ByRef x As IxsaLix.Data.XML.Manager, _
    ByVal lst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
    ByVal type As String)
        x.AddTable(type)
        x.AddField("id")
        x.AddField("hex")
        For Each o As IxsaLix.Types.Analise.Options In lst
            x.AddNew()
            x.ValNum("id") = o.id

            x.ValStr("hex") = o.hex
        Next
    End Sub

    Private Sub CreateOptionsList(ByRef lst As System.Collections.Generic.List(Of IxsaLix.Types.Analise.Options), _
    ByVal resStr As String, ByVal type As String)
        Dim xmlmg As New IxsaLix.Data.XML.Manager(resStr)
        If xmlmg.IsValid AndAlso xmlmg.SetTable(type) Then
            Do Until xmlmg.EOF
                Dim o As New IxsaLix.Types.Analise.Options
                o.hex = xmlmg.ValStr("HEX")
                o.id = xmlmg.ValNum("ID")
                lst.Add(o)
                xmlmg.MoveNext()
            Loop
        End If
    End Sub

End Class
