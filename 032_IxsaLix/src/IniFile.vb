Imports System.IO
Imports System.ServiceModel
''' <summary>
''' Holds an INI file in memory as a case-sensitive dictionary of named sections, plus one default
''' section for keys that appear before any header. Load fills it from disk, the accessors read and
''' change it, and Save writes it back. Changes set the dirty flag through SetDirty, and Load and
''' Save clear it once they finish.
''' </summary>
Public Class IniFile
    Implements IIniFile

    Protected m_fileName As String = Nothing
    ''' <summary>
    ''' Starts True, so an object built with New that has never been loaded or saved reports unsaved
    ''' changes.
    ''' </summary>
    Protected m_isDirty As Boolean = True
    ''' <summary>
    ''' Used for both reading and writing; the ASCII encoder writes characters outside its range as
    ''' '?'.
    ''' </summary>
    Protected m_encoding As System.Text.Encoding = System.Text.ASCIIEncoding.ASCII
    ''' <summary>
    ''' Created on first use by the DefaultSection property; Nothing here only means no code has
    ''' asked for it yet.
    ''' </summary>
    Protected m_defaultSection As IniSection

    ''' <summary>
    ''' Uses the default string comparer, so section names match case-sensitively and [Main] and
    ''' [main] become two sections.
    ''' </summary>
    Protected m_sections As New Dictionary(Of String, IniSection)


    ''' <summary>
    ''' Create calls Save, so an existing file at this path is truncated to the in-memory content,
    ''' which is empty. The result of Save is not checked, so the object is returned even if the
    ''' write failed.
    ''' </summary>
    Shared Function CreateNew(fileName As String) As IniFile
        Dim ini As New IniFile(fileName)
        ini.Create()
        Return ini
    End Function

    ''' <summary>
    ''' Load opens the file with FileMode.Open, so a missing or unreadable file raises an exception
    ''' here instead of returning Nothing.
    ''' </summary>
    Shared Function Open(fileName As String) As IniFile
        Dim ini As New IniFile(fileName)
        ini.Load()
        Return ini
    End Function

    Sub New()

    End Sub

    Sub New(fileName As String)
        m_fileName = fileName
    End Sub

    ''' <summary>
    ''' Resets all parsed state before reading, so sections from a previous file cannot remain. A
    ''' missing file or a read error gives False instead of an exception.
    ''' </summary>
    Function Load(fileName As String) As Boolean Implements IIniFile.Load
        m_fileName = fileName
        m_isDirty = True
        m_sections = New Dictionary(Of String, IniSection)
        m_defaultSection = Nothing
        Return TryLoad()
    End Function

    ''' <summary>
    ''' Unlike Load(fileName), this calls the parameterless Load directly, so a missing file raises
    ''' an exception, which the Catch turns into False.
    ''' </summary>
    Function TryLoad(fileName As String) As Boolean
        Try
            m_fileName = fileName
            m_isDirty = True
            m_sections = New Dictionary(Of String, IniSection)
            m_defaultSection = Nothing
            Load()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Sub SetDirty()
        m_isDirty = True
    End Sub
    Sub SetDirty(dirty As Boolean)
        m_isDirty = dirty
    End Sub

    ReadOnly Property IsDirty() As Boolean
        Get
            Return m_isDirty
        End Get
    End Property

    ReadOnly Property FileName As String
        Get
            Return m_fileName
        End Get
    End Property

    Protected Sub Create()
        Save()
    End Sub

    ''' <summary>
    ''' Checks that the file exists first, so a missing file gives False without an exception;
    ''' errors from the parser are also turned into False.
    ''' </summary>
    Function TryLoad() As Boolean
        Try
            If File.Exists(m_fileName) Then
                Load()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses line by line. Blank lines are skipped, "[name]" starts or reopens a section, and
    ''' lines starting with # or ' become comments. "name = value" lines become values, and every
    ''' other line is dropped. Keys before the first header go to the default section.
    ''' </summary>
    Sub Load()
        Dim curSection As IniSection = Nothing
        Using fs As New FileStream(m_fileName, FileMode.Open, FileAccess.Read)
            Using sr As New StreamReader(fs, m_encoding)
                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine

                    If String.IsNullOrEmpty(line) Then Continue While
                    ' Trimming happens after the empty check, so a whitespace-only line reaches
                    ' the branches below as "", fails every test and is ignored.
                    line = line.Trim()
                    If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                        Dim trchars() As Char = {"["c, "]"c}
                        ' Trim removes every leading and trailing bracket, so "[[a]]" gives the
                        ' section name "a".
                        Dim secname As String = line.Trim(trchars)
                        ' CreateSection returns the existing section for a repeated header, so
                        ' keys under a second "[a]" are merged into the first.
                        curSection = CreateSection(secname)
                    Else

                        If curSection Is Nothing Then
                            curSection = DefaultSection
                        End If

                        If line.StartsWith("#") Or line.StartsWith("'") Then
                            ' Strips all leading #, ' and space characters, so "# note" and
                            ' "'note" both store "note"; IniComment.ToLine adds a single "#" back
                            ' on save.
                            Dim text As String = line.TrimStart("#' ".ToCharArray())
                            curSection.CreateComment(text)
                        Else
                            If line.Contains("=") Then
                                Dim splitChars() As Char = {"="c}
                                ' Splitting on every "=" separates the plain two-part case from
                                ' values that themselves contain "=".
                                Dim parts() As String = line.Split(splitChars)
                                If parts.Length = 2 Then
                                    Dim name As String = parts(0)
                                    name = name.Trim()
                                    Dim val As String = parts(1)
                                    val = val.Trim()
                                    Dim lval As Int64 = 0
                                    ' A value that parses as Int64 is stored as IniValueLong and
                                    ' anything else as IniValueString, so "port = 8080" gives the
                                    ' number 8080 and "port = 80a" gives a string. This choice
                                    ' decides which accessors can read the value later.
                                    If Int64.TryParse(val, lval) Then
                                        ' CreateValue returns the existing entry when the name is
                                        ' already in the section, so for a repeated key the first
                                        ' occurrence wins.
                                        curSection.CreateValue(name, lval)
                                    Else
                                        curSection.CreateValue(name, val)
                                    End If
                                Else
                                    ' More than one "=" means the value contains "=". Cutting at
                                    ' the first one turns "url=a=b" into name "url" and value
                                    ' "a=b".
                                    Dim iSplit As Integer = line.IndexOf("="c)
                                    Dim name As String = line.Substring(0, iSplit).Trim
                                    Dim val As String = line.Substring(iSplit + 1).Trim
                                    Dim lval As Int64 = 0
                                    If Int64.TryParse(val, lval) Then
                                        curSection.CreateValue(name, lval)
                                    Else
                                        curSection.CreateValue(name, val)
                                    End If
                                End If

                            End If
                        End If
                    End If
                End While
            End Using
        End Using
        ' CreateSection and CreateValue set the dirty flag while parsing, so it is cleared only
        ' after the whole file has been read.
        SetDirty(False)
    End Sub

    ''' <summary>
    ''' Wraps Save so that any exception it does not handle itself becomes False.
    ''' </summary>
    Function TrySave() As Boolean
        Try
            Save()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps a temporary copy of an existing file before overwriting it. If writing fails, the
    ''' original is restored from that copy and False is returned.
    ''' </summary>
    Function Save() As Boolean Implements IIniFile.Save
        Dim sTmp As String = ""
        If File.Exists(m_fileName) Then
            sTmp = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Try
                File.Copy(m_fileName, sTmp)
            Catch ex As Exception
                ' Without a backup the file is not touched at all, so an original that cannot be
                ' copied is never truncated.
                Return False
            End Try
        End If
        Try
            Using fs As New FileStream(m_fileName, FileMode.OpenOrCreate, FileAccess.Write)
                ' OpenOrCreate does not truncate, so the length is reset; otherwise leftover bytes
                ' of a longer old file would follow the new content.
                fs.SetLength(0)
                Using sw As New StreamWriter(fs, m_encoding)
                    ' The default section has no header line. It is written first, and only when
                    ' it holds entries, so keys that came before the first header are written
                    ' before it again.
                    If Me.DefaultSection.ValueCount > 0 Then
                        Me.DefaultSection.WriteToSW(sw, False)
                    End If
                    ' Sections are written in the dictionary's enumeration order, each under its
                    ' "[name]" header.
                    For Each kvp As KeyValuePair(Of String, IniSection) In m_sections
                        kvp.Value.WriteToSW(sw, True)
                    Next

                End Using
            End Using
        Catch exc As Exception
            ' sTmp is non-empty only when a backup was made; for a file that did not exist before,
            ' nothing is restored.
            If sTmp <> "" Then
                Try
                    ' Each restore step has its own Try, so a failure in one step does not skip
                    ' the others, including removal of the temporary copy.
                    File.Delete(m_fileName)
                Catch ex As Exception
                End Try
                Try
                    File.Copy(sTmp, m_fileName)
                Catch ex As Exception
                End Try
                Try
                    File.Delete(sTmp)
                Catch ex As Exception
                End Try
            End If
            Return False
        End Try
        If sTmp <> "" Then
            Try
                File.Delete(sTmp)
            Catch ex As Exception
            End Try
        End If
        ' Only a completed write clears the dirty flag; every failure path above returns with the
        ' flag unchanged.
        SetDirty(False)
        Return True
    End Function

    ''' <summary>
    ''' Called from IniSection.Name after the name has changed: the section is found under its old
    ''' key and added again under sect.Name. An old name that is Nothing or not a key, as for a
    ''' section not yet added, leaves the dictionary unchanged. The new name must not already be a
    ''' key, or Add throws after the old entry has been removed.
    ''' </summary>
    Sub RenameSection(oldName As String)
        If oldName Is Nothing Then Exit Sub
        If Not Me.m_sections.ContainsKey(oldName) Then Exit Sub
        Dim sect As IniSection = Me.m_sections(oldName)
        Me.m_sections.Remove(oldName)
        SetDirty()
        Me.m_sections.Add(sect.Name, sect)
    End Sub

    ''' <summary>
    ''' Gets or creates a section. An existing section is returned as it is and does not set the
    ''' dirty flag. For a new section the Name is set before Add, so the RenameSection call this
    ''' triggers finds no old key and does nothing.
    ''' </summary>
    Function CreateSection(sectionName As String) As IniSection
        If Me.m_sections.ContainsKey(sectionName) Then
            Return Me.m_sections(sectionName)
        End If
        Dim nSection As New IniSection(Me)
        nSection.Name = sectionName
        SetDirty()
        Me.m_sections.Add(sectionName, nSection)
        Return nSection
    End Function

    ''' <summary>
    ''' The default section is never stored in m_sections. Its "##DEFAULT" name is only a label,
    ''' since Save writes it without a header.
    ''' </summary>
    Protected ReadOnly Property DefaultSection() As IniSection
        Get
            If Me.m_defaultSection Is Nothing Then
                m_defaultSection = New IniSection(Me)
                m_defaultSection.Name = "##DEFAULT"
            End If
            Return m_defaultSection
        End Get
    End Property

    Sub DeleteSection(sectionName As String)
        If Me.m_sections.ContainsKey(sectionName) Then
            SetDirty()
            Me.m_sections.Remove(sectionName)
        End If
    End Sub

    Sub ClearSections()
        SetDirty()
        Me.m_sections.Clear()
    End Sub

    ''' <summary>
    ''' Replaces the default section rather than emptying it, which drops every key that came before
    ''' any header.
    ''' </summary>
    Sub Clear()
        Me.ClearSections()
        Me.m_defaultSection = New IniSection(Me)
    End Sub

    ''' <summary>
    ''' Creates the section if needed. An existing value with that name keeps its old content,
    ''' because IniSection.CreateValue returns the existing entry instead of overwriting it.
    ''' </summary>
    Sub CreateValue(sectionName As String, valueName As String, value As String)
        Dim sect As IniSection = CreateSection(sectionName)
        sect.CreateValue(valueName, value)
        SetDirty()
    End Sub

    Sub CreateValue(sectionName As String, valueName As String, value As Long)
        Dim sect As IniSection = CreateSection(sectionName)
        sect.CreateValue(valueName, value)
        SetDirty()
    End Sub

    ''' <summary>
    ''' A missing section is ignored. If the section exists, the dirty flag is set even when the
    ''' value did not exist.
    ''' </summary>
    Sub DeleteValue(sectionName As String, valueName As String)
        If Me.m_sections.ContainsKey(sectionName) Then
            Dim sect As IniSection = Me.m_sections(sectionName)
            sect.DeleteValue(valueName)
            SetDirty()
        End If
    End Sub


    ''' <summary>
    ''' Reading creates the section when it is absent, which sets the dirty flag.
    ''' IniSection.GetValue also adds a missing value with the default.
    ''' </summary>
    Function GetValue(sectionName As String, valueName As String, defaultValue As Long) As Long Implements IIniFile.GetValue
        Dim sect As IniSection = CreateSection(sectionName)
        Return sect.GetValue(valueName, defaultValue)
    End Function

    Function GetValue(sectionName As String, valueName As String, defaultValue As String) As String Implements IIniFile.GetValue
        Dim sect As IniSection = CreateSection(sectionName)
        Return sect.GetValue(valueName, defaultValue)
    End Function

    Function GetValue(valueName As String, defaultValue As Long) As Long Implements IIniFile.GetValue
        Return Me.DefaultSection.GetValue(valueName, defaultValue)
    End Function

    Function GetValue(valueName As String, Optional defaultValue As String = "") As String Implements IIniFile.GetValue
        Return Me.DefaultSection.GetValue(valueName, defaultValue)
    End Function


    ''' <summary>
    ''' Getting through this indexer creates a missing section. The value is returned as "" when it
    ''' is absent or stored as a number.
    ''' </summary>
    Default Public Property ValStr(sectionName As String, valueName As String) As String Implements IIniFile.ValStr
        Get
            Dim sect As IniSection = CreateSection(sectionName)
            Return sect.ValStr(valueName)
        End Get
        Set(value As String)
            Dim sect As IniSection = CreateSection(sectionName)
            sect.ValStr(valueName) = value
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 when the value is absent or holds a string; IniSection.ValInt64 holds the setter's
    ''' rules.
    ''' </summary>
    Property ValInt64(sectionName As String, valueName As String) As Long Implements IIniFile.ValInt64
        Get
            Dim sect As IniSection = CreateSection(sectionName)
            Return sect.ValInt64(valueName)
        End Get
        Set(value As Long)
            Dim sect As IniSection = CreateSection(sectionName)
            sect.ValInt64(valueName) = value
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' Unlike the two-argument indexers, these default-section accessors do not call SetDirty
    ''' themselves. The flag is still set through IniSection and the value objects whenever a value
    ''' is created or changed.
    ''' </summary>
    Default Property ValStr(valueName As String) As String Implements IIniFile.ValStr
        Get
            Return DefaultSection.ValStr(valueName)
        End Get
        Set(value As String)
            DefaultSection.ValStr(valueName) = value
        End Set
    End Property

    Property ValInt64(valueName As String) As Int64 Implements IIniFile.ValInt64
        Get
            Return DefaultSection.ValInt64(valueName)
        End Get
        Set(value As Int64)
            DefaultSection.ValInt64(valueName) = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the raw file and ignores the parsed sections. Any error, including a missing file,
    ''' gives "", which looks the same as an empty file.
    ''' </summary>
    Public Function GetAllText() As String Implements IIniFile.GetAllText
        Dim contents As String = ""
        Try
            contents = File.ReadAllText(m_fileName, m_encoding)

        Catch ex As Exception
            contents = ""
        End Try

        Return contents
    End Function
    ''' <summary>
    ''' Replaces the file's raw text, with the same backup-and-restore steps as Save. The in-memory
    ''' sections and the dirty flag are not updated, so they show the old content until Load is
    ''' called.
    ''' </summary>
    Public Function SetAllText(contents As String) As Boolean Implements IIniFile.SetAllText
        Dim sTmp As String = ""
        If File.Exists(m_fileName) Then
            sTmp = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Try
                File.Copy(m_fileName, sTmp)

            Catch ex As Exception
                Return False
            End Try
        End If
        Try

            File.WriteAllText(m_fileName, contents, m_encoding)
        Catch exc As Exception

            If sTmp <> "" Then
                Try
                    File.Delete(m_fileName)
                Catch ex As Exception
                End Try
                Try
                    File.Copy(sTmp, m_fileName)
                Catch ex As Exception
                End Try
                Try
                    File.Delete(sTmp)
                Catch ex As Exception
                End Try

            End If

            Return False

        End Try
        If sTmp <> "" Then
            Try
                File.Delete(sTmp)
            Catch ex As Exception
            End Try
        End If
        Return True
    End Function


