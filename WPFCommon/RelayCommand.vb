Imports System.Windows.Input

''' <summary>
''' Command that runs the given action with the command parameter. It can always execute, so
''' CanExecuteChanged is never raised.
''' </summary>
Public Class RelayCommand
    Implements ICommand

    Private ReadOnly m_Execute As Action(Of Object)

    Public Sub New(ByVal execute As Action(Of Object))
        m_Execute = execute
    End Sub

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        m_Execute(parameter)
    End Sub
End Class
