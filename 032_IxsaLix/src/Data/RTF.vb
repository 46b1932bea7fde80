Namespace Data
Public Partial Class RTF
	
#Region "Properties and Members"

#End Region

End Class
End Namespace
