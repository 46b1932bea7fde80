Imports BELTETO.UO

''' <summary>
''' A highlighting schema: the synonym groups whose synonyms are highlighted in a text. A group
''' joins its schema when it is created with it; the schema passes the changes of its groups and
''' their synonyms on as events.
''' </summary>
Public Class Schema
    Implements IUserObjectList(Of SynonymGroup)

    Private Shared m_default As Schema

    Protected m_name As String = ""
    Protected m_groups As New List(Of SynonymGroup)
    Protected m_dialog As SchemaDialog

    Public Event ItemAdded(ByVal item As SynonymGroup) Implements IUserObjectList(Of SynonymGroup).ItemAdded
    Public Event ItemRemoved(ByVal item As SynonymGroup) Implements IUserObjectList(Of SynonymGroup).ItemRemoved

    Public Event SynonymAdded(ByVal syn As Synonym)
    Public Event SynonymRemoved(ByVal syn As Synonym)
    ''' <summary>
    ''' Raised when the expression, priority or visibility of a synonym changed.
    ''' </summary>
    Public Event SynonymExpressionChanged(ByVal syn As Synonym)
    Public Event SynonymGroupAdded(ByVal synGrp As SynonymGroup)
    Public Event SynonymGroupRemoved(ByVal synGrp As SynonymGroup)
    ''' <summary>
    ''' Raised when the style or visibility of a group changed.
    ''' </summary>
    Public Event SynonymGroupStyleChanged(ByVal synGrp As SynonymGroup)
    Public Event SynonymGroupNameChanged(ByVal synGrp As SynonymGroup)
    ''' <summary>
    ''' Raised when another schema becomes the default. The default schema is made once per
    ''' process, so this is not raised at present.
    ''' </summary>
    Public Event DefaultSchemaChanged()

    ''' <summary>
    ''' The schema of the program, made on first use.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As Schema
        Get
            SyncLock GetType(Schema)
                If m_default Is Nothing Then
                    m_default = New Schema()
                    m_default.Name = "Default"
                End If
                Return m_default
            End SyncLock
        End Get
    End Property

    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = value
        End Set
    End Property

    Public Function GetAllSynonymGroups() As SynonymGroup()
        Return m_groups.ToArray()
    End Function

    Public Function GetAllItems() As SynonymGroup() Implements IUserObjectList(Of SynonymGroup).GetAllItems
        Return m_groups.ToArray()
    End Function

    Default Public Property Item(ByVal i As Integer) As SynonymGroup Implements IUserObjectList(Of SynonymGroup).Item
        Get
            Return m_groups(i)
        End Get
        Set(ByVal value As SynonymGroup)
            RemoveItem(m_groups(i))
            AddItem(value)
        End Set
    End Property

    Public ReadOnly Property Count() As Integer Implements IUserObjectList(Of SynonymGroup).Count
        Get
            Return m_groups.Count
        End Get
    End Property

    ''' <summary>
    ''' Creates a new group, which joins this schema.
    ''' </summary>
    Public Function CreateNewItem() As SynonymGroup Implements IUserObjectList(Of SynonymGroup).CreateNewItem
        Return New SynonymGroup(Me, "New Group")
    End Function

    ''' <summary>
    ''' A group of another schema leaves that one first.
    ''' </summary>
    Public Sub AddItem(ByVal item As SynonymGroup) Implements IUserObjectList(Of SynonymGroup).AddItem
        If m_groups.Contains(item) Then
            Return
        End If
        If item.Schema IsNot Nothing Then
            item.Schema.RemoveItem(item)
        End If
        m_groups.Add(item)
        item.SetSchema(Me)
        RaiseEvent ItemAdded(item)
        RaiseEvent SynonymGroupAdded(item)
    End Sub

    Public Sub RemoveItem(ByVal item As SynonymGroup) Implements IUserObjectList(Of SynonymGroup).RemoveItem
        If Not m_groups.Remove(item) Then
            Return
        End If
        item.SetSchema(Nothing)
        RaiseEvent ItemRemoved(item)
        RaiseEvent SynonymGroupRemoved(item)
    End Sub

    Public Sub ClearItems() Implements IUserObjectList(Of SynonymGroup).ClearItems
        For Each grp As SynonymGroup In GetAllSynonymGroups()
            RemoveItem(grp)
        Next
    End Sub

    ''' <summary>
    ''' Shows the highlighting dialog of this schema; a second call while it is open brings it to
    ''' the front.
    ''' </summary>
    Public Function ShowDialog(ByVal showModal As Boolean, Optional ByVal owner As IWin32Window = Nothing) As DialogResult
        If m_dialog Is Nothing OrElse m_dialog.IsDisposed Then
            m_dialog = New SchemaDialog(Me)
        End If
        If showModal Then
            m_dialog.Hide()
            Return m_dialog.ShowDialog(owner)
        End If
        If Not m_dialog.Visible Then
            m_dialog.Show(owner)
        End If
        m_dialog.BringToFront()
        Return DialogResult.None
    End Function

    Public Sub HideDialog()
        If m_dialog IsNot Nothing AndAlso Not m_dialog.IsDisposed Then
            m_dialog.Hide()
        End If
    End Sub

    Friend Sub OnSynonymAdded(ByVal syn As Synonym)
        RaiseEvent SynonymAdded(syn)
    End Sub

    Friend Sub OnSynonymRemoved(ByVal syn As Synonym)
        RaiseEvent SynonymRemoved(syn)
    End Sub

    Friend Sub OnSynonymExpressionChanged(ByVal syn As Synonym)
        RaiseEvent SynonymExpressionChanged(syn)
    End Sub

    Friend Sub OnSynonymGroupStyleChanged(ByVal synGrp As SynonymGroup)
        RaiseEvent SynonymGroupStyleChanged(synGrp)
    End Sub

    Friend Sub OnSynonymGroupNameChanged(ByVal synGrp As SynonymGroup)
        RaiseEvent SynonymGroupNameChanged(synGrp)
    End Sub
End Class
