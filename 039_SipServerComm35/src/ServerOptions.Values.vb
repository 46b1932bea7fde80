' Keeps a client-side cache of named, typed options (boolean, number, string, date) for one user
' or for global data, keyed by trimmed lower-case name, and exchanges them with the server as XML
' through a SimpleInterface. Reads fill the cache lazily: a missing name is downloaded on its own,
' or taken from the caller's default once InitAllOptions has loaded everything. Writes update the
' cache and queue the name in a sync list. Upload sends all queued names with their values in one
' request and clears the list only on success. Calling InitOptions or InitAllOptions first
' replaces many single-name server calls with one request.
Imports IxsaLix.Data.XML

''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
''' <summary>Objekt für globale und benutzerabhänige Optionen (Datums-Speicherbereich)</summary>
''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
Public Class ServerOptions
    Inherits Dictionary(Of String, ServerOptions.ServerOption)

    ''' <summary>
    ''' Set by every constructor.
    ''' </summary>
    Private svr As SimpleInterface = Nothing
    ''' <summary>
    ''' Lower-case names changed through a setter since the last successful Upload; AddToSyncList
    ''' keeps each name only once.
    ''' </summary>
    Private syncOptLst As New List(Of String)

    ''' <summary>
    ''' Server process that every request from this instance goes to; SBOUserOptions unless a
    ''' constructor taking inServerProcess sets another.
    ''' </summary>
    Private mServerProcess As ServerObject.Type = ServerObject.Type.SBOUserOptions
    ''' <summary>
    ''' Becomes True after a successful InitOptions call for all options. From then on, a missing
    ''' option gets its default without a server call.
    ''' </summary>
    Private mInitAllDone As Boolean = False

    ''' <summary>
    ''' Identity value written into every request through GetIdentityVal; stays 0 with the
    ''' parameterless constructor, which its summary ties to global data.
    ''' </summary>
    Protected meUsrId As Integer = 0

#Region " Init "
    ''' =======================================================================================================
    ''' <summary>Ohne Benutzer (Globale Daten)</summary>
    ''' =======================================================================================================
    Public Sub New()
        svr = New SimpleInterface()
    End Sub

    ''' =======================================================================================================
    ''' <summary>Für einen bestimmten Benutzer</summary>
    ''' =======================================================================================================
    Public Sub New(ByVal usrId As Integer)
        meUsrId = usrId
        svr = New SimpleInterface()
    End Sub

    ''' =======================================================================================================
    ''' <summary>Für einen bestimmten Benutzer und einer bestimmten Serverklasse</summary>
    ''' =======================================================================================================
    Public Sub New(ByVal usrId As Integer, ByVal inServerProcess As ServerObject.Type)
        meUsrId = usrId
        svr = New SimpleInterface()
        mServerProcess = inServerProcess
    End Sub

    ''' <summary>
    ''' Shares the caller's SimpleInterface instead of creating one; mServerProcess keeps its
    ''' default here.
    ''' </summary>
    Public Sub New(ByVal usrId As Long, ByVal inSimpleItf As SimpleInterface)
        meUsrId = usrId
        svr = inSimpleItf
    End Sub

    Public Sub New(ByVal usrId As Long, ByVal inSimpleItf As SimpleInterface, ByVal inServerProcess As ServerObject.Type)
        meUsrId = usrId
        svr = inSimpleItf
        mServerProcess = inServerProcess
    End Sub
#End Region

#Region " ValBool "
    ''' =======================================================================================================
    ''' <summary>BOOL-Wert aus der Liste holen</summary>
    ''' =======================================================================================================
    Default Public Property ValBool(ByVal name As String) As Boolean
        Get
            ' The getter always passes False as the default, so a name the server does not know,
            ' or any miss after InitAllOptions, reads as False and is cached that way.
            Return GetValBool(name, False)
        End Get
        Set(ByVal value As Boolean)
            ' The entry is stored under the trimmed lower-case key, but a new ServerOption keeps
            ' the caller's original spelling in Name. An existing entry of another type keeps its
            ' other value fields and is switched to BOOL below, so Upload then sends it as BOOL.
            If Me.ContainsKey(name.Trim.ToLower) Then
                Me.Item(name.Trim.ToLower).ValBool = value
            Else
                Me.Add(name.Trim.ToLower, New ServerOption(name, value))
            End If
            Me.Item(name.Trim.ToLower).Type = ServerOption.OptionType.BOOL
            ' Only queues the name; nothing reaches the server until Upload is called.
            AddToSyncList(name)
        End Set
    End Property
    ''' =======================================================================================================
    ''' <summary>BOOL-Wert aus der Liste holen</summary>
    ''' ---------------------------------------------------------------------------------------------------------------------------------------
    ''' <param name="name">Name der Eigenschaft</param>
    ''' <param name="defVal">Standardwert, wenn Eigenschaft nicht vorhanden ist</param>
    ''' <returns>Eigenschaftswert</returns>
    ''' =======================================================================================================
    Public Function GetValBool(ByVal name As String, ByVal defVal As Boolean) As Boolean
        ' The first lookup of a missing name fixes the entry. It comes from the server until all
        ' options were loaded, otherwise from defVal. The result is cached, so later calls ignore
        ' their defVal and never download again.
        If Not ContainsKey(name.Trim.ToLower) Then
            Dim temp As ServerOption = Nothing
            If mInitAllDone Then
                temp = New ServerOption(name, defVal)
            ElseIf Not DownloadOption(name, temp) Then
                temp = New ServerOption(name, defVal)
            End If
            ' Add throws on an existing key; nothing between the ContainsKey check and here adds
            ' one, because DownloadOption only fills temp.
            Me.Add(name.Trim.ToLower, temp)
        End If
        ' Returns the ValBool field whatever the entry's Type, so an option held as STRING, or a
        ' NUMBER placeholder from InitOptions, reads as False here.
        Return Me.Item(name.Trim.ToLower).ValBool
    End Function


    ''' =======================================================================================================
    ''' <summary>BOOL-Wert aus der Liste holen, False wenn die Eigenschaft nicht vorhanden ist</summary>
    ''' =======================================================================================================
    Protected Function DefValBool(ByVal name As String) As Boolean
        ' Gives subclasses the same lookup and caching as the default property getter.
        Return GetValBool(name, False)
    End Function

