' Raises each of its nine events on request, passing the caller's arguments unchanged, so any code
' holding the same instance can signal the handlers subscribed to it. GuiInterface creates one
' instance lazily and hands it to the form. GuiInterface's own AutoRemoveStat handler keeps the
' set of load states whose list entries are removed instead of updated. Each Raise method runs its
' handlers synchronously on the calling thread.
Namespace GUI
    Friend Class GuiEventManager

        Public Event AutoRemoveStat(ByVal lStat As eLdStat, ByVal bYes As Boolean)
        Public Event RequestBoost(oKeys As List(Of String))
        Public Event RequestEndLoad(oKeys As List(Of String), lStat As eLdStat)
        Public Event RequestAllEndLoad(lStat As eLdStat)
        Public Event RequestContinue(oKeys As List(Of String))
        Public Event RequestAllContinue()
        Public Event RequestReload(oKeys As List(Of String))
        Public Event RequestAllReload(ByVal bSelected As Boolean)
        ''' <summary>
        ''' bCancel is ByRef so a handler can set it, and the raiser reads the final value after all
        ''' handlers have run.
        ''' </summary>
        Public Event RequestExit(ByRef bCancel As Boolean)

#Region "Raise Events"

        ''' <summary>
        ''' In GuiInterface, bYes True adds lStat to the auto-remove flags and False clears it.
        ''' </summary>
        Public Sub RaiseAutoRemoveStat(ByVal lStat As eLdStat, ByVal bYes As Boolean)
            RaiseEvent AutoRemoveStat(lStat, bYes)
        End Sub

        Public Sub RaiseRequestBoost(oKeys As List(Of String))
            RaiseEvent RequestBoost(oKeys)
        End Sub

        Public Sub RaiseRequestEndLoad(oKeys As List(Of String), lStat As eLdStat)
            RaiseEvent RequestEndLoad(oKeys, lStat)
        End Sub

        Public Sub RaiseRequestAllEndLoad(lStat As eLdStat)
            RaiseEvent RequestAllEndLoad(lStat)
        End Sub

        Public Sub RaiseRequestAllContinue()
            RaiseEvent RequestAllContinue()
        End Sub

        Public Sub RaiseRequestContinue(oKeys As List(Of String))
            RaiseEvent RequestContinue(oKeys)
        End Sub

        Public Sub RaiseRequestAllReload(ByVal bSelected As Boolean)
            RaiseEvent RequestAllReload(bSelected)
        End Sub

        Public Sub RaiseRequestReload(oKeys As List(Of String))
            RaiseEvent RequestReload(oKeys)
        End Sub

        ''' <summary>
        ''' Because bCancel is forwarded ByRef, a handler's change to it reaches this method's
        ''' caller.
        ''' </summary>
        Public Sub RaiseRequestExit(ByRef bCancel As Boolean)
            RaiseEvent RequestExit(bCancel)
        End Sub


#End Region 'Raise Events


    End Class
End Namespace
