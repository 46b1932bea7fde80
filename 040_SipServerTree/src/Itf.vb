' Gives callers one entry point to a set of segment tree forms, kept in a pool under a
' caller-chosen key and all built on one shared segment list. The constructor must run first,
' because it fills the global user, options, search area and server connection that form creation
' and top-segment lookups read. Selection, title and segment lookups go straight to the shared
' list, so every form sees the same data. Refresh and UpdateSegment hand their work to new
' background threads and return at once.
Imports SipServerComm
Imports System.Windows.Forms
Imports IxsaLix.Types

Public Class Itf

    ''' <summary>
    ''' Dictionary.Add throws on a key that is already present, so CreateTree needs a fresh key;
    ''' check ContainsTree first.
    ''' </summary>
    Private meFormPool As New Dictionary(Of Long, FormServerTreeView)
    ''' <summary>
    ''' Passed to every tree form, to each created tree view and to the selection form, so selection
    ''' changes and refreshes made here reach all of them.
    ''' </summary>
    Private meSegmentList As New PublicSegmentList

    Private meSelectionForm As FormServerTreeView = Nothing

    Public Sub New(ByVal inUserInfo As User, ByVal inSvrOpt As ServerUserOptions, ByVal inSrchArea As Object)
        Glob.User = inUserInfo   
        Glob.Options = inSvrOpt
        Glob.LocalOptions = INavOptions.ExtendedInterface.Default
        Glob.SearchArea = inSrchArea
        ' Created after Glob.User is set, using the same user id that CreateTree and GetTopSgtId
        ' later read back from Glob.
        Glob.Server = New ExtendedInterface(inUserInfo.Id)
    End Sub

    Public Function CreateTreeView(ByVal isAssign As Boolean) As PublicSegmentTreeView
        Dim outTree As New PublicSegmentTreeView

        outTree.InitSegmentList(meSegmentList, isAssign)
        ' A throwaway form is built only to borrow its image list; the form itself is not stored.
        outTree.ImageList = New FormServerTreeView().imgTreeImages

        Return outTree
    End Function

    Public Function CreateTree(ByVal isAssign As Boolean, ByVal inKey As Long) As FormServerTreeView
        Dim newTree As New FormServerTreeView(Glob.User.Id, isAssign, meSegmentList, inKey)
        meFormPool.Add(inKey, newTree)
        Return newTree
    End Function

    ''' <summary>
    ''' Alle sichtbaren Tree Formulare sichtbar machen.
    ''' Das Parent wird auf das übergebene Formular gesetzt.
    ''' </summary>
    Public Sub ChangeFormParent(ByVal parForm As Form)

        For Each formTree As FormServerTreeView In meFormPool.Values
            ' Every pooled form gets ShowForm with the new parent, whether it is visible or not.
            formTree.ShowForm(parForm, False)
        Next

    End Sub

    Public Sub HideAllWindows()
        HideWindows()
    End Sub

    Public Sub CloseAllWindows()
        HideWindows(True)
    End Sub

    Private Sub HideWindows(Optional ByVal kill As Boolean = False)

        For Each formTree As FormServerTreeView In meFormPool.Values
            ' Forms stay in the pool even when kill is True, so ContainsTree and GetTreeCount
            ' still count them afterwards.
            formTree.Hide(kill)
        Next

    End Sub

    Public Function ContainsTree(ByVal inKey As Long) As Boolean
        Return meFormPool.ContainsKey(inKey)
    End Function

    Public Function GetTreeKeys() As Long()
        Dim outLst As New List(Of Long)

        ' Alle Forms
        For Each keyItm As Long In meFormPool.Keys
            outLst.Add(keyItm)
        Next

        Return outLst.ToArray
    End Function

    Public Function GetTreeCount() As Long
        Return meFormPool.Count
    End Function

    Public Function GetVisibleFormCount() As Long
        Dim outInt As Long = 0

        ' Alle Forms
        For Each formTree As FormServerTreeView In meFormPool.Values
            If formTree.Visible = True Then
                outInt += 1
            End If
        Next

        Return outInt
    End Function

    ''' <summary>
    ''' Eine MDI Child Form als Segment Tree mit ID.    
    ''' </summary>
    Default Public ReadOnly Property Tree(ByVal key As Long) As FormServerTreeView
        Get
            If meFormPool.ContainsKey(key) Then
                Return meFormPool.Item(key)
            End If
            ' An unknown key gives Nothing rather than an exception.
            Return Nothing
        End Get
    End Property

    Public Sub SelectSegment(ByVal sgtId As Long)
        ' The pool's enumeration order decides which form wins. If key 5 is an assign tree and key
        ' 7 is not, form 7 selects. If there are only assign trees, the first one is used, and an
        ' empty pool does nothing.
        Dim isFound As Boolean = False

        ' Die erste sichtbare Liste mit den Segmenten aktualisieren
        For Each itmForm As FormServerTreeView In meFormPool.Values
            ' Assign Treeview überspringen, aktive Gliederung muss erstmal gefunden werden
            If itmForm.IsAssign = False Then
                isFound = True

                itmForm.SelectSegment(sgtId)
                Exit For
            End If
        Next

        ' Ausnahmefall, kein Tree gefunden, dann nimm den Ersten
        If isFound = False Then
            ' Die erste Liste mit den Segmenten aktualisieren
            For Each itmForm As FormServerTreeView In meFormPool.Values

                itmForm.SelectSegment(sgtId)
                Exit For
            Next
        End If
    End Sub

    Public Sub SetSegmentSelection(ByVal sgtLst() As Long)
        Call meSegmentList.SetSegmentSelection(sgtLst)
    End Sub

    Public Sub AddSegmentSelection(ByVal sgtLst() As Long)
        Call meSegmentList.AddSegmentSelection(sgtLst)
    End Sub

    Public Sub RemSegmentSelection(ByVal sgtLst() As Long)
        Call meSegmentList.RemSegmentSelection(sgtLst)
    End Sub

    Public Sub GetTopSgtId(ByRef outPubTopSgt As Long, ByRef outUserDefSgt As Long, ByRef outLclTopSgt As Long)
        meSegmentList.GetTopSgtId(Glob.User.Id, outPubTopSgt, outUserDefSgt, outLclTopSgt)
    End Sub

    Public Function GetTopPubSgtList() As Dictionary(Of Long, SipServerSegment)
        Return meSegmentList.GetPubNodeList(False)
    End Function

    ''' <summary>
    ''' Aktuelles Segment anhand der ID lesen. Anhand einer ID in der Liste suchen
    ''' </summary>
    Public Function GetSegment(ByVal sgtId As Long) As SipServerSegment
        Return meSegmentList.GetSegment(sgtId)
    End Function

    ''' <summary>
    ''' Segment Selection Form für einfache Datenzugriffe.
    ''' </summary>
    ReadOnly Property SelectionForm As FormServerTreeView
        Get
            If meSelectionForm Is Nothing Then
                ' Created once on first access with the fixed key 1000001 and kept outside the
                ' pool, so the hide, close, lock and count calls never touch it.
                meSelectionForm = New FormServerTreeView(Glob.User.Id, False, meSegmentList, 1000001)
                meSelectionForm.IsSelection = True
            End If

            Return meSelectionForm
        End Get
    End Property

    Public Function GetSegmentTitle(ByVal sgtId As Long) As String
        If meSegmentList.ContainsKey(sgtId) Then
            Return meSegmentList(sgtId).Name
        End If

        ' A segment id missing from the list yields an empty title.
        Return ""
    End Function

    ''' <summary>
    ''' Refresh list.
    ''' </summary>
    Public Sub Refresh()
        ' Wenn im Thread aufgerufen wird das Client Socket in Mehrfachzugriff gesperrt, löst einen internen Error aus
        ' Dann 2 Objekte bereitstellen Client geht so nicht, vielleicht können Server Komponenten im Thread laufen
        Dim thrd As New Threading.Thread(AddressOf THREAD_Refresh)
        ' Returns at once; the list reloads on a new thread with no join or completion signal, so
        ' callers may read old data right after.
        thrd.Start()
    End Sub

    Private Sub THREAD_Refresh()
        Call meSegmentList.Refresh()
    End Sub


    ''' <summary>
    ''' Reload title, description and comment of a segment
    ''' </summary>
    Public Sub UpdateSegment(ByVal sgtId As Long)
        Dim myThread As Threading.Thread
        myThread = New Threading.Thread(AddressOf THREAD_UpdateSegment)
        myThread.Name = "UpdateSegment"
        ' The id travels as the thread start argument.
        myThread.Start(sgtId)
    End Sub

    Public Sub THREAD_UpdateSegment(ByVal sgtId As Long)
        meSegmentList.UpdateSegment(sgtId)
    End Sub

    Public Sub LockSegmentClick(ByVal isLock As Boolean)

        For Each formTree As FormServerTreeView In meFormPool.Values
            ' Assign trees are skipped; only the other trees get locked or unlocked.
            If formTree.IsAssign = False Then
                formTree.LockSegmentClick(isLock)
            End If
        Next

    End Sub

    Public Sub RemoveSearchFromAllSegments(ByVal searchId As Long)
        Dim hasChanged As Boolean = False

        ' Each segment whose SearchId matches is rewritten with its own name, observation flag,
        ' comment, description and filter passed back unchanged. The only True flag and the
        ' trailing 0, 0 and empty string are the values that differ.
        For sgtIdx As Integer = 0 To meSegmentList.Count - 1
            If meSegmentList(meSegmentList.Keys(sgtIdx)).SearchId = searchId Then
                Dim hSgtId As Long = meSegmentList(meSegmentList.Keys(sgtIdx)).Id
                Dim txt As String = meSegmentList(meSegmentList.Keys(sgtIdx)).Name
                Dim obs As Boolean = meSegmentList(meSegmentList.Keys(sgtIdx)).IsObservated
                Dim cmt As String = meSegmentList(meSegmentList.Keys(sgtIdx)).Comment
                Dim dsc As String = meSegmentList(meSegmentList.Keys(sgtIdx)).Description
                Dim fltId As Long = meSegmentList(meSegmentList.Keys(sgtIdx)).FilterId

                meSegmentList.SetSegmentDetails(hSgtId, False, False, False, False, True, False, txt, obs, cmt, dsc, fltId, 0, 0, "")
                hasChanged = True
            End If
        Next

        ' Refresh runs once after the loop, and only when at least one segment matched, so a
        ' searchId with no matching segment triggers no reload.
        If hasChanged = True Then
            Refresh()
        End If
    End Sub

End Class
