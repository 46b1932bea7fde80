' Routes download notifications through one place so a caller can hold some of them back while it
' works. Each public Raise method packs its arguments into a tEventData record and passes it to
' raise. raise either dispatches the record at once or, for blockable kinds while block is on,
' parks it in a queue. Turning block off for the last time drains that queue in arrival order.
' Request-done and response start/end records are never blockable, so they reach listeners even
' while everything else is held.
Namespace Download
Friend Class DownloadEventManager

  Public Event DocStatusChanged(ByVal oPat As LoadItem, ByVal iStatus As Integer)
  Public Event GotDocInfo(ByVal oPat As LoadItem)
  Public Event PageStatusChanged(ByVal oPat As LoadItem, _
                                 ByVal iPgNo As Integer, _
                                 ByVal iStatus As Integer, _
                                 ByVal iTyp As Integer, _
                                 ByRef bRaiseData As Boolean)

  Public Event GotPageData(ByVal oPat As LoadItem, _
                           ByVal iPgNo As Integer, _
                           ByRef oData() As Byte, _
                           ByVal iRot As Integer, _
                           ByVal iZoom As Integer)
  Public Event PatRequestDone(ByVal oPat As LoadItem, _
                              ByVal oEx As LoadException)

  Public Event ResponseStart()
  Public Event ResponseEnd()

  Private Enum tEventTyp As Integer
    ET_DOCSTATUSCHANGED
    ET_GOTDOCINFO
    ET_PAGESTATUSCHANGED
    ET_GOTPAGEDATA
    ET_PATREQUESTDONE
    ET_RESPONSESTART
    ET_RESPONSEEND
  End Enum

  ''' <summary>
  ''' One record carries the arguments of any event kind; only the fields that kind uses are filled,
  ''' and the rest keep their defaults. Being a structure, a queued record keeps the values it had
  ''' when enqueued, but oData still refers to the caller's array.
  ''' </summary>
  Private Structure tEventData
    Public oPat As LoadItem
    Public iStatus As Integer
    Public iPgNo As Integer
    Public iTyp As Integer
    Public oData() As Byte
    Public iRot As Integer
    Public iZoom As Integer
    Public oEx As LoadException
    Public lEventTyp As tEventTyp
    Public bCanBeBlocked As Boolean
  End Structure

  ''' <summary>
  ''' Nesting count of block requests: each True set adds one and each False set subtracts one.
  ''' Events are held while the count is above zero, so two True sets need two False sets before
  ''' anything queued is released.
  ''' </summary>
  Private m_iBlock As Integer

  Private m_oBlockedEvents As New Queue
  ''' <summary>
  ''' Guards the counter and the queue together, so another thread's raise cannot enqueue while a
  ''' drain is emptying the queue.
  ''' </summary>
  Private m_oBlockedEventsAccess As New System.Threading.Mutex(False)

  Public Property block() As Boolean
    Get
      Return (m_iBlock > 0)
    End Get
    Set(ByVal Value As Boolean)
      m_oBlockedEventsAccess.WaitOne()
      Try

      m_iBlock += IIf(Value, 1, -1)

      ' Only the step that brings the count back to zero drains the queue. The mutex is still held
      ' here; a Mutex can be re-entered by its owning thread, so the nested raise calls take it
      ' again while other threads wait for the drain to finish.
      If m_iBlock = 0 Then
        raiseBlocked()
      End If

      Finally
        m_oBlockedEventsAccess.ReleaseMutex()
      End Try
    End Set
  End Property

  ''' <summary>
  ''' Blockable records are queued under the mutex when block is on and go no further. Every other
  ''' record falls through to the Select and raises its event on the calling thread after the mutex
  ''' is released.
  ''' </summary>
  Private Sub raise(ByVal oEventData As tEventData)
    Dim lT1 As Integer
    Dim lT2 As Integer
    Dim sTyp As String

    If oEventData.bCanBeBlocked Then
      m_oBlockedEventsAccess.WaitOne()
      Try
        If block Then
          m_oBlockedEvents.Enqueue(oEventData)
          Exit Sub
        End If
      Finally
        m_oBlockedEventsAccess.ReleaseMutex()
      End Try
    End If

    lT1 = System.Environment.TickCount
    sTyp = ""
    Select Case oEventData.lEventTyp

      Case tEventTyp.ET_DOCSTATUSCHANGED

        sTyp = "ET_DOCSTATUSCHANGED"
        RaiseEvent DocStatusChanged(oEventData.oPat, oEventData.iStatus)

      Case tEventTyp.ET_GOTDOCINFO

        sTyp = "ET_GOTDOCINFO"
        RaiseEvent GotDocInfo(oEventData.oPat)

      Case tEventTyp.ET_GOTPAGEDATA

        sTyp = "ET_GOTPAGEDATA"
        RaiseEvent GotPageData(oEventData.oPat, _
                               oEventData.iPgNo, _
                               oEventData.oData, _
                               oEventData.iRot, _
                               oEventData.iZoom)

      Case tEventTyp.ET_PAGESTATUSCHANGED

        sTyp = "ET_PAGESTATUSCHANGED"
        ' Handlers get a literal False for the ByRef flag, so nothing they assign comes back to
        ' the caller of RaisePageStatusChanged.
        RaiseEvent PageStatusChanged(oEventData.oPat, _
                                     oEventData.iPgNo, _
                                     oEventData.iStatus, _
                                     oEventData.iTyp, _
                                     False)
      Case tEventTyp.ET_PATREQUESTDONE

        sTyp = "ET_PATREQUESTDONE"
        RaiseEvent PatRequestDone(oEventData.oPat, oEventData.oEx)


      Case tEventTyp.ET_RESPONSESTART
        sTyp = "ET_RESPONSESTART"
        RaiseEvent ResponseStart()

      Case tEventTyp.ET_RESPONSEEND
        sTyp = "ET_RESPONSEEND"
        RaiseEvent ResponseEnd()

    End Select
    lT2 = System.Environment.TickCount


  End Sub

  ''' <summary>
  ''' Called only from the block setter with the mutex held and the count at zero, so each dequeued
  ''' record passes the block check in raise and is dispatched in queue order. The untyped queue
  ''' returns boxed records, which CType unboxes.
  ''' </summary>
  Private Sub raiseBlocked()
    Dim oEventData As tEventData

    Dim oDo As Object
    While m_oBlockedEvents.Count > 0
      oDo = m_oBlockedEvents.Dequeue

      oEventData = CType(oDo, tEventData)

      raise(oEventData)


    End While

  End Sub
  Public Sub RaiseDocStatusChanged(ByVal oPat As LoadItem, ByVal iStatus As Integer)

    Dim oEventData As tEventData

    oEventData.bCanBeBlocked = True
    oEventData.lEventTyp = tEventTyp.ET_DOCSTATUSCHANGED
    oEventData.oPat = oPat
    oEventData.iStatus = iStatus

    raise(oEventData)

  End Sub

  Public Sub RaiseGotDocInfo(ByVal oPat As LoadItem)

    Dim oEventData As tEventData

    oEventData.bCanBeBlocked = True
    oEventData.lEventTyp = tEventTyp.ET_GOTDOCINFO
    oEventData.oPat = oPat

    raise(oEventData)


  End Sub

  Public Sub RaisePageStatusChanged(ByVal oPat As LoadItem, _
                                    ByVal iPgNo As Integer, _
                                    ByVal iStatus As Integer, _
                                    ByVal iTyp As Integer, _
                                    ByRef bRaiseData As Boolean)
    ' The caller's flag is set True before the record is queued or raised, and nothing later
    ' changes it, so it comes back True even while the event is held.
    bRaiseData = True
    Dim oEventData As tEventData

    oEventData.bCanBeBlocked = True
    oEventData.lEventTyp = tEventTyp.ET_PAGESTATUSCHANGED
    oEventData.oPat = oPat
    oEventData.iPgNo = iPgNo
    oEventData.iStatus = iStatus
    oEventData.iTyp = iTyp

    raise(oEventData)

  End Sub

  Public Sub RaiseGotPageData(ByVal oPat As LoadItem, _
                              ByVal iPgNo As Integer, _
                              ByRef oData() As Byte, _
                              ByVal iRot As Integer, _
                              ByVal iZoom As Integer)
    Dim oEventData As tEventData

    oEventData.bCanBeBlocked = True
    oEventData.lEventTyp = tEventTyp.ET_GOTPAGEDATA
    oEventData.oPat = oPat
    oEventData.iPgNo = iPgNo
    ' Only the array reference is stored, so if the caller refills the array before a held event
    ' is released, handlers see the new contents.
    oEventData.oData = oData
    oEventData.iRot = iRot
    oEventData.iZoom = iZoom
    raise(oEventData)

  End Sub

  Public Sub RaisePatRequestDone(ByVal oPat As LoadItem, _
                                 ByVal oEx As LoadException)

    Dim oEventData As tEventData

    ' Not blockable, so request completion is reported at once even inside a blocked section.
    oEventData.bCanBeBlocked = False
    oEventData.lEventTyp = tEventTyp.ET_PATREQUESTDONE
    oEventData.oPat = oPat
    oEventData.oEx = oEx

    raise(oEventData)

  End Sub

  Public Sub RaiseResponseStart()

    Dim oEventData As tEventData

    oEventData.bCanBeBlocked = False
    oEventData.lEventTyp = tEventTyp.ET_RESPONSESTART

    raise(oEventData)

  End Sub

  Public Sub RaiseResponseEnd()

    Dim oEventData As tEventData

    oEventData.bCanBeBlocked = False
    oEventData.lEventTyp = tEventTyp.ET_RESPONSEEND

    raise(oEventData)

  End Sub

End Class
End Namespace
