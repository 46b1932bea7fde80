' Backs a WPF dialog for editing a segment's name, description, filter, linked search, email
' notification and per-user observations. The constructor loads users and filters from the server
' right away. It then starts background threads that load the notification settings and the search
' list, and the search results are handed back to the UI thread through the stored dispatcher.
' Edits are recorded as change keys through AddChange, which does nothing while meNoChng is set,
' and the list is cleared at the end of construction. OK sends only the changed parts to the
' server through UploadToServer and then runs CloseAction, which the view must supply.
Imports WPFCommon
Imports System.Windows.Input
Imports IxsaLix.Types
Imports IxsaLix.Forms
Imports IxsaLix.Diagnostics
Imports System.Threading
Imports System.ComponentModel

Public Class FormSegmentDetailsModelView
    Inherits BaseViewModel

#Region " Members "


    ''' <summary>
    ''' WithEvents lets Segment_Changed receive the segment's PropertyChanged, so name and
    ''' description edits made through SegmentName and SegmentDescription reach the change list by
    ''' that route.
    ''' </summary>
    Private WithEvents meLocSgt As Segment
    ''' <summary>
    ''' Search objects keyed by search id. Each background reload replaces the whole table, and
    ''' GetSearchList never returns Nothing, so it can always be enumerated.
    ''' </summary>
    Private meSrchList As Hashtable = New Hashtable
    ''' <summary>
    ''' Set only at the end of THREAD_InitEmailInterval; before that, interval assignments made
    ''' while loading are not recorded as changes.
    ''' </summary>
    Private meNotifyInitDone As Boolean = False
    ''' <summary>
    ''' Change keys that UploadToServer inspects ("tit", "dsc", "cmt", "filter", "srch", "ntfy",
    ''' "famObs"). AddChange stores each key at most once.
    ''' </summary>
    Private meChngList As New List(Of String)
    ''' <summary>
    ''' While True, AddChange ignores every call; set around programmatic updates so they don't
    ''' count as edits.
    ''' </summary>
    Private meNoChng As Boolean = False
    ''' <summary>
    ''' Dispatcher of the thread that created the dialog; the search list is rebuilt on it.
    ''' </summary>
    Private meUiDispatcher As System.Windows.Threading.Dispatcher = System.Windows.Threading.Dispatcher.CurrentDispatcher


    ''' <summary>
    ''' Maps filter id to display name, filled by GetAllUsrAndFilter; GetActFilterId searches it
    ''' backwards, from name to id.
    ''' </summary>
    Private meFilterLst As Hashtable
    Private meFilterListString As New List(Of String)
    Private meActualFilter As String
    Private meObserveVisible As Boolean = True
    Private mePermissionVisible As Boolean = True
    Private meSendEmailActive As Boolean
    Private meChkSendMailText As String
    Private meAllowedToChange As Boolean = True

    ''' <summary>
    ''' After UpdateDropDownSearch runs, the first entry is always the "&lt;None&gt;" search with id
    ''' 0.
    ''' </summary>
    Private meSearchList As New List(Of Search)
    Private meActualSearch As Search
    Private meUsrLst As New List(Of User)
    Private meFilterUser As String
    Private meOberserveText As String

    Private meDeslAllCommand As ICommand
    Private meFilterCommand As ICommand
    Private meHelpCommand As ICommand
    Private meOpenSearchCommand As ICommand
    Private meOpenSegmentSearchCommand As ICommand
    Private meAbortCommand As ICommand
    Private meOkCommand As ICommand
    Private meClose As Action

    Public Property IsOk() As Boolean
        Get
            Return m_IsOk
        End Get
        Set(ByVal value As Boolean)
            m_IsOk = value
            OnPropertyChanged("IsOk")
        End Set
    End Property
    Private m_IsOk As Boolean = False

    Public Property FilterListString() As List(Of String)
        Get
            Return meFilterListString
        End Get
        Set(ByVal value As List(Of String))
            meFilterListString = value
            OnPropertyChanged("FilterListString")
        End Set
    End Property
    ''' <summary>
    ''' The setter writes the matching filter id into the segment at once. If two filters share a
    ''' name, the first key in hashtable order wins.
    ''' </summary>
    Public Property ActualFilter() As String
        Get
            Return meActualFilter
        End Get
        Set(ByVal val As String)
            meActualFilter = val
            meLocSgt.FilterId = GetActFilterId()
            AddChange("filter")
            OnPropertyChanged("ActualFilter")
        End Set
    End Property


    Private _EmailIntervalList As New List(Of String)
    Public Property EmailIntervalList() As List(Of String)
        Get
            Return _EmailIntervalList
        End Get
        Set(ByVal value As List(Of String))
            _EmailIntervalList = value
            OnPropertyChanged("EmailIntervalList")
        End Set
    End Property

    Private _ActualEmailInterval As Long

    ''' <summary>
    ''' Holds a list index: 0 means instantly, 1 means day and 2 means week, as mapped in
    ''' THREAD_InitEmailInterval and UploadToServer.
    ''' </summary>
    Public Property ActualEmailInterval() As Long
        Get
            Return _ActualEmailInterval
        End Get
        Set(ByVal value As Long)
            _ActualEmailInterval = value
            EmailInterval_ItemSelected()
            OnPropertyChanged("ActualEmailInterval")
        End Set
    End Property


    Public Property ObserveVisible() As Boolean
        Get
            Return meObserveVisible
        End Get
        Set(ByVal value As Boolean)
            meObserveVisible = value
            OnPropertyChanged("ObserveVisible")
        End Set
    End Property
    Public Property PermissionVisible() As Boolean
        Get
            Return mePermissionVisible
        End Get
        Set(ByVal value As Boolean)
            mePermissionVisible = value
            OnPropertyChanged("PermissionVisible")
        End Set
    End Property

    Public Property SendEmailActive() As Boolean
        Get
            Return meSendEmailActive
        End Get
        Set(ByVal val As Boolean)
            meSendEmailActive = val
            AddChange("ntfy")
            OnPropertyChanged("SendEmailActive")
        End Set
    End Property
    Public Property ChkSendMailText() As String
        Get
            Return meChkSendMailText
        End Get
        Set(ByVal val As String)
            meChkSendMailText = val
            OnPropertyChanged("ChkSendMailText")
        End Set
    End Property

    Public Property AllowedToChange() As Boolean
        Get
            Return meAllowedToChange
        End Get
        Set(ByVal val As Boolean)
            meAllowedToChange = val
            OnPropertyChanged("AllowedToChange")
        End Set
    End Property


    Public Property SearchList() As List(Of Search)
        Get
            Return meSearchList
        End Get
        Set(ByVal value As List(Of Search))
            meSearchList = value
            OnPropertyChanged("SearchList")
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the id on the segment, marks "srch" and starts a new background reload.
    ''' UpdateDropDownSearch then writes the field directly, so the reload does not call this setter
    ''' again.
    ''' </summary>
    Public Property ActualSearch() As Search
        Get
            Return meActualSearch
        End Get
        Set(ByVal value As Search)
            meActualSearch = value
            meLocSgt.SearchId = value.SearchId
            AddChange("srch")
            InitSearchList()
            OnPropertyChanged("ActualSearch")
        End Set
    End Property


    Public Property UserList() As List(Of User)
        Get
            Return meUsrLst
        End Get
        Set(ByVal usrLst As List(Of User))
            meUsrLst = usrLst
            OnPropertyChanged("UserList")
        End Set
    End Property


    ''' <summary>
    ''' The filter runs after the change notification on every new value; an empty value makes all
    ''' users visible again.
    ''' </summary>
    Public Property FilterUser() As String
        Get
            Return meFilterUser
        End Get
        Set(ByVal val As String)
            meFilterUser = val
            OnPropertyChanged("FilterUser")
            Filter(val)
        End Set
    End Property

    Public Property OberserveText() As String
        Get
            Return meOberserveText
        End Get
        Set(ByVal val As String)
            meOberserveText = val
            OnPropertyChanged("OberserveText")
        End Set
    End Property


    ''' <summary>
    ''' Reads and writes the segment directly; the change key comes from the segment's
    ''' PropertyChanged event through Segment_Changed, not from here.
    ''' </summary>
    Public Property SegmentName() As String
        Get
            Return meLocSgt.Name
        End Get
        Set(ByVal val As String)
            meLocSgt.Name = val
            OnPropertyChanged("SegmentName")
        End Set
    End Property


    Public Property SegmentDescription() As String
        Get
            Return meLocSgt.Description
        End Get
        Set(ByVal val As String)
            meLocSgt.Description = val
            OnPropertyChanged("SegmentDescription")
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_Title
        End Get
        Set(ByVal value As String)
            m_Title = value
            OnPropertyChanged("Title")
        End Set
    End Property
    Private m_Title As String = ""
#End Region

#Region "Construktors"
    Public Sub New(ByVal inLocSgt As Segment)

        MyBase.New()
        meFilterLst = New Hashtable
        meLocSgt = inLocSgt
        m_Title = Glob(2835)
        ChkSendMailText = Glob(228)
        OberserveText = Glob(2598)
        Dim actFilterId As Long
        ' Fills meUsrLst and meFilterLst in place and returns the current filter id by reference.
        ' On a server error the error is reported and the lists stay as far as they got.
        GetAllUsrAndFilter(Glob.User.Id, Glob.User.PW, meLocSgt.Id, meUsrLst, meFilterLst, actFilterId)

        UserList.Sort(New UserComparer)
        InitFilterList(meFilterLst, actFilterId)


        UpdateControls()
        ' Notification settings and the search list are loaded only for segment ids at or above
        ' this bound; for other segments those lists stay empty.
        If meLocSgt.Id >= 100000000 Then
            InitEmailInterval()
            InitSearchList()
        End If

        If LicenceInfo.LicenceInfo.IsStandard Or LicenceInfo.LicenceInfo.IsViewer Then
            PermissionVisible = False
            ObserveVisible = False
        End If
        PermissionVisible = False
        ' Edit tracking starts from an empty list here; only keys recorded after this point are
        ' uploaded.
        meChngList.Clear()
        ' Runs after the localized text was assigned above, so it reformats that text.
        InitObsTxt()
        If meLocSgt.IsMemBased Then
            ObserveVisible = False
        End If
    End Sub
#End Region

#Region "Init"


    ''' <summary>
    ''' Names are added in hashtable enumeration order, not in id order. The selection is written to
    ''' the field, so it is not recorded as a change and the segment's FilterId is not rewritten.
    ''' </summary>
    Private Sub InitFilterList(ByVal filterLst As Hashtable, ByVal actFilterId As Long)
        For i = 0 To filterLst.Count - 1
            Me.FilterListString.Add(CType(filterLst(filterLst.Keys(i)), String))
        Next
        Try

            ' Convert.ToInt32 throws for ids outside the Int32 range. A Hashtable compares boxed
            ' keys by type, so only keys stored as Integer match; a miss gives Nothing and leaves
            ' the filter empty.
            Dim actFilterKey As Integer = Convert.ToInt32(actFilterId)
            meActualFilter = CType(filterLst.Item(actFilterKey), String)
            OnPropertyChanged("ActualFilter")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub


    ''' <summary>
    ''' A separate thread keeps the server call from blocking the constructor.
    ''' </summary>
    Private Sub InitEmailInterval()
        Dim T As Threading.Thread = New Threading.Thread(AddressOf THREAD_InitEmailInterval)
        T.Start()
    End Sub


    Private Sub THREAD_InitEmailInterval()
        Dim ntfyIntrvl As SipServerComm.NotifyInterval


        Dim actEmailActive As Boolean = False
        ntfyIntrvl = Glob.Server.GetSegmentNotify(meLocSgt.Id, actEmailActive)
        EmailIntervalList.Clear()
        EmailIntervalList.Add(Glob(2224))
        EmailIntervalList.Add(Glob(2225))
        EmailIntervalList.Add(Glob(2226))

        ' An unset interval is shown as day.
        If ntfyIntrvl = SipServerComm.NotifyInterval.NotSet Then
            ntfyIntrvl = SipServerComm.NotifyInterval.DAY
        End If

        If ntfyIntrvl = SipServerComm.NotifyInterval.Instantly Then
            ' Assigned through the property, but meNotifyInitDone is still False, so
            ' EmailInterval_ItemSelected records nothing. Any other interval value keeps the
            ' previous index, which starts at 0.
            ActualEmailInterval = 0
        ElseIf ntfyIntrvl = SipServerComm.NotifyInterval.DAY Then
            ActualEmailInterval = 1
        ElseIf ntfyIntrvl = SipServerComm.NotifyInterval.WEEK Then
            ActualEmailInterval = 2
        End If

        ' A checkbox value the user already set is kept, and loading is not recorded as a change.
        If Not meChngList.Contains("ntfy") Then
            meSendEmailActive = actEmailActive
            OnPropertyChanged("SendEmailActive")
        End If
        ' Index 1 (day) uses the text as it is; indexes 0 and 2 replace "jede" with "jeden".
        If ActualEmailInterval = 1 Then
            ChkSendMailText = Glob(228)
        Else
            ChkSendMailText = Glob(228).Replace("jede", "jeden")

        End If
        OnPropertyChanged("ActualEmailInterval")
        ' From here on, interval selections count as user changes.
        meNotifyInitDone = True
    End Sub

    ''' <summary>
    ''' Called from the ActualEmailInterval setter; it marks "ntfy" and keeps the checkbox text in
    ''' step with the index.
    ''' </summary>
    Private Sub EmailInterval_ItemSelected()
        If meNotifyInitDone Then
            AddChange("ntfy")
            If ActualEmailInterval = 1 Then
                ChkSendMailText = Glob(228)
            Else
                ChkSendMailText = Glob(228).Replace("jede", "jeden")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Editing is enabled when the segment permission is Write or higher.
    ''' </summary>
    Private Sub UpdateControls()
        meNoChng = True
        AllowedToChange = meLocSgt.Pms >= SipServerComm.SegmentPermission.Write
        meNoChng = False
    End Sub

    ''' <summary>
    ''' The view must set CloseAction before Abort or OK runs; invoking Nothing raises
    ''' NullReferenceException.
    ''' </summary>
    Private Sub Close()
        meClose.Invoke()
    End Sub

    ''' <summary>
    ''' The upload runs synchronously before the window closes. IsOk reports only that OK was
    ''' chosen, not the server results.
    ''' </summary>
    Private Sub OK()
        IsOk = True
        UploadToServer()
        Close()
    End Sub

#End Region

#Region "SearchList"

    Private Sub InitSearchList()
        Dim T As Threading.Thread = New Threading.Thread(AddressOf THREAD_InitSearchList)
        T.Start()
    End Sub

    ''' <summary>
    ''' Fetches on the worker thread. Dispatcher.Invoke then blocks this thread until
    ''' UpdateDropDownSearch has finished on the UI thread. If an error occurs it is reported and
    ''' the previous list stays.
    ''' </summary>
    Private Sub THREAD_InitSearchList()
        Try
            meSrchList = GetSearchList()
            meUiDispatcher.Invoke(New Action(AddressOf UpdateDropDownSearch))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds under meNoChng and sets the selection field instead of the property, which avoids a
    ''' change mark and another reload. Example: the segment has SearchId 7 and the server returns
    ''' searches 3 and 7, giving the list &lt;None&gt;, 3, 7 with 7 selected. If no id matches,
    ''' &lt;None&gt; stays selected.
    ''' </summary>
    Private Sub UpdateDropDownSearch()
        meNoChng = True

        SearchList.Clear()

        Dim srch As New Search
        srch.SearchName = "<None>"
        srch.SearchId = 0
        SearchList.Add(srch)
        meActualSearch = srch

        For Each searchObj As IxsaLix.Types.Search.Object In meSrchList.Values
            srch = New Search

            srch.SearchName = searchObj.name
            srch.SearchId = searchObj.id
            SearchList.Add(srch)
        Next

        ' If several entries share the segment's id, the last match wins.
        For Each srch In SearchList
            If srch.SearchId = meLocSgt.SearchId Then
                meActualSearch = srch
            End If
        Next

        OnPropertyChanged("ActualSearch")

        meNoChng = False
    End Sub


    ''' <summary>
    ''' A Nothing result from the interface becomes an empty table so that callers can enumerate it
    ''' without checks.
    ''' </summary>
    Private Function GetSearchList() As Hashtable
        Dim searchItf As InGlobSearch.Itf = New InGlobSearch.Itf
        Dim status$
        Dim srchList As Hashtable = Nothing

        status = ""

        searchItf.Init("", Glob.User.Id)
        srchList = searchItf.OpenSearchList6(status)
        If srchList Is Nothing Then
            Return New Hashtable
        End If
        Return srchList
    End Function


    Private Function GetSelSrchId() As Long
        Return Me.ActualSearch.SearchId
    End Function


    ''' <summary>
    ''' Id 0 is the "&lt;None&gt;" entry and has nothing to open; any other id is looked up in
    ''' meSrchList.
    ''' </summary>
    Private Sub OpenSearch()

        If ActualSearch.SearchId = 0 Then Return
        Glob.SearchArea.ShowSearch(meSrchList.Item(ActualSearch.SearchId))

    End Sub


