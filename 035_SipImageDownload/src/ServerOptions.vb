Option Explicit On
Option Strict On

Public Class ServerOptions
    ''' <summary>
    ''' Guards the lazy load so that concurrent property reads fetch the options only once.
    ''' </summary>
    Private Shared sh_OptLock As New Object
    ''' <summary>
    ''' True once the options have been loaded or set directly; Reset clears it so the next property
    ''' read loads them again.
    ''' </summary>
    Private Shared sh_OptDownloladDone As Boolean = False
    Private Shared sh_UseNewImageServer As Boolean = False
    Private Shared sh_PatDownloadURL As String = ""
    Private Shared sh_UserId As Long = 0
    ''' <summary>
    ''' When False, Reset and SetUserId leave the cached options in place.
    ''' </summary>
    Private Shared sh_AllowReset As Boolean = True

    Public Shared Sub SetUserId(ByVal inUserId As Long)
        ' Only a different id triggers a reload; passing the current id again keeps the cache.
        If Not inUserId = sh_UserId Then
            sh_UserId = inUserId
            Reset()
        End If
    End Sub

    Public Shared Sub Reset()
        If AllowReset Then
            sh_OptDownloladDone = False
        End If
    End Sub

    Public Shared Sub SetImageServerAddress(ByVal adr As String)
        ' Marks the options as loaded, so Download is skipped and this address stays in use until
        ' a Reset.
        sh_OptDownloladDone = True
        sh_UseNewImageServer = True
        sh_PatDownloadURL = adr
    End Sub

    Public Shared ReadOnly Property UseNewImageServer() As Boolean
        Get
            ' Each read goes through DownloadOptions, so the first read after a Reset waits for
            ' the server request.
            DownloadOptions()
            Return sh_UseNewImageServer
        End Get
    End Property

    Public Shared ReadOnly Property PatDownloadURL() As String
        Get
            DownloadOptions()
            Return sh_PatDownloadURL
        End Get
    End Property

    Public Shared Property AllowReset() As Boolean
        Get
            Return sh_AllowReset
        End Get
        Set(ByVal v As Boolean)
            sh_AllowReset = v
        End Set
    End Property

    Private Shared Sub DownloadOptions()
        SyncLock sh_OptLock
            ' The flag is set even when Download caught an exception, so a failed load is not
            ' retried until a Reset. The previous values stay in effect, which on the first load
            ' are False and an empty URL.
            If Not sh_OptDownloladDone Then
                Download()
                sh_OptDownloladDone = True
            End If
        End SyncLock
    End Sub

    Private Shared Sub Download()
        Debug.Assert(Not sh_OptDownloladDone)
        Debug.Assert(sh_OptLock IsNot Nothing)
        Try
            SipServerComm.SimpleInterface.SetProxy()

            Dim v_NetOpt As New SipServerComm.ServerNetworkOptions(sh_UserId)
            Dim v_UserOpt As SipServerComm.ServerUserOptions = SipServerComm.ServerUserOptions.UserOptions
            Dim v_Loaded As Boolean = False
            ' Network options take precedence over user options, and the URL is read from the same
            ' source that enabled the new server.
            If v_NetOpt.ValBool("UseNewImageServer") Then
                IxsaLix.Diagnostics.Log.Write("ImageServer: Use network settings = TRUE")
                sh_UseNewImageServer = True
                sh_PatDownloadURL = v_NetOpt.ValStr("PatDownloadURL")
                v_Loaded = True
            ElseIf v_UserOpt.ValBool("UseNewImageServer") Then
                IxsaLix.Diagnostics.Log.Write("ImageServer: Use user settings = TRUE")
                sh_UseNewImageServer = True
                sh_PatDownloadURL = v_UserOpt.ValStr("PatDownloadURL")
                v_Loaded = True
            End If
            If v_Loaded Then
                IxsaLix.Diagnostics.Log.Write("ImageServer: PatDownloadURL = " & sh_PatDownloadURL)
            Else
                ' When neither source enables the new server, both values are cleared, so settings
                ' from an earlier load do not survive a reload.
                sh_UseNewImageServer = False
                sh_PatDownloadURL = ""
                IxsaLix.Diagnostics.Log.Write("ImageServer: Use image server = FALSE")
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.Log.Write("ImageDownload::ServerOptions: " & ex.Message)
        End Try
    End Sub

End Class