#End Region

#Region " ValNum "
    ''' =======================================================================================================
    ''' <summary>NUMBER-Wert aus der Liste holen</summary>
    ''' =======================================================================================================
    Public Property ValNum(ByVal name As String) As Integer
        Get
            ' A missing name defaults to 0, and that value or the downloaded one is cached.
            Return GetValNum(name, 0)
        End Get
        Set(ByVal inVal As Integer)
            ' Same pattern as the ValBool setter: normalised key, Type forced to NUMBER, name
            ' queued for Upload.
            If Me.ContainsKey(name.Trim.ToLower) Then
                Me.Item(name.Trim.ToLower).ValNum = inVal
            Else
                Me.Add(name.Trim.ToLower, New ServerOption(name, inVal))
            End If
            Me.Item(name.Trim.ToLower).Type = ServerOption.OptionType.NUMBER
            AddToSyncList(name)
        End Set
    End Property
    ''' =======================================================================================================
    ''' <summary>NUMBER-Wert aus der Liste holen</summary>
    ''' ---------------------------------------------------------------------------------------------------------------------------------------
    ''' <param name="name">Name der Eigenschaft</param>
    ''' <param name="defVal">Standardwert, wenn Eigenschaft nicht vorhanden ist</param>
    ''' <returns>Eigenschaftswert</returns>
    ''' =======================================================================================================
    Public Function GetValNum(ByVal name As String, ByVal defVal As Integer) As Integer
        ' Same lazy download-or-default lookup as GetValBool.
        If Not ContainsKey(name.Trim.ToLower) Then
            Dim temp As ServerOption = Nothing
            If mInitAllDone Then
                temp = New ServerOption(name, defVal)
            ElseIf Not DownloadOption(name, temp) Then
                temp = New ServerOption(name, defVal)
            End If
            Me.Add(name.Trim.ToLower, temp)
        End If
        ' Reads ValNum regardless of Type. For example, a downloaded BOOL option that is True
        ' returns 0 here, because CreateOptionFromXML starts it with ValNum 0.
        Return Me.Item(name.Trim.ToLower).ValNum
    End Function
