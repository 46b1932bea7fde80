' Holds a patent document key of three strings and orders keys by them. Compare ranks by cc, then
' docno, then kd, and moves to the next field only on a tie. CompareTo applies the same ranking to
' the current instance against another.
Option Strict Off
Option Explicit On

Public Class BasicPatentDocument
    Implements IComparer(Of BasicPatentDocument)

    Protected m_sCc As String
    Protected m_sDocNo As String
    Protected m_sKd As String

#Region "constructors"
    Public Sub New()
    End Sub

    Public Sub New(ByVal oCopy As BasicPatentDocument)
        cc = oCopy.cc
        docno = oCopy.docno
        kd = oCopy.kd
    End Sub

    Public Sub New(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String)
        cc = sCc
        docno = sDocno
        kd = sKd
    End Sub
#End Region

#Region "properties"
    Public Property cc() As String
        Get
            Return m_sCc
        End Get

        Set(ByVal Value As String)
            m_sCc = Value
        End Set
    End Property

    Public Property docno() As String
        Get
            Return m_sDocNo
        End Get

        Set(ByVal Value As String)
            m_sDocNo = Value
        End Set
    End Property

    Public Property kd() As String
        Get
            Return m_sKd
        End Get

        Set(ByVal Value As String)
            m_sKd = Value
        End Set
    End Property
#End Region

#Region "IComparer<Document> Members"
    ''' <summary>
    ''' Uses only x and y and ignores Me, so any instance can serve as the comparer. Each step calls
    ''' String.CompareTo, so a cc of "DE" against "EP" settles the order whatever docno holds. A
    ''' Nothing field in x raises NullReferenceException.
    ''' </summary>
    Public Function Compare(ByVal x As QualeVo.BasicPatentDocument, ByVal y As QualeVo.BasicPatentDocument) As Integer Implements System.Collections.Generic.IComparer(Of QualeVo.BasicPatentDocument).Compare
        Dim iDiff As Integer

        iDiff = x.cc.CompareTo(y.cc)
        If (iDiff = 0) Then
            iDiff = x.docno.CompareTo(y.docno)
            If (iDiff = 0) Then
                iDiff = x.kd.CompareTo(y.kd)
            End If
        End If

        Return iDiff
    End Function

    ''' <summary>
    ''' Returns a negative value when this key sorts before x, and zero when all three fields match.
    ''' </summary>
    Public Function CompareTo(ByVal x As BasicPatentDocument) As Integer
        Return Compare(Me, x)
    End Function
#End Region

End Class
