' Holds an integer, a string and an object side by side, so a caller can carry any of the three
' kinds of value through one reference.
Imports System
Namespace common
Friend Class VariantObject

    ''' <summary>
    ''' Each field starts at its type default, 0 or Nothing.
    ''' </summary>
    Private m_integer As Integer
    Private m_string As String
    Private m_object As Object

    Public Property integerVal() As Integer
        Get
            Return m_integer
        End Get
        Set(ByVal value As Integer)
            m_integer = value
        End Set
    End Property

    Public Property StringVal() As String
        Get
            Return m_string
        End Get
        Set(ByVal value As String)
            m_string = value
        End Set
    End Property

    Public Property ObjectVal() As Object
        Get
            Return m_object
        End Get
        Set(ByVal value As Object)
            m_object = value
        End Set
    End Property

End Class
End Namespace
