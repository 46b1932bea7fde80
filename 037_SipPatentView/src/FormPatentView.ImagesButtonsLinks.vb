' Wires the patent viewer's family-table links, image pages, read and not-relevant marking and
' toolbar buttons. Updates that may arrive off the UI thread (clearing controls, progress, image
' pages, current page) pass through DoInvoke or Invoke to INVOKE_/INV_ counterparts that touch the
' controls. Each image page is decoded once and added to picImage, with a clone added to
' picMosaic; the two viewers keep each other's active position and rotation in step, and the
' big-figure window follows picImage. Read and not-relevant state lives in SipPatentMember.Status
' inside meFamily; changes from the buttons or from family-table status links go to the citation
' tree, the member statuses, a family-table redraw, and the ButtonClick or MemStatChanged events.
' Links clicked in txtPatentInfo are dispatched by link type to legal status, PDF download,
' document links, switching patents, expanding or collapsing sections, or sorting.
Imports LngSelect
Imports IPCSelect
Imports DocumentLinkBrowser
Imports IxsaLix
Imports IxsaLix.Forms
Imports IxsaLix.Controls
Imports IxsaLix.Commands
Imports IxsaLix.LicenceCodes
Imports IxsaLix.Diagnostics
Imports SipServerComm
Imports SipImageDownload
Imports System.Drawing.Imaging
Imports IxsaLix.Handlers

Partial Public Class FormPatentView
    Inherits SipSimpleForm

