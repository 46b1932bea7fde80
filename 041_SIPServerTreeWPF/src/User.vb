' Wraps a user record of type IxsaLix.Types.User as a bindable WPF view model. FromIxsaLixUser
' fills the backing fields straight from that record and keeps it in SIPUser. From then on, each
' editable setter raises OnPropertyChanged and sets SomethingChanged, and IsFamObsChanged compares
' the two observation flags against the kept record. FamObsActive and FamObsMailActive keep each
' other consistent, and FamObsActive pushes its value onto the segment given to the constructor.
' UserComparer sorts users by name without regard to case.
Imports WPFCommon

Public Class User
    Inherits BaseViewModel

#Region "Fields"
    ''' <summary>
    ''' Set once in the constructor and written on every FamObsActive assignment, so a Nothing
    ''' segment makes that setter throw a NullReferenceException.
    ''' </summary>
    Private _LocSgt As Segment
#End Region

    ''' <summary>
    ''' inLocSgt is the segment whose observation flag FamObsActive sets.
    ''' </summary>
    Public Sub New(ByVal inLocSgt As Segment)
        _LocSgt = inLocSgt
    End Sub

#Region "Properties"
    Private _Id As Int64
    Public Property Id As Int64
        Get
            Return _Id
        End Get
        Set(value As Int64)
            _Id = value
            SomethingChanged = True
            OnPropertyChanged("Id")
        End Set
    End Property

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            SomethingChanged = True
            OnPropertyChanged("Name")
        End Set
    End Property

    Private _PreName As String
    Public Property PreName As String
        Get
            Return _PreName
        End Get
        Set(value As String)
            _PreName = value
            SomethingChanged = True
            OnPropertyChanged("PreName")
        End Set
    End Property

    Private _SurName As String
    Public Property SurName As String
        Get
            Return _SurName
        End Get
        Set(value As String)
            _SurName = value
            SomethingChanged = True
            OnPropertyChanged("SurName")
        End Set
    End Property

    Private _Company As String
    Public Property Company As String
        Get
            Return _Company
        End Get
        Set(value As String)
            _Company = value
            SomethingChanged = True
            OnPropertyChanged("Company")
        End Set
    End Property

    Private _M_Info As String
    Public Property M_Info As String
        Get
            Return _M_Info
        End Get
        Set(value As String)
            _M_Info = value
            SomethingChanged = True
            OnPropertyChanged("M_Info")
        End Set
    End Property

    Private _Email As String
    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(value As String)
            _Email = value
            SomethingChanged = True
            OnPropertyChanged("Email")
        End Set
    End Property

    Private _PW As String
    Public Property PW As String
        Get
            Return _PW
        End Get
        Set(value As String)
            _PW = value
            SomethingChanged = True
            OnPropertyChanged("PW")
        End Set
    End Property

    Private _TreeId As Integer
    Public Property TreeId As Integer
        Get
            Return _TreeId
        End Get
        Set(value As Integer)
            _TreeId = value
            SomethingChanged = True
            OnPropertyChanged("TreeId")
        End Set
    End Property

    Private _License As Integer
    Public Property License As Integer
        Get
            Return _License
        End Get
        Set(value As Integer)
            _License = value
            SomethingChanged = True
            OnPropertyChanged("License")
        End Set
    End Property

    Private _FilterId As Integer
    Public Property FilterId As Integer
        Get
            Return _FilterId
        End Get
        Set(value As Integer)
            _FilterId = value
            SomethingChanged = True
            OnPropertyChanged("FilterId")
        End Set
    End Property

    Private _DownloadValid As Date
    Public Property DownloadValid As Date
        Get
            Return _DownloadValid
        End Get
        Set(value As Date)
            _DownloadValid = value
            SomethingChanged = True
            OnPropertyChanged("DownloadValid")
        End Set
    End Property

    Private _SearchValid As Date
    Public Property SearchValid As Date
        Get
            Return _SearchValid
        End Get
        Set(value As Date)
            _SearchValid = value
            SomethingChanged = True
            OnPropertyChanged("SearchValid")
        End Set
    End Property

    Private _LSValid As Date
    Public Property LSValid As Date
        Get
            Return _LSValid
        End Get
        Set(value As Date)
            _LSValid = value
            SomethingChanged = True
            OnPropertyChanged("LSValid")
        End Set
    End Property

    Private _DownloadActive As Boolean
    Public Property DownloadActive As Boolean
        Get
            Return _DownloadActive
        End Get
        Set(value As Boolean)
            _DownloadActive = value
            SomethingChanged = True
            OnPropertyChanged("DownloadActive")
        End Set
    End Property

    Private _SearchActive As Boolean
    Public Property SearchActive As Boolean
        Get
            Return _SearchActive
        End Get
        Set(value As Boolean)
            _SearchActive = value
            SomethingChanged = True
            OnPropertyChanged("SearchActive")
        End Set
    End Property

    Private _LSActive As Boolean
    Public Property LSActive As Boolean
        Get
            Return _LSActive
        End Get
        Set(value As Boolean)
            _LSActive = value
            SomethingChanged = True
            OnPropertyChanged("LSActive")
        End Set
    End Property

    Private _FamObsActive As Boolean
    Public Property FamObsActive As Boolean
        Get
            Return _FamObsActive
        End Get
        Set(value As Boolean)
            ' Mail is switched off through its own setter before observation is stored. That
            ' setter calls back into FamObsActive only when given True, so passing False cannot
            ' recurse.
            If Not value Then FamObsMailActive = False
            _FamObsActive = value
            ' The segment's IsObservated flag follows every FamObsActive assignment, including
            ' repeats of the same value and the forced True coming from FamObsMailActive.
            _LocSgt.IsObservated = value
            SomethingChanged = True
            OnPropertyChanged("FamObsActive")
        End Set
    End Property

    Private _FamObsMailActive As Boolean
    Public Property FamObsMailActive As Boolean
        Get
            Return _FamObsMailActive
        End Get
        Set(value As Boolean)
            ' Mail notification implies observation: setting mail to True first turns FamObsActive
            ' on, which also marks the segment. That nested call passes True, so it leaves mail
            ' alone and the two setters do not loop.
            If value Then FamObsActive = True
            _FamObsMailActive = value
            SomethingChanged = True
            OnPropertyChanged("FamObsMailActive")
        End Set
    End Property

    Private _IsSuperAdmin As Boolean
    Public Property IsSuperAdmin As Boolean
        Get
            Return _IsSuperAdmin
        End Get
        Set(value As Boolean)
            _IsSuperAdmin = value
            SomethingChanged = True
            OnPropertyChanged("IsSuperAdmin")
        End Set
    End Property

    ''' <summary>
    ''' Holds the record last loaded by FromIxsaLixUser and serves as the baseline for
    ''' IsFamObsChanged. Unlike the data properties, setting it does not mark SomethingChanged.
    ''' </summary>
    Private _SIPUser As IxsaLix.Types.User
    Public Property SIPUser As IxsaLix.Types.User
        Get
            Return _SIPUser
        End Get
        Set(value As IxsaLix.Types.User)
            _SIPUser = value
            OnPropertyChanged("SIPUser")
        End Set
    End Property

    ''' <summary>
    ''' Display state only, so changing it does not set SomethingChanged.
    ''' </summary>
    Private _IsVisible As System.Windows.Visibility
    Public Property IsVisible As System.Windows.Visibility
        Get
            Return _IsVisible
        End Get
        Set(value As System.Windows.Visibility)
            _IsVisible = value
            OnPropertyChanged("IsVisible")
        End Set
    End Property

    ''' <summary>
    ''' Dirty flag set to True by every data setter. Nothing in this class resets it to False, so
    ''' clearing it after a save is the caller's job.
    ''' </summary>
    Private _SomethingChanged As Boolean
    Public Property SomethingChanged As Boolean
        Get
            Return _SomethingChanged
        End Get
        Set(value As Boolean)
            _SomethingChanged = value
            OnPropertyChanged("SomethingChanged")
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' For example, Name "A" with Id 42 gives "A (42)". A Nothing Name simply concatenates as
        ' empty.
        Return Me.Name & " (" & Me.Id.ToString & ")"
    End Function

