' Keeps a named stop-word list that is stored as a file through the SipDataFile base and written
' as XML by Manager, using an "info" table for list settings and a "stopwords" table with one row
' per word. In a mixed list each word carries its own project flag. Otherwise one list-wide
' IsProject value is saved once and copied onto every word at load. Name, IsProject and the add,
' remove and merge methods call SetDirty. Save writes the whole file, clears the dirty flag and,
' for a default list, records the file path in the options.
Imports IxsaLix.Data.XML

Public Class SubWordList
    Inherits IxsaLix.SipDataFile

    Protected m_name As String
    Protected m_swList As New List(Of Stopword)
    Protected m_isProject As Boolean
    Protected m_isMixed As Boolean
    ''' <summary>
    ''' Defaults to True, so Save updates the stored default path unless a caller clears this first.
    ''' </summary>
    Protected m_isDefault As Boolean = True


    Public Sub New()
        MyBase.New()
        ' A new list starts clean, so only later edits through the dirtying members mark it
        ' changed.
        MyBase.m_isDirty = False
        MyBase.m_autosave = True
    End Sub

    Property Name As String
        Get
            Return m_name
        End Get
        Set(value As String)
            m_name = value
            SetDirty()
        End Set
    End Property

    Property IsProjectGlobalMix As Boolean
        Get
            Return m_isMixed
        End Get
        Set(value As Boolean)
            m_isMixed = value
        End Set
    End Property

    Public Property IsDefault As Boolean
        Get
            Return m_isDefault
        End Get
        Set(value As Boolean)
            m_isDefault = value
        End Set
    End Property

    Public Sub AddStopWord(sw As Stopword)
        m_swList.Add(sw)
        SetDirty()
    End Sub

    Public Sub RemoveStopword(sw As Stopword)
        m_swList.Remove(sw)
        SetDirty()
    End Sub

    ''' <summary>
    ''' An empty or Nothing lng copies every word. Otherwise the match is exact and case-sensitive;
    ''' Load lower-cases each Lng, so a filter like "EN" finds nothing in a loaded list. The same
    ''' Stopword objects are appended, not copies.
    ''' </summary>
    Public Sub CopyStopwords(list As List(Of Stopword), lng As String)
        If String.IsNullOrEmpty(lng) Then
            For Each sw As Stopword In m_swList
                list.Add(sw)
            Next
        Else
            For Each sw As Stopword In m_swList
                If sw.Lng = lng Then
                    list.Add(sw)
                End If
            Next
        End If
    End Sub

    Property IsProject As Boolean
        Get
            Return m_isProject
        End Get
        Set(value As Boolean)
            m_isProject = value
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' Clears m_swList and fills it from the file, so loading twice does not duplicate words.
    ''' </summary>
    Public Overrides Sub Load()
        Dim xml As String = System.IO.File.ReadAllText(m_fileName, System.Text.Encoding.UTF8)
        Dim xmlMan As New Manager(xml)
        ' The list is cleared before any table is read, so a file without a "stopwords" table
        ' leaves the list empty.
        m_swList.Clear()
        If xmlMan.SetTable("info") Then
            m_name = xmlMan.ValStr("name")
            m_isMixed = xmlMan.ValBool("isMix")
            ' A mixed list is marked as project-level as a whole, while each word's own flag comes
            ' from its "isproj" field below.
            If Not m_isMixed Then
                m_isProject = xmlMan.ValBool("isProject")
            Else
                m_isProject = True
            End If
        End If
        If xmlMan.SetTable("stopwords") Then
            Do Until xmlMan.EOF
                Dim lng As String = xmlMan.ValStr("lng")
                Dim word As String = xmlMan.ValStr("word")

                Dim sw As New Stopword()
                ' Language tags are lower-cased on load, but the word text is kept as written.
                sw.Lng = lng.ToLower()
                sw.StopWord = word
                If m_isMixed Then
                    sw.IsProject = xmlMan.ValBool("isproj")
                Else
                    sw.IsProject = m_isProject
                End If
                m_swList.Add(sw)

                xmlMan.MoveNext()
            Loop

        End If
    End Sub

    Public Overrides Sub Save()
        Dim xmlMan As New Manager()
        If xmlMan.AddTable("info") Then
            xmlMan.AddField("name")
            xmlMan.AddField("isMix")
            ' The "isProject" field is written only for non-mixed lists, which matches Load
            ' reading it only in that case.
            If Not m_isMixed Then
                xmlMan.AddField("isProject")
            End If
            xmlMan.AddNew()
            xmlMan.ValStr("name") = m_name
            xmlMan.ValBool("isMix") = m_isMixed
            If Not m_isMixed Then
                xmlMan.ValBool("isProject") = m_isProject
            End If
        End If
        If xmlMan.AddTable("stopwords") Then
            xmlMan.AddField("lng")
            xmlMan.AddField("word")
            ' Per-word "isproj" values are stored only in mixed lists. In a non-mixed list Load
            ' gives every word the list-wide flag, so a word whose own flag differs is not kept as
            ' it was.
            If m_isMixed Then
                xmlMan.AddField("isproj")
            End If

            For Each sw As Stopword In m_swList
                xmlMan.AddNew()
                xmlMan.ValStr("lng") = sw.Lng
                xmlMan.ValStr("word") = sw.StopWord
                If m_isMixed Then
                    xmlMan.ValBool("isproj") = sw.IsProject
                End If
            Next
        End If

        ' The file is overwritten as a whole in UTF-8, the same encoding Load reads.
        System.IO.File.WriteAllText(m_fileName, xmlMan.ToString(), System.Text.Encoding.UTF8)
        MyBase.m_isDirty = False

        ' A project list stores its path as the project stop-word file and any other list as the
        ' global one. This happens on every Save while IsDefault is True.
        If m_isDefault Then
            If m_isProject Then
                INavOptions.ExtendedInterface.Default.StopWordFileProject = MyBase.m_fileName
            Else
                INavOptions.ExtendedInterface.Default.StopWordFileGlobal = MyBase.m_fileName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies all words from lst whatever their IsProject flag, unlike AddStopWords, and does not
    ''' check for duplicates.
    ''' </summary>
    Public Sub InsertList(lst As SubWordList)

        Dim list As New List(Of Stopword)
        lst.CopyStopwords(list, "")
        For Each sw As Stopword In list
            m_swList.Add(sw)
        Next
        SetDirty()
    End Sub

    Public Sub AddStopWords(lst As SubWordList)
        ' Reads the other list's protected field directly and takes only words whose project flag
        ' equals this list's own flag. For example, a global list (IsProject False) skips project
        ' words.
        For Each sw As Stopword In lst.m_swList
            If sw.IsProject = Me.m_isProject Then
                Me.m_swList.Add(sw)
            End If
        Next
        SetDirty()
    End Sub
    Public Sub AddStopWords(lst As List(Of Stopword))
        For Each sw As Stopword In lst
            If sw.IsProject = Me.m_isProject Then
                Me.m_swList.Add(sw)
            End If
        Next
        SetDirty()
    End Sub

End Class
