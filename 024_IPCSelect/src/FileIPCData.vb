' Loads a tree of IPCItem records from the sgtterm table, writes it to a binary lookup file, and
' later answers queries against that file by id, by key prefix, or by full scan. The file starts
' with a 16-byte header of four Int32 end offsets, each the inclusive last byte of a section. Then
' come four contiguous sections in this order: id jump index, id index, key jump index and key
' index, followed by the data records. Writing needs OpenForWrite and then CreateList. Reading
' needs OpenFile, and every public lookup first reloads the header through SetIndexPositions. All
' file reads go through GetValue, which serializes access to the one shared FileStream with
' meMutex.
Imports System.Threading
Imports IxsaLix.Threading
Imports IxsaLix.Data.Database
Imports IxsaLix.Diagnostics
Public Class FileIPCData
    ''' <summary>
    ''' Raised by GetAllItems once for each record that passes the search filter, before it is added
    ''' to the result.
    ''' </summary>
    Public Event ItemFound(ByVal itm As IPCItem)
    ''' <summary>
    ''' Raised by GetItem when a search string is given; a handler that sets isTreated decides the
    ''' match itself through isMatch, otherwise a case-insensitive substring test on Text is used.
    ''' </summary>
    Public Event ItemComparison(ByVal searchString As String, ByVal itm As IPCItem, _
                                ByRef isMatch As Boolean, ByRef isTreated As Boolean)
    ''' <summary>
    ''' Raised before each record in GetAllItems with the 1-based record number and the total; a
    ''' handler setting cancel to True stops the scan.
    ''' </summary>
    Public Event Progress(ByVal act As Long, ByVal max As Long, ByRef cancel As Boolean)

    ''' <summary>
    ''' Byte offsets of the four header slots; each holds the inclusive end offset of one index
    ''' section, written by CreateIdIndex and CreateKeyIndex and read by SetIndexPositions.
    ''' </summary>
    Private Const JumpIndex1EndPos As Integer = 0
    Private Const Index1EndPos As Integer = 4
    Private Const JumpIndex2EndPos As Integer = 8
    Private Const Index2EndPos As Integer = 12
    Private Const BYTE_LENGTH_SIZE As Integer = 1

    Private meFileStream As IO.FileStream = Nothing
    ''' <summary>
    ''' Each of these four arrays holds {start, inclusive end} byte offsets of one section and is
    ''' filled by SetIndexPositions.
    ''' </summary>
    Private meJumpIdx1() As Integer = {}
    Private meJumpIdx2() As Integer = {}
    Private meIdx1() As Integer = {}
    Private meIdx2() As Integer = {}
    ''' <summary>
    ''' Held by GetValue around every seek-and-read so concurrent callers don't interleave Position
    ''' and Read on meFileStream.
    ''' </summary>
    Private meMutex As New System.Threading.Mutex
    ''' <summary>
    ''' Every loaded item by id, including the synthetic root 100000; ChildList and Level are filled
    ''' in from this map.
    ''' </summary>
    Private meItemList As New Dictionary(Of Integer, IPCItem)
    ''' <summary>
    ''' Used as a list: key is insertion index, value is item id in ascending id order, with the
    ''' root at index 0.
    ''' </summary>
    Private meSortedIdList As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Insertion index to item id in c1..c15 sort order; the root is not in this list, so it gets
    ''' no key-index entry.
    ''' </summary>
    Private meSortedKeyList As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Write buffer created by OpenForWrite; CreateList appends to it and patches earlier
    ''' placeholders through SetValue.
    ''' </summary>
    Private meBuffer As FileByteStream
    Private meFilePath As String = ""
    Private meIPCSelectPath As String = ""

