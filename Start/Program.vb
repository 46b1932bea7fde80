Imports IxsaLix.Types
Imports SipServerComm

''' <summary>
''' The client's start, in place of the main program that hosted the parts (absent): it reads the
''' options, logs the saved user in at the central server, hands the user-data procedures to the
''' user server in this process and opens the screen that the first argument names (ids as comma
''' lists; a document as cc,docNo,kd):
'''   Start.exe PatentView docId memId [cc,docNo,kd] | MemDataDownload memIds
'''   Start.exe SegmentTree | Options | OptionDialog | AutoAppClass [dbFile]
'''   Start.exe TopApplicants svrTabId [True] | TopIpc svrTabId | TopCpc svrTabId
'''   Start.exe Analyse CountriesPerYear|ApplicantsPerYear|Segments|Evaluation|Classification svrTabId startYear endYear [segment id]
'''   Start.exe ExcelExport docIds memIds | WordExport docIds memIds | PdfExport document...
'''   Start.exe ImageDownload cacheFolder document...
'''   Start.exe CommentMerge pwDbPath | FieldHistory dbPath fieldId docId
'''   Start.exe FulltextViewer title abstract claims description | QueryEditor query
'''   Start.exe SearchConverter cSearchDb searchId | QuickXml xmlFile dbPath
''' </summary>
Public Module Program

    Private meUser As User = Nothing

    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        ' Mono queues the reply of a WCF call made on this thread to WinForms' context, so the waiting call would end only at its timeout.
        WindowsFormsSynchronizationContext.AutoInstall = False
        Join()

        Dim screen As Form = Nothing
        Select Case args(0)
            Case "PatentView" : screen = OpenPatentView(args)
            Case "SegmentTree" : screen = New SipServerTree.Itf(meUser, ServerUserOptions.UserOptions, Nothing).CreateTree(False, 1)
            Case "Options" : Call New InavOptionsUi.FormOptions() With {.IsPortable = LicenceInfo.LicenceInfo.IsPortable, .ServerNetworkOptions = New ServerNetworkOptions(meUser.Id)}.ShowDialog(Nothing)
            Case "OptionDialog" : Call New BELTETO.Options.OptionDialog().ShowDialog()
            Case "CommentMerge" : Call New InCmt.CommentMerger().Merge(meUser.Id, args(1), "")
            Case "TopApplicants" : Call New TopApplicants.Itf(Nothing).start(meUser, CLng(args(1)), args.Length > 2 AndAlso CBool(args(2))) : screen = OpenedForm()
            Case "TopIpc" : Call New TopIpcClasses.Itf(Nothing, meUser).CreateIpcLst(CLng(args(1)), 100) : screen = OpenedForm()
            Case "TopCpc" : Call New TopIpcClasses.Itf(Nothing, meUser).CreateCpcLst(CLng(args(1)), 100) : screen = OpenedForm()
            Case "Analyse" : screen = OpenAnalyse(args)
            Case "ExcelExport" : Call New InExport.ExcelExportStarter().Export(Ids(args(1)), MemIds(args(2)), meUser)
            Case "PdfExport" : Call New InExport.PdfExportStarter().Export(Members(args), meUser.Id)
            Case "WordExport" : Dim we As New WordExport.FormExportSetting : WordExport.FormExportSetting.g_WordExportDlg = we : we.SetDocIdsAndUsrId(Ids(args(1)), MemIds(args(2)), meUser) : screen = we
            Case "ImageDownload" : OpenImageDownload(args)
            Case "AutoAppClass" : If args.Length > 1 Then INavOptions.SimpleInterface.Default.InitParam("InvNavPath") = args(1)
                CreateObject("AutoAppClass.AutoAppClassInterface").ShowAssTermMergeDlg(If(args.Length > 1, args(1), ""))
            Case "FulltextViewer" : Dim ft As Object = CreateObject("BELTETO.FulltextViewer.Itf") : ft.SetText(args(1), args(2), args(3), args(4)) : ft.Show(False, True)
            Case "QueryEditor" : Call New SyntaxHighlighting.Editor().ShowEditor(args(1)) : Console.WriteLine(args(1))
            Case "FieldHistory" : Dim pf As New InPubField.Itf With {.DatabasePath = args(1)}, v As String = "" : pf.Init(meUser.Id) : If pf.GetPrevVersion(CLng(args(2)), CLng(args(3)), v) Then Console.WriteLine(v)
            Case "SearchConverter" : Dim sc As New cSearchConverter.Itf : sc.Init(args(1)) : Array.ForEach(sc.ConvertSearch(CLng(args(2))).fields.GetSortedList, Sub(f) Console.WriteLine(f.xmlCond))
            Case "QuickXml" : Dim qx As New QuickXml.Itf : qx.Init(args(2)) : Console.WriteLine(qx.XmlToDb(args(1)))
            Case "MemDataDownload" : MemberDownload(Array.ConvertAll(args(1).Split(","c), Function(s) CInt(s)))
        End Select
        If screen Is Nothing Then Return

        ' A screen that only hides itself when closed ends the start too.
        AddHandler screen.VisibleChanged, Sub() If Not screen.Visible Then Application.ExitThread()
        Application.Run(screen)
    End Sub

    ''' <summary>
    ''' The window that a part opened by itself (the last one opened).
    ''' </summary>
    Private Function OpenedForm() As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault()
    End Function

    Private Function Ids(ByVal lst As String) As Integer()
        Return Array.ConvertAll(lst.Split(","c), Function(s) CInt(s))
    End Function

    Private Function MemIds(ByVal lst As String) As Long()
        Return Array.ConvertAll(lst.Split(","c), Function(s) CLng(s))
    End Function

    ''' <summary>
    ''' The documents cc,docNo,kd that follow the screen's name, and the empty last slot that the
    ''' PDF export counts on.
    ''' </summary>
    Private Function Members(ByVal args() As String) As SipPatentMember()
        Dim lst As New List(Of SipPatentMember)
        For Each a As String In args.Skip(1)
            Dim p() As String = a.Split(","c)
            lst.Add(New SipPatentMember(0, 0, p(0), p(1), p(2)))
        Next
        lst.Add(Nothing)
        Return lst.ToArray
    End Function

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

        ' The page cache of the image download (%TEMP%\INAV_TEMP\IMAGE), made anew as the host did.
        Call New INavOptions.TempDirectory().CreateDirectory()
    End Sub

#Region " PatentView "

    Private WithEvents mePatentView As SipPatentView.Itf = Nothing
    Private meCommentInit As Boolean = False

    ''' <summary>
    ''' The patent view on the document docId, memId [cc,docNo,kd]; the start ends when the view is
    ''' closed (it only hides itself).
    ''' </summary>
    Public Function OpenPatentView(ByVal args() As String) As Form
        mePatentView = New SipPatentView.Itf
        mePatentView.Init(meUser, ServerUserOptions.UserOptions)
        mePatentView.Form.Show()

        Dim vp As New SipPatentView.ViewParameter
        If args.Length > 2 Then
            Dim p() As String = If(args.Length > 3, args(3), ",,").Split(","c)
            vp.Patent = New SipPatentMember(CLng(args(2)), CLng(args(1)), p(0), p(1), p(2))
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

#Region " MemDataDownload "

    ''' <summary>
    ''' The member data download (027) of the members memIds: their family, biblio and segment
    ''' parts queued; what DownloadReady hands over is printed, a line a part.
    ''' </summary>
    Public Sub MemberDownload(ByVal memIds() As Integer)
        Dim itf As New MemDataDownload.Itf, done As New Threading.ManualResetEvent(False)
        ' The request names the user's language, which the host had loaded.
        LngSelect.LocalisationDb.Load(INavOptions.ExtendedInterface.Default.LanguageDbPath)
        itf.Init(meUser.Id)
        AddHandler itf.DownloadReady, Sub(lst, opt)
                                          For Each m As MemDataDownload.Member In lst.Values
                                              Dim b As MemDataDownload.BiblioValue = m.Parameters(MemDataDownload.DownloadParameterType.Biblio).Value
                                              If b IsNot Nothing Then Console.WriteLine(m.Id & " biblio: filed " & b.Filed.ToString("yyyy-MM-dd") & ", published " & b.Published.ToString("yyyy-MM-dd") & ", legal state " & b.LegalState)
                                              Dim f As MemDataDownload.MemberValue = m.Parameters(MemDataDownload.DownloadParameterType.Family).Value
                                              If f IsNot Nothing Then Console.WriteLine(m.Id & " family: " & String.Join(", ", f.List.Values.Select(Function(p) p.CC & " " & p.DocNo & " " & p.KD & " (" & p.MemId & ")")))
                                              Dim sg As MemDataDownload.SegmentValue = m.Parameters(MemDataDownload.DownloadParameterType.Segment).Value
                                              If sg IsNot Nothing Then Console.WriteLine(m.Id & " segments: " & String.Join(", ", sg.List.Select(Function(v) v(0).ToString)))
                                          Next
                                          done.Set()
                                      End Sub
        itf.AddMember(memIds, MemDataDownload.DownloadParameterType.Family Or MemDataDownload.DownloadParameterType.Biblio Or MemDataDownload.DownloadParameterType.Segment)
        done.WaitOne()
    End Sub

#End Region

#Region " Analyses "

    Private meTopApplicants As TopApplicants.Itf = Nothing
    Private meAnalyse As Object = Nothing

    ''' <summary>
    ''' The graphical analysis args(1) of the result set args(2) in the years args(3) to args(4).
    ''' The analyses read the owner, user and result set that the top applicants' Itf keeps, so its
    ''' list is opened first, as the client did.
    ''' </summary>
    Public Function OpenAnalyse(ByVal args() As String) As Form
        meTopApplicants = New TopApplicants.Itf(Nothing)
        meTopApplicants.start(meUser, CLng(args(2)), False)

        Dim startYear As Short = CShort(args(3)), endYear As Short = CShort(args(4))
        Dim dte As IxsaLix.Types.Analyse.AnalyseDate = IxsaLix.Types.Analyse.AnalyseDate.Published
        Select Case args(1)
            Case "CountriesPerYear"
                Dim a As New SIPGraphicalAnalyse.TopCountriesPerYear : meAnalyse = a
                a.Start(startYear, endYear, IxsaLix.Types.Analyse.CountryAnalise.eCC, False, dte, Nothing)
            Case "ApplicantsPerYear"
                Dim a As New TopApplicants.TopApplicantsPerYear : meAnalyse = a
                a.Start(startYear, endYear, IxsaLix.Types.Analyse.ApplicantAnalise.IsAtt, False, dte, Nothing)
            Case "Segments"
                Dim a As New SIPGraphicalAnalyse.TopSegments : meAnalyse = a
                a.Build(CLng(args(5)), startYear, endYear, False, False, dte)
            Case "Evaluation"
                ' The result set's families and years from the central server, which holds the
                ' result set (AnlTopEv goes there for them only); their evaluation from the user server.
                Dim a As New SIPGraphicalAnalyse.TopEvaluation : meAnalyse = a
                Dim intern() As Integer = Enumerable.Range(0, 200).Where(Function(p) SimpleInterface.UseInternProxy(p)).ToArray
                SimpleInterface.SetInternServerServices(intern.Where(Function(p) p <> ServerObject.Type.AnlTopEv).ToArray)
                Dim famYears() As IxsaLix.Types.Analyse.FamYear = a.GetFamYear(startYear, endYear, dte, Nothing)
                SimpleInterface.SetInternServerServices(intern)
                a.StartUserServerPerYear(famYears)
            Case "Classification"
                Dim a As New SIPGraphicalAnalyse.TopClassification : meAnalyse = a
                a.StartIpcPerYear(False, startYear, endYear, True, dte, 100, Nothing)
        End Select
        Return OpenedForm()
    End Function

#End Region

#Region " ImageDownload "

    Private meImageDownload As QualeVo.ComInterface = Nothing

    ''' <summary>
    ''' The image download (036's COM server) driven as its host did: the file cache in the folder
    ''' args(1), the documents cc,docNo,kd that follow as its XML list, its window shown; this
    ''' thread runs the message loop until the window is closed, then the server is ended.
    ''' </summary>
    Public Sub OpenImageDownload(ByVal args() As String)
        meImageDownload = CType(CreateObject("QualeVo.ComInterface"), QualeVo.ComInterface)
        meImageDownload.SetUserId(CInt(meUser.Id))
        meImageDownload.setFlags(QualeVo.ComInterface.eFlags.OM_PUBLIC)
        IO.Directory.CreateDirectory(args(1))
        meImageDownload.setFolders("FILEBASED_TIF", args(1))

        Dim lst As New QualeVo.Common.myXml
        lst.AddTable("Docs")
        For Each n As String In New String() {"cc", "docno", "kd", "events"}
            lst.AddAttribute(n)
        Next
        For Each a As String In args.Skip(2)
            Dim p() As String = a.Split(","c)
            lst.AddNew()
            lst.SetValue("cc", p(0))
            lst.SetValue("docno", p(1))
            lst.SetValue("kd", p(2))
            lst.SetValue("events", "true")
        Next
        meImageDownload.startDwnld(lst.GetSource())

        ' The window's close comes as an event from the server's event thread.
        Dim host As New WindowsFormsSynchronizationContext()
        AddHandler meImageDownload.VB6IFFORMCLOSED, Sub() host.Post(Sub(s) Application.ExitThread(), Nothing)
        Application.Run()
        meImageDownload.exitNow(True)
    End Sub

#End Region

End Module