End Class

''' <summary>
''' Holds one section's entries, values and comments alike, in a dictionary keyed by value name,
''' with comments under generated keys. Changes are passed to the owning IniFile through SetDirty.
''' </summary>
Public Class IniSection
    Protected m_name As String = ""
    Protected m_iniFile As IniFile
    ''' <summary>
    ''' Counts every comment added to this section, so each gets its own "##CommentN" key; the count
    ''' is never decremented.
    ''' </summary>
    Protected m_commentCnt As Integer = 0
    Protected m_values As Dictionary(Of String, IniValue)

    Sub New(iniFile As IniFile)
        m_iniFile = iniFile
        m_values = New Dictionary(Of String, IniValue)
    End Sub

    ''' <summary>
    ''' Setting the name re-keys this section in the owning file's dictionary through RenameSection,
    ''' which looks it up by the old name.
    ''' </summary>
    Property Name() As String
        Get
            Return Me.m_name
        End Get
        Set(value As String)
            Dim sOldName As String = m_name
            m_name = value
            m_iniFile.RenameSection(sOldName)
        End Set
    End Property

    Public Sub SetDirty()
        m_iniFile.SetDirty()
    End Sub

    ''' <summary>
    ''' Writes "[name]" when asked, then one ToLine per entry, then a trailing blank line between
    ''' sections. Load skips blank lines, so these create no entries on the next read.
    ''' </summary>
    Public Sub WriteToSW(sw As StreamWriter, writeSectionName As Boolean)
        Dim lastWasComment As Boolean = False
        If writeSectionName Then
            sw.WriteLine("[" + m_name + "]")
        End If
        For Each kvp As KeyValuePair(Of String, IniValue) In m_values
            ' The flag is set only when a blank line is written and is cleared on every other
            ' entry. So for comments c1, c2 and c3 in a row, blank lines are written before c1 and
            ' c3.
            If kvp.Value.IsComment And Not lastWasComment Then
                sw.WriteLine("")
                lastWasComment = True
            Else
                lastWasComment = False
            End If
            sw.WriteLine(kvp.Value.ToLine)
        Next
        sw.WriteLine("") 'ie "\n" between sections
    End Sub

    Function ValueExists(valueName As String) As Boolean
        Return m_values.ContainsKey(valueName)
    End Function

    ''' <summary>
    ''' Indexes the dictionary directly, so a missing name throws KeyNotFoundException; callers
    ''' check ValueExists first.
    ''' </summary>
    Function GetValue(ByVal valueName As String) As IniValue
        Return m_values(valueName)
    End Function

    Public ReadOnly Property ValueCount As Integer
        Get
            Return m_values.Count
        End Get
    End Property

    ''' <summary>
    ''' Gets or creates a value. When the name exists, the given value is ignored and the existing
    ''' entry is returned, or Nothing if that entry holds a number instead of a string.
    ''' </summary>
    Function CreateValue(ByVal valueName As String, value As String) As IniValueString
        If ValueExists(valueName) Then
            Return TryCast(GetValue(valueName), IniValueString)
        Else
            Dim iniValue As New IniValueString(Me)
            ' Name is set before Add; its setter calls RenameValue with the old name Nothing,
            ' which returns at once.
            iniValue.Name = valueName
            iniValue.Value = value
            SetDirty()
            m_values.Add(valueName, iniValue)
            Return iniValue
        End If
    End Function

    ''' <summary>
    ''' Does not call SetDirty, so adding only a comment leaves the dirty flag unchanged. The
    ''' counter gives keys ##Comment1, ##Comment2 and so on, which never collide with each other.
    ''' </summary>
    Function CreateComment(text As String) As IniComment
        Dim iniCmt As New IniComment(Me)
        iniCmt.Text = text
        m_commentCnt += 1
        m_values.Add("##Comment" + Me.m_commentCnt.ToString(), iniCmt)
        Return iniCmt
    End Function

    ''' <summary>
    ''' Follows the same get-or-create rule as the string overload; an existing string entry gives
    ''' Nothing.
    ''' </summary>
    Function CreateValue(ByVal valueName As String, value As Long) As IniValueLong
        If ValueExists(valueName) Then
            Return TryCast(GetValue(valueName), IniValueLong)
        Else
            Dim iniValue As New IniValueLong(Me)
            iniValue.Name = valueName
            iniValue.Value = value

            SetDirty()
            m_values.Add(valueName, iniValue)
            Return iniValue
        End If
    End Function

    ''' <summary>
    ''' Called from IniValue.Name: moves the entry from its old key to its current Name. An old name
    ''' that is Nothing or unknown is skipped.
    ''' </summary>
    Sub RenameValue(oldname As String)
        If oldname Is Nothing Then Exit Sub
        If Not Me.m_values.ContainsKey(oldname) Then Exit Sub
        Dim iniVal As IniValue = Me.m_values(oldname)
        Me.m_values.Remove(oldname)
        SetDirty()
        Me.m_values.Add(iniVal.Name, iniVal)

    End Sub
    Sub DeleteValue(valueName As String)
        If ValueExists(valueName) Then
            SetDirty()
            Me.m_values.Remove(valueName)

        End If
    End Sub


    ''' <summary>
    ''' The three overloads are chosen by the declared type of the ByRef argument. The typed ones
    ''' return False both when the name is absent and when it holds the other kind of value; in the
    ''' second case they set the ByRef argument to Nothing.
    ''' </summary>
    Public Function TryGetValObj(valueName As String, ByRef valobj As IniValue) As Boolean
        If ValueExists(valueName) Then
            valobj = Me.GetValue(valueName)
            Return True
        End If
        Return False

    End Function

    Public Function TryGetValObj(valueName As String, ByRef valStr As IniValueString) As Boolean
        If ValueExists(valueName) Then
            Dim valobj As IniValue = Me.m_values.Item(valueName)
            valStr = TryCast(valobj, IniValueString)
            If valStr IsNot Nothing Then
                Return True
            End If
            Return False
        End If
        Return False

    End Function

    Public Function TryGetValObj(valueName As String, ByRef valLong As IniValueLong) As Boolean
        If ValueExists(valueName) Then
            Dim valobj As IniValue = Me.m_values(valueName)
            valLong = TryCast(valobj, IniValueLong)
            If valLong IsNot Nothing Then
                Return True
            End If
            Return False
        End If
        Return False

    End Function

    Default Public Property ValStr(ByVal valueName As String) As String
        Get
            Dim valString As IniValueString = Nothing

            ' A value stored as a number reads as "" here, not as its text; GetValue(name, String)
            ' converts it instead.
            If TryGetValObj(valueName, valString) Then
                Return valString.Value
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            Dim valString As IniValueString = Nothing

            ' A numeric entry with the same name is deleted and replaced by a string entry, so
            ' setting a string always takes effect.
            If TryGetValObj(valueName, valString) Then
                valString.Value = value
            Else
                DeleteValue(valueName)
                CreateValue(valueName, value)
            End If
        End Set
    End Property

    Public Property ValInt64(ByVal valueName As String) As Long
        Get
            Dim valLong As IniValueLong = Nothing

            If TryGetValObj(valueName, valLong) Then
                Return valLong.Value
            End If
            Return 0
        End Get
        Set(ByVal value As Long)
            Dim valLong As IniValueLong = Nothing

            ' Unlike ValStr, an existing string entry is not replaced: when the name holds a
            ' string, the assignment has no effect.
            If TryGetValObj(valueName, valLong) Then
                valLong.Value = value
            ElseIf Not ValueExists(valueName) Then
                CreateValue(valueName, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks for a string first, then for a number converted with ToString. Only when neither
    ''' exists is the default stored as a new string value, which sets the dirty flag, and then
    ''' returned.
    ''' </summary>
    Public Function GetValue(valueName As String, defaultValue As String) As String
        Dim valString As IniValueString = Nothing

        If TryGetValObj(valueName, valString) Then
            Return valString.Value
        End If
        Dim valLong As IniValueLong = Nothing
        If TryGetValObj(valueName, valLong) Then
            Return valLong.Value.ToString()
        End If
        CreateValue(valueName, defaultValue)
        Return defaultValue
    End Function

    ''' <summary>
    ''' When the name holds a string, TryGetValObj fails and CreateValue returns the existing entry.
    ''' So the default is returned and the stored string stays as it was.
    ''' </summary>
    Public Function GetValue(valueName As String, defaultValue As Long) As Long
        Dim valLong As IniValueLong = Nothing

        If TryGetValObj(valueName, valLong) Then
            Return valLong.Value
        End If

        CreateValue(valueName, defaultValue)
        Return defaultValue
    End Function

