' A reusable message and input dialog that is filled and shown through ShowForm. ShowForm clears
' the previous action controls, stores the raw message and sets caption, icon and image. It then
' adds the caller's controls, sizes the form and shows it modal or modeless, with or without
' OwnerForm. The ShowInput, ShowError, ShowOk, ShowYesNo, Show and ShowDialog overloads only
' choose preset Buttons, Images and modality before calling ShowForm. Any button among the added
' controls, nested ones included, is routed to Button_Click, which records ClickedButton, raises
' the events and closes the dialog unless told not to.
Imports System.Windows.Forms
Imports IxsaLix.Controls
Imports Tools = IxsaLix.Tools


Namespace Forms
Public Class DialogBox

#Region "Constructor"

    ''' <summary>
    ''' The message label is given the form's back color so it shows no separate background.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.BackColor = System.Drawing.Color.FromArgb(255, 240, 240, 240)

		lblMainInstruction.BackColor = Me.BackColor

	End Sub


#End Region

#Region "Events"

#Region "Action Event"
	''' <summary>
	''' Both events are raised from Button_Click, Action first, before any closing. ButtonClick also
	''' passes the dialog itself.
	''' </summary>
	Public Event Action(ByVal clickedButton As Object)
    Public Event ButtonClick(ByVal sender As DialogBox, ByVal clickedButton As Object)

    ''' <summary>
    ''' Items.Input is one TextBox per dialog that every ShowInput call reuses. Its text is not
    ''' cleared here between calls.
    ''' </summary>
    Public Class ControlsClass
        Public Input As New TextBox()
    End Class

    ''' <summary>
    ''' Every show call re-adds these same button instances, which is why handlers are removed
    ''' before being added. None has empty text, and no preset adds it; ShowForm uses it as the
    ''' value of ClickedButton when nothing was clicked.
    ''' </summary>
    Public Class ButtonsClass
        Public OK As New Button("OK")
        Public Yes As New Button("Yes")
        Public No As New Button("No")
        Public Cancel As New Button("Cancel")
        Public Retry As New Button("Retry")
        Public Close As New Button("Close")
        Public None As New Button("")

    End Class

    ''' <summary>
    ''' SetImage falls back to SipStar when no image is passed. ShowError uses Critical, ShowOk uses
    ''' Info and ShowYesNo uses Question.
    ''' </summary>
    Public Class ImagesClass
        Public SipStar As Image = My.Resources.SipStar
		Public Critical As Image = My.Resources._Error
		Public Info As Image = My.Resources.Info
		Public Question As Image = My.Resources.Question
		Public Warning As Image = My.Resources.Warning
		Public Shield As Image = My.Resources.Shield
		Public Setting As Image = My.Resources.Gear
		Public Delete As Image = My.Resources.Delete
		Public Asterisk As Image = My.Resources._New
		Public Arrow As Image = My.Resources.Arrow
		Public Download As Image = My.Resources.Download
    End Class

    Public Items As New ControlsClass         'Help command to reference the Input TextBox
    Public Buttons As New ButtonsClass            'Built in SIP Message Box Buttons
    Public Images As New ImagesClass              'Built in images
	''' <summary>
	''' Holds the control whose Click reached Button_Click, or Buttons.None if the dialog closed
	''' without a click. After a modal call returns, read it to learn the choice.
	''' </summary>
	Public ClickedButton As Windows.Forms.Control

	''' <summary>
	''' When set, ShowForm passes it as the owner to Show or ShowDialog.
	''' </summary>
	Public OwnerForm As IWin32Window = Nothing

	''' <summary>
	''' Remembers the last icon assigned through Icon, so SetIcon can restore it when a show call
	''' passes none.
	''' </summary>
	Private meIcon As Icon = Nothing
	Public Overloads Property Icon() As Icon
		Get
			Return MyBase.Icon
		End Get
		Set(ByVal value As Icon)
			MyBase.Icon = value
			meIcon = value
		End Set
	End Property

    ''' <summary>
    ''' With False, a click still raises both events, but the dialog stays open until the caller
    ''' closes it.
    ''' </summary>
    Private meHideOnButtonClick As Boolean = True
    Public Property HideOnButtonClick() As Boolean
        Get
            Return meHideOnButtonClick
        End Get
        Set(ByVal value As Boolean)
            meHideOnButtonClick = value
        End Set
    End Property

    ''' <summary>
    ''' Only the panel's direct children are detached here. Nested buttons avoid doubled handlers
    ''' through the remove-then-add in AddChildButtonEvents.
    ''' </summary>
    Private Sub RemoveControls()
        For Each ctrl As Control In pnlActionControls.Controls
            RemoveHandler ctrl.Click, AddressOf Button_Click
        Next
        pnlActionControls.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Controls are added in array order, and that order drives both focus and height. Nothing adds
    ''' no controls. Removing the handler before adding keeps exactly one subscription, even when
    ''' the same button is added again later.
    ''' </summary>
    Public Sub AddControls(ByVal inControls() As Control)

        If Not inControls Is Nothing Then
            For Each ctrl As Windows.Forms.Control In inControls
                pnlActionControls.Controls.Add(ctrl)

                If IsButton(ctrl) Then
					RemoveHandler ctrl.Click, AddressOf Button_Click
					AddHandler ctrl.Click, AddressOf Button_Click
                End If

                AddChildButtonEvents(ctrl)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks all descendants recursively. For example, an OK button placed inside a Panel is wired
    ''' too, so clicks inside composite controls also reach Button_Click.
    ''' </summary>
    Private Sub AddChildButtonEvents(ByVal inControl As Control)
        If Not inControl Is Nothing Then
            For Each ctrl As Control In inControl.Controls
                If IsButton(ctrl) Then
					RemoveHandler ctrl.Click, AddressOf Button_Click
					AddHandler ctrl.Click, AddressOf Button_Click
                End If
                AddChildButtonEvents(ctrl)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The preset DialogBox.Button inherits SipSimpleButton, so it counts as a button here.
    ''' </summary>
    Private Function IsButton(ByVal inObj As Object) As Boolean
        Dim imIsButton As Boolean = False
		If TypeOf inObj Is System.Windows.Forms.Button Or TypeOf inObj Is SipSimpleButton Then
			imIsButton = True
		End If
        Return imIsButton
    End Function


