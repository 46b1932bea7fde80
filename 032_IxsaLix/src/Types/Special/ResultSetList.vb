' Wraps a result set object that is reached only through late-bound calls, and tracks whether its
' loading has finished. Init runs the set's own Init while IsLoading is set and marks IsLoaded
' afterwards. WaitTillDataReady shows a modal waiting dialog; the dialog's timer polls IsLoaded
' every 300 ms and hides the dialog once loading is done.
Imports IxsaLix.Forms
Imports IxsaLix.Handlers
Imports IxsaLix.Diagnostics
Namespace Types.Special
    Public Class ResultSetList
        Public IsLoaded As Boolean = False
        Public IsLoading As Boolean = False
        Private meWaitWindow As DialogBox = Nothing
        Private orgResultSet As Object
        Sub New(ByVal inResultSet As Object)
            orgResultSet = inResultSet
        End Sub
        Default ReadOnly Property Item(ByVal key As Long) As Object
            Get
                ' Late-bound: the wrapped object must expose item and Values members, otherwise
                ' these calls fail at run time.
                Return orgResultSet.item(key)
            End Get
        End Property
        ReadOnly Property List() As Object
            Get
                Return orgResultSet.Values
            End Get
        End Property
        Public Sub Init()
            IsLoaded = False
            Try
                IsLoading = True
                orgResultSet.Init()
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                MsgBox(ex.Message)
            End Try
            ' Set after the Try, so a failed Init still ends with IsLoaded True and any waiting
            ' dialog closes.
            IsLoading = False
            IsLoaded = True
        End Sub
        Public Sub WaitTillDataReady()
            If IsLoaded = False Then
                meWaitWindow = New IPCDataWaitingWindow(Me)
                ' Creates the window handle before the dialog is shown, so the timer's Invoke
                ' calls have a handle to marshal onto.
                meWaitWindow.CreateHandle()
                meWaitWindow.ShowDialog("Please wait till result list is loaded . . .", "SIP", New Control() {meWaitWindow.Buttons.Cancel})
                meWaitWindow = Nothing
            End If
        End Sub
        Private Class IPCDataWaitingWindow
            Inherits DialogBox
            Private meResultList As ResultSetList = Nothing
            Private WithEvents chkTmr As New System.Timers.Timer(300)
            Sub New(ByVal inRstLst As ResultSetList)
                meResultList = inRstLst
                chkTmr.Enabled = True
            End Sub
            Private Sub tmr_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles chkTmr.Elapsed
                If Not meResultList Is Nothing Then
                    If meResultList.IsLoaded Then
                        chkTmr.Enabled = False
                        ' System.Timers.Timer raises Elapsed on a worker thread, so Hide is
                        ' marshalled to the dialog's thread through Invoke.
                        Me.Invoke(New NoParameterHandler(AddressOf Me.Hide))
                    End If
                Else
                    Me.Invoke(New NoParameterHandler(AddressOf Me.Hide))
                End If
            End Sub
            Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
                chkTmr.Enabled = False
                chkTmr = Nothing
            End Sub
        End Class
    End Class
End Namespace