#Region "Create IPC List"
    ''' <summary>
    ''' Builds meItemList and both ordering lists from the database, then links children to parents
    ''' and assigns tree levels. The root is added before connecting, so it exists even when the
    ''' connection fails. A duplicate id in the table makes Dictionary.Add throw.
    ''' </summary>
    Public Sub CreateIPCList(ByVal inIPCSelectPath As String)
        Dim read As New Connector
        Dim err As Exception
        Dim rs As RecordSet = Nothing
        Dim s As String = ""
        Dim newItem As IPCItem

        'set initial item with id = 100000
        newItem = New IPCItem(100000, 0, "IPC", IPCItemType.IPC, {})
        meSortedIdList.Add(meSortedIdList.Count, newItem.Id)
        meItemList.Add(newItem.Id, newItem)

        err = Nothing
        meIPCSelectPath = inIPCSelectPath
        ' On failure the error, if any, is shown and the lists keep only the root item.
        If read.Connect(inIPCSelectPath, "", True, err) = False Then
            If err IsNot Nothing Then
                MsgBox(err.Message)
            End If
            Exit Sub
        End If

        ' Pass 1 reads rows in id order and creates the items. Pass 2 reads the same rows in
        ' classification-column order and keeps only their ids, because the key index must be
        ' written in that order.
        For i As Integer = 1 To 2
            s = "select id, parid, txt, c1, c2, c3, c4, c5, c6, c7, c8, c9, c10," & _
                                 " c11, c12, c13, c14, c15, isIpc, isEcla, isIco, isCPC from sgtterm"
            If i = 1 Then
                s &= " order by id"
            Else
                s &= " order by c1, c2, c3, c4, c5, c6, c7, c8, c9, c10, c11, c12, c13, c14, c15"
            End If
            rs = read.GetRecordSet(s)
            While rs.ReadNext
                newItem = New IPCItem(rs.ValNum("id"), rs.ValNum("parid"), rs.ValStr("txt"), GetIPCType(rs), GetCLst(rs))
                If i = 1 Then
                    meSortedIdList.Add(meSortedIdList.Count, newItem.Id)
                    meItemList.Add(newItem.Id, newItem)
                Else
                    meSortedKeyList.Add(meSortedKeyList.Count, newItem.Id)
                End If
            End While
        Next
        read.Close()

        'get all the childs
        For Each itm As IPCItem In meItemList.Values
            ' Parents not present in meItemList are ignored, so such an item is never linked into
            ' the tree and SetItemLevel never reaches it.
            If meItemList.ContainsKey(itm.ParId) Then
                If meItemList(itm.ParId).ChildList.Contains(itm.Id) = False Then
                    meItemList(itm.ParId).ChildList.Add(itm.Id)
                End If
            End If
        Next

        'set level
        SetItemLevel(meItemList(100000), 0)
    End Sub

    ''' <summary>
    ''' Writes each loaded item's GetKey(False) back into the ipckey column inside one transaction.
    ''' It needs CreateIPCList to have run first, for the path and the items; rows whose id is not
    ''' loaded are left unchanged.
    ''' </summary>
    Public Sub UpdateIpcKey()
        Dim read As New Connector
        Dim rs As RecordSet = Nothing

        read.Connect(meIPCSelectPath)
        rs = read.GetRecordSet("select id, ipckey from SgtTerm")
        read.BeginTransaction()

        While rs.ReadNext
            If meItemList.ContainsKey(rs.ValNum("id")) Then
                rs.ValStr("ipckey") = meItemList(rs.ValNum("id")).GetKey(False)
            End If
        End While
        rs.Update()
        read.CommitTransaction()
    End Sub

    ''' <summary>
    ''' Assigns levels depth-first: the item gets lvl and each known child gets lvl + 1, so from the
    ''' root at 0 a grandchild ends at 2.
    ''' </summary>
    Private Sub SetItemLevel(ByVal itm As IPCItem, ByVal lvl As Integer)
        Dim iVal As Integer

        'set level
        itm.Level = lvl

        'set level for the childs
        For Each iVal In itm.ChildList
            If meItemList.ContainsKey(iVal) Then SetItemLevel(meItemList.Item(iVal), lvl + 1)
        Next
    End Sub

    ''' <summary>
    ''' Returns a 15-element array for columns c1..c15. Positions 1, 3, 4, 6, 8, 10 and 12 hold
    ''' integers and the rest hold strings, which is the same layout GetItem decodes.
    ''' </summary>
    Public Shared Function GetCLst(ByVal rs As RecordSet) As Object
        Dim arr(14) As Object

        arr(0) = GetCValue(rs, "c1")
        arr(1) = GetCValue(rs, "c2")
        arr(2) = GetCValue(rs, "c3")
        arr(3) = GetCValue(rs, "c4")
        arr(4) = GetCValue(rs, "c5")
        arr(5) = GetCValue(rs, "c6")
        arr(6) = GetCValue(rs, "c7")
        arr(7) = GetCValue(rs, "c8")
        arr(8) = GetCValue(rs, "c9")
        arr(9) = GetCValue(rs, "c10")
        arr(10) = GetCValue(rs, "c11")
        arr(11) = GetCValue(rs, "c12")
        arr(12) = GetCValue(rs, "c13")
        arr(13) = GetCValue(rs, "c14")
        arr(14) = GetCValue(rs, "c15")
        Return arr
    End Function

    ''' <summary>
    ''' The numeric columns turn "-" into -1. For c2 and c4 only, a value of 0 also becomes -1, so
    ''' c2 = 0 yields -1 while c5 = 0 stays 0.
    ''' </summary>
    Private Shared Function GetCValue(ByVal rs As RecordSet, ByVal n As String) As Object
        Dim val As Integer

        Select Case n
            Case "c2", "c4", "c5", "c7", "c9", "c11", "c13"
                If rs.ValStr(n) = "-" Then
                    Return -1
                Else
                    val = rs.ValNum(n)
                    If val = 0 And (n = "c2" Or n = "c4") Then Return -1
                    Return val
                End If
            Case Else
                Return rs.ValStr(n)
        End Select
    End Function

    ''' <summary>
    ''' Starts from NONE and adds the enum value of each flag column that is true; isIpc and isIco
    ''' both true gives IPC + Ico.
    ''' </summary>
    Public Shared Function GetIPCType(ByVal rs As RecordSet) As IPCItemType
        Dim itemType As IPCItemType = IPCItemType.NONE

        If rs.ValBool("isIpc") Then itemType += IPCItemType.IPC
        If rs.ValBool("isEcla") Then itemType += IPCItemType.Ecla
        If rs.ValBool("isIco") Then itemType += IPCItemType.Ico
        If rs.ValBool("isCPC") Then itemType += IPCItemType.Cpc
        Return itemType
    End Function

    ''' <summary>
    ''' Converts each character to one byte. En and em dashes become '-', the left single quote
    ''' becomes '`', the right single quote becomes byte 180, and curly double quotes become '"'.
    ''' Any other character above 255 makes Convert.ToByte throw an OverflowException, which aborts
    ''' the write.
    ''' </summary>
    Private Function StringToByte(ByVal ch() As Char) As Byte()
        Dim bte() As Byte

        ReDim bte(ch.Length - 1)
        For i As Integer = 0 To ch.Length - 1
            If Convert.ToInt32(ch(i)) = 8211 Then
                bte(i) = Convert.ToByte(Convert.ToChar(45))
            ElseIf Convert.ToInt32(ch(i)) = 8217 Then
                bte(i) = Convert.ToByte(Convert.ToChar(180))
            ElseIf Convert.ToInt32(ch(i)) = 8216 Then
                bte(i) = Convert.ToByte(Convert.ToChar(96))
            ElseIf Convert.ToInt32(ch(i)) = 8212 Then
                bte(i) = Convert.ToByte(Convert.ToChar(45))
            ElseIf Convert.ToInt32(ch(i)) = 8220 Then
                bte(i) = Convert.ToByte(Convert.ToChar(34))
            ElseIf Convert.ToInt32(ch(i)) = 8221 Then
                bte(i) = Convert.ToByte(Convert.ToChar(34))
            Else
                bte(i) = Convert.ToByte(ch(i))
            End If
        Next
        Return bte
    End Function

    ''' <summary>
    ''' Inverse of StringToByte: each byte becomes the character with the same code, 0 to 255.
    ''' Characters replaced while writing therefore come back as their replacements.
    ''' </summary>
    Private Function ByteToString(ByRef b() As Byte) As String
        Dim ch() As Char

        'convert the char
        ReDim ch(b.Length - 1)
        For i As Integer = 0 To b.Length - 1
            ch(i) = Convert.ToChar(b(i))
        Next
        Return New String(ch)
    End Function
