' Defines a grid column and its cell type. The column accepts only SipImageCell templates and
' stores a cursor. Each cell switches the grid's cursor to its column's cursor when the mouse
' enters and sets it back to an arrow when the mouse leaves. Cells also hold an optional image and
' read their value as an Integer.
Imports IxsaLix.Diagnostics

Namespace Controls
Public Class SipImageColumn
    Inherits DataGridViewColumn

    Private meCursor As Cursor = Cursors.Arrow

    Public Sub New()
        MyBase.New(New SipImageCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Nothing passes straight to the base. Any other cell that is not a SipImageCell or a
            ' subclass of it throws, so cells cloned from the template are always SipImageCell.
            If (value IsNot Nothing) AndAlso _
                  Not (GetType(SipImageCell).IsAssignableFrom(value.[GetType]())) Then
                Throw New InvalidCastException("Must be a SipImageCell")
            End If

            MyBase.CellTemplate = value
        End Set
    End Property

    Public Property Cursor() As Cursor
        Get
            Return meCursor
        End Get
        Set(ByVal value As Cursor)
            meCursor = value
        End Set
    End Property
End Class

Public Class SipImageCell
    Inherits DataGridViewTextBoxCell

    Private meImage As Image = Nothing
    Private meImageBounds As Rectangle = Rectangle.Empty
    Private prevCursor As Cursor = Cursors.Arrow

    Public ReadOnly Property ImageBounds() As Rectangle
        Get
            Return meImageBounds
        End Get
    End Property

    Public Property Image() As Image
        Get
            Return meImage
        End Get
        Set(ByVal value As Image)
            meImage = value
            ' A cell that is not attached to a grid, such as the template, only stores the image.
            ' An attached cell is also redrawn.
            If Me.DataGridView IsNot Nothing Then
                Me.Refresh()
            End If
        End Set
    End Property

    Public Shadows Property Value() As Integer
        Get
            Try
                ' Non-numeric content such as Nothing or text gives 0. A numeric value outside the
                ' Integer range makes Convert throw; that error is reported and the getter also
                ' returns 0.
                If (IsNumeric(MyBase.Value)) Then
                    Return Convert.ToInt32(MyBase.Value)
                Else
                    Return 0
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return 0
            End Try

        End Get
        Set(ByVal value As Integer)
            MyBase.Value = value
        End Set
    End Property

    Public Shadows Sub Refresh()
        Me.DataGridView.InvalidateCell(Me)
    End Sub

    Public Shadows ReadOnly Property OwningColumn() As SipImageColumn
        Get
            Return MyBase.OwningColumn
        End Get
    End Property

    Protected Overrides Sub OnMouseEnter(ByVal rowIndex As Integer)
        prevCursor = Cursors.Arrow
        Me.DataGridView.Cursor = OwningColumn.Cursor
        MyBase.OnMouseEnter(rowIndex)
    End Sub

    ''' <summary>
    ''' This mouse-leave hook restores the cursor saved in prevCursor, which OnMouseEnter always
    ''' resets to an arrow. The base result is returned unchanged.
    ''' </summary>
    Protected Overrides Function MouseLeaveUnsharesRow(ByVal rowIndex As Integer) As Boolean
        Me.DataGridView.Cursor = prevCursor
        Return MyBase.MouseLeaveUnsharesRow(rowIndex)
    End Function
End Class
End Namespace
