' Custom-drawn tree node and tree view: SipTreeNode paints its own row (background or selection
' gradient, plus-minus mark, connector lines, icon and text) when OnDrawNode is called, and
' SipTreeView does its own hit testing, expanding, collapsing and selecting from raw mouse events.
' The draw order matters, because DrawPlusMinus records the mark's edges and centre in the
' plusMinus fields. DrawLines and the DrawParentLines of child rows read those fields, and
' IsPlusMinusClick uses the right edge from the last paint. The view keeps its own SelectedNode,
' apart from the base TreeView selection, and nodes read it through IsSelected to pick their
' highlight and icon. Mouse down records the node, the button and the intended expand or collapse,
' and mouse up acts only when these still match.
Imports IxsaLix.WindowsAPI

Namespace Controls
Partial Public Class SipTreeNode
Inherits TreeNode

  ''' <summary>
  ''' Icon, text and full-row rectangles that every draw step and hit test works from; ContainsPoint
  ''' re-reads the row's Y from the base Bounds.
  ''' </summary>
  Protected meIconBounds As Rectangle
  Protected meTextBounds As Rectangle
  Protected meBounds As Rectangle
  ''' <summary>
  ''' When True, the plus-minus box outline is never drawn, although the plus or minus sign of a
  ''' node with children still is.
  ''' </summary>
  Private meSmallPoint As Boolean = False
  ''' <summary>
  ''' A childless node with this on gets the box outline and a 3x3 dot inside it; with this off it
  ''' gets neither.
  ''' </summary>
  Private meDrawSmallPoint As Boolean = True
  Private meForceSelection As Boolean = False
  Private meOnlyForceSelection As Boolean = False
  Private meAutoHandleText As Boolean = True
  Private meForeColor As Color = Color.Black
  Private meFont As Font = Nothing
  Private meText As String = ""
  ''' <summary>
  ''' Mark edges and centre from the most recent paint; 0 means nothing was recorded, which
  ''' DrawLines and IsPlusMinusClick rely on.
  ''' </summary>
  Private plusMinusBorderT As Integer = 0
  Private plusMinusBorderB As Integer = 0
  Private plusMinusBorderR As Integer = 0
  Private plusMinusMiddleX As Integer = 0

  Public Sub New()
    Init("", False)
  End Sub

  Public Sub New(ByVal inText As String)
    Init(inText, False)
  End Sub

  Public Sub New(ByVal inText As String, ByVal smallPoint As Boolean)
    Init(inText, smallPoint)
  End Sub

  ''' <summary>
  ''' Every constructor ends here; the font set here is the one DrawText paints with, not the base
  ''' node font.
  ''' </summary>
  Private Sub Init(ByVal inText As String, ByVal smallPoint As Boolean)
    Me.Text = inText
    Me.meFont = New Font("Verdana", 8.25!, FontStyle.Regular)
    Me.meSmallPoint = smallPoint
  End Sub

  Public Property OnlyForceSelection() As Boolean
    Get
      Return meOnlyForceSelection
    End Get
    Set(inVal As Boolean)
      meOnlyForceSelection = inVal
    End Set
  End Property

  Public Property ForceSelection() As Boolean
    Get
      Return meForceSelection
    End Get
    Set(inVal As Boolean)
      ' Only a real change repaints the row.
      If Me.meForceSelection <> inVal Then
        Me.meForceSelection = inVal
        Me.Refresh()
      End If
    End Set
  End Property

  Public Property AutoHandleText() As Boolean
    Get
      Return meAutoHandleText
    End Get
    Set(inVal As Boolean)
      meAutoHandleText = inVal
    End Set
  End Property

  Public Shadows Property Font() As Font
    Get
      Return meFont
    End Get
    Set(inVal As Font)
      meFont = inVal
      Refresh()
    End Set
  End Property

  Public Shadows Property Text() As String
    Get
      Return meText
    End Get
    Set(inVal As String)
      ' The base Text, which the TreeView itself uses, is only overwritten while it is empty or
      ' when AutoHandleText is on, but meText, which DrawText paints, is always updated. For
      ' example, with AutoHandleText off and base text "A", assigning "B" paints "B" while the
      ' base keeps "A".
      If MyBase.Text.Length = 0 Or AutoHandleText Then
        MyBase.Text = inVal
      End If
      Me.meText = inVal
      Refresh()
    End Set
  End Property

  Public Shadows Property ForeColor() As Color
    Get
      Return meForeColor
    End Get
    Set(inVal As Color)
      SetForeColor(inVal, True)
    End Set
  End Property

  Public Sub SetForeColor(ByVal inClr As Color, ByVal doRefresh As Boolean)
    meForeColor = inClr
    If doRefresh Then Refresh()
  End Sub

  Public Sub SetText(ByVal inText As String, ByVal changeOrgText As String)
    ' The Text setter may already change the base text; the flag forces that when AutoHandleText
    ' would not.
    Me.Text = inText
    If changeOrgText Then
      MyBase.Text = inText
    End If
  End Sub

  Public ReadOnly Property IsSelected() As Boolean
    Get
      If TreeView Is Nothing Then Return False
      ' Inside a SipTreeView the view's own SelectedNode decides, so the base TreeView selection
      ' does not count there.
      If TypeOf Me.TreeView Is SipTreeView Then
        Return (DirectCast(TreeView, SipTreeView).SelectedNode Is Me)
      Else
        Return TreeView.SelectedNode Is Me
      End If
    End Get
  End Property

  Public Sub OnDrawNode(ByVal g As System.Drawing.Graphics)
    ' Invisible nodes paint nothing.
    If Me.IsVisible = False Then Exit Sub

    ' The draw steps read the bounds rectangles, so SetBounds runs first; the mark fields are then
    ' zeroed so a row without a mark this pass leaves them at 0.
    SetBounds(g)
    plusMinusBorderT = 0
    plusMinusBorderB = 0
    plusMinusBorderR = 0
    plusMinusMiddleX = 0
    ' Background goes first so later layers sit on top, and DrawPlusMinus precedes DrawLines
    ' because the lines end at the mark's recorded edges; any failure is reported and the rest of
    ' the row is skipped.
    Try
      DrawBackGround(g)
      DrawPlusMinus(g)
      DrawLines(g)
      DrawIcon(g)
      DrawText(g)
    Catch ex As Exception
      Diagnostics.ErrorReporting.ReportError(ex)
    End Try
  End Sub

  Public Property DrawSmallPoint() As Boolean
    Get
      Return meDrawSmallPoint
    End Get
    Set(inVal As Boolean)
      meDrawSmallPoint = inVal
    End Set
  End Property

  Public Sub Refresh()
    If TreeView IsNot Nothing Then
      ' Starts one pixel left of and above the row, spans the whole control width and is 3 px
      ' taller, so the selection outline's edge pixels are repainted too.
      Dim rec As Rectangle = New Rectangle(meBounds.X - 1,
                                           meBounds.Y - 1,
                                           TreeView.Width,
                                           meBounds.Height + 3)
      TreeView.Invalidate(rec)
    End If
  End Sub

  Protected Overridable Function GetIconWidth() As Long
    Dim w As Long = 0
    Dim img As Image = GetIcon()
    If Not img Is Nothing Then
      w += img.Width
    End If
    Return w
  End Function

  Private Function GetIcon() As Image
    Try
      Dim ind As Integer = ImageIndex
      ' Selected or forced rows use SelectedImageIndex; a negative index, or one not below the
      ' image count, yields Nothing and no icon.
      If IsSelected Or ForceSelection Then ind = SelectedImageIndex
      If ind < 0 Then Return Nothing
      If Not TreeView Is Nothing Then
        If Not TreeView.ImageList Is Nothing Then
          If TreeView.ImageList.Images.Count > ind Then
            Return TreeView.ImageList.Images(ind)
          Else
            Return Nothing
          End If
        Else
          Return Nothing
        End If
      Else
        Return Nothing
      End If
    Catch ex As Exception
      Diagnostics.ErrorReporting.ReportError(ex)
      Return Nothing
    End Try
  End Function

  Protected Overridable Sub DrawIcon(ByVal g As System.Drawing.Graphics)
    If Me.meBounds.Width <= 0 Then Exit Sub
    If Me.meBounds.Height <= 0 Then Exit Sub

    Dim img As Image = GetIcon()
    If Not img Is Nothing Then
      Dim imgAdds As Integer
      ' Centres the image vertically, then lifts it 1 px, or 2 px when the icon area is taller
      ' than 16; e.g. icon height 20 and image 16 give 10 - 8 = 2, minus 2 = 0.
      imgAdds = (Me.meIconBounds.Height / 2) - (img.Height / 2)
      If Me.meIconBounds.Height > 16 Then
        imgAdds -= 2
      Else
        imgAdds -= 1
      End If
      g.DrawImage(img, Me.meIconBounds.X, Me.meIconBounds.Y + imgAdds)
    End If
  End Sub

  Public Function GetVerticleLinePos() As Integer
    Return Me.plusMinusMiddleX
  End Function

  Protected Overridable Sub DrawLines(ByVal g As System.Drawing.Graphics)
    Dim adds As Integer
    Dim startX As Integer = Me.meIconBounds.X
    Dim endx As Integer = startX - 5
    adds = CInt(Me.meBounds.Height / 2)
    Dim midY As Integer = adds + Me.meBounds.Y
    Dim clr As Color = Color.Gray
    Dim pn As New Pen(clr)
    ' The horizontal stub at mid-row runs from the mark's right edge, or from its centre if no
    ' mark was recorded, to the icon.
    If plusMinusBorderR > 0 Then
      endx = plusMinusBorderR
    Else
      endx = plusMinusMiddleX
    End If
    g.DrawLine(pn, endx, midY, startX, midY)
    pn.Dispose()

    endx = plusMinusMiddleX
    ' The upper segment runs from the mark's top, or from mid-row, up to the row top; the first
    ' root row has no node before it and no parent, so it gets none.
    If HasNodeBefore(Me) Or HasParent(Me) Then
      If plusMinusBorderT > 0 Then
        midY = plusMinusBorderT
      End If
      Using pnV As New Pen(clr)
        g.DrawLine(pnV, endx, midY, endx, Me.Bounds.Y)
      End Using
    End If

    ' The lower segment is drawn only when a sibling follows, so the last child's line stops at
    ' its mark.
    If HasNodeAfter(Me) Then
      If plusMinusBorderB > 0 Then
        midY = plusMinusBorderB
      End If
      Using pnB As New Pen(clr)
        g.DrawLine(pnB, endx, midY, endx, Me.Bounds.Bottom)
      End Using
    End If

    DrawParentLines(g, clr)
  End Sub

  ''' <summary>
  ''' For each ancestor that has a later sibling, draws that ancestor's vertical line through this
  ''' row at the x it recorded on its own last paint. Every ancestor must be a SipTreeNode for the
  ''' DirectCast to succeed.
  ''' </summary>
  Private Sub DrawParentLines(ByVal g As System.Drawing.Graphics, ByVal clr As Color)
    Dim Nde As SipTreeNode = DirectCast(Parent, SipTreeNode)
    Dim pn As Pen = New Pen(clr)
    Do While Not Nde Is Nothing
      If HasNodeAfter(Nde) Then
        Dim x As Integer = Nde.GetVerticleLinePos()
        g.DrawLine(pn, x, meBounds.Top, x, meBounds.Bottom)
      End If
      Nde = DirectCast(Nde.Parent, SipTreeNode)
    Loop
    pn.Dispose()
  End Sub

  Private Function HasParent(ByVal nde As SipTreeNode) As Boolean
    Return Not (nde.Parent Is Nothing)
  End Function

  Private Function HasNodeAfter(ByVal nde As SipTreeNode) As Boolean
    If Me.TreeView IsNot Nothing Then
      If Me.TreeView.Nodes.Count = 0 Then Return False
    End If
    If nde.NextNode Is Nothing Then
      Return False
    Else
      Return True
    End If
  End Function

  Private Function HasNodeBefore(ByVal nde As SipTreeNode) As Boolean
    If Me.TreeView IsNot Nothing Then
      If Me.TreeView.Nodes.Count = 0 Then Return False
      ' The first root node counts as having nothing before it, so no line is drawn above the top
      ' row.
      If nde Is Me.TreeView.Nodes(0) Then Return False
    End If
    If nde.PrevNode Is Nothing Then
      Return False
    Else
      Return True
    End If
  End Function

  Protected Overridable Sub DrawPlusMinus(ByVal g As System.Drawing.Graphics)
    If Me.meBounds.Width <= 0 Then Exit Sub
    If Me.meBounds.Height <= 0 Then Exit Sub

    ' The box outline is skipped for small-point nodes and for childless nodes with DrawSmallPoint
    ' off.
    Dim drawJoin As Boolean = True
    If Me.Nodes.Count < 1 And Not Me.meDrawSmallPoint Then drawJoin = False
    If Me.meSmallPoint Then drawJoin = False
    Dim y As Integer = Me.meBounds.Y
    Dim PosX As Integer = Me.meBounds.X

    ' Rows taller than 16 px centre the 16-px mark: height 20 gives y + 2, and height 21 also
    ' gives y + 2 because the Double-to-Integer conversion rounds 2.5 to even.
    If Me.meBounds.Height > 16 Then
      y += (Me.meBounds.Height - 16) / 2
    End If

    If drawJoin Then
      ' An 8x8 box filled with the back colour spans PosX+7..PosX+15 and y+4..y+12, with its
      ' corners left open by the shortened lines; its edges are stored for the lines and click
      ' tests.
      Using br As New SolidBrush(TreeView.BackColor)
        g.FillRectangle(br, PosX + 7, y + 4, 8, 8)
      End Using
      g.DrawLine(Pens.Gray, PosX + 8, y + 4, PosX + 14, y + 4)
      g.DrawLine(Pens.Gray, PosX + 7, y + 5, PosX + 7, y + 11)
      g.DrawLine(Pens.Gray, PosX + 15, y + 5, PosX + 15, y + 11)
      g.DrawLine(Pens.Gray, PosX + 8, y + 12, PosX + 14, y + 12)
      plusMinusBorderR = PosX + 15
      plusMinusBorderT = y + 4
      plusMinusBorderB = y + 12
    End If

    ' The horizontal bar alone means expanded, and the added vertical bar makes a plus when
    ' collapsed; the dot's edges only fill fields the box left at 0.
    If Me.Nodes.Count > 0 Then
      Dim pn As Pen = New Pen(Color.FromArgb(255, 41, 66, 114))
      g.DrawLine(pn, PosX + 9, y + 8, PosX + 13, y + 8)
      If Not Me.IsExpanded Then g.DrawLine(pn, PosX + 11, y + 6, PosX + 11, y + 10)
      pn.Dispose()
    ElseIf Me.meDrawSmallPoint Then
      g.FillRectangle(Brushes.Black, PosX + 10, y + 7, 3, 3)
      If plusMinusBorderR = 0 Then plusMinusBorderR = PosX + 13
      If plusMinusBorderT = 0 Then plusMinusBorderT = y + 7
      If plusMinusBorderB = 0 Then plusMinusBorderB = y + 10
    End If
    ' The centre is recorded even when nothing was drawn, since this row's and its descendants'
    ' vertical lines use it.
    plusMinusMiddleX = PosX + 11
  End Sub

  Protected Overridable Sub DrawBackGround(ByVal g As System.Drawing.Graphics)
    If Me.meBounds.Width <= 0 Then Exit Sub
    If Me.meBounds.Height <= 0 Then Exit Sub

    ' Highlights a real selection unless OnlyForceSelection is set, and always highlights a forced
    ' one; otherwise the row is wiped with the control's back colour.
    If (IsSelected And Not OnlyForceSelection) Or ForceSelection Then
      Dim c1, c2, c3, c4 As Color
      c1 = Color.FromArgb(255, 255, 255, 240)
      c2 = Color.FromArgb(255, 255, 255, 215)
      c3 = Color.FromArgb(255, 255, 254, 175)
      c4 = Color.FromArgb(255, 252, 254, 160)
      Dim rec As Rectangle = Me.GetSelBounds()
      RectangleFiller.FillRectangle(g, rec, c1, c2, c3, c4)
      Using selPn As New System.Drawing.Pen(Color.FromArgb(244, 225, 155))
        g.DrawRectangle(selPn, rec)
      End Using
    Else
      Using br As New SolidBrush(TreeView.BackColor)
        g.FillRectangle(br, Me.meBounds)
      End Using
    End If
  End Sub

  Protected Overridable Function GetSelBounds() As System.Drawing.Rectangle
    ' The highlight begins 2 px left of the icon, leaving the mark and lines to its left
    ' uncovered.
    Return New Rectangle(Me.meIconBounds.X - 2,
                        Me.meBounds.Y,
                        Me.meBounds.Width,
                        Me.meBounds.Height)
  End Function

  Protected Overridable Sub DrawText(ByVal g As System.Drawing.Graphics)
    If Me.meBounds.Width <= 0 Then Exit Sub
    If Me.meBounds.Height <= 0 Then Exit Sub

    Dim clr As Color = ForeColor
    ' A fully transparent colour such as Color.Empty falls back to black so the text stays
    ' visible.
    If clr.A = 0 Then clr = Color.Black
    Using br As New SolidBrush(clr), sf As New System.Drawing.StringFormat(StringFormatFlags.NoWrap)
      g.DrawString(Text, Font, br, Me.meTextBounds, sf)
    End Using
  End Sub

  Public Function IsPlusMinusClick(ByVal e As Windows.Forms.TreeNodeMouseClickEventArgs) As Boolean
    ' Any x left of the mark's right edge counts, indentation included; with no mark recorded the
    ' edge is 0 and no click qualifies.
    If e.X < plusMinusBorderR Then Return True
    Return False
  End Function

  Public Function IsImageClick(ByVal e As Windows.Forms.TreeNodeMouseClickEventArgs) As Boolean
    Return Me.meIconBounds.Contains(e.X, e.Y)
  End Function

  Public Function ContainsPoint(ByVal p As Point) As Boolean
    ' Rows shift when the tree scrolls or expands, so Y is resynced from the base Bounds before
    ' testing; all edges count as inside.
    Me.meBounds.Y = Bounds.Y
    If p.X >= Me.meBounds.X And p.X <= Me.meBounds.X + Me.meBounds.Width And p.Y >= Me.meBounds.Y And p.Y <= Me.meBounds.Y + Me.meBounds.Height Then Return True
    Return False
  End Function

  Private Function GetScrollPos(ByVal isVert As Boolean) As Integer
    Dim pos As Integer = 0
    Try
      Dim nBar As Integer = 0
      ' 1 asks for the vertical bar and 0 for the horizontal, as in Win32 GetScrollPos; any error
      ' is reported and yields 0.
      If isVert Then nBar = 1
      pos = User32.GetScrollPos(TreeView.Handle, nBar)
    Catch ex As Exception
      Diagnostics.ErrorReporting.ReportError(ex)
      pos = 0
    End Try
    Return pos
  End Function

End Class

Public Class SipTreeView
Inherits TreeView

  ''' <summary>
  ''' Chosen at mouse down and carried to mouse up, so the release only completes what the press
  ''' started.
  ''' </summary>
  Private Enum NodeAction
    None = 0
    Expand = 1
    Collapse = 2
  End Enum

  Public Event NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
  Private mNodeAct As NodeAction = NodeAction.None
  Private mDownNode As SipTreeNode = Nothing
  Private mDownButton As MouseButtons = MouseButtons.None

  Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
    Dim nde As SipTreeNode = Me.GetNodeAt(New Point(e.X, e.Y))
    ' Only a left press on the mark sets an action, chosen from the expand state at the moment of
    ' the press.
    mNodeAct = NodeAction.None
    If Not nde Is Nothing AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
      If nde.IsPlusMinusClick(GetTreeNodeMouseClickEventArgs(nde, e)) Then
        If nde.IsExpanded Then
          mNodeAct = NodeAction.Collapse
        Else
          mNodeAct = NodeAction.Expand
        End If
      End If
    End If
    MyBase.OnMouseDown(e)
    Me.mDownNode = Me.GetNodeAt(New Point(e.X, e.Y))
    mDownButton = e.Button
  End Sub

  Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseUp(e)
    Dim nde As SipTreeNode = Me.GetNodeAt(New Point(e.X, e.Y))
    If Not nde Is Nothing Then
      ' Acts only on release over the same node with the same button that went down. A left
      ' release on the mark applies the stored action if the state is unchanged, another left
      ' release selects, and the event is raised for any button.
      If nde Is mDownNode And e.Button = mDownButton Then
        If e.Button = Windows.Forms.MouseButtons.Left Then
          If nde.IsPlusMinusClick(GetTreeNodeMouseClickEventArgs(nde, e)) Then
            If mNodeAct = NodeAction.Expand And Not nde.IsExpanded Then
              nde.Expand()
            ElseIf mNodeAct = NodeAction.Collapse And nde.IsExpanded Then
              nde.Collapse()
            End If
          Else
            Me.OnSelectNode(nde)
          End If
        End If
        RaiseNodeMouseClick(nde, e)
      End If
    End If
  End Sub

  Protected Overridable Sub OnSelectNode(ByVal nde As SipTreeNode)
    ' The old and new rows are both repainted, so the old highlight disappears.
    Dim selNde As SipTreeNode = Me.SelectedNode
    Me.SelectedNode = nde
    If selNde IsNot Nothing Then selNde.Refresh()
    If nde IsNot Nothing Then nde.Refresh()
  End Sub

  Private meSelectedNode As SipTreeNode = Nothing
  ''' <summary>
  ''' Shadows the base property with its own field, leaving the base TreeView selection untouched.
  ''' </summary>
  Public Shadows Property SelectedNode() As SipTreeNode
    Get
      Return meSelectedNode
    End Get
    Set(inVal As SipTreeNode)
      meSelectedNode = inVal
    End Set
  End Property

  Private Sub RaiseNodeMouseClick(ByVal nde As SipTreeNode, ByVal inEventArgs As System.Windows.Forms.MouseEventArgs)
    RaiseEvent NodeMouseClick(Me, GetTreeNodeMouseClickEventArgs(nde, inEventArgs))
  End Sub

  Private Function GetTreeNodeMouseClickEventArgs(ByVal nde As SipTreeNode, ByVal inEventArgs As System.Windows.Forms.MouseEventArgs) As System.Windows.Forms.TreeNodeMouseClickEventArgs
    Return New TreeNodeMouseClickEventArgs(nde, inEventArgs.Button, inEventArgs.Clicks, inEventArgs.X, inEventArgs.Y)
  End Function

  Public Function GetNodeAt(ByVal p As System.Drawing.Point) As SipTreeNode
    Return GetNode(Me.Nodes, p)
  End Function

  Private Function GetNode(ByVal ndeCol As TreeNodeCollection, ByVal p As Point) As SipTreeNode
    ' Depth-first over all nodes, collapsed children included; the first row containing the point
    ' ends the search and yields Nothing if that node is invisible. Every node must be a
    ' SipTreeNode.
    Dim nde As SipTreeNode = Nothing
    For Each sNde As SipTreeNode In ndeCol
      If sNde.ContainsPoint(p) Then
        If sNde.IsVisible Then
          nde = sNde
        End If
        Exit For
      Else
        nde = GetNode(sNde.Nodes, p)
        If Not nde Is Nothing Then
          Exit For
        End If
      End If
    Next
    Return nde
  End Function

End Class
End Namespace
