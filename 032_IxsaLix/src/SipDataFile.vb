''' <summary>
''' Base class for data kept in a file. Subclasses supply Save and Load, and the base class tracks
''' the file name, a dirty flag and an autosave switch. SetDirty decides between saving at once and
''' only marking the data changed. CanLoad and CanSave are the checks to make before calling the
''' abstract methods.
''' </summary>
Public MustInherit Class SipDataFile
    Protected m_fileName As String
    Protected m_isDirty As Boolean

    Protected m_autosave As Boolean

#Region "   declarations"
    Public MustOverride Sub Save()
    Public MustOverride Sub Load()
#End Region

    Public Sub New()
    End Sub

#Region "   attributes"
    Public Overridable Property FileName() As String
        Get
            Return m_fileName
        End Get
        Set(ByVal value As String)
            m_fileName = value
        End Set
    End Property

    Public Property IsDirty() As Boolean
        Set(ByVal value As Boolean)
            m_isDirty = value
        End Set
        Get
            Return m_isDirty
        End Get
    End Property
    Public Property AutoSave() As Boolean
        Set(ByVal value As Boolean)
            m_autosave = value
        End Set
        Get
            Return m_autosave
        End Get
    End Property
#End Region

#Region "   overridables"
    ''' <summary>
    ''' When autosave is on and a file name exists, this saves immediately and leaves m_isDirty as
    ''' it was. Otherwise it only raises the flag.
    ''' </summary>
    Public Sub SetDirty()
        If m_autosave AndAlso CanSave() Then
            Save()
        Else
            m_isDirty = True
        End If
    End Sub

    Public Function CanLoad() As Boolean
        ' Loading needs both a non-empty name and an existing file.
        If (String.IsNullOrEmpty(m_fileName)) Then Return False
        Return IO.File.Exists(m_fileName)
    End Function

    ''' <summary>
    ''' Saving needs only a name, so a file that does not exist yet can still be written.
    ''' </summary>
    Public Function CanSave() As Boolean
        Return Not String.IsNullOrEmpty(m_fileName)
    End Function
#End Region
End Class
