''' <summary>
''' Shows one IUserObject as a list row whose text and colours come from the object's attributes and
''' the owning UserListView's column options. Refresh pulls all attributes into an AttributeStore,
''' then lets each column fill in its text and colours. A PropertyChanged from the object triggers
''' Refresh again. Rename pushes new text into the object through an AttributeChanger keyed on the
''' first column's attribute.
''' </summary>
Public Class UserListViewItem(Of t As IUserObject)
    Inherits ListViewItem

    Protected WithEvents m_obj As IUserObject
    Public Sub New(obj As Object)
        m_obj = CType(obj, IUserObject)
        ' Without this, WinForms ignores each subitem's own ForeColor and BackColor and uses the
        ' item's colours instead.
        UseItemStyleForSubItems = False

    End Sub

    Public Property Obj As Object
        Get
            Return m_obj
        End Get
        Set(value As Object)
            m_obj = CType(value, IUserObject)
        End Set
    End Property

    Public Overloads Sub Refresh()
        If ListView Is Nothing Then
            Return
        End If

        ' When called off the list's UI thread, Refresh reruns itself there through Invoke and
        ' returns.
        If ListView.InvokeRequired Then
            ListView.Invoke(
           New IxsaLix.Handlers.NoParameterHandler(AddressOf Refresh))
            Return
        End If

        Dim lv As UserListView(Of t) = TryCast(ListView, UserListView(Of t))
        If lv Is Nothing Then
            Return
        End If

        Dim options As ListOptions = lv.Options
        If options Is Nothing Then
            Return
        End If
        Dim attStore As New AttributeStore()
        Dim attr As IASObject = TryCast(m_obj, IASObject)
        If attr Is Nothing Then
            Return
        End If


        Try
            ' Fills the store in its default Read mode; if this throws, the attributes collected
            ' before the exception are still used below.
            attr.GetAttributes(attStore)
        Catch ex As System.Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)

        End Try


        If attr Is Nothing Then
            Return
            'no attributes; item is disposed
        End If


        Try
            If options.ItemsCheckable Then
                ' Raised while Checked is set from the attribute, so this change can be told apart
                ' from a user's click; a missing attribute reads as Nothing and converts to False.
                m_checkEventDisabled = True
                Checked = CBool(attStore.Attribute(options.ItemsCheckAttribute))
                m_checkEventDisabled = False
            End If
        Catch ex As System.Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)

        End Try


        SubItems.Clear()
        Dim i As Integer = 0

        ' Column 0 fills the item itself and each later column appends a subitem, so subitem order
        ' follows column order; colours start as black on white, and a column may replace them
        ' ByRef.
        For Each col As ListColumn In options.GetColumns()
            If i = 0 Then
                Dim itemText As String = Nothing
                col.SetItemText(itemText, attStore)
                Text = itemText
                Dim itemFC As Color = Color.Black
                col.SetItemFC(itemFC, attStore)
                ForeColor = itemFC
                Dim itemBG As Color = Color.White
                col.SetItemBG(itemBG, attStore)
                BackColor = itemBG
            Else
                Dim itm As New ListViewItem.ListViewSubItem()
                Dim subText As String = Nothing
                col.SetItemText(subText, attStore)
                itm.Text = subText
                Dim subFC As Color = Color.Black
                col.SetItemFC(subFC, attStore)
                itm.ForeColor = subFC
                Dim subBG As Color = Color.White
                col.SetItemBG(subBG, attStore)
                itm.BackColor = subBG

                SubItems.Add(itm)
            End If
            i += 1
        Next
    End Sub
    Public Sub m_obj_PropertyChanged() Handles m_obj.PropertyChanged
        Refresh()
    End Sub

    Protected m_checkEventDisabled As Boolean = True
    Public Property CheckEventDisabled As Boolean
        Get
            Return m_checkEventDisabled
        End Get
        Set(value As Boolean)
            m_checkEventDisabled = value
        End Set
    End Property

    ''' <summary>
    ''' Only the first column's attribute receives the new text, which matches the column that
    ''' Refresh uses for the item's own Text.
    ''' </summary>
    Public Overloads Sub Rename(newText As String)
        Dim lv As UserListView(Of t) = TryCast(ListView, UserListView(Of t))
        If lv Is Nothing Then
            Return
        End If

        Dim options As ListOptions = lv.Options
        If options Is Nothing Then
            Return
        End If
        Dim columns As ListColumn() = options.GetColumns()
        Dim attName As String = ""

        For Each col As ListColumn In columns
            attName = col.AttributeName
            Exit For
        Next


        Dim ac As New AttributeChanger(attName, newText)

        Dim attr As IASObject = TryCast(m_obj, IASObject)
        If attr Is Nothing Then
            Return
        End If
        attr.GetAttributes(ac)

    End Sub
End Class
