' A single tab header that rebuilds its children whenever its active state changes. Inactive, it
' shows a flat button with the close button nested inside, except for the plus button, which gets
' none. Active, it shows a label with a painted outline and the close button at its right edge.
' Clicks on the flat button raise Activated and clicks on the close button raise Closing; the
' owning control decides what follows.
Imports Constants

Namespace Controls
Public Class SipTabHeaderButton
    Inherits Panel

    Public Event Activated(ByVal sender As SipTabHeaderButton)
    Public Event Closing(ByVal sender As SipTabHeaderButton)

    Public IsPlusButton As Boolean = False
    Private WithEvents mButton As New ToolStripButtonControl
    Private WithEvents mCloseButton As New ToolStripButtonControl
    Private WithEvents mActPanel As New Panel
    Private WithEvents mLabel As New Label
    Private mActive As Boolean = False

    Sub New(ByVal inText As String, ByVal inWidth As Integer, ByVal inCloseIcon As Image, ByVal isPlus As Boolean)
        Me.IsPlusButton = isPlus
        Me.Height = 24
        Me.Width = inWidth
        Me.Dock = DockStyle.Left

        mButton.Height = 20
        mButton.Text = inText
        mButton.Dock = DockStyle.Bottom
        mButton.IsForToolStrip = False

        mLabel.Text = inText
        mLabel.Dock = DockStyle.Fill
        mLabel.AutoSize = False
        mLabel.TextAlign = ContentAlignment.MiddleCenter

        mActPanel.Dock = DockStyle.Fill
        mActPanel.Controls.Add(mLabel)

        mCloseButton.Width = 17
        mCloseButton.Image = inCloseIcon
        mCloseButton.ColorStyle = Constants.Colors.ColorStyle.red

        ' Calls DoSetActive directly because mActive already starts False, so SetActive would exit
        ' early and no children would be built.
        DoSetActive(False)
    End Sub

    Property CloseIcon() As Image
        Get
            Return mCloseButton.Image
        End Get
        Set(ByVal value As Image)
            mCloseButton.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Position in the parent's control collection, or 0 when the button has no parent.
    ''' SipTabControl sorts header buttons by it when scrolling.
    ''' </summary>
    Public ReadOnly Property ZIndex() As Integer
        Get
            If Me.Parent IsNot Nothing _
                Then Return Me.Parent.Controls.GetChildIndex(Me) _
            Else Return 0
        End Get
    End Property

    ''' <summary>
    ''' Only MiddleCenter and MiddleLeft carry over to the flat button; other alignments change just
    ''' the label.
    ''' </summary>
    Public Sub SetTextAlign(ByVal a As ContentAlignment)
        mLabel.TextAlign = a
        If a = ContentAlignment.MiddleCenter Then
            mButton.TextAlign = SipSimpleButton.SipButtonTextAlign.center
        ElseIf a = ContentAlignment.MiddleLeft Then
            mButton.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        End If

    End Sub


    Public Sub SetActive(ByVal inIsActive As Boolean)
        If inIsActive = mActive Then Exit Sub
        DoSetActive(inIsActive)
    End Sub

    Private Sub DoSetActive(ByVal inIsActive As Boolean)
        mActive = inIsActive
        ' Detaches whichever child layout was showing without disposing it. The same close button
        ' moves between mActPanel and mButton, since adding a control to a new parent takes it out
        ' of its old one.
        Me.Controls.Clear()

        If mActive Then
            Me.Controls.Add(mActPanel)
            mActPanel.Controls.Add(mCloseButton)
            ' Index 0 puts the close button in front of the label that fills the panel.
            mActPanel.Controls.SetChildIndex(mCloseButton, 0)
            mCloseButton.FixedBackColor = Color.White
            mCloseButton.UseFixedBackColor = True

            Me.BackColor = Color.White
        Else
            Me.Controls.Add(mButton)
            If Not Me.IsPlusButton Then
                mButton.Controls.Add(mCloseButton)
                mCloseButton.UseFixedBackColor = False
            End If
            Me.BackColor = Color.Transparent
        End If
        UpdateCloseButtonSize()
    End Sub

    Public Property Active() As Boolean
        Get
            Return mActive
        End Get
        Set(ByVal value As Boolean)
            ' The setter raises Activated even when the state did not change, and for False as
            ' well as True.
            SetActive(value)
            RaiseEvent Activated(Me)
        End Set
    End Property

    Private Sub mButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mButton.Click
        RaiseEvent Activated(Me)
    End Sub

    ''' <summary>
    ''' Draws the left, top and right edges only, so the active tab stays open toward the body below
    ''' it. The right edge sits at Width - 1, the last pixel column.
    ''' </summary>
    Private Sub mLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mLabel.Paint
        e.Graphics.DrawLine(Pens.Gray, 0, 0, 0, mLabel.Height)
        e.Graphics.DrawLine(Pens.Gray, 0, 0, mLabel.Width, 0)
        e.Graphics.DrawLine(Pens.Gray, mLabel.Width - 1, 0, mLabel.Width - 1, mLabel.Height)
    End Sub

    Private Sub mButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mLabel.Resize, mButton.Resize
        UpdateCloseButtonSize()
    End Sub

    ''' <summary>
    ''' Right-aligns the close button in its current parent. Active in a 100 pixel tab, it sits at x
    ''' = 100 - 17 - 1 = 82 with height 23. Inactive, it sits at mButton.Width - 17 with height 18
    ''' for the 20 pixel button.
    ''' </summary>
    Private Sub UpdateCloseButtonSize()
        If mActive Then
            mCloseButton.Location = New Point(Me.Width - mCloseButton.Width - 1, 1)
            mCloseButton.Height = Me.Height - 1
        Else
            mCloseButton.Location = New Point(mButton.Width - mCloseButton.Width, 1)
            mCloseButton.Height = mButton.Height - 2
        End If
    End Sub

    Private Sub mCloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCloseButton.Click
        RaiseEvent Closing(Me)
    End Sub

    ''' <summary>
    ''' Shadows the Panel Text so the label and the flat button show the same caption; the base Text
    ''' is left untouched.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return mLabel.Text
        End Get
        Set(ByVal value As String)
            mLabel.Text = value
            mButton.Text = value
        End Set
    End Property

End Class
End Namespace
