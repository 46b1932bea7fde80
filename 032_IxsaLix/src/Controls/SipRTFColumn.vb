' Defines the grid column that hosts SipRTFCell: its constructor makes a SipRTFCell the template,
' and the CellTemplate setter rejects any other cell type. It stores the fore colors and the
' whole-text bold flag that each cell reads from its OwningColumn when painting. Setting ReadOnly
' also pushes the value onto this column's cell in each existing row.
Option Strict On

Namespace Controls
Public Class SipRTFColumn
    Inherits DataGridViewColumn

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            MyBase.ReadOnly = value
            ' Only rows present at the time of the set are updated; each cell's own ReadOnly
            ' setter then invalidates it.
            If Me.DataGridView IsNot Nothing AndAlso Me.DataGridView.Rows IsNot Nothing Then
                For Each row As DataGridViewRow In Me.DataGridView.Rows
                    If row.Cells IsNot Nothing Then
                        row.Cells(Me.Index).ReadOnly = value
                    End If
                Next
            End If
        End Set
    End Property

    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            ' Null passes the check, and subclasses of SipRTFCell are accepted because
            ' IsAssignableFrom allows derived types.
            If value IsNot Nothing AndAlso Not GetType(SipRTFCell).IsAssignableFrom(value.GetType()) Then
                Throw New InvalidCastException("Must be a SipRTFCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' SipRTFCell copies these colors on its first paint, whereas WholeTextBold is read again on
    ''' every paint.
    ''' </summary>
    Private meReadOnlyForeColor As Color = Color.Gray
    Private meForeColor As Color = Color.Black
    Private meSelectionForeColor As Color = Color.Black

    Public Property SelectionForeColor() As Color
        Get
            Return meSelectionForeColor
        End Get
        Set(ByVal value As Color)
            meSelectionForeColor = value
        End Set
    End Property

    Public Property ForeColor() As Color
        Get
            Return meForeColor
        End Get
        Set(ByVal value As Color)
            meForeColor = value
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

    Private meWholeTextBold As Boolean = False
    Public Property WholeTextBold() As Boolean
        Get
            Return meWholeTextBold
        End Get
        Set(ByVal value As Boolean)
            meWholeTextBold = value
        End Set
    End Property

    Public Sub New()
        MyBase.New(New SipRTFCell)
    End Sub
End Class
End Namespace
