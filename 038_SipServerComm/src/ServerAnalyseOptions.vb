''' <summary>
''' Builds and reads the XML parameter documents used to exchange analyse options with the server.
''' Each request has a one-row "par" table holding the user id and an action code. A set request
''' also holds the sizes of three option lists and then one table per list, where each option
''' becomes a row with an id and a hex column. CreateOptionsList reads such a table from a response
''' string and appends it back into a list.
''' </summary>
Public Class ServerAnalyseOptions

    Public Function GetOptions(ByVal userId As Long, ByRef appLst As List(Of IxsaLix.Types.Analyse.Options), ByRef ctyLst As List(Of IxsaLix.Types.Analyse.Options), ByRef evalLst As List(Of IxsaLix.Types.Analyse.Options)) As Boolean
        Return True
    End Function


    Public Function SetOptions(ByVal userId As Long, ByVal appLst As List(Of IxsaLix.Types.Analyse.Options), ByVal ctyLst As List(Of IxsaLix.Types.Analyse.Options), ByVal evalLst As List(Of IxsaLix.Types.Analyse.Options), ByRef resStr As String) As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Produces a "par" table with a single row that carries only the user id and the GetOptions
    ''' action code, then serializes it.
    ''' </summary>
    Private Function CreateGetOptionsXML(ByVal userId As Long) As String
        Dim retStr As String = ""
        Dim x As New IxsaLix.Data.XML.Manager

        With x
            .AddTable("par")
            .AddField("UserId")
            .AddField("Action")

            ' Every builder declares all fields of a table before calling AddNew and filling that
            ' row.
            .AddNew()
            .ValNum("UserId") = userId
            .ValNum("Action") = ServerObject.Action.GetOptions
            retStr = .Source()
        End With
        Return retStr
    End Function

    ''' <summary>
    ''' The counts are written into the "par" row before the option tables are appended to the same
    ''' manager. For example, two app options, no country options and one eval option give AppCnt=2,
    ''' CtyCnt=0 and EvalCnt=1, and the CtyOpt table is then declared with no rows.
    ''' </summary>
    Private Function CreateSetOptionsXML(ByVal userId As Long, ByVal appLst As List(Of IxsaLix.Types.Analyse.Options), ByVal ctyLst As List(Of IxsaLix.Types.Analyse.Options), ByVal evalLst As List(Of IxsaLix.Types.Analyse.Options)) As String
        Dim retStr As String = ""
        Dim x As New IxsaLix.Data.XML.Manager

        With x
            .AddTable("par")
            .AddField("UserId")
            .AddField("Action")
            .AddField("AppCnt")
            .AddField("CtyCnt")
            .AddField("EvalCnt")

            .AddNew()
            .ValNum("UserId") = userId
            .ValNum("Action") = ServerObject.Action.SetOptions
            ' All three lists must be non-null, because both .Count here and the For Each in
            ' CreateColorList throw on Nothing.
            .ValNum("AppCnt") = appLst.Count
            .ValNum("CtyCnt") = ctyLst.Count
            .ValNum("EvalCnt") = evalLst.Count

            Call CreateColorList(x, appLst, "AppOpt")
            Call CreateColorList(x, ctyLst, "CtyOpt")
            Call CreateColorList(x, evalLst, "EvalOpt")

            retStr = .Source()
        End With
        Return retStr
    End Function

    ''' <summary>
    ''' Adds a table named by type to the caller's manager and writes one id/hex row per option in
    ''' list order. An empty list leaves the table with no rows.
    ''' </summary>
    Private Sub CreateColorList(ByRef x As IxsaLix.Data.XML.Manager, ByVal lst As List(Of IxsaLix.Types.Analyse.Options), ByVal type As String)
        x.AddTable(type)
        x.AddField("id")
        x.AddField("hex")

        For Each o As IxsaLix.Types.Analyse.Options In lst
            x.AddNew()
            x.ValNum("id") = o.id
            x.ValStr("hex") = o.hex
        Next
    End Sub

    ''' <summary>
    ''' Appends to an existing list rather than replacing it, reading the "ID" and "HEX" columns of
    ''' the named table. If the document is invalid or the table is missing, lst is left unchanged.
    ''' </summary>
    Private Sub CreateOptionsList(ByRef lst As List(Of IxsaLix.Types.Analyse.Options), ByVal resStr As String, ByVal type As String)
        Dim x As New IxsaLix.Data.XML.Manager(resStr)
        If (x.IsValid AndAlso x.SetTable(type)) Then
            While (Not (x.EOF))
                Dim o As New IxsaLix.Types.Analyse.Options()
                o.hex = x.ValStr("HEX")
                o.id = x.ValNum("ID")

                lst.Add(o)
                x.MoveNext()
            End While
        End If
    End Sub

End Class