#End Region

#End Region


#Region "Methods"

#Region "Show"

#Region "No Can Create, Quick Dirty Fix"

	''' <summary>
	''' Creates the window handle without showing the form. Any exception is reported rather than
	''' rethrown.
	''' </summary>
	Public Sub DoCreateHandle()
		Try
			CreateHandle()
		Catch ex As Exception
			IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
		End Try
	End Sub

    ''' <summary>
    ''' The order matters. ClickedButton is reset first, so a close without a click reads as None.
    ''' Old controls are removed before new ones are added, and the height is computed last, once
    ''' all controls are in place. A modal call blocks until the dialog closes; a modeless call
    ''' returns at once.
    ''' </summary>
    Public Overloads Sub ShowForm(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image, ByVal inIcon As Icon, ByVal modal As Boolean)
        ClickedButton = Buttons.None

        RemoveControls()
        ' Keeps the unwrapped text, so later rewrapping starts from the original message and not
        ' from already wrapped label text.
        orgMessage = inMessage
        SetTitle(inCaption)
        SetMessage()
        SetIcon(inIcon)
        SetImage(inImage)
        AddControls(inControls)
        SetMeHeight()

		If OwnerForm Is Nothing Then
			If modal Then
				MyBase.ShowDialog()
			Else
				MyBase.Show()
			End If
		Else
			If modal Then
				MyBase.ShowDialog(OwnerForm)
			Else
				MyBase.Show(OwnerForm)
			End If
		End If
    End Sub

    ''' <summary>
    ''' Recomputes the height before showing. Unlike the base method, it returns no DialogResult.
    ''' </summary>
    Public Overloads Sub ShowDialog()
		SetMeHeight()
		MyBase.ShowDialog()
	End Sub

	Public Overloads Sub ShowDialog(ByVal owner As IWin32Window)
		SetMeHeight()
		MyBase.ShowDialog(owner)
	End Sub
#End Region

#Region "Image/Message/Title"

    ''' <summary>
    ''' Reads and writes the picture box directly, so it bypasses the SipStar fallback in SetImage.
    ''' </summary>
    Public Property Image() As Image
        Get
            Return picDialogIcon.BackgroundImage()
        End Get
        Set(ByVal value As Image)
            picDialogIcon.BackgroundImage() = value
        End Set
    End Property

    Private orgMessage As String = ""
    ''' <summary>
    ''' The getter returns the label's wrapped text, which can contain line breaks that the assigned
    ''' value did not.
    ''' </summary>
    Public Property Message() As String
        Get
            Return lblMainInstruction.Text
        End Get
        Set(ByVal value As String)
            orgMessage = value
            SetMessage()
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the label text without wrapping and without resizing the label. Because orgMessage is
    ''' updated, a later resize wraps it.
    ''' </summary>
    Public Sub SetMessageA(ByVal msg As String)
        orgMessage = msg
        lblMainInstruction.Text = msg
    End Sub


    Public Sub SetMessage(ByVal inMessage As String)
        orgMessage = inMessage
        SetMessage()
    End Sub

    ''' <summary>
    ''' Wraps the text to the top bar's width, then sets the label height to the measured text
    ''' height plus 5. A measured height of 34 gives 39. With Nothing, the label is emptied and its
    ''' height is left unchanged.
    ''' </summary>
    Private Sub SetMessage()
        If orgMessage Is Nothing Then
            lblMainInstruction.Text = ""
        Else
            lblMainInstruction.Text = IxsaLix.Tools.Text.WrapText(orgMessage, lblMainInstruction.Font, pnlTopBar.Width)
            lblMainInstruction.Height = IxsaLix.Tools.Text.GetTextSize(lblMainInstruction.Text, lblMainInstruction.Font).Height
            lblMainInstruction.Height += 5
        End If
    End Sub


    ''' <summary>
    ''' Keeps the label as wide as the top bar, which is also the width used for wrapping.
    ''' </summary>
    Private Sub pnlTopBar_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles pnlTopBar.Layout
        lblMainInstruction.Width = pnlTopBar.Width
    End Sub

    ''' <summary>
    ''' Nothing becomes "SIP". Show(message) passes Nothing and ShowDialog(message) passes "SIP", so
    ''' both end with the same caption.
    ''' </summary>
    Private Sub SetTitle(ByVal inCaption As String)
        If inCaption Is Nothing Then
            Text = "SIP"
        Else
            Text = inCaption
        End If

    End Sub

    Private Sub SetImage(ByVal inImage As Image)
        If inImage Is Nothing Then
            picDialogIcon.BackgroundImage() = Images.SipStar
        Else
            picDialogIcon.BackgroundImage() = inImage
        End If

    End Sub

    ''' <summary>
    ''' The Icon setter also stores into meIcon. An icon passed once therefore becomes the fallback
    ''' for later calls that pass none.
    ''' </summary>
    Private Sub SetIcon(ByVal inIcon As Icon)
        If inIcon Is Nothing Then
            Me.Icon = meIcon
        Else
            Me.Icon = inIcon
        End If

    End Sub

