' Holds a string-keyed dictionary of ILoadListItem whose writes can be held back. While
' DictWrap.bSuspendWrite is True, Add, Remove and Clear are queued under a lock on the queue and
' replayed in call order when the flag returns to False. DictMonitor exposes one DictWrap through
' IDictionary. Each view checks its own lock flag, and for writes its read-only flag, before
' touching the wrapped dictionary; it refuses key and value collections and non-generic
' enumeration. Its generic enumerator is DictEnumWrap, which restarts from a fresh monitored
' enumerator when a step fails.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports QualeVo.Download

''' <summary>
''' Add, Remove and Clear are shadowed so they can be deferred. Calls made through a Dictionary or
''' IDictionary reference reach the base methods and are never queued.
''' </summary>
Friend Class DictWrap : Inherits Dictionary(Of String, ILoadListItem)


    ''' <summary>
    ''' Number of read-only DictMonitor views on this dictionary. DictMonitor's constructor raises
    ''' it and its locked setter lowers it.
    ''' </summary>
    Public lRoCnt As Long = 0
    Private m_bSuspendWrite As Boolean = False

    Private Class Operation
        Public Enum tTyp
            Clear
            Add
            Remove
        End Enum
        Public lTyp As tTyp
        Public sKey As String
        Public oValue As ILoadListItem
        Public Sub New(ByVal lnTyp As tTyp, ByVal snKey As String, ByVal onValue As ILoadListItem)
            lTyp = lnTyp
            sKey = snKey
            oValue = onValue
        End Sub
    End Class

    ''' <summary>
    ''' Deferred writes in call order. Every write path and the bSuspendWrite setter lock on this
    ''' object.
    ''' </summary>
    Private m_oSuspended As New Queue(Of Operation)
    Public ReadOnly Property hasSuspended() As Boolean
        Get
            Return (m_oSuspended.Count > 0)
        End Get
    End Property
    Public Property bSuspendWrite() As Boolean
        Get
            Return m_bSuspendWrite
        End Get
        Set(ByVal value As Boolean)
            ' Replay happens only on a change from True to False. The flag is stored after the
            ' replay, so if a replayed Add throws on a duplicate key, the flag stays True and
            ' the rest of the queue stays queued. The lock keeps a write of another thread from
            ' being queued after the replay, where it would wait for the next suspension.
            SyncLock m_oSuspended
                If m_bSuspendWrite And Not value Then
                    doSuspended()
                End If
                m_bSuspendWrite = value
            End SyncLock

        End Set
    End Property
    ''' <summary>
    ''' Replays through MyBase so the operations are applied rather than queued again. It runs
    ''' inside the setter's lock. Example: a queue of Add a, Clear, Add b leaves only b.
    ''' </summary>
    Private Sub doSuspended()
        While m_oSuspended.Count > 0
            Dim oSusp As Operation
            oSusp = m_oSuspended.Dequeue()
            Select Case oSusp.lTyp

                Case Operation.tTyp.Clear
                    MyBase.Clear()
                Case Operation.tTyp.Add
                    MyBase.Add(oSusp.sKey, oSusp.oValue)
                Case Operation.tTyp.Remove
                    MyBase.Remove(oSusp.sKey)
            End Select
        End While
    End Sub
    Private Function mustSuspend() As Boolean
        Return m_bSuspendWrite
    End Function
    ''' <summary>
    ''' While writes are suspended the removal is queued and False is returned, whether or not the
    ''' key exists now.
    ''' </summary>
    Public Shadows Function Remove(ByVal key As String) As Boolean
        Dim bRet As Boolean
        SyncLock m_oSuspended
            If mustSuspend() Then
                m_oSuspended.Enqueue(New Operation(Operation.tTyp.Remove, key, Nothing))
            Else
                bRet = MyBase.Remove(key)
            End If
        End SyncLock
        Return bRet
    End Function
    ''' <summary>
    ''' When not suspended, a duplicate key throws here. While suspended, it throws only at replay,
    ''' inside the bSuspendWrite setter.
    ''' </summary>
    Public Overloads Sub Add(ByVal key As String, ByVal value As ILoadListItem)
        SyncLock m_oSuspended
            If mustSuspend() Then
                m_oSuspended.Enqueue(New Operation(Operation.tTyp.Add, key, value))
            Else
                MyBase.Add(key, value)
            End If
        End SyncLock
    End Sub
    Public Overloads Sub Clear()
        SyncLock m_oSuspended
            If mustSuspend() Then
                m_oSuspended.Enqueue(New Operation(Operation.tTyp.Clear, "", Nothing))
            Else
                MyBase.Clear()
            End If
        End SyncLock

    End Sub
End Class

