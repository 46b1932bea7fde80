Namespace Forms
''' <summary>
''' The members of SipSimpleForm that its windows' hosts call: the key state of the window and
''' showing the window under a host.
''' </summary>
Partial Public Class SipSimpleForm

    ''' <summary>
    ''' The keys held down on this window, e.g. KeyInput.ContainsKey(Ctrl) while Ctrl is down.
    ''' </summary>
    Public ReadOnly Property KeyInput() As SipFormKeyInput
        Get
            Return meKeyInput
        End Get
    End Property

    ''' <summary>
    ''' Puts the window under the form of parCtrl, as its MDI child where that form is an MDI
    ''' container, else as a window it owns. With doShow the window is shown; without, only a
    ''' window that is visible already is shown again under its new parent.
    ''' </summary>
    Public Sub ShowForm(ByVal parCtrl As Control, ByVal doShow As Boolean)
        Dim wasVisible As Boolean = Me.Visible
        Dim parForm As Form = Nothing

        If parCtrl IsNot Nothing Then parForm = parCtrl.FindForm
        If parForm IsNot Nothing AndAlso parForm IsNot Me Then
            If parForm.IsMdiContainer Then
                Me.MdiParent = parForm
            ElseIf Me.MdiParent Is Nothing Then
                Me.Owner = parForm
            End If
        End If

        If doShow Or wasVisible Then Me.Show()
    End Sub

End Class
End Namespace
