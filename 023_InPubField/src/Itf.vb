Imports System.IO
Imports IxsaLix.Types
Imports IxsaLix.Data.Database

''' <summary>
''' Interface to additional fields
''' </summary>
Public Class Itf
    ''' <summary>
    ''' Created by Init, so it stays Nothing until Init has run; SetUpdateXMLResponse and
    ''' ClearLastDownloadDate use it directly.
    ''' </summary>
    Public addFld As AdditionalFields
    Private dbPath As String = ""
    Private enableRevertButton As Boolean = True

    Private initDone As Boolean = False

    ''' <summary>
    ''' Every server call below passes user.Id, so Init must run before them. Methods that call
    ''' CheckInitDone throw SipNotInitializedException otherwise.
    ''' </summary>
    Sub Init(ByVal inUsrId As Long)

        ' Init global user info
        user.Id = inUsrId

        addFld = New AdditionalFields
        initDone = True
    End Sub

    Function ModifyServerUrl(ByVal famId As Long, ByVal memId As Long, ByVal urlId As Long, _
                            ByVal strLink As String, ByVal strText As String)
        CheckInitDone()
        ' isUpdate True sends the modify action for an existing urlId.
        ModifyServerUrl = addFld.AddUrl(user.Id, famId, memId, urlId, strLink, strText, True, "")
    End Function

    Function AddUrlToServer(ByVal famId As Long, ByVal memId As Long, _
                            ByVal strLink As String, ByVal strText As String) As Long
        CheckInitDone()
        ' A urlId of 0 with isUpdate False makes this an add. The server's new id is returned.
        AddUrlToServer = addFld.AddUrl(user.Id, famId, memId, 0, strLink, strText, False, "")
    End Function

    Function RemoveUrlFromServer(ByVal urlId As Long, ByRef retMsg As String) As Boolean
        CheckInitDone()
        RemoveUrlFromServer = addFld.RemoveUrl(user.Id, urlId, retMsg)
    End Function
    Function GetUrlList(ByVal inDbPath As String, ByVal famId As Long, ByVal memId As Long, ByRef listCount As Long) As String(,)
        CheckInitDone()
        GetUrlList = addFld.GetUrlList(user.Id, famId, memId, listCount)
    End Function

    Function GetFieldList(ByVal inDbPath As String, ByRef listCount As Long) As String(,)
        CheckInitDone()
        GetFieldList = addFld.GetList(user.Id, listCount)
    End Function


    Function AddFieldToServer(ByVal fieldName As String, ByRef retMsg As String) As Long
        CheckInitDone()
        Return addFld.AddField(user.Id, fieldName, retMsg)
    End Function

    Function RemoveFieldFromServer(ByVal fieldId As Long, ByRef retMsg As String) As Boolean
        CheckInitDone()
        RemoveFieldFromServer = addFld.RemoveField(user.Id, fieldId, retMsg)
    End Function

    Function SetFieldValueOnServer(ByVal fieldId As Long, ByVal docid As Long, ByVal fieldVal As String, ByRef retMsg As String) As Boolean
        CheckInitDone()

        Return addFld.SetFieldValue(user.Id, fieldId, docid, fieldVal, retMsg)
    End Function

    ''' <summary>
    ''' Returns the XML request for getting URL History information (update 116)
    ''' </summary>
    Function GetUpdateUrlXMLRequest(ByRef procNo As Long, _
                                    ByVal inDbPath As String, _
                                    ByVal famId As Long, _
                                    ByVal memId As Long) As String
        Dim cnMain As New Connector
        CheckInitDone()

        procNo = 116  ' Only one process for all update types


        ' This local instance shadows the addFld field for the rest of the function.
        Dim addFld As New AdditionalFields

        ' Get the last download date from the database
        Dim actDwnldDate As New Date(1899, 1, 1)       ' Initialize to lowest date as default

        cnMain.Connect(inDbPath)
        ' True reads the URL download date. GetUpdateXMLRequest reads the field date with False.
        Try
            actDwnldDate = addFld.GetLastDownloadDate(cnMain, True)
        Finally
            cnMain.Close()
        End Try

        GetUpdateUrlXMLRequest = XMLRequest.GetUrlList(user.Id, famId, memId, actDwnldDate)
    End Function

    ''' <summary>
    ''' Returns the XML request for getting update information (update 116)
    ''' </summary>
    Function GetUpdateXMLRequest(ByRef procNo As Long, _
                                 ByVal inDbPath As String) As String
        Dim cnMain As New Connector
        CheckInitDone()

        procNo = 116  ' Only one process for all update types


        Dim addFld As New AdditionalFields

        ' Get the last download date from the database
        Dim actDwnldDate As New Date(1899, 1, 1)       ' Initialize to lowest date as default

        cnMain.Connect(inDbPath)
        Try
            actDwnldDate = addFld.GetLastDownloadDate(cnMain, False)
        Finally
            cnMain.Close()
        End Try

        ' Nothing for docLst means the request carries no doclst table.
        GetUpdateXMLRequest = XMLRequest.GetFieldList(user.Id, actDwnldDate, Nothing)
    End Function

    ''' <summary>
    ''' Sets the server data for the update (update 116)
    ''' </summary>
    ''' <param name="inXml"></param>
    Sub SetUpdateXMLResponse(ByVal inXml As String)
        ' Needs Init first, because addFld is used here without CheckInitDone.
        addFld.SetSvrDataForUpdate(inXml)
    End Sub

    ''' <summary>
    ''' Set the last download date to the lowest possible date
    ''' So all records will be updated to the mobile device 
    ''' with the next update (useful after database rebuilt)
    ''' </summary>
    Sub ClearLastDownloadDate(ByVal inDbPath As String)

        Dim cnMain As New Connector
        cnMain.Connect(inDbPath)
        Try
            ' False matches the flag GetUpdateXMLRequest reads, so the next field request starts from
            ' the lowest date. The URL date read with True is not reset here.
            addFld.SetLastDownloadDate(cnMain, New Date(1899, 1, 1), False)
        Finally
            cnMain.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Updates the URL data in the device's database from the server
    ''' (can only be called after the server data has been set by 
    ''' SetUpdateXMLResponse (=update 116).
    ''' </summary>
    ''' <param name="inDbPath">Database path</param>
    Sub UpdateUrlData(ByVal inDbPath As String, ByVal famId As Long, ByVal memId As Long)
        CheckInitDone()
        ' Reads the server data stored by SetUpdateXMLResponse, so that call must come first.
        addFld.UpdateUrlData(user.Id, inDbPath, famId, memId)
    End Sub

    Sub UpdateFieldData(ByVal inDbPath As String)
        CheckInitDone()
        addFld.UpdateFieldData(user.Id, inDbPath, Nothing)
    End Sub

    Sub DownloadForDocList(ByVal inDbPath As String, ByVal docLst() As Long)
        CheckInitDone()
        ' Same as UpdateFieldData, but limited to the documents in docLst.
        addFld.UpdateFieldData(user.Id, inDbPath, docLst)
    End Sub

    Function RenameFieldOnServer(ByVal fieldId As Long, ByVal newFieldName As String, ByRef retMsg As String) As Boolean
        CheckInitDone()

        Return addFld.RenameField(user.Id, fieldId, newFieldName, retMsg)
    End Function

    Function SetPermission(ByVal fieldId As Long, ByVal fieldName As String, ByRef retMsg As String) As Boolean
        CheckInitDone()

        Dim groupIsSet As Boolean = False  ' Is a group currently set?
        Dim isOk As Boolean = False     ' Operation OK?
        Dim hsPmGroups As Hashtable

        ' groupIsSet is filled by GetGroupPms. When no group is set, the dialog buttons are
        ' disabled.
        hsPmGroups = addFld.GetGroupPms(user.Id, fieldId, groupIsSet)

        Dim fgp As frmGroupPermission = New frmGroupPermission(hsPmGroups, fieldName)
        If Not groupIsSet Then
            fgp.SetButtonsEnabled(False)
        End If
        fgp.ShowDialog()

        ' If the dialog is cancelled, nothing is sent, False is returned and retMsg is left
        ' unchanged.
        If fgp.IsOk Then
            isOk = addFld.SetGroupPms(user.Id, fieldId, fgp.SelectedId, retMsg)
        End If

        Return isOk
    End Function

    ''' <summary>
    ''' Previous version
    ''' </summary>
    Function GetPrevVersion(ByVal fldId As Long, ByVal docId As Long, ByRef outValue As String) As Boolean
        Dim showDocTree As Boolean = False
        Dim isOk As Boolean = False

        CheckInitDone()
        ' Throws SipInvalidDataException unless DatabasePath has been set to a database that
        ' opens.
        CheckDbPath()

        ' Only a real document id expands the history tree. The overloads pass 0.
        If docId > 0 Then showDocTree = True

        Dim itmList As Hashtable = _
            addFld.GetHistoryList(user.Id, fldId, docId)
        Dim frmH As frmHistory = New frmHistory

        frmH.SetRevertButtonEnabled(enableRevertButton)
        frmH.SetDatabasePath(dbPath)
        frmH.SetExpandHstrTree(showDocTree)

        frmH.Init(itmList)
        frmH.ShowDialog()

        isOk = frmH.isOk
        ' On cancel, outValue keeps whatever the caller passed in.
        If isOk Then
            GetPrevVersion = True
            outValue = frmH.SelectedValue
        Else
            GetPrevVersion = False
        End If

    End Function

    Function GetPrevVersion(ByVal fldId As Long, ByRef outValue As String) As Boolean
        ' A docId of 0 keeps the history tree collapsed.
        GetPrevVersion = GetPrevVersion(fldId, 0, outValue)
    End Function

    Function GetPrevVersion(ByRef outValue As String) As Boolean
        GetPrevVersion = GetPrevVersion(0, outValue)
    End Function

    Property DatabasePath() As String
        Get
            Return dbPath
        End Get
        Set(ByVal value As String)
            dbPath = value
        End Set
    End Property

    Property RevertButtonEnabled() As Boolean
        Get
            Return enableRevertButton
        End Get
        Set(ByVal value As Boolean)
            enableRevertButton = value
        End Set
    End Property

    ''' <summary>
    ''' Opens and closes a connection only to prove that dbPath is usable.
    ''' </summary>
    Sub CheckDbPath()
        Dim cn As New Connector

        If cn.Connect(dbPath) Then
            cn.Close()
        Else
            Throw New IxsaLix.Exceptions.SipInvalidDataException("Invalid Database Path")
        End If
    End Sub


    Private Sub CheckInitDone()
        If initDone = False Then
            Throw New IxsaLix.Exceptions.SipNotInitializedException
        End If
    End Sub


End Class
