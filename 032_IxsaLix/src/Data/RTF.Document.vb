' Holds a whole RTF document as an ordered list of elements plus its colour table, and converts in
' both directions. Reading RTF first gathers every element's colours into ColorTable, which stamps
' each colour with its table number. It then writes the table and each element in Index order, so
' element output can cite \cf numbers. Assigning RTF clears both collections and rebuilds them
' from the parser's colour table and text runs, turning each run into a Text element.
Imports System.Drawing

Namespace Data
Partial Public Class RTF

    Public Class Document
        Public Elements As New ElementCollection
        Public ColorTable As New ColorTable
	
	Public Property RTF() As String
	    Get
	        Dim rtfText As New System.Text.StringBuilder("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fcharset0 Verdana;}}")
			' This must come before the AddRTF calls below, because Text.AddRTF reads Color.Index,
			' and only ColorTable.Add sets it.
			For Each el As Element In Elements.Values
			    For Each clr As Color In el.Colors.Values
				    ColorTable.Add(clr)
                Next
	        Next
	        
	        rtfText.Append(Environment.NewLine & Me.ColorTable.RTF)
	        
	        ' Keys run from 1 to Count, so elements are emitted in insertion order.
	        For index As Integer = 1 To Elements.Count
	            For Each e As Element In Elements.Values
	                If e.Index = index Then
	                    e.AddRTF(rtfText)
	                    Exit For
	                End If
	            Next
            Next
	        rtfText.Append("\par }")
	        Return rtfText.ToString
	    End Get
	    Set(Value As String)
	        Elements.Clear
	        ColorTable.Clear
	        AddElements(Value)
	    End Set
	End Property
	
	Private Sub AddElements(inRTF As String) 
		Dim colTable As ColorTable = Parser.GetColorTable(inRTF)
		
	    For Each col As Color In colTable.Values
            Me.ColorTable.Add(col)
	    Next
	
		Dim list As Dictionary(Of Integer, Parser.TextObject) = Parser.Parse(inRTF)
        Dim txtObj As Parser.TextObject
        ' The parser numbers its text objects from 1 to Count, and its trimming removes only the
        ' highest keys, so list.Item(index) finds each key.
        For index As Integer = 1 To list.Count
            txtObj = list.Item(index)
            Dim txt As New Text(txtObj.Text)
            For Each op As KeyValuePair(Of Integer, Parser.OpObject) In txtObj.Options
                Dim opObj As Parser.OpObject = op.Value
                Dim opName As String = opObj.Name.ToLower.Trim
                Dim opValue As Integer = opObj.Value
                Dim clr As Color = Color.Black
                Select Case opName
                    ' A bare \b arrives with Value -1 and sets bold. \b0 has Value 0 and is
                    ' ignored, leaving the default False.
                    Case "b"
                        If opValue = -1 Then txt.Bold = True
                    Case "cf"
                        ' Index 0 and numbers missing from the parsed table fall back to Black.
                        If colTable.ContainsIndex(opValue) And opValue <> 0 Then
                            clr = colTable.Color(opValue)
                        End If
                        txt.Color = clr
                    Case "fs"
                        ' RTF font sizes are in half-points, so \fs24 gives 12.
                        txt.FontSize = CSng(opValue * 1/2)
                    Case "highlight"
                        If colTable.ContainsIndex(opValue) And opValue <> 0 Then
                            clr = colTable.Color(opValue)
                        Else
                            clr = Color.White
                        End If
                        txt.Highlight = clr
                    Case "par"
                        ' Each \par before a run becomes a line break at the start of that run's
                        ' text.
                        txt.Text = Environment.NewLine & txt.Text
                    End Select
            Next
            Elements.Add(txt)
        Next
	End Sub

	Public Sub Save(ByVal inPath As String)
	    ' File.WriteAllText replaces any existing file at inPath.
	    IO.File.WriteAllText(inPath, Me.RTF)
	End Sub

End Class

End Class
End Namespace
