''' <summary>
''' Form whose button runs a schema import from the database path stored in the application
''' settings.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim importer As New CSearchImporter(My.Settings.cSearchDbPath)
        importer.Import()
    End Sub
End Class
