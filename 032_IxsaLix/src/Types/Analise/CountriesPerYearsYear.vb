' Holds one year's per-country counts and the highest count among countries marked for use.
Namespace Types.Analise
Public Class CountriesPerYearsYear
    Public year As Int32
    Public ccLst As New List(Of CountriesPerYearCountry)
    Public maximum As Int32

    Public Class CountriesPerYearCountry
        Public ccId As Int16
        Public cnt As Int32
        Public ccNme As String
        Public use As Boolean = False
    End Class

    ''' <summary>
    ''' Only raises maximum and never resets it. Starting at 0 with used counts 5 and 9 gives 9, and
    ''' unused countries are skipped.
    ''' </summary>
    Public Sub findMax()
        Dim aCountry As CountriesPerYearCountry
        For Each aCountry In ccLst
            If aCountry.use Then
                If maximum < aCountry.cnt Then maximum = aCountry.cnt
            End If
        Next
    End Sub
End Class


End Namespace