''' <summary>
''' monitors adding/removing from list
''' </summary>
Friend Class DictMonitor : Implements IDictionary(Of String, ILoadListItem)

    Private m_oToMonitor As DictWrap
    Private m_bReadOnly As Boolean
    Private m_bIsLocked As Boolean


    ''' <summary>
    ''' A read-only view adds one to lRoCnt of the shared DictWrap. Writable views leave it
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByVal oToMonitor As DictWrap, ByVal bReadOnly As Boolean)
        m_oToMonitor = oToMonitor
        m_bReadOnly = bReadOnly
        m_bIsLocked = False
        If bReadOnly Then
            oToMonitor.lRoCnt = oToMonitor.lRoCnt + 1
        End If
    End Sub

    ''' <summary>
    ''' the read-only list; should be used for read-only access to elements
    ''' </summary>
    Public ReadOnly Property toMonitor() As IDictionary(Of String, ILoadListItem)
        Get
            Return m_oToMonitor

        End Get
    End Property
    ''' <summary>
    ''' all access is bocked when locked = true
    ''' </summary>
    Public Property locked() As Boolean
        Get
            Return m_bIsLocked
        End Get
        Set(ByVal value As Boolean)
            m_bIsLocked = value
            ' Every assignment by a read-only view lowers lRoCnt by one, whatever the value.
            ' Setting True and then False lowers it twice.
            If m_bReadOnly Then
                m_oToMonitor.lRoCnt = m_oToMonitor.lRoCnt - 1
            End If
        End Set
    End Property
    ''' <summary>
    ''' Every member calls this before the read-only check, so a locked read-only view reports the
    ''' lock message.
    ''' </summary>
    Private Sub throwOnLock()
        Dim oTools As New iNavTools

        If m_bIsLocked Then
            oTools.ThrowException("write access on locked list!!")
        End If
    End Sub
    Private Sub throwOnReadOnly()
        Dim oTools As New iNavTools

        If m_bReadOnly Then
            oTools.ThrowException("write access on readonly list!!")
        End If

    End Sub

    ''' <summary>
    ''' Runs the checks and stores nothing. Keyed writes go through Add(key, value), which reaches
    ''' DictWrap.Add and so honours suspension.
    ''' </summary>
    Public Sub Add(ByVal item As KeyValuePair(Of String, ILoadListItem)) Implements IDictionary(Of String, ILoadListItem).Add
        throwOnLock()
        throwOnReadOnly()
    End Sub

    Public Sub Clear() Implements IDictionary(Of String, ILoadListItem).Clear
        throwOnLock()
        throwOnReadOnly()
        m_oToMonitor.Clear()
    End Sub

    Public Function [Contains](ByVal item As KeyValuePair(Of String, ILoadListItem)) As Boolean Implements IDictionary(Of String, ILoadListItem).Contains
        throwOnLock()
    End Function

    Public Sub CopyTo(ByVal array As KeyValuePair(Of String, ILoadListItem)(), ByVal arrayIndex As Integer) Implements IDictionary(Of String, ILoadListItem).CopyTo
        throwOnLock()
    End Sub

    Public ReadOnly Property Count() As Integer Implements IDictionary(Of String, ILoadListItem).Count
        Get
            throwOnLock()
            Return m_oToMonitor.Count
        End Get
    End Property


    Public ReadOnly Property IsReadOnly() As Boolean Implements IDictionary(Of String, ILoadListItem).IsReadOnly
        Get
            throwOnLock()
        End Get
    End Property


    Public Function Remove(ByVal item As KeyValuePair(Of String, ILoadListItem)) As Boolean Implements IDictionary(Of String, ILoadListItem).Remove
        throwOnLock()
        throwOnReadOnly()
    End Function

    Public Sub Add(ByVal key As String, ByVal value As ILoadListItem) Implements IDictionary(Of String, ILoadListItem).Add
        throwOnLock()
        throwOnReadOnly()
        m_oToMonitor.Add(key, value)
    End Sub

    Public Function ContainsKey(ByVal key As String) As Boolean Implements IDictionary(Of String, ILoadListItem).ContainsKey
        throwOnLock()
        Return m_oToMonitor.ContainsKey(key)
    End Function

    Public Property Item(ByVal key As String) As ILoadListItem Implements IDictionary(Of String, ILoadListItem).Item
        Get
            throwOnLock()
            Return m_oToMonitor.Item(key)
        End Get
        Set(ByVal value As ILoadListItem)
            throwOnLock()
            throwOnReadOnly()
            ' Item is inherited from Dictionary and not shadowed by DictWrap, so this write takes
            ' effect at once even while bSuspendWrite is True.
            m_oToMonitor.Item(key) = value
        End Set
    End Property

    ''' <summary>
    ''' Keys and Values are refused in every lock state. Callers read single entries with Item,
    ''' ContainsKey or TryGetValue, or enumerate the pairs.
    ''' </summary>
    Public ReadOnly Property Keys() As System.Collections.Generic.ICollection(Of String) Implements IDictionary(Of String, Download.ILoadListItem).Keys
        Get
            Dim oTools As New iNavTools
            oTools.ThrowException("dont use values or keys!")
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' A Nothing key returns True before any check, even on a locked or read-only view. After a
    ''' removal, the count must have dropped by exactly one: from 5, a True removal must leave 4.
    ''' While the DictWrap is suspended, its Remove returns False, so the count check is skipped and
    ''' False comes back.
    ''' </summary>
    Public Overloads Function Remove1(ByVal key As String) As Boolean
        Dim b As Boolean
        Dim l As Long
        Dim oTools As New iNavTools
        If Not key Is Nothing Then

            throwOnLock()
            throwOnReadOnly()
            l = m_oToMonitor.Count
            b = m_oToMonitor.Remove(key)
            If b And l > 0 And Not l - 1 = m_oToMonitor.Count Then
                oTools.ThrowException("ahhhhh")
            End If
        Else
            Return True
        End If
        Return b
    End Function
    ''' <summary>
    ''' The interface Remove is private, so IDictionary callers reach Remove1 through it. Code
    ''' holding a DictMonitor calls Remove1 by name.
    ''' </summary>
    Private Function Remove(ByVal key As String) As Boolean Implements IDictionary(Of String, ILoadListItem).Remove
        Return Me.Remove1(key)
    End Function

    Public Function TryGetValue(ByVal key As String, ByRef value As ILoadListItem) As Boolean Implements IDictionary(Of String, ILoadListItem).TryGetValue
        throwOnLock()
        Return m_oToMonitor.TryGetValue(key, value)
    End Function

    Public ReadOnly Property Values() As System.Collections.Generic.ICollection(Of ILoadListItem) Implements IDictionary(Of String, Download.ILoadListItem).Values
        Get
            Dim oTools As New iNavTools
            oTools.ThrowException("dont use values or keys!")
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The lock is checked only when the enumerator is created. Later steps through DictEnumWrap do
    ''' not recheck it.
    ''' </summary>
    Public Overloads Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of String, ILoadListItem)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of String, ILoadListItem)).GetEnumerator
        throwOnLock()
        Return New DictEnumWrap(Me, m_oToMonitor.GetEnumerator)

    End Function

    ''' <summary>
    ''' For Each over the non-generic IEnumerable ends up here and is refused after the lock check.
    ''' </summary>
    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Dim oTools As New iNavTools
        throwOnLock()
        oTools.ThrowException("not implemented")
        Return Nothing
    End Function
