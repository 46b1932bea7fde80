' Wraps a RichTextBox in a Panel that adds padding and a one-pixel border, and re-raises the inner
' box's events with the panel as sender. It adds clickable links: each Link is located by its text
' in the plain text whenever the text changes, and mouse moves and clicks test character indexes
' against those ranges to switch the cursor, show a tooltip and raise SipLinkClicked. In
' SipScrollBar mode its own scroll bar replaces the native one; bar value and box scroll offset
' are kept in step through EM_GETSCROLLPOS and EM_SETSCROLLPOS, with the noEvent flag breaking the
' feedback loop. Scroll and marker updates run on short threads that sleep and then marshal back
' through the Invoke overloads, which do nothing while no handle exists. Init has to run before
' any member is used, because nearly every property forwards to TextBox.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class SipFlatTextBox
        Inherits Panel

#Region " Links and Tooltips "

        ''' <summary>
        ''' Raised from a mouse click whose character index falls in a link's range. The argument is
        ''' the same Link instance stored in Links, so a handler that changes it changes the stored
        ''' link.
        ''' </summary>
        Public Event SipLinkClicked(ByVal l As Link)

        ''' <summary>
        ''' A text snippet marked as clickable. Start and End are character offsets into the plain
        ''' text, written by SetLinkPosition; both become -1 when the snippet is not found.
        ''' </summary>
        Public Class Link
            ''' <summary>
            ''' Key of the link in LinkList, so it has to be unique: adding a second link with the
            ''' same Index throws from Dictionary.Add.
            ''' </summary>
            Public Index As Long = 0
            Public Text As String = ""
            Public Start As Integer = 0
            ''' <summary>
            ''' End is Start plus the text length, one past the last character. The hit test treats
            ''' it as inclusive. For "see docs" with link "docs", Start is 4, End is 8, and indexes
            ''' 4 through 8 count as on the link.
            ''' </summary>
            Public [End] As Integer = 0

            ''' <summary>
            ''' URL and Key are only stored by this control. They reach SipLinkClicked handlers with
            ''' the link.
            ''' </summary>
            Public URL As String = ""
            Public Key As String = ""

            ''' <summary>
            ''' When not empty, it is shown for 5 seconds near the pointer while the pointer is over
            ''' the link.
            ''' </summary>
            Public ToolTip As String = ""

            Public Sub New()

            End Sub

            ''' <summary>
            ''' Start and End stay 0 until the link is positioned, so until then the link covers
            ''' character 0.
            ''' </summary>
            Public Sub New(ByVal idx As Long, ByVal txt As String)
                Text = txt
                Index = idx
            End Sub

            Public Sub New(ByVal idx As Long, ByVal txt As String, ByVal inUrl As String, ByVal inKey As String)
                Text = txt
                Index = idx
                URL = inUrl
                Key = inKey
            End Sub
        End Class

        ''' <summary>
        ''' Dictionary of links keyed by Link.Index. Add is Shadows, so a call made through a
        ''' Dictionary-typed reference skips LinkAdded. On a duplicate key the exception is thrown
        ''' before the event is raised.
        ''' </summary>
        <System.Runtime.InteropServices.ComVisible(False)> _
        Public Class LinkList
            Inherits Dictionary(Of Long, Link)

            Public Event LinkAdded(ByVal l As Link)

            Public Sub New()

            End Sub

            Public Shadows Sub Add(ByVal inLink As Link)
                MyBase.Add(inLink.Index, inLink)
                RaiseEvent LinkAdded(inLink)
            End Sub
        End Class
        ''' <summary>
        ''' Adding a link does not position it. Positions are set by the next SetLinkPositions call,
        ''' or by a text change while AutoUpdateLinks is on.
        ''' </summary>
        Public WithEvents Links As New LinkList

        ''' <summary>
        ''' When true, every TextChanged of the inner box recomputes all link positions.
        ''' </summary>
        Private meAutoUpdateLinks As Boolean = True
        Public Property AutoUpdateLinks As Boolean
            Get
                Return meAutoUpdateLinks
            End Get
            Set(ByVal value As Boolean)
                meAutoUpdateLinks = value
            End Set
        End Property

        ''' <summary>
        ''' When true, Ctrl+F in the inner box opens the search dialog.
        ''' </summary>
        Private meSimpleSearchEnabled As Boolean = False
        Public Property SimpleSearchEnabled As Boolean
            Get
                Return meSimpleSearchEnabled
            End Get
            Set(ByVal value As Boolean)
                meSimpleSearchEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' These handlers re-raise the inner box's events through the Shadows events below, with
        ''' the panel as sender, so subscribers see this control and not the RichTextBox.
        ''' </summary>
        Private Sub TextBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox.Click
            RaiseEvent Click(Me, e)
        End Sub

        Private Sub TextBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox.DoubleClick
            RaiseEvent DoubleClick(Me, e)
        End Sub

        Private Sub TextBox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox.GotFocus
            RaiseEvent GotFocus(Me, e)
        End Sub

        Private Sub TextBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox.LostFocus
            RaiseEvent LostFocus(Me, e)
        End Sub

        ''' <summary>
        ''' KeyData has to equal Control+F exactly, so Ctrl+Shift+F does not open the dialog.
        ''' KeyDown is still forwarded afterwards with the same e, so listeners can see the key.
        ''' </summary>
        Private Sub SipExtTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyDown
            If meSimpleSearchEnabled Then
                If e.KeyData = (Keys.Control Or Keys.F) Then
                    ShowSearchDialog()
                End If
            End If

            RaiseEvent KeyDown(Me, e)
        End Sub

        Private Sub ShowSearchDialog()
            ' The SearchDialog getter runs before the array argument is built. On the first call
            ' it is what creates the text box and buttons placed in the array.
            SearchDialog.Show("Suchen Nach:", "Suchen", New Control() {meDialogTextBox, meDialogOkButton, meDialogCancelButton})
            meDialogTextBox.Focus()
        End Sub

        ''' <summary>
        ''' Created lazily and reused for every opening, so the last search text stays in the
        ''' dialog.
        ''' </summary>
        Dim meSearchDialog As IxsaLix.Forms.DialogBox = Nothing
        Dim meDialogTextBox As System.Windows.Forms.TextBox = Nothing
        Dim meDialogOkButton As IxsaLix.Forms.DialogBox.Button = Nothing
        Dim meDialogCancelButton As IxsaLix.Forms.DialogBox.Button = Nothing

        Private ReadOnly Property SearchDialog As IxsaLix.Forms.DialogBox
            Get
                If meSearchDialog Is Nothing Then
                    meSearchDialog = New IxsaLix.Forms.DialogBox
                    meDialogTextBox = New System.Windows.Forms.TextBox
                    meDialogOkButton = New IxsaLix.Forms.DialogBox.Button("Weitersuchen")
                    meDialogCancelButton = meSearchDialog.Buttons.Cancel
                    ' The dialog stays open after each click, so "continue searching" can be
                    ' pressed repeatedly. Cancel and Escape hide it explicitly.
                    meSearchDialog.HideOnButtonClick = False

                    AddHandler meDialogTextBox.KeyDown, AddressOf DialogText_KeyDown
                    AddHandler meSearchDialog.Action, AddressOf SearchDialog_Action
                End If

                Return meSearchDialog
            End Get
        End Property

        ''' <summary>
        ''' The search starts one character after the current selection start, so repeated clicks
        ''' move past the match that RichTextBox.Find just selected. With no match from there, it
        ''' searches again from 0. Example: a match selected at 4 makes the next search start at 5.
        ''' With the caret at 0 the search starts at 1, so a match at 0 is only found by the
        ''' wrap-around search.
        ''' </summary>
        Private Sub SearchDialog_Action(ByVal button As Object)
            If button Is meDialogOkButton Then
                If meDialogTextBox.Text.Trim.Length > 0 Then
                    Dim startIdx As Integer = SelectionStart
                    If startIdx = 0 Then
                        startIdx = 1
                    Else
                        startIdx = startIdx + 1
                    End If

                    ' A start beyond the end wraps to 0. For empty text, 1 exceeds length 0, so
                    ' the search starts at 0.
                    If startIdx > TextBox.TextLength Then
                        startIdx = 0
                    End If

                    If TextBox.Find(meDialogTextBox.Text.Trim, startIdx, RichTextBoxFinds.None) = -1 Then
                        TextBox.Find(meDialogTextBox.Text.Trim, 0, RichTextBoxFinds.None)
                    End If
                End If
            ElseIf button Is meDialogCancelButton Then
                SearchDialog.Hide()
            End If
        End Sub

        ''' <summary>
        ''' Enter with non-empty text clicks the continue button, so it follows the same path as a
        ''' mouse click. SuppressKeyPress keeps the Enter from also reaching the dialog's text box.
        ''' Enter with empty text does nothing.
        ''' </summary>
        Private Sub DialogText_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                If meDialogTextBox.Text.Trim.Length > 0 Then
                    e.SuppressKeyPress = True
                    meDialogOkButton.PerformClick()
                End If
            ElseIf e.KeyCode = Keys.Escape Then
                SearchDialog.Hide()
            End If
        End Sub

        Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox.KeyPress
            RaiseEvent KeyPress(Me, e)
        End Sub

        ''' <summary>
        ''' meLastMoveIsLink and meLastLinkIndex remember the link under the last mouse move. The
        ''' cursor and tooltip are then set only on entering a link or moving to a different one,
        ''' not on every move inside it.
        ''' </summary>
        Private meToolTipHandler As New System.Windows.Forms.ToolTip
        Private meLastMoveIsLink As Boolean = False
        Private meLastLinkIndex As Long = -1
        Private Sub SipExtTextBox_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox.MouseClick
            Dim ol As New Link

            ' ol is replaced by the stored link when a link is hit, and left as the empty Link
            ' when none is.
            If GetLinkUnder(New Point(e.X, e.Y), ol) Then
                RaiseEvent SipLinkClicked(ol)
            End If
        End Sub


        Private Sub SipExtTextBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox.MouseMove
            Dim ol As Link = Nothing
            If GetLinkUnder(New Point(e.X, e.Y), ol) Then
                ' Moving straight from one link onto another changes the index, so the second
                ' link's tooltip is shown without first leaving the links.
                If meLastMoveIsLink = False Or meLastLinkIndex <> ol.Index Then
                    TextBox.Cursor = Cursors.Hand
                    If ol.ToolTip.Length > 0 Then
                        meToolTipHandler.Show(ol.ToolTip, Me, New Point(e.X + 20, e.Y + 20), 5000)
                    End If
                    meLastLinkIndex = ol.Index
                    meLastMoveIsLink = True
                End If
            ElseIf meLastMoveIsLink Then
                ' On leaving a link the cursor goes back to the one set through the Cursor
                ' property.
                TextBox.Cursor = meCursor
                meToolTipHandler.Hide(Me)
                meLastMoveIsLink = False
            End If
        End Sub

