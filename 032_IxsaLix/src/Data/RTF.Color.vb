' Pairs a System.Drawing colour with the two numbers the RTF writer needs. Index is the colour's
' slot in the document colour table; it stays 0 until ColorTable.Add sets it, and RTF reads 0 as
' the auto colour. Tag lets Text tell its foreground (1) from its highlight (2). Each shared
' named-colour property builds a new object on every read, so two reads are never the same
' instance, and each starts with Index and Tag at 0.
Imports System.Drawing

Namespace Data
Partial Public Class RTF

    Public Class Color
    
    Public sdColor As Drawing.Color = Drawing.Color.Black
    Public Index As Integer = 0
    ''' <summary>
    ''' 0 means the colour has no role. The Color and Highlight setters in Text set it to 1 or 2.
    ''' </summary>
    Public Tag As Integer = 0
    
    Public Sub New(ByVal inColor As Drawing.Color)
        sdColor = inColor
    End Sub

    Public Sub New(ByVal inColor As Drawing.Color, ByVal inIndex As Integer)
        sdColor = inColor
        Index = inIndex
    End Sub
        
    Public Shared ReadOnly Property Black() As Color
        Get
            Return New Color(Drawing.Color.Black)
        End Get
    End Property
        
    Public Shared ReadOnly Property White() As Color
        Get
            Return New Color(Drawing.Color.White)
        End Get
    End Property
		
    Public Shared ReadOnly Property Red() As Color
        Get
            Return New Color(Drawing.Color.Red)
        End Get
    End Property
        
    Public Shared ReadOnly Property Blue() As Color
        Get
            Return New Color(Drawing.Color.Blue)
        End Get
    End Property
		
    Public Shared ReadOnly Property Green() As Color
        Get
            Return New Color(Drawing.Color.Green)
        End Get
    End Property
        
    Public Shared ReadOnly Property Brown() As Color
        Get
            Return New Color(Drawing.Color.Brown)
        End Get
    End Property
		
    Public Shared ReadOnly Property Gold() As Color
        Get
            Return New Color(Drawing.Color.Gold)
        End Get
    End Property
        
    Public Shared ReadOnly Property Yellow() As Color
        Get
            Return New Color(Drawing.Color.Yellow)
        End Get
    End Property
	
    Public Shared ReadOnly Property Transparent() As Color
        Get
            Return New Color(Drawing.Color.Transparent)
        End Get
    End Property
    
    End Class
    
End Class
End Namespace
