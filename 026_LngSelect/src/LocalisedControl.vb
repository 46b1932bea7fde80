' Shared support for the localised controls: SetStandards gives each a Verdana 8.25 pt font, and
' FindText maps caption text back to its string-table ID, loading the table first if needed.
Imports System.Windows.Forms

Public Class LocalisedControl

    Public Shared Sub SetStandards(ByVal control As System.Windows.Forms.Control)
        control.Font = New Font("Verdana", 8.25F)
    End Sub

    ''' <summary>
    ''' translate description
    ''' </summary>
    ''' <returns>0 in case of failure</returns>
    Public Shared Function FindText(ByVal text As String) As Long

        ' With no table yet, the path comes from lngdbpath.dat in the current directory, or else
        ' from a file the user picks; an existing path is loaded, and otherwise GetLng below falls
        ' back to its lazy load.
        If Not LocalisationDb.IsLoaded Then

            Dim lngDbPathTempFile As String
            Dim lngDbPath = ""

            lngDbPathTempFile = "lngdbpath.dat"

            If IO.File.Exists(lngDbPathTempFile) Then
                lngDbPath = IO.File.ReadAllText(lngDbPathTempFile)
            End If

            If IO.File.Exists(lngDbPath) = False Then

                Dim fc As New OpenFileDialog
                fc.Title = "Select lng.db"
                If fc.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    lngDbPath = fc.FileName
                End If

            End If

            If (Not String.IsNullOrEmpty(lngDbPath)) AndAlso IO.File.Exists(lngDbPath) Then
                LocalisationDb.Load(lngDbPath)
                ' The path is saved only after Load succeeds, since Load rethrows on failure.
                IO.File.WriteAllText(lngDbPathTempFile, lngDbPath)
            End If

        End If
        Return LocalisationDb.GetLng(text)

    End Function

End Class
