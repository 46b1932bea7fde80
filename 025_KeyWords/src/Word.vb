' Word is the abstract base for profile entries. Subclasses supply the text, counts, score,
' versions and format style, and the base builds display strings from them. VersionStr, ToString
' and WordMaxLen rely only on those overridden members.
Imports BELTETO.TextFormatting

Public MustInherit Class Word

    Public MustOverride Property [Word]() As String
    Public MustOverride Property WordCount() As Integer
    Public MustOverride Property Score() As Integer
    Public MustOverride Function GetVersions() As WordVersion()
    Public MustOverride Function GetStyle() As FormatStyle

    ''' <summary>
    ''' This is empty when there are zero versions or exactly one. Otherwise it joins each version
    ''' with its count and trims the trailing comma, so "run" 3 and "running" 2 give
    ''' "run(3),running(2)".
    ''' </summary>
    Public ReadOnly Property VersionStr() As String
        Get
            Dim s As String = ""
            Dim versions As WordVersion() = Me.GetVersions()
            If versions.Length = 1 Then Return ""
            For Each wv As WordVersion In versions
                s &= wv.Version & "(" & wv.Count.ToString() & "),"
            Next
            s = s.Trim(",".ToCharArray())
            Return s
        End Get
    End Property

    Public Overridable ReadOnly Property IdentSpacing() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overridable Sub Click()

    End Sub

    Public Overrides Function ToString() As String
        Return Me.GetType().ToString() & " " & Word & " (" & WordCount.ToString() & "|" & Score.ToString() & ") " & VersionStr
    End Function

    ''' <summary>
    ''' The parameter is an Object compared by late binding. With 10 and a 16-character word, the
    ''' result is its first 10 characters followed by "...".
    ''' </summary>
    Public Function WordMaxLen([maxWordLen] As Object) As String
        Dim w As String = Word
        If w.Length > [maxWordLen] Then
            Return w.Substring(0, CInt(maxWordLen)) & "..."
        Else
            Return w
        End If
    End Function
End Class
