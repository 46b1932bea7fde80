' Defines a DataGridViewRow that carries a Long key and a subtext string, shown in a RichTextBox
' built on demand inside a SipRowSubTextPanel, plus a comparer that sorts rows by a column's
' integer value. Init adds one cell per parent column and sets the key. Each Key assignment
' renames the subtext control and panel to the key and raises KeyChanged with the row's Index. The
' subtext control is built on first access to SubTextControl or SubTextPanel, or through Invoke on
' the parent for SetSubTextScrollBars and SetSubTextColor, using the type and multiline flag set
' beforehand. KillSubText drops it, so the next access rebuilds it.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Drawing

Namespace Controls
    Public Class SipViewRow
        Inherits System.Windows.Forms.DataGridViewRow

        Public Delegate Sub KeyChangedEventHandler(ByVal oldKey As Long, ByVal newKey As Long, ByVal rowIndex As Long)
        Public Delegate Sub SubTextControlCreatedEventHandler(ByVal r As SipViewRow, ByVal subTxt As RichTextBox)

        Public Event KeyChanged As KeyChangedEventHandler
        Public Event SubTextControlCreated As SubTextControlCreatedEventHandler

        Protected meSubTextPanel As SipRowSubTextPanel
        Protected meSubTextControl As RichTextBox
        Private meSubText As String
        Private meSubTextCtrlType As Type

        ''' <summary>
        ''' Starts with alpha 0 and is only stored here; nothing in this file paints with it.
        ''' </summary>
        Private meBackColor As Color = Color.FromArgb(0, 0, 0, 0)
        Private meKey As Long
        Private meParControl As SipExtendedView

        Private meSubTextFontSet As Boolean = False

        ''' <summary>
        ''' Must be assigned from outside; ContainsPoint takes its Y and Height, and Empty gives a
        ''' zero-height band at Y 0.
        ''' </summary>
        Private meBounds As Rectangle = Rectangle.Empty

        Private meSubTextMultiline As Boolean = False
        ''' <summary>
        ''' True only from a finished build until KillSubText. The SubText setter forwards text to
        ''' the control only while it is set.
        ''' </summary>
        Private meIsSubTextControlCreated As Boolean = False


        ''' <summary>
        ''' Leaves the row with no parent, key or cells, so Init must follow, as CreateNewSipRow
        ''' does. Without a parent InitSubTextControl does nothing.
        ''' </summary>
        Public Sub New()
            meSubTextCtrlType = GetType(RichTextBox)


        End Sub

        Public Sub New(ByVal iParControl As SipExtendedView, ByVal iKey As Long, ByVal iSubText As String)
            MyBase.New()
            meSubTextCtrlType = GetType(RichTextBox)

            Init(iParControl, iKey, iSubText)

        End Sub

        Public Sub New(ByVal iParControl As SipExtendedView, ByVal iKey As Long, ByVal iSubText As String, ByVal iRow() As Object)
            MyBase.New()
            meSubTextCtrlType = GetType(RichTextBox)

            Init(iParControl, iKey, iSubText, iRow)

        End Sub


        ''' <summary>
        ''' meParControl must be set before SetCells reads its columns. Setting Key here raises
        ''' KeyChanged, with Index -1 if the row is not yet in a grid.
        ''' </summary>
        Public Sub Init(ByVal iParControl As SipExtendedView, ByVal iKey As Long, ByVal iSubText As String)
            meParControl = iParControl
            Key = iKey
            meSubText = iSubText
            SetCells()
        End Sub

        ''' <summary>
        ''' Each iRow value goes to the cell at the same position, so iRow must not be longer than
        ''' the column count.
        ''' </summary>
        Public Sub Init(ByVal iParControl As SipExtendedView, ByVal iKey As Long, ByVal iSubText As String, ByVal iRow() As Object)
            meParControl = iParControl
            Key = iKey
            meSubText = iSubText
            SetCells()
            For i = 0 To iRow.Length - 1
                Me.Cells(i).Value = iRow(i)
            Next
        End Sub

        Public ReadOnly Property IsSubTextControlCreated As Boolean
            Get
                Return meIsSubTextControlCreated
            End Get
        End Property
        Public Property BackColor As Color
            Get
                Return meBackColor
            End Get
            Set(value As Color)
                meBackColor = value
            End Set
        End Property


        Public Property SubTextMultiline() As Boolean
            Get
                Return meSubTextMultiline
            End Get
            Set(ByVal val As Boolean)
                meSubTextMultiline = val
            End Set
        End Property

        Public Sub SetSubTextControlType(ByVal inType As Type)
            meSubTextCtrlType = inType
        End Sub

        Public Property Bounds() As Rectangle
            Get
                Return meBounds
            End Get
            Set(ByVal val As Rectangle)
                meBounds = val
            End Set
        End Property

        Public Property Key() As Long
            Get
                Return meKey
            End Get
            Set(value As Long)
                ' Raised even when the value is unchanged. Renaming the control and panel keeps
                ' SipRowCollection.GetParentRow able to map them back to this row.
                Dim oldKey As Long = meKey
                meKey = value
                If meSubTextControl IsNot Nothing Then
                    meSubTextControl.Name = meKey.ToString
                End If

                If meSubTextPanel IsNot Nothing Then
                    meSubTextPanel.Name = meKey.ToString
                End If

                RaiseEvent KeyChanged(oldKey, meKey, Index)
            End Set
        End Property

        ''' <summary>
        ''' One cell per column, in column order, cloned from that column's CellTemplate so each
        ''' cell's type matches its column.
        ''' </summary>
        Protected Overridable Sub SetCells()
            For i As Integer = 0 To meParControl.Columns.Count - 1
                Cells.Add(CType(meParControl.Columns(i).CellTemplate.Clone(), DataGridViewCell))
            Next
        End Sub
        Public Property SubText() As String
            Get
                Return meSubText
            End Get
            Set(ByVal val As String)
                ' Nothing is stored as "". Before the control exists, the text is only kept and is
                ' applied when INVOKE_InitSubTextControl builds it.
                If val Is Nothing Then
                    val = ""
                End If
                meSubText = val
                If meIsSubTextControlCreated Then
                    SubTextControl.Text = meSubText
                End If
            End Set
        End Property

        Public Sub EnableSubText()
            If meSubTextControl IsNot Nothing Then
                ' A late-bound call, made only for controls whose type name contains one of these
                ' strings; other types are left unchanged. Visibility is not touched.
                If (meSubTextControl.GetType().Name.Contains("ShRtfBox") Or meSubTextControl.GetType().Name.Contains("SubTextHLBox")) Then
                    CObj(meSubTextControl).HighlightingEnabled = True
                End If
            End If
        End Sub
        Public Sub HideSubText()
            ' Hides only the panel; the control inside keeps its own Visible. Highlighting is
            ' turned off for the same types EnableSubText handles.
            If meSubTextPanel IsNot Nothing Then
                meSubTextPanel.Visible = False
            End If
            If meSubTextControl IsNot Nothing Then
                If (meSubTextControl.GetType().Name.Contains("ShRtfBox") Or meSubTextControl.GetType().Name.Contains("SubTextHLBox")) Then
                    CObj(meSubTextControl).HighlightingEnabled = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the SubTextControl - if visible or creates if required
        ''' </summary>
        ''' <value> The control.</value>
        Public ReadOnly Property SubTextControl() As RichTextBox
            Get
                ' Built on the calling thread without Invoke. Returns Nothing when there is no
                ' parent or the build failed.
                If meSubTextControl Is Nothing Then
                    InitSubTextControl()    'usually called from the main UI thread
                End If
                Return meSubTextControl

            End Get
        End Property

        Public ReadOnly Property SubTextPanel() As Panel
            Get
                If meSubTextPanel Is Nothing Then
                    InitSubTextControl()
                End If
                Return meSubTextPanel
            End Get
        End Property

        Public ReadOnly Property SubTextPanelCreated() As Boolean
            Get
                Return Not (meSubTextPanel Is Nothing)
            End Get
        End Property

        ''' <summary>
        ''' Works only when a panel exists. The control's text is emptied, both references are
        ''' dropped and the flag is reset, so the next access rebuilds them with the current subtext
        ''' and key.
        ''' </summary>
        Public Overridable Sub KillSubText()
            If meSubTextPanel IsNot Nothing Then
                If meSubTextControl IsNot Nothing Then
                    meSubTextControl.Clear()
                    meSubTextControl = Nothing
                End If
                meSubTextPanel = Nothing
            End If
            meIsSubTextControlCreated = False
        End Sub

        Public Sub SetSubTextScrollBars(inVal As RichTextBoxScrollBars)
            ' Creation is marshalled to the parent's thread, but the property itself is then set
            ' on the caller's thread.
            InitSubTextControl(True)
            SubTextControl.ScrollBars = inVal
        End Sub

        Public Sub SetSubTextColor(inClr As Color)
            InitSubTextControl(True)
            ' Selects all text, applies ForeColor, then collapses the selection to position 0.
            SubTextControl.SelectionStart = 0
            SubTextControl.SelectionLength = SubTextControl.TextLength
            SubTextControl.ForeColor = inClr
            SubTextControl.SelectionStart = 0
            SubTextControl.SelectionLength = 0
        End Sub
        Public Sub InitSubTextControl()
            InitSubTextControl(False)
        End Sub
        Public Sub InitSubTextControl(ByVal invokeRequired As Boolean)    'usually called from the main UI thread
            ' Does nothing when there is no parent or the control already exists. A failure is
            ' reported and swallowed, and because the guard tests only meSubTextControl, a later
            ' call tries the build again.
            If meParControl IsNot Nothing And meSubTextControl Is Nothing Then
                Try

                    If invokeRequired Then
                        ' Invoke blocks until the build has run on the thread that owns the
                        ' parent's handle.
                        meParControl.Invoke(New Handlers.NoParameterHandler(AddressOf INVOKE_InitSubTextControl))
                    Else

                        INVOKE_InitSubTextControl()
                    End If

                Catch ex As Exception
                    Diagnostics.ErrorReporting.ReportError(ex)
                End Try
            End If
        End Sub
        Private Sub INVOKE_InitSubTextControl()
            'SubTextPanel
            meSubTextPanel = New SipRowSubTextPanel
            ' Zero size at first; Dock Fill on the control makes it follow the panel's size once
            ' the panel is placed.
            meSubTextPanel.Size = New System.Drawing.Size(0, 0)
            meSubTextPanel.Name = meKey.ToString

            'SubTextControl
            meSubTextControl =
                Activator.CreateInstance(meSubTextCtrlType)

            ' Named after the key so GetParentRow can find this row from the control.
            meSubTextControl.Name = meKey.ToString
            meSubTextControl.Visible = True
            meSubTextControl.Size = New System.Drawing.Size(0, 0)
            meSubTextControl.BorderStyle = BorderStyle.None
            meSubTextControl.ReadOnly = True
            meSubTextControl.AllowDrop = True
            ' Multiline is copied only when the control is built; later SubTextMultiline changes
            ' do not reach an existing control.
            meSubTextControl.Multiline = meSubTextMultiline


            meSubTextControl.Text = meSubText
            meSubTextControl.Dock = DockStyle.Fill

            ' The hook runs after text and docking are set. The flag and SubTextControlCreated
            ' come only after it, so subscribers get a control already placed.
            OnCreateSubTextControl()

            meIsSubTextControlCreated = True
            RaiseEvent SubTextControlCreated(Me, meSubTextControl)
        End Sub
        ''' <summary>
        ''' By default the control goes into the panel; an override can place it elsewhere.
        ''' </summary>
        Protected Overridable Sub OnCreateSubTextControl()
            meSubTextPanel.Controls.Add(meSubTextControl)
        End Sub
        ''' <summary>
        ''' Walks the displayed cells left to right, summing column widths from x 0, and tests y
        ''' against Bounds. Hidden cells are skipped and add no width. Edges are inclusive, so a
        ''' shared border matches the left cell. Example with widths 50 and 80 and x = 60: cell 0
        ''' covers 0 to 50 and fails, the start moves to 50, and cell 1 covers 50 to 130, so outCell
        ''' is 1. outCell is left untouched when the result is False.
        ''' </summary>
        Public Function ContainsPoint(ByVal x As Integer, ByVal y As Integer, ByRef outCell As Integer) As Boolean
            Dim tmpXstart As Integer = 0
            Dim tmpYstart As Integer = 0
            Dim tmpHeight As Integer
            Dim tmpWidth As Integer = 0
            tmpHeight = 0
            For ci As Integer = 0 To Me.Cells.Count - 1

                If Cells(ci).Displayed Then

                    tmpWidth = Cells(ci).OwningColumn.Width
                    tmpHeight = Bounds.Height
                    tmpYstart = Bounds.Y


                    'true if x,y lies within the range of this cell
                    If x >= tmpXstart And x <= tmpXstart + tmpWidth And y >= tmpYstart And y <= tmpYstart + tmpHeight Then
                        outCell = ci
                        Return True
                    Else
                        tmpXstart += tmpWidth
                    End If
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Never builds the control, and gives False if it does not exist yet. String.Equals
        ''' compares ordinally and is case-sensitive.
        ''' </summary>
        Public Function SubTextSelectionEquals(inText As String) As Boolean
            Dim ret As Boolean = False
            If meSubTextControl IsNot Nothing Then

                If meSubTextControl.SelectedText.Equals(inText) Then
                    ret = True
                End If

            End If
            Return ret
        End Function
    End Class

    Public Class SipViewNumberComaprer
        Implements System.Collections.IComparer
        Private sortDirection As SortOrder = SortOrder.Ascending
        Private sortCol As System.Windows.Forms.DataGridViewColumn
        ''' <summary>
        ''' The column index is taken once, in the constructor.
        ''' </summary>
        Private sortColIndex As Integer = 0

        Public Sub New(inCol As System.Windows.Forms.DataGridViewColumn)
            sortCol = inCol
            sortColIndex = sortCol.Index
        End Sub
        Public Sub New(inCol As System.Windows.Forms.DataGridViewColumn, inSortDirection As SortOrder)
            sortCol = inCol
            sortColIndex = sortCol.Index
            sortDirection = inSortDirection
        End Sub

        ''' <summary>
        ''' x.Cells is late-bound, so x and y must be rows that have that cell. Values convert to
        ''' Integer, and Nothing becomes 0. Example: 3 against 7 gives -1 ascending and 1
        ''' descending, and equal values give 0. SortOrder.None leaves ret at 0 for every pair.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim ret As Integer = 0
            Dim num1 As Integer = x.Cells(sortColIndex).Value
            Dim num2 As Integer = y.Cells(sortColIndex).Value

            If num1 = num2 Then
                Return 0
            Else
                If sortDirection = SortOrder.Ascending Then
                    If num1 > num2 Then
                        ret = 1
                    Else
                        ret = -1
                    End If
                ElseIf sortDirection = SortOrder.Descending Then
                    If num1 < num2 Then
                        ret = 1
                    Else
                        ret = -1
                    End If

                End If

            End If
            Return ret
        End Function
    End Class
    ''' <summary>
    ''' A Panel subclass with no members of its own, giving the subtext host a distinct type.
    ''' </summary>
    Public Class SipRowSubTextPanel
        Inherits System.Windows.Forms.Panel
    End Class

End Namespace
