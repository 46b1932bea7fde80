' Defines an abstract cache for downloaded documents and their pages, keyed by the cc, docno and
' kd strings, and a factory that picks a concrete cache by the root string. Subclasses must supply
' lookup, storing, counting and deletion of documents and pages. The base class supplies defaults:
' never outdated, no update needed, compression reported as done, and the cache always reported as
' CO_YES. Changing MaxSize calls CacheOkay with force set, so a subclass can recheck its limits
' there.
Imports QualeVo.QualeVo

Namespace common
    Friend MustInherit Class ImgDwnldCache

        ''' <summary>
        ''' The values are distinct powers of two: 1, 2 and 4.
        ''' </summary>
        Public Enum eCacheOkay
            CO_YES = 1
            CO_FULL = 2
            CO_BAD = 4
        End Enum

        ''' <summary>
        ''' In the shown code only setUse writes this field, setting it to the current time.
        ''' </summary>
        Protected m_dLastUsed As DateTime
        Protected m_bReadAllowed As Boolean

        Protected m_MaxSize As Integer


        'Function updateNecessary () As Boolean
        '   The cache needs to be updated to assure it has the latest data for the documents that are to be fetched
        '
        Public Overridable Function isOutdated() As Boolean
            Return False
        End Function
        Public Overridable Function updateNecessary() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Nutzung der Komponente aktualisieren
        ''' </summary>
        Protected Sub setUse()
            m_dLastUsed = Now
        End Sub

        Public Overridable Property MaxSize() As Integer
            Set(ByVal Value As Integer)
                ' Assigning the current value returns early, so CacheOkay is not forced again.
                If (m_MaxSize = Value) Then Exit Property
                m_MaxSize = Value
                CacheOkay(True)
            End Set
            Get
                Return m_MaxSize
            End Get
        End Property

        Public Overridable Function deleteDocs(ByVal oDocs As ICollection) As Integer
            Dim oDoc As BasicPatentDocument
            ' Each element must be a BasicPatentDocument, or the loop's conversion fails; the
            ' result of deleteDoc is ignored.
            For Each oDoc In oDocs
                deleteDoc(oDoc.cc, oDoc.docno, oDoc.kd)
            Next
        End Function


        Public Overridable Function compressIfNecessary() As Boolean
            Return True
        End Function
        Public Overridable Function GetPageTyp(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgno As Integer) As Integer
            Return 0
        End Function

        Public MustOverride Sub Close()

        Public MustOverride Function getConnectionId() As String

        Public MustOverride Function GetDocStatus(ByRef cc As String, ByRef docno As String, ByRef kd As String, Optional ByRef iPgCnt As Integer = 0) As Integer
        Public MustOverride Function GetPageStatus(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgno As Integer) As Integer

        Public MustOverride Function GetReadyPageCount(ByRef sisid As Integer) As Integer

        Public MustOverride Function deleteDoc(ByRef cc As String, ByRef docno As String, ByRef kd As String) As Boolean

        Public MustOverride Function GetContent() As String
        Public MustOverride Function HandlePage(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgno As Integer, ByRef typ As Integer, ByRef data As Byte(), ByRef lRot As Integer, ByRef lZoom As Integer) As Boolean


        Public MustOverride Function HandleDoc( _
            ByRef cc As String, _
            ByRef docno As String, _
            ByRef kd As String, _
            ByRef pgCnt As Integer, _
            ByRef bibs As Integer, _
            ByRef dscs As Integer, _
            ByRef clms As Integer, _
            ByRef figs As Integer, _
            ByRef reps As Integer _
        ) As Boolean
        Public Overridable Function CacheOkay(Optional ByVal bForce As Boolean = False) As eCacheOkay
            ' The default ignores bForce and always reports CO_YES.
            Return eCacheOkay.CO_YES
        End Function

    End Class

    Public Class ImgDwnldCacheFactory

        ''' <summary>
        ''' A root such as "FILEBASED_500_x" gives a file cache initialised with sFolder and "500",
        ''' the text between the first and second underscore. Any other root gives an access cache
        ''' set to root and folder. The result is typed Object, so callers must cast it.
        ''' </summary>
        Public Shared Function getCache(ByVal sRoot As String, ByVal sFolder As String) As Object
            If (sRoot.StartsWith("FILEBASED_")) Then
                Dim ret As ImgDwnldFileCache = New ImgDwnldFileCache
                ret.init(sFolder, sRoot.Split("_"c)(1))
                Return ret
            Else
                Dim ret As ImgDwnldAccessCache = New ImgDwnldAccessCache
                ret.SetFolders(sRoot, sFolder)
                Return ret
            End If
        End Function
    End Class
End Namespace