#Disable Warning
        ''' <summary>
        ''' A second handler for the same event. It does not check noEvent, so SetText with
        ''' withoutEvent still recomputes link positions.
        ''' </summary>
        Private Sub SipExtTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox.TextChanged
            If AutoUpdateLinks = True Then
                SetLinkPositions()
            End If
        End Sub
#Enable Warning

        ''' <summary>
        ''' Uses the plain Text, not the RTF, so positions are character indexes comparable with
        ''' GetCharIndexFromPosition.
        ''' </summary>
        Public Sub SetLinkPositions()
            THREAD_SetLinkPositions(Text)
        End Sub

        ''' <summary>
        ''' Runs on the calling thread. Links are placed in the dictionary's enumeration order. Each
        ''' placement sees the new ranges of links already placed and the old ranges of the rest.
        ''' Example with text "a b a" and two links both "a": the first gets 0 to 1; the second
        ''' first finds 0, which is inside the first, searches again from 2, and gets 4 to 5.
        ''' </summary>
        Public Sub THREAD_SetLinkPositions(ByVal inText As String)
            For Each ol As Link In Links.Values
                SetLinkPosition(ol, inText)
            Next
        End Sub

        ''' <summary>
        ''' Looks for the first occurrence of the link text in the plain text. If that spot is
        ''' already inside a link's range, it searches once more, starting after that link's End.
        ''' The first link whose range matches wins. If that is this link itself, from an earlier
        ''' pass, the spot is kept. If the text is not found, Start becomes -1.
        ''' </summary>
        Private Sub SetLinkPosition(ByVal inLink As Link, ByVal inText As String)
            ' An empty link text matches at 0.
            Dim idx As Integer = inText.IndexOf(inLink.Text)
            Dim already As Link = Nothing

            If IndexIsLink(idx, already) = True AndAlso already IsNot inLink Then
                ' nach dem ersten ende
                If already.End + 1 < inText.Length Then
                    idx = inText.IndexOf(inLink.Text, already.End + 1)
                End If
            End If

            inLink.Start = idx
            ' Not found: both ends become -1.
            If idx < 0 Then
                inLink.End = -1
            Else
                inLink.End = inLink.Start + inLink.Text.Length
            End If
        End Sub

        ''' <summary>
        ''' Reports only whether some link is under the point; the found link is discarded.
        ''' </summary>
        Private Function GetLinkUnder(ByVal p As Point) As Boolean
            Return IndexIsLink(GetCharIndexFromPosition(p), New Link)
        End Function

        ''' <summary>
        ''' outLink is left unchanged when no link is under the point.
        ''' </summary>
        Private Function GetLinkUnder(ByVal p As Point, ByRef outLink As Link) As Boolean
            Return IndexIsLink(GetCharIndexFromPosition(p), outLink)
        End Function

        ''' <summary>
        ''' When ranges overlap, the first matching link in enumeration order wins.
        ''' </summary>
        Private Function IndexIsLink(ByVal idx As Integer, ByRef outLink As Link) As Boolean
            For Each ol As Link In Links.Values
                If CheckLinkHasIndex(idx, ol) = True Then
                    outLink = ol
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Both ends are inclusive: Start 4 and End 8 accept indexes 4 through 8.
        ''' </summary>
        Private Function CheckLinkHasIndex(ByVal idx As Integer, ByVal inLink As Link) As Boolean
            If idx >= inLink.Start And idx <= inLink.End Then
                Return True
            End If

            Return False
        End Function