#Region "Private methods"

    ''' <summary>
    ''' adds links to download pdf.
    ''' </summary>
    Private Sub AddLsPdfLinks(ByVal fb As SipFlatTextBox)

        ' New links are collected here and added only after the loop, because the loop enumerates
        ' fb.Links.Values and adding to fb.Links inside it would change the collection being
        ' enumerated.
        Dim myTempLinkList As New List(Of SipFlatTextBox.Link)

        'get column visibility
        Dim mySOList As New ServerOptionList(GlobMain.Glob.ServerOptions, "PatViewColVisibleList")
        ' The visibility options decide which of the legal status, PDF and document-link columns
        ' get a clickable link in each row.
        Dim myColumnVisibility() As ServerOptionList.SvrOpt = mySOList.GetOptionList

        For Each lnk As SipFlatTextBox.Link In fb.Links.Values
            ' Only document id links, which are the rows of the family table, get companion links.
            ' Links of any other type are left as they are.
            If TypeOf lnk Is DocIdLink Then

                Dim lnkDocId As DocIdLink = CType(lnk, DocIdLink)

                ' Each row gets a status-toggle link placed before the document link and up to
                ' three column links after it. The three DocIdLinks are told apart only by which
                ' of their three flags is True: legal status, PDF or document links.
                Dim myLSLnk As New MemStatLink(lnkDocId.DocId)
                Dim myIcoLnk As New DocIdLink(lnkDocId.DocId, "", True, False, False)
                Dim myPDFLnk As New DocIdLink(lnkDocId.DocId, "", False, True, False)
                Dim myDocLink As New DocIdLink(lnkDocId.DocId, "", False, False, True)

                ' Column links start one character after the document link ends, and each visible
                ' column moves the position on by 6, so hidden columns leave no gap. Example: a
                ' link ending at 40 with all columns visible gives 41, 47 and 53; with LS hidden,
                ' PDF gets 41 and Lnk gets 47.
                Dim curPos As Integer = lnk.End + 1

                If Me.meFamily.ContainsKey(lnkDocId.DocId) Then
                    ' The tooltip shows the member's legal status name. A document id that is not
                    ' in meFamily gets no tooltip, but its links are still created.
                    myIcoLnk.ToolTip = SipPatentMember.GetLsName(Me.meFamily.Item(lnkDocId.DocId).LegalStatus)
                End If

                ' The status link sits 4 characters before the document link when the family table
                ' shows an icon, and 2 characters before it otherwise. For example, a link
                ' starting at 100 gives 96 or 98. Every added link spans exactly one character.
                myLSLnk.Start = lnk.Start - IIf(FamilyRtfTable.FamilyHasIcon(Me.meFamily), 4, 2)
                myLSLnk.End = myLSLnk.Start + 1
                myTempLinkList.Add(myLSLnk)

                If FamilyRtfTable.ColumnVisible(myColumnVisibility, Column.LS) Then
                    myIcoLnk.Start = curPos
                    myIcoLnk.End = myIcoLnk.Start + 1
                    curPos = curPos + 6

                    myTempLinkList.Add(myIcoLnk)
                End If

                If FamilyRtfTable.ColumnVisible(myColumnVisibility, Column.PDF) Then
                    myPDFLnk.Start = curPos
                    myPDFLnk.End = myPDFLnk.Start + 1
                    curPos = curPos + 6

                    myTempLinkList.Add(myPDFLnk)
                End If

                If FamilyRtfTable.ColumnVisible(myColumnVisibility, Column.Lnk) Then
                    myDocLink.Start = curPos
                    myDocLink.End = myDocLink.Start + 1
                    curPos = curPos + 6

                    myTempLinkList.Add(myDocLink)
                End If

            End If
        Next

        ' Added only now, after enumeration of fb.Links has finished.
        For Each lnk As SipFlatTextBox.Link In myTempLinkList
            fb.Links.Add(lnk)
        Next

    End Sub


    ''' <summary>
    ''' additional marker on loading full text.
    ''' </summary>
    Private Sub AddAdditionalMarker(ByVal fb As SipFlatTextBox)

        ' Registers the current member's full name in blue and each visible section caption in
        ' black as markers on txtPatentInfo. Failures are reported and do not interrupt loading.
        Try
            If Me.meFamily.ContainsKey(meDocId) Then
                txtPatentInfo.AdditionalMarker.Add(New SipFlatTextBox.AddMarker(meFamily(meDocId).FullName, Color.Blue))
            End If

            ' Sections are numbered from 1 to Count. Contains skips numbers that have no section,
            ' and sections with ShowCaption off get no marker.
            For i As Integer = 1 To meFullText.Count
                If meFullText.Contains(i) AndAlso meFullText.GetSection(i).ShowCaption Then
                    ' The marker text is the caption plus [-] when the section is expanded or [+]
                    ' when it is collapsed. For example, an expanded section captioned Claims
                    ' gives Claims[-].
                    Dim s As String = meFullText.GetSection(i).Caption & IIf(meFullText.GetSection(i).Expanded, "[-]", "[+]")
                    txtPatentInfo.AdditionalMarker.Add(New SipFlatTextBox.AddMarker(s, Color.Black))
                End If
            Next

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub


    Private Sub ClearControl(ByVal t As TextChangeValue)
        ' The control is named by the string in t.Control and is resolved on the UI thread inside
        ' INVOKE_ClearControl.
        DoInvoke(New OneParameterHandler(AddressOf INVOKE_ClearControl), t)
    End Sub

    Private Sub INVOKE_ClearControl(ByVal t As TextChangeValue)
        Try
            Dim c As Control = Nothing
            ' Names that match no control do nothing. Each control type is reset in its own way:
            ' drop-downs lose their items, take t.Text and are disabled; the document number icon
            ' loses its image; text boxes take t.Text and lose their links; image viewers are
            ' emptied; the progress bar is zeroed; any other control just takes t.Text.
            If GetControl(t.Control, c) Then
                If TypeOf c Is SipDropDownButton Then
                    Dim myCtrl As SipDropDownButton = CType(c, SipDropDownButton)
                    myCtrl.Items.Clear()
                    myCtrl.Text = t.Text
                    myCtrl.Enabled = False
                ElseIf c Is pnlDocNoIco Then
                    pnlDocNoIco.Image = Nothing
                ElseIf TypeOf c Is SipFlatTextBox Then
                    Dim myCtrl As SipFlatTextBox = CType(c, SipFlatTextBox)
                    myCtrl.Text = t.Text
                    myCtrl.Links.Clear()
                    ' Link positions are refreshed after the link list is emptied.
                    myCtrl.SetLinkPositions()
                ElseIf TypeOf c Is MosaicView Then
                    ClearMosaic(CType(c, MosaicView))
                ElseIf TypeOf c Is MultipageImage Then
                    ClearMultipageImage(CType(c, MultipageImage))
                ElseIf TypeOf c Is SipProgressBar Then
                    ' The progress bar is reset through SetProg, which goes through DoInvoke again
                    ' rather than setting prgImg directly.
                    SetProg(0, 0, False)
                Else
                    c.Text = t.Text
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Sub SetProg(ByVal p As ProgressValue)
        ' Maps a ProgressValue onto the three-argument overload.
        SetProg(p.Value, p.Max, p.IsFailedOrCancelled)
    End Sub

    Private Sub SetProg(ByVal val As Integer, ByVal max As Integer, ByVal isFailedOrCancelled As Boolean)
        DoInvoke(New ThreeParameterHandler(AddressOf INVOKE_SetProg), val, max, isFailedOrCancelled)
    End Sub

    Private Sub INVOKE_SetProg(ByVal val As Integer, ByVal max As Integer, ByVal isFailedOrCancelled As Boolean)

        Try
            ' A failed or cancelled load shows a full red bar. Otherwise all colours are cleared
            ' and gray shows val as a percentage of max.
            If isFailedOrCancelled Then
                prgImg.GreenPercent = 0
                prgImg.GrayPercent = 0
                prgImg.RedPercent = 100
            Else
                prgImg.RedPercent = 0
                prgImg.GreenPercent = 0
                prgImg.GrayPercent = 0

                If max > 0 Then
                    ' The division is done in Double and CInt rounds half to even. For example,
                    ' val 3 and max 12 give 25, and val 1 and max 8 give 12.5, which becomes 12. A
                    ' max of 0 or less leaves the bar empty and avoids dividing by zero.
                    prgImg.GrayPercent = CInt(val / max * 100)
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Sub GetControlText(ByVal t As TextChangeValue)
        ' The result comes back through t.Text, because t is the same object that
        ' INVOKE_GetControlText writes to.
        DoInvoke(New OneParameterHandler(AddressOf INVOKE_GetControlText), t)
    End Sub

    Private Sub INVOKE_GetControlText(ByVal t As TextChangeValue)

        Dim c As Control = Nothing
        If GetControl(t.Control, c) Then
            ' If the name matches no control, t.Text keeps its previous value.
            t.Text = c.Text
        End If

    End Sub

    Private Sub ClearMosaic(ByVal pic As MosaicView)
        ' Locking the viewer instance serializes the clear with any other code that locks the same
        ' instance.
        SyncLock pic
            pic.Images.Clear()
        End SyncLock
    End Sub

    Private Sub ClearMultipageImage(ByVal pic As MultipageImage)
        SyncLock pic
            ' -1 is also the page-count value that INV_SetImagePage treats as leaving the total
            ' unchanged.
            pic.TotalImageCount = -1
            pic.Images.Clear()
        End SyncLock
    End Sub

    Private Sub SetActImage(ByVal i As ImageChangeValue)
        ' The page is converted with CInt before it is used as a position.
        SetActImage(CInt(i.Page))
    End Sub

    Private Sub SetActImage(ByVal page As Integer)
        DoInvoke(New OneParameterHandler(AddressOf INVOKE_SetActImage), page)
    End Sub

    Private Sub INVOKE_SetActImage(ByVal page As Integer)


        ' Both viewers move to the same page, so the mosaic and the single-page view stay aligned.
        picMosaic.SetActImagePosition(page)
        picImage.SetActImagePosition(page)
    End Sub

    Private Sub SetPages(ByVal v As PagesLoadedValue)
        ' Control.Invoke blocks the calling thread until the UI thread has run the handler.
        Me.Invoke(New ThreeParameterHandler(AddressOf INV_SetPages), v.PageStart, v.PageEnd, v.Pages)
    End Sub

    Private Sub INV_SetPages(ByVal pgFrom As Integer, ByVal pgTo As Integer, ByVal img()() As Byte)

    End Sub

    ''' <summary>
    ''' The target viewer is passed as Object so that one handler can serve both picImage and
    ''' picMosaic.
    ''' </summary>
    Private Delegate Sub SetImagePageHandler(ByVal ctrl As Object, ByVal page As Integer, ByVal pagecount As Integer, ByVal img As Image, ByVal senderID As Integer)
    Private Sub SetImagePage(ByVal i As ImageChangeValue, ByVal senderID As Integer)
        SetImagePage(i.Image, CInt(i.Page), CInt(i.PageCount), senderID)
    End Sub

    Private Sub SetImagePage(ByVal img() As Byte, ByVal page As Integer, ByVal pageCount As Integer, ByVal senderID As Integer)

        Try
            ' The bytes are decoded once. Missing bytes give a blank white page, so the page slot
            ' is still filled.
            Dim im As Image = CreateImage(img)
            ' picImage gets the decoded image and picMosaic gets a clone, so each viewer holds its
            ' own Image object. senderID travels with each page so that pages from a superseded
            ' load can be discarded.
            picImage.Invoke(New SetImagePageHandler(AddressOf INV_SetImagePage), picImage, page, pageCount, im, senderID)

            picMosaic.Invoke(New SetImagePageHandler(AddressOf INV_SetImagePage), picMosaic, page, pageCount, im.Clone, senderID)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Function CreateImage(ByVal img() As Byte) As Image
        If img Is Nothing Then
            Return CreateEmptyPage()
        Else
            Return IxsaLix.Imaging.Graphics.ImageFromByte(img)
        End If
    End Function

    Private Function CreateEmptyPage() As Image

        ' A blank page is a 59 by 79 pixel bitmap cleared to white. The Graphics object is
        ' disposed, but the bitmap is returned to the caller.
        Dim b As New Bitmap(59, 79)
        Dim g As Graphics = Graphics.FromImage(b)

        g.Clear(Color.White)

        g.Dispose()

        Return b

    End Function

    ''' <summary>
    ''' Adds one decoded page to the given viewer on the UI thread, keyed by page number. Page 1
    ''' also becomes the active page, and in picImage it refreshes the big figure.
    ''' </summary>
    Private Sub INV_SetImagePage(ByVal ctrl As Object, ByVal page As Integer, ByVal pageCount As Integer, ByVal img As Image, ByVal senderID As Integer)

        'another instance of FormPatentView was handling this? as FormPatentView is (bad-bad!) a singleton there may be some wild initializations that
        'will end in this method. In this case sender ids differ and we chould not proceed!
        If senderID <> meViewHandlerID Then
            Exit Sub
        End If

        If TypeOf ctrl Is MultipageImage Then
            Dim c As MultipageImage = CType(ctrl, MultipageImage)

            ' A page count of -1 means the count is unknown, so the total set earlier is kept.
            If pageCount > -1 Then
                c.TotalImageCount = pageCount
            End If

            c.Images.Add(page, img)

            If page = 1 Then
                c.SetActImagePosition(1, False)
                ShowBigFigure(1, False)
            End If
        ElseIf TypeOf ctrl Is MosaicView Then
            Dim c As MosaicView = CType(ctrl, MosaicView)
            c.Images.Add(page, img)
            If page = 1 Then
                c.SetActImagePosition(1, False)
            End If
        End If

        ' DoEvents lets the form repaint as each page arrives. Other queued messages may also run
        ' inside this call.
        Application.DoEvents()

    End Sub

