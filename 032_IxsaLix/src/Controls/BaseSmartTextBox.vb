Imports IxsaLix.Tools
Imports IxsaLix.Tools.Text
Imports IxsaLix.Diagnostics

Namespace Controls
''' <summary>
''' This class represents the basic component for Auto-Dropdown text boxes for short strings.
''' Use this component to implement your customized smart textbox depending on your needs.
''' </summary>
''' <remarks></remarks>
Public Class BaseSmartTextBox
    Inherits SipFlatTextBox

    ''' <summary>
    ''' The items of the WithEvents context menu are represented by their text-values.
    ''' </summary>
    ''' <remarks></remarks>
    Protected WithEvents dropDownList As DropDownListForSmartBox = Nothing

    Private dropDownThread As System.Threading.Thread = Nothing
    Protected controlDown As Boolean = False
    Protected dropDownOffset As Integer = 0

    Public Sub New()
        MyBase.New()
        ' This runs inside the base constructor, before a derived class runs its field
        ' initializers, so an override must not rely on its own fields.
        dropDownList = CreateDropDownList()
    End Sub

    ''' <summary>
    ''' Overide this method to create and return an deriviate of the DropDownListForSmartBox class. Assign this instance
    ''' to the common dropDownList property.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function CreateDropDownList() As DropDownListForSmartBox
        Return New DropDownListForSmartBox

    End Function

    Private Sub dropDownList_BackSpaceDown() Handles dropDownList.BackSpaceDown

        ' Delete previous char
        dropDownList.Hide()
        ' With the caret at 0 there is nothing to delete. The base KeyInput ignores Keys.Back, so
        ' the KeyInput call below only matters for overrides.
        If SelectionStart <> 0 Then
            SelectionStart = SelectionStart - 1
            SelectionLength = 1
            SelectedText = ""

            KeyInput(Keys.Back)

        End If

    End Sub

    Private Sub dropDownList_ItemClicked(ByVal sender As Object, ByVal srcCtrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles dropDownList.ItemClicked
        ItemClick(e.ClickedItem)
    End Sub

    Private Sub ItemClick(ByVal itm As ToolStripItem)
        If Not itm Is Nothing Then
            If Not (itm.Text Is Nothing) Then

                Dim sStartString As String
                Dim iSelEnd As Integer
                Dim iPos As Integer = 0
                Dim inText As String

                ' zu ersetzenden Text ermitteln
                sStartString = " "
                ' On empty text GetStringBefore leaves iPos at 0.
                GetStringBefore(iPos)
                iSelEnd = Me.SelectionStart

                'Auswahlbereich setzen
                SelectionStart = iPos
                SelectionLength = iSelEnd - SelectionStart

                ' Text einfügen
                inText = itm.Text
                If IsFirstInLine(iPos) Then sStartString = ""
                ' The replaced range starts at the space after the stop char, so one space is put
                ' back unless the word begins the text or a line. Picking "green" in "red, gr"
                ' gives "red, green".
                SelectedText = sStartString & GetValidText(inText)

            End If
        End If
    End Sub

    Protected Overridable Function GetValidText(ByVal inText As String) As String
        Return inText
    End Function

    Private Function IsFirstInLine(ByVal pos As Integer) As Boolean
        Dim tmpChar As Char
        Dim charCode As Integer
        Dim result As Boolean = False
        If pos < 1 Then Return True
        tmpChar = Text.Substring(pos - 1, 1)
        charCode = Convert.ToInt32(tmpChar)
        If charCode = 10 Or charCode = 13 Then result = True
        Return result
    End Function

    Private Sub ConvertKeyInput(ByRef keyCode As Keys, ByRef keyString As String, ByVal shift As Boolean)


        ' For letters, Keys values equal the uppercase character codes, so this yields the letter.
        ' Its case is set below from shift.
        Dim c As Char = Convert.ToChar(CType(keyCode, Integer))

        If keyCode = Keys.Oemcomma Then
            If shift Then
                keyString = Convert.ToChar(";")
                keyCode = Keys.OemSemicolon
            Else
                keyString = Convert.ToChar(",")
                keyCode = Keys.Oemcomma
            End If
        ElseIf keyCode = Keys.OemPeriod Then
            keyString = "."
        ElseIf keyCode = Keys.NumPad0 Then
            keyString = "0"
        ElseIf keyCode = Keys.NumPad1 Then
            keyString = "1"
        ElseIf keyCode = Keys.NumPad2 Then
            keyString = "2"
        ElseIf keyCode = Keys.NumPad3 Then
            keyString = "3"
        ElseIf keyCode = Keys.NumPad4 Then
            keyString = "4"
        ElseIf keyCode = Keys.NumPad5 Then
            keyString = "5"
        ElseIf keyCode = Keys.NumPad6 Then
            keyString = "6"
        ElseIf keyCode = Keys.NumPad7 Then
            keyString = "7"
        ElseIf keyCode = Keys.NumPad8 Then
            keyString = "8"
        ElseIf keyCode = Keys.NumPad9 Then
            keyString = "9"
        ElseIf shift Then
            keyString = Convert.ToString(c).ToUpper
            ' Shifted digits follow a layout where Shift+7 is "/". Digits not listed here stay as
            ' the digit.
            If keyString = "7" Then keyString = "/"
            If keyString = "8" Then keyString = "(" : keyCode = Keys.OemOpenBrackets
            If keyString = "9" Then keyString = ")" : keyCode = Keys.OemCloseBrackets
            If keyString = "2" Then keyString = Chr(34) : keyCode = Keys.OemQuotes  '"
            If keyString = "1" Then keyString = "!"
        Else
            keyString = Convert.ToString(c).ToLower
        End If

    End Sub

    Private Sub dropDownList_WndProcKeyDown(ByVal m As System.Windows.Forms.Message) Handles dropDownList.WndProcKeyDown

        Dim keyString As String = ""

        ' Key codes 186, 192 and 222 are inserted as the characters given here, and the space, which the
        ' list's own KeyDown (SipContextMenu's check toggle) never passes on. Other codes insert nothing here.
        If m.WParam = New IntPtr(32) Then keyString = " "
        If m.WParam = New IntPtr(186) Then keyString = "ü"
        If m.WParam = New IntPtr(192) Then keyString = "ö"
        If m.WParam = New IntPtr(222) Then keyString = "ä"

        If keyString.Length > 0 Then
            dropDownList.Hide()
            SelectedText = keyString
            OnKeyUp(New KeyEventArgs(CType(m.WParam.ToInt32, Keys)))
        End If

    End Sub

    Private Sub dropDownList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dropDownList.KeyDown

        ' Keys.OemQuotes has code 222, which is left to dropDownList_WndProcKeyDown.
        If e.KeyCode = Keys.OemQuotes Then Return

        controlDown = e.Control

        ' Modifier keys alone leave the list open. controlDown is still recorded above.
        If e.KeyCode = Keys.Shift Or e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.Alt Or e.KeyCode = Keys.Menu Or e.KeyCode = Keys.Control Or e.KeyCode = Keys.ControlKey Then
            Return
        End If

        ' Comma, semicolon and space first accept the highlighted item and are then still typed
        ' below, so "green" followed by a comma yields "green,".
        If (e.KeyCode = Keys.Oemcomma Or e.KeyCode = Keys.OemSemicolon Or e.KeyCode = Keys.Space) AndAlso dropDownList.Visible Then

            ' item akzeptieren
            Dim itm As ToolStripItem = Nothing
            For Each item As ToolStripItem In dropDownList.Items
                If item.Selected Then
                    itm = item
                    Exit For
                End If
            Next

            If Not itm Is Nothing Then
                ItemClick(itm)
            End If

        End If

        Dim keyCode As Keys = e.KeyCode
        Dim keyString As String = ""

        ConvertKeyInput(keyCode, keyString, e.Shift)

        dropDownList.Hide()
        SelectedText = keyString
        ' This runs the KeyUp handling for a key typed while the list had focus.
        OnKeyUp(New KeyEventArgs(e.KeyCode))

    End Sub

    Protected Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyUp
        ' fangen wir hier ab

        Dim keyCode As Keys = e.KeyCode
        controlDown = e.Control
        Dim keyString As String = ""

        ConvertKeyInput(keyCode, keyString, e.Shift)

        ' Stop keys never start a lookup.
        If IsStopKey(keyCode) Then
            ' handling for enter & co
        Else
            KeyInput(keyCode)
        End If

    End Sub

    ''' <summary>
    ''' This method handles a pressed internal in the rich edit box control and decides, if a new item list
    ''' needs to be created to be displayed in a context menu.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub KeyInput(ByVal keyCode As Keys)
        KeyInput(keyCode, False)
    End Sub

    Protected Overridable Sub KeyInput(ByVal keyCode As Keys, ByVal forceDrop As Boolean)

        ' Backspace never opens the list. Other keys open it only when the word before the caret
        ' is non-empty or forceDrop is set.
        If keyCode <> Keys.Back Then
            Dim sStartString As String
            Dim iPos As Integer = 0
            sStartString = GetStringBefore(iPos)
            If sStartString.Length > 0 Or forceDrop Then
                DropDown(sStartString)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The method DropDown implements a handler to start a new thread to
    ''' create and show the context menu strip for the smart text box. To be
    ''' notified when the dropdown item selection is ready in a key down event
    ''' overide the method ItemSelectionReady and implement your key eventing there.
    ''' </summary>
    ''' <param name="inText">This text represents the string used for selection of possible strings in the derivate class.</param>
    ''' <remarks></remarks>
    Protected Sub DropDown(ByVal inText As String)
        DropDown(inText, 0)
    End Sub

    Protected Sub DropDown(ByVal inText As String, ByVal offsetY As Integer)

        ' Each keystroke starts a fresh lookup. A lookup that is still running is aborted, so only
        ' the latest word is shown.
        If dropDownThread IsNot Nothing Then
            If dropDownThread.IsAlive Then dropDownThread.Abort()
            dropDownThread = Nothing
        End If

        dropDownOffset = offsetY

        dropDownThread = New System.Threading.Thread(AddressOf ShowDropDownAsync)
        dropDownThread.Start(inText)

    End Sub

    ''' <summary>
    ''' This method is called once a new thread is started with myBase.DropDown. It will call the methods
    ''' GetDropDownItems to retrieve the startstring for the drop down menu items and ShowDropDown to show the 
    ''' items on the control.
    ''' </summary>
    ''' <param name="inText">The startstring for the item seletion that is past into the GetDropDownItems method.</param>
    ''' <remarks></remarks>
    Protected Sub ShowDropDownAsync(ByVal inText As Object)

        Try
            If Me.InvokeRequired Then
                Dim d As New OneParameterHandler(AddressOf ShowDropDown)
                ' GetDropDownItems runs here on the worker thread, before Invoke. Only
                ' ShowDropDown is marshalled to the UI thread, so overrides of GetDropDownItems
                ' must not touch controls. The array is wrapped in Object() so Invoke passes it as
                ' one argument instead of spreading it.
                Me.Invoke(d, New Object() {GetDropDownItems(inText)})
            Else
                ShowDropDown(GetDropDownItems(inText))
            End If
        Catch ex As Exception
            ' Exceptions from the lookup or the display are reported and not rethrown, and no list
            ' appears.
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The overidable GetDropDownItems returns the item collection for the drop down list. The derived class
    ''' will implement a special search method based on the startstring inText.
    ''' </summary>
    ''' <param name="inText">The startstring for the item selection.</param>
    ''' <remarks></remarks>
    Protected Overridable Function GetDropDownItems(ByVal inText As Object) As String()

        ' implement your own search logic here
        ' item selection is based on the start string inText:

        Return New String() {}

    End Function

    ''' <summary>
    ''' In ShowDropDown the context menu for selectable terms is show on the current graphic control ctrl
    ''' </summary>
    ''' <param name="inItemList">A string array of items to be shown within the context menu.</param>
    ''' <remarks></remarks>
    Protected Overridable Sub ShowDropDown(ByVal inItemList() As String)

        If inItemList IsNot Nothing AndAlso inItemList.Length > 0 Then

            Dim pos As Point = GetPositionFromCharIndex(SelectionStart)
            ' The list opens one font height below the caret plus the offset. A caret at y 16 with
            ' FontHeight 13 and offset 0 gives y 29.
            pos.Y += Me.FontHeight + dropDownOffset

            dropDownList.Items.Clear()

            ' add items to context menu
            For Each name As String In inItemList
                ' Null and whitespace-only names are skipped.
                If Not name Is Nothing Then
                    If name.Trim.Length > 0 Then
                        dropDownList.Items.Add(name)
                    End If
                End If
            Next

            ' select first item
            If dropDownList.Items.Count > 0 Then
                ' The first item is preselected so space, comma or semicolon can accept it without
                ' arrow keys.
                dropDownList.Items.Item(0).Select()
            End If

            ' show list-
            dropDownList.Show(Me, pos)

        End If

    End Sub

    Protected Sub SortStringList(ByRef strList() As String)
        Dim startTime As DateTime = DateTime.Now

        Sorter.SortStringList(strList)

        Dim span As TimeSpan = DateTime.Now - startTime
    End Sub

    Private Function SortStringOne(ByRef strList() As String) As Boolean
        Dim sortValue As Integer
        Dim result As Boolean = False
        Dim tmpString As String = ""
        Dim i As Integer = 0, j As Integer = 0

        ' This is one case-insensitive bubble pass. True means something was swapped and another
        ' pass is needed.
        For j = 0 To strList.Length - 2
            sortValue = String.Compare(strList(j), strList(j + 1), True)
            If sortValue = 1 Then
                tmpString = strList(j + 1)
                strList(j + 1) = strList(j)
                strList(j) = tmpString
                result = True
            End If

        Next

        Return result
    End Function

    Protected Overridable Function GetStringBefore(Optional ByRef sepPos As Integer = 0) As String
        Dim c As Char
        Dim i As Integer = 0
        Dim chars() As Char
        Dim result As String = ""

        chars = Me.Text.ToCharArray

        i = SelectionStart - 1
        While i >= 0
            c = chars(i)

            ' Spaces are not stop chars, so a word can contain spaces. Only its ends are trimmed.
            If IsStopChar(c) Then
                Exit While
            End If
            i -= 1
        End While

        If TextLength > 0 Then
            i += 1
            ' For "red, gr" with the caret at 7, the walk stops at the comma at 3, giving " gr"
            ' and sepPos 4. The result is trimmed to "gr", but sepPos still points at the space.
            result = New String(chars, i, SelectionStart - i)
            sepPos = i
        End If

        Return result.Trim
    End Function

    ''' <summary>
    ''' Some symbols like ".",",",";" are not allowed in the item selection and thus deserve
    ''' a quick item selection starting with that symbol. Overide the IsStopChar to devine
    ''' your own individual characters to perform an instant item selection.
    ''' </summary>
    ''' <param name="c">The character that might be a stop character.</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Protected Overridable Function IsStopChar(ByVal c As Char) As Boolean

        Dim x As Integer
        Dim result As Boolean = False

        x = Convert.ToInt32(c)

        ' comma / return / newline / semicolon
        If x = 44 Or x = 13 Or x = 10 Or x = 59 Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Some special keys can change the behaviour of the smart text box and thus they cannot be an item selector.
    ''' Overide the IsStopKey method to set custom key values that will not initiate an item selection.
    ''' </summary>
    ''' <param name="k">The Keys-value to be checked.</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Protected Overridable Function IsStopKey(ByVal k As Keys) As Boolean

        Dim result As Boolean = False

        If (k = Keys.Oemcomma) Or (k = Keys.Enter) Or (k = Keys.OemSemicolon) Or (k = Keys.Escape) Or (k = Keys.Up) Or k = Keys.Down Or k = Keys.Right Or k = Keys.Left Then
            result = True
        End If

        Return result

    End Function

    ''' <summary>
    ''' ShowDropDown takes String() and binds to this Object signature through relaxed delegate
    ''' conversion.
    ''' </summary>
    Private Delegate Sub OneParameterHandler(ByVal par1 As Object)

End Class
End Namespace