End Class

''' <summary>
''' Enumerator handed out by DictMonitor. A failing step makes it restart from a fresh enumerator of
''' the same view.
''' </summary>
Friend Class DictEnumWrap : Implements IEnumerator(Of KeyValuePair(Of String, ILoadListItem))

    Private m_oList As DictMonitor

    Private m_oToWrap As IEnumerator(Of KeyValuePair(Of String, ILoadListItem))


    Public Sub New(ByVal oList As DictMonitor, ByVal oToWrap As IEnumerator(Of KeyValuePair(Of String, ILoadListItem)))
        m_oList = oList
        m_oToWrap = oToWrap
    End Sub

    Public ReadOnly Property Current() As KeyValuePair(Of String, ILoadListItem) Implements IEnumerator(Of KeyValuePair(Of String, ILoadListItem)).Current
        Get
            Return m_oToWrap.Current
        End Get

    End Property

    Private ReadOnly Property Current1() As Object Implements IEnumerator.Current
        Get
            Return m_oToWrap.Current
        End Get
    End Property

    ''' <summary>
    ''' If the inner step throws, for example because the dictionary changed during enumeration, the
    ''' enumerator is replaced and False is returned, since b was never assigned. That ends the
    ''' current loop, and a later MoveNext starts again from the first entry.
    ''' </summary>
    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext

        Dim b As Boolean

        Try
            b = m_oToWrap.MoveNext()
        Catch ex As Exception
            Reset()
            Return b
        End Try
        Return b
    End Function

    Public Sub Reset() Implements IEnumerator.Reset
        ' DictMonitor.GetEnumerator rechecks the lock and returns another DictEnumWrap, so each
        ' reset adds one layer of wrapping.
        m_oToWrap = m_oList.GetEnumerator
    End Sub

    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Me.m_oToWrap.Dispose()
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both Dispose overloads dispose only the enumerator currently wrapped.
        Me.m_oToWrap.Dispose()
    End Sub


End Class