#End Region

#Region "Public methods"
    ''' <summary>
    ''' public method to change read not relevant status in gui and set member status.
    ''' </summary>
    Public Sub SetReadNotRel(ByVal memId As Long, _
    ByVal isRead As Boolean, _
    ByVal isNotRel As Boolean)

        ' Updates every member with this memId and redraws the family table, even when memId is
        ' not the member currently shown.
        SetMemStat(memId, isRead, isNotRel)

        'only set button if visible patent is affected
        If meMemId = memId Then
            SetButtonCheck(btnRead, isRead)
            SetButtonCheck(btnNotRel, isNotRel)
        End If

    End Sub

    Private Sub SetMemStat(ByVal memId As Long, ByVal isRead As Boolean, ByVal isNotRel As Boolean)

        For Each mem As SipPatentMember In meFamily.Values
            If mem.MemId = memId Then
                ' Not relevant wins over read. Read alone gives Read, and neither flag gives
                ' 0 (no mark).
                If isNotRel Then
                    mem.Status = (SipPatentMember.MemberStatus.read Or SipPatentMember.MemberStatus.notrelevant)
                ElseIf isRead Then
                    mem.Status = SipPatentMember.MemberStatus.Read
                Else
                    mem.Status = 0
                End If
            End If
        Next

        ' The table is redrawn once, after all matching members have been updated.
        UpdateFamilyTable()

    End Sub

    ''' <summary>
    ''' public method to read read and not relevant status.
    ''' </summary>
    Public Sub GetStat(ByRef isRead As Boolean, ByRef isNotRel As Boolean)
        ' Reports the state of the toolbar buttons, not the Status stored in meFamily.
        isRead = btnRead.Checked
        isNotRel = btnNotRel.Checked
    End Sub

