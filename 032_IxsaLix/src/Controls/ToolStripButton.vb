' Hosts a ToolStripButtonControl inside a ToolStrip and gives it toolbar drawing. ToolStripButton
' captures the hosted control in OnSubscribeControlEvents and relays its Click with itself as
' sender. It also exposes the control's image and refreshes the control whenever the parent strip
' paints. ToolStripButtonControl replaces the inherited background and border painting, drawing
' borders through the shared DrawToolStripBorder, which ToolStripDropDownButtonControl also calls.
Imports System.Security.Permissions
Imports System.Drawing.Design
Imports IxsaLix.Controls.Constants.Colors

Namespace Controls
Public Class ToolStripButton
    Inherits ToolStripControlHost

    Public Event Click(sender As Object, e As EventArgs)

    Sub New()
        MyBase.New(New ToolStripButtonControl)
    End Sub


    ''' <summary>
    ''' Set only in OnSubscribeControlEvents. ButtonImage and MeParent_Paint read it, and WithEvents
    ''' binds orgCtrl_Click to whatever control is stored here.
    ''' </summary>
    Private WithEvents orgCtrl As ToolStripButtonControl

    Protected Overrides Sub OnSubscribeControlEvents(ByVal control As Control)
        orgCtrl = DirectCast(control, ToolStripButtonControl)
    End Sub

    Public Property ButtonImage As Image
        Get
            Return orgCtrl.Image
        End Get
        Set(value As Image)
            orgCtrl.Image = value
        End Set
    End Property

    Private Sub orgCtrl_Click(sender As Object, e As EventArgs) Handles orgCtrl.Click
        ' Raised with this host as sender rather than the inner control, so handlers receive the
        ' ToolStrip item.
        RaiseEvent Click(Me, e)
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal oldParent As ToolStrip, ByVal newParent As ToolStrip)
        MyBase.OnParentChanged(oldParent, newParent)
        ' Moves the Paint subscription to the new parent. The hosted control is then never
        ' refreshed by a strip it has left, and repeated parent changes leave no duplicate
        ' handler.
        If oldParent IsNot Nothing Then
            RemoveHandler oldParent.Paint, AddressOf Me.MeParent_Paint
        End If
        If newParent IsNot Nothing Then
            AddHandler newParent.Paint, AddressOf Me.MeParent_Paint
        End If

    End Sub

    Private Sub MeParent_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)

        ' Refreshes the hosted control each time the strip repaints, keeping its custom drawing
        ' over the strip's own painting.
        If Not orgCtrl Is Nothing Then
            orgCtrl.Refresh()
        End If
    End Sub

End Class

Public Class ToolStripButtonControl
    Inherits SipSimpleButton

    Private meIsForToolStrip As Boolean = True

    Protected Overrides Sub MouseLeft()
        ' Repaints once the pointer leaves so the hover border is cleared.
        Me.Refresh()
    End Sub

    Protected Overrides Sub DrawBackGround(ByVal g As System.Drawing.Graphics, Optional ByVal border As Integer = 1)
        ' Ignores the requested border and always passes 0 to the base drawing.
        MyBase.DrawBackGround(g, 0)
    End Sub

    Property IsForToolStrip As Boolean
        Get
            Return meIsForToolStrip
        End Get
        Set(value As Boolean)
            meIsForToolStrip = value
        End Set
    End Property

    Protected Overrides Sub DrawBorder(g As Graphics)
        DrawToolStripBorder(Me, g, mDown, mHover, meIsForToolStrip)
    End Sub

    ''' <summary>
    ''' Picks the border by state in priority order. Pressed draws an outer rectangle and an inner
    ''' one a pixel in, hover draws a single rectangle, and an idle control gets a gray outline only
    ''' when isForToolStrip is False. A ColorStyle other than blue, red or green draws nothing when
    ''' pressed or hovered.
    ''' </summary>
    Public Shared Sub DrawToolStripBorder(ctrl As SipSimpleButton, g As Graphics, isDown As Boolean, isHover As Boolean, isForToolStrip As Boolean)
        If isDown Then
            If ctrl.ColorStyle = ColorStyle.blue Then
                Using p1 As New Pen(Color.FromArgb(132, 163, 187)), p2 As New Pen(Color.FromArgb(170, 206, 225))
                    g.DrawRectangle(p1, 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                    g.DrawRectangle(p2, 1, 1, ctrl.Width - 3, ctrl.Height - 3)
                End Using
            ElseIf ctrl.ColorStyle = ColorStyle.red Then
                Using p1 As New Pen(Color.FromArgb(255, 140, 80)), p2 As New Pen(Color.FromArgb(255, 157, 120))
                    g.DrawRectangle(p1, 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                    g.DrawRectangle(p2, 1, 1, ctrl.Width - 3, ctrl.Height - 3)
                End Using
            ElseIf ctrl.ColorStyle = ColorStyle.green Then
                Using p1 As New Pen(Color.FromArgb(0, 191, 20)), p2 As New Pen(Color.FromArgb(0, 255, 60))
                    g.DrawRectangle(p1, 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                    g.DrawRectangle(p2, 1, 1, ctrl.Width - 3, ctrl.Height - 3)
                End Using
            End If

        ElseIf isHover Then
            If ctrl.ColorStyle = ColorStyle.blue Then
                Using p1 As New Pen(Color.FromArgb(72, 215, 251))
                    g.DrawRectangle(p1, 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                End Using
            ElseIf ctrl.ColorStyle = ColorStyle.red Then
                Using p1 As New Pen(Color.FromArgb(255, 140, 80))
                    g.DrawRectangle(p1, 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                End Using
            ElseIf ctrl.ColorStyle = ColorStyle.green Then
                Using p1 As New Pen(Color.FromArgb(0, 191, 20))
                    g.DrawRectangle(p1, 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                End Using
            End If

        ElseIf Not isForToolStrip Then

            g.DrawRectangle(Pens.Gray, 0, 0, ctrl.Width - 1, ctrl.Height - 1)

        End If
    End Sub

    Protected Overrides Sub DrawForeground(g As Graphics)
        If Not meImage Is Nothing Then
            DrawImage(g)
            ' With the image on the left, the text starts at the image width plus 2 pixels, for
            ' example 18 for a 16-pixel image; otherwise it starts at 0.
            If ImageAlign = SipButtonImageAlign.left Then
                DrawText(g, meImage.Width + 2)
            Else
                DrawText(g, 0)
            End If

        Else
            ' Without an image, the inherited foreground drawing is used unchanged.
            MyBase.DrawForeground(g)
        End If
    End Sub

End Class
End Namespace
