' Keyed collections that number RTF content. ElementCollection gives each element a 1-based
' position key, and ColorCollection holds an element's own colours. ColorTable assigns the 1-based
' colour numbers that \cf and \highlight cite, and writes the \colortbl group. Numbers are handed
' out as Count + 1, so the code that writes output loops from 1 to Count and picks the entry whose
' Index matches. A colour's number is stored on the RTF.Color object itself, so ColorTable.Add
' must run before any element reads Color.Index.
Imports System.Drawing
Imports System.Runtime.InteropServices

Namespace Data
Partial Public Class RTF
    
    <ComVisible(False)> Public Class ElementCollection
    Inherits Dictionary(Of Integer, Element)

    Public Sub Add(ByVal inElement As Element)
        ' Keys run 1, 2, 3 in insertion order. If an entry was removed so that Count + 1 is
        ' already a key, MyBase.Add throws ArgumentException.
        inElement.Index = Count + 1
        MyBase.Add(inElement.Index, inElement)
    End Sub
    
#Region "RTF Building"
	
    Public Function GetNewName() As String
        ' Returns the text of the lowest integer that is not a key, counting up from
        ' Integer.MinValue.
        For i As Integer = Integer.MinValue To Integer.MaxValue
		    If Not Me.ContainsKey(i) Then
			    Return i.ToString
			End If
		Next
		Return ""
    End Function
	
#End Region

	End Class
	
	<ComVisible(False)> Public Class ColorCollection
	Inherits Dictionary(Of Color, Color)
	
	Public Sub Add(ByVal inColor As Color)
	    ' Keys are RTF.Color objects, which are compared by reference, so two objects holding the
	    ' same Drawing.Color are both kept.
	    If Not Me.ContainsKey(inColor) Then
	        MyBase.Add(inColor, inColor)
        End If
	End Sub
	

	End Class
	
	<ComVisible(False)> Public Class ColorTable
    Inherits Dictionary(Of Drawing.Color, Data.RTF.Color)
    
    Public Sub Add(ByVal inColor As Color)
        ' A colour already present keeps a single slot: the incoming object receives the stored
        ' object's Index but is not stored itself. Drawing.Color equality also compares the
        ' colour's name, so Color.Red and FromArgb(255, 0, 0) take separate slots.
        If Me.ContainsKey(inColor.sdColor) Then
            inColor.Index = MyBase.Item(inColor.sdColor).Index
        Else
            inColor.Index = Count + 1
            MyBase.Add(inColor.sdColor, inColor)
        End If
    End Sub
    
    Public Function ContainsIndex(ByVal index As Integer) As Boolean
        For Each col As Color In Values
            If col.Index = index Then Return True
        Next
        Return False
    End Function
	
	Public ReadOnly Default Property Color(ByVal index As Integer) As Color
	    Get
	        For Each col As Color In Me.Values
	            If col.Index = index Then Return col
	        Next
	        Return Data.RTF.Color.Black
	    End Get
	End Property

    Public Function GetColorIndex(ByVal inClr As Drawing.Color) As Integer
		For Each col As Color In Me.Values
		    If col.sdColor = inClr Then
		        Return col.Index
		    End If
        Next
		Return -1
	End Function
	
	Public ReadOnly Property RTF() As String  
	    Get
	        Dim rtxt As String = "{\colortbl;"
	        ' Slot 0 is the empty auto entry after "\colortbl;", so numbering starts at 1. For
	        ' example, adding red and then blue gives
	        ' {\colortbl;\red255\green0\blue0;\red0\green0\blue255;}.
	        For i As Integer = 1 To Me.Count
	            For Each col As Color In Values
	                If col.Index = i Then
	                    rtxt &= GetRGB(col.sdColor)
	                    Exit For
	                End If
	            Next
	        Next
	        rtxt &= "}"
	        Return rtxt
	    End Get
	End Property
	
    Private Function GetRGB(ByVal inColor As Drawing.Color) As String
        Return "\red" & inColor.R.ToString & "\green" & inColor.G.ToString & "\blue" & inColor.B.ToString & ";"
    End Function
	
	End Class

End Class
End Namespace
