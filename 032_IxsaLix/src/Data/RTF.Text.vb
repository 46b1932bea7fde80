' A run of text written as RTF with font size, colours, bold, italic, underline, line spacing and
' an optional hyperlink, plus helpers that convert non-ASCII characters to and from RTF escapes.
' Foreground and highlight both live in the inherited Colors set, told apart by Tag 1 and Tag 2,
' which is how Document finds them for the colour table. AddRTF escapes plain text, or nests text
' that is already an RTF document. It then wraps the result in formatting control words from the
' inside out.
Imports System.Drawing, System.Text

Namespace Data
Partial Public Class RTF

    Public Class Text
    Inherits RTF.Element
	Public Text As String = ""
		
	Public IsLink As Boolean = False
	Public LinkURL As String = ""
	
	#Region " Constructors "
	
	Public Sub New()
	    Me.Color = Data.RTF.Color.Black
	    Text = ""
	End Sub
	
	Public Sub New(ByVal inText As String)
	    Me.Color = Data.RTF.Color.Black
		Text = inText
	End Sub
	
	Public Sub New(ByVal inText As String, ByVal inColor As RTF.Color)
		Me.Color = inColor
		Text = inText
	End Sub
	
	Public Sub New(ByVal inText As String, ByVal inBold As Boolean)
		' Color is not set here, so it reads as a new Black with Index 0.
		Text = inText
		Bold = inBold
	End Sub

    Public Sub New(ByVal inText As String, ByVal inColor As RTF.Color, ByVal inBold As Boolean)
        Me.Color = inColor
        Text = inText
        Bold = inBold
    End Sub

    #End Region

#Region " Properties "

    Public Property Color() As Color
        Get
            If Colors.Count > 0 Then
                For Each col As Color In Colors.Values
                    If col.Tag = 1 Then Return col
                Next
            End If
            ' Without a Tag 1 colour, a new Black with Index 0 is returned, which writes \cf0, the
            ' auto colour.
            Return Data.RTF.Color.Black
        End Get
        Set(ByVal Value As Color)
            ' Only one colour per role is kept. ContainsKey compares by object, so the same object
            ' is not added twice.
            RemoveExistingColorByTag(1)
            Value.Tag = 1
            If Not Colors.ContainsKey(Value) Then
                Colors.Add(Value)
            End If
        End Set
    End Property

    Public Property Highlight() As Color
        Get
            If Colors.Count > 0 Then
                For Each col As Color In Colors.Values
                    If col.Tag = 2 Then Return col
                Next
            End If
            Return Data.RTF.Color.White
        End Get
        Set(ByVal Value As Color)
            RemoveExistingColorByTag(2)
            Value.Tag = 2
            If Not Colors.ContainsKey(Value) Then
                Colors.Add(Value)
            End If
        End Set
    End Property

	
	Private Sub RemoveExistingColorByTag(ByVal inTag As Integer)
	    Dim xCol As Color = Nothing
        ' Removes only the last colour carrying inTag.
        For Each col As Color In Colors.Values
            If col.Tag = inTag Then
                xCol = col
            End If
        Next
        If Not xCol Is Nothing Then Colors.Remove(xCol)
	End Sub
	
