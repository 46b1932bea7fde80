' Looks up UI texts by numeric id through a late-bound language object held in the shared
' gObjLngSel. On first use the object is made from the COM class LngSelect.Itf or, if that fails,
' from LngSelect.dll in the assembly's folder, and gsLastLg records the language it was loaded
' for. getTxt falls back to the id as text when no object exists or when a lookup fails twice.
Imports System.IO

Namespace Common
Public Class Language

  Private Shared gObjLngSel As Object
  Private Shared gsLastLg As String = "en"

  Private meInavLanguage As String = ""
  Public ReadOnly Property InavLanguage() As String
    Get
      ' An empty result is not cached, so the options are asked again on the next read.
      If meInavLanguage.Length = 0 Then
        meInavLanguage = DataBase.Common.INavOptions.getLanguage()
      End If
      Return meInavLanguage
    End Get
  End Property

  '''<summary>Nur noch zu Debug-Zwecken / für den LngSelect.Itf</summary>
  Public Shared Sub setLanguage(ByVal obj As Object)
    initLg(DataBase.Common.INavOptions.getLanguage(), False)
    LanguageObject.SetLanguage(obj)
  End Sub

  Public Shared Function getTxt(ByVal lId As Integer) As String
    Static bInRetry As Boolean = False
    ' For example, id 1234 then gives "1234".
    If LanguageObject Is Nothing Then Return lId.ToString()
    Try
      getTxt = LanguageObject.GetTxt(lId)
    Catch e As Exception
      ' After a failed lookup, the language object is dropped, fetched again once and the lookup
      ' retried. bInRetry stops the retry from recursing, so a second failure returns the id as
      ' text.
      If bInRetry = False Then
        bInRetry = True
        initLg(gsLastLg, True)
        getTxt = Language.getTxt(lId)
        bInRetry = False
      Else
        getTxt = lId.ToString()
      End If
    End Try
  End Function


  Public Shared Sub initLg(ByVal sLg As String, ByVal bForce As Boolean, Optional ByVal sConst As String = "")
    ' With bForce the cache is cleared, so reading LanguageObject loads a new object. Without
    ' bForce and with an object already cached, nothing changes and sLg is ignored. Otherwise
    ' gsLastLg ends as sLg, replacing the options language the getter stored.
    If bForce Then
      gObjLngSel = Nothing
    End If
    If gObjLngSel Is Nothing Then
      gObjLngSel = LanguageObject
      gsLastLg = sLg
    End If
  End Sub

  Public Shared ReadOnly Property LanguageObject() As Object
    Get
      Try
        If gObjLngSel Is Nothing Then
          gObjLngSel = GetLanguageObject()
          gsLastLg = DataBase.Common.INavOptions.getLanguage()
        End If
        LanguageObject = gObjLngSel
      Catch e As Exception
        LanguageObject = Nothing
      End Try
    End Get
  End Property
  Private Shared Function GetLanguageObject() As Object
    Dim objLng As Object = Nothing
    Dim lId As Integer = 0
    ' objLng is local, so each call creates a new object; the loaded object is kept in gObjLngSel.
    If objLng IsNot Nothing Then
      Return objLng
    End If
    ' With lId at 2, a failed COM creation falls through to loading the assembly from file.
    lId = 2
    Try
      objLng = CreateObject("LngSelect.Itf")
    Catch e As Exception
      objLng = Nothing
    End Try
    If objLng Is Nothing Then
      If lId = 1 Then
        objLng = CreateObject("LngSelect.Itf")
      ElseIf lId = 2 Then
        objLng = AssembleyFromFile()
      End If
    End If
    Return objLng
  End Function

  Private Shared Function AssembleyFromFile() As Object
    Dim objRv As Object = Nothing
    Try
      Dim fi As IO.FileInfo =
        New FileInfo(System.Reflection.Assembly.GetCallingAssembly().CodeBase.Replace("file:///", ""))
      Dim assR As Reflection.Assembly = Reflection.Assembly.LoadFile(fi.Directory.FullName & "\LngSelect.dll")
      objRv = assR.CreateInstance("LngSelect.Itf", True)
    Catch e As Exception
      objRv = Nothing
    End Try
    Return objRv
  End Function

End Class
End Namespace
