' Ties a LockableSemaphore's holds to specific objects per thread: WaitOne(obj) takes read access,
' lock(obj) takes write access, and release(obj) and unlock(obj) give them back. A dictionary
' keyed by managed thread id lists the objects each thread holds and whether each hold is
' read-only. It is checked and updated under its own SyncLock, while the base wait happens outside
' it. The parameterless base overloads throw here, so callers must pass the object.
Option Explicit On
Imports System.Threading
Imports System.Collections.Generic

Namespace common
Class SingleObjectLock
    Inherits LockableSemaphore

    Private Class ObjectAccess
        Public oObj As Object
        Public bReadOnly As Boolean

        Public Sub New(ByVal onObj As Object, ByVal bnReadOnly As Boolean)
            oObj = onObj
            bReadOnly = bnReadOnly
        End Sub
    End Class

    ' use of dictonary hides code 2 grumbles in programm 8.10.2008
    Private m_oOwned As Dictionary(Of Integer, List(Of ObjectAccess))

    Public Sub New()
        MyBase.New(False)
        m_oOwned = New Dictionary(Of Integer, List(Of ObjectAccess))(50)
    End Sub

    ''' <summary>
    ''' A thread may request an object it already holds, but it throws if it holds write access to
    ''' any other object. The object is recorded as read-only only after the base wait succeeds, and
    ''' only on the first request. A timeout returns False without recording the object.
    ''' </summary>
    Public Overloads Function WaitOne(ByVal oObj As Object, ByVal millisecondsTimeout As Integer, ByVal exitContext As Boolean) As Boolean

        Dim ol As List(Of ObjectAccess) = Nothing
        Dim bNotOwnedObject As Boolean = True

        SyncLock m_oOwned
            If m_oOwned.TryGetValue(System.Threading.Thread.CurrentThread.ManagedThreadId, ol) Then
                For Each oac As ObjectAccess In ol
                    If oac.oObj Is oObj Then
                        bNotOwnedObject = False
                    Else
                        If oac.bReadOnly = False Then
                            Throw New Exception("ERROR: requesting read access with open write access on a different object")
                        End If
                    End If
                Next
            Else
                ol = New List(Of ObjectAccess)
                m_oOwned.Add(System.Threading.Thread.CurrentThread.ManagedThreadId, ol)
            End If
        End SyncLock

        If MyBase.WaitOne(millisecondsTimeout, exitContext) Then
            If bNotOwnedObject = True Then
                'first lock for this object
                ol.Add(New ObjectAccess(oObj, True))
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Throws if the thread holds any other object, and an existing hold on the same object is
    ''' upgraded to write in place. A new hold is recorded only after the base lock is acquired.
    ''' </summary>
    Overloads Sub lock(ByVal oObj As Object)

        Dim ol As List(Of ObjectAccess) = Nothing
        Dim bNotOwnedObject As Boolean = True
        SyncLock m_oOwned
            If m_oOwned.TryGetValue(System.Threading.Thread.CurrentThread.ManagedThreadId, ol) Then
                For Each oac As ObjectAccess In ol
                    If oac.oObj Is oObj Then
                        bNotOwnedObject = False
                        oac.bReadOnly = False
                    Else
                        Throw New Exception("ERROR: requesting access on a different object while keeping write lock")
                    End If
                Next
            Else
                ol = New List(Of ObjectAccess)
                m_oOwned.Add(System.Threading.Thread.CurrentThread.ManagedThreadId, ol)
            End If
        End SyncLock

        MyBase.lock()

        If bNotOwnedObject = True Then
            'first lock for this object
            ol.Add(New ObjectAccess(oObj, False))
        End If
    End Sub

    Overrides Sub unlock()
        Throw New Exception("not implemented")
    End Sub

    Overrides Sub release()
        Throw New Exception("not implemented")
    End Sub

    ''' <summary>
    ''' Removes this thread's record of oObj, and unlocks the base even if no record matched. The
    ''' thread's list stays in the dictionary. A thread that never requested an object has no list,
    ''' and the lookup throws KeyNotFoundException.
    ''' </summary>
    Overloads Sub unlock(ByVal oObj As Object)

        SyncLock m_oOwned
            For Each oac As ObjectAccess In m_oOwned.Item(System.Threading.Thread.CurrentThread.ManagedThreadId)
                If oac.oObj Is oObj Then
                    m_oOwned.Item(System.Threading.Thread.CurrentThread.ManagedThreadId).Remove(oac)
                    Exit For
                End If
            Next
        End SyncLock

        MyBase.unlock()
    End Sub

    Overloads Sub release(ByVal oObj As Object)

        SyncLock m_oOwned
            For Each oac As ObjectAccess In m_oOwned.Item(System.Threading.Thread.CurrentThread.ManagedThreadId)
                ' Only a record that is still read-only is removed, so a hold upgraded by lock
                ' keeps its record after release.
                If oac.oObj Is oObj And oac.bReadOnly = True Then
                    m_oOwned.Item(System.Threading.Thread.CurrentThread.ManagedThreadId).Remove(oac)
                    Exit For
                End If
            Next
        End SyncLock

        MyBase.release()
    End Sub

    Overrides Function WaitOne(ByVal millisecondsTimeout As Integer, ByVal exitContext As Boolean) As Boolean
        Throw New Exception("not implemented")
    End Function

    Overrides Sub lock()
        Throw New Exception("not implemented")
    End Sub


End Class
End Namespace
