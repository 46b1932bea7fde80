' Exposes the shared view form in Glob through a narrow public surface. Init stores the user and
' server options in Glob, creates the document link browser and subscribes to the form's events.
' Each of those events is raised again unchanged by this class, so outside code only needs to
' subscribe here. The Update methods forward to the form only while it is visible.
Imports System.Windows.Forms
Imports SipServerComm
Imports IxsaLix.Types

Public Class Itf

  Public Event ButtonClick(ByVal t As ButtonClickType, actPat As SipPatentMember)
  Public Event SearchButtonClick(ByVal t As ButtonClickType, lst As Dictionary(Of Long, String))


  Public Event PatentChange(p As SipPatentMember)

  Public Event StartCleverSearch(docId As Long, memId As Long)

  Public Event MemStatChanged(memId As Long, stat As Long)

  Public Property Caption As String
    Get
      Return ""
    End Get
    Set(ByVal value As String)
      value = value
    End Set
  End Property

  ''' <summary>
  ''' Glob.FormView must already exist when Init runs, because handlers are attached to it here.
  ''' Glob.User must be assigned before the browser is created, since its Id is read there. Calling
  ''' Init again adds a second set of handlers, and each form event would then be raised twice.
  ''' </summary>
  Public Sub Init(inUser As User, inSvrOpt As ServerUserOptions)
    Glob.User = inUser
    Glob.ServerOptions = inSvrOpt
    Glob.DocLinkBrowser = DocumentLinkBrowser.FormDocumentLinkBrowser.GetInstance(Glob.User.Id, Glob.ServerOptions)

    AddHandler Glob.FormView.ButtonClick, AddressOf Form_ButtonClick
    AddHandler Glob.FormView.SearchButtonClick, AddressOf Form_SearchButtonClick

    AddHandler Glob.FormView.PatentChange, AddressOf Form_PatentChange

    AddHandler Glob.FormView.StartCleverSearch, AddressOf Form_StartCleverSearch
    AddHandler Glob.FormView.MemStatChanged, AddressOf Form_MemStatChanged
  End Sub

  Public ReadOnly Property Form As Form
    Get
      Return Glob.FormView
    End Get
  End Property

  Public ReadOnly Property Visible As Boolean
    Get
      Return Glob.FormView.Visible
    End Get
  End Property

  Public ReadOnly Property SelectedMemId As Long
    Get
      Return Glob.FormView.MemId
    End Get
  End Property

  Public Sub UpdateView(vp As ViewParameter)
    ' The form and the link browser are checked separately, so a hidden form still lets a visible
    ' browser refresh with vp.Patent.DocId.
    If Glob.FormView.Visible Then Glob.FormView.UpdateView(vp)
    If Glob.DocLinkBrowser.Visible Then Glob.DocLinkBrowser.ShowLinks(vp.Patent.DocId)
  End Sub

  Public Sub UpdateFamilyTable(loadFromServer As Boolean)
    If Glob.FormView.Visible Then Glob.FormView.UpdateFamilyTable(loadFromServer)
  End Sub

  Public Sub UpdateDocCmtStat()
    If Glob.FormView.Visible Then Glob.FormView.UpdateDocCmtStat()
  End Sub

  Public Sub UpdateNetComment(newCmt As String)
    If Glob.FormView.Visible Then
      Glob.FormView.UpdateComment(newCmt)
    End If
  End Sub

  Public Sub UpdateFullText()
    If Glob.FormView.Visible Then Glob.FormView.ReShowFullText()
  End Sub

  Public Sub SetKeyInput(inKeyInput As IxsaLix.Forms.SipFormKeyInput)
    Glob.FormView.KeyInput = inKeyInput
  End Sub

  ''' <summary>
  ''' Unlike the Update methods, this call and GetStat reach the form even when it is hidden.
  ''' </summary>
  Public Sub SetReadNotRel(memId As Long, isRead As Boolean, isNotRel As Boolean)
    Glob.FormView.SetReadNotRel(memId, isRead, isNotRel)
  End Sub


  ''' <summary>
  ''' The two ByRef flags are filled in by the form and returned to the caller.
  ''' </summary>
  Public Sub GetStat(ByRef isRead As Boolean, ByRef isNotRel As Boolean)
    Call Glob.FormView.GetStat(isRead, isNotRel)
  End Sub

  ''' <summary>
  ''' The click type and the patent are passed on as received, with no filtering.
  ''' </summary>
  Private Sub Form_ButtonClick(ByVal t As ButtonClickType, actPat As SipPatentMember)
    RaiseEvent ButtonClick(t, actPat)
  End Sub

  Private Sub Form_SearchButtonClick(ByVal t As ButtonClickType, lst As Dictionary(Of Long, String))
    RaiseEvent SearchButtonClick(t, lst)
  End Sub

  Private Sub Form_PatentChange(p As SipPatentMember)
    RaiseEvent PatentChange(p)
  End Sub

  Private Sub Form_StartCleverSearch(docId As Long, memId As Long)
    RaiseEvent StartCleverSearch(docId, memId)
  End Sub

  Private Sub Form_MemStatChanged(memId As Long, stat As Long)
    RaiseEvent MemStatChanged(memId, stat)
  End Sub

End Class