#End Region

        ''' <summary>
        ''' Vertical scroll offset of the inner box in pixels, read and written with window
        ''' messages.
        ''' </summary>
        Public Property ScrollPosition() As Integer
            Get
                Return GetScrollPosition(TextBox)
            End Get
            Set(ByVal value As Integer)
                SetScrollPosition(TextBox, value)
            End Set
        End Property

        ''' <summary>
        ''' Pixel distance from the first to the last character, minus the visible height, plus a
        ''' 25-pixel margin. Example: Y 0 and 600 with height 200 give 425. With content shorter
        ''' than the box, e.g. a 100-pixel span in a 200-pixel box, the result is -75.
        ''' </summary>
        Public Shared Function GetScrollMaximum(ByVal inTextBox As System.Windows.Forms.RichTextBox) As Integer
            Dim Y1 As Integer = inTextBox.GetPositionFromCharIndex(0).Y
            Dim Y2 As Integer = inTextBox.GetPositionFromCharIndex(inTextBox.TextLength).Y
            Dim diff As Integer = Y2 - Y1 - inTextBox.Height

            Return diff + 25
        End Function

        ''' <summary>
        ''' EM_GETSCROLLPOS fills the POINT with the scroll offset, and y is returned. A call from
        ''' another thread returns 0 instead of marshaling, and so does an exception, after it is
        ''' reported. txtCtrl is never reassigned despite ByRef.
        ''' </summary>
        Public Shared Function GetScrollPosition(ByRef txtCtrl As System.Windows.Forms.RichTextBox) As Integer
            Dim pnt As New IxsaLix.WindowsAPI.Structs.POINT
            Dim retVal As Integer = 0

            If txtCtrl.InvokeRequired Then
                Return 0
            End If

            Try
                retVal = WindowsAPI.User32.SendMessage _
                    (txtCtrl.Handle, WindowsAPI.Constants.Misc.EM_GETSCROLLPOS, _
                    New System.IntPtr(0), pnt)
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)

                Return 0
            End Try

            Return pnt.y
        End Function

        ''' <summary>
        ''' Only y is set; x keeps its default in the POINT sent with EM_SETSCROLLPOS. Any control
        ''' handle is accepted. Exceptions are reported and swallowed.
        ''' </summary>
        Public Shared Sub SetScrollPosition(ByRef txtCtrl As System.Windows.Forms.Control, ByVal newPos As Integer)
            Dim pnt As New IxsaLix.WindowsAPI.Structs.POINT

            pnt.y = newPos
            Try
                WindowsAPI.User32.SendMessage(txtCtrl.Handle, WindowsAPI.Constants.Misc.EM_SETSCROLLPOS, New System.IntPtr(0), pnt)
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' These Shadows events hide the Control events of the same names. A handler attached
        ''' through a Control- or Panel-typed reference binds to the base event instead, which the
        ''' forwarding handlers do not raise.
        ''' </summary>
        Public Shadows Event Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Shadows Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Shadows Event GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Shadows Event LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Shadows Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Public Shadows Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Public Shadows Event DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        Public Shadows Event DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        Public Shadows Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ''' <summary>
        ''' Not raised while noEvent is set.
        ''' </summary>
        Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Event VScroll(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Event LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs)

        ''' <summary>
        ''' A text run whose whole text equals a marker's text, trimmed and case-insensitive, gets a
        ''' scroll-bar marker in that marker's color even without a highlight.
        ''' </summary>
        Public AdditionalMarker As New List(Of AddMarker)

        Public Class AddMarker
            Public Text As String = ""

            ''' <summary>
            ''' Defaults to fully transparent black until the constructor sets it.
            ''' </summary>
            Public Color As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 0, 0, 0)

            Public Sub New(ByVal inText As String, ByVal inColor As System.Drawing.Color)
                Text = inText
                Color = inColor
            End Sub
        End Class

        ''' <summary>
        ''' Created by Init through Activator, so its type needs a parameterless constructor and
        ''' must be a RichTextBox. Because the field is WithEvents, assigning a new box moves every
        ''' Handles TextBox handler to it.
        ''' </summary>
        Public WithEvents TextBox As System.Windows.Forms.RichTextBox

        Private WithEvents meSipScrollBar As New SipFlatTextBoxScrollBar

        ''' <summary>
        ''' Saved by SetEnabledAdv(False) and restored by SetEnabledAdv(True); White if no disable
        ''' came first.
        ''' </summary>
        Private meBackColorBeforeAdvDisable As Drawing.Color = Color.White

        Private meTextBoxType As Type

        Private meDrawBorder As Boolean = True

        ''' <summary>
        ''' Gates the scroll work done on text changes and on layout.
        ''' </summary>
        Private meAutomatikScrollManagment As Boolean = True

        Public Enum SipScrollBars
            None = RichTextBoxScrollBars.None
            Horizontal = RichTextBoxScrollBars.Horizontal
            Vertical = RichTextBoxScrollBars.Vertical
            Both = RichTextBoxScrollBars.Both
            ''' <summary>
            ''' Lies outside the four RichTextBoxScrollBars values above, so the ScrollBars setter
            ''' can tell it apart.
            ''' </summary>
            SipScrollBar = 1024
            ' The default, as meScrollBars starts.
            Def = None
        End Enum

        ''' <summary>
        ''' Init sets this to Vertical, so a constructed control starts with native vertical scroll
        ''' bars.
        ''' </summary>
        Private meScrollBars As SipScrollBars = SipScrollBars.None

        Private meBorderColor As Color = Color.Gray

        Private meCursor As Cursor = Cursors.IBeam

        ''' <summary>
        ''' Padding in pixels between the one-pixel border and the inner box, on each side.
        ''' </summary>
        Private meTextBoxWhiteBorder As Long = 3

        ''' <summary>
        ''' Set around changes the control makes itself, so the TextChanged forwarding, VScroll sync
        ''' and BackColorChanged handler skip their work.
        ''' </summary>
        Private noEvent As Boolean = False

        ''' <summary>
        ''' Same as the one-string constructor with empty text: a RichTextBox with the standard
        ''' context menu.
        ''' </summary>
        Public Sub New()
            Init("")
        End Sub

        Public Sub New(ByVal inText As String)
            Init(inText, GetType(RichTextBox), True)
        End Sub

        ''' <summary>
        ''' inSubTextCtrlType has to yield a RichTextBox; otherwise the CType in Init throws.
        ''' </summary>
        Public Sub New(ByVal inText As String, ByVal inSubTextCtrlType As Type)
            Init(inText, inSubTextCtrlType, True)
        End Sub

        ''' <summary>
        ''' Stored so it can be restored on the inner box when the pointer leaves a link.
        ''' </summary>
        Public Property Cursor() As Cursor
            Get
                Return meCursor
            End Get
            Set(ByVal value As Cursor)
                meCursor = value
                TextBox.Cursor = meCursor
            End Set
        End Property

        ''' <summary>
        ''' The setter only stores the value; the inner box moves at the next layout pass.
        ''' </summary>
        Public Property TextBoxWhiteBorder() As Long
            Get
                Return meTextBoxWhiteBorder
            End Get
            Set(ByVal value As Long)
                meTextBoxWhiteBorder = value
            End Set
        End Property

        ''' <summary>
        ''' The new color appears at the next paint; the setter does not invalidate.
        ''' </summary>
        Public Property BorderColor() As Color
            Get
                Return meBorderColor
            End Get
            Set(ByVal value As Color)
                meBorderColor = value
            End Set
        End Property

        ''' <summary>
        ''' The color belongs to the inner box. The panel copies it so the padding around the box
        ''' matches.
        ''' </summary>
        Public Shadows Property BackColor() As Drawing.Color
            Get
                Return TextBox.BackColor
            End Get
            Set(ByVal value As Drawing.Color)
                TextBox.BackColor = value
                SetMeBackColorFromTextBox()
            End Set
        End Property

        Public Shadows Property ContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
            Get
                Return TextBox.ContextMenuStrip
            End Get
            Set(ByVal value As System.Windows.Forms.ContextMenuStrip)
                TextBox.ContextMenuStrip = value
            End Set
        End Property

        Public Shadows Property AllowDrop As Boolean
            Get
                Return TextBox.AllowDrop
            End Get
            Set(ByVal value As Boolean)
                TextBox.AllowDrop = value
            End Set
        End Property

        ''' <summary>
        ''' Values other than the five listed are ignored. SipScrollBar turns the native bars off
        ''' and shows the control's own bar.
        ''' </summary>
        Public Property ScrollBars() As SipScrollBars
            Get
                Return meScrollBars
            End Get

            Set(ByVal value As SipScrollBars)
                If value = SipScrollBars.Both Or value = SipScrollBars.None Or value = SipScrollBars.Horizontal Or value = SipScrollBars.Vertical Then
                    TextBox.ScrollBars = CType(value, RichTextBoxScrollBars)
                    meScrollBars = value
                ElseIf value = SipScrollBars.SipScrollBar Then
                    TextBox.ScrollBars = RichTextBoxScrollBars.None
                    meScrollBars = value
                    SetSipScrollBar()
                End If
            End Set
        End Property

        Public Property DrawBorder() As Boolean
            Get
                Return meDrawBorder
            End Get

            Set(ByVal value As Boolean)
                meDrawBorder = value
            End Set
        End Property

        Public Property AutomatikScrollManagment() As Boolean
            Get
                Return meAutomatikScrollManagment
            End Get
            Set(ByVal value As Boolean)
                meAutomatikScrollManagment = value
            End Set
        End Property

        Public Property HideSelection() As Boolean
            Get
                Return TextBox.HideSelection
            End Get
            Set(ByVal value As Boolean)
                TextBox.HideSelection = value
            End Set
        End Property

        ''' <summary>
        ''' Falls back to 100 when the measurement throws.
        ''' </summary>
        Public ReadOnly Property ScrollMaximum() As Integer
            Get
                Try
                    Return GetScrollMaximum(TextBox)
                Catch ex As Exception
                    Diagnostics.ErrorReporting.ReportError(ex)

                    Return 100
                End Try
            End Get
        End Property

        Public Overloads Property DetectUrls() As Boolean
            Get
                Return TextBox.DetectUrls
            End Get

            Set(ByVal value As Boolean)
                TextBox.DetectUrls = value
            End Set
        End Property

        Public Overloads Property Multiline() As Boolean
            Get
                Return TextBox.Multiline
            End Get

            Set(ByVal value As Boolean)
                TextBox.Multiline = value
            End Set
        End Property

        <EditorBrowsable(EditorBrowsableState.Always)> _
        <Browsable(True)> _
        Public Overloads Property Text() As String
            Get
                Return TextBox.Text
            End Get

            Set(ByVal value As String)
                SetText(value)
            End Set
        End Property

        Public Overloads Property SelectionStart() As Integer
            Get
                Return TextBox.SelectionStart
            End Get

            Set(ByVal value As Integer)
                TextBox.SelectionStart = value
            End Set
        End Property

        Public Overloads Property SelectionLength() As Integer
            Get
                Return TextBox.SelectionLength
            End Get

            Set(ByVal value As Integer)
                TextBox.SelectionLength = value
            End Set
        End Property

        Public Overloads Property SelectionBackColor() As Color
            Get
                Return TextBox.SelectionBackColor
            End Get

            Set(ByVal value As Color)
                TextBox.SelectionBackColor = value
            End Set
        End Property

        Public Overloads Property SelectionColor() As Color
            Get
                Return TextBox.SelectionColor
            End Get

            Set(ByVal value As Color)
                TextBox.SelectionColor = value
            End Set
        End Property

        Public Overloads Property Rtf() As String
            Get
                Return TextBox.Rtf
            End Get
            Set(ByVal value As String)
                TextBox.Rtf = value
                ' The RTF's last \par ends its text (on Windows, and Mono's own Rtf writes it so), but Mono's
                ' RichTextBox reads it as one more line feed: that line feed is taken off again.
                If TextBox.Text.EndsWith(vbLf) AndAlso value.TrimEnd("}"c, " "c, ControlChars.Cr, ControlChars.Lf).EndsWith("\par") Then
                    ' Selecting the last character and replacing it with nothing removes it
                    ' without rewriting the rest of the formatted text.
                    TextBox.Select(TextBox.TextLength - 1, 1)
                    TextBox.SelectedText = ""
                End If
            End Set
        End Property

        Public Overloads Property SelectionFont() As Font
            Get
                Return TextBox.SelectionFont
            End Get
            Set(ByVal value As Font)
                TextBox.SelectionFont = value
            End Set
        End Property

        Public Overloads Property SelectedRtf() As String
            Get
                Return TextBox.SelectedRtf
            End Get
            Set(ByVal value As String)
                ' An RTF without text only removes the selection; Mono's RichTextBox fails to insert
                ' one (the designers' default).
                Using rtfText As New RichTextBox
                    ' A scratch RichTextBox, disposed by Using, parses the RTF just to count its
                    ' text characters.
                    rtfText.Rtf = value
                    If rtfText.TextLength = 0 Then
                        TextBox.SelectedText = ""
                    Else
                        TextBox.SelectedRtf = value
                    End If
                End Using
            End Set
        End Property

        ''' <summary>
        ''' Writes are ignored while the box is empty, so text for an empty box has to go through
        ''' Text, SetText or AppendText.
        ''' </summary>
        Public Overloads Property SelectedText() As String
            Get
                Return TextBox.SelectedText
            End Get
            Set(ByVal value As String)
                If TextBox.TextLength > 0 Then
                    TextBox.SelectedText = value
                End If
            End Set
        End Property

        Public Overloads Function Focus() As Boolean
            Return TextBox.Focus
        End Function

        Public Overloads Sub Cut()
            TextBox.Cut()
        End Sub

        Public Overloads Sub Copy()
            TextBox.Copy()
        End Sub

        Public Overloads Sub Paste()
            TextBox.Paste()
        End Sub

        Public Overloads Sub Paste(ByVal clipFormat As DataFormats.Format)
            TextBox.Paste(clipFormat)
        End Sub

        Public Function GetPositionFromCharIndex(ByVal idx As Integer) As Point
            Return TextBox.GetPositionFromCharIndex(idx)
        End Function

        ''' <summary>
        ''' The point is in the inner box's client coordinates. RichTextBox returns the nearest
        ''' character, so a click in blank space below the text maps to a character near the end and
        ''' can hit a link there.
        ''' </summary>
        Public Function GetCharIndexFromPosition(ByVal p As Point) As Integer
            Return TextBox.GetCharIndexFromPosition(p)
        End Function

        ''' <summary>
        ''' After the change the panel re-copies the inner box's color, so the padding follows any
        ''' color change that comes with read-only.
        ''' </summary>
        Public Property [ReadOnly]() As Boolean
            Get
                Return TextBox.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                TextBox.ReadOnly = value
                SetMeBackColorFromTextBox()
            End Set
        End Property

        ''' <summary>
        ''' Disabling hides the inner box and paints the panel with bg. The saved color comes from
        ''' the inner box, because BackColor here is the shadowing property. Enabling restores that
        ''' color and shows the box.
        ''' </summary>
        Public Sub SetEnabledAdv(ByVal isEnabled As Boolean, ByVal bg As Drawing.Color)
            noEvent = True

            If isEnabled Then
                MyBase.BackColor = meBackColorBeforeAdvDisable
            Else
                meBackColorBeforeAdvDisable = BackColor
                MyBase.BackColor = bg
            End If

            TextBox.Visible = isEnabled

            noEvent = False
        End Sub

        ''' <summary>
        ''' withoutEvent suppresses the forwarded TextChanged and the scroll work, but not the link
        ''' update handler.
        ''' </summary>
        Public Overloads Sub SetText(ByVal inText As String, ByVal withoutEvent As Boolean)
            If withoutEvent Then
                noEvent = True
                SetText(inText)
                noEvent = False
            Else
                SetText(inText)
            End If
        End Sub

        Public Overloads Sub Clear()
            TextBox.Clear()
        End Sub

        ''' <summary>
        ''' Called from another thread, the assignment is marshaled through the Invoke overload
        ''' below.
        ''' </summary>
        Public Overloads Sub SetText(ByVal inText As String)
            If Me.InvokeRequired Then
                Invoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf InvokeSetText), New Object() {inText})
            Else
                InvokeSetText(inText)
            End If
        End Sub

        Private Sub InvokeSetText(ByVal inText As String)
            TextBox.Text = inText
        End Sub

        Public Overloads ReadOnly Property TextLength() As Integer
            Get
                Return TextBox.TextLength()
            End Get
        End Property

        Public Overloads Sub AppendText(ByVal inText As String)
            TextBox.AppendText(inText)
        End Sub

        Overloads Sub Init(ByVal inText As String)
            Init(inText, GetType(RichTextBox), True)
        End Sub

        ''' <summary>
        ''' Builds a fresh inner box and carries over HideSelection from any previous one.
        ''' Controls.Clear drops the old box and bar before both are added again. ScrollBars is
        ''' reset to Vertical every time, so SipScrollBar mode has to be set after Init.
        ''' </summary>
        Overloads Sub Init(ByVal inText As String, ByVal inTxtCtrlType As Type, ByVal createContextMenu As Boolean)
            Dim bHide As Boolean = False
            If TextBox Is Nothing = False Then
                bHide = TextBox.HideSelection
            End If

            TextBox = CType(Activator.CreateInstance(inTxtCtrlType), RichTextBox)
            TextBox.BorderStyle = BorderStyle.None
            TextBox.HideSelection = bHide

            ' The new box's TextChanged handlers already run here, since assigning the WithEvents
            ' field attached them.
            Text = inText
            ' The bar is hidden before layout, so SetTextBoxLocation gives the box the full width.
            meSipScrollBar.Visible = False

            Controls.Clear()
            Me.Controls.Add(TextBox)
            Me.Controls.Add(meSipScrollBar)

            SetTextBoxLocation()

            ScrollBars = SipScrollBars.Vertical

            If createContextMenu Then
                TextBox.ContextMenuStrip = New StandardContextMenu(Me)
            End If
        End Sub

        Private Sub TextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox.DragDrop
            RaiseEvent DragDrop(Me, e)
        End Sub

        Private Sub TextBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox.DragEnter
            RaiseEvent DragEnter(Me, e)
        End Sub

        ''' <summary>
        ''' Unlike the forwarding above, MouseUp and LinkClicked pass the inner box as sender.
        ''' </summary>
        Private Sub TextBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox.MouseUp
            RaiseEvent MouseUp(sender, e)
        End Sub

        Private Sub TextBox_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles TextBox.LinkClicked
            RaiseEvent LinkClicked(sender, e)
        End Sub

        Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextChanged
            If noEvent Then Exit Sub

            ' Runs on the calling thread, including the 100 ms pause in THREAD_SetScrollOptions.
            ' SetScrollOptions passes ScrollMaximum as the position, so each text change in this
            ' mode scrolls the box to its end.
            If meAutomatikScrollManagment And ScrollBars = SipScrollBars.SipScrollBar Then
                SetScrollOptions()
                UpdateScrollBarMarker()
                SetTrackBarVisible()
            End If

            RaiseEvent TextChanged(Me, e)
        End Sub

        ''' <summary>
        ''' Does nothing until a handle exists. Called on the UI thread, Invoke runs the delegate
        ''' directly.
        ''' </summary>
        Public Sub SetTrackBarVisible()
            If Me.IsHandleCreated Then
                Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf INVOKE_SetTrackBarVisible))
            End If
        End Sub

        Private Sub INVOKE_SetTrackBarVisible()
            ' The ratio is box height over content height. Example with a 200-pixel box: content
            ' of 400 gives 0.5 and content of 195 gives about 1.026, both showing the bar; content
            ' of 150 gives 1.33 and hides it. A single line has a span of 0, the division gives
            ' infinity, and the bar is hidden.
            If Me.GetTrackProportion() <= 1.03 And ScrollBars = SipScrollBars.SipScrollBar Then
                SetSipScrollBar(True)
            Else
                SetSipScrollBar(False)
            End If
        End Sub

        Private Sub TextBox_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.VScroll
            ' Keeps the bar's thumb in step when the box scrolls by keyboard or selection. Skipped
            ' while Scroll_PosChanged holds noEvent, so a value pushed from the bar is not written
            ' back.
            If noEvent = False And ScrollBars = SipScrollBars.SipScrollBar Then
                meSipScrollBar.Value = ScrollPosition
            End If

            RaiseEvent VScroll(sender, e)
        End Sub

        ''' <summary>
        ''' The bar moved, so the box scrolls to match. noEvent stops the VScroll handler from
        ''' feeding the value back into the bar.
        ''' </summary>
        Private Sub Scroll_PosChanged() Handles meSipScrollBar.ValueChanged
            noEvent = True
            If ScrollBars = SipScrollBars.SipScrollBar Then
                ScrollPosition = meSipScrollBar.Value
            End If
            noEvent = False
        End Sub

        Private Sub TextBox_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox.MouseWheel
            If ScrollBars <> SipScrollBars.SipScrollBar Then Exit Sub
            ' A positive Delta (wheel turned away from the user) lowers the position, scrolling
            ' up; the result is clamped to 0 through Maximum. Example: value 300 and Delta 120
            ' give 180.
            Dim newPos As Integer = meSipScrollBar.Value - e.Delta
            Dim max As Integer = meSipScrollBar.Maximum

            If newPos < 0 Then
                newPos = 0
            ElseIf newPos > max Then
                newPos = max
            End If

            meSipScrollBar.Value = newPos
            ScrollPosition = newPos
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)

            If BackColor <> TextBox.BackColor Then
                BackColor = TextBox.BackColor
            End If

            If meDrawBorder Then
                Using borderPen As New Pen(meBorderColor)
                    ' Width-1 and Height-1 keep the one-pixel outline inside the client area,
                    ' since DrawRectangle draws one pixel beyond the given size.
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Asked by every resize thread before the panel is invalidated.
        ''' </summary>
        Dim meResizeHandler As New IxsaLix.Threading.MultipleCallHandler
        Private Sub SipFlatTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            StartRefreshThread()
        End Sub

        Private Sub StartRefreshThread()
            ' Each Resize event starts its own thread.
            Dim t As New System.Threading.Thread(AddressOf THREAD_RefreshBackground)
            t.Start()
        End Sub

        Private Sub THREAD_RefreshBackground()
            Try
                If meResizeHandler.MayHandle(50) Then
                    If Me.IsHandleCreated Then
