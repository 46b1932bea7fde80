' Builds a list row panel with a fixed height of 70. A 22-pixel strip at the top holds one cell
' per column, and a body panel fills the rest for subclass content. Cells come from the
' overridable CreateCellControl and are named by column index, which is how GetCellControl finds
' them. Each control added to the row, and to any of its descendants, gets mouse and key handlers.
' These handlers re-raise input as row events that carry the control the input came from. SetInfo
' is an empty hook that subclasses fill in.
Imports IxsaLix.Controls.Constants

Namespace Controls
    Public Class SipListRow
        Inherits Panel


        Public Index As Long = 0
        Public IsUsed As Boolean = False
        Protected mCellPanel As New Panel
        Protected mBodyPanel As New Panel

        Public Sub New()
            Height = 70
            BackColor = Color.FromArgb(255, 220, 220, 220)

            mCellPanel.Height = 22
            mCellPanel.Dock = DockStyle.Top
            mBodyPanel.Dock = DockStyle.Fill
            ' Both inner panels copy the row colour, so the strips show no visible seam.
            mCellPanel.BackColor = Me.BackColor
            mBodyPanel.BackColor = Me.BackColor
            ' The fill body is added before the top strip, so the strip docks first and the body
            ' takes the remaining height. Both adds also fire ControlAdded, which wires their
            ' handlers.
            Controls.Add(mBodyPanel)
            Controls.Add(mCellPanel)
        End Sub

        Public Event RowMouseDown(ByVal row As SipListRow, ByVal srcCtrl As Control, ByVal e As System.Windows.Forms.MouseEventArgs)
        Public Event RowKeyDown(ByVal sender As Object, ByVal srcCtrl As Control, ByVal e As KeyEventArgs)
        Public Event RowKeyUp(ByVal sender As Object, ByVal srcCtrl As Control, ByVal e As KeyEventArgs)

        Public Overridable Sub SetInfo(ByVal ifo As SipRowInfo)

        End Sub
        Public Overridable Sub InitCells(ByVal ciLst As Dictionary(Of Long, SipColumnInfo))
            For Each ci As SipColumnInfo In ciLst.Values
                mCellPanel.Controls.Add(CreateCellControl(ci))
                ' Moving each new cell to index 0 leaves the earlier cells at higher indices,
                ' which dock first. As a result, cells run left to right in the dictionary's
                ' enumeration order instead of reversed.
                mCellPanel.Controls.SetChildIndex(mCellPanel.Controls(ci.Index.ToString), 0)
            Next
        End Sub
        Public Function GetCellControl(ByVal idx As Long) As Control
            ' The lookup is by control name, which is the column index as text. If no cell has
            ' that name, Nothing is returned.
            Return mCellPanel.Controls(idx.ToString())
        End Function
        ''' <summary>
        ''' The width comes from the column info. The name must be the index string, because
        ''' InitCells and GetCellControl look cells up by that name.
        ''' </summary>
        Protected Overridable Function CreateCellControl(ByVal ci As SipColumnInfo)
            Dim retLabel As New Label
            retLabel.Width = ci.Width
            retLabel.Dock = DockStyle.Left
            retLabel.Name = ci.Index.ToString
            retLabel.TextAlign = ContentAlignment.MiddleCenter
            retLabel.Font = New Font("Verdana", 9.0!, FontStyle.Regular)
            Return retLabel
        End Function
        ''' <summary>
        ''' Returns -1 while the row is detached; otherwise returns the row's z-order index among
        ''' its parent's controls.
        ''' </summary>
        Public ReadOnly Property ZPosition() As Integer
            Get                
                If Parent Is Nothing Then
                    Return -1
                Else
                    Return Parent.Controls.GetChildIndex(Me)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Body content added here is hooked by the ControlAdded chain, so its input also reaches
        ''' the row events.
        ''' </summary>
        Protected Sub AddControl(ByVal ctrl As Control)
            mBodyPanel.Controls.Add(ctrl)
        End Sub


        ''' <summary>
        ''' This handles the row's own MouseDown and every hooked descendant's MouseDown, so sender
        ''' is the control that was actually clicked.
        ''' </summary>
        Private Sub Ctrl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            RaiseEvent RowMouseDown(Me, CType(sender, Control), e)
        End Sub

        ''' <summary>
        ''' Key presses on the row itself report the row as the source control.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyDown(e)
            RaiseEvent RowKeyDown(Me, Me, e)
        End Sub

        Private Sub Ctrl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            RaiseEvent RowKeyUp(Me, CType(sender, Control), e)

        End Sub

        Private Sub Ctrl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            RaiseEvent RowKeyDown(Me, CType(sender, Control), e)
        End Sub

        ''' <summary>
        ''' Each added control gets this same handler for its own ControlAdded, so controls nested
        ''' at any depth are hooked as soon as they are added.
        ''' </summary>
        Private Sub Ctrl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
            AddHandler e.Control.ControlAdded, AddressOf Ctrl_ControlAdded
            AddHandler e.Control.MouseDown, AddressOf Ctrl_MouseDown
            AddHandler e.Control.KeyDown, AddressOf Ctrl_KeyDown
            AddHandler e.Control.KeyUp, AddressOf Ctrl_KeyUp
        End Sub
    End Class
End Namespace
