Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections.Generic

Namespace Tools
Public Class Cursor
  Public Event GiveFeedback(ByVal sender As Object, ByVal e As GiveFeedbackEventArgs)

  ''' <summary>
  ''' One custom drag cursor per control, which Control_GiveFeedback looks up by sender.
  ''' </summary>
  Private controlCursorList As New Dictionary(Of System.Windows.Forms.Control, System.Windows.Forms.Cursor)

  ''' <summary>
  ''' The image must be a Bitmap or the cast fails. Removing the handler before adding it keeps
  ''' exactly one GiveFeedback subscription per control when this is called again.
  ''' </summary>
  Public Sub SetDragCursor(ByVal inCtrl As System.Windows.Forms.Control, ByVal inImg As Image)
    If Me.controlCursorList.ContainsKey(inCtrl) Then
      Me.controlCursorList(inCtrl) = New System.Windows.Forms.Cursor(CType(inImg, Bitmap).GetHicon())
    Else
      Me.controlCursorList.Add(inCtrl, New System.Windows.Forms.Cursor(CType(inImg, Bitmap).GetHicon()))
    End If

    RemoveHandler inCtrl.GiveFeedback, AddressOf Me.Control_GiveFeedback
    AddHandler inCtrl.GiveFeedback, AddressOf Me.Control_GiveFeedback
  End Sub

  Public Sub SetDragCursor(ByVal inCtrl As System.Windows.Forms.Control, ByVal inText As String)
    If Me.controlCursorList.ContainsKey(inCtrl) Then
      Me.controlCursorList(inCtrl) = CreateDragCursor(inText)
    Else
      Me.controlCursorList.Add(inCtrl, CreateDragCursor(inText))
    End If

    RemoveHandler inCtrl.GiveFeedback, AddressOf Me.Control_GiveFeedback
    AddHandler inCtrl.GiveFeedback, AddressOf Me.Control_GiveFeedback
  End Sub

  ''' <summary>
  ''' Only registered controls are handled. Subscribers see the event before the stored cursor is
  ''' set, so any cursor they set is replaced.
  ''' </summary>
  Public Sub Control_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs)
    If Me.controlCursorList.ContainsKey(CType(sender, System.Windows.Forms.Control)) Then
      e.UseDefaultCursors = False
      RaiseEvent GiveFeedback(sender, e)
      System.Windows.Forms.Cursor.Current = Me.controlCursorList(CType(sender, System.Windows.Forms.Control))
    End If
  End Sub

#Region "Shared Functions"
  Public Shared Sub SetDragCursorS(ByVal inCtrl As System.Windows.Forms.Control, ByVal inText As String)
    ' Uses the shared Glob.Cursor instance, so all callers share one control-to-cursor table.
    Glob.Cursor.SetDragCursor(inCtrl, inText)
  End Sub

  Public Shared Function CreateDragCursor(ByVal inText As String) As System.Windows.Forms.Cursor
    Dim bitmap As Bitmap = CreateDragBitmap(inText)
    Dim result As New System.Windows.Forms.Cursor(bitmap.GetHicon())
    ' The bitmap can be disposed once the cursor has been made from its icon handle.
    bitmap.Dispose()
    Return result
  End Function

  Private Shared Function CreateDragBitmap(ByVal inText As String) As Bitmap
    Dim bitmapSize As Size = GetBitmapSize(inText)
    Dim buffer As New Bitmap(bitmapSize.Width, bitmapSize.Height)
    Dim g As Graphics = Graphics.FromImage(buffer)

    DrawArrow(g, bitmapSize)
    DrawText(g, bitmapSize, inText)
    g.Dispose()
    Return buffer
  End Function

  Private Shared Sub DrawText(ByVal g As Graphics, ByVal clipSize As Size, ByVal inText As String)
    Dim textSize As Size = GetTextSize(inText)
    Dim arrowSize As Size = GetArrowSize()
    ' The box starts at the bitmap centre offset by half the arrow size and is one pixel smaller
    ' than the text size, so the outline stays inside. With arrow 10x16 and text 40x20 the bitmap
    ' is 100x72 and the box sits at (55, 44), sized 39x19.
    Dim boardRect As New Rectangle(CInt(clipSize.Width / 2 + arrowSize.Width / 2), CInt(clipSize.Height / 2 + arrowSize.Height / 2), textSize.Width - 1, textSize.Height - 1)

    g.FillRectangle(Brushes.White, boardRect)
    g.DrawRectangle(Pens.Black, boardRect)
    Using textFont As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular, GraphicsUnit.World)
      g.DrawString(inText, textFont, Brushes.Black, boardRect)
    End Using
  End Sub

  Private Shared Sub DrawArrow(ByVal g As Graphics, ByVal clipSize As Size)
    ' The arrow fills the lower-right quadrant, starting at the bitmap centre.
    System.Windows.Forms.Cursors.Arrow.Draw(g, New Rectangle(CInt(clipSize.Width / 2), CInt(clipSize.Height / 2), CInt(clipSize.Width / 2), CInt(clipSize.Height / 2)))
  End Sub

  Private Shared Function GetBitmapSize(ByVal inText As String) As Size
    Dim textSize As Size = GetTextSize(inText)
    Dim arrowSize As Size = GetArrowSize()
    Dim width As Integer = arrowSize.Width + textSize.Width
    Dim height As Integer = arrowSize.Height + textSize.Height
    ' Doubling arrow plus text in each dimension keeps everything drawn from the centre inside the
    ' bitmap.
    Return New Size(width * 2, height * 2)
  End Function

  Private Shared Function GetArrowSize() As Size
    Dim arrowSize As Size = Cursors.Arrow.Size
    ' Subtracting the hotspot counts only the part of the arrow to the right of and below it.
    Return New Size(arrowSize.Width - Cursors.Arrow.HotSpot.X, arrowSize.Height - Cursors.Arrow.HotSpot.Y)
  End Function

  ''' <summary>
  ''' Measures with the same 12-unit sans-serif font that DrawText uses, on a throwaway bitmap, and
  ''' adds 3 to each dimension.
  ''' </summary>
  Private Shared Function GetTextSize(ByVal inText As String) As Size
    Dim testBmp As New Bitmap(500, 500)
    Dim test As Graphics = Graphics.FromImage(testBmp)
    Dim sizeF As SizeF
    Using textFont As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular, GraphicsUnit.World)
      sizeF = test.MeasureString(inText, textFont)
    End Using
    test.Dispose()
    testBmp.Dispose()
    Return New Size(CInt(sizeF.Width + 3), CInt(sizeF.Height + 3))
  End Function
#End Region

End Class

End Namespace
