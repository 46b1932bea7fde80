Imports System.Windows.Forms
Imports System.Drawing

Namespace Tools
Public Class Control

#Region "Control height"
  ''' <summary>
  ''' Moves the height in interval steps of change \ interval pixels, 8 ms apart, then applies the
  ''' remainder in one last step. Going from 100 to 123 with interval 5 moves 4 pixels five times,
  ''' then 3. A change smaller than interval takes only the remainder step.
  ''' </summary>
  Public Shared Sub SetControlHeight(ByVal inControl As System.Windows.Forms.Control, ByVal newHeight As Integer, Optional ByVal interval As Integer = 5)
    Dim from, change As Integer
    Dim incByValue, incDiff As Integer
    Dim shrinking As Boolean
    from = inControl.Height

    If from > newHeight Then
      change = from - newHeight
      shrinking = True
    ElseIf newHeight > from Then
      change = newHeight - from
      shrinking = False
    Else
      change = 0
    End If

    incByValue = change \ interval
    incDiff = change Mod interval

    If incByValue > 0 Then
      For z As Integer = 1 To interval
        System.Threading.Thread.Sleep(8)
        If shrinking = True Then
          inControl.Height -= incByValue
        Else
          inControl.Height += incByValue
        End If
        ' The loop sleeps on the calling thread, so Refresh repaints each step at once instead of
        ' waiting for a paint message.
        inControl.Refresh()
      Next
    End If

    If incDiff > 0 Then
      System.Threading.Thread.Sleep(8)
      If shrinking = True Then
        inControl.Height -= incDiff
      Else
        inControl.Height += incDiff
      End If
      inControl.Refresh()
    End If
  End Sub

#End Region

End Class
End Namespace