End Class


''' <summary>
''' Base of every section entry. ToLine gives the text Save writes for the entry, and IsComment lets
''' WriteToSW place blank lines before comments.
''' </summary>
Public MustInherit Class IniValue


    Protected m_name As String
    Protected m_section As IniSection


    Public MustOverride Overloads Function ToLine() As String


    Sub New(sect As IniSection)
        m_section = sect

    End Sub


    Overridable ReadOnly Property IsComment As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Setting the name re-keys the entry in its section through RenameValue, which finds it under
    ''' the old name.
    ''' </summary>
    Property Name() As String
        Get
            Return Me.m_name
        End Get
        Set(value As String)
            Dim sOldName As String = m_name
            m_name = value
            m_section.RenameValue(sOldName)
        End Set
    End Property

    Protected Sub SetDirty()
        m_section.SetDirty()
    End Sub

End Class

Public Class IniValueString
    Inherits IniValue

    Protected m_value As String

    Sub New(sect As IniSection)
        MyBase.New(sect)
    End Sub


    ''' <summary>
    ''' Every assignment sets the dirty flag, even when the new value equals the old one.
    ''' </summary>
    Property Value() As String
        Get
            Return Me.m_value
        End Get
        Set(value As String)
            m_value = value
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' Load trims both sides of the "=", so these spaces do not end up in the stored name or value.
    ''' A string that parses as Int64, such as "42", reloads as IniValueLong, and ValStr then reads
    ''' it as "".
    ''' </summary>
    Overloads Overrides Function ToLine() As String

        Return m_name + " = " + m_value

    End Function