#End Region

#Region "Retrieve"
    ''' <summary>
    ''' Fetches up to 5 items whose normalized key equals the given key, then lets GetBestMatch pick
    ''' one; returns Nothing when none match.
    ''' </summary>
    Public Function GetItemByKey(ByVal key As String) As IPCItem
        Return GetBestMatch(GetItemsByKey(key, 5, True), key)
    End Function

    ''' <summary>
    ''' Prefers the first item whose short name equals the key's short name, ignoring case and
    ''' spaces; otherwise falls back to the first candidate.
    ''' </summary>
    Private Function GetBestMatch(ByVal itms() As IPCItem, ByVal key As String) As IPCItem
        Dim res As IPCItem = Nothing
        Dim shName As String = IPCItem.GetShortNameS(key)

        For Each v As IPCItem In itms
            If v.GetShortName.Trim.ToLower.Replace(" ", "").Equals(shName.Trim.ToLower.Replace(" ", "")) Then
                res = v
                Exit For
            End If
        Next

        If res Is Nothing AndAlso itms.Length > 0 Then
            res = itms(0)
        End If
        Return res
    End Function

    Public Function GetItemsByKey(ByVal key As String) As IPCItem()
        Return GetItemsByKey(key, 300000, False)
    End Function

    ''' <summary>
    ''' Normalizes the input through IPCStringParser and GetKey(False), trimmed and lowercased. It
    ''' then scans the key index from that key's first-letter jump position and loads each
    ''' referenced record. An empty normalized key returns an empty array without touching the
    ''' index.
    ''' </summary>
    Public Function GetItemsByKey(ByVal inKey As String, ByVal limit As Integer, ByVal mustEqual As Boolean) As IPCItem()
        Dim parser As New IPCStringParser
        Dim itm As IPCItem = parser.CreateItemFromKey(inKey)
        Dim itms As New List(Of IPCItem)
        Dim key As String = itm.GetKey(False).Trim.ToLower

        'read the index
        SetIndexPositions()

        'get the data position
        If key.Length > 0 Then
            For Each v As Integer In GetDataPos2(key, limit, mustEqual)
                itm = GetItem(v)
                If itm IsNot Nothing Then itms.Add(itm)
            Next
        End If
        Return itms.ToArray
    End Function

    Public Function GetAllItems() As IPCItem()
        Dim cancelled As Boolean = False
        Return GetAllItems("", cancelled)
    End Function

    ''' <summary>
    ''' Scans every record in id order, using the id index's data positions. An empty search string
    ''' matches all records. cancelled is only ever set to True here and is never reset.
    ''' </summary>
    Public Function GetAllItems(ByVal searchString As String, ByRef cancelled As Boolean) As IPCItem()
        Dim itms As New List(Of IPCItem)
        Dim gAllDatPos() As Integer
        Dim itm As IPCItem
        Dim cncl As Boolean = False

        'set search string
        searchString = searchString.Trim.ToLower

        'read the index
        SetIndexPositions()

        'get all datapos
        gAllDatPos = GetAllDataPos()

        For i As Integer = 0 To gAllDatPos.Length - 1
            itm = Nothing
            RaiseEvent Progress(i + 1, gAllDatPos.Length, cncl)
            If cncl Then Exit For 'stop searching
            ' GetItem returns False for non-matching or unreadable records; in both cases the
            ' record is skipped.
            If GetItem(gAllDatPos(i), searchString, itm) Then
                If itm IsNot Nothing Then
                    RaiseEvent ItemFound(itm)
                    itms.Add(itm)
                End If
            End If
        Next

        'check if cancelled
        If cncl Then cancelled = True

        Return itms.ToArray
    End Function

    ''' <summary>
    ''' Returns Nothing when the id is not found, because GetDataPos1 then gives -1 and GetItem
    ''' rejects it.
    ''' </summary>
    Public Function GetItemById(ByVal id As Integer) As IPCItem
        'set index position
        SetIndexPositions()
        Return GetItem(GetDataPos1(id))
    End Function

    Private Function GetItem(ByVal p As Integer) As IPCItem
        Dim ipc As IPCItem = Nothing

        'read the ipcselect
        GetItem(p, "", ipc)
        Return ipc
    End Function

    ''' <summary>
    ''' Decodes one data record starting at inPos. Each field is a length byte followed by that many
    ''' bytes, and after reading a field c holds its length, so p moves 1 + c. For example, a 4-byte
    ''' Id at 500 puts ParId at 505. Text is decoded before the other fields so the search filter
    ''' can reject a record early.
    ''' </summary>
    Private Function GetItem(ByVal inPos As Integer, ByVal searchString As String, ByRef outItem As IPCItem) As Boolean
        Dim ipc As New IPCItem
        Dim c, p As Integer
        Dim outVal As Boolean = False
        Dim rc As Integer

        c = 0
        p = inPos
        Try
            ' -1 is the "not found" position from GetDataPos1.
            If p = -1 Then Return False
            ipc.Id = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.ParId = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.Text = GetStringValue(p, c)
            p += 1 + c

            'check if the matches
            If searchString.Length > 0 Then
                Dim isTreated As Boolean = False
                Dim isMatch As Boolean = False

                RaiseEvent ItemComparison(searchString, ipc, isMatch, isTreated)
                If Not isTreated Then isMatch = ipc.Text.ToLower.Contains(searchString)
                If isMatch = False Then Return False
            End If

            'continue
            ipc.Type = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.C1 = GetStringValue(p, c)
            p += 1 + c
            ipc.C2 = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.C3 = GetStringValue(p, c)
            p += 1 + c
            ipc.C4 = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.C5 = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.C6 = GetStringValue(p, c)
            p += 1 + c
            ipc.C7 = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.C8 = GetStringValue(p, c)
            p += 1 + c
            ipc.C9 = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.C10 = GetStringValue(p, c)
            p += 1 + c
            ipc.C11 = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.C12 = GetStringValue(p, c)
            p += 1 + c
            ipc.C13 = GetNumericValue(p, -1, c)
            p += 1 + c
            ipc.C14 = GetStringValue(p, c)
            p += 1 + c
            ipc.C15 = GetStringValue(p, c)
            p += 1 + c
            ipc.Level = GetNumericValue(p, -1, c)
            p += 1 + c
            ' Child count and child ids are written without length bytes: a raw Int16 count, then
            ' 4 bytes per child.
            rc = GetNumericValue(p, 2)
            p += 2
            For i As Integer = 1 To rc
                ipc.ChildList.Add(GetNumericValue(p))
                p += 4
            Next

            'set property
            outItem = ipc
            outVal = True
        Catch ex As Exception
            ' Any decoding exception is reported and the record is treated as not found.
            ErrorReporting.ReportError(ex)
            outVal = False
        End Try
        Return outVal
    End Function

    ''' <summary>
    ''' Returns data positions of key-index entries matching key, as an exact match or a prefix
    ''' match. It starts at the jump position for the key's first letter. key must be non-empty,
    ''' because Substring(0, 1) is taken.
    ''' </summary>
    Private Function GetDataPos2(ByVal key As String, ByVal limit As Integer, ByVal mustEqual As Boolean) As Integer()
        Dim fl As String = key.Substring(0, 1)
        Dim len As Integer = 0
        Dim p As Integer = GetJumper2(key)
        Dim k As String
        Dim res As List(Of Integer)

        If p = -1 Then Return {}
        k = GetStringValue(p, len).ToLower.Trim
        res = New List(Of Integer)
        ' Each key-index entry is a length byte, the key bytes and a 4-byte data position, so the
        ' data position sits at p + 1 + len.
        While p < meIdx2(1)
            ' Keys run in sorted order from the jump position, so the first key with a different
            ' first letter ends the block.
            If k.StartsWith(fl) = False Then Exit While

            If mustEqual Then
                If k.Equals(key) Then
                    'add
                    res.Add(GetNumericValue(p + 1 + len))
                    If res.Count >= limit Then
                        'limit reached
                        Exit While
                    End If
                End If
            Else
                If k.StartsWith(key) Then
                    'add
                    res.Add(GetNumericValue(p + 1 + len))
                    If res.Count >= limit Then
                        'limit reached
                        Exit While
                    End If
                End If
            End If
            ' Advance past the length byte, the key and the 4-byte data position to the next
            ' entry.
            p += 1 + len + 4
            k = GetStringValue(p, len).ToLower.Trim
        End While
        Return res.ToArray
    End Function

    ''' <summary>
    ''' Finds the id's data position. It starts at the id-index entry given by the jump index and
    ''' walks 8-byte (id, position) entries until the id matches. Returns -1 if the end of the id
    ''' index is reached without a match.
    ''' </summary>
    Private Function GetDataPos1(ByVal id As Integer) As Integer
        Dim p As Integer = GetJumper1(id)
        Dim iIdx As Integer
        Dim d As Integer

        If p = -1 Then Return -1

        'get the first id
        iIdx = GetNumericValue(p)
        d = -1
        While d = -1 And p < meIdx1(1)
            If iIdx = id Then
                'found
                p += 4
                d = GetNumericValue(p)
            Else
                'search for next
                p += 8
                iIdx = GetNumericValue(p)
            End If
        End While
        Return d
    End Function

    Private Function GetAllDataPos() As Integer()
        Dim r As Integer
        Dim d As New List(Of Integer)

        ' Starts at the position half of the first 8-byte entry, so stepping by 8 visits every
        ' data position in id order.
        r = meIdx1(0) + 4
        While r < meIdx1(1)
            d.Add(GetNumericValue(r))
            r += 8
        End While
        Return d.ToArray
    End Function

    ''' <summary>
    ''' Returns the key-index position stored for the key's lowercase first letter, or -1 if no jump
    ''' entry matches it.
    ''' </summary>
    Private Function GetJumper2(ByVal key As String) As Integer
        'read the file for jumper
        Dim key1 As String = key.Substring(0, 1).ToLower
        Dim k As String = ""
        Dim p As Integer = -1
        Dim iVal As Integer = -1
        Dim iCnt As Integer = 0

        ' A key starting with "a" goes straight to the start of the key index, without searching
        ' the jump entries.
        Select Case key1
            Case "a"
                'Return the idx[0]
                Return meIdx2(0)
        End Select

        ' p starts at -1 as a marker, so the first iteration loads the first jump entry.
        While iVal = -1 And p < meJumpIdx2(1)
            If p = -1 Then
                p = meJumpIdx2(0)
                k = GetStringValue(p, iCnt)
            End If

            ' Jump entries store C1 values, so this matches only an entry whose string equals the
            ' single-letter key1.
            If k.ToLower = key1 Then
                p += 1 + iCnt
                iVal = GetNumericValue(p)
            Else
                p += 1 + iCnt + 4
                k = GetStringValue(p, iCnt)
            End If
        End While
        Return iVal
    End Function

    ''' <summary>
    ''' The jump index has an entry only for ids that exist and are multiples of 5000. When a bucket
    ''' is missing, the lookup retries 5000 lower until a bucket is found or the root bucket 100000
    ''' returns the start of the id index.
    ''' </summary>
    Private Function GetJumper1(ByVal id As Integer) As Integer
        Dim iRes As Integer = TryGetJumper1(id)

        While iRes = -1 And id > 0
            id -= 5000
            iRes = TryGetJumper1(id)
        End While
        Return iRes
    End Function

    ''' <summary>
    ''' Maps id to its bucket and returns the id-index position stored in that bucket's jump entry,
    ''' or -1 if there is none.
    ''' </summary>
    Private Function TryGetJumper1(ByVal id As Integer) As Integer
        Dim key As Integer = GetJumperKeyFromId(id)
        Dim iVal As Integer = 0
        Dim p As Integer = meJumpIdx1(0)
        Dim ip As Integer = -1

        ' The root's bucket always starts the id index, and the root's jump entry is the first
        ' one, so the scan below can skip it.
        If key = 100000 Then
            'Return the ids index
            Return meIdx1(0)
        End If

        'the ids
        While ip = -1 And p < meJumpIdx1(1)
            ' iVal starts at 0, so the first step moves past the first, root, jump entry before
            ' reading any id.
            If iVal = key Then
                p += 4
                ip = GetNumericValue(p)
            Else
                p += 8
                iVal = GetNumericValue(p)
            End If
        End While
        Return ip
    End Function
#End Region

#Region "common read file"
    ''' <summary>
    ''' Rebuilds the section bounds from the header. The first section starts right after the
    ''' 16-byte header, and each later section starts one byte after the previous inclusive end.
    ''' </summary>
    Private Sub SetIndexPositions()
        ReDim meJumpIdx1(1)
        ReDim meJumpIdx2(1)
        ReDim meIdx1(1)
        ReDim meIdx2(1)

        'read in the following order, positions are irrelevant
        meJumpIdx1(0) = 16
        meJumpIdx1(1) = GetNumericValue(JumpIndex1EndPos)
        meIdx1(0) = meJumpIdx1(1) + 1
        meIdx1(1) = GetNumericValue(Index1EndPos)
        meJumpIdx2(0) = meIdx1(1) + 1
        meJumpIdx2(1) = GetNumericValue(JumpIndex2EndPos)
        meIdx2(0) = meJumpIdx2(1) + 1
        meIdx2(1) = GetNumericValue(Index2EndPos)
    End Sub

    Private Function GetNumericValue(ByVal pos As Integer) As Integer
        Return GetNumericValue(pos, 4)
    End Function

    Private Function GetNumericValue(ByVal pos As Integer, ByVal byteCnt As Integer) As Integer
        Return GetNumericValue(pos, byteCnt, 0)
    End Function

    Private Function GetNumericValue(ByVal pos As Integer, ByVal byteCnt As Integer, ByRef outLen As Integer) As Integer
        Return ByteToNum(GetValue(pos, byteCnt, outLen), outLen)
    End Function

    ''' <summary>
    ''' Interprets 1, 2 or 4 bytes as a little-endian integer. Any other length, including the empty
    ''' array returned when the file can't be opened, falls through and returns 0.
    ''' </summary>
    Private Function ByteToNum(ByVal b() As Byte, ByVal len As Integer) As Integer
        Select Case b.Length
            Case 1
                Return Convert.ToInt32(b(0))
            Case 2
                Return BitConverter.ToInt16(b, 0)
            Case 4
                Return BitConverter.ToInt32(b, 0)
        End Select
    End Function

    Private Function GetStringValue(ByVal pos As Integer, ByRef outLen As Integer) As String
        Return ByteToString(GetValue(pos, -1, outLen))
    End Function

    ''' <summary>
    ''' With byteCount -1, reads a length byte first, reports it through outLen and then reads that
    ''' many bytes. Otherwise reads exactly byteCount bytes and leaves outLen unchanged.
    ''' </summary>
    Private Function GetValue(ByVal pos As Integer, ByVal byteCount As Integer, ByRef outLen As Integer) As Byte()
        Dim bte() As Byte
        Dim bteCnt As Integer = byteCount

        ReDim bte(-1)
        IxsaLix.Threading.Thread.LockThread(meMutex)
        Try
            ' Opens the stream lazily. If that fails, the empty array yields 0 for numbers and ""
            ' for strings.
            If meFileStream Is Nothing AndAlso OpenFileStream() = False Then Return bte

            If bteCnt = -1 Then
                'read one byte to get the byte count
                ReDim Preserve bte(0)
                meFileStream.Position = pos
                meFileStream.Read(bte, 0, 1)
                bteCnt = Convert.ToInt32(bte(0))
                outLen = bteCnt
                pos += 1
            End If

            'save the read bytes
            ReDim Preserve bte(bteCnt - 1)
            ' Position and Read form one unit under the mutex, because the stream is shared.
            meFileStream.Position = pos
            meFileStream.Read(bte, 0, bteCnt)
        Finally
            IxsaLix.Threading.Thread.ReleaseThread(meMutex)
        End Try
        Return bte
    End Function

    ''' <summary>
    ''' Returns the largest multiple of 5000, starting at 100000, that is strictly below id. So
    ''' 112345 maps to 110000, an exact 110000 maps to 105000, and anything up to 100000 maps to
    ''' 100000.
    ''' </summary>
    Private Function GetJumperKeyFromId(ByVal id As Integer) As Integer
        Dim iKey As Integer = 100000
        Dim iVal As Integer = iKey

        While iKey < id
            iVal = iKey
            iKey += 5000
        End While
        Return iVal
    End Function

    ''' <summary>
    ''' Opens the path read-only only if the file exists; returns False otherwise or on error.
    ''' </summary>
    Private Function OpenFileStream() As Boolean
        Try
            If IO.File.Exists(meFilePath) Then
                meFileStream = New IO.FileStream(meFilePath, IO.FileMode.Open, IO.FileAccess.Read)
                Return True
            End If
            Return False
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function

    Private Sub CloseFileStream()
        Try
            meFileStream.Close()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Public Sub OpenFile(ByVal inPath As String)
        meFilePath = inPath
        OpenFileStream()
    End Sub

    ''' <summary>
    ''' Sets up the write buffer that CreateList needs; this must be called before CreateList.
    ''' </summary>
    Public Sub OpenForWrite(ByVal inPath As String)
        meFilePath = inPath
        meBuffer = New FileByteStream(inPath)
    End Sub

    Public Sub CloseFile()
        If meBuffer IsNot Nothing Then meBuffer.Close()
        CloseFileStream()
    End Sub
