''' <summary>
''' Header strip for a WordControl that paints localized column titles at the positions the list
''' reports and turns clicks into sort changes. It reads WordPosX, CountPosX, ScorePosX and BarPosX
''' from the attached list on each paint, so the titles line up with the widths the list last
''' painted with. Clicking a column sets the list's SortField, and repeated clicks toggle between
''' ascending and descending.
''' </summary>
Public Class WordControlHeader
    Inherits Control
    Protected m_wrdControl As WordControl
    Protected m_wordText, m_countText, m_scoreText, m_weighttext As String
    Public Sub New()
        MyBase.New()
        Translate()
    End Sub

    ''' <summary>
    ''' Reloads the four titles from the localization store. Call it again after a language change,
    ''' then repaint.
    ''' </summary>
    Public Sub Translate()
        m_wordText = LngSelect.LocalisationDb.GetLng(4997)
        m_countText = LngSelect.LocalisationDb.GetLng(4996)
        m_scoreText = LngSelect.LocalisationDb.GetLng(4995)
        m_weighttext = LngSelect.LocalisationDb.GetLng(4994)
    End Sub

    Public Property WordControl As WordControl
        Get
            Return m_wrdControl
        End Get
        Set(ByVal value As WordControl)
            ' Setting the list does not repaint the header.
            m_wrdControl = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Not m_wrdControl Is Nothing Then
            Dim rec As New Rectangle(1, 1, 2, Height)
            rec.X = m_wrdControl.WordPosX
            ' The fill runs from the word column to the list's right edge, using the list's width
            ' rather than the header's.
            rec.Width = m_wrdControl.Width - m_wrdControl.WordPosX
            IxsaLix.Controls.RectangleFiller.FillRectangle(e.Graphics, rec)
            e.Graphics.DrawString(m_wordText, Me.Font, Brushes.Black, m_wrdControl.WordPosX, 2)
            If m_wrdControl.ShowCount Then
                e.Graphics.DrawString(m_countText, Me.Font, Brushes.Black, m_wrdControl.CountPosX, 2)
            End If
            If m_wrdControl.ShowScore Then
                e.Graphics.DrawString(m_scoreText, Me.Font, Brushes.Black, m_wrdControl.ScorePosX, 2)
            End If
            If m_wrdControl.ShowWeightBar Then

                e.Graphics.DrawString(m_weighttext, Me.Font, Brushes.Black, m_wrdControl.BarPosX, 2)
            End If
        End If
    End Sub

    Private Sub WordControlHeader_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If m_wrdControl Is Nothing Then
            Exit Sub
        End If

        ' Clicks left of the count column sort by name, clicks up to the score column sort by
        ' count, and clicks further right sort by score. When counts are hidden, CountPosX equals
        ' ScorePosX, so the count range is empty.
        If e.X < m_wrdControl.CountPosX Then
            ' Clicking the same column again switches to the descending variant, and a third click
            ' returns to ascending.
            If m_wrdControl.SortField = WordControl.SortFielda.name Then
                m_wrdControl.SortField = WordControl.SortFielda.name2
            Else
                m_wrdControl.SortField = WordControl.SortFielda.name
            End If
        ElseIf e.X < m_wrdControl.ScorePosX Then
            If m_wrdControl.SortField = WordControl.SortFielda.count Then
                m_wrdControl.SortField = WordControl.SortFielda.count2
            Else
                m_wrdControl.SortField = WordControl.SortFielda.count
            End If
        Else
            If m_wrdControl.SortField = WordControl.SortFielda.score Then
                m_wrdControl.SortField = WordControl.SortFielda.score2
            Else
                m_wrdControl.SortField = WordControl.SortFielda.score
            End If
        End If
    End Sub
End Class
