Imports IxsaLix.Types
Imports SipServerComm

''' <summary>
''' The client's start, in place of the main program that hosted the parts (absent): it reads the
''' options, logs the saved user in at the central server, hands the user-data procedures to the
''' user server in this process and opens the screen that the first argument names.
'''   Start.exe PatentView docId memId
''' </summary>
Public Module Program

    Private meUser As User = Nothing

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Join()

        Dim screen As Form = Nothing
        Select Case args(0)
            Case "PatentView" : screen = OpenPatentView(args)
        End Select
        Application.Run(screen)
    End Sub

    ''' <summary>
    ''' What the screens need: the options, the logged-in user and the user server.
    ''' </summary>
    Public Sub Join()
        ' The options: the data folder (registry value DataPath) and the login saved there.
        Dim opt As INavOptions.ExtendedInterface = INavOptions.ExtendedInterface.Default
        meUser = ServerLogin.GetUserInfo(opt.UserName, opt.UserPassword, CInt(opt.Version))

        ' The user-data procedures (comments, additional fields, evaluations) go to the user server
        ' in this process, on the database file the user options name or the one in the data folder.
        Dim svrOpt As ServerUserOptions = ServerUserOptions.UserOptions
        Dim dbPath As String = svrOpt.InternDbFilePath
        If dbPath = "" Then dbPath = opt.AppDataPath & "\userdata.db"
        SimpleInterface.SetInternServerObject(New SipUserServer.Itf(dbPath, meUser))
        SimpleInterface.SetInternServerServices(Array.ConvertAll(svrOpt.GetValStr("InternServerServices", "81,58,134,127,144").Split(","c), Function(s) CInt(s)))
    End Sub

#Region " PatentView "

    Private WithEvents mePatentView As SipPatentView.Itf = Nothing
    Private meCommentInit As Boolean = False

    ''' <summary>
    ''' The patent view on the document docId, memId; the start ends when the view is closed (it
    ''' only hides itself).
    ''' </summary>
    Public Function OpenPatentView(ByVal args() As String) As Form
        mePatentView = New SipPatentView.Itf
        mePatentView.Init(meUser, ServerUserOptions.UserOptions)
        AddHandler mePatentView.Form.VisibleChanged, Sub() If Not mePatentView.Visible Then Application.ExitThread()
        mePatentView.Form.Show()

        Dim vp As New SipPatentView.ViewParameter
        If args.Length > 2 Then
            vp.Patent = New SipPatentMember
            vp.Patent.DocId = CLng(args(1))
            vp.Patent.MemId = CLng(args(2))
        End If
        mePatentView.UpdateView(vp)
        Return mePatentView.Form
    End Function

    ''' <summary>
    ''' The read and not-relevant marks of the view's buttons are sent to the server; the document
    ''' comment button opens the comments of the document (012).
    ''' </summary>
    Private Sub mePatentView_ButtonClick(ByVal t As SipPatentView.ButtonClickType, ByVal actPat As SipPatentMember) Handles mePatentView.ButtonClick
        Select Case t
            Case SipPatentView.ButtonClickType.CheckOn, SipPatentView.ButtonClickType.CheckOff,
                 SipPatentView.ButtonClickType.NotRelOn, SipPatentView.ButtonClickType.NotRelOff
                Dim isRead As Boolean, isNotRel As Boolean
                mePatentView.GetStat(isRead, isNotRel)
                Dim stat As New ServerMemStat(meUser.Id)
                stat.Add(actPat.MemId, If(isNotRel, SipPatentMember.MemberStatus.read Or SipPatentMember.MemberStatus.notrelevant, If(isRead, SipPatentMember.MemberStatus.read, 0)))
                stat.UploadAsync()
            Case SipPatentView.ButtonClickType.DocComment
                If Not meCommentInit Then CommentHistory.frmComment.Init(meUser)
                meCommentInit = True
                CommentHistory.frmComment.SetData(actPat.CC, actPat.DocNo, actPat.KD, "", actPat.DocId, actPat.MemId, actPat.FamId, meUser)
                CommentHistory.frmComment.Show()
        End Select
    End Sub

#End Region

End Module
