''' <summary>
''' Holds which document part is selected and whether the abstract, claim and description are shown,
''' and reports each change through events. Setting SelDoc always raises selDocChanged and then
''' OnJumpRequested, even when the value is unchanged. JumpTo raises only OnJumpRequested and leaves
''' the selection as it was. Each Show property raises its change event only when the new value
''' differs from the stored one, since its test with Not value holds only then. The selection starts
''' at the title and all three parts start shown. The class is hidden from COM, unlike Itf.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class Jump
    Protected m_selDoc As JumpControl.Parts = JumpControl.Parts.title
    Public Event selDocChanged()
    Public Event showAbstractChanged()
    Public Event showClaimChanged()
    Public Event showDescriptionChanged()
    Public Event OnJumpRequested(ByVal pos As JumpControl.Parts)

    Public Property SelDoc() As JumpControl.Parts
        Get
            Return m_selDoc
        End Get
        Set(ByVal value As JumpControl.Parts)
            m_selDoc = value
            RaiseEvent selDocChanged()
            RaiseEvent OnJumpRequested(m_selDoc)
        End Set
    End Property
    Public Sub JumpTo(ByVal p As JumpControl.Parts)
        RaiseEvent OnJumpRequested(p)
    End Sub
    Protected m_showAbstract As Boolean = True
    Public Property ShowAbstract() As Boolean
        Get
            Return m_showAbstract
        End Get
        Set(ByVal value As Boolean)
            If m_showAbstract = Not value Then
                m_showAbstract = value
                RaiseEvent showAbstractChanged()
            End If
        End Set
    End Property
    Protected m_showClaim As Boolean = True
    Public Property ShowClaim() As Boolean
        Get
            Return m_showClaim
        End Get
        Set(ByVal value As Boolean)
            If m_showClaim = Not value Then
                m_showClaim = value
                RaiseEvent showClaimChanged()
            End If
        End Set
    End Property
    Protected m_showDescription As Boolean = True
    Public Property ShowDescription() As Boolean
        Get
            Return m_showDescription
        End Get
        Set(ByVal value As Boolean)
            If m_showDescription = Not value Then
                m_showDescription = value
                RaiseEvent showDescriptionChanged()
            End If
        End Set
    End Property
End Class
