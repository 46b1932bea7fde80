' Opens the export form on its own single-threaded apartment thread so the caller isn't blocked,
' with a shared flag set while the dialog is open.
Imports System.Threading
Imports IxsaLix.Types
Imports IxsaLix.Diagnostics

Public Class ExcelExportStarter

    Public Shared isRunning As Boolean

    Public Sub Export(ByVal docIds() As Integer, ByVal memIds() As Long, ByVal usr As User)

        Dim thread As New Thread(AddressOf TH_Export)
        thread.SetApartmentState(ApartmentState.STA)
        ' The three arguments travel in one object array, which TH_Export unpacks in the same
        ' order.
        thread.Start(New Object() {docIds, memIds, usr})

    End Sub

    Public Sub TH_Export(ByVal par() As Object)

        Try
            Dim frmExport As New FormExcelExport(CType(par(0), Integer()), CType(par(1), Long()), CType(par(2), IxsaLix.Types.User))
            isRunning = True
            frmExport.ShowDialog()
            isRunning = False
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub


End Class
