''' <summary>
''' Shows a save dialog for .xlsx files and returns the chosen path, or an empty string on cancel.
''' </summary>
Public Class ExcelExportCommon

    Public Shared Function GetFilePath() As String

        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "Excel File|*.xlsx"
        saveFileDialog1.Title = "Save as Excel File"
        saveFileDialog1.ShowDialog()
        
        Return saveFileDialog1.FileName

    End Function

End Class
