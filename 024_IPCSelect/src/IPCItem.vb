''' <summary>
''' Holds one classification entry: an id, a parent id, its text, a type flag, and the key split
''' into fifteen positional parts C1 to C15. Text parts use "-" for an absent part and numeric parts
''' use -1. GetKey rebuilds a key string from these parts. GetLink fills one of two URL templates
''' with a number built from the parts, choosing the template by the IPC or ECLA flag in Type.
''' GetShortName cuts the entry text before its first pair of adjacent letters, which leaves the
''' leading key.
''' </summary>
Public Class IPCItem

    Const depatisLink As String = _
      "http://depatisnet.dpma.de/ipc/ipc.do?s=%DEPATISNO%&l=%LNG%#%DEPATISNO%"

    ''' <summary>
    ''' GetLink replaces %LNG% with the language code, so the default "EN" produces a locale value
    ''' of EN_EP.
    ''' </summary>
    Const espacenet As String = _
      "http://worldwide.espacenet.com/eclasrch?classification=ecla&locale=%LNG%_EP&ECLA=%ECLANO%"

    Public Id As Integer = 0
    Public ParId As Integer = 0
    Public Text As String = ""
    Public [Type] As IPCItemType = IPCItemType.IPC
    ''' <summary>
    ''' GetKey and GetLink treat these default values ("-" and -1) as an absent part.
    ''' </summary>
    Public C1 As String = "-"
    Public C2 As Int32 = -1
    Public C3 As String = "-"
    Public C4 As Int32 = -1
    Public C5 As Int32 = -1
    Public C6 As String = "-"
    Public C7 As Int32 = -1
    Public C8 As String = "-"
    Public C9 As Int32 = -1
    Public C10 As String = "-"
    Public C11 As Int32 = -1
    Public C12 As String = "-"
    Public C13 As Int32 = -1
    Public C14 As String = "-"
    Public C15 As String = "-"
    Public Level As Int32 = -1
    Public JumperLength As Int32 = 0
    Public KeyLength As Int32 = 0
    Public JumperPosition1 As Int32 = 0
    Public KeyPosition1 As Int32 = 0
    Public JumperPosition2 As Int32 = 0
    Public KeyPosition2 As Int32 = 0

    Public ChildList As List(Of Int32) = New List(Of Int32)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' c is either empty, which keeps every default, or holds at least 15 values in part order.
    ''' Values are converted implicitly, so slots 2, 4, 5, 7, 9, 11 and 13 must convert to Int32.
    ''' </summary>
    Public Sub New(ByVal inId As Int32, ByVal inParId As Int32, ByVal inText As String, _
                   ByVal inType As IPCItemType, ByVal c() As Object)
      Id = inId
      ParId = inParId
      Text = inText
      [Type] = inType
      If c.Length > 0 Then
        C1 = c(0)
        C2 = c(1)
        C3 = c(2)
        C4 = c(3)
        C5 = c(4)
        C6 = c(5)
        C7 = c(6)
        C8 = c(7)
        C9 = c(8)
        C10 = c(9)
        C11 = c(10)
        C12 = c(11)
        C13 = c(12)
        C14 = c(13)
        C15 = c(14)

      End If
    End Sub

    Public Function GetKey() As String
      Return Me.GetKey(False)
    End Function

    ''' <summary>
    ''' Walks parts 1 to 15 and stops at the first absent one: "-" or empty for text, -1 for a
    ''' number, and also 0 for C2 or C4. For example, with C1=A, C2=1, C3=B, C4=33, C5=0 and C6="-",
    ''' formatted gives "A01B 33/ 00" and unformatted gives "A1B33/00". C2 is padded only when
    ''' formatted, but C5 is always padded to two digits.
    ''' </summary>
    Public Function GetKey(ByVal formatted As Boolean) As String
      Dim key As String = ""
      For i As Integer = 1 To 15

        Dim str As String = ""
        If i = 2 Or i = 4 Or i = 5 Or i = 7 Or i = 9 Or i = 11 Or i = 13 Then
          Dim nr As Int32 = -1
          If i = 2 Then nr = Me.C2
          If i = 4 Then nr = Me.C4
          If i = 5 Then nr = Me.C5
          If i = 7 Then nr = Me.C7
          If i = 9 Then nr = Me.C9
          If i = 11 Then nr = Me.C11
          If i = 13 Then nr = Me.C13
          If nr = -1 Or ((i = 2 Or i = 4) And nr = 0) Then
            Exit For
          End If
          str = nr.ToString
        Else
          Dim txt As String = ""
          If i = 1 Then txt = Me.C1
          If i = 3 Then txt = Me.C3
          If i = 6 Then txt = Me.C6
          If i = 8 Then txt = Me.C8
          If i = 10 Then txt = Me.C10
          If i = 12 Then txt = Me.C12
          If i = 14 Then txt = Me.C14
          If i = 15 Then txt = Me.C15
          If txt = "-" Or txt = "" Then
            Exit For
          End If
          str = txt
        End If
        If (i = 5) Or (i = 2 And formatted) Then
          If str.Length < 2 Then str = StrDup(2 - str.Length, "0") & str
        End If
        If formatted Then
          If (i = 4) Then key = key & " "
          If (i = 5) Then key = key & "/ "
          If (i = 7) Then key = key & " "
          If (i = 9) Then key = key & " "
          If (i = 10) Then key = key & " "
          If (i = 11) Then key = key & " "
          If (i = 12) Then key = key & " "
          If (i = 14) Then key = key & " "
        Else
          If (i = 5) Then key = key & "/"
        End If
        key = key & str

      Next

      Return key
    End Function


    ''' <summary>
    ''' IPC is tested first, so an item with both flags gets the first template, and an item with
    ''' neither flag yields an empty string.
    ''' </summary>
    Public Function GetLink(Optional ByVal lng As String = "EN") As String
      If ((Me.Type And IPCItemType.IPC) = IPCItemType.IPC) Then
        Dim nr As New System.Text.StringBuilder("")
        ' The number is C1, C2 left-padded to 2, C3, C4 left-padded to 4, and C5 right-padded to
        ' 6. For example, A,1,B,33,0 gives A01B0033000000. A part longer than its width makes
        ' FillWithZeros throw.
        nr.Append(Me.C1)
        If Me.C2 <> -1 Then nr.Append(FillWithZeros(Me.C2.ToString, 2, True))
        nr.Append(ReturnEmptyIfNull(Me.C3))
        If Me.C4 <> -1 Then nr.Append(FillWithZeros(Me.C4, 4, True))
        If Me.C5 <> -1 Then nr.Append(FillWithZeros(Me.C5, 6, False))

        Dim link As String = depatisLink
        link = link.Replace("%DEPATISNO%", nr.ToString)
        link = link.Replace("%LNG%", lng)
        Return link
      End If

      If ((Me.Type And IPCItemType.ECLA) = IPCItemType.ECLA) Then
        Dim nr As New System.Text.StringBuilder("")
        ' C4 stays unpadded, and parts 5 to 15 follow "/" only when C5 is present. Absent parts
        ' are skipped rather than ending the number, so A,1,B,33,0 gives A01B33/0.
        nr.Append(Me.C1)
        If Me.C2 <> -1 Then nr.Append(FillWithZeros(Me.C2.ToString, 2, True))
        nr.Append(ReturnEmptyIfNull(Me.C3))
        nr.Append(ReturnEmptyIfminusOne(Me.C4))
        If Me.C5 <> -1 Then
          nr.Append("/")
          nr.Append(ReturnEmptyIfminusOne(Me.C5))
          nr.Append(ReturnEmptyIfNull(Me.C6))
          nr.Append(ReturnEmptyIfminusOne(Me.C7))
          nr.Append(ReturnEmptyIfNull(Me.C8))
          nr.Append(ReturnEmptyIfminusOne(Me.C9))
          nr.Append(ReturnEmptyIfNull(Me.C10))
          nr.Append(ReturnEmptyIfminusOne(Me.C11))
          nr.Append(ReturnEmptyIfNull(Me.C12))
          nr.Append(ReturnEmptyIfminusOne(Me.C13))
          nr.Append(ReturnEmptyIfNull(Me.C14))
          nr.Append(ReturnEmptyIfNull(Me.C15))
        End If

        Dim link As String = espacenet
        link = link.Replace("%ECLANO%", nr.ToString)
        link = link.Replace("%LNG%", lng)
        Return link
      End If
      Return ""
    End Function

    ''' <summary>
    ''' Pads with "0" up to cnt characters on the chosen side. A string of exactly cnt is returned
    ''' as is, and a longer one raises InvalidOperationException.
    ''' </summary>
    Protected Function FillWithZeros(ByVal str As String, ByVal cnt As Int32, ByVal fillFromLeft As Boolean) As String
      Dim z As Int32 = cnt - str.Length
      If z < 0 Then
        Throw New InvalidOperationException("String " & str & " is Int64er than " & cnt.ToString)
      End If
      Dim ret As String = str
      For i As Integer = 1 To z
        If fillFromLeft Then
          ret = "0" & ret
        Else
          ret = ret & "0"
        End If
      Next
      Return ret
    End Function

    Protected Function ReturnEmptyIfNull(ByVal str As String) As String
      If String.IsNullOrEmpty(str) Then Return ""
      If (str = "-") Then Return ""
      Return str
    End Function

    Protected Function ReturnEmptyIfminusOne(ByVal i As Int32) As String
      If i = -1 Then Return ""
      Return i.ToString
    End Function

    Public Function GetShortName() As String
      Return GetShortNameS(Me.Text)
    End Function

    ''' <summary>
    ''' "A01B 33/00 Soil working" has its first letter pair at index 11, so it is cut to "A01B 33/00
    ''' " and then trimmed. When the pair sits at index 0, or there is none, the whole text is kept.
    ''' </summary>
    Public Shared Function GetShortNameS(ByVal inText As String) As String
      Dim i As Int32 = GetTextStartS(inText)
      Dim ret As String = inText
      If i > 0 Then
        ret = inText.Substring(0, i)
      End If
      ret = ret.Replace("    ", " ")
      ret = ret.Replace("   ", " ")
      ret = ret.Replace("  ", " ")
      ret = ret.Replace(" ", " ")
      Return ret.Trim
    End Function

    ''' <summary>
    ''' Only ASCII A-Z and a-z count as letters, so digits, spaces and "/" break a pair. A result of
    ''' 0 means either a pair at the start, no pair at all, or a text shorter than 2.
    ''' </summary>
    Private Shared Function GetTextStartS(ByVal inText As String) As Int32
      If inText.Length < 2 Then
        Return 0
      End If
      Dim c() As Char = inText.ToCharArray
      Dim i, ti1, ti2 As Int32
      For i = 0 To c.Length - 2
        ti1 = Convert.ToInt32(c(i))
        ti2 = Convert.ToInt32(c(i + 1))
        If ((ti1 >= 65 And ti1 <= 90) Or (ti1 >= 97 And ti1 <= 122)) And _
           ((ti2 >= 65 And ti2 <= 90) Or (ti2 >= 97 And ti2 <= 122)) Then
          Return i
        End If
      Next
      Return 0
    End Function

  End Class
