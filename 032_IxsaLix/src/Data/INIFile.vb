Namespace Data
''' <summary>
''' Class that handles data from an INI file. For now only read capability is needed.
''' </summary>
''' <remarks>All keys and section names are stored internally in lower-case
''' to avoid filtering issues.</remarks>
''' <example>
''' This section shows how to use the INIFile class
'''    <code>
'''        Dim myINI as new INIFile("c:\MyData.ini")
'''        'Gets the 'name' value from the 'user' section of the ini file
'''        Dim userName as string = myINI.GetValue("user", "name")
'''        'Gets the 'addr' value form the default 'no_section'
'''        Dim userName as string = myINI.GetValue("addr")
'''    </code>
''' </example>
Public Class INIFile
    ' the default file path
    Private meFilePath As String = ""
    ' if the ini file was successfully initialized
    Private meSuccess As Boolean = False
    ' the section list
    Private meSectionList As SectionList = Nothing
    ' the global key - value listing
    Private meKeyValList As KeyValueList = Nothing

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
        ' Nothing for now
    End Sub

    ''' <summary>
    ''' Overloads the default constructor. It allows at initialization to specify
    ''' the file path. This will also initialize the object, so GetValue will work
    ''' afterwards
    ''' </summary>
    ''' <param name="inFilePath">the path to the ini file</param>
    ''' <remarks>As the ini file is internally processed at initialization time
    ''' the object should be created only in those situations where its file information
    ''' would be frequently checked. If GetValue would need to be called once or twice
    ''' then better use the default constructor which does not initialize the object</remarks>
    Public Sub New(ByVal inFilePath As String)
        ' Only this constructor loads a file. After New(), GetValue always returns "" and Success
        ' stays False.
        Init(inFilePath)
    End Sub

    ''' <summary>
    ''' gets an ini value from the specified section
    ''' </summary>
    ''' <param name="sectionName">the name of the section</param>
    ''' <param name="key">the key name</param>
    ''' <returns>the value, if the key or section are not avaliable then 
    ''' this returns an empty string</returns>
    ''' <remarks>none</remarks>
    Public Function GetValue(ByVal sectionName As String, ByVal key As String) As String
        ' Names are matched in lower case. A missing section or key, a Nothing argument or an
        ' unloaded file all return "".
        Try
            If meSectionList.ContainsKey(sectionName.ToLower) Then
                If meSectionList(sectionName.ToLower).ContainsKey(key.ToLower) Then
                    Return meSectionList(sectionName.ToLower).Item(key.ToLower)
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' gets a value that is not associated to a title
    ''' </summary>
    ''' <param name="key">the key name</param>
    ''' <returns>the value, if the key or section are not avaliable then 
    ''' this returns an empty string</returns>
    ''' <remarks>none</remarks>
    Public Function GetValue(ByVal key As String) As String
        Try
            ' "no_section" holds the keys found before the first section header.
            If meSectionList("no_section").ContainsKey(key.ToLower) Then
                Return meSectionList("no_section").Item(key.ToLower)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' shows if the ini file was initialized successfully or not
    ''' </summary>
    ''' <value>True if the object was initialized successfully, false otherwise</value>
    ''' <remarks>none</remarks>
    Public ReadOnly Property Success() As Boolean
        Get
            Return meSuccess
        End Get
    End Property

    ''' <summary>
    ''' Initializes the object from a specified ini file
    ''' </summary>
    ''' <param name="inFilePath">the ini file path</param>
    ''' <remarks>This function searches for a file path on disk. If the file was not
    ''' found then the Success property of the object will be set to false. Be sure to
    ''' check them property value each time a file path is specified</remarks>
    Private Sub Init(ByVal inFilePath As String)
        ' default the success flag
        meSuccess = False
        ' instantiate the objects
        meSectionList = New SectionList
        meKeyValList = New KeyValueList
        ' try to locate the file from here
        If inFilePath.Trim.StartsWith(".") Then
            ' A path starting with "." is joined to the application folder, e.g. base "C:\App\"
            ' and ".\cfg.ini" give "C:\App\.\cfg.ini".
            inFilePath = AppDomain.CurrentDomain.BaseDirectory.Trim.TrimEnd("\"c, "/"c) & "\" & inFilePath
        End If

        If IO.File.Exists(inFilePath) Then
            Try
                InitValues(inFilePath)
            Catch ex As IO.IOException
                Return
            Catch ex As UnauthorizedAccessException
                Return
            End Try
            ' Success shows that the file existed and could be read.
            meSuccess = True
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' initializes the internal values from the given ini file
    ''' </summary>
    ''' <param name="inFilePath">the ini path name</param>
    ''' <remarks>none</remarks>
    Private Sub InitValues(ByVal inFilePath As String)
        Dim valSeparator As Char
        Dim allLines() As String = GetFileLines(inFilePath)
        Dim line As String

        Dim sectionName As String = "no_section"
        Dim key As String = ""
        Dim val As String = ""

        ' One separator is chosen for the whole file. When ':' is chosen, lines using '=' become
        ' key-only entries.
        valSeparator = DetermineValueSeparator(allLines)

        ' Added first so that keys before any header have a section and GetValue(key) can find
        ' them.
        meSectionList.Add(sectionName, New INIFile.KeyValueList)
        For i As Integer = 0 To allLines.Length - 1
            line = allLines(i)
            If line.StartsWith("[") Then
                sectionName = GetSectionName(line).ToLower
                ' Section names are lower-cased, so a repeated header in any case, or
                ' [no_section], continues the section already added.
                If Not meSectionList.ContainsKey(sectionName) Then
                    meSectionList.Add(sectionName, New INIFile.KeyValueList)
                End If
            Else ' get the key-value pair
                GetKeyValue(line, valSeparator, key, val)
                key = key.ToLower
                ' When a key repeats within a section, the first value wins and later ones are
                ' ignored. Keys are lower-cased; values keep their case.
                If Not meSectionList(sectionName).ContainsKey(key) Then
                    meSectionList(sectionName).Add(key, val)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' returns the file lines, trimmed and stripped of empty and comment entries
    ''' </summary>
    ''' <param name="inFilePath">the file to read from</param>
    ''' <returns>A string array containing the file lines</returns>
    ''' <remarks>none</remarks>
    Private Function GetFileLines(ByVal inFilePath As String) As String()
        Dim retList As New List(Of String)
        ' Any read error is passed on to the caller.
        Try
            If IO.File.Exists(inFilePath) Then
                Dim lines() As String = IO.File.ReadAllLines(inFilePath)
                For i As Integer = 0 To lines.Length - 1
                    Dim line As String = lines(i)
                    If line Is Nothing = False Then
                        line = line.Trim
                        ' Only blank lines and lines starting with "#" or "--" are dropped. Lines
                        ' starting with ";" are kept.
                        If (line.Length = 0 Or line.StartsWith("#") Or line.StartsWith("--")) = False Then
                            retList.Add(line)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try

        Return retList.ToArray
    End Function

    ''' <summary>
    ''' returns the key-value found in the given string
    ''' </summary>
    ''' <param name="inText">the text to search in</param>
    ''' <param name="sep">the key-value separator</param>
    ''' <param name="outKey">the key name</param>
    ''' <param name="outVal">the value</param>
    ''' <remarks>None</remarks>
    Private Sub GetKeyValue(ByVal inText As String, ByVal sep As Char, ByRef outKey As String, ByRef outVal As String)
        Dim sepIndex As Integer = inText.IndexOf(sep)

        ' Splits at the first separator only, e.g. "a=b=c" gives key "a" and value "b=c". A
        ' separator at position 0 does not count, so "=x" becomes key "=x".
        If sepIndex > 0 Then
            ' full key-value
            outKey = inText.Substring(0, sepIndex).Trim
            outVal = inText.Substring(sepIndex + 1).Trim
        ElseIf inText.Length > 0 Then
            ' only a value
            outKey = inText.Trim
            outVal = ""
        End If
    End Sub

    ''' <summary>
    ''' Gets the section name from a string like [my] => my
    ''' </summary>
    ''' <param name="inText">the section definition</param>
    ''' <returns>the section name</returns>
    ''' <remarks>none</remarks>
    Private Function GetSectionName(ByVal inText As String) As String
        ' Drops the first and last character whatever they are, e.g. "[Main]" gives "Main". A lone
        ' "[" makes Substring throw.
        Return inText.Substring(1, inText.Length - 2)
    End Function

    ''' <summary>
    ''' Determines the file content value separator. If more than 70% of the file lines are 
    ''' using as a separator ':' then this will become the ini file separator
    ''' </summary>
    ''' <param name="lines">the ini file lines</param>
    ''' <returns>an '=' char when less than 70% of the lines are using ':' as a separator
    ''' or ':' if more than 70% do so</returns>
    ''' <remarks>By default '=' is used. Among this character only ':' is considered as a 
    ''' separator</remarks>
    Private Function DetermineValueSeparator(ByVal lines() As String) As Char
        Dim colonLines As Integer = 0
        Dim retSep As Char = "="c
        Const countThreashold As Double = 70

        Try
            If lines.Length > 0 Then
                For Each l As String In lines
                    If l.Contains(":") AndAlso (Not l.Contains("=") OrElse l.IndexOf(":"c) < l.IndexOf("="c)) Then colonLines += 1
                Next
                ' Needs strictly more than 70 percent of the kept lines, headers included: 7 of 10
                ' gives '=', 8 of 10 gives ':'.
                If ((colonLines / lines.Length) * 100) > countThreashold Then retSep = ":"c
            End If
        Catch ex As Exception
        End Try

        Return retSep
    End Function

    ''' <summary>
    ''' the section list type name
    ''' </summary>
    ''' <remarks>none</remarks>
    <Runtime.InteropServices.ComVisible(False)> Public Class SectionList
        Inherits Dictionary(Of String, KeyValueList)
    End Class

    ''' <summary>
    ''' the key-value list type name
    ''' </summary>
    ''' <remarks>none</remarks>
    <Runtime.InteropServices.ComVisible(False)> Public Class KeyValueList
        Inherits Dictionary(Of String, String)
    End Class
End Class
End Namespace
