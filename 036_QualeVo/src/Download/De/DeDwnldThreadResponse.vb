' Carries the finished DeHttpRequest along with the base response fields.
Namespace Download.De
    Friend Class DeDwnldThreadResponse
        Inherits BaseSepDwnldThreadResponse

        Public oReq As DeHttpRequest

    End Class
End Namespace
