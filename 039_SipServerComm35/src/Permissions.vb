' Loads and saves the permissions that users, user groups and networks hold on one server object
' by exchanging XML with a server process whose type is fixed at construction. GetPmsObject sends
' a request with action 10001, and Parse rebuilds the reply's tables into User, UserGroup and
' Network objects linked by membership, plus three permission dictionaries keyed by target id, all
' held in a PmsObject. ApplyPms sends permission values with action 10002 and passes each returned
' table to CheckStatus. PmsObject turns direct, group and network permissions into one value per
' user by OR-ing their bits.
Imports IxsaLix.Data
Public Class Permissions
	Inherits SipServerComm.ServerCommClass
#Region "FIELDS"
	''' <summary>
	''' Server process type that every request of this instance goes to; only the constructors set
	''' it.
	''' </summary>
	Protected m_procno As ServerObject.Type
	''' <summary>
	''' Base for the action code: load requests send 10000 + 1 = 10001 and apply requests send 10000
	''' + 2 = 10002.
	''' </summary>
	Protected m_actionoffset As Long = 10000
#End Region
#Region "SUB NEW"
	''' <summary>
	''' Each constructor passes its other arguments to the base class and then stores the process
	''' type.
	''' </summary>
	Public Sub New(ByVal t As ServerObject.Type)
		MyBase.New()
		m_procno = t

	End Sub
	Public Sub New(ByVal userid As Integer, ByVal t As ServerObject.Type)
		MyBase.New(userid)
		m_procno = t
	End Sub
	Public Sub New(ByVal simpleitf As SimpleInterface, ByVal userid As Integer, ByVal t As ServerObject.Type)
		MyBase.New(simpleitf, userid)
		m_procno = t
	End Sub
