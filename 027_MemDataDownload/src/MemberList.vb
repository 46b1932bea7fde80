''' <summary>
''' Holds each member's parameters keyed by flag. AddDownloadPar attaches extra request text to one
''' or more flags. MemberList maps member ids to Member objects and offers batch add, remove and
''' status queries over id arrays.
''' </summary>
Public Class DownloadParameterList
  Inherits Dictionary(Of DownloadParameterType, DownloadParameter)
End Class


Public Class DownloadParameter
    Public Type As DownloadParameterType = DownloadParameterType.None
    Public Status As DownloadParameterStatus = DownloadParameterStatus.None
    Public Value As DownloadValue = Nothing

  Public Sub New(ByVal inType As DownloadParameterType)
    Type = inType
    Status = DownloadParameterStatus.None
  End Sub


End Class


Public Class AddDownloadPar
  ''' <summary>
  ''' Type may combine several flags, and XMLCreator applies Par to every table whose flag shares a
  ''' bit with it.
  ''' </summary>
  Public Type As DownloadParameterType = DownloadParameterType.None
    Public Par As String = ""
  Public Sub New()
  End Sub

  Public Sub New(ByVal inType As DownloadParameterType, ByVal inPar As String)
    Type = inType
    Par = inPar
  End Sub
End Class


Public Class MemberList
    Inherits Dictionary(Of Integer, Member)

  Public Overloads Sub Add(ByVal mem() As Integer, ByVal opt As DownloadParameterType, ByVal inAddPar() As AddDownloadPar)
    For Each m As Integer In mem
      ' An existing member keeps the additional parameters it was created with, and inAddPar is
      ' used only on first creation.
      If ContainsKey(m) = False Then MyBase.Add(m, New Member(m, inAddPar))
      Item(m).SetStatus(opt, DownloadParameterStatus.ToLoad, True)
    Next
  End Sub

  Public Overloads Sub Remove(ByVal mem() As Integer)
    For Each m As Integer In mem
      If ContainsKey(m) Then MyBase.Remove(m)
    Next
  End Sub

  Public Function SomeThingToLoad() As Boolean
    For Each m As Member In Values
      If m.SomeThingToLoad Then Return True
    Next
    Return False
  End Function

  Public Function MemberHasDownloadOption(ByVal m As Integer, ByVal opt As DownloadParameterType) As Boolean
    Return (ContainsKey(m) AndAlso Me.Item(m).HasDownloadOption(opt))
  End Function

  ''' <summary>
  ''' Ids missing from the list are skipped. For example, with {5, 7} where 7 is absent and 5 is
  ''' Ready, the result is True, but if no id is present the result is False.
  ''' </summary>
  Public Function MemberParameterHasStatus(ByVal mem() As Integer, ByVal opt As DownloadParameterType, ByVal stat As DownloadParameterStatus) As Boolean
    Dim ret As Boolean = False
    For Each m As Integer In mem
      If ContainsKey(m) Then
        If Me.Item(m).ParameterHasStatus(opt, stat) Then
          ret = True
        Else
          ret = False
          Exit For
        End If
      End If
    Next
    Return ret
  End Function

  Public Function GetMemberList(ByVal mem() As Integer, ByVal cancelList As Dictionary(Of Integer, Integer)) As MemberList
    Dim ret As New MemberList
    ' The returned list holds the same Member instances, not copies.
    SyncLock Me
      Dim m As Integer
      For Each m In mem
        If ContainsKey(m) And cancelList.ContainsKey(m) = False Then ret.Add(m, Item(m))
      Next
    End SyncLock
    Return ret
  End Function
End Class
