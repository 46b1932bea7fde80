''' <summary>
''' Holds application-wide shared state in one GlobalDeclarations instance reached through
''' GlobMain.Glob. The server connection, server options and main form are created on first access
''' and cached. As a result, the first read of ServerOptions on a non-portable licence also creates
''' Server. Legal-status icons are built once per status and handed out as copies.
''' </summary>
Module GlobMain
    Public Glob As New GlobalDeclarations
End Module

Public Class GlobalDeclarations
    Public User As New IxsaLix.Types.User(-99, "<NotSet>")
    Public IPC As New IPCSelect.Itf
    Public DocLinkBrowser As DocumentLinkBrowser.FormDocumentLinkBrowser = Nothing
    Private meServerOptions As SipServerComm.ServerUserOptions = Nothing
    Private meOptions As INavOptions.ExtendedInterface = Nothing
    Private meFormView As FormPatentView = Nothing

    Private mLsImgLst As New Dictionary(Of SipServerComm.LSType, Image)
    Private mLsPicLock As Object = New Object()
    Private meServer As SipServerComm.SimpleInterface = Nothing

    ''' <summary>
    ''' Icons are cached per status under mLsPicLock, and unknown statuses reuse the not-specified
    ''' icon. A clone is returned so a caller can dispose or alter its image without touching the
    ''' cached one.
    ''' </summary>
    Public Function GetLSImage(ByVal ls As SipServerComm.LSType) As Image
        SyncLock mLsPicLock
            If Not mLsImgLst.ContainsKey(ls) Then
                Select Case ls
                    Case SipServerComm.LSType.NotSpecified
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_NotSpec_20))
                    Case SipServerComm.LSType.Granted
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_Granted_20))
                    Case SipServerComm.LSType.Published
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_Published_20))
                    Case SipServerComm.LSType.Utility
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_Utility_20))
                    Case SipServerComm.LSType.Dead
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_Dead_20))
                    Case Else
                        mLsImgLst.Add(ls, CreateBmp(My.Resources.RS_NotSpec_20))
                End Select
            End If
            Return CType(mLsImgLst.Item(ls).Clone, Image)
        End SyncLock


    End Function

    ''' <summary>
    ''' Draws the image onto a same-sized bitmap cleared to white, so transparent areas come out
    ''' white.
    ''' </summary>
    Public Function CreateBmp(ByVal img As Image) As Image
        Dim imgNew As New Bitmap(img.Width, img.Height)
        Dim g As Graphics = Graphics.FromImage(imgNew)

        g.Clear(Color.White)
        g.DrawImage(img, 0, 0)
        g.Dispose()

        Return imgNew

    End Function

    ''' <summary>
    ''' A portable licence uses the shared UserOptions, and any other licence loads options for the
    ''' current user id from Server. Either way, the first result is kept until the setter replaces
    ''' it.
    ''' </summary>
    Public Property ServerOptions() As SipServerComm.ServerUserOptions
        Get
            If LicenceInfo.LicenceInfo.IsPortable Then
                If meServerOptions Is Nothing Then
                    meServerOptions = SipServerComm.ServerUserOptions.UserOptions
                End If
            Else
                If meServerOptions Is Nothing Then meServerOptions = New SipServerComm.ServerUserOptions(Glob.User.Id, Glob.Server)
            End If
            Return meServerOptions
        End Get
        Set(ByVal value As SipServerComm.ServerUserOptions)
            meServerOptions = value
        End Set
    End Property

    Public ReadOnly Property FormView() As FormPatentView
        Get
            If meFormView Is Nothing Then meFormView = New FormPatentView
            Return meFormView
        End Get
    End Property

    ''' <summary>
    ''' Because this is the default property, Glob(id) returns the localized string for id.
    ''' </summary>
    Default Public ReadOnly Property LngText(ByVal id As Long) As String
        Get
            Return LngSelect.LocalisationDb.GetLng(id)
        End Get
    End Property

    Public Property Server() As SipServerComm.SimpleInterface
        Get
            If meServer Is Nothing Then meServer = New SipServerComm.SimpleInterface
            Return meServer
        End Get
        Set(ByVal value As SipServerComm.SimpleInterface)
            meServer = value
        End Set
    End Property

End Class