#End Region

#Region "Functions"
    ''' <summary>
    ''' The comparison is strict and runs on License with the 1024 bit removed. License 1027 against
    ''' l = 2 gives 3 &gt; 2, which is True. License 1024 against l = 0 gives 0 &gt; 0, which is
    ''' False.
    ''' </summary>
    Public Function LicenseIsHigher(ByVal l As Integer) As Boolean
        Dim ll As Integer
        ll = Me.License
        'Wenn 10bit gesetzt ist
        ' dann ist dieser Lizenz nur zusätzlich nicht verschleiert
        If (ll And 1024) = 1024 Then ll -= 1024

        Return ll > l
    End Function

    ''' <summary>
    ''' Writes only the backing fields, so it raises no PropertyChanged events and leaves
    ''' SomethingChanged as it was. The segment's IsObservated is not updated, and the
    ''' mail-implies-observation rule is not enforced: both flags are taken exactly as stored in
    ''' inUsr.
    ''' </summary>
    Public Sub FromIxsaLixUser(ByVal inUsr As IxsaLix.Types.User)
        ' The same instance is kept rather than a copy, so later changes made to inUsr elsewhere
        ' also move the baseline used by IsFamObsChanged.
        Me._SIPUser = inUsr

        Me._Id = inUsr.Id
        Me._Name = inUsr.Name
        Me._PreName = inUsr.PreName
        Me._SurName = inUsr.SurName
        Me._Company = inUsr.Company
        Me._M_Info = inUsr.M_Info
        Me._Email = inUsr.Email
        Me._PW = inUsr.PW
        Me._TreeId = inUsr.TreeId
        Me._License = inUsr.License
        Me._FilterId = inUsr.FilterId
        Me._DownloadValid = inUsr.DownloadValid
        Me._SearchValid = inUsr.SearchValid
        Me._LSValid = inUsr.LSValid
        Me._DownloadActive = inUsr.DownloadActive
        Me._SearchActive = inUsr.SearchActive
        Me._LSActive = inUsr.LSActive
        Me._FamObsActive = inUsr.FamObsActive
        Me._FamObsMailActive = inUsr.FamObsMailActive
        Me._IsSuperAdmin = inUsr.IsSuperAdmin
    End Sub

    ''' <summary>
    ''' Returns True if either observation flag differs from the stored record. SIPUser must be set
    ''' first, through FromIxsaLixUser or its setter, or the member access throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Function IsFamObsChanged() As Boolean
        Dim ret As Boolean = False

        ' Both checks run and either one alone can set ret, so the result does not depend on which
        ' flag changed.
        If Me.FamObsActive <> Me.SIPUser.FamObsActive Then ret = True
        If Me.FamObsMailActive <> Me.SIPUser.FamObsMailActive Then ret = True

        Return ret
    End Function
#End Region

End Class

#Region "Comparer"
''' <summary>
''' Orders users by name alone. Ids play no part, so users whose names differ only in case compare
''' as equal.
''' </summary>
Public Class UserComparer
    Implements System.Collections.Generic.IComparer(Of User)

    Public Function Compare(ByVal x As User, ByVal y As User) As Integer Implements System.Collections.Generic.IComparer(Of User).Compare
        ' Both names are upper-cased before each comparison. For example, "apple" against "Box"
        ' compares "APPLE" with "BOX" and returns -1. A Nothing Name on either side throws in
        ' ToUpper.
        If x.Name.ToUpper() > y.Name.ToUpper() Then
            Return 1
        ElseIf y.Name.ToUpper() > x.Name.ToUpper() Then
            Return -1
        Else
            ' Equal names return 0, and List.Sort is not stable, so users with the same name can
            ' end up in any relative order.
            Return 0
        End If
    End Function
End Class
#End Region