#End Region
#Region "LOAD"
	''' <summary>
	''' Runs one load round trip as the current user. The objectid passed in, not anything returned
	''' by the server, becomes the PmsObject's id.
	''' </summary>
	Public Function GetPmsObject(ByVal objectid As Long) As PmsObject
		Dim objId As Long
		Dim xml As String = Me.GetPmsXml(m_userId, objectid)
		Dim resXml As String = ""
		m_svr.ExecuteProcess(m_procno, xml, resXml, objId)
		Return Me.Parse(resXml, objectid)
	End Function
	''' <summary>
	''' Tables are read in a fixed order because later ones look up ids from earlier ones: tree
	''' before grp, which attaches groups to networks; users and groups before the relation tables;
	''' all targets before the permission tables. Any table missing from the reply is skipped.
	''' </summary>
	Protected Function Parse(ByVal xml As String, ByVal objectid As Long) As PmsObject
		Dim usr As New Dictionary(Of Long, User)
		Dim grp As New Dictionary(Of Long, UserGroup)
		Dim network As New Dictionary(Of Long, Network)

		Dim usrPms As New Dictionary(Of Long, Permission)
		Dim grpPms As New Dictionary(Of Long, Permission)
		Dim networkPms As New Dictionary(Of Long, Permission)
		Dim xmlMng As New IxsaLix.Data.XML.Manager(xml)


		' The whole reply text becomes the exception message, so a server error string reaches the
		' caller.
		If xmlMng.IsValid = False Then Throw New Exception(xml)
		Dim objNw As Network
		If xmlMng.SetTable("tree") Then
			While Not xmlMng.EOF
				objNw = New Network
				objNw.ID = xmlMng.ValNum("treeid")
				objNw.Name = xmlMng.ValStr("name")
				' Dictionary.Add throws ArgumentException on a duplicate treeid; the other id
				' tables behave the same way.
				network.Add(objNw.ID, objNw)
				xmlMng.MoveNext()
			End While
		End If

		Dim objGrp As UserGroup
		Dim treeid As Long
		If xmlMng.SetTable("grp") Then
			While Not xmlMng.EOF
				objGrp = New UserGroup
				objGrp.ID = xmlMng.ValNum("grpid")
				objGrp.Name = xmlMng.ValStr("name")
				grp.Add(objGrp.ID, objGrp)

				treeid = xmlMng.ValNum("treeid")
				' The group's treeid must already be in the tree table; an unknown one throws
				' KeyNotFoundException.
				network(treeid).AddGrp(objGrp)

				xmlMng.MoveNext()
			End While

		End If

		Dim objUsr As User
		If xmlMng.SetTable("user") Then
			While Not xmlMng.EOF
				objUsr = New User
				objUsr.ID = xmlMng.ValNum("usrid")
				objUsr.Name = xmlMng.ValStr("name")
				usr.Add(objUsr.ID, objUsr)
				xmlMng.MoveNext()
			End While
		End If

		If xmlMng.SetTable("grprel") Then
			Dim grpid, usrid As Long
			While Not xmlMng.EOF
				grpid = xmlMng.ValNum("grpid")
				usrid = xmlMng.ValNum("usrid")
				' Membership rows naming an unknown group or user are skipped silently.
				If grp.ContainsKey(grpid) AndAlso usr.ContainsKey(usrid) Then
					grp(grpid).AddUser(usr(usrid))
				End If
				xmlMng.MoveNext()
			End While
		End If

		If xmlMng.SetTable("treerel") Then
			Dim userid, treeid2 As Long
			While Not xmlMng.EOF
				treeid2 = xmlMng.ValNum("treeid")
				userid = xmlMng.ValNum("usrid")

				' Unknown users are skipped here, but the treeid is looked up without a check, so
				' it must come from the tree table.
				If usr.ContainsKey(userid) Then network(treeid2).AddUser(usr(userid))
				xmlMng.MoveNext()
			End While
		End If

		Dim pms As Permission
		Dim pmsvalue As Long
		Dim targetid As Long
		If xmlMng.SetTable("treepms") Then

			While Not xmlMng.EOF
				targetid = xmlMng.ValNum("treeid")
				pmsvalue = xmlMng.ValNum("pms")
				pms = New Permission
				' Loaded permissions keep ID 0; only CreatePermission and the createEmpty paths
				' set the object id.
				pms.ID = 0
				pms.C = network(targetid)
				pms.PMS = pmsvalue
				networkPms.Add(targetid, pms)

				xmlMng.MoveNext()
			End While
		End If

		If xmlMng.SetTable("grppms") Then
			While Not xmlMng.EOF
				targetid = xmlMng.ValNum("grpid")
				pmsvalue = xmlMng.ValNum("pms")
				pms = New Permission
				pms.ID = 0
				pms.C = grp(targetid)
				pms.PMS = pmsvalue
				grpPms.Add(targetid, pms)

				xmlMng.MoveNext()
			End While
		End If
		If xmlMng.SetTable("usrpms") Then
			While Not xmlMng.EOF
				targetid = xmlMng.ValNum("usrid")
				pmsvalue = xmlMng.ValNum("pms")
				pms = New Permission
				pms.ID = 0
				' A permission for a user missing from the user table creates a placeholder, e.g.
				' id 42 becomes "[USER42]", so that user also shows up in the PmsObject's user
				' list.
				If Not usr.ContainsKey(targetid) Then
					usr.Add(targetid, New User(targetid, "[USER" & targetid.ToString & "]"))
				End If
				pms.C = usr(targetid)
				pms.PMS = pmsvalue
				' Only the first usrpms row per user is kept and later ones are dropped, whereas
				' duplicate tree or group permission rows throw in Add.
				If Not usrPms.ContainsKey(targetid) Then
					usrPms.Add(targetid, pms)
				End If
				xmlMng.MoveNext()
			End While
		End If

		' Placeholder users are included. SetPms stores these dictionary references as they are.
		Dim obj As New PmsObject(objectid)
		For Each u As KeyValuePair(Of Long, User) In usr
			obj.AddUser(u.Value)
		Next
		For Each g As KeyValuePair(Of Long, UserGroup) In grp
			obj.AddGrp(g.Value)
		Next
		For Each t As KeyValuePair(Of Long, Network) In network
			obj.AddNetwork(t.Value)
		Next
		obj.SetPms(usrPms, grpPms, networkPms)
		Return obj
	End Function
#End Region
#Region "FILL XML"
	''' <summary>
	''' Builds the single-row info table for a load request: user, action 10001 and object id.
	''' </summary>
	Protected Function GetPmsXml(ByVal userid As Long, ByVal id As Long) As String
		Dim xmlMng As New IxsaLix.Data.XML.Manager
		xmlMng.AddTable("info")
		xmlMng.AddField("usrid")
		xmlMng.AddField("action")
		xmlMng.AddField("id")
		xmlMng.AddNew()
		xmlMng.ValNum("usrid") = userid
		xmlMng.ValNum("action") = m_actionoffset + 1
		xmlMng.ValNum("id") = id
		Return xmlMng.Source
	End Function
	''' <summary>
	''' Does not touch any PmsObject; call PmsObject.ApplyPms to bring a loaded object up to date.
	''' An invalid reply throws with the reply as message. Each permission table present in the
	''' reply goes to CheckStatus with expected status "OK", and a table absent from the reply is
	''' not checked.
	''' </summary>
	Public Sub ApplyPms(ByVal objectid As Long, ByVal usrpms As Dictionary(Of Long, Permission), ByVal grppms As Dictionary(Of Long, Permission), ByVal treepms As Dictionary(Of Long, Permission))
		Dim objId As Long
		Dim xml As String = GetApplyXml(m_userId, objectid, usrpms, grppms, treepms)
		Dim resXml As String = ""
		m_svr.ExecuteProcess(m_procno, xml, resXml, objId)
		Dim resMng As New IxsaLix.Data.XML.Manager(resXml)
		If resMng.IsValid = False Then Throw New Exception(resXml)
		If resMng.SetTable("treepms") Then Me.CheckStatus(resMng, "OK")
		If resMng.SetTable("grppms") Then Me.CheckStatus(resMng, "OK")
		If resMng.SetTable("usrpms") Then Me.CheckStatus(resMng, "OK")
	End Sub
	Protected Function GetApplyXml(ByVal usrid As Integer, ByVal objectid As Long, _
	ByVal usrpms As Dictionary(Of Long, Permission), ByVal grppms As Dictionary(Of Long, Permission), ByVal treepms As Dictionary(Of Long, Permission)) As String
		Dim xmlMng As New IxsaLix.Data.XML.Manager
		xmlMng.AddTable("info")
		xmlMng.AddField("usrid")
		xmlMng.AddField("action")
		xmlMng.AddField("id")
		xmlMng.AddNew()
		xmlMng.ValNum("usrid") = usrid
		xmlMng.ValNum("action") = m_actionoffset + 2
		xmlMng.ValNum("id") = objectid

		' An empty dictionary adds no table, so with all three empty only the info row is sent.
		If treepms.Count > 0 Then
			xmlMng.AddTable("treepms")
			xmlMng.AddField("treeid")
			xmlMng.AddField("newpms")
			For Each nw As KeyValuePair(Of Long, Permission) In treepms
				xmlMng.AddNew()
				' The id written comes from the target object C; the dictionary key itself is not
				' sent.
				xmlMng.ValNum("treeid") = nw.Value.C.ID
				xmlMng.ValNum("newpms") = nw.Value.PMS
			Next
		End If

		If grppms.Count > 0 Then
			xmlMng.AddTable("grppms")
			xmlMng.AddField("grpid")
			xmlMng.AddField("newpms")
			For Each gp As KeyValuePair(Of Long, Permission) In grppms
				xmlMng.AddNew()
				xmlMng.ValNum("grpid") = gp.Value.C.ID
				xmlMng.ValNum("newpms") = gp.Value.PMS
			Next
		End If


		If usrpms.Count > 0 Then
			xmlMng.AddTable("usrpms")
			xmlMng.AddField("usrid")
			xmlMng.AddField("newpms")
			For Each up As KeyValuePair(Of Long, Permission) In usrpms
				xmlMng.AddNew()
				xmlMng.ValNum("usrid") = up.Value.C.ID
				xmlMng.ValNum("newpms") = up.Value.PMS
			Next
		End If

		Return xmlMng.Source
	End Function
