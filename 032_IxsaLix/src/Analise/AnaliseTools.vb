' Writes the chosen analysis date kind into an XML manager as a DateType table with five boolean
' flags and one row. SetXMLDate declares the table and its fields, adds a row, then sets the flag
' for the given AnalyseDate to True and the other four to False.
Imports IxsaLix.Data

Namespace Analyse

    Public Class AnalyseTools

        Public Shared Sub SetXMLDate(ByRef x As Data.XML.Manager, ByVal dteType As IxsaLix.Types.Analyse.AnalyseDate)
            x.AddTable("DateType")
            x.AddField("isFiled")
            x.AddField("isPubdat")
            x.AddField("isGranted")
            x.AddField("isPrio")
            x.AddField("isFirstPubdat")

            ' The row is added before any ValBool write, and each flag name written below matches
            ' a field declared above.
            x.AddNew()
            ' Enum aliases share values with these members, so ApplicationDate takes the Filed
            ' branch and GrantDate takes the Granted branch. NOTSET and DeadDate (6) match no
            ' branch, so none of the new row's flags is assigned.
            If dteType = Types.Analyse.AnalyseDate.Filed Then
                x.ValBool("isFiled") = True
                x.ValBool("isPubdat") = False
                x.ValBool("isGranted") = False
                x.ValBool("isPrio") = False
                x.ValBool("isFirstPubdat") = False
            ElseIf dteType = Types.Analyse.AnalyseDate.Granted Then
                x.ValBool("isFiled") = False
                x.ValBool("isPubdat") = False
                x.ValBool("isGranted") = True
                x.ValBool("isPrio") = False
                x.ValBool("isFirstPubdat") = False
            ElseIf dteType = Types.Analyse.AnalyseDate.Priority Then
                x.ValBool("isFiled") = False
                x.ValBool("isPubdat") = False
                x.ValBool("isGranted") = False
                x.ValBool("isPrio") = True
                x.ValBool("isFirstPubdat") = False
            ElseIf dteType = Types.Analyse.AnalyseDate.Published Then
                x.ValBool("isFiled") = False
                x.ValBool("isPubdat") = True
                x.ValBool("isGranted") = False
                x.ValBool("isPrio") = False
                x.ValBool("isFirstPubdat") = False
            ElseIf dteType = Types.Analyse.AnalyseDate.FirstPublished Then
                x.ValBool("isFiled") = False
                x.ValBool("isPubdat") = False
                x.ValBool("isGranted") = False
                x.ValBool("isPrio") = False
                x.ValBool("isFirstPubdat") = True
            End If
        End Sub

    End Class
End Namespace
