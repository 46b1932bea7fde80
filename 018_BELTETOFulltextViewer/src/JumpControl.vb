' A composite control that ties one document part to a shared Jump object through a check box, a
' text button and a radio button. The check box and the Jump show flag for the part (ShowAbstract,
' ShowClaim or ShowDescription) follow each other in both directions. The radio button shows and
' sets Jump.SelDoc, and the button calls Jump.JumpTo for the part. Setting Part or Jump refreshes
' the check box, and every size change redoes the layout.
Imports IxsaLix
Imports IxsaLix.Controls

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class JumpControl
  Inherits Control

  Protected WithEvents m_jump As Jump
  Protected m_p As Parts
  Protected WithEvents m_check As LngSelect.LocalisedControls.CheckBox
  ''' <summary>
  ''' True only while SetChecked writes the check box, so the CheckedChanged it raises does not
  ''' write the same value back into Jump.
  ''' </summary>
  Protected m_changeChecked As Boolean
  Protected WithEvents m_radio As LngSelect.LocalisedControls.RadioButton
  Protected WithEvents m_button As LngSelect.LocalisedControls.SipSimpleButton

  Public Property Part() As Parts
    Get
      Return Me.m_p
    End Get
    Set(ByVal value As Parts)
      Me.m_p = value
      Me.SetChecked()
      Me.SetText()
    End Set
  End Property

  Public Property Jump() As Jump
    Get
      Return Me.m_jump
    End Get
    Set(ByVal value As Jump)
      Me.m_jump = value
      Me.SetChecked()
    End Set
  End Property

  Public Overrides Property Text() As String
    Get
      Return MyBase.Text
    End Get
    Set(ByVal value As String)
      Me.m_button.Text = value
      MyBase.Text = value
    End Set
  End Property

  ''' <summary>
  ''' m_button is created before anything else because the Text setter writes to it.
  ''' </summary>
  Sub New()
    Me.m_button = New LngSelect.LocalisedControls.SipSimpleButton
    Me.m_button.Text = Me.Text
    Me.m_button.TextAlign = SipSimpleButton.SipButtonTextAlign.MiddleLeft
    Controls.Add(Me.m_button)

    Me.m_check = New LngSelect.LocalisedControls.CheckBox
    Me.m_check.ImageAlign = ContentAlignment.MiddleRight
    Controls.Add(Me.m_check)

    Me.m_radio = New LngSelect.LocalisedControls.RadioButton
    Me.m_radio.ImageAlign = ContentAlignment.MiddleRight
    Controls.Add(Me.m_radio)

    ' The radio button is brought to the front last because it overlaps the right end of the
    ' button and must stay clickable.
    Me.m_check.BringToFront()
    Me.m_button.BringToFront()
    Me.m_radio.BringToFront()
    Me.DoLayout()
  End Sub
  ''' <summary>
  ''' Example with width 100 and height 20: the check box is at x 0 with width 15, the button is at
  ''' x 15 with width 85, and the radio button is at (81, 6) with size 17 by 11, on top of the
  ''' button.
  ''' </summary>
  Protected Sub DoLayout()
    Dim w, h As Integer
    w = Me.Width
    h = Me.Height

    Me.m_check.Location = New Point(0, 1)
    Me.m_check.Size = New Size(15, h)

    Me.m_button.Location = New Point(15, 0)
    Me.m_button.Size = New Size(w - 15, h)

    Me.m_radio.Location = New Point(w - 19, 6)
    Me.m_radio.Size = New Size(17, h - 9)
  End Sub

  Protected Sub SetChecked()
    ' Part may be set before Jump, so this can return early; the Jump setter calls it again once
    ' Jump is assigned.
    If Me.m_jump Is Nothing Then Return
    Me.m_changeChecked = True
    If Me.m_p = Parts.abstract Then
      Me.m_check.Checked = Me.m_jump.ShowAbstract
    End If

    If Me.m_p = Parts.claim Then
      Me.m_check.Checked = Me.m_jump.ShowClaim
    End If

    If Me.m_p = Parts.description Then
      Me.m_check.Checked = Me.m_jump.ShowDescription
    End If
    Me.m_changeChecked = False
  End Sub
  Protected Sub UpdateChecked()
    If Me.m_changeChecked = True Then Return

    ' The title part has no show flag, so for title nothing is written.
    If Me.m_p = Parts.abstract Then
      Me.m_jump.ShowAbstract = Me.m_check.Checked
    End If

    If Me.m_p = Parts.claim Then
      Me.m_jump.ShowClaim = Me.m_check.Checked
    End If

    If Me.m_p = Parts.description Then
      Me.m_jump.ShowDescription = Me.m_check.Checked
    End If
  End Sub
  Protected Sub SetText()
    Select Case Me.m_p
      ' Title sets no text, so the control keeps its previous caption.
      Case Parts.title
      Case Parts.abstract
        Me.Text = "Abstract"
      Case Parts.claim
        Me.Text = "Claim"
      Case Parts.description
        Me.Text = "Description"
    End Select
  End Sub

  Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
    MyBase.OnSizeChanged(e)
    Me.DoLayout()
  End Sub

  Private Sub m_jump_selDocChanged() Handles m_jump.selDocChanged
    ' The radio button is checked only when SelDoc equals this control's part; otherwise it is
    ' cleared.
    Me.m_radio.Checked = Me.m_jump.SelDoc = Me.m_p
  End Sub

  Private Sub m_radio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_radio.CheckedChanged
    ' Only checking the radio button writes SelDoc; unchecking leaves SelDoc as it is.
    If Me.m_radio.Checked Then
      Me.m_jump.SelDoc = Me.m_p
    End If
  End Sub

  Private Sub m_jump_showAbstractChanged() Handles m_jump.showAbstractChanged
    Me.SetChecked()
  End Sub

  Private Sub m_jump_showClaimChanged() Handles m_jump.showClaimChanged
    Me.SetChecked()
  End Sub

  Private Sub m_jump_showDescriptionChanged() Handles m_jump.showDescriptionChanged
    Me.SetChecked()
  End Sub

  Private Sub m_check_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_check.CheckedChanged
    Me.UpdateChecked()
  End Sub

  Private Sub m_button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_button.Click
    Me.m_jump.JumpTo(Me.m_p)
  End Sub

  Public Enum Parts
    title
    abstract
    claim
    description
  End Enum
End Class
