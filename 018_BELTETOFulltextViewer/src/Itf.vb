' Wraps a FulltextDialog window so that COM clients can drive it. A caller loads content with
' SetText, which fills the title, abstract, claim and description and enables the jump and schema
' controls, or with SetRichControl, which puts raw text in the box and disables them; it then
' calls Show and finally Close. Events from the dialog are raised again as this class's own COM
' events. Because FormClosed sets m_dlg to Nothing, each method that uses the dialog first creates
' a new one if none exists.
Imports BELTETO.TextHighlighting
Imports BELTETO.TextHighlighting.Schema
<ComClass(Itf.ClassId, Itf.InterfaceId, Itf.EventsId)> _
Public Class Itf

    ''' <summary>
    ''' These are the fixed COM identities for the class, its interface and its event interface,
    ''' which ComClass uses. Changing them breaks clients that are already registered.
    ''' </summary>
    Public Const ClassId As String = "859CF3C8-8849-4d2a-92DF-772F40259EC1"
    Public Const InterfaceId As String = "D147E40B-5294-45c5-ACF3-BB2ADAF25617"
    Public Const EventsId As String = "22D6E2C0-1965-4c04-AAFF-2F267E585000"

    Public Sub New()
        Me.m_dlg = New FulltextDialog()
    End Sub

    Public Event PreviousDoc()
    Public Event DocNotRelevant()
    Public Event NextDoc()
    Public Event RefreshAbstract()
    Public Event RefreshClaim()
    Public Event RefreshDescription()
    Public Event DisableHighl()
    Public Event EnableHighl()

    ''' <summary>
    ''' Because the field is WithEvents, the Handles clauses below attach to whichever form is
    ''' assigned here. Reassigning it moves the handlers to the new form and detaches them from the
    ''' old one.
    ''' </summary>
    Protected WithEvents m_dlg As FulltextDialog


    Public Sub SetText(ByVal title As String, ByVal [abstract] As String, ByVal claim As String, ByVal description As String)
        Try
            If m_dlg Is Nothing Then
                m_dlg = New FulltextDialog()
            End If
            ' With StayFixed set, the current window keeps its text and its checkbox is disabled.
            ' A new dialog then takes over m_dlg, so the text goes to a separate window, and the
            ' old window's events are no longer forwarded.
            If m_dlg.StayFixed Then
                m_dlg.cbStayFixed.Enabled = False
                m_dlg = New FulltextDialog

            End If
            ' This undoes the disabling and editability that SetRichControl may have left on the
            ' same dialog.
            m_dlg.JumpToAbstract.Enabled = True
            m_dlg.JumpToClaim.Enabled = True
            m_dlg.JumpToDescription.Enabled = True
            m_dlg.cbEnableSchema.Enabled = True
            m_dlg.cmdEditSchema.Enabled = True
            m_dlg.ShRtfBox1.ReadOnly = True
            m_dlg.SetCompleteText(title, [abstract], claim, description)
        Catch ex As System.Exception
            Me.OnError(ex)
        End Try
    End Sub
    Public Sub SetRichControl(ByVal rtb As String, Optional ByVal txtChangeAble As Boolean = False)
        Try
            If m_dlg Is Nothing Then
                m_dlg = New FulltextDialog()
            End If
            Dim fText As New SearchFormattedTextWS
            m_dlg.Title = "BelteTo Viewer"
            fText.Text = rtb
            m_dlg.ShRtfBox1.FormattedText = fText
            m_dlg.JumpToAbstract.Enabled = False
            m_dlg.JumpToClaim.Enabled = False
            m_dlg.JumpToDescription.Enabled = False
            m_dlg.cbEnableSchema.Enabled = False
            m_dlg.cmdEditSchema.Enabled = False
            ' ReadOnly is only ever cleared here. Passing False keeps the dialog's earlier state,
            ' which SetText resets to read-only.
            If txtChangeAble Then
                m_dlg.ShRtfBox1.ReadOnly = False
            End If
        Catch ex As Exception
            Me.OnError(ex)
        End Try
    End Sub
    Public Sub HideHighlightingMenu()
        BELTETO.TextHighlighting.Schema.Default.HideDialog()
    End Sub
    ''' <summary>
    ''' There is no Try block, so exceptions reach the caller. The RTF is built from the shared
    ''' default schema without touching the dialog.
    ''' </summary>
    Public Function GetHightlightedRtf(ByVal pureStr As String) As String
        Dim searchFtext As New SearchFormattedText
        searchFtext.Text = pureStr
        searchFtext.HlSchema = BELTETO.TextHighlighting.Schema.Default
        Return searchFtext.GetRtf()

    End Function
    Public Sub Show(Optional ByVal highlDisabled As Boolean = False, Optional ByVal showModal As Boolean = False, Optional ByRef newTxt As String = "")
        Try
            If m_dlg Is Nothing Then
                m_dlg = New FulltextDialog()
            End If
            m_dlg.SetHlEnabled(Not highlDisabled)
            If showModal Then
                Dim dlg As FulltextDialog = m_dlg
                dlg.ShowDialog()

                newTxt = dlg.ShRtfBox1.Text
            Else
                m_dlg.Show()
                m_dlg.BringToFront()
                ' A minimized window would stay hidden even after BringToFront, so it is restored.
                If m_dlg.WindowState = FormWindowState.Minimized Then _
                    m_dlg.WindowState = FormWindowState.Normal
            End If

        Catch ex As System.Exception
            Me.OnError(ex)
        End Try
    End Sub

    Public Sub Close()
        Try
            If m_dlg Is Nothing Then
                m_dlg = New FulltextDialog()
            End If
            m_dlg.Close()
            ' If the form was shown, Close raises FormClosed, which may already have cleared
            ' m_dlg. That is why it is checked before Dispose.
            If (Not (m_dlg) Is Nothing) Then
                m_dlg.Dispose()
            End If
            If (Not (m_dlg) Is Nothing) Then
                m_dlg = Nothing
            End If

        Catch ex As System.Exception
            Me.OnError(ex)
        End Try
    End Sub


    Private Sub m_dlg_RefreshAbstract() Handles m_dlg.RefreshAbstract
        RaiseEvent RefreshAbstract()
    End Sub
    Private Sub m_dlg_RefreshClaim() Handles m_dlg.RefreshClaim
        RaiseEvent RefreshClaim()
    End Sub
    Private Sub m_dlg_RefreshDescription() Handles m_dlg.RefreshDescription
        RaiseEvent RefreshDescription()
    End Sub
    Private Sub m_dlg_EnableHighl() Handles m_dlg.EnableHighl
        RaiseEvent EnableHighl()
    End Sub
    ''' <summary>
    ''' Clearing the reference makes the next SetText, SetRichControl or Show create a fresh dialog.
    ''' </summary>
    Private Sub m_dlg_FormClosed() Handles m_dlg.FormClosed
        Me.m_dlg = Nothing
    End Sub

    ''' <summary>
    ''' Errors from the public methods are reported in a message box and not passed on to the COM
    ''' client.
    ''' </summary>
    Protected Sub OnError(ByVal ex As System.Exception)
        MsgBox(ex.Message, MsgBoxStyle.Critical, "Error in Fulltextviewer")
    End Sub
    Private Sub m_dlg_DocNotRelevant() Handles m_dlg.DocNotRelevant
        RaiseEvent DocNotRelevant()
    End Sub
    ''' <summary>
    ''' The host's handlers run synchronously and can load the next document before the window is
    ''' brought back to the front.
    ''' </summary>
    Private Sub m_dlg_NextDoc() Handles m_dlg.NextDoc
        RaiseEvent NextDoc()
        m_dlg.BringToFront()
    End Sub
    Private Sub m_dlg_PreviousDoc() Handles m_dlg.PreviousDoc
        RaiseEvent PreviousDoc()
        m_dlg.BringToFront()
    End Sub
    Private Sub m_dlg_DisableHighl() Handles m_dlg.DisableHighl
        RaiseEvent DisableHighl()
    End Sub
End Class
