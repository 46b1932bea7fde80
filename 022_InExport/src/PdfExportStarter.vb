' Runs PdfExport.Start on a new STA thread, which the folder dialog needs, so the caller returns
' at once. The arguments travel as an object array and are unpacked in TH_Export. The shared
' isRunning flag is cleared in Finally, even when an error occurs.
Imports SipServerComm

Public Class PdfExportStarter
    Public Shared isRunning As Boolean

    Public Sub Export(ByVal pat As SipPatentMember(), ByVal usrId As Long)
        Dim tmp_th As New Threading.Thread(AddressOf TH_Export)
        tmp_th.SetApartmentState(Threading.ApartmentState.STA)
        tmp_th.Start(New Object() {pat, usrId})
    End Sub

    Public Sub TH_Export(ByVal par() As Object)
        Try
            Dim tmp_pExp As New PdfExport
            isRunning = True
            tmp_pExp.Start(CType(par(0), SipPatentMember()), CLng(par(1)))
            isRunning = False
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        Finally
            isRunning = False
        End Try
    End Sub


End Class