#End Region

#Region "Pp1_changed / picImage_.. Handles biPImage.??"
    Private Function GetTransparentImage() As Image

        ' Returns a 1 by 1 bitmap filled with the transparent brush.
        Dim bmp As New Bitmap(1, 1)
        Dim g As Graphics
        g = Graphics.FromImage(bmp)
        g.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, 1, 1))
        g.Dispose()
        Return bmp

    End Function

    Private Sub picImage_ActiveImageChanged(ByVal actImg As System.Drawing.Image, _
    ByVal imgPos As Integer) Handles picImage.ActiveImageChanged

        ' The big figure is driven by picImage's position after the sync, so both handlers show
        ' the same page in it.
        picMosaic.SetActImagePosition(imgPos, False)
        ShowBigFigure(picImage.ActImagePosition, False)

    End Sub

    Private Sub picMosaic_ActiveImageChanged(ByVal actImg As System.Drawing.Image, _
    ByVal imgPos As Integer) Handles picMosaic.ActiveImageChanged

        picImage.SetActImagePosition(imgPos, False)
        ShowBigFigure(picImage.ActImagePosition, False)

    End Sub


    Private Sub picImage_ImageRotationChanged(ByVal newImg As System.Drawing.Image, ByVal imgPos As Integer, ByVal rotation As System.Drawing.RotateFlipType) Handles picImage.ImageRotationChanged

        ' The rotation is mirrored in the mosaic, and the big figure is refreshed with the rotated
        ' page.
        picMosaic.RotateImage(imgPos, rotation)
        ShowBigFigure(picImage.ActImagePosition, False)

    End Sub


    Private Sub picImage_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles picImage.DoubleClick

        ' Only a double-click opens the big-figure window. Every other caller of ShowBigFigure
        ' passes False and only refreshes the window if it is already visible.
        ShowBigFigure(picImage.ActImagePosition, True)


    End Sub

    ''' <summary>
    ''' shows big figure.
    ''' </summary>
    ''' <param name="imgPos">image to show.</param>
    ''' <param name="doShowForm">if set to <c>true</c> [do show form].</param>
    Private Sub ShowBigFigure(ByVal imgPos As Integer, ByVal doShowForm As Boolean)

        Try

            If doShowForm Then
                FormBigFig.ShowForm(Me.Parent, True)
            End If

            ' While the window is hidden nothing is set; it picks up the active page the next time
            ' it is shown through this method.
            If FormBigFig.Visible Then
                FormBigFig.SetPicture(picImage.Images.GetPage(imgPos))
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private ReadOnly Property FormBigFig() As FormBigFigure
        Get
            ' The window is created lazily on first access and then reused, with a clone of this
            ' form's icon.
            If Me.meFormBigFig Is Nothing Then
                meFormBigFig = New FormBigFigure
                meFormBigFig.Icon = CType(Me.Icon.Clone, Icon)
            End If
            Return meFormBigFig
        End Get
    End Property

#End Region

#Region "Button"


    ''' <summary>
    ''' loads meta and full text in selected results language.
    ''' </summary>
    Private Sub btnFTLG_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles btnFTLG.ItemSelected

        'set option as seleted language
        INavOptions.ExtendedInterface.Default.ViewerLanguage = btnFTLG.Text

        'load meta and fulltext in selected language
        If meViewHandler IsNot Nothing Then
            'At first store current scroll position. We have to scroll the fulltext to top 
            'after loading ftxt in new lnguage because otherwise the caption of the first 
            'section will disappear because it is lost above the scroll position. We have to 
            'restore this after loading fulltext in selected language.
            meScrollPos = txtPatentInfo.ScrollPosition

            meViewHandler.LoadFullTextFromServer(btnFTLG.Text, False)
        End If

    End Sub

    Private Sub btnDocComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocComment.Click

        If meFamily.ContainsKey(meDocId) Then
            ' The comment event is raised only when the current document is in meFamily.
            RaiseEvent ButtonClick(ButtonClickType.DocComment, meFamily(meDocId))
        End If

    End Sub


    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click

        ' Pending document-comment changes are checked before navigating away. The loading circle
        ' is hidden, and after the event the chart is disabled if it has a status.
        CheckDocCmtChange()
        HostLoadingCircle.Visible = False

        If meFamily.ContainsKey(meDocId) Then
            RaiseEvent ButtonClick(ButtonClickType.Back, meFamily(meDocId))
        End If

        If Me.chart.GetStatus() IsNot Nothing Then
            Me.chart.DisableAll()
        End If

    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click

        ' Mirrors btnUp_Click but raises Forward.
        CheckDocCmtChange()
        HostLoadingCircle.Visible = False

        If meFamily.ContainsKey(meDocId) Then
            RaiseEvent ButtonClick(ButtonClickType.Forward, meFamily(meDocId))
        End If

        If Me.chart.GetStatus() IsNot Nothing Then
            Me.chart.DisableAll()
        End If

    End Sub

    Private Sub btnRead_CheckedChanged(ByVal newCheckState As Boolean) Handles btnRead.CheckedChanged

        ' Checking Read sends status 8 to the citation tree and raises CheckOn. Unchecking also
        ' clears not relevant and sends 0. The citation tree interface is created lazily and is
        ' updated only when getStatus returns something.
        If btnRead.Checked Then

            'btnRead now depushed - change SipSimpleButton check property state
            'BtnRead.FixedMStat is used to set mouse state to mouse over. This is
            'needed because btn.checked is drawn with mouse hover when MouseState is equal to 2.
            'This state conflicts with the button state, because it must mek clear, if button is
            'checked or not. Mouse state is depending on mouse action, so the state will remain
            'always to moue over, it must be manually set to normal. So fixedMstat will tell btn render
            'function to always draw the button with set mouse state and ignoring the current mouse
            'state.
            SetButtonCheck(btnRead, True)

            'set config and status in citation tree API
            If citTree Is Nothing Then
                citTree = New SIPCitationTree.Itf
            End If
            If citTree.getStatus IsNot Nothing Then
                citTree.changeStatus(CInt(meDocId), 8)
            End If

            'set status in family table
            If meFamily.ContainsKey(meDocId) Then
                RaiseEvent ButtonClick(ButtonClickType.CheckOn, meFamily(meDocId))
            End If

        Else

            'btnRead now undepushed - change button check property BUT NOT FIXED MOUSE STAT to normal,
            'so mouse state will not be overruled by fixedmstat.
            SetButtonCheck(btnNotRel, False)
            ' Not relevant is cleared together with Read, so not relevant is never left set
            ' without read.
            SetButtonCheck(btnRead, False)

            If citTree Is Nothing Then
                citTree = New SIPCitationTree.Itf
            End If
            If citTree.getStatus IsNot Nothing Then
                citTree.changeStatus(CInt(meDocId), 0)
            End If

            'set status in family table
            If meFamily.ContainsKey(meDocId) Then
                RaiseEvent ButtonClick(ButtonClickType.CheckOff, meFamily(meDocId))
            End If

        End If

    End Sub

    Private Sub btnNotRel_CheckedChanged(ByVal newCheckState As Boolean) Handles btnNotRel.CheckedChanged

        If btnNotRel.Checked Then

            ' Checking not relevant also checks Read, which matches SetMemStat, where not relevant
            ' always sets both flags.
            SetButtonCheck(btnNotRel, True)

            'set read button if not checked yet.
            SetButtonCheck(btnRead, True)

            If citTree Is Nothing Then
                citTree = New SIPCitationTree.Itf
            End If
            If citTree.getStatus IsNot Nothing Then
                ' 24 is the value sent for not relevant; read alone sends 8 and cleared sends 0.
                citTree.changeStatus(CInt(meDocId), 24)
            End If

            'set status in family table
            If meFamily.ContainsKey(meDocId) Then
                RaiseEvent ButtonClick(ButtonClickType.NotRelOn, meFamily(meDocId))
            End If

        Else

            SetButtonCheck(btnNotRel, False)

            If citTree Is Nothing Then
                citTree = New SIPCitationTree.Itf
            End If
            If citTree.getStatus IsNot Nothing Then
                ' Clearing not relevant falls back to 8 if Read is still checked, and to 0
                ' otherwise.
                If btnRead.Checked Then
                    citTree.changeStatus(CInt(meDocId), 8)
                Else
                    citTree.changeStatus(CInt(meDocId), 0)
                End If
            End If

            'set status in family table
            If meFamily.ContainsKey(meDocId) Then
                RaiseEvent ButtonClick(ButtonClickType.NotRelOff, meFamily(meDocId))
            End If

        End If

    End Sub

    Private Sub SetButtonCheck(ByVal btn As LocalisedControls.ToolStripButtonControl, _
    ByVal isChecked As Boolean)

        If isChecked Then
            btn.SetChecked(True, False)
            btn.FixedMStat = IxsaLix.Controls.Constants.MouseState.MOUSE_OVER
        Else
            btn.SetChecked(False, False)
            btn.FixedMStat = IxsaLix.Controls.Constants.MouseState.NORMAL
        End If

    End Sub

