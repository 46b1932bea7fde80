''' <summary>
''' Window for naming a new folder. Segment.AddSegment sets its DataContext.
''' </summary>
Partial Public Class FormAddSegment
   Inherits System.Windows.Window

   Public Sub New()
      InitializeComponent()
   End Sub

End Class
