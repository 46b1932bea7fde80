' Plain data types with public fields: an id-and-name pair, a user record built on it, and a
' search definition. The search definition is made of location and format enums, numbered fields
' held in a Hashtable keyed by position, and a search object carrying metadata, owner and
' permission values. Behaviour is limited to display strings, a license comparison, permission
' lookups and copying.
Namespace Types
    Public Class KeyNameType
        Sub New()

        End Sub
        Sub New(ByVal _Id As Long, ByVal _Name As String)
            Id = _Id
            Name = _Name
        End Sub
        Public Id As Long
        Public Name As String
    End Class
    Public Class User
        Inherits KeyNameType

        Public PreName As String
        Public SurName As String
        Public Company As String
        Public M_Info As String
        Public Email As String
        Public PW As String
        Public TreeId As Integer
        Public License As Integer
        Public FilterId As Integer
        Public DownloadValid As Date
        Public SearchValid As Date
        Public LSValid As Date
        Public DownloadActive As Boolean
        Public SearchActive As Boolean
        Public LSActive As Boolean
        Public FamObsActive As Boolean
        Public FamObsMailActive As Boolean
        Public PubKeyUserServer As String

        Public IsSuperAdmin As Boolean
        Public OnDemandTranslationActive As Boolean
        Public LightHouseTranslationActive As Boolean

        Sub New()

        End Sub
        Sub New(ByVal _Id As Long, ByVal _Name As String)
            MyBase.New(_Id, _Name)
        End Sub

        ''' <summary>
        ''' Formats as the name followed by the id in parentheses, for example "abc (7)".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name & " (" & Id.ToString & ")"
        End Function

        ''' <summary>
        ''' Clears the &amp;H400 flag, if set, before comparing, so that bit never counts toward the
        ''' level. For License &amp;H403 (1027) the remaining value is 3, so LicenseIsHigher(2) is
        ''' True and LicenseIsHigher(3) is False.
        ''' </summary>
        Public Function LicenseIsHigher(ByVal l As Integer) As Boolean
            Dim myL As Integer
            myL = License
            If (myL And &H400) = &H400 Then
                myL = (myL - &H400)
            End If
            LicenseIsHigher = (myL > l)
        End Function
    End Class
    Public Class Search
        Public Enum Location
            local = 1
            glob = 2
            server = 3
            file = 5
        End Enum
        Public Enum Format
            splitTabNormal = 1 'z.z. nicht unterstützt
            splitTabNewXML = 2
            wholeSearchXML = 3
        End Enum
        Public Enum SubSearchValueType
            id = 1
            xml = 2
            sObject = 3
            ''' <summary>
            ''' Alias of sObject, sharing the value 3.
            ''' </summary>
            sbSubSearch = sObject
        End Enum
        Public Class Field
            Public xmlCond As String
            Public isSubSearch As Boolean
            Public subSrchValType As SubSearchValueType
            Public subSearchId As Long
            Public subSearchObj As [Object]
            'ablage der angegebenen werte
            Public pos As Long
            Public op As String
            Public parId As Long
            ''' <summary>
            ''' Copies through Objects.Clone and casts the result back to Field.
            ''' </summary>
            Public Function Clone() As Field
                Return CType(Objects.Clone(Me), Field)
            End Function
        End Class
        Public Class FieldList
            Inherits Hashtable
            ''' <summary>
            ''' Keys are positions boxed as Long; the typed indexer casts the stored value back to
            ''' Field.
            ''' </summary>
            Public Default Property item(ByVal pos As Long) As Field
                Get
                    Return CType(MyBase.Item(pos), Field)
                End Get
                Set(ByVal value As Field)
                    MyBase.Item(pos) = value
                End Set
            End Property
            ''' <summary>
            ''' Copies the values out and sorts them by pos ascending, since Hashtable enumeration
            ''' order does not follow key order.
            ''' </summary>
            Public Function GetSortedList() As Field()
                Dim sortList As New List(Of Field)
                Dim obj As Object

                For Each obj In Values
                    sortList.Add(CType(obj, Field))
                Next
                Dim sortArr() As Field = sortList.ToArray
                Array.Sort(sortArr, New FieldComparer)
                Return sortArr
            End Function
            Private Class FieldComparer
                Implements IComparer(Of Field)
                Public Function Compare(ByVal x As Field, ByVal y As Field) As Integer Implements System.Collections.Generic.IComparer(Of Field).Compare
                    Return x.pos.CompareTo(y.pos)
                End Function
            End Class
        End Class
        Public Class [Object]
            Public id As Long
            Public key As Long
            Public name As String
            Public crTme As Date
            Public lModTme As Date
            Public lModUsrId As Long
            Public lModUsrName As String
            Public ownerId As Long
            Public srchXml As String
            Public appendResultId As Long
            Public saveResultId As Long
            Public saveResultName As String
            Public dateBehind As Boolean
            Public isNew As Boolean
            Public isVisible As Boolean
            Public includeWholeFam As Boolean
            Public citOptions As String = ""
            Public type As Location
            Public version As Format
            Public fields As New FieldList
            Public filePath As String = ""
            Public newId As Long = 0
            Public ParentSearch As [Object] = Nothing

            Private mePms As Long
            Private meOwnerName As String

#Region "Construktor"
            Public Sub New()

            End Sub
            Public Sub New(ByVal inId As Long)
                id = inId
            End Sub
#End Region
#Region " Zugriffs Rechte"

            ''' <summary>
            ''' The owner always gets 4; anyone else gets the stored permission value.
            ''' </summary>
            Public ReadOnly Property Pms(ByVal usrId As Long) As Long
                Get
                    If (ownerId = usrId) Then
                        Return 4
                    Else
                        Return mePms
                    End If
                End Get
            End Property
            Public Property Pms() As Long
                Get
                    Return mePms
                End Get
                Set(ByVal Value As Long)
                    mePms = Value
                End Set
            End Property
            Public ReadOnly Property StrPms() As String
                Get
                    ' Passes -9999 as the user id, so the stored permission is shown unless
                    ' ownerId equals -9999.
                    Return StrPms(-9999)
                End Get
            End Property
            Public ReadOnly Property StrPms(ByVal usrId As Long) As String
                Get
                    ' Maps 4, 2 and 1 to owner, write and read; any other value reads as none.
                    Select Case Pms(usrId)
                        Case Is = 4
                            Return "owner"
                        Case Is = 2
                            Return "write"
                        Case Is = 1
                            Return "read"
                        Case Else
                            Return "none"
                    End Select
                End Get
            End Property