#End Region
#Region "CLASSES"
	''' <summary>
	''' One permission value held by a target (user, group or network) on an object.
	''' </summary>
	Public Class Permission
		Protected m_id As Long
		Protected m_object As IPermittedObject
		Protected m_pms As Integer
#Region "Properties"
		Public Property ID() As Long
			Get
				Return m_id
			End Get
			Set(ByVal value As Long)
				m_id = value
			End Set
		End Property
		''' <summary>
		''' Exposed as Long but stored in an Integer field, so setting a value outside the Integer
		''' range throws OverflowException.
		''' </summary>
		Public Property PMS() As Long
			Get
				Return m_pms
			End Get
			Set(ByVal value As Long)
				m_pms = value
			End Set
		End Property
		Public Property C() As IPermittedObject
			Get
				Return m_object
			End Get
			Set(ByVal value As IPermittedObject)
				m_object = value
			End Set
		End Property
#End Region
#Region "PUBLIC FUNCTIONS"
		''' <summary>
		''' Needs C to be set.
		''' </summary>
		Public Overrides Function ToString() As String
			Return m_object.ToString & " Permission: " & Me.m_pms.ToString
		End Function
#End Region
	End Class
	''' <summary>
	''' A permission target whose GetUser returns only users added through AddUser, i.e. from
	''' treerel rows. Groups added with AddGrp are not expanded, so a network's permission reaches
	''' only its directly linked users.
	''' </summary>
	Public Class Network
		Implements IPermittedObject
		Protected m_id As Long
		Protected m_name As String
		Protected m_user As New Dictionary(Of Long, User)
		Protected m_groups As New Dictionary(Of Long, UserGroup)
#Region "Properties"
		Public Property ID() As Long Implements IPermittedObject.ID
			Get
				Return m_id
			End Get
			Set(ByVal value As Long)
				m_id = value
			End Set
		End Property
		Public Property Name() As String Implements IPermittedObject.Name
			Get
				Return m_name
			End Get
			Set(ByVal value As String)
				m_name = value
			End Set
		End Property
#End Region
#Region "PUBLIC FUNCTIONS"
		''' <summary>
		''' Adding the same user id twice throws ArgumentException.
		''' </summary>
		Public Sub AddUser(ByVal usr As User)
			m_user.Add(usr.ID, usr)
		End Sub
		Public Sub AddGrp(ByVal grp As UserGroup)
			m_groups.Add(grp.ID, grp)
		End Sub
		Public Function GetUser() As User() Implements IPermittedObject.GetUser
			Dim all As New List(Of User)
			For Each u As KeyValuePair(Of Long, User) In m_user
				all.Add(u.Value)
			Next
			Return all.ToArray
		End Function
		Public Function GetGroups() As UserGroup()
			Dim all As New List(Of UserGroup)
			For Each u As KeyValuePair(Of Long, UserGroup) In m_groups
				all.Add(u.Value)
			Next
			Return all.ToArray
		End Function
		Public Overrides Function ToString() As String
			Return "[NETWORK " & Me.m_id.ToString & "] " & Me.m_name
		End Function
