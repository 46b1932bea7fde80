' Hosts the applicant search tabs, and each tab added through AddNewTab gets its own SipAssTabPage
' in its content area, created in the onTabAdded override. Every page receives the assigned-items
' view given to the constructor, so its searches can check terms against that view. Double-clicks
' on any page come back through this control's ReferenceClick event. Pages are kept in
' m_tabCollection so that CloseAllTabs can signal each page's search to stop.
Imports IxsaLix.Controls
Imports SipServerComm

Public Class SipAssTabControl
    Inherits IxsaLix.Controls.SipTabControl

    Protected m_tabCollection As List(Of SipAssTabPage)
    Protected m_viewWithAssigned As SipStandardTreeView

    Public Delegate Sub ReferenceClickEventHandler(ByVal t As SipServerComm.UserAss.SipStdTerm)
    Public Event ReferenceClick As ReferenceClickEventHandler
    Public Sub New(ByVal viewWithAssigned As SipStandardTreeView)
        MyBase.New()
        m_viewWithAssigned = viewWithAssigned
        m_tabCollection = New List(Of SipAssTabPage)
    End Sub

    ''' <summary>
    ''' Incremented for every added tab; its string form is the first argument to AddTab, so each
    ''' new tab gets a distinct value.
    ''' </summary>
    Private mTabCnt As Integer = 0
    Public Function AddNewTab(ByVal inText As String) As SipAssTabPage

        mTabCnt = mTabCnt + 1

        If (inText.Length > 15) Then
            inText = inText.Substring(0, 15)
        End If

        'make tabs smaller so that there is enough space for the labels
        Dim newWidth As Integer = IxsaLix.Tools.Text.GetTextSize(inText, Me.Font).Width + 40
        ' Example: a label measuring 90 pixels gives 130; on a control 120 wide that becomes 110,
        ' which stays above the 100 floor.
        If newWidth >= Me.Width Then
            newWidth -= 20
        End If
        If newWidth < 100 Then
            newWidth = 100
        End If
        Me.AddTab(CStr(mTabCnt), inText, newWidth)
        If Not m_tabCollection.Contains(ActTab) Then
            m_tabCollection.Add(ActTab)
        End If

        Return ActTab
    End Function
    Public ReadOnly Property ActTab() As SipAssTabPage
        Get
            If MyBase.ActTab Is Nothing Then
                Return Nothing
            End If

            ' Relies on onTabAdded having placed the page as the first control of the tab's
            ' content area.
            Return CType(GetContentControl(MyBase.ActTab.Name).Controls(0), SipAssTabPage)
        End Get
    End Property

    Private Sub Tab_ReferenceClick(ByVal t As SipServerComm.UserAss.SipStdTerm)
        RaiseEvent ReferenceClick(t)
    End Sub

    Protected Overrides Sub onTabAdded(ByVal tab As IxsaLix.Controls.SipTabHeaderButton)
        MyBase.onTabAdded(tab)
        Dim cc As SipAssTabPage = New SipAssTabPage(tab, Me.Font)
        cc.ViewWithAssigned = m_viewWithAssigned
        AddHandler cc.ReferenceClick, AddressOf Tab_ReferenceClick
        GetContentControl(tab.Name).Controls.Add(cc)
        cc.SetFocus()
        m_tabCollection.Add(cc)
        MyBase.SetTabActive(tab, False)

    End Sub

    Public Sub CloseAllTabs()
        ' Only signals cancellation; the tabs remain, and a search already inside ExecuteSearch
        ' runs until it returns.
        For Each tab As SipAssTabPage In m_tabCollection
            tab.CancelSearch()

        Next
    End Sub
End Class
