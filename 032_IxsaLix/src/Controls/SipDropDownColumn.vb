' Defines a DataGridView column whose cells are SipDropDownCell: the constructor supplies one as
' the cell template, and the CellTemplate setter rejects any other cell type. It also stores a
' cursor and a read-only fore color behind public properties.
Namespace Controls
Public Class SipDropDownColumn
    Inherits DataGridViewColumn

    Private meReadOnlyForeColor As Color = Color.Gray
    Private meForeColor As Color = Color.Black
    Private meSelectionForeColor As Color = Color.Black
    Private meCursor As Cursor = Cursors.Arrow

    Sub New()
        MyBase.New(New SipDropDownCell())
    End Sub

    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            ' Nothing passes, and so does any subclass of SipDropDownCell, since IsAssignableFrom
            ' accepts derived types.
            If Not value Is Nothing AndAlso Not GetType(SipDropDownCell).IsAssignableFrom(value.GetType) Then
                Throw New InvalidCastException("Must be a SipDropDownCell")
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

    Public Property ReadOnlyForeColor() As Color
        Get
            Return meReadOnlyForeColor
        End Get
        Set(ByVal value As Color)
            meReadOnlyForeColor = value
        End Set
    End Property

End Class
End Namespace
