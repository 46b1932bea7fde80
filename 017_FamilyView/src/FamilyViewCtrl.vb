''' -------------------------------------------------------------------
''' <summary>
''' Draws the families: a row per family (expand arrow, check box, representative document and the
''' number of its documents) and, for an open family, a row per visible document with its check
''' box and legal status. A click on a check box selects or deselects, a click on the arrow opens
''' or closes the family. The control takes the height of what it shows.
''' </summary>
''' -------------------------------------------------------------------
Public Class FamilyViewCtrl
    Inherits UserControl

    ''' <summary>
    ''' Each family header and each shown document row is 20 pixels high. A check box of 13 pixels
    ''' is centred in it with (20 - 13) \ 2 = 3, so the box starts 3 pixels below the top of its
    ''' row.
    ''' </summary>
    Private Const RowHeight As Integer = 20
    Private Const BoxSize As Integer = 13

    ''' <summary>
    ''' The setter replaces the list and redraws. Changes inside the list appear only at the next
    ''' Invalidate.
    ''' </summary>
    Private mFamilies As New List(Of Family)
    Private mShowFiled As Boolean
    Private mShowPublished As Boolean
    Private mShowTitle As Boolean
    Private mToolTip As New ToolTip
    ''' <summary>
    ''' This is the document whose title the tooltip shows. It is kept so that SetToolTip is called
    ''' only when the hovered document changes.
    ''' </summary>
    Private mToolTipDoc As Document = Nothing

    Public Sub New()
        ' OnPaint lays out and draws every row on each paint, so drawing goes through a buffer.
        ' ResizeRedraw repaints after a resize because the row widths follow the width.
        DoubleBuffered = True
        ResizeRedraw = True
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Families As List(Of Family)
        Get
            Return mFamilies
        End Get
        Set(ByVal value As List(Of Family))
            mFamilies = value
            Invalidate()
        End Set
    End Property

    Public Property ShowFiled As Boolean
        Get
            Return mShowFiled
        End Get
        Set(ByVal value As Boolean)
            ' The display options change only the text that GetDocText builds, so a redraw is
            ' enough.
            mShowFiled = value
            Invalidate()
        End Set
    End Property

    Public Property ShowPublished As Boolean
        Get
            Return mShowPublished
        End Get
        Set(ByVal value As Boolean)
            mShowPublished = value
            Invalidate()
        End Set
    End Property

    Public Property ShowTitle As Boolean
        Get
            Return mShowTitle
        End Get
        Set(ByVal value As Boolean)
            mShowTitle = value
            Invalidate()
        End Set
    End Property

#Region "Layout and painting"

    ''' <summary>
    ''' The document that stands for a family: its representative, else its first document.
    ''' </summary>
    Private Function GetRepraesentative(ByVal fam As Family) As Document
        ' The loop returns as soon as the representative is found, and the first document is kept
        ' as the fallback. A family with no documents gives Nothing, and its header then shows
        ' only the count.
        Dim first As Document = Nothing
        For Each doc As Document In fam.AllDocs
            If doc.DocId = fam.RepraesentDocId Then Return doc
            If first Is Nothing Then first = doc
        Next
        Return first
    End Function

    Private Function GetDocText(ByVal doc As Document) As String
        Dim txt As String = doc.CC & " " & doc.DocNo & " " & doc.Kd
        ' Date.MinValue counts as "no date". The published date, filed date and first short title
        ' are appended in that order, each after three spaces.
        If mShowPublished AndAlso doc.Published > Date.MinValue Then txt &= "   " & doc.Published.ToShortDateString
        If mShowFiled AndAlso doc.Filed > Date.MinValue Then txt &= "   " & doc.Filed.ToShortDateString
        If mShowTitle AndAlso doc.ShortTitle.Count > 0 Then txt &= "   " & doc.ShortTitle(0)
        Return txt
    End Function

    ''' <summary>
    ''' Sets the positions of the families and documents and the control's size.
    ''' </summary>
    Private Sub DoLayout()
        ' Layout runs on every paint and stores its positions on the Family and Document objects.
        ' The mouse handlers hit-test against those stored positions, so they use the layout of
        ' the last paint.
        Dim y As Integer = 0
        Dim w As Integer = Width
        ' The width follows the parent's client width less one vertical scroll bar, with a minimum
        ' of 100. For example, a parent 500 wide with a 17-pixel scroll bar gives 483.
        If Parent IsNot Nothing Then w = Math.Max(Parent.ClientSize.Width - SystemInformation.VerticalScrollBarWidth, 100)

        For Each fam As Family In mFamilies
            Dim famY As Integer = y
            fam.SetExpandPos(2, y + 2)
            fam.SelectionXValue = 22
            fam.SelectionYValue = y + (RowHeight - BoxSize) \ 2
            y += RowHeight
            For Each doc As Document In fam.AllDocs
                ' Only visible documents of an open family get a row. Every other document gets
                ' Height 0, which painting and the mouse handlers treat as "not shown".
                If fam.ShowAllMembers AndAlso doc.IsVisible Then
                    doc.XPos = 40
                    doc.YPos = y
                    doc.Width = w - 40
                    doc.Height = RowHeight
                    doc.SelectionXValue = 42
                    doc.SelectionYValue = y + (RowHeight - BoxSize) \ 2
                    y += RowHeight
                Else
                    doc.Height = 0
                End If
            Next
            ' The family's rectangle covers its header and its document rows. For example, an open
            ' family at y = 0 with two visible documents is 60 high.
            fam.SetPosition(0, famY)
            fam.SetSize(w, y - famY)
        Next

        ' The height is the sum of the rows, but never less than one row. Size is assigned only
        ' when it differs, so a paint that finds the layout unchanged does not resize the control
        ' again.
        If Width <> w OrElse Height <> Math.Max(y, RowHeight) Then Size = New Size(w, Math.Max(y, RowHeight))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        DoLayout()
        Dim g As Graphics = e.Graphics

        For Each fam As Family In mFamilies
            If fam.Hover Then
                Using b As New SolidBrush(SystemColors.ControlLight)
                    g.FillRectangle(b, fam.PosX, fam.PosY, fam.Width, fam.Height)
                End Using
            End If

            g.DrawImage(If(fam.ShowAllMembers, My.Resources.Arrow_Down, My.Resources.Arrow_Right), fam.ExpandX, fam.ExpandY, 16, 16)

            Dim anySel As Boolean = False
            For Each doc As Document In fam.AllDocs
                If doc.IsSelected Then anySel = True
            Next
            Dim state As VisualStyles.CheckBoxState = VisualStyles.CheckBoxState.UncheckedNormal
            ' The family box is unchecked when no document is selected. It is checked when
            ' Family.AllSelected is true, and mixed otherwise, for example when one of three
            ' documents is selected.
            If anySel Then state = If(fam.AllSelected, VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.MixedNormal)
            CheckBoxRenderer.DrawCheckBox(g, New Point(fam.SelectionXValue, fam.SelectionYValue), state)

            Dim rep As Document = GetRepraesentative(fam)
            ' The header text is the representative's text followed by the total in parentheses,
            ' for example "EP 1234567 B1   (5)".
            Dim famTxt As String = "(" & fam.CountTotal & ")"
            If rep IsNot Nothing Then famTxt = GetDocText(rep) & "   " & famTxt
            Using bold As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(g, famTxt, bold, New Point(40, fam.PosY + 3), ForeColor)
            End Using

            For Each doc As Document In fam.AllDocs
                ' Rows are spaced within the document row: the check box is at x 42, the status
                ' icon at 60 and the text at 80, all measured from the control's left edge.
                If doc.Height > 0 Then
                    CheckBoxRenderer.DrawCheckBox(g, New Point(doc.SelectionXValue, doc.SelectionYValue), If(doc.IsSelected, VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal))
                    g.DrawImage(GetLSImage(doc.Rs), doc.XPos + 20, doc.YPos + 2, 16, 16)
                    TextRenderer.DrawText(g, GetDocText(doc), Font, New Point(doc.XPos + 40, doc.YPos + 3), ForeColor)
                End If
            Next
        Next
    End Sub

    Private Function GetLSImage(ByVal ls As Integer) As Image
        ' Any status value not listed here gets the "not specified" icon.
        Select Case ls
            Case SipServerComm.LSType.Published
                Return My.Resources.RS_Published_20
            Case SipServerComm.LSType.Granted
                Return My.Resources.RS_Granted_20
            Case SipServerComm.LSType.Dead
                Return My.Resources.RS_Dead_20
            Case SipServerComm.LSType.Utility
                Return My.Resources.RS_Utility_20
            Case Else
                Return My.Resources.RS_NotSpec_20
        End Select
    End Function

#End Region

#Region "Mouse and keys"

    Private Shared Function InBox(ByVal x As Integer, ByVal y As Integer, ByVal p As Point, ByVal size As Integer) As Boolean
        ' The box is half-open, so a point on its right or bottom edge is outside it.
        Return p.X >= x AndAlso p.X < x + size AndAlso p.Y >= y AndAlso p.Y < y + size
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' Taking focus on a mouse down sends the following keys to OnKeyDown.
        Focus()
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' A left click on a family's arrow opens or closes it, on its check box selects or deselects
    ''' all its visible documents, on a document's row selects or deselects that document.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            For Each fam As Family In mFamilies
                ' The arrow is tested before the check box. Document rows are tested only for a
                ' family where neither was hit, and rows with Height 0 or clicks left of the row's
                ' X are ignored.
                If InBox(fam.ExpandX, fam.ExpandY, e.Location, 16) Then
                    fam.ShowAllMembers = Not fam.ShowAllMembers
                ElseIf InBox(fam.SelectionXValue, fam.SelectionYValue, e.Location, BoxSize) Then
                    ' When all documents are selected, the click deselects the visible ones;
                    ' otherwise it selects them. Hidden documents keep their state.
                    Dim sel As Boolean = Not fam.AllSelected
                    For Each doc As Document In fam.AllDocs
                        If doc.IsVisible Then doc.IsSelected = sel
                    Next
                    fam.IsSelected = sel
                Else
                    For Each doc As Document In fam.AllDocs
                        If doc.Height > 0 AndAlso e.Y >= doc.YPos AndAlso e.Y < doc.YPos + doc.Height AndAlso e.X >= doc.XPos Then
                            doc.IsSelected = Not doc.IsSelected
                        End If
                    Next
                End If
            Next
            ' Any left click redraws, and because the paint re-runs layout, an opened or closed
            ' family shows or hides its rows at once.
            Invalidate()
        End If
        MyBase.OnMouseClick(e)
    End Sub

    ''' <summary>
    ''' Marks the family under the mouse (Hover) and shows the title of the document under it.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Dim changed As Boolean = False
        Dim hoverDoc As Document = Nothing
        For Each fam As Family In mFamilies
            ' Hover depends only on the vertical position, so it covers the header and all rows of
            ' the family.
            Dim h As Boolean = e.Y >= fam.PosY AndAlso e.Y < fam.PosY + fam.Height
            If h <> fam.Hover Then
                fam.SetHover(h)
                changed = True
            End If
            For Each doc As Document In fam.AllDocs
                ' ShowToolTip is recomputed for every document on each move. Rows do not overlap,
                ' so at most one document matches.
                doc.ShowToolTip = h AndAlso doc.Height > 0 AndAlso e.Y >= doc.YPos AndAlso e.Y < doc.YPos + doc.Height
                If doc.ShowToolTip Then hoverDoc = doc
            Next
        Next
        If hoverDoc IsNot mToolTipDoc Then
            mToolTipDoc = hoverDoc
            ' A document without a title, or no document at all, clears the tooltip with an empty
            ' text.
            If hoverDoc IsNot Nothing AndAlso hoverDoc.Title.Count > 0 Then
                mToolTip.SetToolTip(Me, hoverDoc.Title(0))
            Else
                mToolTip.SetToolTip(Me, "")
            End If
        End If
        ' Only a change of hover is redrawn; a tooltip change does not need a repaint.
        If changed Then Invalidate()
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        For Each fam As Family In mFamilies
            fam.SetHover(False)
        Next
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    ''' <summary>
    ''' The handlers of KeyDown may change the selection, so the view is drawn again after them.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        Invalidate()
    End Sub

#End Region

End Class