#End Region

#Region "txtPatentinfo / txtPatentinfoSearch"

    Private Sub txtPatentInfo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles txtPatentInfo.LinkClicked

        Try
            ' The link text is opened with the shell's default handler. Any failure is both
            ' reported and shown in a message box.
            System.Diagnostics.Process.Start(e.LinkText)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub txtDocNo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDocNo.MouseDown


        ' A left click opens the document in the browser; any other mouse button shows the
        ' document number menu.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            StartBrowser(meDocId)
        Else
            ShowDocNoMenu()
        End If

    End Sub

    Private Sub picDownloadPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picDownloadPdf.Click

        meViewHandler.DownloadPDF(True)

    End Sub

    Private Sub btnSendPerEMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendPerEMail.Click

        Try
            ' The subject is CC followed by DocNo. The query characters in the body link are
            ' written as %3F and %26 so that they stay inside the mailto body. A meDocId missing
            ' from meFamily throws and ends up in the Catch.
            System.Diagnostics.Process.Start("mailto:?Subject=interesting patent: " & Me.meFamily.Item(meDocId).CC & Me.meFamily.Item(meDocId).DocNo & "&Body=http://www.patent-portal.example/13_Data/PatentViewer.aspx%3Ftyp=1%26ff=%26d=" & Me.meDocId.ToString)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub picLegStat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLegStat.Click
        ShowLegalStatus(Me.meMemId)
    End Sub

    Private Sub btnHLMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHLMenu.Click

        Me.ShowHighlightingMenu()

    End Sub

    Private Sub btnKeywordsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKeywordsMenu.Click

        Me.ShowKeyWords()

    End Sub

    Public Sub ShowHighlightingMenu()
        ' The dialog is owned by the parent when the form has one.
        If Me.Parent Is Nothing Then
            BELTETO.TextHighlighting.Schema.Default.ShowDialog(False)
        Else
            BELTETO.TextHighlighting.Schema.Default.ShowDialog(False, Me.Parent)
        End If
    End Sub

    Public Sub ShowKeyWords()
        ' Passes the title, abstract, claims and description of the loaded full text before
        ' showing the dialog.
        KeyWords.Itf.SetText(meFullText.GetText(FullTextType.Title), meFullText.GetText(FullTextType.Abstract), meFullText.GetText(FullTextType.Claims), meFullText.GetText(FullTextType.Description))
        KeyWords.Itf.ShowDialog()
    End Sub

    Private Sub txtPatentInfo_SipLinkClicked(ByVal l As SipFlatTextBox.Link) Handles txtPatentInfo.SipLinkClicked

        'id clicked is a sip specific link
        If TypeOf l Is DocIdLink Then
            Dim docLnk As DocIdLink = CType(l, DocIdLink)

            ' Flags are checked in the order LS, PDF, DocLink. A link with none of them set is a
            ' plain document link and switches the viewer to that patent.
            If docLnk.IsLs Then
                ShowLegalStatus(meFamily.Item(docLnk.DocId).MemId)
            ElseIf docLnk.IsPdf Then

                Dim downlFile As String

                Dim pat As SipPatentMember = meFamily.Item(docLnk.DocId)

                Dim myTmp As New INavOptions.TempDirectory
                'set file and download pdf from server
                downlFile = myTmp.ImageDirectory & "\" & pat.CC & pat.DocNo & pat.KD & ".pdf"
                ' The file is saved as CC, DocNo and KD joined with .pdf in the temporary image
                ' directory. For example, CC EP, DocNo 1234567 and KD A1 give EP1234567A1.pdf.
                Dim pdfDownload As New SipImageDownload.ImageDownload(pat.CC, pat.DocNo, pat.KD)
                pdfDownload.StartDownloadPDF(downlFile, True)

            ElseIf docLnk.IsDocLink Then
                ShowDocLinks(docLnk.DocId)
            Else
                ' The search buttons are disabled while the new patent loads.
                SetSearchButtonEnabled(False, btnInvToSarch)
                SetSearchButtonEnabled(False, btnAppToSarch)
                SetSearchButtonEnabled(False, btnIPCToSarch)

                'get infos of clicked patent and start new search
                meDocId = docLnk.DocId
                ' Raising meViewHandlerID makes pages still arriving for the previous patent carry
                ' an older senderID, so INV_SetImagePage drops them.
                meViewHandlerID += 1
                'disable control that is marked as control containing old document
                Me.HostLoadingCircle.Visible = False
                meViewHandler.SwitchPatent(meDocId, meMemId, meViewHandlerID)

                If meFamily.ContainsKey(meDocId) Then
                    RaiseEvent PatentChange(meFamily.Item(meDocId))
                End If

            End If

            ' Clears the selection so the click does not leave text selected.
            txtPatentInfo.SelectionStart = 0
            txtPatentInfo.SelectionLength = 0

        ElseIf TypeOf l Is MemStatLink Then

            Me.SwitchMemStat(CType(l, MemStatLink))
        ElseIf TypeOf l Is SectionLink Then
            Dim sl As SectionLink = CType(l, SectionLink)

            ' The scroll position is saved before the full text is rebuilt with the toggled
            ' section.
            meScrollPos = txtPatentInfo.ScrollPosition
            'change expand status and call update fulltext to update fulltextbox
            meFullText.SwitchExpanded(sl.Type)
            UpdateFulltext(meFullText)
        ElseIf TypeOf l Is SortLink Then
            ' The clicked column is remembered, and its order toggles on each click. The column
            ' and direction are stored on the view handler before the table is rebuilt.
            meLastSortCol = CType(CType(l, SortLink).Sort, Column)
            Dim so As Windows.Forms.SortOrder = GetSortOrder(CInt(meLastSortCol))
            meViewHandler.LastSortCol = meLastSortCol
            meViewHandler.LastSortDirection = so
            meViewHandler.UpdateFamilyTable(CInt(meLastSortCol), so)

        End If

    End Sub

    Private Sub SwitchMemStat(ByVal sl As MemStatLink)
        ' A status link whose document is not in meFamily does nothing.
        If meFamily.ContainsKey(sl.DocId) Then
            Dim p As SipPatentMember = meFamily(sl.DocId)

            'read not rel logic: each click of the link moves the doc from unread to read, from read to
            'read and not relevant, and from not relevant back to default (neither read nor not relevant)
            If (p.Status And (SipPatentMember.MemberStatus.read Or SipPatentMember.MemberStatus.notrelevant)) = (SipPatentMember.MemberStatus.read Or SipPatentMember.MemberStatus.notrelevant) Then
                p.Status = 0
            ElseIf (p.Status And SipPatentMember.MemberStatus.Read) = SipPatentMember.MemberStatus.Read Then
                p.Status = (SipPatentMember.MemberStatus.read Or SipPatentMember.MemberStatus.notrelevant)
            Else
                p.Status = SipPatentMember.MemberStatus.Read
            End If

            'set status in every member with same memId. Used for same doc number in different languages that are all marked as 
            'read simultaniousely
            For Each mm As SipPatentMember In meFamily.Values
                If mm.MemId = p.MemId Then
                    mm.Status = p.Status
                End If
            Next

            'only if same member id => set buttons
            If p.MemId = meMemId Then
                ' SetReadNotRel runs SetMemStat again with the same status, which triggers a
                ' second table redraw.
                SetReadNotRel(meMemId, p.IsRead, p.IsNotRel)
            End If

            UpdateFamilyTable()

            ' Only this member's new status is uploaded, as a Long, and the upload runs
            ' asynchronously so the UI does not wait for the server.
            Dim u As New SipServerComm.ServerMemStat(GlobMain.Glob.User.Id)
            u.Add(p.MemId, CLng(p.Status))
            u.UploadAsync()

            ' Listeners are notified after the local update and after the upload has been started.
            RaiseEvent MemStatChanged(p.MemId, p.Status)
        End If

    End Sub

    Private Function GetSortOrder(ByVal sortId As Integer) As System.Windows.Forms.SortOrder
        ' The first request for a column returns Ascending, and each later request flips it. For
        ' example, three clicks on column 3 give Ascending, Descending, Ascending. Each column
        ' keeps its own state in mSortOrder.
        If mSortOrder.ContainsKey(sortId) = False Then
            Me.mSortOrder.Add(sortId, Windows.Forms.SortOrder.Ascending)
        Else
            If Me.mSortOrder.Item(sortId) = Windows.Forms.SortOrder.Ascending Then
                Me.mSortOrder.Item(sortId) = Windows.Forms.SortOrder.Descending
            Else
                Me.mSortOrder.Item(sortId) = Windows.Forms.SortOrder.Ascending
            End If
        End If

        Return mSortOrder(sortId)
    End Function


    ''' <summary>
    ''' starts browser with legal status link.
    ''' </summary>
    Private Sub ShowLegalStatus(ByVal memId As Long)
        Try
            'create url
            Dim myUrl As String = GlobMain.Glob.ServerOptions.ValStr(SipServerComm.ServerOptions.OptStr.G_Lnk_LegStatInfo.ToString)
            myUrl = myUrl.Replace("{LG}", New LngSelect.Itf().Language.ToString)
            myUrl = myUrl.Replace("{memid}", CStr(memId))

            'start url in browser
            Process.Start(myUrl)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' calls default browser with ie link
    ''' </summary>
    Private Sub StartBrowser(ByVal docId As Long)

        Try
            ' Failures are reported only, without the message box that the other link handlers
            ' show.
            System.Diagnostics.Process.Start(GetInventionExplorerLink(docId))
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Function GetInventionExplorerLink(ByVal docId As Long) As String
        ' The document id is appended as the last query parameter of a fixed viewer address.
        Return "http://www.patent-portal.example/13_Data/PatentViewer.aspx?typ=1&ff=&d=" & docId.ToString

    End Function


    Private Function GetControl(ByVal inControl As String, ByRef outCtrl As Control) As Boolean

        ' With searchAllChildren set to True, nested controls are searched too, and the first
        ' match wins if several controls share the name.
        Dim ctrls() As Control = Me.Controls.Find(inControl, True)
        If ctrls.Length > 0 Then
            outCtrl = ctrls(0)
            Return True
        End If
        Return False

    End Function
#End Region

End Class