End Class


Public Class IniValueLong
    Inherits IniValue

    Protected m_value As Int64


    Sub New(sect As IniSection)
        MyBase.New(sect)
    End Sub


    Property Value() As Int64
        Get
            Return Me.m_value
        End Get
        Set(value As Int64)
            m_value = value
            SetDirty()
        End Set
    End Property


    ''' <summary>
    ''' Load parses this text back with Int64.TryParse, so the entry reloads as a number.
    ''' </summary>
    Overloads Overrides Function ToLine() As String

        Return m_name + " = " + m_value.ToString

    End Function

End Class


Public Class IniComment
    Inherits IniValue

    Protected m_text As String = ""

    Sub New(sect As IniSection)

        MyBase.New(sect)

    End Sub

    ''' <summary>
    ''' Changing the text does not call SetDirty.
    ''' </summary>
    Property Text() As String
        Get
            Return Me.m_text
        End Get
        Set(value As String)
            m_text = value
        End Set
    End Property

    ''' <summary>
    ''' Only one "#" is added, and Load strips all leading #, ' and space characters. So stored text
    ''' that starts with those characters loses them after a save and reload.
    ''' </summary>
    Overloads Overrides Function ToLine() As String

        Return "#" & m_text

    End Function

    Overrides ReadOnly Property IsComment() As Boolean
        Get
            Return True
        End Get
    End Property