#End Region

#Region " ValStr "
    ''' =======================================================================================================
    ''' <summary>STRING-Wert aus der Liste holen</summary>
    ''' =======================================================================================================
    Public Property ValStr(ByVal name As String) As String
        Get
            ' A missing name defaults to the empty string.
            Return GetValStr(name, "")
        End Get
        Set(ByVal inVal As String)
            ' Same pattern as the other setters; Type becomes STRING.
            If Me.ContainsKey(name.Trim.ToLower) Then
                Me.Item(name.Trim.ToLower).ValStr = inVal
            Else
                Me.Add(name.Trim.ToLower, New ServerOption(name, inVal))
            End If
            Me.Item(name.Trim.ToLower).Type = ServerOption.OptionType.STRING
            AddToSyncList(name)
        End Set
    End Property
    ''' =======================================================================================================
    ''' <summary>STRING-Wert aus der Liste holen</summary>
    ''' ---------------------------------------------------------------------------------------------------------------------------------------
    ''' <param name="name">Name der Eigenschaft</param>
    ''' <param name="defVal">Standardwert, wenn Eigenschaft nicht vorhanden ist</param>
    ''' <returns>Eigenschaftswert</returns>
    ''' =======================================================================================================
    Public Function GetValStr(ByVal name As String, ByVal defVal As String) As String
        ' Same lazy download-or-default lookup as GetValBool.
        If Not ContainsKey(name.Trim.ToLower) Then
            Dim temp As ServerOption = Nothing
            If mInitAllDone Then
                temp = New ServerOption(name, defVal)
            ElseIf Not DownloadOption(name, temp) Then
                temp = New ServerOption(name, defVal)
            End If
            ' The second ContainsKey check skips the Add when the key is already present, where
            ' Add would otherwise throw.
            If Not ContainsKey(name.Trim.ToLower) Then Me.Add(name.Trim.ToLower, temp)
        End If
        ' ValStr of an entry built by a non-string constructor is Nothing, not an empty string.
        ' For example, a NUMBER placeholder from InitOptions returns Nothing here.
        Return Me.Item(name.Trim.ToLower).ValStr
    End Function
#End Region

#Region " ValDate "
    ''' =======================================================================================================
    ''' <summary>Datums-Wert aus der Liste holen</summary>
    ''' =======================================================================================================
    Public Property ValDate(ByVal name As String) As Date
        Get
            ' Same lazy lookup as the Get functions, with the default Date value as fallback;
            ' there is no date variant that takes a caller default.
            If Not Me.ContainsKey(name.Trim.ToLower) Then
                Dim temp As ServerOption = Nothing
                If mInitAllDone Then
                    temp = New ServerOption(name, New Date())
                ElseIf Not DownloadOption(name, temp) Then
                    temp = New ServerOption(name, New Date())
                End If
                Me.Add(name.Trim.ToLower, temp)
            End If
            Return Me.Item(name.Trim.ToLower).ValDate
        End Get
        Set(ByVal inVal As Date)
            ' Same pattern as the other setters; Type becomes DATE.
            If Me.ContainsKey(name.Trim.ToLower) Then
                Me.Item(name.Trim.ToLower).ValDate = inVal
            Else
                Me.Add(name.Trim.ToLower, New ServerOption(name, inVal))
            End If
            Me.Item(name.Trim.ToLower).Type = ServerOption.OptionType.DATE
            AddToSyncList(name)
        End Set
    End Property
#End Region

#Region " Download / Upload "
#Region " Upload "
    ''' =======================================================================================================
    ''' <summary>Alle Veränderungen, die seit der letzten Synchronisation stattgefunden haben, dem Server melden</summary>
    ''' =======================================================================================================
    Public Sub Upload()
        ' Sends the queued names with their current types and values as an action-15 request; no
        ' reply is read.
        Dim xmlValid As Long = 0
        ' With nothing queued, no server call is made. The list is cleared only when
        ' ExecuteProcess returns True, so after a failure the same names are sent again on the
        ' next Upload.
        If syncOptLst.Count > 0 _
        AndAlso svr.ExecuteProcess(mServerProcess, CreateXml(syncOptLst.ToArray, False), "", xmlValid) Then
            ClearSyncList()
        End If
    End Sub
