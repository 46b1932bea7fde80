''' <summary>
''' Holds one GlobalDeclarations instance, created on the first read of Glob and shared afterwards.
''' It carries the chart-type enumeration, a segment list and an owner window.
''' </summary>
Module GlobModule

  Public ReadOnly Property Glob() As GlobalDeclarations
    Get
      If _glob Is Nothing Then
        _glob = New GlobalDeclarations
      End If
      Return _glob
    End Get
  End Property

  Private _glob As GlobalDeclarations

End Module

Public Class GlobalDeclarations

#Region "Enumerations"

  Public Enum ChartType
    SavedChart = 0
    MemPerCcPerYear = 1
    MemPerSeg = 2
    MemPerSegPie = 3
    MemPerSegPerYear = 4
    MemPerYear = 5
    AppPerYear = 6
    EvalPie = 7
    EvalPerYear = 8
    RsPie = 9
    CountryPie = 10
    ClassifPerYear = 11
    Classif = 12
  End Enum

#End Region

#Region "Public properties"

  Public SimpleSegmIdLst As List(Of IxsaLix.Types.Analyse.SegmentEntryWithRs)
  Public Own As IWin32Window

#End Region

End Class