#End Region

#Region "Controls"

    ''' <summary>
    ''' Hidden controls stay in the panel and are matched by reference; they are only left out of
    ''' the height sum. Nothing is allowed and hides none.
    ''' </summary>
    Private hiddenControls As Control() = {}
    Public Sub SetHidenControls(ByVal inCtrl() As Control)
        hiddenControls = inCtrl
        SetMeHeight()
    End Sub

    Private Function IsHidden(ByVal inCtrl As Control) As Boolean
        If Not hiddenControls Is Nothing Then
            For Each ctrl As Control In hiddenControls
                If ctrl Is inCtrl Then
                    Return True
                End If
            Next

        End If

        Return False
    End Function

    ''' <summary>
    ''' The client height is the sum of height plus top and bottom margin for each non-hidden action
    ''' control, plus the top bar height; the width is kept. Two 40-pixel buttons with margins of 3
    ''' and an 80-pixel bar give 2 × 46 + 80 = 172.
    ''' </summary>
    Private Sub SetMeHeight()
        Dim newHeight As Integer = 0
        For Each ctrl As Control In pnlActionControls.Controls
            If Not IsHidden(ctrl) Then
                newHeight += ctrl.Height + ctrl.Margin.Top + ctrl.Margin.Bottom
            End If
        Next

        newHeight += pnlTopBar.Height

        Me.ClientSize = New Size(Me.ClientSize.Width, newHeight)

    End Sub

#End Region


    ''' <summary>
    ''' ClickedButton is set first so that event handlers can read it. Close ends a modal
    ''' ShowDialog; in the modeless case FormClosing turns the close into Hide.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		ClickedButton = sender

		RaiseEvent Action(ClickedButton)
        RaiseEvent ButtonClick(Me, ClickedButton)

        If meHideOnButtonClick Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Stretches each action control to the panel width minus its horizontal margins. A 300-pixel
    ''' panel and margins of 3 + 3 give 294.
    ''' </summary>
    Private Sub pnlActionControls_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles pnlActionControls.Layout
        For Each ctrl As Control In pnlActionControls.Controls
            ctrl.Width = Me.pnlActionControls.Width - (ctrl.Margin.Left + ctrl.Margin.Right)
        Next
    End Sub

    ''' <summary>
    ''' Grows the top bar, never shrinks it, so at least 10 pixels stay below the label. With label
    ''' top 12, height 60 and a bar of 70, 72 &gt; 60, so the bar becomes 82. The form height is
    ''' then recomputed.
    ''' </summary>
    Private Sub lblMainInstruction_Layout(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMainInstruction.Layout
        If lblMainInstruction.Height + lblMainInstruction.Top > pnlTopBar.Height - 10 Then
            pnlTopBar.Height = lblMainInstruction.Height + lblMainInstruction.Top + 10
        End If

        SetMeHeight()
    End Sub


#Region "Cosmetics"

    ''' <summary>
    ''' Closing a modal dialog only ends ShowDialog, which keeps the form; any other closing is
    ''' cancelled and the form is hidden, so one instance can be shown again and again. Closing it
    ''' from the title bar ends ShowDialog and leaves ClickedButton at Buttons.None.
    ''' </summary>
    Private Sub DialogBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = Not Me.Modal
        If e.Cancel Then MyBase.Hide()

    End Sub

    Private Sub DialogBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		Me.SetTopLevel(True)
		SetFirstControlFocus()
	End Sub

	''' <summary>
	''' Focus is set from a separate thread after a 300 ms pause, not inside the Load handler.
	''' </summary>
	Private Sub SetFirstControlFocus()
		Dim trASync As New System.Threading.Thread(AddressOf THREAD_SetFirstControlFocus)
		trASync.Start()
    End Sub

    ''' <summary>
    ''' On the worker thread InvokeRequired is true, so the focus call is marshalled to the UI
    ''' thread. Exceptions are reported instead of escaping the thread.
    ''' </summary>
    Private Sub THREAD_SetFirstControlFocus()
		System.Threading.Thread.Sleep(300)
		Try
			If Me.InvokeRequired Then
                Me.Invoke(New Handlers.NoParameterHandler(AddressOf INVOKE_SetFirstControlFocus))
            Else
                INVOKE_SetFirstControlFocus()
            End If
		Catch ex As Exception
			Diagnostics.ErrorReporting.ReportError(ex)
		End Try
	End Sub

    ''' <summary>
    ''' Focuses the first direct panel child, in panel order, that is a text box or a button. For
    ''' ShowInput this is Items.Input, ahead of OK.
    ''' </summary>
    Private Sub INVOKE_SetFirstControlFocus()
        Try


            For Each ctrl As Control In pnlActionControls.Controls
				If TypeOf ctrl Is MaskedTextBox Or TypeOf ctrl Is TextBox Or TypeOf ctrl Is RichTextBox Or TypeOf ctrl Is System.Windows.Forms.Button Or TypeOf ctrl Is SipSimpleButton Then
                    ctrl.Focus()
					Exit For
                End If
            Next
		Catch ex As Exception
			Diagnostics.ErrorReporting.ReportError(ex)
		End Try
	End Sub

    ''' <summary>
    ''' Rewraps the stored original message to the new width after the user finishes resizing.
    ''' </summary>
    Private Sub DialogBox_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        SetMessage()
    End Sub

