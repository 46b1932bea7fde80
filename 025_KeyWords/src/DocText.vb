' Holds a piece of text together with the kind of source it belongs to, such as a table, column,
' record or document.
Option Explicit On

Public Enum DocTextType
  Table
  Column
  PlainText
  Document
  Record
End Enum

Public Class DocText
  Protected m_text As String
  Protected m_textType As DocTextType

  Public ReadOnly Property Type As DocTextType
    Get
      Return m_textType
    End Get
  End Property

  Public ReadOnly Property Text As String
    Get
      Return m_text
    End Get
  End Property

End Class