#End Region
	End Class
	Public Class UserGroup
		Implements IPermittedObject
		Protected m_id As Long
		Protected m_name As String
		Protected m_user As New Dictionary(Of Long, User)
#Region "Properties"
		Public Property ID() As Long Implements IPermittedObject.ID
			Get
				Return m_id
			End Get
			Set(ByVal value As Long)
				m_id = value
			End Set
		End Property
		Public Property Name() As String Implements IPermittedObject.Name
			Get
				Return m_name
			End Get
			Set(ByVal value As String)
				m_name = value
			End Set
		End Property
#End Region
#Region "SUB NEW"
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal id As Long, ByVal name As String)
			m_id = id
			m_name = name
		End Sub
#End Region
#Region "PUBLIC FUNCTIONS"
		''' <summary>
		''' Adding the same user id twice throws ArgumentException; within Parse, a repeated grprel
		''' row therefore throws.
		''' </summary>
		Public Sub AddUser(ByVal usr As User)
			m_user.Add(usr.ID, usr)
		End Sub
		Public Function GetUser() As User() Implements IPermittedObject.GetUser
			Dim all As New List(Of User)
			For Each u As KeyValuePair(Of Long, User) In m_user
				all.Add(u.Value)
			Next
			Return all.ToArray
		End Function
		Public Overrides Function ToString() As String
			Return "[USERGROUP " & Me.m_id.ToString & "] " & Me.m_name
		End Function