#End Region

#Region " Download "
    ''' =======================================================================================================
    ''' <summary>Alle Optionen aus der von Server laden</summary>
    ''' =======================================================================================================
    Public Sub InitAllOptions()
        ' An empty name list together with all=True asks the server for all options in one
        ' request.
        InitOptions(New String() {}, True)
    End Sub

    ''' =======================================================================================================
    ''' <summary>Mehrere (wenn existent) Strings-Optionen aus der von Server laden</summary>
    ''' ---------------------------------------------------------------------------------------------------------------------------------------
    ''' <param name="name">Name der Optionen</param>
    ''' =======================================================================================================
    Public Sub InitOptions(ByVal name() As String)
        ' Loads only the named options and leaves mInitAllDone unchanged.
        InitOptions(name, False)
    End Sub

    Public Sub InitOptions(ByVal name() As String, ByVal all As Boolean)
        Dim xmlAnser As String = ""
        ' Sends an action-16 request carrying names only. A successful reply is merged through
        ' InitFromXml, which replaces cached entries of the same name.
        If svr.ExecuteProcess(mServerProcess, CreateXml(name, True, all), xmlAnser) Then
            ' Initialisierung der einzelnen Optionen
            InitFromXml(xmlAnser)
            If all Then mInitAllDone = True
        End If
        ' Für gewünschten Optionen Instanzen vorbereiten
        For Each key As String In name
            If Not ContainsKey(key.Trim.ToLower) Then Add(key.Trim.ToLower, New ServerOption(key.Trim.ToLower, 0))
        Next
    End Sub

    ''' <summary>
    ''' Merges every row of the reply's optionList table into the cache. Each row's name goes to
    ''' CreateOptionFromXML, which rescans the whole document from its first row. If a name appears
    ''' twice, the first row's data is therefore used both times.
    ''' </summary>
    Public Sub InitFromXml(ByVal xml As String)
        Dim xmlD As New Manager(xml)
        If xmlD.IsValid() AndAlso xmlD.SetTable("optionList") Then
            While Not xmlD.EOF
                Dim name As String = xmlD.ValStr("name").Trim.ToLower
                Dim myOpt As ServerOption = Nothing
                If CreateOptionFromXML(xml, name, myOpt) Then
                    ' Remove then Add replaces an existing entry outright, including a value set
                    ' locally but not yet uploaded. The sync list still holds that name, so the
                    ' next Upload sends the server's value.
                    If ContainsKey(name) Then Remove(name)
                    Add(name, myOpt)
                End If
                xmlD.MoveNext()
            End While
        End If
    End Sub

    ''' =======================================================================================================
    ''' <summary>Eine Option aus der Datenbank laden und in dieser Instanz einfügen/aktualisieren</summary>
    ''' ---------------------------------------------------------------------------------------------------------------------------------------
    ''' <param name="name">der Name der Option</param>
    ''' =======================================================================================================
    Private Function DownloadOption(ByVal name As String, ByRef outOption As ServerOption) As Boolean
        Dim xmlReply As String = ""
        ' Asks for a single name. Returns True only when the call succeeds and the reply has a row
        ' with that name; otherwise outOption stays as passed, which is Nothing from every caller
        ' here.
        Return svr.ExecuteProcess(mServerProcess, CreateXml(New String() {name}, True), xmlReply) _
               AndAlso CreateOptionFromXML(xmlReply, name, outOption)
    End Function

    ''' =======================================================================================================
    ''' <summary>Die Liste der zu synchronisierenden Eigenschaftsname verwalten</summary>
    ''' =======================================================================================================
    Private Sub AddToSyncList(ByVal name As String)
        ' Names are stored trimmed and lower-case, matching the dictionary keys that AddKeyValue
        ' looks up on Upload.
        If Not syncOptLst.Contains(name.Trim.ToLower) Then
            syncOptLst.Add(name.Trim.ToLower)
        End If
    End Sub
    Private Sub ClearSyncList()
        syncOptLst.Clear()
    End Sub
#End Region
#End Region

    ''' =======================================================================================================
    ''' <summary>Eine Optionsinstanz aus dem xml gewinnen</summary>
    ''' ---------------------------------------------------------------------------------------------------------------------------------------
    ''' <returns>true, wenn eine Optionsinstanz gefunden wurde</returns>
    ''' =======================================================================================================
    Private Function CreateOptionFromXML(ByVal xml As String, ByVal name As String, ByRef outOpt As ServerOption) As Boolean
        ' Scans optionList from the first row and stops at the first row whose trimmed lower-case
        ' name matches; later rows with the same name are ignored.
        Dim xmlManager As New Manager(xml)
        Dim res As Boolean = False
        If xmlManager.IsValid AndAlso xmlManager.SetTable("optionList") Then
            While Not xmlManager.EOF
                If xmlManager.ValStr("name").Trim.ToLower.Equals(name.Trim.ToLower) Then
                    ' Starts as a NUMBER option with 0. The 'type' column then sets Type (1 BOOL,
                    ' 2 NUMBER, 3 DATE, 4 STRING), and only the matching value field is filled. A
                    ' type number outside 1 to 4 still returns True, with Type set to that number
                    ' and every value field at its default.
                    outOpt = New ServerOption(name, 0)
                    outOpt.Type = CType(CInt(xmlManager.ValNum("type")), ServerOption.OptionType)
                    If outOpt.Type = ServerOption.OptionType.BOOL Then
                        outOpt.ValBool = xmlManager.ValBool("value")
                    ElseIf outOpt.Type = ServerOption.OptionType.NUMBER Then
                        outOpt.ValNum = CInt(xmlManager.ValNum("value"))
                    ElseIf outOpt.Type = ServerOption.OptionType.STRING Then
                        outOpt.ValStr = xmlManager.ValStr("value")
                    ElseIf outOpt.Type = ServerOption.OptionType.DATE Then
                        outOpt.ValDate = xmlManager.ValDate("value")
                    End If
                    res = True
                    Exit While
                End If
                xmlManager.MoveNext()
            End While
        End If
        Return res
    End Function

    ''' =======================================================================================================
    ''' <summary>XMl-Übergabe für den Server erzeugen</summary>
    ''' ---------------------------------------------------------------------------------------------------------------------------------------
    ''' <param name="names">Die Namen der gewünschten Serveroptionen</param>
    ''' <param name="isRequest">True: Anfrage des Clients; False: Upload einer Clientinformation zum Server (ohne Speichern, nur zur Kenntnis des users)</param>
    ''' =======================================================================================================
    Public Function CreateXml(ByVal names() As String, ByVal isRequest As Boolean, Optional ByVal requestAllOptions As Boolean = False) As String
        ' Builds one 'info' row (action, identity field, optional allOptions flag), followed by an
        ' 'optionList' table from AddKeyValue. Example: InitAllOptions for user 42 yields action
        ' 16, usrid "42", allOptions True and an optionList with no rows.
        Dim x As New Manager
        x.AddTable("info")
        x.AddField("action")
        ' GetIdentityKey supplies the field name, so an override changes both this column and the
        ' column the value is written to below.
        x.AddField(GetIdentityKey())
        If requestAllOptions Then
            x.AddField("allOptions")
        End If
        x.AddNew()
        x.ValStr(GetIdentityKey()) = GetIdentityVal()
        If requestAllOptions Then
            x.ValBool("allOptions") = True
        End If
        ' Requests (16) list names only; uploads (15) also carry type, typeName and value for each
        ' name.
        If isRequest Then
            x.ValNum("action") = 16
            AddKeyValue(x, names, False)
        Else
            x.ValNum("action") = 15
            AddKeyValue(x, names, True)
        End If
        Return x.Source
    End Function

    ''' <summary>
    ''' Overridable pair that names and fills the identity column; the base class sends meUsrId as
    ''' text under 'usrid'.
    ''' </summary>
    Protected Overridable Function GetIdentityKey() As String
        Return "usrid"
    End Function

    Protected Overridable Function GetIdentityVal() As String
        Return meUsrId.ToString()
    End Function

    ''' <summary>
    ''' Writes one row per name, trimmed and lower-cased. In an upload, a name not in the cache gets
    ''' a row with only its name, leaving type and value empty.
    ''' </summary>
    Private Sub AddKeyValue(ByVal x As IxsaLix.Data.XML.Manager, ByVal names() As String, ByVal withValue As Boolean)
        x.AddTable("optionList")
        x.AddField("name")
        If withValue Then
            x.AddField("type")
            x.AddField("typeName")
            x.AddField("value")
        End If
        For Each el As String In names
            Dim key As String = el.Trim.ToLower
            x.AddNew()
            x.ValStr("name") = key
            If withValue AndAlso Me.ContainsKey(key) Then
                ' MyBase.Item is the dictionary indexer, not the class's Default ValBool property.
                Dim tempOpt As ServerOption = MyBase.Item(key)
                x.ValNum("type") = CInt(tempOpt.Type)
                ' typeName repeats the enum member as text next to the numeric type, and the value
                ' goes into the column through the setter of the matching kind.
                If tempOpt.Type = ServerOption.OptionType.BOOL Then
                    x.ValStr("typeName") = "BOOL"
                    x.ValBool("value") = tempOpt.ValBool
                ElseIf tempOpt.Type = ServerOption.OptionType.NUMBER Then
                    x.ValStr("typeName") = "NUMBER"
                    x.ValNum("value") = tempOpt.ValNum
                ElseIf tempOpt.Type = ServerOption.OptionType.STRING Then
                    x.ValStr("typeName") = "STRING"
                    x.ValStr("value") = tempOpt.ValStr
                ElseIf tempOpt.Type = ServerOption.OptionType.DATE Then
                    x.ValStr("typeName") = "DATE"
                    x.ValDate("value") = tempOpt.ValDate
                End If
            End If
        Next
    End Sub

    Public Overridable Property InternServerOption() As String
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal Value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Public Overridable Property InternServerAdr() As String
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal Value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Public Overridable Property InternDbFilePath() As String
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal Value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Public Overridable Property ForceUseNtwDistributedData() As Boolean
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal Value As Boolean)
            Throw New NotImplementedException
        End Set
    End Property
    Public Overridable Property DownloadNetworkDistributedData() As Boolean
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal Value As Boolean)
            Throw New NotImplementedException
        End Set
    End Property
    Public Overridable Property InternServerServices() As String
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal Value As String)
            Throw New NotImplementedException
        End Set
    End Property

