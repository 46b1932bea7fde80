' Code-behind for a window that shows segments in a tree and forwards user gestures to its
' FormSegmentSelectionViewModel and to the Segment under the pointer. Pressing the mouse records
' the segment and start point, and moving far enough with the button held starts a drag that
' carries that segment's Id and Name. Dropping either hands a member-id list to the view model or
' moves the dragged segment under the target. Releasing the mouse selects a segment unless the
' view model is locked. An edit box renames segments: its text is captured when it appears, then
' committed on Enter or lost focus and restored on Escape. F2 and Delete keys and border and
' foreground colours give keyboard access and hover feedback.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports WPFControls
Imports IxsaLix.Types
Imports IxsaLix.Diagnostics
Imports System.ComponentModel

''' <summary>
''' Interaction logic for FormSegmentSelection.xaml
''' </summary>
Partial Public Class FormSegmentSelection
   Inherits Window

   Dim m_moveSgt As Segment = Nothing
   Dim m_startPoint As New Point
   Dim m_saveTxt As String = ""

   Public Sub New(ByVal inDataContext As FormSegmentSelectionViewModel)
      InitializeComponent()
      Me.DataContext = inDataContext
   End Sub

   ''' <summary>
   ''' Save settings before close
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   Private Sub Window_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
      ' Settings are saved on every close, whatever the dialog result.
      My.Settings.Save()
   End Sub

   ''' <summary>
   ''' While the view model reports IsLocked, the routed event is marked handled so that handlers
   ''' further along its route skip it by default.
   ''' </summary>
   Private Sub SipTree_PreviewSelectedItemChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Object))
      Dim vm As FormSegmentSelectionViewModel = TryCast(DataContext, FormSegmentSelectionViewModel)
      If vm IsNot Nothing Then
         If vm.IsLocked = True Then
            e.Handled = True
            Return
         End If
      End If
   End Sub


   ''' <summary>
   ''' Mouse enter Segment
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   ''' <remarks></remarks>
   Sub treeView_DragOver(ByVal sender As Object, ByVal e As Windows.DragEventArgs)

      ' Green marks the drop target under the pointer; DragLeave and Drop set it back to black.
      Dim s As StackPanel = TryCast(sender, StackPanel)
      If s IsNot Nothing Then

         Dim dC As Segment = TryCast(s.DataContext, Segment)
         If dC IsNot Nothing Then
            dC.SelectForeColor = Brushes.Green
         End If
      End If
   End Sub

   ''' <summary>
   ''' Mouse leave Segment
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   ''' <remarks></remarks>
   Sub treeView_DragLeave(ByVal sender As Object, ByVal e As Windows.DragEventArgs)
      Dim s As StackPanel = TryCast(sender, StackPanel)
      If s IsNot Nothing Then
         Dim dC As Segment = TryCast(s.DataContext, Segment)
         If dC IsNot Nothing Then
            dC.SelectForeColor = Brushes.Black
         End If
      End If
   End Sub

   ''' <summary>
   ''' Mouse dropped on Segment
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   ''' <remarks></remarks>
   Sub treeView_Drop(ByVal sender As Object, ByVal e As Windows.DragEventArgs)

      Dim s As StackPanel = TryCast(sender, StackPanel)
      If s IsNot Nothing Then
         Dim dC As Segment = TryCast(s.DataContext, Segment)
         If dC IsNot Nothing Then
            Dim vm As FormSegmentSelectionViewModel = TryCast(DataContext, FormSegmentSelectionViewModel)
            If vm IsNot Nothing Then
               ' A "memIdList" payload takes precedence and the whole event goes to the view
               ' model; a "publicSegment" payload carries the dragged segment's Id as set in
               ' PreviewMouseMove, and the target moves that segment. Any other payload does
               ' nothing beyond the colour reset.
               If e.Data.GetDataPresent("memIdList") = True Then
                  vm.AssignMemidsDragDrop(e, dC)
               ElseIf e.Data.GetDataPresent("publicSegment") = True Then
                  dC.MoveSegment(CLng(e.Data.GetData("publicSegment")))
               End If
               ' Reset here because a drop ends the drag without DragLeave being raised on the
               ' target.
               dC.SelectForeColor = Brushes.Black
            End If
         End If
      End If
   End Sub

   Private Sub StackPanel_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)

      ' Exceptions while finding the segment are reported and treated as no segment found.
      Dim st As Segment = Nothing
      Try
         Dim s As StackPanel = TryCast(sender, StackPanel)
         If s IsNot Nothing Then
            st = TryCast(s.DataContext, Segment)
         End If
      Catch ex As Exception
         ErrorReporting.ReportError(ex)
         st = Nothing
      End Try

      ' Only a found segment overwrites the drag source, so a press elsewhere leaves the earlier
      ' segment in place.
      If st IsNot Nothing Then
         Me.m_moveSgt = st
      End If

      ' Taken relative to the root, the same reference PreviewMouseMove uses, so the two points
      ' can be subtracted.
      Me.m_startPoint = e.GetPosition(Nothing)
   End Sub


   Private Sub StackPanel_PreviewMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)


      '' Drag part
      Dim mousePos As Point = e.GetPosition(Nothing)
      ' The sign does not matter because only absolute values are compared below.
      Dim diff As Vector = Me.m_startPoint - mousePos

      ' Horizontal and vertical movement both count once past the system drag distance. With a
      ' threshold of 4, a move from x=100 to x=103 with no vertical movement does not start a drag.
      If e.LeftButton = MouseButtonState.Pressed AndAlso (Math.Abs(diff.X) > SystemParameters.MinimumHorizontalDragDistance OrElse Math.Abs(diff.Y) > SystemParameters.MinimumVerticalDragDistance) Then

         Dim s As StackPanel = TryCast(sender, StackPanel)
         If s IsNot Nothing Then

            Dim dC As Segment = TryCast(s.DataContext, Segment)
            If dC IsNot Nothing Then

               ' Walks up from the element actually under the pointer, such as a TextBlock, to the
               ' nearest StackPanel, which becomes the drag source element.
               Dim dragPanel As StackPanel = FindAnchestor(Of StackPanel)(DirectCast(e.OriginalSource, DependencyObject))

               ' The payload describes the segment from the mouse-down, not this sender's
               ' DataContext; DoDragDrop does not return until the drag ends.
               If Me.m_moveSgt IsNot Nothing Then
                  ' Initialize the drag & drop operation
                  ' Tag the Segm.ID
                  Dim data As New DataObject()
                  data.SetData("publicSegment", Me.m_moveSgt.Id)
                  data.SetData("publicSegmentName", Me.m_moveSgt.Name)

                  DragDrop.DoDragDrop(dragPanel, data, DragDropEffects.Move)
               End If
            End If
         End If
      End If

   End Sub

   ''' <summary>
   ''' Tests the starting element itself first, so a StackPanel passed in is returned unchanged;
   ''' Nothing is returned when no ancestor has type T.
   ''' </summary>
   Private Shared Function FindAnchestor(Of T As DependencyObject)(ByVal current As DependencyObject) As T
      Do
         If TypeOf current Is T Then
            Return DirectCast(current, T)
         End If
         current = VisualTreeHelper.GetParent(current)
      Loop While current IsNot Nothing
      Return Nothing
   End Function

   Private Sub StackPanel_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
      ' Selection happens only when unlocked and when the segment is not in edit mode, so a click
      ' inside the rename box does not reselect.
      If e.LeftButton = MouseButtonState.Released Then
         Dim vm As FormSegmentSelectionViewModel = TryCast(DataContext, FormSegmentSelectionViewModel)
         If vm IsNot Nothing Then
            If vm.IsLocked = False Then
               Dim s As StackPanel = TryCast(sender, StackPanel)
               If s IsNot Nothing Then
                  Dim dC As Segment = TryCast(s.DataContext, Segment)
                  If dC IsNot Nothing Then
                     If dC.SelectEditVisibility = Visibility.Visible Then
                        Return
                     End If
                     vm.SelectSegment(dC)
                  End If
               End If
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Setting Handled on this event stops the menu from opening, which is how segments with
   ''' IsGarbageCollector set get no context menu.
   ''' </summary>
   Private Sub StackPanel_ContextMenuOpening(ByVal sender As Object, ByVal e As ContextMenuEventArgs)
      Dim vm As FormSegmentSelectionViewModel = TryCast(DataContext, FormSegmentSelectionViewModel)
      If vm IsNot Nothing Then
         Dim s As StackPanel = TryCast(sender, StackPanel)
         If s IsNot Nothing Then
            Dim dC As Segment = TryCast(s.DataContext, Segment)
            If dC IsNot Nothing Then
               dC.SelectBorderBrush = Brushes.Black
               If dC.IsGarbageCollector = True Then
                  e.Handled = True
               End If
            End If
         End If
      End If
   End Sub


   ''' <summary>
   ''' When the edit box becomes visible, its text is saved for comparison on commit and for restore
   ''' on Escape, and the caret goes to the end with nothing selected.
   ''' </summary>
   Private Sub TextBox_IsVisibleChanged(ByVal sender As Object, ByVal e As DependencyPropertyChangedEventArgs)
      If CBool(e.NewValue) Then
         Dim txt As TextBox = TryCast(sender, TextBox)
         If txt IsNot Nothing Then
            Me.m_saveTxt = txt.Text
            txt.Focus()
            txt.Select(txt.Text.Length, 0)
         End If
      End If

   End Sub


   ''' <summary>
   ''' A rename needs a saved text, non-empty new text and a change; for example, saved "A" and
   ''' typed "B" calls SetNewName("B"). Emptied text renames nothing and keeps "A" saved, but the
   ''' edit box is hidden in every case.
   ''' </summary>
   Private Sub txtChg_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
      Dim s As TextBox = TryCast(sender, TextBox)
      If s IsNot Nothing Then
         Dim dC As Segment = TryCast(s.DataContext, Segment)
         If dC IsNot Nothing Then

            If Me.m_saveTxt <> "" Then
               If s.Text.Length <> 0 Then
                  If Me.m_saveTxt <> s.Text Then
                     dC.SetNewName(s.Text)
                  End If
                  Me.m_saveTxt = ""
               End If
            End If

            dC.SelectTextVisibility = Visibility.Visible
            dC.SelectEditVisibility = Visibility.Collapsed
         End If
      End If

   End Sub

   Private Sub txtChg_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
      Dim s As TextBox = TryCast(sender, TextBox)
      If s IsNot Nothing Then

         ' Escape restores the saved text and leaves edit mode without renaming.
         If e.Key = Key.Escape Then
            s.Text = Me.m_saveTxt

            Dim dC As Segment = TryCast(s.DataContext, Segment)
            If dC IsNot Nothing Then
               dC.SelectTextVisibility = Visibility.Visible
               dC.SelectEditVisibility = Visibility.Collapsed
            End If
            Me.m_saveTxt = ""
         ElseIf e.Key = Key.Enter OrElse e.Key = Key.Return Then

            ' Unlike LostFocus, Enter does not require a saved text before committing.
            Dim dC As Segment = TryCast(s.DataContext, Segment)
            If dC IsNot Nothing Then

               If s.Text.Length <> 0 Then
                  If Me.m_saveTxt <> s.Text Then
                     dC.SetNewName(s.Text)
                  End If
               End If
               dC.SelectTextVisibility = Visibility.Visible
               dC.SelectEditVisibility = Visibility.Collapsed
            End If
            ' Clearing the saved text means a later LostFocus on this box finds none and does not
            ' rename a second time.
            Me.m_saveTxt = ""
         End If

      End If

   End Sub

   Private Sub TreeViewItemKeyDownHandler(sender As Object, e As KeyEventArgs)
      Dim vm As FormSegmentSelectionViewModel = TryCast(DataContext, FormSegmentSelectionViewModel)

      ' Both keys are marked handled so the tree does not process them as well.
      If e.Key = Key.F2 Then
         e.Handled = True

         Dim tvi As TreeViewItem = TryCast(sender, TreeViewItem)
         If tvi IsNot Nothing Then
            Dim st As Segment = TryCast(tvi.DataContext, Segment)
            If st IsNot Nothing Then
               ' Starts in-place renaming of the segment bound to this item.
               st.RenameFolder(False)
            End If
         End If

      ElseIf e.Key = Key.Delete Then
         e.Handled = True

         Dim tvi As TreeViewItem = TryCast(sender, TreeViewItem)
         If tvi IsNot Nothing Then
            Dim st As Segment = TryCast(tvi.DataContext, Segment)
            If st IsNot Nothing Then
               ' Runs the segment's own delete command with no parameter.
               st.DeleteCommand.Execute(Nothing)
            End If
         End If
      End If
   End Sub

   Private Sub StackPanel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
      Dim s As StackPanel = TryCast(sender, StackPanel)
      If s IsNot Nothing Then
         Dim dC As Segment = TryCast(s.DataContext, Segment)
         If dC IsNot Nothing Then
            Dim vm As FormSegmentSelectionViewModel = TryCast(DataContext, FormSegmentSelectionViewModel)
            If vm IsNot Nothing Then
               ' Hovering draws a black border only when the window has its expected view model;
               ' MouseLeave makes it transparent again.
               dC.SelectBorderBrush = Brushes.Black

            End If
         End If
      End If

   End Sub

   Private Sub StackPanel_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs)
      Dim s As StackPanel = TryCast(sender, StackPanel)
      If s IsNot Nothing Then
         Dim dC As Segment = TryCast(s.DataContext, Segment)
         If dC IsNot Nothing Then
            Dim vm As FormSegmentSelectionViewModel = TryCast(DataContext, FormSegmentSelectionViewModel)
            If vm IsNot Nothing Then
               dC.SelectBorderBrush = Brushes.Transparent
            End If
         End If
      End If
   End Sub

   Private Sub ContextMenu_Opened(sender As Object, e As RoutedEventArgs)
      Dim cm As ContextMenu = TryCast(sender, ContextMenu)
      If cm IsNot Nothing Then
         Dim dC As Segment = TryCast(cm.DataContext, Segment)
         If dC IsNot Nothing Then
            Dim vm As FormSegmentSelectionViewModel = TryCast(DataContext, FormSegmentSelectionViewModel)
            If vm IsNot Nothing Then
               ' The menu's DataContext is the segment it was opened on, so its border stays
               ' highlighted while the menu is open.
               dC.SelectBorderBrush = Brushes.Black
            End If
         End If
      End If
   End Sub

End Class