#End Region
	End Class
	Public Class User
		Implements IPermittedObject
		Protected m_id As Long
		Protected m_name As String
#Region "PROPERTIES"
		Public Property ID() As Long Implements IPermittedObject.ID
			Get
				Return m_id
			End Get
			Set(ByVal value As Long)
				m_id = value
			End Set
		End Property
		Public Property Name() As String Implements IPermittedObject.Name
			Get
				Return m_name
			End Get
			Set(ByVal value As String)
				m_name = value
			End Set
		End Property
#End Region
#Region "SUB NEW"
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal id As Long, ByVal name As String)
			m_id = id
			m_name = name
		End Sub
#End Region
#Region "PUBLIC FUNCTIONS"
		Public Overrides Function ToString() As String
			Return "[USER " & Me.m_id.ToString & "] " & Me.m_name
		End Function
		''' <summary>
		''' Returns itself as a one-element array, so a user permission goes through the same
		''' ApplPms path as group and network permissions.
		''' </summary>
		Public Function GetUser() As User() Implements IPermittedObject.GetUser
			Dim one(0) As User
			one(0) = Me
			Return one
		End Function
#End Region
	End Class
	''' <summary>
	''' Holds one object's loaded users, groups, networks and stored permissions, and derives
	''' per-user effective values from them.
	''' </summary>
	Public Class PmsObject
#Region "PROTECTED FIELDS"
		Protected m_objectid As Long
		Protected m_userPms As Dictionary(Of Long, Permission)
		Protected m_grpPms As Dictionary(Of Long, Permission)
		Protected m_netwPms As Dictionary(Of Long, Permission)

		Protected m_user As List(Of User)
		Protected m_grps As List(Of UserGroup)
		Protected m_netw As List(Of Network)

#End Region
#Region "SUB NEW"
		Public Sub New(ByVal objectid As Long)
			Me.m_objectid = objectid
			m_userPms = New Dictionary(Of Long, Permission)
			m_grpPms = New Dictionary(Of Long, Permission)
			m_netwPms = New Dictionary(Of Long, Permission)

			m_user = New List(Of User)
			m_grps = New List(Of UserGroup)
			m_netw = New List(Of Network)

		End Sub
