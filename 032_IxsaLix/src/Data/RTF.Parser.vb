' Turns RTF text into a flat, numbered list of text runs, and separately reads the \colortbl group
' into a ColorTable. Each run carries a snapshot of the control words in force when it started.
' Parse first cuts out the font table, the colour table and the first table-row group. It then
' scans character by character in one of two states, inside a control word or inside text, and a
' backslash, a brace or the end of input closes the current run. Braces end runs but do not
' restore earlier settings, so a control word stays in force until the same name appears again.
' FindBlock locates a brace-delimited group by the control word inside it, and both the
' colour-table reader and the block remover use it.
Imports System.Text, System.Windows.Forms, System.Drawing

Namespace Data
Partial Public Class RTF

    Public Class Parser
    
    Public Shared Function Parse(inText As String) As Dictionary(Of Integer, TextObject)
        ' The blocks are removed from a local copy, so the StartPos and EndPos recorded below are
        ' offsets into this shortened text, not into the caller's string.
        RemoveBlocks(inText)
        
        Dim [cChar] As Char
        Dim opList As Dictionary(Of Integer, OpObject)
        Dim objList As New Dictionary(Of Integer, TextObject)
        Dim bResult As Boolean
        Dim letterChars() As Char = inText.ToCharArray
        Dim bIsOp As Boolean = False
        Dim hasText As Boolean = False
        Dim word As String = ""
        Dim remainingText As String = ""
        Dim slashPos As Integer = 0
        ' -99 marks that no text run is open.
        Dim txtStartPos As Integer = -99
        opList = New Dictionary(Of Integer, OpObject)
        
        bResult = False
        Try
            For i As Integer = 0 To letterChars.Length - 1
                [cChar] = letterChars(i)
                If [cChar].ToString = "\" Then
                    'Start of Op code/Font/Size etc..
                    bResult = True
                    If i + 1 <= letterChars.Length - 1 Then
                        ' A \' hex escape is treated as ordinary text, so it stays inside the run,
                        ' for example caf\'e9, in the form Text.ConvertToNonRTF decodes.
                        If letterChars(i + 1).ToString = "'" Then bResult = False
                    End If
                    If bResult = True Then
                        ' Worked example: in "\b Hello\b0 world", the run "Hello" closes at the
                        ' second backslash with b = -1 in force. Then \b0 replaces b with 0, and
                        ' the last run "world" is flushed after the loop.
                        If hasText Then
                            remainingText = New String(letterChars, txtStartPos, i - txtStartPos)
                            AddTextObjToList(objList, remainingText, opList, txtStartPos, i)
                            txtStartPos = -99
                        End If
                        If bIsOp Then
                            word = New String(letterChars, slashPos, i - slashPos)
                            AddToOpList(opList, word)
                        End If
                        hasText = False
                        bIsOp = True
                        slashPos = i
                    Else
                        ' The backslash of \' ends any open control word and opens or continues a
                        ' text run.
                        If bIsOp Then
                            word = New String(letterChars, slashPos, i - slashPos)
                            AddToOpList(opList, word)
                        End If
                        bIsOp = False
                        hasText = True
                        If txtStartPos = -99 Then
                            txtStartPos = i
                        End If
                    End If
                ElseIf [cChar].ToString = " " Or Convert.ToInt32([cChar]) = 13  Or Convert.ToInt32([cChar]) = 10 Then
                    'A Space has been found, be it a space, or the end of an op code
                    If bIsOp Then
                        ' A space, CR or LF right after a control word is its delimiter and is not
                        ' added to any text. Anywhere else, it starts or continues text.
                        word = New String(letterChars, slashPos, i - slashPos)
                        AddToOpList(opList, word)
                    Else
                        hasText = True
                        If txtStartPos = -99 Then
                            txtStartPos = i
                        End If
                    End If
                    bIsOp = False
                ElseIf [cChar].ToString = "{" Then
                    ' An opening brace closes the current run and any pending control word. Group
                    ' nesting itself is not tracked.
                    If hasText Then
                        remainingText = New String(letterChars, txtStartPos, i - txtStartPos)
                        AddTextObjToList(objList, remainingText, opList, txtStartPos, i)
                        txtStartPos = -99
                    End If
                    If bIsOp Then
                        word = New String(letterChars, slashPos, i - slashPos)
                        AddToOpList(opList, word)
                    End If
                    hasText= False
                    txtStartPos = -99
                    bIsOp = False
                ElseIf [cChar].ToString = "}" Then
                    If hasText Then
                        remainingText = New String(letterChars, txtStartPos, i - txtStartPos)
                        AddTextObjToList(objList, remainingText, opList, txtStartPos, i)
                        txtStartPos = -99
                    End If
                    If bIsOp Then
                        word = New String(letterChars, slashPos, i - slashPos)
                        AddToOpList(opList, word)
                    End If
                    hasText = False
                    txtStartPos = -99
                    bIsOp = False
                Else
                    If Not bIsOp Then
                        hasText = True
                        If txtStartPos = -99 Then
                            txtStartPos = i
                        End If
                    End If
                End If
            Next
            ' Text that runs to the end of input is flushed here, because no closing character
            ' followed it.
            If hasText Then
                remainingText = New String(letterChars, txtStartPos, letterChars.Length - txtStartPos)
                AddTextObjToList(objList, remainingText , opList, txtStartPos, letterChars.Length)
            End If
            
        Catch ex As Exception
            ' On failure, the runs gathered so far are still trimmed and returned.
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
        
        TrimEnd(objList)
        
        Return objList
    End Function
    
    Private Shared Sub TrimEnd(ByRef objList As Dictionary(Of Integer, TextObject))
        ' Walks down from the highest key and deletes whitespace-only runs until it reaches the
        ' first run with visible text. Only trailing blank runs go, and the keys stay 1 to the new
        ' Count.
        For c As Integer = objList.Count To 0 Step -1
            If objList.ContainsKey(c) Then
                If objList.Item(c).Text.Trim.Length = 0 Then
                    objList.Remove(c)
                Else
                    Exit For
                End If
            End If
        Next
    End Sub
    
    Public Shared Function GetColorTable(inText As String) As ColorTable
        Dim start As Integer = 0
        Dim index As Integer = 0
        Dim [cChar] As Char
        Dim colTbl As New ColorTable
        Dim contCount As Integer = 0
        Dim strTemp As String = ""
        ' FindBlock returns the span from the brace before \colortbl to just past its closing
        ' brace.
        If FindBlock(inText, "colortbl", start, index) Then
            Dim letterChars() As Char = inText.Substring(start, index - start).ToCharArray
            For i As Integer = 0 To letterChars.Length - 1
                [cChar] = letterChars(i)
                ' Worked example on {\colortbl;\red255\green0\blue0;}: the first ";" ends the
                ' empty auto entry, which is skipped. The second ";" yields \red255\green0\blue0
                ' from the characters since the previous ";". The closing brace then finds nothing
                ' left.
                If [cChar].ToString = ";" Then
                    contCount += 1
                    index = start
                    start = i + 1
                    If contCount > 1 Then
                        strTemp = New String(letterChars, index, start - index - 1)
                        colTbl.Add(GetColor(strTemp))
                    End If
                ElseIf [cChar].ToString = "}" Then
                    ' Catches a last entry with no trailing semicolon, provided it is longer than
                    ' one character.
                    If i - start > 1 Then
                        strTemp = New String(letterChars, start, i - start)
                        colTbl.Add(GetColor(strTemp))
                    End If
                End If
           Next
        End If
        Return colTbl
	End Function
    
    Private Shared Function GetColor(inRGB As String) As RTF.Color
        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer
        ' Splitting on backslash gives pieces such as red255, and a missing component stays 0. A
        ' non-numeric value throws FormatException and a value above 255 makes FromArgb throw
        ' ArgumentException; both reach the caller.
        Dim keyPairs() As String = inRGB.Split(System.Char.Parse("\"))
        
        red = 0
        green = 0
        blue = 0
        
        For Each keyPair As String In keyPairs
            If keyPair.Trim.Length > 0 Then
                If keyPair.StartsWith("red", StringComparison.OrdinalIgnoreCase) Then
                    red = Convert.ToInt32(keyPair.Substring(3))
                ElseIf keyPair.StartsWith("green", StringComparison.OrdinalIgnoreCase) Then
                    green = Convert.ToInt32(keyPair.Substring(5))
                ElseIf keyPair.StartsWith("blue", StringComparison.OrdinalIgnoreCase) Then
                    blue = Convert.ToInt32(keyPair.Substring(4))
                End If
            End If
        Next
        
        Return New RTF.Color(Drawing.Color.FromArgb(red, green, blue))
    End Function
    
    Private Shared Sub RemoveBlocks(ByRef inText As String)
        ' Only the first occurrence of each block is removed, because RemoveBlock calls FindBlock
        ' once.
        RemoveBlock(inText, "fonttbl")
        RemoveBlock(inText, "colortbl")
        RemoveBlock(inText, "trowd") ' Fix for table entries, whom dont need to know about the table.....
    End Sub
    
    Private Shared Sub RemoveBlock(ByRef inText As String, inName As String)
        Dim start As Integer = 0
        Dim index As Integer = 0
        If FindBlock(inText, inName, start, index) Then
            Dim firstPart As String = inText.Substring(0, start)
            Dim endPart As String = inText.Substring(index)
            inText = firstPart & endPart
        End If
    End Sub
	
	''' <summary>
	''' On success, p1 is the opening brace before \name and p2 is the position just past the
	''' matching closing brace. For fonttbl in {\rtf1{\fonttbl{\f0 Verdana;}}, p1 is 6 and p2 falls
	''' just after the second closing brace.
	''' </summary>
	Public Shared Function FindBlock(inText As String, inName As String, ByRef p1 As Integer, ByRef p2 As Integer) As Boolean
        Dim letterChars() As Char = inText.ToCharArray
        Dim [cChar] As Char
        Dim braceDepth As Integer = 0
        Dim found As Boolean = False
        
		' The match ignores case, and it also matches longer control words that begin with the
		' name.
		p1 = inText.IndexOf("\" & inName, 0, StringComparison.OrdinalIgnoreCase)
		
		If p1 > - 1 Then 
			' Depth counts braces opened after the name, and the first closing brace met at depth
			' 0 closes the group containing the name. If no such brace exists the result is False,
			' though p1 is still moved back below.
			For i As Integer = p1 to letterChars.Length - 1
				[cChar] = letterChars(i)
				If [cChar].ToString = "{" Then
					braceDepth += 1
				ElseIf [cChar].ToString = "}" Then
					If braceDepth = 0 Then
						p2 = i+1
						found = True
						Exit For
					Else
						braceDepth-=1
					End If
				End If
			Next
			For i As Integer = p1 to 0 Step -1
			    [cChar] = letterChars(i)
			    If [cChar].ToString = "{" Then
			        p1 = i
			        Exit For
			    End If
			Next
		End If
		Return found
	End Function
	
    Private Shared Sub AddTextObjToList(inDict As Dictionary(Of Integer, TextObject), inText As String, opList As Dictionary(Of Integer, OpObject), startPos As Integer, endpos As Integer)
        Dim textObj As New TextObject
        Dim par As New OpObject
        
        ' Line breaks and tabs are dropped from run text, because RTF marks real breaks with \par.
        inText = inText.Replace(Chr(10), "")
        inText = inText.Replace(Chr(13), "")
        inText = inText.Replace(Chr(9), "")
        
        textObj.Text = inText
        textObj.StartPos = startPos
        textObj.EndPos = endpos
        For Each kvp As KeyValuePair(Of Integer, OpObject) In opList
            ' Each option is stored as the result of Objects.Clone, under its opList key.
            textObj.Options.Add(kvp.Key, CType(Objects.Clone(kvp.Value), OpObject))
        Next

        ' Removing \par after the first run means a paragraph mark applies only to the run that
        ' follows it, while other control words stay in force.
        par.Name = "par"
        RemoveExistingOp(opList, par)
        
        AddToDictionary(inDict, textObj)

    End Sub
    
    Private Shared Sub AddToOpList(opList As Dictionary(Of Integer, OpObject), op As String)
        Try
            Dim opObj As OpObject = GetOpObject(op)
            ' The new op takes key max + 1. If an op of the same name exists, it is removed and
            ' its key reused, so a replaced setting keeps its place: with {1: b, 2: fs24}, \b0 is
            ' stored at key 1 with Value 0.
            opObj.Id = 1
            For Each k As Integer In opList.Keys
                If k >= opObj.Id Then opObj.Id = k + 1
            Next
            ' \par entries are exempt, so several can accumulate until the next run is flushed.
            If Not opObj.Name.Trim.ToLower = "par" Then
                RemoveExistingOp(opList, opObj)
            End If
            opList.Add(opObj.Id, opObj)

        Catch ex As Exception
            ' A parse failure, such as a number too large for Integer, is reported and the op is
            ' dropped.
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    
    Private Shared Sub RemoveExistingOp(opList As Dictionary(Of Integer, OpObject), op As OpObject)
        Dim remList As New ArrayList
        For Each obj As OpObject In opList.Values
            If obj.Name.ToLower.Equals(op.Name.ToLower) Then
                remList.Add(obj.Id)
            End If
        Next
        For Each i As Integer In remList
            opList.Remove(i)
            op.Id = i
        Next
    End Sub
    
    Private Shared Function GetOpObject(op As String) As OpObject
        Dim letterChars() As Char = op.ToCharArray
        Dim code As Integer = 0
        Dim found As Boolean = False
        Dim opObj As New OpObject
        ' The leading backslash is skipped, the name runs up to the first digit, and the rest is
        ' parsed as the value, so \fs24 gives fs and 24. Without a digit, \b gives b with Value
        ' -1.
        For i As Integer = 0 To letterChars.Length - 1
            code = Convert.ToInt32(letterChars(i))
            'If code is from 48 to 57 it is a number
            If code > 47 And code < 58 Then
                opObj.Name = New String(letterChars, 1, i-1)
                opObj.Value = Integer.Parse(New String(letterChars, i, letterChars.Length-i))
                found = True
                Exit For
            End If
        Next
        If Not found Then
            opObj.Name = New String(letterChars, 1, letterChars.Length-1)
            opObj.Value = -1
        End If
        Return opObj
    End Function
    
    Private Shared Sub AddToDictionary(ByRef inDict As Dictionary(Of Integer, TextObject), ByRef inItem As TextObject)
        ' Ids run from 1 to Count in the order the runs are found.
        inItem.Id = inDict.Count + 1
        inDict.Add(inItem.Id, inItem)
    End Sub
    
    ''' <summary>
    ''' Compares sPar, ignoring case, at each position from startPos, forward to the last position
    ''' where it fits or backward to 0, and writes the first match to outPos. outPos is left
    ''' untouched when nothing matches. startPos must leave room for sPar, because letterChars is
    ''' read up to startPos plus its length minus 1.
    ''' </summary>
    Public Shared Function FindParameter(ByRef inRTF As String, sPar As String, startPos As Integer, d As SearchDirection, ByRef outPos As Integer) As Boolean
        Dim letterChars() As Char = inRTF.ToCharArray
        Dim word As String = ""
        Dim startValue As Integer = 0
        Dim direction As Integer = 0
        Dim bSuccess As Boolean = False
        sPar = sPar.Trim
        
        If d = SearchDirection.forward Then
            startValue = letterChars.Length
            direction = 1
        ElseIf d = SearchDirection.backward Then
            startValue = sPar.Length
            direction = -1
        End If
        
        For i As Integer = startPos To startValue - sPar.Length Step direction
            word = ""
            For j As Integer = i To i + sPar.Length - 1
                word &= letterChars(j)
            Next
            If word.ToLower.Equals(sPar.ToLower) Then
                outPos = i
                bSuccess = True
                Exit For
            End If
        Next
        Return bSuccess
    End Function
    
#Region "Objects/Const/Enums"
	
	Public Class TextObject
        Public Id As Integer = 0
        Public Text As String = ""
        Public Options As New Dictionary(Of Integer, OpObject)
        ''' <summary>
        ''' StartPos and EndPos are offsets into the text after block removal.
        ''' </summary>
        Public StartPos As Integer = 0
        Public EndPos As Integer = 0
    End Class
    
    Public Class OpObject
        Public Id As Integer
        Public Name As String = ""
        ''' <summary>
        ''' -1 when the control word had no numeric parameter.
        ''' </summary>
        Public Value As Integer = 0
    End Class
    
    Public Enum SearchDirection
        forward = 1
        backward = 2
    End Enum
	
#End Region

	End Class
		
End Class

End Namespace