#End Region

#End Region


    Public Sub ShowInput(ByVal inMessage As String)
        ShowInput(inMessage, Nothing)
    End Sub

    Public Sub ShowInput(ByVal inMessage As String, ByVal inCaption As String)
        ShowInput(inMessage, inCaption, Nothing)
    End Sub

    ''' <summary>
    ''' Modal, so once this returns the caller can read Items.Input.Text and ClickedButton.
    ''' </summary>
    Public Sub ShowInput(ByVal inMessage As String, ByVal inCaption As String, ByVal inPicture As Image)
        ShowDialog(inMessage, inCaption, New Control() {Items.Input, Buttons.OK, Buttons.Cancel}, inPicture)
    End Sub

    Public Sub ShowError(ByVal inMessage As String)
        ShowError(inMessage, Nothing)
    End Sub

    Public Sub ShowError(ByVal inMessage As String, ByVal inCaption As String)
        ' Shows only Close with the Critical image, modal.
        ShowDialog(inMessage, inCaption, New Control() {Buttons.Close}, Images.Critical)
    End Sub

    Public Sub ShowOk(ByVal inMessage As String)
        ShowOk(inMessage, Nothing)
    End Sub

    Public Sub ShowOk(ByVal inMessage As String, ByVal inCaption As String)
        ShowDialog(inMessage, inCaption, New Control() {Buttons.OK}, Images.Info)
    End Sub

    Public Sub ShowOk(ByVal inMessage As String, ByVal inCaption As String, ByVal inPicutre As Image)
        ShowDialog(inMessage, inCaption, New Control() {Buttons.OK}, inPicutre)
    End Sub

    Public Sub ShowYesNo(ByVal inMessage As String)
        ShowYesNo(inMessage, Nothing)
    End Sub

    Public Sub ShowYesNo(ByVal inMessage As String, ByVal inCaption As String)
        ShowDialog(inMessage, inCaption, New Control() {Buttons.Yes, Buttons.No}, Images.Question)
    End Sub

    Public Sub ShowYesNo(ByVal inMessage As String, ByVal inCaption As String, ByVal inPicutre As Image)
        ShowDialog(inMessage, inCaption, New Control() {Buttons.Yes, Buttons.No}, inPicutre)
    End Sub


    ''' <summary>
    ''' Every Show overload ends in ShowForm with modal False and returns immediately.
    ''' </summary>
    Public Sub Show(ByVal inMessage As String)
        Show(inMessage, Nothing)
    End Sub

    Public Sub Show(ByVal inMessage As String, ByVal inCaption As String)
        Show(inMessage, inCaption, Nothing)
    End Sub

    Public Sub Show(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control)
        Show(inMessage, inCaption, inControls, Nothing)
    End Sub

    Public Sub Show(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image)
        Show(inMessage, inCaption, inControls, inImage, Nothing)
    End Sub

    Public Sub Show(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image, ByVal inIcon As Icon)
        ShowForm(inMessage, inCaption, inControls, inImage, inIcon, False)
    End Sub


    Public Overloads Sub ShowDialog(ByVal inMessage As String)
        ShowDialog(inMessage, "SIP")
    End Sub

    Public Overloads Sub ShowDialog(ByVal inMessage As String, ByVal inCaption As String)
        ShowDialog(inMessage, inCaption, Nothing)
    End Sub

    Public Overloads Sub ShowDialog(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control)
        ShowDialog(inMessage, inCaption, inControls, Nothing)
    End Sub

    Public Overloads Sub ShowDialog(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image)
        ShowDialog(inMessage, inCaption, inControls, inImage, Nothing)
    End Sub

    ''' <summary>
    ''' Every message-taking ShowDialog overload ends here, modal.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image, ByVal inIcon As Icon)
        ShowForm(inMessage, inCaption, inControls, inImage, inIcon, True)
    End Sub

