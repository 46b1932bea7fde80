Imports SIPServerTreeWPF

''' <summary>
''' 041's view models that need no WPF window (WPF does not run under Mono): naming a new folder.
''' The others read the shared GlobModule, whose segment tree holds WPF types, so they load only
''' where WPF runs.
''' </summary>
Public Class ViewModelTests

    <Fact>
    Public Sub AddSegment_NameTakenOnOk_BlankNameOrCancelIsNoAdd()
        Dim closed As Integer = 0
        Dim vm As New FormAddSegmentModelView(True, Nothing) With {.CloseAction = Sub() closed += 1}
        ' A folder under a member-based folder starts member based.
        Assert.True(vm.IsMemberbased)
        vm.Name = "  Wind  "
        vm.OkCommand.Execute(Nothing)
        Assert.True(vm.IsOK)
        Assert.Equal("Wind", vm.Name)

        Dim blank As New FormAddSegmentModelView(False, Nothing) With {.CloseAction = Sub() closed += 1, .Name = "   "}
        blank.OkCommand.Execute(Nothing)
        Assert.False(blank.IsOK)
        vm.CancelCommand.Execute(Nothing)
        Assert.False(vm.IsOK)
        Assert.Equal(3, closed)
    End Sub

End Class