#End Region
#Region "PUBLIC FUNCTION"
		''' <summary>
		''' Keeps the passed dictionaries by reference, so a later ApplyPms on this object also
		''' changes the caller's dictionaries.
		''' </summary>
		Public Sub SetPms(ByVal usrPms As Dictionary(Of Long, Permission), ByVal grpPms As Dictionary(Of Long, Permission), ByVal treepms As Dictionary(Of Long, Permission))
			Me.m_userPms = usrPms
			Me.m_grpPms = grpPms
			Me.m_netwPms = treepms
		End Sub
		Public Sub AddUser(ByVal u As User)
			Me.m_user.Add(u)
		End Sub
		Public Sub AddGrp(ByVal g As UserGroup)
			Me.m_grps.Add(g)
		End Sub
		Public Sub AddNetwork(ByVal n As Network)
			m_netw.Add(n)
		End Sub
		Public Function CreatePermission(ByVal c As IPermittedObject, ByVal pms As Long) As Permission
			Dim p As New Permission
			p.ID = m_objectid
			p.C = c
			p.PMS = pms
			Return p
		End Function
		''' <summary>
		''' With createEmpty, users without a stored permission get a zero entry stamped with the
		''' object id. Example: stored entries for users 1 and 3, users 1, 2, 3 yields entries for 1
		''' and 3, then user 2 with 0.
		''' </summary>
		Public Function GetPermissionsUser(Optional ByVal createEmpty As Boolean = False) As Permission()
			Dim all As New List(Of Permission)
			Dim allPms As Dictionary(Of Long, Permission) = Nothing
			If createEmpty Then allPms = New Dictionary(Of Long, Permission)
			For Each p As KeyValuePair(Of Long, Permission) In m_userPms
				all.Add(p.Value)
				If createEmpty Then allPms.Add(p.Value.C.ID, p.Value)
			Next
			If createEmpty Then
				For Each u As User In m_user
					If allPms.ContainsKey(u.ID) = False Then
						Dim p As New Permission
						p.C = u
						p.PMS = 0
						p.ID = m_objectid
						all.Add(p)
						allPms.Add(u.ID, p)
					End If
				Next
			End If
			Return all.ToArray
		End Function
		''' <summary>
		''' Same scheme as GetPermissionsUser, applied to groups.
		''' </summary>
		Public Function GetPermissionsUserGrp(Optional ByVal createEmpty As Boolean = False) As Permission()
			Dim all As New List(Of Permission)
			Dim allPms As Dictionary(Of Long, Permission) = Nothing
			If createEmpty Then allPms = New Dictionary(Of Long, Permission)
			For Each p As KeyValuePair(Of Long, Permission) In m_grpPms
				all.Add(p.Value)
				If createEmpty Then allPms.Add(p.Value.C.ID, p.Value)
			Next
			If createEmpty Then
				For Each u As UserGroup In m_grps
					If allPms.ContainsKey(u.ID) = False Then
						Dim p As New Permission
						p.C = u
						p.PMS = 0
						p.ID = m_objectid
						all.Add(p)
						allPms.Add(u.ID, p)
					End If
				Next
			End If
			Return all.ToArray
		End Function
		''' <summary>
		''' Same scheme as GetPermissionsUser, applied to networks.
		''' </summary>
		Public Function GetPermissionsNetwork(Optional ByVal createEmpty As Boolean = False) As Permission()
			Dim all As New List(Of Permission)
			Dim allPms As Dictionary(Of Long, Permission) = Nothing
			If createEmpty Then allPms = New Dictionary(Of Long, Permission)
			For Each p As KeyValuePair(Of Long, Permission) In m_netwPms
				all.Add(p.Value)
				If createEmpty Then allPms.Add(p.Value.C.ID, p.Value)
			Next
			If createEmpty Then
				For Each u As Network In m_netw
					If allPms.ContainsKey(u.ID) = False Then
						Dim p As New Permission
						p.C = u
						p.PMS = 0
						p.ID = m_objectid
						all.Add(p)
						allPms.Add(u.ID, p)
					End If
				Next
			End If
			Return all.ToArray
		End Function
		''' <summary>
		''' Every known user starts at 0, then each network, group and user permission ORs its bits
		''' into the users it covers. Example: network value 1 with users A and B, group value 4
		''' containing A, and user value 2 on B gives A = 5 and B = 3. Because OR does not depend on
		''' order, the three loops can run in any sequence.
		''' </summary>
		Public Function GetEffectivePermissionsUser(Optional ByVal createEmpty As Boolean = False) As Permission()
			Dim effPms As New Dictionary(Of Long, Long)
			Dim usrById As New Dictionary(Of Long, User)
			For Each u As User In m_user
				effPms.Add(u.ID, 0)
				usrById.Add(u.ID, u)
			Next

			For Each p As KeyValuePair(Of Long, Permission) In m_netwPms
				ApplPms(p.Value, effPms)
			Next
			For Each p As KeyValuePair(Of Long, Permission) In m_grpPms
				ApplPms(p.Value, effPms)
			Next
			For Each p As KeyValuePair(Of Long, Permission) In m_userPms
				ApplPms(p.Value, effPms)
			Next

			Dim allPms As New List(Of Permission)
			For Each p As KeyValuePair(Of Long, Long) In effPms
				' Without createEmpty, users whose combined value is 0 are left out.
				If createEmpty OrElse p.Value > 0 Then
					Dim n As New Permission
					n.ID = Me.m_objectid
					n.PMS = p.Value
					n.C = usrById(p.Key)
					allPms.Add(n)
				End If
			Next
			Return allPms.ToArray
		End Function
		''' <summary>
		''' Each covered user must already have an entry in pmsDict, i.e. must be in m_user, or Item
		''' throws KeyNotFoundException. Objects built by Parse meet this because every user it
		''' creates is added.
		''' </summary>
		Protected Sub ApplPms(ByVal p As Permission, ByVal pmsDict As Dictionary(Of Long, Long))
			Dim all As User() = p.C.GetUser
			For Each u As User In all
				pmsDict.Item(u.ID) = pmsDict.Item(u.ID) Or p.PMS
			Next
		End Sub
		Public Function GetUser() As User()
			Return Me.m_user.ToArray
		End Function
		Public Function GetGrps() As UserGroup()
			Return m_grps.ToArray
		End Function
		Public Function GetNetwrks() As Network()
			Return m_netw.ToArray
		End Function
		''' <summary>
		''' Merges local changes by key: existing keys are replaced and new ones added. Nothing is
		''' sent to the server.
		''' </summary>
		Public Sub ApplyPms(ByVal usrpms As Dictionary(Of Long, Permission), ByVal grppms As Dictionary(Of Long, Permission), ByVal treepms As Dictionary(Of Long, Permission))
			For Each u As KeyValuePair(Of Long, Permission) In usrpms
				If m_userPms.ContainsKey(u.Key) Then
					m_userPms(u.Key) = u.Value
				Else
					m_userPms.Add(u.Key, u.Value)
				End If
			Next
			For Each g As KeyValuePair(Of Long, Permission) In grppms
				If m_grpPms.ContainsKey(g.Key) Then
					m_grpPms(g.Key) = g.Value
				Else
					m_grpPms.Add(g.Key, g.Value)
				End If
			Next
			For Each t As KeyValuePair(Of Long, Permission) In treepms
				If m_netwPms.ContainsKey(t.Key) Then
					m_netwPms(t.Key) = t.Value
				Else
					m_netwPms.Add(t.Key, t.Value)
				End If
			Next
		End Sub
		''' <summary>
		''' Prints only stored permissions, since createEmpty is left False.
		''' </summary>
		Public Sub Dump()
			For Each pms As Permission In Me.GetPermissionsUser
				System.Console.WriteLine(pms.C.ToString & " " & pms.PMS.ToString)
			Next
			For Each pms As Permission In Me.GetPermissionsUserGrp
				System.Console.WriteLine(pms.C.ToString & " " & pms.PMS.ToString)
			Next
			For Each pms As Permission In Me.GetPermissionsNetwork
				System.Console.WriteLine(pms.C.ToString & " " & pms.PMS.ToString)
			Next
		End Sub
		''added in order to get the selected users' permission
		''based on the network localtion
		Public Function GetNetworkPermission(ByVal agid As Long) As Long
			' Returns the PMS of the first network permission in the dictionary's enumeration
			' order, or 0 when there is none.
			Dim NetworkPermission As Long = 0
			Dim CollectedNetworkPms() As Permission
			If (Me.m_netwPms.Count >= 1) Then
				CollectedNetworkPms = System.Linq.Enumerable.ToArray(m_netwPms.Values)
				NetworkPermission = CollectedNetworkPms(0).PMS
			End If
			Return NetworkPermission
		End Function
#End Region
	End Class
	''' <summary>
	''' Common shape for permission targets, so ApplPms can expand a user, group or network into the
	''' users it covers.
	''' </summary>
	Public Interface IPermittedObject
#Region "PUBLIC FUNCTION"
		Property ID() As Long
		Property Name() As String
		Function GetUser() As User()
#End Region
	End Interface
#End Region
End Class
