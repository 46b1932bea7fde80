Imports IxsaLix.Controls

<Collection("Screens")>
Public Class FlatTextBoxLinkTests

    ''' <summary>
    ''' The patent view adds its links and computes their places again on each update, as the text
    ''' change computes them once more.
    ''' </summary>
    <Fact>
    Public Sub LinkStaysOnItsTextWhenThePlacesAreComputedAgain()
        ControlTests.RunOnUiThread(
            Sub()
                Using box As New SipFlatTextBox
                    box.Text = "Family: EP1000001 A1"
                    Dim lnk As New SipFlatTextBox.Link(501, "EP1000001")
                    box.Links.Add(lnk)
                    box.SetLinkPositions()
                    box.SetLinkPositions()
                    Assert.Equal(8, lnk.Start)
                    Assert.Equal(17, lnk.End)
                End Using
            End Sub)
    End Sub

End Class
