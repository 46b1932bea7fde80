' Vertical scroll bar whose panel draws a horizontal line for each MarkerList entry. Callers
' change the list, then call RefreshScrollPanel to repaint it.
Namespace Controls
Public Class SipFlatTextBoxScrollBar
    Inherits SipScrollBar

    ''' <summary>
    ''' Keys are y-positions in panel pixels, from 0 to ScrollPanelHeight. Each key maps to one
    ''' color, so a row holds only one marker.
    ''' </summary>
    Public MarkerList As New Dictionary(Of Integer, Color)

    Public Sub New()
        MyBase.New(ScrollDirection.Vertical)
    End Sub

    Protected Overrides Sub OnScrollPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        For Each posCol As KeyValuePair(Of Integer, Color) In MarkerList
            Using markerPen As New Pen(posCol.Value)
                e.Graphics.DrawLine(markerPen, 0, posCol.Key, mScrollPanel.Width, posCol.Key)
            End Using
        Next

    End Sub

    Public Sub RefreshScrollPanel()
        mScrollPanel.Refresh()
    End Sub

    Public ReadOnly Property ScrollPanelHeight As Integer
        Get
            Return mScrollPanel.Height
        End Get
    End Property

End Class
End Namespace
