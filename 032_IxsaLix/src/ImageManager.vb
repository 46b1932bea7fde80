''' <summary>
''' Lazily loads eight checkbox and radio-button bitmaps from the project resources and caches them
''' in a shared dictionary keyed by the private enum, so every ImageManager instance hands out the
''' same Bitmap objects. Each read-only property calls GetImage, which under a shared lock adds the
''' resource bitmap on its first request and returns the cached one afterwards.
''' GetImageFromResources maps each key to its resource and falls back to a blank 16x16 bitmap for
''' any other value. Because callers receive the cached objects themselves, disposing or drawing on
''' one affects every later request.
''' </summary>
Public Class ImageManager
  ' *** Member variables for details ***
  Private Shared sh_LockObject As New Object
  Private Shared sh_resImgLst As New Dictionary(Of Int64, Bitmap)

  Private Enum ImageKey
    CheckBoxUncheckedNorm = 1
    CheckBoxUncheckedAct
    CheckBoxCheckedNorm
    CheckBoxCheckedAct
    RadioBoxUncheckedNorm
    RadioBoxUncheckedAct
    RadioBoxCheckedNorm
    RadioBoxCheckedAct
  End Enum

  Private Shared Function GetImage(ByVal k As ImageKey) As Bitmap
    SyncLock sh_LockObject
      If (Not sh_resImgLst.ContainsKey(k)) Then
        sh_resImgLst.Add(k, GetImageFromResources(k))
      End If
      Return sh_resImgLst(k)
    End SyncLock
  End Function

  Private Shared Function GetImageFromResources(ByVal k As ImageKey) As Bitmap
    If (k = ImageKey.CheckBoxUncheckedNorm) Then
      Return My.Resources.CheckBoxUncheckedNorm
    ElseIf (k = ImageKey.CheckBoxUncheckedAct) Then
      Return My.Resources.CheckBoxUncheckedAct
    ElseIf (k = ImageKey.CheckBoxCheckedNorm) Then
      Return My.Resources.CheckBoxCheckedNorm
    ElseIf (k = ImageKey.CheckBoxCheckedAct) Then
      Return My.Resources.CheckBoxCheckedAct
    ElseIf (k = ImageKey.RadioBoxUncheckedNorm) Then
      Return My.Resources.RadioBoxUncheckedNorm
    ElseIf (k = ImageKey.RadioBoxUncheckedAct) Then
      Return My.Resources.RadioBoxUncheckedAct
    ElseIf (k = ImageKey.RadioBoxCheckedNorm) Then
      Return My.Resources.RadioBoxCheckedNorm
    ElseIf (k = ImageKey.RadioBoxCheckedAct) Then
      Return My.Resources.RadioBoxCheckedAct
    Else
      Return (New Bitmap(16, 16))
    End If
  End Function

  Public ReadOnly Property CheckBoxUncheckedNorm() As Bitmap
    Get
      Return ImageManager.GetImage(ImageKey.CheckBoxUncheckedNorm)
    End Get
  End Property

  Public ReadOnly Property CheckBoxUncheckedAct() As Bitmap
    Get
      Return ImageManager.GetImage(ImageKey.CheckBoxUncheckedAct)
    End Get
  End Property

  Public ReadOnly Property CheckBoxCheckedNorm() As Bitmap
    Get
      Return ImageManager.GetImage(ImageKey.CheckBoxCheckedNorm)
    End Get
  End Property

  Public ReadOnly Property CheckBoxCheckedAct() As Bitmap
    Get
      Return ImageManager.GetImage(ImageKey.CheckBoxCheckedAct)
    End Get
  End Property

  Public ReadOnly Property RadioBoxUncheckedNorm() As Bitmap
    Get
      Return ImageManager.GetImage(ImageKey.RadioBoxUncheckedNorm)
    End Get
  End Property

  Public ReadOnly Property RadioBoxUncheckedAct() As Bitmap
    Get
      Return ImageManager.GetImage(ImageKey.RadioBoxUncheckedAct)
    End Get
  End Property

  Public ReadOnly Property RadioBoxCheckedNorm() As Bitmap
    Get
      Return ImageManager.GetImage(ImageKey.RadioBoxCheckedNorm)
    End Get
  End Property

  Public ReadOnly Property RadioBoxCheckedAct() As Bitmap
    Get
      Return ImageManager.GetImage(ImageKey.RadioBoxCheckedAct)
    End Get
  End Property
End Class