#End Region

#Region "SegmentSearchList"

    ''' <summary>
    ''' Modal dialog whose view model gets the current search table and the selected id. On OK its
    ''' selection is copied back through ActualSearch, which also marks "srch" and reloads the list.
    ''' </summary>
    Private Sub ShowSearchList()

        Dim segmentSearchListView As FormSegmentSearch = New FormSegmentSearch
        Dim segmentSearchListModelView As FormSegmentSearchModelView = New FormSegmentSearchModelView(meSrchList, GetSelSrchId())
        segmentSearchListModelView.CloseAction = AddressOf segmentSearchListView.Close
        segmentSearchListView.DataContext = segmentSearchListModelView
        segmentSearchListView.ShowDialog()
        If segmentSearchListModelView.meIsOK = True Then
            meLocSgt.SearchId = segmentSearchListModelView.ActualSearch.SearchId
            ActualSearch = segmentSearchListModelView.ActualSearch
            AddChange("srch")
        End If
    End Sub

#End Region

#Region "Upload to Server"

    ''' <summary>
    ''' Duplicate keys are ignored, and nothing is recorded while meNoChng is True.
    ''' </summary>
    Private Sub AddChange(ByVal nme As String)
        If Not meNoChng Then
            If Not meChngList.Contains(nme) Then
                meChngList.Add(nme)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Order of steps: family observation flags are gathered first, then segment details,
    ''' notification, and finally per-user observations, which also need the title, text and search
    ''' flags.
    ''' </summary>
    Private Sub UploadToServer()
        'Familienmitglider ueberpruefen, ob etwas geändert

        For Each usrObservation In meUsrLst
            If usrObservation.IsFamObsChanged Then
                AddChange("famObs")
            End If
        Next


        Dim status$ = ""
        Dim bTitle, bText As Boolean
        Dim bSrch As Boolean
        Dim bfilter As Boolean
        Dim bChg As Boolean

        bTitle = meChngList.Contains("tit")
        ' Description and comment edits both map to the single text flag.
        bText = meChngList.Contains("dsc") Or meChngList.Contains("cmt")
        bSrch = meChngList.Contains("srch")
        bfilter = meChngList.Contains("filter")

        ' Example: if only the name changed, bTitle is True and the others False, so one call
        ' sends just the title. On success the segment is marked as not observed; the per-user
        ' loop below can set it back to True.
        bChg = bTitle Or bText Or bSrch Or bfilter

        If bChg Then
            If GlobSegmentTree.SetSegmentDetails(meLocSgt.Id, False, bTitle, bText, True, bSrch, False, meLocSgt.Name, False, meLocSgt.Comment, meLocSgt.Description, GetActFilterId(), GetSelSrchId, 0, "") Then
                meLocSgt.IsObservated = False
            End If
        End If

        If meChngList.Contains("ntfy") Then

            Dim rIntrvl As SipServerComm.NotifyInterval

            ' Reverses the mapping used when loading. Any other index is sent as NotSet.
            If ActualEmailInterval = 0 Then
                rIntrvl = SipServerComm.NotifyInterval.Instantly
            ElseIf ActualEmailInterval = 1 Then
                rIntrvl = SipServerComm.NotifyInterval.DAY
            ElseIf ActualEmailInterval = 2 Then
                rIntrvl = SipServerComm.NotifyInterval.WEEK
            Else
                rIntrvl = SipServerComm.NotifyInterval.NotSet
            End If

            ' The checkbox and the interval are always sent together, whichever of them changed.
            Glob.Server.SetSegmentNotify(meLocSgt.Id, meSendEmailActive, rIntrvl)

        End If


        ' Each user whose SomethingChanged flag is set gets a separate call with that user's id
        ' and flags. A failure shows a dialog with the server status, and the loop goes on with
        ' the next user. The flag is reset afterwards, so a repeated upload skips that user.
        If meChngList.Contains("famObs") Then
            For Each usrObservation In meUsrLst
                If usrObservation.SomethingChanged Then

                    If Not GlobSegmentTree.SetSegmentDetails(meLocSgt.Id,
                                                       True,
                                                       bTitle,
                                                       bText,
                                                       False,
                                                       bSrch,
                                                       usrObservation.FamObsActive,
                                                       meLocSgt.Name,
                                                       usrObservation.FamObsMailActive,
                                                       meLocSgt.Comment,
                                                       meLocSgt.Description,
                                                       GetActFilterId(),
                                                       GetSelSrchId,
                                                       usrObservation.Id, status) Then
                        Dim dialog As DialogBox = New DialogBox
                        Dim buttons As System.Windows.Forms.Control() = {dialog.Buttons.OK}
                        dialog.ShowDialog(vbCrLf & "failed to create observation" & vbCrLf & "user: " & usrObservation.Name & vbCrLf & "error: " & status, "", buttons)
                    End If


                    If usrObservation.FamObsActive = True Then
                        meLocSgt.IsObservated = True
                    End If
                    usrObservation.SomethingChanged = False
                End If

            Next
        End If

    End Sub