#Disable Warning
                        ' Invalidate is marshaled to the UI thread; without a handle the overload
                        ' below skips it.
                        Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf RefreshBackground))
#Enable Warning
                    End If
                End If
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub

        Private Sub RefreshBackground()
            Me.Invalidate(Me.ClientRectangle)
        End Sub

#Disable Warning
        Protected Overrides Sub OnLayout(ByVal levent As System.Windows.Forms.LayoutEventArgs)
#Enable Warning
            MyBase.OnLayout(levent)
            ' Places the box and bar first, so the scroll settings measure the new sizes.
            SetTextBoxLocation()

            If AutomatikScrollManagment Then
                ApplyScrollbarSettings()
            End If
        End Sub

        ''' <summary>
        ''' Example: panel 200 by 100, padding 3, bar visible. The box goes to (4, 4) with size 177
        ''' by 92. The bar goes to x = 4 + 177 + 3 = 184, y = 4, size 15 by 92, so its right edge at
        ''' 199 sits inside the border.
        ''' </summary>
        Private Sub SetTextBoxLocation()
            ' Textbox
            Dim w As Integer = 0
            Dim h As Integer = 0
            Dim scroll_w As Integer = 0
            Dim scroll_h As Integer = 0
            If meSipScrollBar.Visible Then
                scroll_w = 15
                scroll_h = Me.Height - 2 - (meTextBoxWhiteBorder * 2)

                w = Me.Width - 2 - (meTextBoxWhiteBorder * 2) - scroll_w
                h = Me.Height - 2 - (meTextBoxWhiteBorder * 2)
            Else
                w = Me.Width - 2 - (meTextBoxWhiteBorder * 2)
                h = Me.Height - 2 - (meTextBoxWhiteBorder * 2)
            End If

            TextBox.Location = New System.Drawing.Point(1 + meTextBoxWhiteBorder, 1 + meTextBoxWhiteBorder)
            TextBox.Size = New System.Drawing.Size(w, h)

            If meSipScrollBar.Visible Then
                meSipScrollBar.Location = New System.Drawing.Point(TextBox.Left + TextBox.Width + meTextBoxWhiteBorder, 1 + meTextBoxWhiteBorder)
                meSipScrollBar.Size = New System.Drawing.Size(scroll_w, scroll_h)
            End If
        End Sub

#Region " scroll bar "
        ''' <summary>
        ''' The handle is created here, on the calling thread, so the worker's Invoke is not
        ''' dropped; the parse itself then runs on the UI thread.
        ''' </summary>
        Public Sub UpdateScrollBarMarker()
            DoCreateHandle()
            Dim t As New System.Threading.Thread(AddressOf THREAD_UpdateScrollBarMarker)
            t.Start()
        End Sub

        Private Sub THREAD_UpdateScrollBarMarker()
            Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf INVOKE_UpdateScrollBarMarker))
        End Sub

        Private Sub INVOKE_UpdateScrollBarMarker()
            If ScrollBars = SipScrollBars.SipScrollBar Then
                SetScrollBarRtfMarker(TextBox.Rtf)
            End If
        End Sub

        ''' <summary>
        ''' Summed length of the text runs seen by the last marker pass.
        ''' </summary>
        Private scrollTextLengt As Integer = 0
        Private Sub SetScrollBarRtfMarker(ByVal inRTF As String)

            Dim marker As New Dictionary(Of Integer, IxsaLix.Data.RTF.Text)

            Dim objRtf As New IxsaLix.Data.RTF.Document
            Dim textPos As Integer = 0

            marker.Clear()

            objRtf.RTF = RemoveImages(inRTF)

            ' The Elements collection is indexed from 1.
            For i = 1 To objRtf.Elements.Count
                Dim r = objRtf.Elements(i)

                If TypeOf r Is IxsaLix.Data.RTF.Text Then
                    Dim rtfText As IxsaLix.Data.RTF.Text = r
                    textPos = textPos + rtfText.Text.Length

                    Dim outM As AddMarker = Nothing
                    Dim isAdd As Boolean = Me.IsAdditionalMarker(rtfText.Text, outM)
                    ' A run qualifies by a highlight that is neither white nor black, or by
                    ' matching an additional marker.
                    Dim isOk As Boolean = Me.IsHighlightOk(rtfText.Highlight.sdColor)

                    If isOk Or isAdd Then
                        If isAdd Then
                            ' The matching marker's color is written into the run, so the scaling
                            ' loop below picks it up as the highlight.
                            rtfText.Highlight = New IxsaLix.Data.RTF.Color(outM.Color)
                        End If

                        ' Only the first run ending at a given offset is kept.
                        If Not marker.ContainsKey(textPos) Then
                            marker.Add(textPos, rtfText)
                        End If
                    End If
                End If
            Next

            scrollTextLengt = textPos

            ' Zero-based line of the last character, so one less than the line count.
            Dim all As Integer = TextBox.GetLineFromCharIndex(TextBox.TextLength)
            Dim proz As Double
            Dim pos As Integer

            meSipScrollBar.MarkerList.Clear()

            For Each m As KeyValuePair(Of Integer, IxsaLix.Data.RTF.Text) In marker
                pos = TextBox.GetLineFromCharIndex(m.Key)
                If all > 0 Then
                    proz = CDbl(pos) / CDbl(all)
                Else
                    proz = 0
                End If

                pos = CInt(meSipScrollBar.ScrollPanelHeight * proz)

                ' A run on the last line gives proz 1.0, which would land one pixel past the
                ' panel; it is moved to the last row.
                If pos = meSipScrollBar.ScrollPanelHeight Then
                    pos = pos - 1
                End If

                ' When two runs map to the same pixel row, the first keeps it.
                If Not meSipScrollBar.MarkerList.ContainsKey(pos) Then
                    meSipScrollBar.MarkerList.Add(pos, m.Value.Highlight.sdColor)
                End If
            Next

            meSipScrollBar.RefreshScrollPanel()
        End Sub

        ''' <summary>
        ''' Cuts out each group starting with "{\pict" up to the first "}" after it. Each kept piece
        ''' is followed by a space, and the result is trimmed. The final piece ends one character
        ''' before the end, so the last character, normally the RTF's closing brace, is not copied.
        ''' Example: "{\rtf1 a{\pict x}b}" becomes "{\rtf1 a b".
        ''' </summary>
        Private Function RemoveImages(ByVal inRtf As String) As String
            Dim keptRanges As New List(Of Integer())

            Dim idx As Integer = 0
            Dim pIdx As Integer = inRtf.IndexOf("{\pict", idx)

            While pIdx > -1
                keptRanges.Add(New Integer() {idx, pIdx})

                idx = inRtf.IndexOf("}", pIdx + 1) + 1
                pIdx = inRtf.IndexOf("{\pict", idx)
            End While

            keptRanges.Add(New Integer() {idx, inRtf.Length - 1})

            Dim sbOut As New System.Text.StringBuilder
            For Each ar As Integer() In keptRanges
                sbOut.Append(inRtf.Substring(ar(0), ar(1) - ar(0)) + " ")
            Next

            Return sbOut.ToString.Trim
        End Function

        ''' <summary>
        ''' Compares the whole plain-text run with each marker text, trimmed and lower-cased on both
        ''' sides; a substring does not match. The first matching marker is returned.
        ''' </summary>
        Private Function IsAdditionalMarker(ByVal s As String, ByRef outM As AddMarker) As Boolean
            Dim sToCheck As String = IxsaLix.Data.RTF.Text.ConvertToNonRTF(s)

            For Each m As AddMarker In AdditionalMarker
                If m.Text.Trim.ToLower.Equals(sToCheck.Trim.ToLower) Then
                    outM = m
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Alpha is ignored: yellow (255, 255, 0) qualifies, while pure white and pure black, at
        ''' any alpha, do not.
        ''' </summary>
        Private Function IsHighlightOk(ByVal inClr As Color) As Boolean
            If Not (inClr.R = 255 And inClr.G = 255 And inClr.B = 255) And Not (inClr.R = 0 And inClr.G = 0 And inClr.B = 0) Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Runs synchronously and scrolls to the current maximum, i.e. to the end.
        ''' </summary>
        Public Sub SetScrollOptions()
            SetScrollOptions(ScrollMaximum, False)
        End Sub

        ''' <summary>
        ''' The asynchronous path hands the position to a new thread as its start argument. The
        ''' synchronous path sleeps 100 ms on the caller's thread before invoking.
        ''' </summary>
        Public Sub SetScrollOptions(ByVal inScrollPosition As Integer, ByVal bAsync As Boolean)
            If bAsync Then
                Dim t As New System.Threading.Thread(AddressOf THREAD_SetScrollOptions)
                t.Start(inScrollPosition)
            Else
                THREAD_SetScrollOptions(inScrollPosition)
            End If
        End Sub

        Private Sub THREAD_SetScrollOptions(ByVal inScrollPosition As Integer)
            Try
                System.Threading.Thread.Sleep(100)
                ' Marshaled to the UI thread, or dropped when no handle exists; exceptions are
                ' reported.
                Invoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf INVOKE_SetScrollOptinons), New Object() {inScrollPosition})
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub

        Private Sub INVOKE_SetScrollOptinons(ByVal inScrollPosition As Integer)
            If ScrollBars = SipScrollBars.SipScrollBar Then
                ' The bar is sized from the panel height and the maximum is recomputed, but the
                ' scroll position below is applied in every mode.
                meSipScrollBar.WindowSize = Me.Height
                meSipScrollBar.Maximum = GetScrollMaximum(TextBox)
            End If
            ScrollPosition = inScrollPosition
        End Sub

        ''' <summary>
        ''' Box height over the pixel span of the text. When measuring throws, 1 is returned, which
        ''' still counts as overflowing in INVOKE_SetTrackBarVisible.
        ''' </summary>
        Private Function GetTrackProportion() As Double
            Dim diff As Integer

            Try
                diff = TextBox.GetPositionFromCharIndex(TextBox.TextLength).Y - TextBox.GetPositionFromCharIndex(0).Y

                Return CDbl(TextBox.Height) / CDbl(diff)
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' The most recent settings thread, replaced on each layout pass that applies scroll
        ''' settings.
        ''' </summary>
        Dim threadResize As System.Threading.Thread = Nothing

#Disable Warning
        Public Sub ApplyScrollbarSettings()
#Enable Warning
            If Me.ScrollBars = SipScrollBars.SipScrollBar Then
                ' Any earlier settings thread still running is aborted first, so a burst of layout
                ' passes applies only the last one. The Invoke overloads below drop the call when no
                ' handle exists, so a handle is made first, on this thread.
                DoCreateHandle()
                SetThread(threadResize, AddressOf THREAD_ApplyScrollbarSettings)
                threadResize.Start()
            End If
        End Sub

        Private Sub THREAD_ApplyScrollbarSettings()
            System.Threading.Thread.Sleep(100)
            Me.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf INVOKE_ApplyScrollbarSettings))
        End Sub

        ''' <summary>
        ''' On the UI thread, THREAD_SetScrollOptions sleeps 100 ms there and then runs directly.
        ''' Unlike the text-change path, it keeps the current position instead of jumping to the
        ''' end. The marker and visibility calls likewise run synchronously here.
        ''' </summary>
        Private Sub INVOKE_ApplyScrollbarSettings()
            If Me.ScrollBars = SipScrollBars.SipScrollBar Then
                THREAD_SetScrollOptions(Me.ScrollPosition)
                THREAD_UpdateScrollBarMarker()
                SetTrackBarVisible()
            End If
        End Sub

        ''' <summary>
        ''' ByRef makes the caller's field hold the new thread. The thread is created but not
        ''' started; the caller starts it.
        ''' </summary>
        Private Sub SetThread(ByRef inThread As System.Threading.Thread, ByVal methodToRun As System.Threading.ParameterizedThreadStart)
            If inThread Is Nothing = False Then
                If inThread.IsAlive Then
                    inThread.Abort()
                End If

                inThread = Nothing
            End If

            inThread = New System.Threading.Thread(methodToRun)
        End Sub

        Private Sub SetSipScrollBar()
            If meScrollBars = SipScrollBars.SipScrollBar Then
                SetSipScrollBar(True)
            Else
                SetSipScrollBar(False)
            End If
        End Sub

        ''' <summary>
        ''' Maximum is set before Value, so the value is checked against the new range. The box is
        ''' laid out again because its width depends on whether the bar is visible.
        ''' </summary>
        Private Sub SetSipScrollBar(ByVal isVisible As Boolean)
            If isVisible Then
                meSipScrollBar.Visible = True
                meSipScrollBar.Maximum = ScrollMaximum
                meSipScrollBar.Value = ScrollPosition
            Else
                meSipScrollBar.Visible = False
            End If

            SetTextBoxLocation()
        End Sub
