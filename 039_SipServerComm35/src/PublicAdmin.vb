' Sends public account-administration requests to the PublicAdmin server process. Each request is
' an info row that carries the stored admin username and password plus an action code: 1 creates a
' user, 2 checks a username, 3 checks an email address. SetUserData must run first, because it
' stores the credentials and creates the SimpleInterface that every call uses.
Imports System.Data.OleDb
Imports IxsaLix.Data
Public Class PublicAdmin
#Region "PROPERTIES"
	Private m_username As String
	Private m_password As String
#End Region
#Region "FIELDS"
	Protected m_svr As SimpleInterface
#End Region
#Region "METHODS"
	Public Sub SetUserData(ByVal username As String, ByVal password As String)
		m_username = username
		m_password = password
		' Each call creates a fresh interface. Until this runs, m_svr is Nothing and every request
		' throws NullReferenceException.
		m_svr = New SimpleInterface
	End Sub
	''' <summary>
	''' Returns the server's reply text unparsed, so the caller interprets success or failure.
	''' </summary>
	Public Function CreateUser(ByVal username As String, ByVal male As String, ByVal lastname As String, ByVal prename As String, _
ByVal phone As String, ByVal fax As String, ByVal email As String, ByVal password As String) As String
		Dim xmlMng As New IxsaLix.Data.XML.Manager
		xmlMng.AddTable("info")
		xmlMng.AddField("username")
		xmlMng.AddField("password")
		xmlMng.AddField("action")
		xmlMng.AddNew()
		xmlMng.ValStr("username") = Me.m_username
		xmlMng.ValStr("password") = Me.m_password
		xmlMng.ValNum("action") = 1
		xmlMng.AddTable("newuser")
		xmlMng.AddField("username")
		xmlMng.AddField("male")
		xmlMng.AddField("lastname")
		xmlMng.AddField("prename")
		xmlMng.AddField("phone")
		xmlMng.AddField("fax")
		xmlMng.AddField("email")
		' The new account's password goes in passwd, separate from the info row's password, which
		' authenticates the admin.
		xmlMng.AddField("passwd")
		xmlMng.AddNew()
		xmlMng.ValStr("username") = username
		xmlMng.ValStr("male") = male
		xmlMng.ValStr("lastname") = lastname
		xmlMng.ValStr("prename") = prename
		xmlMng.ValStr("phone") = phone
		xmlMng.ValStr("fax") = fax
		xmlMng.ValStr("email") = email
		xmlMng.ValStr("passwd") = password

		Dim resXml As String = Nothing
		Dim objId As Long = 0
		m_svr.ExecuteProcess(ServerObject.Type.PublicAdmin, xmlMng.Source, resXml, objId) 'PROC PublicAdmin 
		Return resXml
	End Function
	Public Function UserNameExists(ByVal usrName As String) As Boolean
		Dim exists As Boolean = False
		Dim resxml As String = ""
		Dim xmlMng As New IxsaLix.Data.XML.Manager

		xmlMng.AddTable("info")
		xmlMng.AddField("username")
		xmlMng.AddField("usrnmeToCheck")
		xmlMng.AddField("password")
		xmlMng.AddField("action")


		xmlMng.AddNew()
		xmlMng.ValStr("username") = Me.m_username
		xmlMng.ValStr("password") = Me.m_password
		xmlMng.ValStr("usrnmeToCheck") = usrName
		xmlMng.ValNum("action") = 2

		m_svr.ExecuteProcess(ServerObject.Type.PublicAdmin, xmlMng.Source, resxml) 'PROC PublicAdmin
		Dim resMng As IxsaLix.Data.XML.Manager = New IxsaLix.Data.XML.Manager(resxml)
		' An invalid reply or a missing UserExists table returns False, the same result as a name
		' that does not exist.
		If resMng.IsValid Then
			If resMng.SetTable("UserExists") Then
				exists = resMng.ValBool("exists")
			End If
		End If
		Return exists
	End Function

	''' <summary>
	''' Same pattern as UserNameExists, using action 3 and the EmailExists table. A bad reply
	''' likewise reads as False.
	''' </summary>
	Public Function EmailExists(ByVal email As String) As Boolean
		Dim exists As Boolean = False
		Dim resxml As String = ""
		Dim xmlMng As New IxsaLix.Data.XML.Manager

		xmlMng.AddTable("info")
		xmlMng.AddField("username")
		xmlMng.AddField("emailToCheck")
		xmlMng.AddField("password")
		xmlMng.AddField("action")

		xmlMng.AddNew()
		xmlMng.ValStr("username") = Me.m_username
		xmlMng.ValStr("password") = Me.m_password
		xmlMng.ValStr("emailToCheck") = email
		xmlMng.ValNum("action") = 3

		m_svr.ExecuteProcess(ServerObject.Type.PublicAdmin, xmlMng.Source, resxml) 'PROC PublicAdmin
		Dim resMng As IxsaLix.Data.XML.Manager = New IxsaLix.Data.XML.Manager(resxml)
		If resMng.IsValid Then
			If resMng.SetTable("EmailExists") Then
				exists = resMng.ValBool("exists")
			End If
		End If

		Return exists
	End Function

#End Region
End Class
