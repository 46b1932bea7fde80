' Progress dialog with a message label, a progress bar and a cancel button, whose public methods
' can be called from other threads. Each public method passes its work to the form's UI thread
' through Invoke, using a handler delegate for the matching INVOKE_ method. ShowWindow and SetText
' first make sure a window handle exists, because Invoke needs one. Cancelling only sets a flag
' that the caller polls.
Imports IxsaLix.Diagnostics
Imports IxsaLix.Handlers

Public Class FormLoading

    Private mCancelled As Boolean = False

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return mCancelled
        End Get
    End Property

    Public Sub ShowWindow()
        DoCreateHandle()
        Invoke(New NoParameterHandler(AddressOf INVOKE_ShowWindow))
    End Sub
    Public Sub INVOKE_ShowWindow()
        Me.BringToFront()
        ' ShowDialog blocks until the form closes, and Invoke waits for it, so ShowWindow does not
        ' return while the dialog is open.
        ShowDialog()
    End Sub

    Public Sub CloseWindow()
        Invoke(New NoParameterHandler(AddressOf INVOKE_CloseWindow))
    End Sub
    Public Sub INVOKE_CloseWindow()
        Me.Close()
    End Sub

    Public Sub SetText(ByVal inText As String)
        DoCreateHandle()
        Invoke(New OneParameterHandler(AddressOf INVOKE_SetText), inText)
    End Sub
    Public Sub INVOKE_SetText(ByVal inText As String)
        Me.lblMsg.Text = inText
    End Sub

    Public Sub SetProgress(ByVal inPercent As Integer)
        ' This does not call DoCreateHandle, so the handle must already exist, for example after
        ' ShowWindow or SetText.
        Invoke(New OneParameterHandler(AddressOf INVOKE_SetProgress), inPercent)
    End Sub
    Public Sub INVOKE_SetProgress(ByVal inPercent As Integer)
        Me.progBar.GrayPercent = inPercent
    End Sub

    Private Sub DoCreateHandle()
        Try
            If Not IsHandleCreated Then CreateHandle()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub


    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only records the request, which the polling caller reads through Cancelled; disabling
        ' the button stops a second click.
        mCancelled = True
        btnCancel.Enabled = False
    End Sub
End Class
