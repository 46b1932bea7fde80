Imports IxsaLix.Forms
Imports IxsaLix.CtrlConst
Imports IxsaLix.Threading
Imports System.Windows.Forms
Imports IxsaLix.Handlers
Public Class ServerErrorDialog
    Inherits DialogBox

#Region "Memeber Variables"
    Dim meCancelButton As DialogBox.Button = Nothing
    Dim meRetryButton As DialogBox.Button = Nothing
    Dim meThread As System.Threading.Thread = Nothing
    Dim meCancelDlgResult As Boolean = False
    Dim meIsCancelled As Boolean = False
#End Region

#Region "Public Methods and Properties"
    ''' <summary>
    ''' The buttons are created once and reused, so ClickedButton can be compared to them by
    ''' reference.
    ''' </summary>
    Public Sub New(ByVal parForm As IWin32Window)
        OwnerForm = parForm
        meCancelButton = New DialogBox.Button("Cancel")
        meRetryButton = New DialogBox.Button("Retry")
    End Sub


    ''' <summary>
    ''' The message is shown modally with Retry and Cancel. The result is True only when Retry was
    ''' clicked, so closing the dialog any other way means no retry.
    ''' </summary>
    Public Function ShowErrorDialog(ByVal inMsg As String) As Boolean
        MyBase.ShowDialog(inMsg, "SIP Server Message", _
               New Control() {meRetryButton, meCancelButton})
        If ClickedButton Is meRetryButton Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Runs ShowCancelDialog on its own thread with delayMS as its argument, then waits up to
    ''' 600000 ms (ten minutes). The result is whatever that thread left in meCancelDlgResult.
    ''' </summary>
    Public Function ShowCancelDialogAsync(ByVal delayMS As Long) As Boolean
        IxsaLix.Threading.Thread.SetThread(meThread, AddressOf Me.ShowCancelDialog)
        meThread.Start(delayMS)
        meCancelDlgResult = False
        If (Not meThread.Join(600000)) Then
            meCancelDlgResult = False
        End If
        Return meCancelDlgResult
    End Function

    ''' <summary>
    ''' Polls every 10 ms during the delay, so a HideCancleDialog call before the delay ends returns
    ''' True without the dialog ever appearing. For example, delayMS 500 gives 51 polls, about 510
    ''' ms. After the dialog is shown, True means it closed some other way than the Cancel button.
    ''' </summary>
    Public Function ShowCancelDialog(ByVal delayMS As Long) As Boolean

        ' First: wait for the given delay
        For i As Integer = 0 To delayMS Step 10
            System.Threading.Thread.Sleep(10)
            If meIsCancelled Then
                HideCancleDialog()
                meCancelDlgResult = True
                Return True
            End If
        Next

        ' now show Dialog.
        Me.ShowDialog("Server request in process" & " . . .", "Server request", _
               New Control() {meCancelButton})
        If ClickedButton Is meCancelButton Then
            meCancelDlgResult = False
        Else
            meCancelDlgResult = True
        End If
        Return meCancelDlgResult
    End Function

    ''' <summary>
    ''' Can be called from any thread. The flag covers both the delay and the time before the handle
    ''' exists, and Invoke runs KillMe on the dialog's own thread.
    ''' </summary>
    Public Sub HideCancleDialog()
        meIsCancelled = True
        If Me.IsHandleCreated Then
            Me.Invoke(New NoParameterHandler(AddressOf KillMe))
        End If
    End Sub

    ''' <summary>
    ''' Covers a hide request that arrived before the window handle existed: BeginInvoke queues
    ''' KillMe until the dialog's message loop runs.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)
        If meIsCancelled Then
            Me.BeginInvoke(New NoParameterHandler(AddressOf KillMe))
        End If
    End Sub

    ''' <summary>
    ''' Errors from the cast or the hide are ignored.
    ''' </summary>
    Private Sub KillMe()
        Try
            CType(Me, SipSimpleForm).Hide(True)
        Catch ex As Exception
        End Try
    End Sub

    Public ReadOnly Property CancelDialogResult() As Boolean
        Get
            Return meCancelDlgResult
        End Get
    End Property

#End Region


End Class
