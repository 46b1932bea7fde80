Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes

''' <summary>
''' Busy sign: a dashed circle that turns once a second for as long as the control exists. It fills
''' the space its host gives it; the host shows or hides it.
''' </summary>
Public Class LoadingCircle
    Inherits UserControl

    Public Sub New()
        Dim circle As New Ellipse()
        circle.Stroke = Brushes.SteelBlue
        circle.StrokeThickness = 2
        circle.StrokeDashArray = New DoubleCollection({2, 1.5})
        circle.Margin = New Thickness(2)
        circle.RenderTransformOrigin = New Point(0.5, 0.5)

        Dim rotation As New RotateTransform()
        circle.RenderTransform = rotation
        Me.Content = circle

        Dim turn As New DoubleAnimation(0, 360, New Duration(TimeSpan.FromSeconds(1)))
        turn.RepeatBehavior = RepeatBehavior.Forever
        rotation.BeginAnimation(RotateTransform.AngleProperty, turn)
    End Sub
End Class
