' Hosts a tab strip. A top header panel holds SipTabHeaderButton controls docked left, a trailing
' "+" button and a right-docked arrow panel, above a bordered body panel with one content Panel
' per tab. Each tab is paired with its content panel by the tab's Name, which keys mContentList.
' Header clicks arrive through the buttons' Activated and Closing events: activation shows the
' matching content and hides the rest, and mTabHistory records activation order so that closing
' the active tab falls back to the most recently used one. Any change in tab count or size re-runs
' CheckTabHeaderWidth, which decides whether the scroll arrows are needed.
Imports Constants
Imports System.Drawing.Imaging

Namespace Controls
Public Class SipTabControl
    Inherits Panel
    Public Event TabActivated(ByVal tab As SipTabHeaderButton)
    Public Event TabAdded(ByVal tab As SipTabHeaderButton)
    Public Event TabClosing(ByVal tab As SipTabHeaderButton, ByRef cancel As Boolean)
    Public Event TabClosed(ByVal tab As SipTabHeaderButton)
    Private WithEvents mBtnBack As New ToolStripButtonControl
    Private WithEvents mBtnFrw As New ToolStripButtonControl
    Private mNavigatePanel As New Panel
    Private mHeaderPanel As New Panel
    Private mBodyPanel As New Panel

    ''' <summary>
    ''' Ordered from least to most recently activated. New tabs are inserted at the front, so they
    ''' are picked last when an active tab closes. The plus button is never stored.
    ''' </summary>
    Private mTabHistory As New List(Of SipTabHeaderButton)
    ''' <summary>
    ''' Content panels keyed by tab Name. Its Count is the tab count, because the plus button gets
    ''' no entry.
    ''' </summary>
    Private mContentList As New Dictionary(Of String, Control)
    Private mActContent As Control = Nothing
    Private mActTab As SipTabHeaderButton = Nothing
    Private mTabCloseIcon As Image = My.Resources.Close_13
    Private mPlusButton As SipTabHeaderButton = Nothing
    ''' <summary>
    ''' Counter used only to name tabs created by the plus button: "tab_1", "tab_2" and so on.
    ''' </summary>
    Private mTabIndex As Integer = 0

    Public Sub New()
        mHeaderPanel.Height = 24
        mHeaderPanel.Dock = DockStyle.Top
        mHeaderPanel.BackColor = Color.Transparent

        mBodyPanel.Dock = DockStyle.Fill
        mBodyPanel.BackColor = Color.White
        mBodyPanel.BorderStyle = BorderStyle.FixedSingle

        mNavigatePanel.Width = 20
        mNavigatePanel.Dock = DockStyle.Right
        mNavigatePanel.Visible = False

        mBtnBack.Image = My.Resources.ArrowLeft
        mBtnBack.Width = 10
        mBtnBack.Dock = DockStyle.Left

        mBtnFrw.Image = My.Resources.ArrowRight
        mBtnFrw.Width = 10
        mBtnFrw.Dock = DockStyle.Right

        mNavigatePanel.Controls.Add(mBtnBack)
        mNavigatePanel.Controls.Add(mBtnFrw)

        mHeaderPanel.Controls.Add(mNavigatePanel)

        ' Docked controls are laid out from the end of the collection backward. Adding the body
        ' first and the header second lets the header take its 24 pixel top strip before the body
        ' fills what remains.
        Controls.Add(mBodyPanel)
        Controls.Add(mHeaderPanel)

        ' The plus button exists from the start, so a freshly created control shows only "+" and
        ' no content.
        AddPlusButton()
    End Sub

    Property TabCloseIcon() As Image
        Get
            Return mTabCloseIcon
        End Get
        Set(ByVal value As Image)
            ' Pushes the new icon to every header button already present, the plus button
            ' included; buttons created later receive it through AddTabControl.
            mTabCloseIcon = value
            Dim ctrl As Control
            For Each ctrl In mHeaderPanel.Controls
                If TypeOf ctrl Is SipTabHeaderButton Then
                    CType(ctrl, SipTabHeaderButton).CloseIcon = mTabCloseIcon
                End If
            Next
        End Set
    End Property

    Public ReadOnly Property ActTab() As SipTabHeaderButton
        Get
            Return mActTab
        End Get
    End Property

    Public ReadOnly Property TabCount() As Integer
        Get
            ' Counts content panels, so the plus button is excluded.
            Return mContentList.Count()
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing instead of throwing for a name with no open tab.
    ''' </summary>
    Public Function GetContentControl(ByVal inName As String) As Control
        If mContentList.ContainsKey(inName) Then
            Return mContentList(inName)
        End If
        Return Nothing
    End Function

    Public Function AddTab(ByVal inName As String, ByVal inText As String, ByVal inWidth As Integer) As SipTabHeaderButton
        Return AddTab(inName, inText, inWidth, False)
    End Function
    ''' <summary>
    ''' Builds the header and content, re-pins the plus button, notifies and then re-measures. The
    ''' new tab is not activated here, and noEvent only suppresses TabAdded. inName must be unique
    ''' among open tabs, since Dictionary.Add throws on a key it already holds.
    ''' </summary>
    Public Function AddTab(ByVal inName As String, ByVal inText As String, ByVal inWidth As Integer, ByVal noEvent As Boolean) As SipTabHeaderButton
        Dim ret As SipTabHeaderButton = AddNewTab(inName, inText, inWidth)
        AddContentControl(inName)
        AddPlusButton()
        If Not noEvent Then
            onTabAdded(ret)
        End If
        CheckTabHeaderWidth()
        ' Placed at the front of the history, so an untouched new tab is the last fallback when
        ' the active tab closes.
        AddToHistoryFirst(ret)
        Return ret
    End Function

    Private Sub AddContentControl(ByVal inName As String)
        Dim ctrl As New Panel
        ctrl.Name = inName
        ctrl.BackColor = Color.Transparent
        ' Sized like the active content up front, because OnResize later resizes only the active
        ' panel.
        DoUpdateContentSize(ctrl)
        mBodyPanel.Controls.Add(ctrl)
        mContentList.Add(inName, ctrl)
    End Sub

    Private Function AddNewTab(ByVal inName As String, ByVal inText As String, ByVal inWidth As Integer) As SipTabHeaderButton
        Return AddTabControl(False, inName, inText, inWidth)
    End Function

    Private Sub AddPlusButton()
        If mPlusButton Is Nothing Then
            ' Created once; later calls only move it.
            mPlusButton = AddTabControl(True, "tabPlus", "+", 22)
        End If

        ' Each new tab is placed at child index 0, so pushing the plus button and then the
        ' navigation panel back to 0 keeps this order: navigation 0, plus 1, newest tab 2, older
        ' tabs above. Left docking runs from the highest index down, so the oldest tab sits
        ' leftmost, "+" follows the newest tab, and the arrows dock right.
        mHeaderPanel.Controls.SetChildIndex(mPlusButton, 0)
        mHeaderPanel.Controls.SetChildIndex(mNavigatePanel, 0)
    End Sub
    Private Function AddTabControl(ByVal isPlusButton As Boolean, ByVal inName As String, ByVal inText As String, ByVal inWidth As Integer) As SipTabHeaderButton
        Dim tab As New SipTabHeaderButton(inText, inWidth, mTabCloseIcon, isPlusButton)
        tab.Name = inName
        AddHandler tab.Activated, AddressOf Tab_Activated
        AddHandler tab.Closing, AddressOf Tab_Closing
        AddHandler tab.Resize, AddressOf Tab_Resize
        mHeaderPanel.Controls.Add(tab)
        mHeaderPanel.Controls.SetChildIndex(tab, 0)

        Return tab
    End Function

    ''' <summary>
    ''' Drops every plus-flagged button from the header; mPlusButton itself is not cleared.
    ''' </summary>
    Private Sub RemovePlusButton()
        Dim ctrl As Control
        For Each ctrl In mHeaderPanel.Controls
            If TypeOf ctrl Is SipTabHeaderButton _
                AndAlso CType(ctrl, SipTabHeaderButton).IsPlusButton Then
                mHeaderPanel.Controls.Remove(ctrl)
            End If
        Next
    End Sub
    Private Sub Tab_Resize(ByVal sender As Object, ByVal e As EventArgs)
        CheckTabHeaderWidth()
    End Sub

    ''' <summary>
    ''' Subscribers to TabClosing can set cancel through the ByRef argument. If they do, only the
    ''' width check runs.
    ''' </summary>
    Private Sub Tab_Closing(ByVal tab As SipTabHeaderButton)
        Dim cancel As Boolean = False
        RaiseEvent TabClosing(tab, cancel)
        If Not cancel Then
            ' Leaving the history first keeps SetLastTabActive from choosing the tab being closed.
            ' Removing the button from the header before that call keeps SetTabActive's loop away
            ' from it.
            RemoveFromHistory(tab)
            Dim content As Control = mContentList.Item(tab.Name)
            mHeaderPanel.Controls.Remove(tab)
            mBodyPanel.Controls.Remove(content)
            mContentList.Remove(tab.Name)
            ' Handlers are detached so the disposed button cannot call back into this control.
            RemoveHandler tab.Activated, AddressOf Tab_Activated
            RemoveHandler tab.Closing, AddressOf Tab_Closing
            RemoveHandler tab.Resize, AddressOf Tab_Resize

            ' Closing an inactive tab leaves the active one as it is. When the active tab closes
            ' and the history is empty, nothing becomes active and the body shows no content.
            If tab.Active Then
                mActTab = Nothing
                mActContent = Nothing
                SetLastTabActive()
            End If
            ' Raised before disposal, so subscribers can still read the tab's Name and properties.
            RaiseEvent TabClosed(tab)
            content.Dispose()
            tab.Dispose()
        End If
        CheckTabHeaderWidth()
    End Sub

    Private Sub Tab_Activated(ByVal tab As SipTabHeaderButton)
        ' A click on "+" adds a tab named from the counter, with empty text and width 100, but
        ' does not activate it. TabActivated is then raised with the plus button itself as the
        ' argument.
        If tab.IsPlusButton Then
            mTabIndex += 1
            AddTab("tab_" & mTabIndex.ToString, "", 100)
        Else
            ' False here because TabActivated is raised once below for both branches.
            SetTabActive(tab, False)
        End If
        RaiseEvent TabActivated(tab)
        CheckTabHeaderWidth()
        ' Moves the tab to the end of the history, marking it most recently used; the plus button
        ' is ignored.
        AddToHistory(tab)
    End Sub

    Private Sub AddToHistoryFirst(ByVal tab As SipTabHeaderButton)
        If tab.IsPlusButton Then
            Exit Sub
        End If
        mTabHistory.Insert(0, tab)
    End Sub

    Private Sub AddToHistory(ByVal tab As SipTabHeaderButton)
        If tab.IsPlusButton Then
            Exit Sub
        End If
        RemoveFromHistory(tab)
        mTabHistory.Add(tab)
    End Sub

    Private Sub RemoveFromHistory(ByVal tab As SipTabHeaderButton)
        If tab.IsPlusButton Then
            Exit Sub
        End If
        If mTabHistory.Contains(tab) Then
            mTabHistory.Remove(tab)
        End If
    End Sub

    ''' <summary>
    ''' The last history entry is the most recently activated open tab. This path raises
    ''' TabActivated itself, since no click started it.
    ''' </summary>
    Private Sub SetLastTabActive()
        If mTabHistory.Count > 0 Then
            SetTabActive(mTabHistory.Last, True)
        End If
    End Sub

    ''' <summary>
    ''' tab must be an open, non-plus tab in the header, because its Name is looked up in
    ''' mContentList without a check. The loop shows the matching content, brings it to the front
    ''' and hides every other tab's content. TabActivated fires inside the loop, so buttons later in
    ''' the collection are still in their old state when subscribers run.
    ''' </summary>
    Protected Sub SetTabActive(ByVal tab As SipTabHeaderButton, ByVal bRaiseEvent As Boolean)
        Dim ctrl As Control
        For Each ctrl In mHeaderPanel.Controls
            If TypeOf ctrl Is SipTabHeaderButton Then
                If ctrl Is tab Then
                    CType(ctrl, SipTabHeaderButton).SetActive(True)
                    mActTab = CType(ctrl, SipTabHeaderButton)
                    mActContent = Me.mContentList(ctrl.Name)
                    mActContent.Visible = True
                    mBodyPanel.Controls.SetChildIndex(mActContent, 0)
                    If bRaiseEvent Then
                        RaiseEvent TabActivated(tab)
                    End If
                    UpdateContentSize()
                Else
                    ' The plus button has no content entry, hence the check.
                    If mContentList.ContainsKey(ctrl.Name) Then
                        mContentList.Item(ctrl.Name).Visible = False
                    End If
                    CType(ctrl, SipTabHeaderButton).SetActive(False)
                End If
            End If
        Next
    End Sub

    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
        UpdateContentSize()
        CheckTabHeaderWidth()
    End Sub

    Private Sub UpdateContentSize()
        DoUpdateContentSize(mActContent)
    End Sub

    ''' <summary>
    ''' Insets the content 4 pixels at top and left and shrinks it by 10. A 300 by 200 body gives a
    ''' 290 by 190 panel at (4, 4), leaving 6 pixels at right and bottom. Nothing happens for
    ''' Nothing, which is the case before any tab is active.
    ''' </summary>
    Private Sub DoUpdateContentSize(ByVal ctrl As Control)
        If ctrl IsNot Nothing Then
            ctrl.Location = New Point(4, 4)
            ctrl.Size = New Size(mBodyPanel.Width - 10, mBodyPanel.Height - 10)
        End If
    End Sub


    ''' <summary>
    ''' Sums the widths of all header buttons, including the plus button and hidden tabs, since
    ''' hiding does not change Width. Three 100 pixel tabs and the 22 pixel plus give 322. In a 300
    ''' pixel header the arrows appear; in a 400 pixel header they hide and every tab is made
    ''' visible again.
    ''' </summary>
    Private Sub CheckTabHeaderWidth()
        Dim ctrl As Control
        Dim width As Integer = 0
        For Each ctrl In mHeaderPanel.Controls
            If TypeOf ctrl Is SipTabHeaderButton Then
                width = width + ctrl.Width
            End If
        Next
        If width > mHeaderPanel.Width Then
            mNavigatePanel.Visible = True
        Else
            mNavigatePanel.Visible = False
            SetTabVisible(3)
        End If
    End Sub

    Private Sub mBtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mBtnBack.Click
        SetTabVisible(1)
    End Sub

    Private Sub mBtnFrw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mBtnFrw.Click
        SetTabVisible(2)
    End Sub

    ''' <summary>
    ''' 1=visible left, 2=visible right, 3=vsc all visible
    ''' </summary>
    Private Sub SetTabVisible(ByVal t As Integer)
        Dim ctrl As Control
        If t = 3 Then
            For Each ctrl In mHeaderPanel.Controls
                If TypeOf ctrl Is SipTabHeaderButton Then
                    ctrl.Visible = True
                End If
            Next
        Else
            Dim list As New List(Of SipTabHeaderButton)
            ' Back collects hidden buttons and forward collects visible ones, since Visible must
            ' equal (t <> 1).
            For Each ctrl In mHeaderPanel.Controls
                If TypeOf ctrl Is SipTabHeaderButton _
                    AndAlso ctrl.Visible = (t <> 1) Then
                    list.Add(ctrl)
                End If
            Next
            ' Orders the candidates by the ZIndex property, which is each button's child index in
            ' the header.
            Dim sList As New IxsaLix.Collections.SortedList(list, "ZIndex", IxsaLix.Collections.SortedList.AttributeType.prop)

            ' Back shows the candidate at the start of that order; forward hides the one at its
            ' end.
            If t = 1 Then
                Dim first As SipTabHeaderButton = sList.First
                If first IsNot Nothing Then
                    first.Visible = True
                End If
            Else
                Dim last As SipTabHeaderButton = sList.Last
                If last IsNot Nothing Then
                    last.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' An overriding class must call this base method for TabAdded to be raised; AddTab skips it
    ''' when noEvent is True.
    ''' </summary>
    Protected Overridable Sub onTabAdded(ByVal tab As SipTabHeaderButton)
        RaiseEvent TabAdded(tab)
    End Sub
End Class
End Namespace
