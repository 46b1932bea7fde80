' Walks a form's control tree after it is built and replaces any caption or grid column header
' whose text is a number with the string-table entry of that ID. SetLanguage recurses through
' child controls, then hands menu strips to SetMenuLng, which descends into drop-down items, and
' tool strips to SetCtrlLanguage for their top-level items only. All access is late-bound through
' Object, and each method swallows exceptions, so an object lacking a member simply ends that
' method's work.
Imports LngSelect.LocalisedControls

Public Class FormLanguage

    ''' <summary>
    ''' translate dynamic strings in a Form, fetched from backend or dynamically set
    ''' </summary>
    Public Sub SetLanguage(ByRef obj As Object)
        Try
            SetCtrlLanguage(obj)

            ' Children implementing ILocalisable are skipped together with their own children,
            ' since they translate themselves through LngId.
            For Each item In obj.Controls
                Dim ctrl = TryCast(item, ILocalisable)
                If ctrl Is Nothing Then
                    SetLanguage(item)
                End If
            Next

            If IsMenuStrip(obj) Then
                For Each item In obj.Items
                    SetMenuLng(item)
                Next
            End If

            If IsToolStrip(obj) Then
                For Each Item In obj.Items
                    SetCtrlLanguage(Item)
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' set menu item reccurently (since there is a DropDownItem in MenuItem)
    ''' </summary>
    Private Sub SetMenuLng(ByRef obj As Object)
        Try
            SetCtrlLanguage(obj)
            Dim item = TryCast(obj, ToolStripMenuItem)
            If item Is Nothing Then
                Return
            End If

            ' Recursion covers nested submenus to any depth; item types other than
            ' ToolStripMenuItem get only their own text set and are not descended into.
            For Each DropDownItem In item.DropDownItems()
                If DropDownItem IsNot Nothing Then
                    SetMenuLng(DropDownItem)
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    Private Sub SetTMenuLng(ByRef obj As Object)
        Try
            SetCtrlLanguage(obj)
            For Each item As Windows.Forms.ToolStripButton In obj.Items
                SetTMenuLng(item)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' set language to column header (or other controls than MenuItem)
    ''' </summary>
    Public Sub SetCtrlLanguage(ByRef obj As Object)

        Try

            If (IsGridView(obj)) Then
                For Each column As System.Windows.Forms.DataGridViewColumn In obj.columns()
                    ' Headers go through the private GetLng, so a header "42" becomes entry 42
                    ' while a non-numeric header stays as written.
                    column.HeaderText = GetLng(column.HeaderText)
                Next
                ' Grids return here, so their own Text is left untouched.
                Return
            End If

            'Handle dynamically added labels
            If IsNumeric(obj.Text) Then
                obj.Text = GetLng(obj.Text)
            End If

        Catch ex As Exception
            Return
        End Try

    End Sub

    Private Function IsGridView(ByVal obj As Object) As Boolean

        ' Matching is by type-name string: any type whose full name contains the lower-cased
        ' fragment, or exactly one of three full names; derived types with other names are not
        ' recognised.
        If obj.GetType().ToString().ToLower.Contains("SipResultList".ToLower()) _
Or obj.GetType().ToString().Equals("System.Windows.Forms.DataGridView") _
Or obj.GetType().ToString().Equals("IxsaLix.Controls.SipExtendedView") _
Or obj.GetType().ToString().Equals("IxsaLix.Controls.SipSimpleView") Then

            Return True

        End If

        Return False

    End Function

    Private Function IsMenuStrip(ByVal obj As Object) As Boolean
        If obj.GetType().ToString.Equals("System.Windows.Forms.MenuStrip") _
       Or obj.GetType().ToString.Equals("Lngselect.localisedControls.ToolStripDropDownButtonControl") Then
            Return True
        End If
        Return False
    End Function

    Private Function IsToolStrip(ByVal obj As Object) As Boolean
        If obj.GetType().ToString.Equals("System.Windows.Forms.ToolStrip") Then
            Return True
        End If
        Return False
    End Function

    Private Function GetLng(ByVal id As String) As String
        If String.IsNullOrEmpty(id) Then
            Return id
        End If

        If IsNumeric(id) Then
            Return LocalisationDb.GetLng(Long.Parse(id))
        Else
            Return id
        End If

    End Function

End Class
