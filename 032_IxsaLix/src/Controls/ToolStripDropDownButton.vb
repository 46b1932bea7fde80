' Provides a drop-down or split button for a ToolStrip. ToolStripDropDownButton hosts a
' ToolStripDropDownButtonControl and forwards its settings, item collection, image and events. The
' host's enums reach the control by numeric value, so their numbers must match the control-side
' enums. ButtonStyle works as a preset that, for MenuItem, also sets DropDownStyle and FixedText.
' ToolStripDropDownButtonControl either uses the inherited background or fills a flat one from
' mouse state and FixedMStat, and borrows ToolStripButtonControl.DrawToolStripBorder for its
' border.
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Drawing.Design
Imports IxsaLix.Controls.Constants.Colors

Namespace Controls
Public Class ToolStripDropDownButton
    Inherits ToolStripControlHost

    Public Event Click(sender As Object, e As EventArgs)
    Public Event CheckClicked(sender As Object, e As ToolStripItemClickedEventArgs)

    Sub New()
        MyBase.New(New ToolStripDropDownButtonControl)
    End Sub

    ''' <summary>
    ''' These values are converted into control-side enums with CType, which maps by number, so each
    ''' value must match its counterpart there.
    ''' </summary>
    Enum SipToolButtonStyle
        MenuItem = 1
        ToolItem = 2
    End Enum

    Enum SipToolButtonBGStyle
        flat = 1
        style = 2
    End Enum

    Enum SipDropDownButtonStyle
        DropDownButton = 1
        SplitButton = 2
    End Enum

    Private WithEvents orgCtrl As ToolStripDropDownButtonControl

    Protected Overrides Sub OnSubscribeControlEvents(ByVal control As Control)
        ' Captures the hosted control for the property wrappers and the WithEvents handlers; the
        ' arrow starts shown, matching the ToolItem default of meButtonStyle.
        orgCtrl = DirectCast(control, ToolStripDropDownButtonControl)
        orgCtrl.ShowArrow = True
    End Sub

    Public Property ShowImage As Boolean
        Get
            Return orgCtrl.ShowImage
        End Get
        Set(value As Boolean)
            orgCtrl.ShowImage = value
        End Set
    End Property

    Public Property ShowCheck As Boolean
        Get
            Return orgCtrl.ShowCheck
        End Get
        Set(value As Boolean)
            orgCtrl.ShowCheck = value
        End Set
    End Property

    Private meButtonStyle As SipToolButtonStyle = SipToolButtonStyle.ToolItem
    Property ButtonStyle As SipToolButtonStyle
        Get
            Return meButtonStyle
        End Get
        Set(value As SipToolButtonStyle)
            meButtonStyle = value
            ' MenuItem hides the arrow and forces a plain drop-down with fixed text. Switching
            ' back to ToolItem restores only the arrow and leaves DropDownStyle and FixedText as
            ' MenuItem set them.
            If meButtonStyle = SipToolButtonStyle.MenuItem Then
                orgCtrl.ShowArrow = False
                DropDownStyle = SipDropDownButtonStyle.DropDownButton
                FixedText = True

            Else
                orgCtrl.ShowArrow = True
            End If
        End Set
    End Property

    Property DropDownStyle As SipDropDownButtonStyle
        Get
            Return CType(orgCtrl.DropDownStyle, SipDropDownButtonStyle)
        End Get
        Set(value As SipDropDownButtonStyle)
            ' Converted by number into SipDropDownButton's enum, so DropDownButton = 1 and
            ' SplitButton = 2 must line up with its members.
            orgCtrl.DropDownStyle = CType(value, SipDropDownButton.SipDropDownButtonStyle)
            orgCtrl.Refresh()
        End Set
    End Property

    Property FixedText As Boolean
        Get
            Return orgCtrl.FixedText
        End Get
        Set(value As Boolean)
            orgCtrl.FixedText = value
            orgCtrl.Refresh()
        End Set
    End Property

    Property BackGroundStyle As SipToolButtonBGStyle
        Get
            Return CType(orgCtrl.BackGroundStyle, SipToolButtonBGStyle)
        End Get
        Set(value As SipToolButtonBGStyle)
            ' flat and style keep their numbers 1 and 2 on the control side, so the cast picks the
            ' same-named member.
            orgCtrl.BackGroundStyle = CType(value, ToolStripDropDownButtonControl.SipToolButtonBGStyle)
            orgCtrl.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Returns the control's own collection, so items added here appear in the button's menu.
    ''' </summary>
    Public ReadOnly Property Items As ToolStripItemCollection
        Get
            Return orgCtrl.Items
        End Get
    End Property

    Public Property ButtonImage As Image
        Get
            Return orgCtrl.Image
        End Get
        Set(value As Image)
            orgCtrl.Image = value
        End Set
    End Property

    Private Sub orgCtrl_CheckClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles orgCtrl.CheckClicked
        ' Passes the control's sender through unchanged, unlike Click, which substitutes this
        ' host.
        RaiseEvent CheckClicked(sender, e)
    End Sub

    Private Sub orgCtrl_Click(sender As Object, e As EventArgs) Handles orgCtrl.Click
        RaiseEvent Click(Me, e)
    End Sub

End Class


Public Class ToolStripDropDownButtonControl
    Inherits SipDropDownButton

    Enum SipToolButtonBGStyle
        flat = 1
        style = 2
        ' Other parts' names: style draws the background without a border, flat only on hover.
        WithoutBorder = style
        ReportLight = style
        TransparentOnMouseEnter = flat
    End Enum

    ''' <summary>
    ''' The default, style, means the inherited background drawing is used.
    ''' </summary>
    Private meBGStyle As SipToolButtonBGStyle = SipToolButtonBGStyle.style

    Private meIsForToolStrip As Boolean = True

    Protected Overrides Sub MouseLeft()
        Me.Refresh()
    End Sub

    Property IsForToolStrip As Boolean
        Get
            Return meIsForToolStrip
        End Get
        Set(value As Boolean)
            meIsForToolStrip = value
        End Set
    End Property

    Property BackGroundStyle As SipToolButtonBGStyle
        Get
            Return meBGStyle
        End Get
        Set(value As SipToolButtonBGStyle)
            meBGStyle = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Image so that every assignment repaints. Code holding a base-class
    ''' reference reaches the base member instead.
    ''' </summary>
    Public Shadows Property Image As Image
        Get
            Return meImage
        End Get
        Set(value As Image)
            meImage = value
            Me.Refresh()
        End Set
    End Property

    Protected Overrides Sub DrawBackGround(ByVal g As System.Drawing.Graphics, Optional ByVal border As Integer = 1)
        If meBGStyle = SipToolButtonBGStyle.style Then
            MyBase.DrawBackGround(g, 0)
        Else
            ' The pressed or hovered look comes either from real mouse state or from FixedMStat,
            ' so a caller can pin the button in either state.
            Dim isDown As Boolean = mDown Or FixedMStat = Constants.MouseState.down
            Dim isHover As Boolean = mHover Or FixedMStat = Constants.MouseState.hover

            If isDown Then
                Using b As New SolidBrush(Constants.Colors.Menu.MDOWN)
                    g.FillRectangle(b, Me.ClientRectangle)
                End Using
            ElseIf isHover Then
                Using b As New SolidBrush(Constants.Colors.Menu.MHOVER)
                    g.FillRectangle(b, Me.ClientRectangle)
                End Using
            Else
                ' The idle fill is the parent's BackColor, replaced by FixedBackColor unless that
                ' is Transparent. With no parent and no fixed color, it stays Transparent.
                Dim bColor As Color = Color.Transparent
                If Not Me.Parent Is Nothing Then bColor = Me.Parent.BackColor
                If FixedBackColor <> Color.Transparent Then
                    bColor = FixedBackColor
                End If

                ' In design mode the idle background is left unfilled.
                If Not Me.DesignMode Then
                    Using b As New SolidBrush(bColor)
                        g.FillRectangle(b, Me.ClientRectangle)
                    End Using
                End If
            End If

        End If
    End Sub

    Protected Overrides Sub DrawBorder(g As Graphics)
        ' Uses the same state rule as DrawBackGround so border and fill agree;
        ' ToolStripButtonControl passes mDown and mHover alone.
        Dim isDown As Boolean = mDown Or FixedMStat = Constants.MouseState.down
        Dim isHover As Boolean = mHover Or FixedMStat = Constants.MouseState.hover
        ToolStripButtonControl.DrawToolStripBorder(Me, g, isDown, isHover, meIsForToolStrip)
    End Sub

    Protected Overrides Sub DrawForeground(g As Graphics)
        If Not meImage Is Nothing Then
            'Assuming that the image is same on both drop down button or split button
            Dim imgY As Integer = Me.Height / 2 - Image.Height / 2
            ' The text is offset past the image plus a 2-pixel gap, and the image is drawn
            ' afterwards at x 2, over the start of that area.
            DrawText(g, meImage.Width + 2)
            g.DrawImage(meImage, 2, imgY, meImage.Width, meImage.Height)
        Else
            MyBase.DrawForeground(g)
        End If
    End Sub

End Class

End Namespace
