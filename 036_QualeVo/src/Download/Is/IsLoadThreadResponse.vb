' Carries the item table from a load thread back to its pool.
Namespace Download.Is

    Friend Class IsLoadThreadResponse
        Inherits BaseSepDwnldThreadResponse

        Public oPats As Hashtable

    End Class

End Namespace
