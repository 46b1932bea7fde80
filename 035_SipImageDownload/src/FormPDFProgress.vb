Option Explicit On

''' <summary>
''' Progress window of a PDF download (ImageDownload). The download runs on a worker thread, so
''' the members it calls pass their work to the window's thread.
''' </summary>
Public Class FormPDFProgress
    Public Event CancelDownload()

    Public Overloads Sub Show(ByVal cc As String, ByVal docNo As String, ByVal kd As String)
        lblDocument.Text = (cc & " " & docNo & " " & kd).ToUpper
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Hides the window; isCancel also tells the download to stop.
    ''' </summary>
    Public Overloads Sub Hide(ByVal isCancel As Boolean)
        If InvokeRequired Then
            Invoke(New Action(Of Boolean)(AddressOf Hide), isCancel)
            Return
        End If
        MyBase.Hide()
        If isCancel Then RaiseEvent CancelDownload()
    End Sub

    Public ReadOnly Property IsVisble() As Boolean
        Get
            Return Visible
        End Get
    End Property

    Public Sub SetProgress(ByVal inVal As Integer, ByVal inMax As Integer)
        If InvokeRequired Then
            Invoke(New Action(Of Integer, Integer)(AddressOf SetProgress), inVal, inMax)
            Return
        End If
        prgPages.Maximum = inMax
        prgPages.Value = Math.Min(inVal, inMax)
    End Sub

    Public Sub SetError(ByVal msg As String, ByVal ex As Exception)
        If InvokeRequired Then
            Invoke(New Action(Of String, Exception)(AddressOf SetError), msg, ex)
            Return
        End If
        lblError.Text = msg
        If ex IsNot Nothing Then lblError.Text &= " (" & ex.Message & ")"
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Hide(True)
    End Sub

End Class
