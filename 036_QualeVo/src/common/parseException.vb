Namespace common

  ''' <summary>
  ''' An exception that carries the character position and length of a parse error along with its
  ''' message.
  ''' </summary>
  Public Class ParseException : Inherits Exception
    Private m_lErrPos As Long
    ''' <summary>
    ''' This field is declared without a type, so it is Object, and Length converts it back with
    ''' CLng.
    ''' </summary>
    Private m_lErrLen

    Public Sub New(lPos As Long, lLen As Long, sMessage As String)
      MyBase.New(sMessage)
      m_lErrPos = lPos
      m_lErrLen = lLen
    End Sub

    Public ReadOnly Property Position() As Long
      Get
        Return m_lErrPos
      End Get
    End Property
    Public ReadOnly Property Length() As Long
      Get
        Return CLng(m_lErrLen)
      End Get
    End Property
  End Class
End Namespace
