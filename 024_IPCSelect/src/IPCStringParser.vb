''' <summary>
''' Splits a typed classification key into the fifteen parts of a new IPCItem. The constructor sets
''' one rule per part, each either text or numeric with a maximum length; for example, part 4 allows
''' up to 4 digits and part 5 up to 6. CreateItemFromKey first normalises spacing and strips
''' trailing description words. It then scans the characters and fills parts in rule order through
''' SetItemClass.
''' </summary>
Public Class IPCStringParser

  Private meRuleList As Dictionary(Of Int32, ClassRule) = Nothing

  Public Sub New()
    meRuleList = New Dictionary(Of Int32, ClassRule)
    meRuleList.Add(1, New ClassRule(False, 1))
    meRuleList.Add(2, New ClassRule(True, 2))
    meRuleList.Add(3, New ClassRule(False, 1))
    meRuleList.Add(4, New ClassRule(True, 4))
    meRuleList.Add(5, New ClassRule(True, 6))
    meRuleList.Add(6, New ClassRule(False, 1))
    meRuleList.Add(7, New ClassRule(True, 2))
    meRuleList.Add(8, New ClassRule(False, 1))
    meRuleList.Add(9, New ClassRule(True, 2))
    meRuleList.Add(10, New ClassRule(False, 1))
    meRuleList.Add(11, New ClassRule(True, 2))
    meRuleList.Add(12, New ClassRule(False, 1))
    meRuleList.Add(13, New ClassRule(True, 2))
    meRuleList.Add(14, New ClassRule(False, 1))
    meRuleList.Add(15, New ClassRule(False, 1))
  End Sub

  Private Class ClassRule
    Private meMaxLength As Int32 = 0
    Private meIsNumeric As Boolean = False
    Public Sub New(ByVal inIsNumeric As Boolean, ByVal inMaxLength As Int32)
      meMaxLength = inMaxLength
      meIsNumeric = inIsNumeric
    End Sub

    Public ReadOnly Property MaxLength() As Int32
      Get
        Return meMaxLength
      End Get
    End Property

    Public ReadOnly Property IsNumeric() As Boolean
      Get
        Return meIsNumeric
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Turning "/ " into " " and collapsing spaces matters because each non-alphanumeric character
  ''' advances one part. Without it, "33/ 00" would spend "/" on part 5 and the space on part 6,
  ''' landing "00" in part 7.
  ''' </summary>
  Public Function CreateItemFromKey(ByVal key As String) As IPCItem
    key = key.Replace("/ ", " ")
    key = key.Replace("    ", " ")
    key = key.Replace("   ", " ")
    key = key.Replace("  ", " ")
    key = CutDescription(key)
    Dim itm As New IPCItem
    Dim c() As Char = key.ToCharArray
    Dim i As Int32 = 1
    Dim cr As ClassRule = meRuleList(i)
    Dim li As New List(Of Char)
    Dim ok As Boolean = False
    Dim j As Int32 = 0
    ' A character of the wrong kind, or one beyond the maximum length, is retried under the next
    ' rule by stepping j back. For "A01B 33/00": A sets C1, "01" sets C2=1, B sets C3, the space
    ' advances, 33 sets C4, "/" advances, and 00 sets C5=0.
    For j = 0 To c.Length - 1
      If IsValidChar(c(j)) Then
        If (cr.IsNumeric = IsNumeric(c(j))) Then
          li.Add(c(j))
          If li.Count <= cr.MaxLength Then
            SetItemClass(itm, i, New String(li.ToArray))
            ok = True
          Else
            ok = False
            j = j - 1
          End If
        Else
          ok = False
          j = j - 1
        End If
      Else
        ok = False
      End If
      If Not ok Then
        li.Clear()
        i = i + 1
        If Not meRuleList.ContainsKey(i) Then Exit For
        cr = meRuleList(i)
      End If
    Next
    Return itm
  End Function

  Private Sub SetItemClass(ByRef itm As IPCItem, ByVal c As Int32, ByVal val As String)
    If c = 1 Then itm.C1 = val
    If c = 2 Then itm.C2 = Convert.ToInt32(val)
    If c = 3 Then itm.C3 = val
    If c = 4 Then itm.C4 = Convert.ToInt32(val)
    If c = 5 Then itm.C5 = Convert.ToInt32(val)
    If c = 6 Then itm.C6 = val
    If c = 7 Then itm.C7 = Convert.ToInt32(val)
    If c = 8 Then itm.C8 = val
    If c = 9 Then itm.C9 = Convert.ToInt32(val)
    If c = 10 Then itm.C10 = val
    If c = 11 Then itm.C11 = Convert.ToInt32(val)
    If c = 12 Then itm.C12 = val
    If c = 13 Then itm.C13 = Convert.ToInt32(val)
    If c = 14 Then itm.C14 = val
    If c = 15 Then itm.C15 = val
  End Sub

  ''' <summary>
  ''' Keeps the tokens before the first word, so "A01B 33/00 Soil working" becomes "A01B 33/00". A
  ''' leading word gives an empty string, and text with no word comes back unchanged.
  ''' </summary>
  Private Function CutDescription(ByVal inText As String) As String
    Dim ttext As String = inText.Trim
    Dim c() As Char = New Char() {" "}
    Dim parts() As String = ttext.Split(c)
    Dim lastpart As Int32 = -1
    Dim stopp As Boolean = False
    If parts.Length > 0 Then
      Dim i As Int32 = 0
      For i = 0 To parts.Length - 1
        If IsWord(parts(i)) Then
          stopp = True
          Exit For
        Else
          lastpart = i
        End If
      Next
      If stopp Then
        Dim parttext As String = ""
        Dim j As Int32 = 0
        For j = 0 To lastpart
          parttext = parttext & parts(j) & " "
        Next
        Return parttext.Trim
      Else
        Return inText
      End If
    Else
      Return inText
    End If
  End Function

  ''' <summary>
  ''' Two non-digit characters in a row, letters or not, make a word, so "Soil" is one but "A01B"
  ''' and "33/00" are not.
  ''' </summary>
  Private Function IsWord(ByVal inWord As String) As Boolean
    Dim c() As Char = inWord.Trim.ToCharArray
    Dim numCount As Int32 = 0
    Dim found As Boolean = False
    For i As Int32 = 0 To c.Length - 1
      If IsNumeric(c(i)) Then
        numCount = 0
      Else
        numCount = numCount + 1
        If numCount > 1 Then
          found = True
          Exit For
        End If
      End If
    Next
    Return found
  End Function

  Private Function IsNumeric(ByVal c As Char) As Boolean
    Return (Convert.ToInt32(c) >= 48 And Convert.ToInt32(c) <= 57)
  End Function

  Private Function IsValidChar(ByVal c As Char) As Boolean
    Dim n As Int32 = Convert.ToInt32(c)
    If (n >= 48 And n <= 57 Or n >= 65 And n <= 90 Or n >= 97 And n <= 122) Then
      Return True
    End If
    Return False
  End Function

End Class
