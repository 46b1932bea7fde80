Imports System.ComponentModel
Imports IxsaLix.Diagnostics

Namespace Controls
''' <summary>
''' SipSimpleButton that opens a SipContextMenu of Items below itself, like a combo box or a
''' menu button. Choosing an item makes it the selected one (SelectedKey is the item's Name,
''' SelectedItem its text), shows its text on the button unless FixedText is set, and raises
''' ItemSelected. With SplitButton only a click on the arrow opens the list.
''' </summary>
Public Class SipDropDownButton
    Inherits SipSimpleButton

#Region "Enums & Events"
    ''' <summary>
    ''' DropDown (1) and SplitButton (2) keep the numbers of the toolstrip host's
    ''' SipDropDownButtonStyle, which converts by value.
    ''' </summary>
    Public Enum SipDropDownButtonStyle As Integer
        [Default] = 0
        DropDown = 1
        SplitButton = 2
        Rounded = 3
        ComboStyle = 4
    End Enum

    ''' <summary>
    ''' key is the selected item's Name read as a number, 0 when it is none.
    ''' </summary>
    Public Event ItemSelected(ByVal sender As Object, ByVal key As Long)
    Public Event CheckClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
#End Region

#Region "Private declarations"
    Private Const ArrowAreaWidth As Integer = 14

    Private WithEvents meMenu As New SipContextMenu
    Private meDropDownStyle As SipDropDownButtonStyle = SipDropDownButtonStyle.Default
    Private meShowArrow As Boolean = True
    Private meFixedText As Boolean = False
    Private meItemHeight As Integer = 0
    Private meSelectedKey As String = ""
    Private meSelectedItem As String = Nothing
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        meMenu.ShowImageMargin = False
        meMenu.ShowCheckMargin = False
    End Sub
#End Region

#Region "Public properties"
    Public Property DropDownStyle As SipDropDownButtonStyle
        Get
            Return meDropDownStyle
        End Get
        Set(value As SipDropDownButtonStyle)
            meDropDownStyle = value
            Me.Invalidate()
        End Set
    End Property

    Public Property ShowArrow As Boolean
        Get
            Return meShowArrow
        End Get
        Set(value As Boolean)
            meShowArrow = value
            Me.Invalidate()
        End Set
    End Property

    Public Property ShowImage As Boolean
        Get
            Return meMenu.ShowImageMargin
        End Get
        Set(value As Boolean)
            meMenu.ShowImageMargin = value
        End Set
    End Property

    Public Property ShowCheck As Boolean
        Get
            Return meMenu.ShowCheckMargin
        End Get
        Set(value As Boolean)
            meMenu.ShowCheckMargin = value
        End Set
    End Property

    Public Property CheckStyle As SipContextMenu.CheckType
        Get
            Return meMenu.CheckStyle
        End Get
        Set(value As SipContextMenu.CheckType)
            meMenu.CheckStyle = value
        End Set
    End Property

    ''' <summary>
    ''' With FixedText the button keeps its text when an item is chosen.
    ''' </summary>
    Public Property FixedText As Boolean
        Get
            Return meFixedText
        End Get
        Set(value As Boolean)
            meFixedText = value
        End Set
    End Property

    ''' <summary>
    ''' Height of the items added from now on; 0 leaves the menu's own height.
    ''' </summary>
    Public Property ItemHeight As Integer
        Get
            Return meItemHeight
        End Get
        Set(value As Integer)
            meItemHeight = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Items As ToolStripItemCollection
        Get
            Return meMenu.Items
        End Get
    End Property

    ''' <summary>
    ''' Name of the selected item, "" when none is selected. Setting it selects the item of that
    ''' name without raising ItemSelected; Nothing or "" clears the selection.
    ''' </summary>
    Public Property SelectedKey As String
        Get
            If meSelectedKey Is Nothing Then Return ""
            Return meSelectedKey
        End Get
        Set(value As String)
            If value Is Nothing OrElse value = "" Then
                meSelectedKey = ""
                meSelectedItem = Nothing
            ElseIf meMenu.Items.ContainsKey(value) Then
                SelectItem(meMenu.Items(value), False)
            Else
                meSelectedKey = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text of the selected item, Nothing when none is selected.
    ''' </summary>
    Public Property SelectedItem As String
        Get
            Return meSelectedItem
        End Get
        Set(value As String)
            meSelectedItem = value
        End Set
    End Property
