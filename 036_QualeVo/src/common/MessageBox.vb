Imports System.Windows.Forms


Namespace Common
Module MessageBox

  Private m_bDebug As Boolean

  Private Function setDebug() As Boolean
    m_bDebug = True
    setDebug = True
  End Function

  ''' <summary>
  ''' Returns False unless setDebug has run.
  ''' </summary>
  Public Function isDebug() As Boolean
    If m_bDebug = True Then isDebug = True
  End Function


  Public Function DEBUG_MBox(ByRef prompt As String, Optional ByRef title As String = "", _
                             Optional ByRef toAllPrompt As String = "", Optional ByRef autoapplytime As Integer = 0, Optional ByRef autoapplyvalue As Integer = 0) As SipmboxStyle
    ' Outside debug mode nothing is shown and 0 is returned.
    If (isDebug() = True) Then
      DEBUG_MBox = MBox("[DEBUG] - " & prompt, SipmboxStyle.vbOKCancel Or SipmboxStyle.vbCritical, "[DEBUG] - " & title, toAllPrompt, autoapplytime, autoapplyvalue)
    End If
  End Function

  Public Function MBox(ByRef prompt As String, Optional ByRef buttons As SipmboxStyle = SipmboxStyle.vbOKOnly, Optional ByRef title As String = "", _
  Optional ByRef toAllPrompt As String = "", Optional ByRef autoapplytime As Integer = 0, Optional ByRef autoapplyvalue As Integer = 0) As SipmboxStyle
    ' The COM box is created at most once; b_First records that the attempt has been made.
    Static b_First As Boolean = True

    Dim curCursor As Windows.Forms.Cursor
    Static oSipmbox As Object
    Try
      If ((oSipmbox Is Nothing) And b_First) Then
        Try
          oSipmbox = CreateObject("SIPmsgbox.MBox")
        Catch ex As Exception
          b_First = False
        End Try

        b_First = False
      End If

      ' Shows the default cursor over the dialog and restores the caller's cursor afterwards.
      curCursor = Cursor.Current
      Cursor.Current = Cursors.Default

      If (oSipmbox IsNot Nothing) Then
        MBox = oSipmbox.Paint(prompt, buttons, title, toAllPrompt, , autoapplytime, autoapplyvalue)
      Else
        If (title.Length = 0) Then
          ' title is ByRef, so the caller's variable also receives this default.
          title = "Contoso Software"
        End If
        MBox = getSipButtons(Windows.Forms.MessageBox.Show(prompt, title, getNetButtons(buttons), getNetIcons(buttons)))
      End If

      Cursor.Current = curCursor
    Catch ex As Exception
      ' Any failure falls back to the VB MsgBox with the same prompt, style and title.
      MBox = CType(MsgBox(prompt, buttons, title), SipmboxStyle)
    End Try
  End Function

  ''' <summary>
  ''' Icon, default button and modality values are 16 or more and share no bits with the button
  ''' values 0 to 6, so they do not affect which buttons are chosen.
  ''' </summary>
  Private Function getNetButtons(ByVal lSipButtons As SipmboxStyle) As MessageBoxButtons
    If (isSet(lSipButtons, SipmboxStyle.vbYesNoCancel)) Then Return MessageBoxButtons.YesNoCancel
    If (isSet(lSipButtons, SipmboxStyle.vbAbortRetryIgnore)) Then Return MessageBoxButtons.AbortRetryIgnore
    If (isSet(lSipButtons, SipmboxStyle.vbRetryCancel)) Then Return MessageBoxButtons.RetryCancel
    If (isSet(lSipButtons, SipmboxStyle.vbYesNo)) Then Return MessageBoxButtons.YesNo
    If (isSet(lSipButtons, SipmboxStyle.vbOKCancel)) Then Return MessageBoxButtons.OKCancel
    ' vbOKOnly is 0, so isSet always matches here.
    If (isSet(lSipButtons, SipmboxStyle.vbOKOnly)) Then Return MessageBoxButtons.OK

    Return MessageBoxButtons.OK
  End Function

  ''' <summary>
  ''' As in the VB MsgBox, style flags and results share numbers, so vbOK and vbOKCancel are both 1.
  ''' vbOKOnly, vbDefaultButton1 and vbApplicationModal are all 0. The D results add vbDontShowDia
  ''' (128) to the plain result.
  ''' </summary>
  Public Enum SipmboxStyle
    vbOKOnly = 0 ' OK button only.
    vbOKCancel = 1                  ' OK and Cancel buttons.
    vbAbortRetryIgnore = 2          ' Abort, Retry, and Ignore buttons.
    vbYesNoCancel = 3         ' Yes, No, and Cancel buttons.
    vbYesNo = 4       ' Yes and No buttons.
    vbRetryCancel = 5 ' Retry and Cancel buttons.
    vbOverExtNext = 6
    vbCritical = 16 ' Critical message.
    vbQuestion = 32 ' Warning query.
    vbExclamation = 48            ' Warning message.
    vbInformation = 64            ' Information message.
    vbDontShowDia = 128
    vbDefaultButton1 = 0 ' First button is default.
    vbDefaultButton2 = 256        ' Second button is default.
    vbDefaultButton3 = 512        ' Third button is default.
    vbDefaultButton4 = 768        ' Fourth button is default.
    vbApplicationModal = 0        ' Application modal; the user must respond to the message box before continuing work in the current application.
    vbSystemModal = 4096          ' System modal; all applications are suspended until the user responds to the message box.
    vbmboxHelpButton = 16384      ' Adds Help button to the message box.
    vbmboxSetForeground = 65536
    vbmboxRight = 524288          ' Text is right-aligned
    vbmboxRtlReading = 1048576    ' Specifies text should appear as right-to-left reading on Microsoft Windows Hebrew and Microsoft Windows Arabic.
    vbOK = 1 ' OK button was clicked.
    vbCancel = 2                  ' Cancel button was clicked.
    vbAbort = 3                   ' Abort button was clicked.
    vbRetry = 4                   ' Retry button was clicked.
    vbIgnore = 5                  ' Ignore button was clicked.
    vbYes = 6 ' Yes button was clicked.
    vbNo = 7                      ' No button was clicked.
    vbNoAll = 8
    vbYesAll = 9
    vbOverwrite = 10
    vbExtend = 11
    vbNext = 12
    vbDOK = 1 + 128
    vbDCancel = 2 + 128
    vbDAbort = 3 + 128
    vbDRetry = 4 + 128
    vbDIgnore = 5 + 128
    vbDYes = 6 + 128
    vbDNo = 7 + 128
    vbDNoAll = 8 + 128
    vbDYesAll = 9 + 128
    vbDOverwrite = 10 + 128
    vbDExtend = 11 + 128
    vbDNext = 12 + 128
  End Enum

  Private Function getNetIcons(ByVal lSipButtons As SipmboxStyle) As MessageBoxIcon
    ' vbExclamation (48) holds the bits of both vbCritical (16) and vbQuestion (32), so it is
    ' tested first; for 48, testing vbCritical first would pick the Hand icon.
    If (isSet(lSipButtons, SipmboxStyle.vbExclamation)) Then Return MessageBoxIcon.Exclamation
    If (isSet(lSipButtons, SipmboxStyle.vbCritical)) Then Return MessageBoxIcon.Hand
    If (isSet(lSipButtons, SipmboxStyle.vbInformation)) Then Return MessageBoxIcon.Information
    If (isSet(lSipButtons, SipmboxStyle.vbQuestion)) Then Return MessageBoxIcon.Question
    Return MessageBoxIcon.None
  End Function

  Private Function getSipButtons(lNetButtons As DialogResult) As SipmboxStyle
    Select Case lNetButtons
      Case DialogResult.Abort
        Return SipmboxStyle.vbYesNoCancel
      Case DialogResult.Cancel
        Return SipmboxStyle.vbAbortRetryIgnore
      Case DialogResult.Ignore
        Return SipmboxStyle.vbRetryCancel
      Case DialogResult.No
        Return SipmboxStyle.vbNo
      Case DialogResult.OK
        Return SipmboxStyle.vbOKCancel
      Case DialogResult.Retry
        Return SipmboxStyle.vbYesNo
      Case DialogResult.Yes
        Return SipmboxStyle.vbOverExtNext
      Case Else
        Return SipmboxStyle.vbOKCancel
    End Select
  End Function

  ''' <summary>
  ''' True only when every bit of lOpt is set in lSipButtons. For example, (48, 16) is True and (16,
  ''' 48) is False, and a zero lOpt is always True.
  ''' </summary>
  Private Function isSet(ByVal lSipButtons As SipmboxStyle, ByVal lOpt As SipmboxStyle) As Boolean
    If ((lSipButtons And lOpt) = lOpt) Then Return True

    Return False
  End Function
End Module
End Namespace