#End Region

#Region "create file"
    ''' <summary>
    ''' Order matters: the items must exist before the indexes are built. The data table must come
    ''' last, because it patches the index placeholders with the record positions it writes.
    ''' </summary>
    Public Sub CreateList(ByVal inIPCSelectPath As String)
        'create the ipc list
        CreateIPCList(inIPCSelectPath)

        'create the indexes
        CreateIndexes()

        'create the data table
        CreateDataTable()
    End Sub

    Private Sub CreateIndexes()
        ' Four placeholder Int32s, filled in later with the inclusive end offsets of the four
        ' sections.
        meBuffer.Append({0, 0, 0, 0}) 'jumpidx positions 1 => 0,4
        meBuffer.Append({0, 0, 0, 0}) 'idx positions 1 => 4,8
        meBuffer.Append({0, 0, 0, 0}) 'jumpidx positions 2 => 8,12
        meBuffer.Append({0, 0, 0, 0}) 'idx positions 2 => 12,16

        'create the id index
        CreateIdIndex()

        'create key index
        CreateKeyIndex()
    End Sub

    ''' <summary>
    ''' Writes one record per item in id order. Before each record it patches that item's id-index
    ''' and key-index entries with the record's start offset.
    ''' </summary>
    Private Sub CreateDataTable()
        Dim i, ii As Integer
        Dim itm As IPCItem

        For i = 0 To meSortedIdList.Count - 1
            itm = meItemList.Item(meSortedIdList.Item(i))
            If itm.KeyPosition1 > 0 Then meBuffer.SetValue(itm.KeyPosition1 + 4, BitConverter.GetBytes(Convert.ToInt32(meBuffer.Length)))
            ' The root has no key-index entry, because CreateKeyIndex never assigns its
            ' KeyPosition2.
            If itm.KeyPosition2 > 0 Then meBuffer.SetValue(itm.KeyPosition2 + 1 + itm.KeyLength, BitConverter.GetBytes(Convert.ToInt32(meBuffer.Length)))

            AddByteValue(BitConverter.GetBytes(itm.Id))
            AddByteValue(BitConverter.GetBytes(itm.ParId))
            AddByteValue(StringToByte(itm.Text.ToCharArray))
            AddByteValue(BitConverter.GetBytes(CInt(itm.Type)))
            AddByteValue(StringToByte(itm.C1))
            AddByteValue(BitConverter.GetBytes(itm.C2))
            AddByteValue(StringToByte(itm.C3))
            AddByteValue(BitConverter.GetBytes(itm.C4))
            AddByteValue(BitConverter.GetBytes(itm.C5))
            AddByteValue(StringToByte(itm.C6))
            AddByteValue(BitConverter.GetBytes(itm.C7))
            AddByteValue(StringToByte(itm.C8))
            AddByteValue(BitConverter.GetBytes(itm.C9))
            AddByteValue(StringToByte(itm.C10))
            AddByteValue(BitConverter.GetBytes(itm.C11))
            AddByteValue(StringToByte(itm.C12))
            AddByteValue(BitConverter.GetBytes(itm.C13))
            AddByteValue(StringToByte(itm.C14))
            AddByteValue(StringToByte(itm.C15))
            ' Level is stored as one length-prefixed byte, so levels above 255 can't be written.
            AddByteValue({Convert.ToByte(itm.Level)})

            'add child-count and children
            meBuffer.Append(BitConverter.GetBytes(Convert.ToInt16(itm.ChildList.Count)))
            ' Child ids follow the raw Int16 count as raw 4-byte values, matching the read loop in
            ' GetItem.
            For Each ii In itm.ChildList
                meBuffer.Append(BitConverter.GetBytes(ii))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes a one-byte length prefix and then the bytes themselves; this is the field format that
    ''' GetValue reads with byteCount -1.
    ''' </summary>
    Private Sub AddByteValue(ByVal b() As Byte)
        meBuffer.Append(GetByteLength(b.Length))
        meBuffer.Append(b)
    End Sub

    ''' <summary>
    ''' Convert.ToByte throws an OverflowException above 255, so every field written through
    ''' AddByteValue is limited to 255 bytes.
    ''' </summary>
    Private Function GetByteLength(ByVal l As Long) As Byte()
        Dim b(0) As Byte
        b(0) = Convert.ToByte(l)
        Return b
    End Function

    ''' <summary>
    ''' First writes one jump entry for each distinct C1 value, in key order, each with a
    ''' placeholder position. Then it writes one entry per item holding the full key and a
    ''' placeholder data position. The first item of each C1 group patches its jump entry to point
    ''' at its own key entry.
    ''' </summary>
    Private Sub CreateKeyIndex()
        Dim cCode As New List(Of String)
        Dim i As Integer
        Dim itm As IPCItem
        Dim key As String
        Dim b() As Byte

        For i = 0 To meSortedKeyList.Count - 1
            itm = meItemList.Item(meSortedKeyList(i))
            key = itm.C1
            ' Only the first item of each C1 value records JumperPosition2, so it is the one that
            ' patches the jump entry in the second pass.
            If cCode.Contains(key) = False Then
                cCode.Add(key)
                b = StringToByte(key)
                itm.JumperPosition2 = meBuffer.Length 'the rest is the value, 4-00-00-00 for example
                itm.JumperLength = b.Length
                meBuffer.Append(GetByteLength(itm.JumperLength))
                meBuffer.Append(b)
                meBuffer.Append({0, 0, 0, 0})
            End If

        Next
        meBuffer.SetValue(JumpIndex2EndPos, BitConverter.GetBytes(Convert.ToInt32(meBuffer.Length - 1)))

        'create the jumpers and keys
        For i = 0 To meSortedKeyList.Count - 1
            ' Items that did not open a C1 group never received a JumperPosition2, so only group
            ' openers patch a jump entry.
            itm = meItemList.Item(meSortedKeyList(i))
            b = StringToByte(itm.GetKey)
            If itm.JumperPosition2 > 0 Then meBuffer.SetValue(itm.JumperPosition2 + 1 + itm.JumperLength, BitConverter.GetBytes(Convert.ToInt32(meBuffer.Length)))
            itm.KeyPosition2 = meBuffer.Length
            itm.KeyLength = b.Length

            meBuffer.Append(GetByteLength(itm.KeyLength))
            meBuffer.Append(b)
            meBuffer.Append({0, 0, 0, 0})
        Next
        ' The end of the key index is stored as its inclusive last byte, so SetIndexPositions can
        ' treat it the same way as the other sections.
        meBuffer.SetValue(Index2EndPos, BitConverter.GetBytes(Convert.ToInt32(meBuffer.Length - 1)))
    End Sub

    ''' <summary>
    ''' Writes a jump entry (id, placeholder) for each existing id that is a multiple of 5000. It
    ''' then writes one (id, placeholder) entry per item in id order, and each jump entry is patched
    ''' with the offset of its item's id-index entry. For example, ids 100000..105000 produce jump
    ''' entries for 100000 and 105000.
    ''' </summary>
    Private Sub CreateIdIndex()
        Dim i, ii As Integer
        Dim itm As IPCItem

        'add jumpers to id
        For i = 0 To meSortedIdList.Count - 1
            itm = meItemList.Item(meSortedIdList.Item(i))
            If itm.Id Mod 5000 = 0 Then
                itm.JumperPosition1 = meBuffer.Length
                meBuffer.Append(BitConverter.GetBytes(itm.Id))
                meBuffer.Append({0, 0, 0, 0})
            End If
        Next
        meBuffer.SetValue(JumpIndex1EndPos, BitConverter.GetBytes(Convert.ToInt32(meBuffer.Length - 1)))

        'add values
        For ii = 0 To meSortedIdList.Count - 1
            itm = meItemList.Item(meSortedIdList(ii))
            ' KeyPosition1 is kept so CreateDataTable can later fill in this entry's data position
            ' at KeyPosition1 + 4.
            itm.KeyPosition1 = meBuffer.Length
            If itm.JumperPosition1 > 0 Then meBuffer.SetValue(itm.JumperPosition1 + 4, BitConverter.GetBytes(itm.KeyPosition1))
            meBuffer.Append(BitConverter.GetBytes(itm.Id))
            meBuffer.Append({0, 0, 0, 0})
        Next
        meBuffer.SetValue(Index1EndPos, BitConverter.GetBytes(Convert.ToInt32(meBuffer.Length - 1)))
    End Sub
#End Region
End Class