#End Region

#Region "Public methods"
    Public Sub SelectItem(ByVal itm As ToolStripItem, Optional ByVal doRaiseEvent As Boolean = True)
        If itm Is Nothing Then Return
        meSelectedKey = itm.Name
        meSelectedItem = itm.Text
        If Not meFixedText Then
            Me.Text = itm.Text
        End If
        If doRaiseEvent Then
            Dim key As Long = 0
            Long.TryParse(itm.Name, key)
            RaiseEvent ItemSelected(Me, key)
        End If
    End Sub

    ''' <summary>
    ''' Opens the list under the button, at least as wide as the button.
    ''' </summary>
    Public Sub PerformDropDown()
        If meMenu.Items.Count = 0 Then Return
        meMenu.MinimumSize = New Size(Me.Width, 0)
        meMenu.Show(Me, New Point(0, Me.Height))
    End Sub
#End Region

#Region "Private methods"
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
        If Not Me.Enabled Then Return
        If meDropDownStyle = SipDropDownButtonStyle.SplitButton Then
            If Me.PointToClient(Cursor.Position).X < Me.Width - ArrowAreaWidth Then Return
        End If
        PerformDropDown()
    End Sub

    Private Sub meMenu_ItemClicked(ByVal sender As Object, ByVal srcCtrl As System.Windows.Forms.Control, ByVal e As ToolStripItemClickedEventArgs) Handles meMenu.ItemClicked
        Try
            SelectItem(e.ClickedItem, True)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub meMenu_CheckClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles meMenu.CheckClicked
        RaiseEvent CheckClicked(sender, e)
    End Sub

    Private Sub meMenu_ItemAdded(ByVal sender As Object, ByVal e As ToolStripItemEventArgs) Handles meMenu.ItemAdded
        If meItemHeight > 0 AndAlso Not TypeOf e.Item Is ToolStripSeparator Then
            Dim w As Integer = e.Item.GetPreferredSize(Size.Empty).Width
            e.Item.AutoSize = False
            e.Item.Size = New Size(w, meItemHeight)
        End If
    End Sub

    ''' <summary>
    ''' The arrow is drawn over whatever the button and its subclasses painted.
    ''' </summary>
    Protected Overrides Sub PaintButton(g As Graphics, Optional calledFromPaint As Boolean = False)
        MyBase.PaintButton(g, calledFromPaint)
        If g IsNot Nothing AndAlso meShowArrow Then
            DrawDropDownArrow(g)
        End If
    End Sub

    ''' <summary>
    ''' A small down triangle in the right 14 pixels, with a separator line before it for
    ''' SplitButton. Example: width 100, height 22 gives the triangle (89,9)-(95,9)-(92,12).
    ''' </summary>
    Private Sub DrawDropDownArrow(ByVal g As Graphics)
        Dim arrowColor As Color = Me.ForeColor
        If Not Me.Enabled Then arrowColor = Color.Gray
        Dim cx As Integer = Me.Width - ArrowAreaWidth \ 2 - 1
        Dim cy As Integer = Me.Height \ 2 - 2
        Dim pts() As Point = {New Point(cx - 3, cy), New Point(cx + 3, cy), New Point(cx, cy + 3)}
        Using b As New SolidBrush(arrowColor)
            g.FillPolygon(b, pts)
        End Using
        If meDropDownStyle = SipDropDownButtonStyle.SplitButton Then
            Dim x As Integer = Me.Width - ArrowAreaWidth
            g.DrawLine(Pens.Gray, x, 3, x, Me.Height - 4)
        End If
    End Sub
#End Region

End Class
End Namespace
