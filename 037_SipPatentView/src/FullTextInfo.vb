''' <summary>
''' Keeps at most one FullTextSection per FullTextType and presents them to the renderer as six
''' ordered slots. SetText fills or updates a section and substitutes a localized placeholder for
''' empty text. SetLG and the expanded methods adjust fields on sections, and ClearFullText blanks
''' texts while keeping the sections themselves. Count and GetSection together define the display
''' order that FullTextHandler walks.
''' </summary>
Public Class FullTextInfo
    Private TextList As New Dictionary(Of FullTextType, FullTextSection)

    Public Sub SetText(ByVal inText As String, ByVal t As FullTextType)
        SetText(inText, "", t)
    End Sub

    ''' <summary>
    ''' Empty or whitespace text marks the section gray and stores the "not available" text, or
    ''' "no"/"kein" plus the corporate-abstract label for comments. An existing section is
    ''' overwritten by empty input only when its text is blank or still "Loading . . .", so a loaded
    ''' text survives a later empty result.
    ''' </summary>
    Public Sub SetText(ByVal inText As String, ByVal orgDocNo As String, ByVal t As FullTextType)
        Dim len As Integer = inText.Trim.Length
        Dim unavailableText As String = ""
        Dim makeGray As Boolean = False

        If len = 0 Then
            makeGray = True
        End If

        If t = FullTextType.Comment Then
            unavailableText = CStr(IIf(LngSelect.LocalisationDb.SelectedLng.ToUpper = "DE", "kein ", "no ") + LngSelect.ExtendedInterface.CorporateAbstract)
        Else
            unavailableText = LngSelect.ExtendedInterface.NotAvailable
        End If

        If TextList.ContainsKey(t) Then
            If len > 0 Then
                TextList.Item(t).Text = inText
                TextList.Item(t).OrgDocNo = orgDocNo
                TextList.Item(t).MakeGray = makeGray
            ElseIf TextList.Item(t).Text.Trim.Length = 0 Or TextList.Item(t).Text.Equals("Loading . . .") Then
                TextList.Item(t).Text = unavailableText
                TextList.Item(t).OrgDocNo = ""
                TextList.Item(t).MakeGray = makeGray
            End If
        Else
            If len = 0 Then
                inText = unavailableText
                orgDocNo = ""
            End If
            TextList.Add(t, New FullTextSection(inText, orgDocNo, t, makeGray))
        End If
    End Sub

    Public Function GetText(ByVal t As FullTextType) As String
        If TextList.ContainsKey(t) Then
            Return TextList.Item(t).Text
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Creates an empty, non-gray section when none exists, so a language can be set before the
    ''' text arrives.
    ''' </summary>
    Public Sub SetLG(ByVal lg As String, ByVal t As FullTextType)
        If Not TextList.ContainsKey(t) Then
            TextList.Add(t, New FullTextSection("", "", t, False))
        End If
        TextList.Item(t).LG = lg
    End Sub
    Public Function GetLG(ByVal t As FullTextType) As String
        If TextList.ContainsKey(t) Then
            Return TextList.Item(t).LG
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Types without a section are ignored. For a title, the getter keeps reporting expanded
    ''' whatever value is stored.
    ''' </summary>
    Public Sub SwitchExpanded(ByVal t As FullTextType)
        If TextList.ContainsKey(t) Then
            SetExpanded(t, Not TextList.Item(t).Expanded)
        End If
    End Sub

    Public Sub SetExpanded(ByVal t As FullTextType, ByVal isExpanded As Boolean)
        If TextList.ContainsKey(t) Then
            TextList.Item(t).Expanded = isExpanded
        End If

    End Sub

    Public Function GetExpanded(ByVal t As FullTextType) As Boolean
        If TextList.ContainsKey(t) Then
            Return TextList.Item(t).Expanded
        End If
        Return False
    End Function


    ''' <summary>
    ''' Sections stay in the dictionary, so language and expanded state survive. Passing True keeps
    ''' the family text.
    ''' </summary>
    Public Sub ClearFullText(ByVal excludeFamText As Boolean)
        For Each ft As FullTextSection In TextList.Values
            If excludeFamText And ft.Type = FullTextType.Family Then
                ' nothing
            Else
                ft.Text = ""
            End If
        Next
    End Sub
    ''' <summary>
    ''' Matches the six indexes that GetSection maps.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return 6
        End Get
    End Property

    Public Function Contains(ByVal idx As Integer) As Boolean
        Return (GetSection(idx) IsNot Nothing)
    End Function

    ''' <summary>
    ''' Index 1 maps to title, 2 to family, 3 to comment, 4 to abstract, 5 to claims and 6 to
    ''' description. Any other index maps to None and returns Nothing unless a None section was
    ''' stored.
    ''' </summary>
    Public Function GetSection(ByVal idx As Integer) As FullTextSection
        Dim t As FullTextType = FullTextType.None

        If idx = 1 Then t = FullTextType.Title
        If idx = 2 Then t = FullTextType.Family
        If idx = 3 Then t = FullTextType.Comment
        If idx = 4 Then t = FullTextType.Abstract
        If idx = 5 Then t = FullTextType.Claims
        If idx = 6 Then t = FullTextType.Description

        If TextList.ContainsKey(t) Then
            Return TextList.Item(t)
        End If
        Return Nothing

    End Function
End Class
