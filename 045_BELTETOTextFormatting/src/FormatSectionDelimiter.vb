''' <summary>
''' The start or the end of a format section.
''' </summary>
''' <remarks>Sorted by position; at the same position ends come before starts, and starts by
''' ascending priority, so the stronger section is started last.</remarks>
Public Class FormatSectionDelimiter
  Implements IComparable

  Protected m_isStart As Boolean
  Protected m_section As FormatSection
  Protected m_position As ULong

  Public Property isStart() As Boolean
    Get
      Return m_isStart
    End Get
    Set(ByVal value As Boolean)
      m_isStart = value
    End Set
  End Property

  Public Property Section() As FormatSection
    Get
      Return m_section
    End Get
    Set(ByVal value As FormatSection)
      m_section = value
    End Set
  End Property

  Public Property Position() As ULong
    Get
      Return m_position
    End Get
    Set(ByVal value As ULong)
      m_position = value
    End Set
  End Property

  Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
    Dim other As FormatSectionDelimiter = CType(obj, FormatSectionDelimiter)
    If m_position <> other.Position Then
      Return m_position.CompareTo(other.Position)
    End If
    If m_isStart <> other.isStart Then
      If m_isStart Then Return 1 Else Return -1
    End If
    If m_isStart Then
      Return m_section.Priority.CompareTo(other.Section.Priority)
    End If
    Return 0
  End Function
End Class