#End Region
	
	Public Overrides Sub AddRTF(ByVal rtfText As System.Text.StringBuilder)
	    ' Index is set by ColorTable.Add during Document.RTF. Outside a document it is 0.
	    Dim fCol As String = "\cf" & Me.Color.Index.ToString
	    Dim bkCol As String = "\highlight" & Me.Highlight.Index.ToString
	    
	    Dim fSize As String = "\fs" & meFontSize.ToString
	    Dim txt As String = Text
		
		If Me.Highlight Is Data.RTF.Color.Transparent Or Me.Highlight Is Data.RTF.Color.White Then
		    bkCol = ""
		End If
		
		' Text that is itself an RTF document has its first \rtf word cut so it nests as a group:
		' {\rtf1\ansi x} becomes {\ansi x}.
		If IsRtf(txt) Then
		    Dim ind As Integer = txt.IndexOf("\rtf", 0)
		    If ind > -1 Then
                Dim start As Integer = txt.IndexOf("\",  ind+1)
                If start > -1 Then
                    txt = txt.Substring(0, ind) & txt.Substring(start)
                End If
            End If  
		Else
		    ' Braces are escaped, characters above 127 become escapes, and newlines become \par.
		    ' Backslashes stay, since callers put control words such as \par in the text.
		    txt = txt.Replace("{", "\{").Replace("}", "\}")
		    txt = ReplaceSpecialChars(txt)
		    txt = txt.Replace(Environment.NewLine, "\par ")
	    End If
		
		' The space ends the last control word so the text itself follows cleanly.
		txt = fSize & fCol & bkCol & " " & txt
		
		' Each wrapper goes around the previous result. With Bold and Italic the output is \i \b
		' ...\b0 \i0, and a link field ends up outermost.
		If Bold = True Then
		    txt = "\b " & txt & "\b0 "
		End If
		
		If Italic = True Then
		    txt = "\i " & txt & "\i0 "
		End If
		
		If Unterlined = True Then
		    txt = "\ul " & txt & "\ul0 "
		End If
		
		If LineSpace > -1 Then
		    ' \sl takes the line spacing, and -1 means none is written. No space is needed because
		    ' txt always starts with a backslash at this point.
		    txt = "\sl" & Me.LineSpace.ToString & txt
		End If
		
		If IsLink Then
		    ' Produces {\field{\fldinst{HYPERLINK "url"}}{\fldrslt{text}}}, with LinkURL inserted
		    ' as given.
		    Dim f As String = "{\field{\fldinst{HYPERLINK " & Chr(34)
		    f &= LinkURL
		    f &= Chr(34) & "}}{\fldrslt{"
		    f &= txt
	        f &= "}}}"
	        txt = f
		End If
		
		rtfText.Append(txt)

	End Sub
	
#Region " RTF In/Out "
	
	Public Overrides ReadOnly Property RTF() As String  
	    Get
	        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
	        AddRTF(sb)
	        Return sb.ToString
	    End Get
	End Property
	
	Public Shared Function ReplaceSpecialChars(inText As String) As String
	    Dim txtChars() As Char = inText.ToCharArray
	    Dim rtfChars As New List(Of Char)
	    For Each c As Char In txtChars
	        ' Distinct characters above 127 are collected first, so each is replaced once across
	        ' the whole string.
	        If Convert.ToInt32(c) > 127 Then
	            If Not rtfChars.Contains(c) Then rtfChars.Add(c)
	        End If
	    Next
	    For Each c As Char In rtfChars
	        inText = inText.Replace(c.ToString, CharToRTF(c))
	    Next
	    Return inText
	End Function
	
	Public Shared Function ConvertToNonRTF(inText As String) As String
        If Not inText Is Nothing Then
            Dim rtfCode As String = ""
            Dim startPos As Integer = 0
            Dim words As New List(Of String)
            Dim nText As String = inText
            While startPos > -1
                If startPos + 1 > nText.Length Then
                    Exit While
                End If
                ' Collects each distinct four-character \'xx token, stopping when fewer than four
                ' characters remain, and then replaces every occurrence. For example, caf\'e9
                ' becomes café.
                startPos = nText.IndexOf("\'", startPos)
                If startPos > -1 Then
                    If startPos+4 >= nText.Length + 1 Then
                       Exit While
                    End If
                    rtfCode = nText.Substring(startPos, 4)
                    If Not words.Contains(rtfCode) Then
                        words.Add(rtfCode)
                    End If
                    startPos += 1
                End If
            End While
            For Each word As String In words
                nText = nText.Replace(word, RTFToChar(word))
            Next
            Return nText
        Else
            Return ""
        End If
	End Function
	
	Private Shared Function RTFToChar(inText As String) As String
	    ' The two characters after \' are parsed as hex. Anything that is not hex leaves the token
	    ' unchanged.
	    Dim rtfCode As String = inText.Substring(2)
		Dim intValue As Integer = 0
		Dim rtfReplacement As String = inText
		
        Try
            If Integer.TryParse(rtfCode, Globalization.NumberStyles.HexNumber, System.Windows.Forms.Application.CurrentCulture, intValue) Then
                rtfReplacement = System.Convert.ToChar(intValue).ToString
            End If
		Catch ex As Exception
		    Diagnostics.ErrorReporting.ReportError(ex)
		    rtfReplacement = inText
		End Try
		Return rtfReplacement
	End Function
	
    Public Shared Function CharToRTF(ByVal inChar As Char) As String
        Dim code As Integer = System.Convert.ToInt32(inChar)
        If code > 255 Then Return "\u" & If(code > 32767, code - 65536, code).ToString(Globalization.CultureInfo.InvariantCulture) & "?"
        Return "\'" & String.Format("{0:X2}", code)
	End Function
	
	Private Shared Function IsRtf(ByVal txt As String) As Boolean
	    ' The test is case-sensitive on the trimmed start, so only text beginning exactly with
	    ' {\rtf counts.
	    If Left(txt.Trim(), 5).Equals("{\rtf") Then
	        Return True
	    End If
	    Return False
	End Function
	
#End Region
End Class
End Class
End Namespace