#End Region

#Region "Filter"

    ''' <summary>
    ''' Looks up the id by display name. Key -1 is returned as 0, and when no name matches the
    ''' result is 0. Example: with {-1: "A", 4: "B"} and "A" selected, the result is 0.
    ''' </summary>
    Private Function GetActFilterId() As Long
        Dim actFilterId As Long = 0
        For i = 0 To meFilterLst.Count - 1
            If meFilterLst(meFilterLst.Keys(i)) = ActualFilter Then
                actFilterId = meFilterLst.Keys(i)
                If actFilterId = -1 Then actFilterId = 0
                Return actFilterId
            End If
        Next
        Return actFilterId
    End Function


    ''' <summary>
    ''' Wraps each server user in a User bound to this segment. It returns False after reporting any
    ''' exception.
    ''' </summary>
    Public Function GetAllUsrAndFilter(ByVal usrId As Long,
                                            ByVal usrPw As String,
                                            ByVal sgtId As Long,
                                        ByRef userTypes As List(Of User),
                                        ByRef filterLst As Hashtable,
                                        ByRef actFilterId As Long) As Boolean
        Try
            Dim tmpUsrTypes As IxsaLix.Types.User() = New SipServerComm.ServerSegmentDetail(New SipServerComm.SimpleInterface).GetAllUsrAndFilter(usrId,
                                                                                       usrPw,
                                                                                       sgtId,
                                                                                       filterLst,
                                                                                       actFilterId)

            For Each u As IxsaLix.Types.User In tmpUsrTypes
                Dim wepUser As New User(meLocSgt)
                wepUser.FromIxsaLixUser(u)
                userTypes.Add(wepUser)
            Next
            Return True
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Case-insensitive substring match over name, first name, surname and email, each trimmed
    ''' first. A user stays visible if any one field matches.
    ''' </summary>
    Private Sub Filter(ByVal val As String)
        val = val.ToLower


        If val.Length = 0 Then
            For Each usr As User In meUsrLst
                usr.IsVisible = Windows.Visibility.Visible
            Next
            Return
        End If

        For Each usr As User In meUsrLst
            Dim fields As String() = {usr.Name, usr.PreName, usr.SurName, usr.Email}
            Dim isVisible As Windows.Visibility = Windows.Visibility.Collapsed
            For Each elm As String In fields
                If elm.Trim.ToLower.Contains(val) Then
                    isVisible = Windows.Visibility.Visible
                    Exit For
                End If

            Next
            usr.IsVisible = isVisible
        Next


    End Sub

    ''' <summary>
    ''' Opens the observation overview page in the default browser, passing the language and the
    ''' user name. Errors are reported and also shown in a message box.
    ''' </summary>
    Private Sub FilterAction()
        Try
            System.Diagnostics.Process.Start("https://www.obsportal.example/index.aspx?lang=" + Glob.LocalOptions.Language.ToLower + "&ab=an&action=ObsOver&user=" + Glob.User.Name)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try


    End Sub