#End Region

            ''' <summary>
            ''' Nothing becomes an empty string both on read and on write.
            ''' </summary>
            Public Property ownerName() As String
                Get
                    If (meOwnerName Is Nothing) Then
                        Return ""
                    Else
                        Return meOwnerName
                    End If
                End Get
                Set(ByVal Value As String)
                    If Value Is Nothing Then
                        meOwnerName = ""
                    Else
                        meOwnerName = Value
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Builds a new object copying metadata, permission and search XML; key, lModUsrId,
            ''' isNew, filePath, newId and ParentSearch keep their defaults. Only fields that are
            ''' not sub-searches are carried over, each through Field.Clone under its pos.
            ''' </summary>
            Public Function Clone() As [Object]
                Dim crSr As New [Object]
                crSr.name = name
                crSr.id = id
                crSr.type = type
                crSr.version = version
                crSr.crTme = crTme
                crSr.lModTme = lModTme
                crSr.ownerId = ownerId
                crSr.ownerName = ownerName
                crSr.lModUsrName = lModUsrName
                crSr.Pms = Pms
                crSr.isVisible = isVisible
                crSr.srchXml = srchXml
                crSr.appendResultId = appendResultId
                crSr.saveResultId = saveResultId
                crSr.saveResultName = saveResultName
                crSr.dateBehind = dateBehind
                crSr.citOptions = citOptions
                crSr.includeWholeFam = includeWholeFam
                Dim fld As Field
                Dim fldList As System.Collections.IEnumerator = fields.Values.GetEnumerator
                While fldList.MoveNext
                    fld = CType(fldList.Current, Field)
                    If Not fld.isSubSearch Then
                        crSr.fields.Add(fld.pos, fld.Clone)
                    End If
                End While
                Return crSr
            End Function

            Public Function ToString() As String
                Return name & "(" & id.ToString & ")"
            End Function
        End Class
    End Class
End Namespace
