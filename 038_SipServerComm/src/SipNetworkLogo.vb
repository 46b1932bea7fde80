' Refreshes the logo.png file kept in the application's startup folder. Init deletes any existing
' file, then GetNewLogo sends an action 1 request for the user's tree. If the reply's logo table
' holds Base64 text that decodes to an image, that image is saved. SetLogoXml builds an action 2
' request that carries a logo string, and ImgToTxt produces such a string as Base64 PNG. A shared
' instance is exposed through Logo.
Imports System.IO

Imports IxsaLix.Types
Imports IxsaLix.File
Imports IxsaLix.Data.XML
Imports IxsaLix.Diagnostics

Public Class SipNetworkLogo

#Region "Public Properties"

    Public Shared Logo As New SipNetworkLogo

#End Region

#Region "Pubic Functions"

    Public Sub Init(usr As User)
        ' The old file is removed before fetching, so a failed fetch leaves no logo file rather
        ' than a stale one.
        If System.IO.File.Exists(Application.StartupPath & "\logo.png") Then
            System.IO.File.Delete(Application.StartupPath & "\logo.png")
        End If
        GetNewLogo(usr)
    End Sub

#End Region

#Region "Private Functions"

    Private Sub GetNewLogo(usr As User)
        Dim inRes As String = ""
        Dim reqXml As String = GetLogoXml(usr)
        Dim img As Image = Nothing

        Try
            If SimpleInterface.ExecuteProcess(ServerObject.Type.NetworkLogo, reqXml, inRes) Then
                img = GetPicFromRes(inRes)
                If img IsNot Nothing Then
                    img.Save(Application.StartupPath & "\logo.png")
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        Finally
            ' Disposing in Finally releases the decoded image on every path, including when Save
            ' throws.
            If img IsNot Nothing Then
                img.Dispose()
            End If
        End Try

    End Sub

    Private Function GetPicFromRes(resStr As String) As Image
        Dim resMng As New Manager(resStr)
        Dim logoTxt As String = ""

        If resMng.IsValid AndAlso resMng.SetTable("logo") Then
            ' If the table has several rows, the last row's logo text is the one decoded.
            While Not resMng.EOF
                logoTxt = resMng.ValStr("logo")
                resMng.MoveNext()
            End While
        End If
        ' An empty or missing logo yields Nothing, which GetNewLogo treats as nothing to save.
        Return TxtToImg(logoTxt)
    End Function

    Private Function GetLogoXml(usr As User) As String
        Dim reqMng As New Manager

        reqMng.AddTable("info")
        reqMng.AddField("action")
        reqMng.AddField("treeid")

        reqMng.AddNew()
        reqMng.ValNum("action") = 1
        reqMng.ValNum("treeid") = usr.TreeId

        Return reqMng.Source
    End Function

    Private Function SetLogoXml(usr As User, logoStr As String) As String
        Dim reqMng As New Manager

        reqMng.AddTable("info")
        reqMng.AddField("action")
        reqMng.AddField("treeid")
        reqMng.AddField("logo")

        reqMng.AddNew()
        reqMng.ValNum("action") = 2
        reqMng.ValNum("treeid") = usr.TreeId
        reqMng.ValStr("logo") = logoStr

        Return reqMng.Source
    End Function

    Private Function ImgToTxt(img As Image) As String
        Dim retValTxt As String = ""
        Using ms As New MemoryStream
            ' The image is always encoded as PNG, whatever its original format.
            img.Save(ms, Imaging.ImageFormat.Png)

            Dim byteImage As Byte() = ms.ToArray()
            retValTxt = Convert.ToBase64String(byteImage)
        End Using
        Return retValTxt
    End Function

    Private Function TxtToImg(txt As String) As Image

        If String.IsNullOrEmpty(txt) Then
            Return Nothing
        End If

        Try
            Dim byteImage1() As Byte = Convert.FromBase64String(txt)
            ' The stream stays open for the image's lifetime, as FromStream requires.
            Dim ms As New MemoryStream
            ms.Write(byteImage1, 0, byteImage1.Count())
            ms.Position = 0
            ' Invalid Base64 or image data throws inside the Try, is reported, and Nothing is
            ' returned.
            Return Image.FromStream(ms)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

        Return Nothing
    End Function

#End Region

End Class
