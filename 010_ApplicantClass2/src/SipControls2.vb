Imports ModelInterfaces

''' <summary>
''' The tree control (Tree, in SipControls2.Tree.vb) with its columns, their cell designs and the
''' filters on nodes and on plain text.
''' </summary>
Namespace Global.SipControls2

    Public Enum SortingDirection
        None = 0
        Asc = 1
        Desc = 2
    End Enum

    ''' <summary>
    ''' The check state behind a CheckBoxColumn; rows whose node cannot be checked show no box.
    ''' </summary>
    Public Interface ISelection
        Function CanCheck(ByVal valueObj As IGetValue) As Boolean
        Function GetIsChecked(ByVal valueObj As IGetValue) As Boolean
        ''' <summary>Returns True when the check state changed.</summary>
        Function SwapIsChecked(ByVal valueObj As IGetValue) As Boolean
    End Interface

#Region "Filters"

    ''' <summary>
    ''' A filter on text, set by its Expression.
    ''' </summary>
    Public MustInherit Class Filter
        Protected m_expression As String = ""

        Public Property Expression() As String
            Get
                Return m_expression
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                m_expression = value
            End Set
        End Property

        Public MustOverride Function DoesMatch(ByVal text As String) As Boolean
    End Class

    ''' <summary>
    ''' Matches a text that contains the expression, whatever the case; an empty expression matches
    ''' every text.
    ''' </summary>
    Public Class SimpleFilter
        Inherits Filter

        Public Overrides Function DoesMatch(ByVal text As String) As Boolean
            If m_expression.Length = 0 Then Return True
            If text Is Nothing Then Return False
            Return text.IndexOf(m_expression, StringComparison.CurrentCultureIgnoreCase) >= 0
        End Function
    End Class

    ''' <summary>
    ''' Matches the nodes down to level maxLevel (0 = first level) whose value of valueId contains
    ''' the text; deeper nodes are not tested, they show with the node above them.
    ''' </summary>
    Public Class StringNodeFilter
        Inherits NodeFilter

        Protected m_valueId As Integer
        Protected m_maxLevel As Integer
        Protected m_filter As New SimpleFilter

        Public Sub New(ByVal valueId As Integer, ByVal text As String, ByVal maxLevel As Integer)
            m_valueId = valueId
            m_maxLevel = maxLevel
            m_filter.Expression = text
        End Sub

        Public Overrides Function Match(ByVal chld As Node) As Boolean
            If chld.Level > m_maxLevel Then Return False
            Dim val As Object = chld.GetValue(m_valueId)
            If val Is Nothing Then Return m_filter.DoesMatch("")
            Return m_filter.DoesMatch(val.ToString())
        End Function
    End Class

#End Region

#Region "Columns"

    ''' <summary>
    ''' Font, colour and right alignment of a column of numbers.
    ''' </summary>
    Public Class NumberCellDesign
        Protected m_font As Font
        Protected m_foreColor As Color

        Public Sub New(ByVal font As Font, ByVal foreColor As Color)
            m_font = font
            m_foreColor = foreColor
        End Sub

        Friend Sub Apply(ByVal style As DataGridViewCellStyle)
            style.Font = m_font
            style.ForeColor = m_foreColor
            style.Alignment = DataGridViewContentAlignment.MiddleRight
        End Sub
    End Class

    ''' <summary>
    ''' One column of a tree: it shows, for every row, the value of valueId of the row's node.
    ''' </summary>
    Public Class Column
        Protected m_valueId As Integer
        Protected m_gridColumn As DataGridViewColumn
        Protected m_cellDesign As NumberCellDesign
        Protected m_sortDirection As SortingDirection = SortingDirection.None
        Protected m_isSortable As Boolean = True
        Protected m_hasHeaderCell As Boolean = True

        Public Sub New(ByVal valueId As Integer)
            Me.New(valueId, New DataGridViewTextBoxColumn)
        End Sub

        Protected Sub New(ByVal valueId As Integer, ByVal gridColumn As DataGridViewColumn)
            m_valueId = valueId
            m_gridColumn = gridColumn
        End Sub

        Public ReadOnly Property ValueId() As Integer
            Get
                Return m_valueId
            End Get
        End Property

        Public Property Text() As String
            Get
                Return m_gridColumn.HeaderText
            End Get
            Set(ByVal value As String)
                m_gridColumn.HeaderText = value
            End Set
        End Property

        ''' <summary>
        ''' The position among the tree's columns, -1 before the column is added.
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return m_gridColumn.Index
            End Get
        End Property

        Public Property Visible() As Boolean
            Get
                Return m_gridColumn.Visible
            End Get
            Set(ByVal value As Boolean)
                m_gridColumn.Visible = value
            End Set
        End Property

        Public Property SortDirection() As SortingDirection
            Get
                Return m_sortDirection
            End Get
            Set(ByVal value As SortingDirection)
                m_sortDirection = value
            End Set
        End Property

        ''' <summary>
        ''' A sortable column sorts the tree when its header is clicked.
        ''' </summary>
        Public Property IsSortable() As Boolean
            Get
                Return m_isSortable
            End Get
            Set(ByVal value As Boolean)
                m_isSortable = value
            End Set
        End Property

        ''' <summary>
        ''' False leaves the header of the column empty.
        ''' </summary>
        Public Property HasHeaderCell() As Boolean
            Get
                Return m_hasHeaderCell
            End Get
            Set(ByVal value As Boolean)
                m_hasHeaderCell = value
            End Set
        End Property

        Public Property CellDesign() As NumberCellDesign
            Get
                Return m_cellDesign
            End Get
            Set(ByVal value As NumberCellDesign)
                m_cellDesign = value
                If value IsNot Nothing Then value.Apply(m_gridColumn.DefaultCellStyle)
            End Set
        End Property

        Friend ReadOnly Property GridColumn() As DataGridViewColumn
            Get
                Return m_gridColumn
            End Get
        End Property

        Public Overridable Function GetCellValue(ByVal nde As Node) As Object
            Return nde.GetValue(m_valueId)
        End Function
    End Class

    ''' <summary>
    ''' A column of check boxes whose state the selection holds; valueId gives the value the rows
    ''' are sorted by.
    ''' </summary>
    Public Class CheckBoxColumn
        Inherits Column

        Protected m_selection As ISelection

        Public Sub New(ByVal valueId As Integer, ByVal selection As ISelection)
            MyBase.New(valueId, New DataGridViewCheckBoxColumn)
            m_selection = selection
            m_isSortable = False
        End Sub

        Public ReadOnly Property Selection() As ISelection
            Get
                Return m_selection
            End Get
        End Property

        Public Overrides Function GetCellValue(ByVal nde As Node) As Object
            If Not m_selection.CanCheck(nde) Then Return False
            Return m_selection.GetIsChecked(nde)
        End Function

        ''' <summary>
        ''' Swaps the check of a node that can be checked; True when it changed.
        ''' </summary>
        Friend Function SwapChecked(ByVal nde As Node) As Boolean
            If Not m_selection.CanCheck(nde) Then Return False
            Return m_selection.SwapIsChecked(nde)
        End Function
    End Class

    ''' <summary>
    ''' A column of numbers, right-aligned in the given font and colour.
    ''' </summary>
    Public Class NumberOrProgressColumn
        Inherits Column

        Public Sub New(ByVal valueId As Integer, ByVal font As Font, ByVal foreColor As Color)
            MyBase.New(valueId)
            CellDesign = New NumberCellDesign(font, foreColor)
        End Sub
    End Class

    ''' <summary>
    ''' The columns of a tree, in the order they were added.
    ''' </summary>
    Public Class ColumnCollection
        Inherits ObjectModel.ReadOnlyCollection(Of Column)

        Protected m_tree As Tree

        Friend Sub New(ByVal tree As Tree)
            MyBase.New(New List(Of Column))
            m_tree = tree
        End Sub

        Public Function AddColumn(ByVal text As String, ByVal valueId As Integer, ByVal width As Integer, ByVal isSortable As Boolean) As Column
            Dim col As New Column(valueId)
            col.Text = text
            col.IsSortable = isSortable
            Return AddColumn(col, width)
        End Function

        ''' <summary>
        ''' A width below 0 sizes the column to its cells.
        ''' </summary>
        Public Function AddColumn(ByVal col As Column, ByVal width As Integer) As Column
            If width < 0 Then
                col.GridColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Else
                col.GridColumn.Width = width
            End If
            If col.IsSortable Then
                col.GridColumn.SortMode = DataGridViewColumnSortMode.Programmatic
            Else
                col.GridColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            End If
            If Not col.HasHeaderCell Then col.Text = ""
            Items.Add(col)
            m_tree.OnColumnAdded(col)
            Return col
        End Function
    End Class

#End Region

End Namespace