#End Region


        ''' <summary>
        ''' These hide Control.Invoke for callers holding this type. Without a handle they return
        ''' Nothing and the delegate never runs, which is why DoCreateHandle precedes the threaded
        ''' paths.
        ''' </summary>
        Public Overloads Function Invoke(ByVal method As System.Delegate) As Object
            If Me.IsHandleCreated Then
                Return MyBase.Invoke(method)
            End If

            Return Nothing
        End Function

        Public Overloads Function Invoke(ByVal method As System.Delegate, ByVal ParamArray args() As Object) As Object
            If Me.IsHandleCreated Then
                Return MyBase.Invoke(method, args)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' CreateHandle binds the window to the thread that calls it. Exceptions are reported and
        ''' swallowed.
        ''' </summary>
        Public Sub DoCreateHandle()
            Try

                If Me.IsHandleCreated = False Then
                    Me.CreateHandle()
                End If
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub

        Private Sub TextBox_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.BackColorChanged
            ' Skipped while noEvent is set; the property setters call SetMeBackColorFromTextBox
            ' themselves.
            If noEvent Then Exit Sub
            SetMeBackColorFromTextBox()
        End Sub

        Private Sub TextBox_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.ReadOnlyChanged
            SetMeBackColorFromTextBox()
        End Sub

        Private Sub TextBox_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.EnabledChanged
            SetMeBackColorFromTextBox()
        End Sub

        Private Sub ME_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
            If Me.Visible Then
                SetMeBackColorFromTextBox()
            End If
        End Sub

        Private Sub ME_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
            SetMeBackColorFromTextBox()
        End Sub

        ''' <summary>
        ''' Copies the inner box's color to the panel so the padding matches, then repaints
        ''' synchronously with Refresh.
        ''' </summary>
        Private Sub SetMeBackColorFromTextBox()
            MyBase.BackColor = TextBox.BackColor
            MyBase.Refresh()
        End Sub

        ''' <summary>
        ''' SipLinkParser returns the RTF and fills linkArray. The font size is rounded by CInt,
        ''' e.g. 8.25 becomes 8. The links are added before the RTF is set, so a duplicate Index
        ''' throws before the text changes. Positions are then computed explicitly, even when
        ''' AutoUpdateLinks already did so on the text change.
        ''' </summary>
        Public Sub ParseTextWithLinks(ByVal inText As String)
            Dim linkArray() As IxsaLix.Controls.SipFlatTextBox.Link = {}
            Dim rtf As String = SipLinkParser.GetRTF(inText, CInt(Font.Size), linkArray)

            For Each l As IxsaLix.Controls.SipFlatTextBox.Link In linkArray
                Me.Links.Add(l)
            Next

            Me.Rtf = rtf
            SetLinkPositions()

        End Sub
    End Class
End Namespace
