' Base class for everything a document or table cell can hold. It carries shared formatting
' fields, a Colors set that Document and Table gather into the colour table, an Index set by
' ElementCollection.Add, and an AddRTF that writes the element's markup.
Namespace Data
Partial Public Class RTF
	
    Public MustInherit Class Element
    
#Region "Properties & Members"
	
    Public Name As String = ""
    Public Colors As New ColorCollection
    Public Index As Integer = 0
    Public Bold As Boolean = False
    Public Italic As Boolean = False
    Public Unterlined As Boolean = False
    Public LineSpace As Integer = -1
	
    ''' <summary>
    ''' Stored in half-points for \fs, so 18 is 9 pt.
    ''' </summary>
    Protected meFontSize As Integer = 18
    Public Overloads Property FontSize() As Single
        Get
            Return meFontSize * 1/2
        End Get
        Set(ByVal Value As Single)
            meFontSize = CInt(Value * 2)
        End Set
    End Property
		
#End Region
	
		Public MustOverride ReadOnly Property RTF As String
		
		Public MustOverride Sub AddRTF(rtfText As System.Text.StringBuilder)

    End Class

End Class
End Namespace