#End Region


    ''' <summary>
    ''' The preset dialog button, with a transparent background and border, a left-aligned arrow
    ''' image and a fixed height.
    ''' </summary>
    Public Class Button
        Inherits SipSimpleButton

        Public Sub New()
            MyBase.New()
            Init()
        End Sub

        Public Sub New(ByVal inText As String)
            MyBase.New(inText)
            Init()
        End Sub

        ''' <summary>
        ''' Raises OnClick with synthetic left-click arguments, so Click handlers, Button_Click
        ''' included, run as for a real click.
        ''' </summary>
        Public Overloads Sub PerformClick()
            Me.OnClick(New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        End Sub

        ''' <summary>
        ''' The height of 40 is what SetMeHeight sums for each preset button. The resource arrow is
        ''' scaled to a 16 × 16 thumbnail.
        ''' </summary>
        Public Sub Init()
            Me.Font = New System.Drawing.Font(Me.Font.FontFamily, 9.75)
            Me.ForeColor = System.Drawing.Color.FromArgb(255, 15, 34, 125)
            Me.UseFixedBackColor = True
            Me.TextAlign = SipSimpleButton.SipButtonTextAlign.left
            FixedBackColor = System.Drawing.Color.Transparent
            Dim callbackData As System.IntPtr
            Me.Image = My.Resources.Arrow.GetThumbnailImage(16, 16, Nothing, callbackData)
            Me.Height = 40
        End Sub

        ''' <summary>
        ''' The normal-state border pen and the brush below are both transparent, and a new object
        ''' is created on each read.
        ''' </summary>
        Default Protected Overrides ReadOnly Property NormalBorderPen(ByVal inStyle As IxsaLix.Controls.Constants.Colors.ColorStyle) As System.Drawing.Pen
            Get
                Return New System.Drawing.Pen(System.Drawing.Color.Transparent)
            End Get
        End Property

        Protected Overrides ReadOnly Property NormalBorderBrush(ByVal inStyle As IxsaLix.Controls.Constants.Colors.ColorStyle) As System.Drawing.Brush
            Get
                Return New System.Drawing.SolidBrush(System.Drawing.Color.Transparent)
            End Get

        End Property

        ''' <summary>
        ''' Changes the text color on hover. MouseLeave restores the color set in Init.
        ''' </summary>
        Private Sub Button_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
			Me.ForeColor = System.Drawing.Color.FromArgb(255, 0, 91, 183)
        End Sub

        Private Sub Button_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
            Me.ForeColor = System.Drawing.Color.FromArgb(255, 15, 34, 125)
        End Sub

    End Class


End Class
End Namespace
