' Holds one spelling of a word with a running count and score, plus a settable Lng. Count and
' score only grow through AddCount and are never reset. WordVersionSorter orders versions by count
' alone, highest first, so equal counts compare as 0 and their order after List.Sort is not fixed.
Imports System.Collections.Generic
Imports System.Linq

Public Class WordVersion

    Public Sub New(ByVal version As String)
        m_wordVersion = version
    End Sub

    Protected m_wordVersion As String
    Public ReadOnly Property Version() As String
        Get
            Return m_wordVersion
        End Get
    End Property

    Protected m_count As Integer
    Public ReadOnly Property Count() As Integer
        Get
            Return m_count
        End Get
    End Property

    Protected m_score As Integer
    Public ReadOnly Property Score() As Integer
        Get
            Return m_score
        End Get
    End Property

    Protected m_lng As String

    Public Property Lng() As String
        Get
            Return m_lng
        End Get
        Set(ByVal value As String)
            m_lng = value
        End Set
    End Property

    ''' <summary>
    ''' Adds to the running totals; negative arguments would lower them.
    ''' </summary>
    Public Sub AddCount(ByVal count As Integer, ByVal score As Integer)
        m_count += count
        m_score += score
    End Sub
End Class

Public Class WordVersionSorter
    Implements IComparer(Of WordVersion)

    ''' <summary>
    ''' Compares by Count only, with higher counts first; Score and Version play no part.
    ''' </summary>
    Public Function Compare(ByVal x As WordVersion, ByVal y As WordVersion) As Integer Implements System.Collections.Generic.IComparer(Of WordVersion).Compare
        If x.Count > y.Count Then
            Return -1
        ElseIf x.Count < y.Count Then
            Return 1
        Else
            Return 0
        End If
    End Function
End Class
