Imports BELTETO.UO
Imports BELTETO.TextFormatting

''' <summary>
''' A named group of synonyms sharing one highlighting style. A group joins the schema it is
''' created with; a new group takes its style from SynonymGroupTemplate.
''' </summary>
Public Class SynonymGroup
    Implements IUserObjectList(Of Synonym), IUserObject, IASObject

    ''' <summary>
    ''' Shared, so every group draws its random colours from one sequence.
    ''' </summary>
    Private Shared m_random As New Random()

    ''' <summary>
    ''' Written only through SetSchema. The Schema property does not write it itself; it asks the
    ''' schema to add or remove the group.
    ''' </summary>
    Protected m_schema As Schema
    Protected m_name As String
    Protected m_style As FormatStyle
    ''' <summary>
    ''' AddItem and RemoveItem keep each listed synonym's Group pointing to this group, and make
    ''' Group Nothing once it leaves.
    ''' </summary>
    Protected m_synonyms As New List(Of Synonym)
    Protected m_visible As Boolean = True

    Public Event ItemAdded(ByVal item As Synonym) Implements IUserObjectList(Of Synonym).ItemAdded
    Public Event ItemRemoved(ByVal item As Synonym) Implements IUserObjectList(Of Synonym).ItemRemoved
    Public Event PropertyChanged() Implements IUserObject.PropertyChanged

    ''' <summary>
    ''' The given synonyms are added before the group joins parent, so m_schema is still Nothing. No
    ''' OnSynonymAdded reaches the schema for them. Each one leaves its former group.
    ''' </summary>
    Public Sub New(ByVal parent As Schema, ByVal name As String, Optional ByVal synonyms As List(Of Synonym) = Nothing)
        m_name = name
        m_style = CreateTemplateStyle()
        If synonyms IsNot Nothing Then
            For Each syn As Synonym In synonyms
                AddItem(syn)
            Next
        End If
        If parent IsNot Nothing Then
            parent.AddItem(Me)
        End If
    End Sub

    ''' <summary>
    ''' Protected, as next to a public one New SynonymGroup(schema, name, Nothing) could not pick.
    ''' </summary>
    Protected Sub New(ByVal parent As Schema, ByVal name As String, ByVal style As FormatStyle)
        ' Keeps the given style as it is, with no template, and starts without synonyms.
        m_name = name
        m_style = style
        If parent IsNot Nothing Then
            parent.AddItem(Me)
        End If
    End Sub

    ''' <summary>
    ''' Random fore colours are dark and random back colours light, so the text stays readable.
    ''' </summary>
    Protected Shared Function CreateTemplateStyle() As FormatStyle
        ' Next's upper bound is exclusive, so fore channels lie in 0..127 and back channels in
        ' 128..255. Fixed template colours are copied into new FormatColor objects; FontName and
        ' LineSpace keep their defaults.
        Dim style As New FormatStyle()
        If SynonymGroupTemplate.RandomForeColor Then
            style.ForeColor = New FormatColor(m_random.Next(0, 128), m_random.Next(0, 128), m_random.Next(0, 128))
        Else
            style.ForeColor = New FormatColor(SynonymGroupTemplate.ForeColor.R, SynonymGroupTemplate.ForeColor.G, SynonymGroupTemplate.ForeColor.B)
        End If
        If SynonymGroupTemplate.RandomBackColor Then
            style.BackColor = New FormatColor(m_random.Next(128, 256), m_random.Next(128, 256), m_random.Next(128, 256))
        Else
            style.BackColor = New FormatColor(SynonymGroupTemplate.BackColor.R, SynonymGroupTemplate.BackColor.G, SynonymGroupTemplate.BackColor.B)
        End If
        style.Bold = SynonymGroupTemplate.Bold
        style.Italic = SynonymGroupTemplate.Italic
        style.Underlined = SynonymGroupTemplate.Underlined
        style.StrikeOut = SynonymGroupTemplate.Strikeout
        style.Height = SynonymGroupTemplate.FontSize
        Return style
    End Function

    ''' <summary>
    ''' Setting another schema moves the group there; Nothing takes it out of its schema.
    ''' </summary>
    Public Property Schema() As Schema
        Get
            Return m_schema
        End Get
        Set(ByVal value As Schema)
            If value Is m_schema Then
                Return
            End If
            If value Is Nothing Then
                ' The value is Nothing and differs from m_schema, so m_schema is not Nothing here.
                m_schema.RemoveItem(Me)
            Else
                ' The schema's AddItem is relied on to take the group into value and set m_schema
                ' through SetSchema.
                value.AddItem(Me)
            End If
        End Set
    End Property

    Friend Sub SetSchema(ByVal schema As Schema)
        m_schema = schema
    End Sub

    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            If value = m_name Then
                Return
            End If
            m_name = value
            ' PropertyChanged is raised first, then the schema is told with its own name-change
            ' call.
            RaiseEvent PropertyChanged()
            If m_schema IsNot Nothing Then
                m_schema.OnSynonymGroupNameChanged(Me)
            End If
        End Set
    End Property

    Public Property Style() As FormatStyle
        Get
            Return m_style
        End Get
        Set(ByVal value As FormatStyle)
            ' There is no equality check, so assigning a style, even the same object, always
            ' reports a style change.
            m_style = value
            OnStyleChanged()
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return m_visible
        End Get
        Set(ByVal value As Boolean)
            If value = m_visible Then
                Return
            End If
            m_visible = value
            ' Hiding or showing a group changes the highlighting, so it is reported as a style
            ' change.
            OnStyleChanged()
        End Set
    End Property

    Public Overridable ReadOnly Property IsFromSearch() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Sub OnStyleChanged()
        RaiseEvent PropertyChanged()
        If m_schema IsNot Nothing Then
            m_schema.OnSynonymGroupStyleChanged(Me)
        End If
    End Sub

    ''' <summary>
    ''' Both this and GetAllItems return a snapshot array. Callers can therefore remove items while
    ''' they loop, as ClearItems does.
    ''' </summary>
    Public Function GetSynonyms() As Synonym()
        Return m_synonyms.ToArray()
    End Function

    Public Function GetAllItems() As Synonym() Implements IUserObjectList(Of Synonym).GetAllItems
        Return m_synonyms.ToArray()
    End Function

    Default Public Property Item(ByVal i As Integer) As Synonym Implements IUserObjectList(Of Synonym).Item
        Get
            Return m_synonyms(i)
        End Get
        Set(ByVal value As Synonym)
            ' The replacement is appended, not put at index i. For [a,b,c], setting Item(0) to d
            ' gives [b,c,d]. If value is already in the group, only the old item is removed.
            RemoveItem(m_synonyms(i))
            AddItem(value)
        End Set
    End Property

    Public ReadOnly Property Count() As Integer Implements IUserObjectList(Of Synonym).Count
        Get
            Return m_synonyms.Count
        End Get
    End Property

    ''' <summary>
    ''' Creates a new empty synonym, which joins this group.
    ''' </summary>
    Public Function CreateNewItem() As Synonym Implements IUserObjectList(Of Synonym).CreateNewItem
        ' The new synonym has an empty, non-regex expression.
        Return New Synonym(Me, "", False)
    End Function

    ''' <summary>
    ''' A synonym of another group leaves that one first.
    ''' </summary>
    Public Overridable Sub AddItem(ByVal item As Synonym) Implements IUserObjectList(Of Synonym).AddItem
        ' Adding a synonym twice does nothing. Removing it from its old group first raises that
        ' group's ItemRemoved before this group's ItemAdded.
        If m_synonyms.Contains(item) Then
            Return
        End If
        If item.Group IsNot Nothing Then
            item.Group.RemoveItem(item)
        End If
        m_synonyms.Add(item)
        item.SetGroup(Me)
        RaiseEvent ItemAdded(item)
        If m_schema IsNot Nothing Then
            m_schema.OnSynonymAdded(item)
        End If
    End Sub

    Public Sub RemoveItem(ByVal item As Synonym) Implements IUserObjectList(Of Synonym).RemoveItem
        ' List.Remove returns False for a synonym not in the group, so no events are raised.
        If Not m_synonyms.Remove(item) Then
            Return
        End If
        ' The group is cleared before the events, so handlers already see the synonym as detached.
        item.SetGroup(Nothing)
        RaiseEvent ItemRemoved(item)
        If m_schema IsNot Nothing Then
            m_schema.OnSynonymRemoved(item)
        End If
    End Sub

    Public Sub ClearItems() Implements IUserObjectList(Of Synonym).ClearItems
        ' Loops over a snapshot, because RemoveItem changes m_synonyms and a For Each over the
        ' list itself would fail once it changed.
        For Each syn As Synonym In GetSynonyms()
            RemoveItem(syn)
        Next
    End Sub

    Public Function GetDisplayName() As String Implements IUserObject.GetDisplayName
        Return m_name
    End Function

    ''' <summary>
    ''' Shows the SynonymGroupDialog. It writes name and attributes straight into the group, so on
    ''' OK the style change is passed on here.
    ''' </summary>
    Public Function ShowDialog(ByVal showModal As Boolean) As DialogResult Implements IUserObject.ShowDialog
        ' Modal: the result is returned and the dialog is disposed. Modeless: the call returns
        ' None at once, and OnStyleChanged waits for FormClosed.
        Dim dlg As New SynonymGroupDialog(Me)
        If showModal Then
            Dim res As DialogResult = dlg.ShowDialog()
            If res = DialogResult.OK Then
                OnStyleChanged()
            End If
            dlg.Dispose()
            Return res
        End If
        AddHandler dlg.FormClosed, AddressOf Dialog_FormClosed
        dlg.Show()
        Return DialogResult.None
    End Function

    Private Sub Dialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        ' The sender is the dialog, and only OK passes the edits on.
        If CType(sender, Form).DialogResult = DialogResult.OK Then
            OnStyleChanged()
        End If
    End Sub

    ''' <summary>
    ''' Attributes "name", "backColor", "foreColor" (as Color, shown only) and "visible"; values
    ''' written by the store are set through the properties, so the change is passed on.
    ''' </summary>
    Public Sub GetAttributes(ByVal store As IAttributeStore) Implements IASObject.GetAttributes
        Dim name As String = m_name
        ' The colours are passed as Color for display only. Unlike name and visible, they are
        ' never set back.
        Dim backColor As Object = m_style.BackColor.WindowsColor
        Dim foreColor As Object = m_style.ForeColor.WindowsColor
        Dim visible As Boolean = m_visible
        store.SetAttribute("name", name)
        store.SetAttribute("backColor", backColor)
        store.SetAttribute("foreColor", foreColor)
        store.SetAttribute("visible", visible)
        Me.Name = name
        Me.Visible = visible
    End Sub
End Class
