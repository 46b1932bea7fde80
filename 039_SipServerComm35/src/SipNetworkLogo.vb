' Keeps a local copy of the network logo for the user's tree as logo.png in the application's
' startup folder. Init deletes any old file and then asks the server for the logo. The answer
' carries the image as Base64 text, which is decoded into a bitmap and saved as PNG. ImgToTxt and
' SetLogoXml form the matching path for sending a logo, using action 2 instead of the read
' request's action 1.
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows
Imports IxsaLix.Data.XML
Imports IxsaLix.Types

Public Class SipNetworkLogo
    ''' <summary>
    ''' Single shared instance for callers.
    ''' </summary>
    Public Shared Logo As New SipNetworkLogo

    ''' <summary>
    ''' The old file is removed first, so if the download fails or returns no logo, no logo.png
    ''' remains.
    ''' </summary>
    Public Sub Init(ByVal usr As IxsaLix.Types.User)
        If File.Exists(Application.StartupPath & "\logo.png") Then
            File.Delete(Application.StartupPath & "\logo.png")
        End If
        GetNewLogo(usr)
    End Sub

    Private Sub GetNewLogo(ByVal usr As IxsaLix.Types.User)
        Dim bm As Image = Nothing
        Dim smpItf As New SimpleInterface
        Dim resStr As String = ""
        Dim reqStr As String = GetLogoXml(usr)

        ' Exceptions inside this block are swallowed, so a failed download ends silently; Finally
        ' disposes the bitmap whether or not it was saved.
        Try
            If smpItf.ExecuteProcess(ServerObject.Type.NetworkLogo, reqStr, resStr) Then
                bm = GetPicFromRes(resStr)
                If bm IsNot Nothing Then
                    bm.Save(Application.StartupPath & "\logo.png")
                End If
            End If
        Catch ex As Exception

        Finally
            If bm IsNot Nothing Then bm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Only the last "logo" row is kept. With no rows, logoTxt stays empty and TxtToImg returns
    ''' Nothing.
    ''' </summary>
    Private Function GetPicFromRes(ByVal resStr As String) As Image
        Dim xMan As New IxsaLix.Data.XML.Manager(resStr)
        Dim logoTxt As String = ""

        If xMan.IsValid AndAlso xMan.SetTable("logo") Then
            While Not xMan.EOF
                logoTxt = xMan.get_ValStr("logo")
                xMan.MoveNext()
            End While
        End If

        Return TxtToImg(logoTxt)
    End Function

    Private Function GetLogoXml(ByVal usr As IxsaLix.Types.User) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("action")
        xmlMan.AddField("treeid")

        xmlMan.AddNew()
        xmlMan.set_ValNum("action", 1)
        xmlMan.set_ValNum("treeid", usr.TreeId)

        Return xmlMan.Source
    End Function

    Private Function SetLogoXml(ByVal usr As IxsaLix.Types.User, ByVal logoStr As String) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("action")
        xmlMan.AddField("treeid")
        xmlMan.AddField("logo")

        xmlMan.AddNew()
        xmlMan.set_ValNum("action", 2)
        xmlMan.set_ValNum("treeid", usr.TreeId)
        xmlMan.set_ValStr("logo", logoStr)

        Return xmlMan.Source
    End Function

    ''' <summary>
    ''' Inverse of TxtToImg: encodes the image as PNG bytes and returns them as Base64 text.
    ''' </summary>
    Private Function ImgToTxt(ByVal img As Image) As String
        Dim txt As String
        Using stream As New System.IO.MemoryStream()
            img.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
            Dim buffer() As Byte = stream.ToArray()
            txt = Convert.ToBase64String(buffer)
        End Using
        Return txt
    End Function

    Private Function TxtToImg(ByVal txt As String) As Image
        If String.IsNullOrEmpty(txt) Then Return Nothing
        Dim img As Image
        Try
            Dim buffer() As Byte = Convert.FromBase64String(txt)
            Using stream As New System.IO.MemoryStream()
                stream.Write(buffer, 0, buffer.Count)
                stream.Position = 0
                ' The image is copied into a new Bitmap because an image from Image.FromStream
                ' needs its stream to stay open, and both the stream and src are disposed here.
                Using src As Image = Image.FromStream(stream)
                    img = New Bitmap(src)
                End Using
            End Using
        Catch ex As Exception
            img = Nothing
        End Try
        Return img
    End Function

End Class