#Region " Inner class ServerOption "
    ''' <summary>
    ''' Holds one option with a field for each value kind. Type decides which field is uploaded and
    ''' which one CreateOptionFromXML fills, while each getter reads its own field whatever Type
    ''' says.
    ''' </summary>
    Public Class ServerOption
        ''' <summary>
        ''' These numbers are written to and read from the XML 'type' column, so changing them
        ''' changes what is exchanged with the server.
        ''' </summary>
        Public Enum OptionType As Integer
            BOOL = 1
            [NUMBER] = 2
            [DATE] = 3
            [STRING] = 4
        End Enum

        Public Type As OptionType
        Public Name As String
        Public ValNum As Integer
        Public ValBool As Boolean
        Public ValStr As String
        Public ValDate As Date

        ''' <summary>
        ''' Each constructor sets only its own value field and the matching Type; the other fields
        ''' keep their defaults (0, False, Nothing, the default Date).
        ''' </summary>
        Public Sub New(ByVal inName As String, ByVal inVal As Boolean)
            Name = inName
            ValBool = inVal
            Type = OptionType.BOOL
        End Sub

        Public Sub New(ByVal inName As String, ByVal inVal As Integer)
            Name = inName
            ValNum = inVal
            Type = OptionType.NUMBER
        End Sub

        Public Sub New(ByVal inName As String, ByVal inVal As String)
            Name = inName
            ValStr = inVal
            Type = OptionType.STRING
        End Sub

        Public Sub New(ByVal inName As String, ByVal inVal As Date)
            Name = inName
            ValDate = inVal
            Type = OptionType.DATE
        End Sub
    End Class
#End Region
End Class
