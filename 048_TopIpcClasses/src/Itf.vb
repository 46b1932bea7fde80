' Serves as the public entry point for the top-classification windows. The constructor stores the
' owner window and user in the shared Glob, so a new Itf replaces the values set by any earlier
' one. The Create methods make one TopIpcCreator or TopCpcCreator per Itf on first use and reuse
' it afterwards. Each Create call replaces Glob.IpcData with a fresh IpcDataManager before the
' build starts. The Refresh methods keep the current IpcDataManager and ask for a refresh build.
' AddToSearch events from both creators come out through one AddToSearch event.
Imports System
Imports LicenceInfo.Information.Licences



Public Class Itf

    Public Event AddToSearch(ipclst() As Int64, eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcChk As Boolean, smrtChk As Boolean)

    Private WithEvents _ipcCreator As TopIpcCreator
    Private WithEvents _cpcCreator As TopCpcCreator

#Region "CreateFunctions"

    ''' <summary>
    ''' This must run before any list is built, because the CPC worker thread reads Glob.User.Id.
    ''' </summary>
    Public Sub New(owner As IWin32Window, usr As IxsaLix.Types.User)
        Glob.Own = owner
        Glob.User = usr
    End Sub

    Public Sub CreateIpcLst(svrTabId As Int64, range As Int64)
        If _ipcCreator Is Nothing Then _ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc)
        Glob.IpcData = New IpcDataManager
        _ipcCreator.CreateTopIpcList(svrTabId, range, Nothing, False, 0)
    End Sub

    Public Sub CreateIpcLst(svrTabId As Int64, range As Int64, memlst() As Int64)
        If _ipcCreator Is Nothing Then _ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc)
        Glob.IpcData = New IpcDataManager
        _ipcCreator.CreateTopIpcList(svrTabId, range, memlst, False, 0)
    End Sub

    Public Sub CreateCpcLst(svrTabId As Int64, range As Int64)
        If _cpcCreator Is Nothing Then _cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc)
        Glob.IpcData = New IpcDataManager
        ' The optional parameters take their defaults here: no member ids, no refresh and level 0.
        _cpcCreator.CreateTopCpcList(svrTabId, range)
    End Sub

    Public Sub CreateCpcLst(svrTabId As Int64, range As Int64, memLst() As Int64)
        If _cpcCreator Is Nothing Then _cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc)
        Glob.IpcData = New IpcDataManager
        _cpcCreator.CreateTopCpcList(svrTabId, range, memLst)
    End Sub

    Public Sub RefreshIpcLst(svrTabId As Int64, range As Int64)
        If _ipcCreator Is Nothing Then _ipcCreator = New TopIpcCreator(ClassificationCreator.ClassType.Ipc)
        _ipcCreator.CreateTopIpcList(svrTabId, range, Nothing, True, 0)
    End Sub

    Public Sub RefreshCpcLst(svrTabId As Int64, range As Int64)
        If _cpcCreator Is Nothing Then _cpcCreator = New TopCpcCreator(ClassificationCreator.ClassType.Cpc)
        ' A refresh passes no member list and uses the default level 0.
        _cpcCreator.CreateTopCpcList(svrTabId, range, Nothing, True)
    End Sub

#End Region

    Public ReadOnly Property IpcIsVisible() As Boolean
        Get
            ' Returns False until a list has been created at least once. After that it follows the
            ' form's visibility.
            If _ipcCreator Is Nothing Then Return False
            If _ipcCreator.IsVisible = False Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property CpcIsVisible() As Boolean
        Get
            If _cpcCreator Is Nothing Then Return False
            If _cpcCreator.IsVisible = False Then Return False
            Return True
        End Get
    End Property

    Private Sub AddToInavSearch(ipcLst() As Int64, eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcChk As Boolean, smrtChk As Boolean) Handles _ipcCreator.AddToSearch
        RaiseEvent AddToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

    ''' <summary>
    ''' Both creators raise the same event, so subscribers tell IPC from CPC requests only by the
    ''' flags passed.
    ''' </summary>
    Private Sub AddToInavSearchCpc(ipcLst() As Int64, eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcCk As Boolean, smrtChk As Boolean) Handles _cpcCreator.AddToSearch
        RaiseEvent AddToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcCk, smrtChk)
    End Sub

End Class
