''' <summary>
''' Base for per-field condition writers. SetOperator sets op from the first true OptAnd, OptOr or
''' OptNot flag; otherwise it keeps the current value, which starts as "and".
''' </summary>
Public MustInherit Class ConditionMaker
	Public srchId As Long
	Public dbPath As String
	Public op As String = "and"
	
	Public MustOverride Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
	
    Public Overridable Function SetOperator(ByRef inRs As IxsaLix.Data.Database.RecordSet) As String
		If inRs.ValNum("OptAnd") Then
			op = "and"
		ElseIf inRs.ValNum("OptOr") Then 
			op = "or"
		ElseIf inRs.ValNum("OptNot") Then 
			op = "not"
		End If
		Return op
	End Function
End Class
