''' <summary>
''' Keeps one DownloadParameter per single flag bit for one member id, along with that member's
''' additional request parameters. SetStatus and ParameterHasStatus take a combined flag value and
''' walk its bits one by one. GetOptions and SomeThingToLoad read back which parameters are still
''' ToLoad.
''' </summary>
Public Class Member
    Public Id As Integer = 0
    Public Parameters As New DownloadParameterList
    Public AddDownloadParList As New List(Of AddDownloadPar)

  Public Sub New()
    Init()
  End Sub

  Public Sub New(ByVal inId As Integer)
    SubNew(inId, {})
  End Sub

  Public Sub New(ByVal inId As Integer, ByVal inAddPar() As AddDownloadPar)
    SubNew(inId, inAddPar)
  End Sub

  Public Sub New(ByVal inId As Integer, ByVal inAddPar As AddDownloadPar)
    SubNew(inId, {inAddPar})
  End Sub

  Private Sub SubNew(ByVal inId As Integer, ByVal inAddPar() As AddDownloadPar)
    Id = inId
    For Each p As AddDownloadPar In inAddPar
      AddDownloadParList.Add(p)
    Next
    Init()
  End Sub

  ''' <summary>
  ''' Creates entries for the bits 1, 2, 4 up to 16384, which makes fifteen entries. MaxValue itself
  ''' is left out.
  ''' </summary>
  Private Sub Init()
    'init all possible dwnld values to None
    Dim base As Integer = 1
    Do While base < DownloadParameterType.MaxValue
      Parameters.Add(base, New DownloadParameter(base))
      base *= 2
    Loop
  End Sub

  Public Sub SetStatus(ByVal opt As DownloadParameterType, ByVal stat As DownloadParameterStatus, ByVal onlyIfNone As Boolean)
    Dim base As Integer = 1
    Do While base < DownloadParameterType.MaxValue
      If (opt And base) = base Then
        'something to set
        If onlyIfNone And (base <> DownloadParameterType.Comment And base <> DownloadParameterType.Family) Then
          If Parameters(base).Status = DownloadParameterStatus.None Then Parameters(base).Status = stat
        Else
          Parameters(base).Status = stat
        End If
      End If
      base *= 2
    Loop
  End Sub

  Public Function ParameterHasStatus(ByVal opt As DownloadParameterType, ByVal stat As DownloadParameterStatus) As Boolean
    Dim base As Integer = 1
    Dim ret As Boolean = False
    Do While base < DownloadParameterType.MaxValue
      ' Returns True only when every bit in opt has stat. An opt of None returns False.
      If (opt And base) = base Then
        If Parameters(base).Status = stat Then
          ret = True
        Else
          ret = False
          Exit Do
        End If
      End If
      base *= 2
    Loop
    Return ret
  End Function

  Public Function HasDownloadOption(ByVal opt As DownloadParameterType) As Boolean
    ' Keys are single flags only, so a composite such as FullText (30) returns False.
    Return Parameters.ContainsKey(opt)
  End Function

  Public Function IsToLoad(ByVal opt As DownloadParameterType) As Boolean
    ' A composite or None opt has no key, so Item throws KeyNotFoundException.
    Return Parameters.Item(opt).Status = DownloadParameterStatus.ToLoad
  End Function

  Public Function GetOptions() As DownloadParameterType
    Dim ret As DownloadParameterType = DownloadParameterType.None
    For Each p As DownloadParameter In Parameters.Values
      If p.Status = DownloadParameterStatus.ToLoad Then
        ' The bits are distinct, so adding them equals OR-ing them. For example, Title plus Claims
        ' gives 2 + 8 = 10.
        ret += p.Type
      End If
    Next
    Return ret
  End Function

  Public Function SomeThingToLoad() As Boolean
    For Each p As DownloadParameter In Parameters.Values
      If p.Status = DownloadParameterStatus.ToLoad Then Return True
    Next
    Return False
  End Function

End Class
