Imports SBPGP
Imports SBPGPConstants
Imports SBPGPKeys
Imports System.Security.Cryptography
''' <summary>
''' Each call makes a new settings object, and every Sve method saves at once. Values therefore
''' persist between runs.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class MySettings
    ''' <summary>
    ''' Resets the session and all keys but leaves the proxy settings.
    ''' </summary>
    Public Sub ClearSettings()
        ' All five values are set on one object and written by a single Save, so they are cleared
        ' together.
        Dim mstt As New My.MySettings
        mstt.snStr = ""
        mstt.pubKeyClient = ""
        mstt.pvtKeyClient = ""
        mstt.pubKeySvr = ""
        mstt.pubKeySvrTme = ""
        ' Without this Save the assignments would exist only on the local object and be lost when
        ' the method returns.
        mstt.Save()
    End Sub
    Public Function LoadSnStr() As String
        ' Reads through a new object, so it sees only values already written by a Save, not
        ' unsaved changes elsewhere.
        Dim mstt As New My.MySettings()
        Return mstt.snStr
    End Function
    ''' <summary>
    ''' Stores the argument as given, an empty string included, replacing the previous value.
    ''' </summary>
    Public Sub SveSnStr(snStr As String)
        Dim mstt As New My.MySettings()
        mstt.snStr = snStr
        mstt.Save()
    End Sub
    Public Function LoadPubKeySvr() As String
        Dim mstt As New My.MySettings()
        Return mstt.pubKeySvr
    End Function
    Public Sub SvePubKeySvr(pubKeySvr As String)
        Dim mstt As New My.MySettings()
        mstt.pubKeySvr = pubKeySvr
        mstt.Save()
    End Sub
    Public Function LoadPubKeySvrTme() As String
        Dim mstt As New My.MySettings()
        Return mstt.pubKeySvrTme
    End Function
    ''' <summary>
    ''' Saved apart from SvePubKeySvr, so a caller setting both makes two separate saves.
    ''' </summary>
    Public Sub SvePubKeySvrTme(pubKeySvrTme As String)
        Dim mstt As New My.MySettings()
        mstt.pubKeySvrTme = pubKeySvrTme
        mstt.Save()
    End Sub
    Public Function LoadPubKeyClient() As String
        Dim mstt As New My.MySettings()
        Return mstt.pubKeyClient
    End Function
    Public Sub SvePubKeyClient(pubKeyClient As String)
        Dim mstt As New My.MySettings()
        mstt.pubKeyClient = pubKeyClient
        mstt.Save()
    End Sub
    Public Function LoadPvtKeyClient() As String
        Dim mstt As New My.MySettings()
        Return mstt.pvtKeyClient
    End Function
    ''' <summary>
    ''' The earlier client private key is overwritten once this saves; no prior value is kept.
    ''' </summary>
    Public Sub SvePvtKeyClient(pvtKeyClient As String)
        Dim mstt As New My.MySettings()
        mstt.pvtKeyClient = pvtKeyClient
        mstt.Save()
    End Sub
End Class
