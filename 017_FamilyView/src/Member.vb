''' -------------------------------------------------------------------
''' <summary>
''' Class represent the member
''' </summary>
''' <remarks></remarks>
''' -------------------------------------------------------------------
Public Class Member
    Private mMemId As Int64
    ''' <summary>
    ''' Kept apart from mDocs, and nothing here keeps the ids and documents matched.
    ''' </summary>
    Private mDocIds As List(Of Int64)
    Private mDocs As List(Of Document)

    Public ReadOnly Property MemId As Int64
        Get
            Return mMemId
        End Get
    End Property

    Public Property Documents As List(Of Document)
        Get
            Return mDocs
        End Get
        Set(ByVal value As List(Of Document))
            mDocs = value
        End Set
    End Property

    Public Property DocIds As List(Of Int64)
        Get
            Return mDocIds
        End Get
        Set(ByVal value As List(Of Int64))
            mDocIds = value
        End Set
    End Property

    ''' <summary>
    ''' Both lists start empty, so Documents is not Nothing until a caller assigns one. MemId cannot
    ''' change after construction.
    ''' </summary>
    Public Sub New(ByVal memId As Int64)
        mDocs = New List(Of Document)
        mDocIds = New List(Of Long)
        mMemId = memId
    End Sub
End Class