#End Region

#Region "Observation"
    ''' <summary>
    ''' Clears the family observation flag on every user and records "famObs".
    ''' </summary>
    Private Sub DeselAllAction()
        SetAllObs(False)
        AddChange("famObs")
    End Sub

    Private Sub SetAllObs(val As Boolean)
        For Each usr As User In UserList

            usr.FamObsActive = False
        Next
        AddChange("famObs")
    End Sub

#End Region

#Region "Help, URL"

    ''' <summary>
    ''' The help link comes from the options, under a key that ends with the selected language code
    ''' in upper case.
    ''' </summary>
    Private Sub HelpAction()

        NavigateURL(Glob.Options.ValStr("G_Lnk_Help_SgtObs" & "_" & LngSelect.LocalisationDb.SelectedLng.ToUpper))
    End Sub

    Private Sub NavigateURL(ByVal inUrl As String)
        Try
            System.Diagnostics.Process.Start(inUrl)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Splits the text at each period, drops blank pieces and puts each sentence on its own line
    ''' with its period restored. Example: "A. B." becomes "A." and "B." on separate lines. On error
    ''' the original text is restored.
    ''' </summary>
    Private Sub InitObsTxt()
        Dim savTxt As String = OberserveText
        Try

            Dim items As String() = OberserveText.Split(".")
            OberserveText = ""
            For i = 0 To items.Length - 1
                If items(i).Trim <> "" Then
                    If i = 0 Then
                        OberserveText = items(i).Trim & "."
                    Else
                        OberserveText = OberserveText & vbCrLf & items(i).Trim & "."

                    End If
                End If
            Next
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            OberserveText = savTxt
        End Try
    End Sub

