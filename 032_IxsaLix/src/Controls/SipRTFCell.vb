' Paints a DataGridView cell whose value is RTF markup by parsing the markup into a Document and
' drawing each text element in index order, with its own bold state, color and highlight. Setting
' the value or the RTF property only stores the markup and flags it. The next paint loads it into
' the document, draws it through the nested painter, and writes the plain text it drew back as the
' cell's base value. The painter keeps a running pen position across the elements of one paint, so
' NewCell must come before each cell's series of DrawText calls. The owning column supplies the
' colors and the whole-text bold flag.
Option Strict On

Imports IxsaLix.Data.RTF
Imports IxsaLix.Diagnostics

Namespace Controls
Public Class SipRTFCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Bounds of the cell from the last paint; DrawText hands them to the painter instead of taking
    ''' them as parameters.
    ''' </summary>
    Private meWidth As Integer = 0, meHeight As Integer = 0, meLeft As Integer = 0, meTop As Integer = 0
    ''' <summary>
    ''' Raw markup last stored by SetRTF; it is parsed into meRTFDoc only on the next paint, not
    ''' when set.
    ''' </summary>
    Private meRTF As String = ""
    Private meMultiline As Boolean = False
    Private meFont As Font = Nothing
    Private meReadOnlyForeColor As Drawing.Color = Drawing.Color.Gray
    Private meForeColor As Drawing.Color, meSelForeColor As Drawing.Color
    ''' <summary>
    ''' Parsed form of meRTF, reused across paints and reloaded only while meMustInitRtf is set.
    ''' </summary>
    Private meRTFDoc As New Document()
    ''' <summary>
    ''' A cell has no DesignMode of its own, so it reads the flag from this helper control.
    ''' </summary>
    Private meDesignModeTester As New DesignModeTester()
    Private meRTFPainter As New RTFCellPainter
    ''' <summary>
    ''' When False, Paint falls back to the standard text box rendering.
    ''' </summary>
    Private meDrawRtf As Boolean = True
    ''' <summary>
    ''' Set by SetRTF and cleared by DrawText after loading meRTF, it also tells DrawText to rewrite
    ''' the base value once drawing is done.
    ''' </summary>
    Private meMustInitRtf As Boolean = False

    Public Sub New()
        Me.Style.Format = "s"
    End Sub

    Public Property DrawRtf() As Boolean
        Get
            Return meDrawRtf
        End Get
        Set(ByVal value As Boolean)
            meDrawRtf = value
        End Set
    End Property

    Public Property RTF() As String
        Get
            Return meRTF
        End Get
        Set(ByVal value As String)
            ' Goes through SetRTF so the markup is reparsed on the next paint; unlike SetValue,
            ' the base value is not touched here.
            SetRTF(value)
        End Set
    End Property

    Protected Overloads Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        Dim outVal As Object = MyBase.GetValue(rowIndex)

        ' A null value reads as an empty string, so the CStr conversion in Paint always gets text.
        If outVal Is Nothing Then
            outVal = ""
        End If

        Return outVal
    End Function

    Protected Overloads Overrides Function SetValue(ByVal rowIndex As Integer, ByVal inVal As Object) As Boolean
        If inVal Is Nothing Then
            inVal = ""
        End If
        ' The full markup is kept for painting while the base cell stores only plain text, which
        ' GetTextFromRtf parses separately from meRTFDoc.
        SetRTF(CStr(inVal))
        Return MyBase.SetValue(rowIndex, GetTextFromRtf(CStr(inVal)))
    End Function

    Private Sub SetRTF(ByVal inVal As String)
        Me.meRTF = inVal
        meMustInitRtf = True
    End Sub

    Public Property Multiline() As Boolean
        Get
            Return meMultiline
        End Get
        Set(ByVal value As Boolean)
            meMultiline = value
        End Set
    End Property

    Public Sub Refresh()
        ' A cell not yet in a grid has nothing to repaint; ReadOnly calls this too.
        If DataGridView IsNot Nothing Then DataGridView.InvalidateCell(Me)
    End Sub

    Public Overloads Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' Invalidating after each change makes the cell repaint with its new state.
            MyBase.ReadOnly = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base property to return the column as SipRTFColumn; the cast throws if the cell
    ''' sits in any other column type.
    ''' </summary>
    Public Shadows ReadOnly Property OwningColumn() As SipRTFColumn
        Get
            Return CType(MyBase.OwningColumn, SipRTFColumn)
        End Get
    End Property

    Protected Overloads Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, _
        ByVal clipBounds As System.Drawing.Rectangle, _
        ByVal cellBounds As System.Drawing.Rectangle, _
        ByVal rowIndex As Integer, _
        ByVal cellState As DataGridViewElementStates, _
        ByVal value As Object, _
        ByVal formattedValue As Object, _
        ByVal errorText As String, _
        ByVal cellStyle As DataGridViewCellStyle, _
        ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
        ByVal paintParts As DataGridViewPaintParts)
        ' With RTF drawing on, only the background and the RTF runs are painted, with no borders,
        ' error icon or focus; in design mode nothing is painted at all.
        If meDrawRtf Then
            If Not Me.DesignMode Then
                Dim maxedView As SipExtendedView
                ' The grid must be a SipExtendedView here, otherwise the cast throws.
                maxedView = CType(DataGridView, SipExtendedView)

                'Must use RowBackColor instead of CellBackColor
                '   when maxed because of Bold row stuff - otherwise cells in bold rows render with
                '   wrong backColor
                Dim backClr As Drawing.Color = maxedView.RowBackColor(Me.RowIndex)
                ' Selected rows skip the background fill below, so whatever is already under the
                ' cell stays.
                Dim bolRowIsSel As Boolean = Me.OwningRow.Selected

                Dim s As String = CStr(Me.Value)

                meWidth = cellBounds.Width
                meHeight = cellBounds.Height
                meLeft = cellBounds.Left
                meTop = cellBounds.Top

                ' Font and colors are fetched once on the first paint and kept, so column color
                ' changes made after that do not reach this cell.
                If meFont Is Nothing Then
                    meFont = GetFont()
                    meSelForeColor = Me.OwningColumn.SelectionForeColor
                    meForeColor = Me.OwningColumn.ForeColor
                    meReadOnlyForeColor = Me.OwningColumn.ReadOnlyForeColor
                End If

                'paint background of cell
                If Not bolRowIsSel Then
                    graphics.FillRectangle(New SolidBrush(backClr), cellBounds)
                End If

                Me.DrawText(graphics, bolRowIsSel)
            End If

        Else
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        End If

    End Sub

    Private Function GetFont() As Font
        Dim outFont As New Font("Verdana", 9, FontStyle.Regular)
        Try
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            outFont = meFont
        End Try
        Return outFont
    End Function

    Private Sub DrawText(ByVal g As Graphics, ByVal isSel As Boolean)
        Dim bClr As Drawing.Color = Drawing.Color.White
        Dim fnt As Font = meFont

        Dim sb As New System.Text.StringBuilder, cellText As String
        cellText = ""

        Dim i As Integer, t As Text

        Dim wholeBolded As Boolean = Me.OwningColumn.WholeTextBold

        ' Captured before the flag is cleared so the write-back at the end still knows this paint
        ' followed new markup.
        Dim rtfWasSet As Boolean = meMustInitRtf
        If meMustInitRtf Then
            meRTFDoc.RTF = meRTF
            meMustInitRtf = False
        End If

        If Not DesignMode Then

            ' Resets the painter's pen to the cell's top-left; each element below then continues
            ' from where the previous one ended.
            meRTFPainter.NewCell(meLeft, meTop, meWidth, meHeight, g, meMultiline)

            'Draw Each Element Seperatly
            For i = 1 To meRTFDoc.Elements.Count
                For Each e As Element In meRTFDoc.Elements.Values
                    If e.Index = i Then
                        ' Every element is taken to be a Text; any other element type makes
                        ' DirectCast throw.
                        t = DirectCast(e, Text)

                        ' The column's WholeTextBold forces bold on every run regardless of the
                        ' run's own flag.
                        If t.Bold Or wholeBolded Then
                            fnt = New Font(meFont, FontStyle.Bold)
                        Else
                            fnt = New Font(meFont, FontStyle.Regular)
                        End If

                        ' A highlight equal in RGB to the grid background becomes Transparent, so
                        ' runs without their own highlight show the cell's background.
                        bClr = GetBackColor(t.Highlight.sdColor)
                        cellText = Text.ConvertToNonRTF(t.Text)

                        meRTFPainter.DrawText(cellText, fnt, t.Color.sdColor, bClr)

                        sb.Append(cellText)
                    End If
                Next
            Next
        End If

        ' The first paint after meRTF is set rewrites the value with the text actually drawn. A
        ' value that came without meRTF (data binding, a cloned row) is left alone, and a repaint
        ' caused by this write does not write again. In design mode the loop is skipped, so this
        ' writes an empty string.
        If rtfWasSet Then MyBase.SetValue(Me.RowIndex, sb.ToString)

    End Sub

    ''' <summary>
    ''' Parses into a fresh Document and joins each Text element's plain text in index order, as
    ''' DrawText does but without drawing; any parse or cast failure is reported and returns an
    ''' empty string, and in design mode the result is empty too.
    ''' </summary>
    Private Function GetTextFromRtf(ByVal inRTF As String) As String
        Dim outText As String
        Dim docFromRtf As New Document()
        Dim sb As New System.Text.StringBuilder()


        Try
            Dim t As Text

            docFromRtf.RTF = inRTF

            If Not DesignMode Then

                For i As Integer = 1 To docFromRtf.Elements.Count
                    For Each e As Element In docFromRtf.Elements.Values
                        If e.Index = i Then
                            t = DirectCast(e, Text)
                            sb.Append(Text.ConvertToNonRTF(t.Text))
                        End If
                    Next
                Next
            End If
            outText = sb.ToString
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            outText = ""
        End Try
        Return outText
    End Function

    Private Function GetBackColor(ByVal inClr As Drawing.Color) As Drawing.Color
        Dim outClr As Drawing.Color = inClr
        ' Only R, G and B are compared, not alpha; e.g. a highlight of (255,255,255) on a
        ' background of (255,255,255) returns Transparent, and any other color is returned
        ' unchanged.
        If inClr.R = DataGridView.BackgroundColor.R And _
                inClr.G = DataGridView.BackgroundColor.G And _
                inClr.B = DataGridView.BackgroundColor.B Then
            outClr = Drawing.Color.Transparent
        End If
        Return outClr
    End Function

    Private ReadOnly Property DesignMode() As Boolean
        Get
            Return meDesignModeTester.IsDesignMode
        End Get
    End Property

    ''' <summary>
    ''' Lays out text word by word inside one cell, keeping x and y between DrawText calls so
    ''' consecutive runs flow on from each other.
    ''' </summary>
    Private Class RTFCellPainter
        ''' <summary>
        ''' Width of a space in the first font measured; set on the first DrawText and then reused
        ''' for all later runs and cells, since nothing resets it.
        ''' </summary>
        Private blankWidth As Single = 0
        Private x As Integer = 0, y As Integer = 0
        Private cellY As Integer = 0, cellX As Integer = 0, cellW As Integer = 0, cellH As Integer = 0
        Private g As Graphics
        Private f As Font
        Private fClr As Drawing.Color
        Private bClr As Drawing.Color
        Private meMultiline As Boolean = False

        Public Sub NewCell(ByVal inX As Integer, ByVal inY As Integer, ByVal inW As Integer, ByVal inH As Integer, ByVal inG As Graphics, inMultiline As Boolean)
            cellX = inX
            x = inX + 4 '2 for left margin (borderstyle), 2 for blank text offset
            cellY = inY
            y = inY + 3 '1 for top margin (borderstyle), 2 for blank text offset
            cellW = inW
            cellH = inH
            g = inG
            meMultiline = inMultiline
        End Sub

        Public Sub DrawText(ByVal inText As String, ByVal inFont As Font, ByVal inFClr As Drawing.Color, ByVal inBClr As Drawing.Color)
            f = inFont
            fClr = inFClr
            bClr = inBClr

            Dim fontSz As SizeF = g.MeasureString(" ", inFont)
            Dim textLn As Integer = 0

            Dim textWords() As String
            Dim tBounce As Boolean = False, bBounce As Boolean = False

            'if first iteration then set blankWidth
            If blankWidth = 0 Then blankWidth = fontSz.Width

            'Increment y and reset x for newLine (vbCrLf)
            Do While inText.StartsWith(Environment.NewLine)
                ' Each leading line break moves down one line in multiline mode; in single-line
                ' mode it becomes one blank of horizontal space.
                If meMultiline Then
                    y = CInt(y + fontSz.Height)
                    x = cellX + 4
                Else
                    x = CInt(x + blankWidth)
                End If
                inText = inText.Substring(Environment.NewLine.Length)
            Loop

            'Draw each word individually
            textWords = inText.Split(" "c)
            ' Splitting on single spaces turns two spaces into an empty word, which draws nothing
            ' but still advances x by one blank.
            For i As Integer = 0 To textWords.Length - 1
                textLn = GetTextWidth(textWords(i))

                'Increment y and reset x for newLine (because of wrap)
                If x + textLn > cellX + cellW Then
                    ' A word crossing the right edge wraps in multiline mode, e.g. cellX 0, width
                    ' 100, x 90 and word width 20 give 110 > 100, so y drops one line and x
                    ' becomes 4; in single-line mode tBounce stops the rest of this run from
                    ' drawing while x keeps advancing.
                    If meMultiline Then
                        y = CInt(y + fontSz.Height)
                        x = cellX + 4
                    Else
                        tBounce = True 'Stop painting RTF data (use default)
                    End If
                End If

                ' Once a line would reach past the bottom edge, bBounce suppresses this word and
                ' every later word of the run.
                If y + fontSz.Height > cellY + cellH Then
                    bBounce = True
                End If

                ' The highlight rectangle starts half a blank right of x and spans the estimated
                ' word width, then the word is drawn at x.
                If Not (tBounce Or bBounce) Then
                    'Draw the text with proper highlighting
                    g.FillRectangle(New SolidBrush(bClr), x + (blankWidth / 2), y, textLn, fontSz.Height)
                    g.DrawString(textWords(i), f, New SolidBrush(fClr), x, y)
                End If

                'Increment x by width of last word + additional width
                If i = textWords.Length - 1 Then
                    x += textLn 'Leave out additional in case word is equal to, or exceeds, width of cell
                Else
                    ' Words before the last add one blank for the space they were split on; e.g. x
                    ' = 10, word width 30 and blank 4 give 44 here, but 40 for a last word.
                    x = CInt(x + (textLn + blankWidth))
                End If
            Next

        End Sub

        Private Function GetRenderedTextWidth(ByVal inText As String) As Integer
            Dim usePoint As New Point(10, 10)
            Dim flags As TextFormatFlags = TextFormatFlags.NoClipping Or TextFormatFlags.NoPadding
            Dim proposedSize As New Size(Int32.MaxValue, Int32.MaxValue)
            Dim useSize As Size = TextRenderer.MeasureText(g, inText, f, proposedSize, flags)
            Return useSize.Width
        End Function

        ''' <summary>
        ''' Sums, per character, the measured width minus one blank (a space counts as a full
        ''' blank), and characters no wider than a blank add nothing; e.g. blank 5 with characters
        ''' measuring 9 and 7 gives 4 + 2 = 6.
        ''' </summary>
        Private Function GetTextWidth(ByVal inText As String) As Integer
            Dim outWidth As Integer = 0
            Dim textChars() As Char
            Dim tempWidth As Single

            textChars = inText.ToCharArray
            tempWidth = 0

            Dim c As Char
            For i As Integer = 0 To textChars.Length - 1
                c = textChars(i)
                If Convert.ToInt32(c) = 32 Then
                    outWidth = CInt(outWidth + blankWidth)
                Else
                    tempWidth = g.MeasureString(c.ToString, f).Width
                    If tempWidth > blankWidth Then
                        outWidth += Convert.ToInt32(tempWidth - blankWidth)
                    End If
                End If
            Next

            Return outWidth

        End Function

        Private Function MeasureDisplayStringWidth(ByVal graphics As Graphics, ByVal text As String, ByVal font As Font) As Single
            Dim stringFormat As New StringFormat()
            Dim rectF As New RectangleF(0, 0, 1000, 1000)
            Dim ranges() As CharacterRange = {New CharacterRange(0, text.Length)}
            Dim regions(0) As Region

            stringFormat.SetMeasurableCharacterRanges(ranges)

            regions = graphics.MeasureCharacterRanges(text, font, rectF, stringFormat)
            rectF = regions(0).GetBounds(graphics)

            Return rectF.Right + 1.0F
        End Function
    End Class

    ''' <summary>
    ''' Exposes the protected DesignMode of a component through a public property so the cell can
    ''' read it.
    ''' </summary>
    Private Class DesignModeTester
        Inherits System.Windows.Forms.UserControl

        Public ReadOnly Property IsDesignMode() As Boolean
            Get
                Return Me.DesignMode
            End Get
        End Property
    End Class

End Class
End Namespace