End Class

''' <summary>
''' Client-side IIniFile that passes every call on to an IIniFile object on another host, reached
''' through .NET Remoting over TCP. Open asks a manager object to create a reader and wraps its
''' proxy. Close asks the manager to release the reader, and the wrapper must not be used after
''' that.
''' </summary>
Public Class RemoteConfigFile
    Implements IIniFile

    Protected m_remoteItf As IIniFile
    Protected m_hostname As String
    Protected m_port As Integer
    Protected m_url As String

    ''' <summary>
    ''' Returns Nothing on any failure and writes the exception message to the console. It also
    ''' returns Nothing when CreateIniFileReader returns False.
    ''' </summary>
    Shared Function Open(hostname As String, port As Integer, fileName As String) As RemoteConfigFile
        Dim rcFile As RemoteConfigFile = Nothing
        Try
            Dim mgr As IRemoteConfigManager = GetManager(hostname, port)
            If mgr Is Nothing Then
                Throw New Exception("Connect error")
            End If
            Dim url As String = ""
            If mgr.CreateIniFileReader(url) Then
                Dim inst As IIniFile = TryCast(Activator.GetObject(GetType(IIniFile), "Tcp://" & hostname & ":" & port.ToString() + "/" + url), IIniFile)
                If inst Is Nothing Then
                    Throw New Exception("Connect error")
                End If
                If inst.Load(fileName) Then
                    rcFile = New RemoteConfigFile(inst, hostname, port, url)
                    Return rcFile
                Else
                    ' Hands the reader created above back to the manager before throwing, so a
                    ' failed open does not keep it.
                    mgr.CloseIniFileReader(url)
                    Throw New Exception("File cannot be opened.")
                End If
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Return rcFile
    End Function
    ''' <summary>
    ''' Looks for the manager at the fixed object path "RemoteConfigFile.nrc" on the given host and
    ''' port; any exception gives Nothing.
    ''' </summary>
    Protected Shared Function GetManager(hostname As String, port As Integer) As IRemoteConfigManager
        Try
            Return TryCast(Activator.GetObject(GetType(IRemoteConfigManager), "Tcp://" + hostname + ":" + port.ToString() + "/RemoteConfigFile.nrc"), IRemoteConfigManager)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Sub New(remoteItf As IIniFile, hostname As String, port As Integer, url As String)
        m_remoteItf = remoteItf
        m_hostname = hostname
        m_port = port
        m_url = url
    End Sub

    ''' <summary>
    ''' This and the members below pass calls straight to the remote object, so each one is a remote
    ''' call and its exceptions reach the caller.
    ''' </summary>
    Public Function GetAllText() As String Implements IIniFile.GetAllText
        Return m_remoteItf.GetAllText()
    End Function

    Public Function GetValue(valueName As String, defaultValue As Long) As Long Implements IIniFile.GetValue
        Return m_remoteItf.GetValue(valueName, defaultValue)
    End Function

    Public Function GetValue(sectionName As String, valueName As String, defaultValue As Long) As Long Implements IIniFile.GetValue
        Return m_remoteItf.GetValue(sectionName, valueName, defaultValue)
    End Function


    Public Function GetValue(sectionName As String, valueName As String, defaultValue As String) As String Implements IIniFile.GetValue
        Return m_remoteItf.GetValue(sectionName, valueName, defaultValue)
    End Function
    Public Function GetValue(valueName As String, Optional defaultValue As String = "") As String Implements IIniFile.GetValue
        Return m_remoteItf.GetValue(valueName, defaultValue)
    End Function

    Public Function Load(fileName As String) As Boolean Implements IIniFile.Load
        Return m_remoteItf.Load(fileName)
    End Function

    Public Function Save() As Boolean Implements IIniFile.Save
        Return m_remoteItf.Save()
    End Function

    Public Function SetAllText(text As String) As Boolean Implements IIniFile.SetAllText
        Return m_remoteItf.SetAllText(text)
    End Function
    Public Property ValInt64(valueName As String) As Long Implements IIniFile.ValInt64
        Get
            Return m_remoteItf.ValInt64(valueName)
        End Get
        Set(value As Long)
            m_remoteItf.ValInt64(valueName) = value
        End Set
    End Property

    Public Property ValInt64(sectionName As String, valueName As String) As Long Implements IIniFile.ValInt64
        Get
            Return m_remoteItf.ValInt64(sectionName, valueName)
        End Get
        Set(value As Long)
            m_remoteItf.ValInt64(sectionName, valueName) = value
        End Set
    End Property

    Default Public Property ValStr(valueName As String) As String Implements IIniFile.ValStr
        Get
            Return m_remoteItf.ValStr(valueName)
        End Get
        Set(value As String)
            m_remoteItf.ValStr(valueName) = value
        End Set
    End Property

    Default Public Property ValStr(sectionName As String, valueName As String) As String Implements IIniFile.ValStr
        Get
            Return m_remoteItf.ValStr(sectionName, valueName)
        End Get
        Set(value As String)
            m_remoteItf.ValStr(sectionName, valueName) = value
        End Set
    End Property
    ''' <summary>
    ''' Releases the reader through a newly obtained manager, then clears the fields; after that
    ''' every forwarding member dereferences Nothing. Errors, including a manager that cannot be
    ''' reached, are written to the console and leave the fields unchanged.
    ''' </summary>
    Public Sub Close()
        Try

            Dim mgr As IRemoteConfigManager = GetManager(m_hostname, m_port)
            mgr.CloseIniFileReader(m_url)
            m_remoteItf = Nothing
            m_hostname = Nothing
            ' Assigning Nothing to an Integer sets it to 0.
            m_port = Nothing
            m_url = Nothing


        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub


End Class