#End Region

#Region "EventHandler"

    ''' <summary>
    ''' Maps segment property names to change keys and ignores any other property. AddChange still
    ''' honors meNoChng.
    ''' </summary>
    Public Sub Segment_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles meLocSgt.PropertyChanged
        If e.PropertyName = "Name" Then
            AddChange("tit")
        ElseIf e.PropertyName = "Description" Then
            AddChange("dsc")
        ElseIf e.PropertyName = "Comment" Then
            AddChange("cmt")
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Each command is created on first access and reused for the lifetime of this view model.
    ''' </summary>
    Public ReadOnly Property DeselectAllCommand() As ICommand
        Get
            If meDeslAllCommand Is Nothing Then
                meDeslAllCommand = New RelayCommand(Sub() DeselAllAction())
            End If
            Return meDeslAllCommand
        End Get
    End Property
    Public ReadOnly Property FilterCommand() As ICommand
        Get
            If meFilterCommand Is Nothing Then
                meFilterCommand = New RelayCommand(Sub() FilterAction())
            End If
            Return meFilterCommand
        End Get
    End Property
    Public ReadOnly Property HelpCommand() As ICommand
        Get
            If meHelpCommand Is Nothing Then
                meHelpCommand = New RelayCommand(Sub() HelpAction())
            End If
            Return meHelpCommand
        End Get
    End Property
    Public ReadOnly Property OpenSearchCommand() As ICommand
        Get
            If meOpenSearchCommand Is Nothing Then
                meOpenSearchCommand = New RelayCommand(Sub() OpenSearch())
            End If
            Return meOpenSearchCommand
        End Get
    End Property
    Public ReadOnly Property ShowSearchListCommand() As ICommand
        Get
            If meOpenSegmentSearchCommand Is Nothing Then
                meOpenSegmentSearchCommand = New RelayCommand(Sub() ShowSearchList())
            End If
            Return meOpenSegmentSearchCommand
        End Get
    End Property
    Public ReadOnly Property AbortCommand() As ICommand
        Get
            If meAbortCommand Is Nothing Then
                meAbortCommand = New RelayCommand(Sub() Close())
            End If
            Return meAbortCommand
        End Get
    End Property
    Public ReadOnly Property OkCommand() As ICommand
        Get
            If meOkCommand Is Nothing Then
                meOkCommand = New RelayCommand(Sub() OK())
            End If
            Return meOkCommand
        End Get
    End Property
    ''' <summary>
    ''' Must be set by the view before OK or Abort runs, because Close invokes it.
    ''' </summary>
    Public Property CloseAction As Action
        Get
            Return meClose
        End Get
        Set(value As Action)
            meClose = value
        End Set
    End Property
End Class
