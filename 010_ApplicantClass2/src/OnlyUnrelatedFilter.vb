' Rejects nodes whose Related value is true, then defers to the optional Filter2, accepting
' everything else when it is unset.
Imports ModelInterfaces

Public Class OnlyUnrelatedFilter
Inherits ModelInterfaces.NodeFilter

    Public Filter2 As ModelInterfaces.NodeFilter
    Public Sub New()
    End Sub

    Public Overrides Function Match(chld As ModelInterfaces.Node) As Boolean
        If chld.GetValue(ModelInterfaces.Node.ValueType.Related) Then Return False
        If Filter2 Is Nothing Then Return True
        Return Filter2.Match(chld)
    End Function
End Class
