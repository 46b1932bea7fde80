''' <summary>
''' Manages raising of COM-events
''' </summary>
Friend Class ComInterfaceEvents : Inherits common.BasicImageEvents

    ''' <summary>
    ''' Values run 100, 101 and 102 by auto-increment. raiseNow dispatches on them and returns False
    ''' for any other value.
    ''' </summary>
    Private Enum tEventTyp As Integer

        ET_VB6IFFORMCLOSED = 100
        ET_GETPAGEASYNC
        ET_BOOSTASYNC
    End Enum

    ''' <summary>
    ''' Event payload that adds iChId to the sCc, sDocNo, sKd and iPgNo fields of tEventData.
    ''' raiseNow casts to this type before it dispatches.
    ''' </summary>
    Private Class ComEventData : Inherits tEventData

        Public iChId As Integer

    End Class

    Public Event VB6IFFORMCLOSED()

    Public Event GetPageAsync(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal iPgNo As Integer, ByVal iChId As Integer)

    Public Event BoostAsync(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal iPgNo As Integer, ByVal iChId As Integer)

    ''' <summary>
    ''' Documents whose events may be delivered, keyed by DownloadDocument.getUniqueKey. raiseNow
    ''' drops document events whose key is not in here.
    ''' </summary>
    Private m_oToRaise As Hashtable

    Public Sub New()

        MyBase.New(True)

        m_oToRaise = New Hashtable

    End Sub

    Public Sub addToRaise(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String)

        Dim oDocument As DownloadDocument

        oDocument = New DownloadDocument
        oDocument.cc = sCc
        oDocument.docno = sDocNo
        oDocument.kd = sKd

        ' A key that is already present is left as it is, so repeated calls for the same document
        ' keep one entry.
        If Not m_oToRaise.ContainsKey(oDocument.getUniqueKey) Then

            m_oToRaise.Add(oDocument.getUniqueKey, oDocument)

        End If

    End Sub

    Public Sub delFromRaise(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String)

        Dim oDocument As DownloadDocument

        oDocument = New DownloadDocument
        oDocument.cc = sCc
        oDocument.docno = sDocNo
        oDocument.kd = sKd

        ' Any exception from building the key or removing it is swallowed, so deleting a document
        ' that was never registered does nothing.
        Try
            m_oToRaise.Remove(oDocument.getUniqueKey)
        Catch ex As Exception
        End Try

    End Sub

    Public Function isInRaise(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String) As Boolean

        ' Looks up with buildUniqueKey and page 0 instead of getUniqueKey. It matches entries from
        ' addToRaise only where both give the same key for the same three values.
        Return m_oToRaise.Contains(DownloadDocument.buildUniqueKey(sCc, sDocNo,
                                                                   sKd, 0))

    End Function

    Public Sub RaiseVB6IFFORMCLOSED()

        Dim oData As ComEventData

        oData = New ComEventData

        oData.lEventTyp = tEventTyp.ET_VB6IFFORMCLOSED
        ' sCc, sDocNo and sKd stay unset, so raiseNow skips the registration check for this event.
        raise(oData)

    End Sub

    Public Sub RaiseGetPageAsync(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal iPgNo As Integer, ByVal iChId As Integer)

        Dim oData As ComEventData

        oData = New ComEventData

        oData.lEventTyp = tEventTyp.ET_GETPAGEASYNC
        oData.sCc = sCc
        oData.sDocNo = sDocno
        oData.sKd = sKd
        oData.iPgNo = iPgNo
        oData.iChId = iChId

        raise(oData)

    End Sub

    Public Sub RaiseBoostAsync(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal iPgNo As Integer, ByVal iChId As Integer)

        Dim oData As ComEventData

        oData = New ComEventData

        oData.lEventTyp = tEventTyp.ET_BOOSTASYNC
        oData.sCc = sCc
        oData.sDocNo = sDocno
        oData.sKd = sKd
        oData.iPgNo = iPgNo
        oData.iChId = iChId

        raise(oData)

    End Sub

    ''' <summary>
    ''' Returns False without raising when the data is Nothing or names a document not in
    ''' m_oToRaise. Otherwise the base class gets the first chance, and only data it does not handle
    ''' is dispatched to the events below.
    ''' </summary>
    Protected Overrides Function raiseNow(ByVal oEventData As Object) As Boolean

        Dim oTypedData As common.BasicImageEvents.tEventData
        Dim oComData As ComEventData

        oTypedData = CType(oEventData, common.BasicImageEvents.tEventData)

        If oEventData Is Nothing Then

            Return False

        Else

            ' The check applies only when all three document fields are set. Data with any of them
            ' Nothing passes through.
            If Not (oTypedData.sCc Is Nothing Or oTypedData.sDocNo Is Nothing Or oTypedData.sKd Is Nothing) Then

                If Not isInRaise(oTypedData.sCc, oTypedData.sDocNo, oTypedData.sKd) Then

                    Return False

                End If

            End If

        End If

        ' When the base returns True, this method returns True without raising any of this class's
        ' events.
        If MyBase.raiseNow(oEventData) Then

            Return True

        Else

            oComData = CType(oEventData, ComEventData)

            Select Case oComData.lEventTyp

                Case tEventTyp.ET_VB6IFFORMCLOSED

                    RaiseEvent VB6IFFORMCLOSED()

                Case tEventTyp.ET_GETPAGEASYNC

                    RaiseEvent GetPageAsync(oComData.sCc, oComData.sDocNo, oComData.sKd, oComData.iPgNo, oComData.iChId)

                Case tEventTyp.ET_BOOSTASYNC

                    RaiseEvent BoostAsync(oComData.sCc, oComData.sDocNo, oComData.sKd, oComData.iPgNo, oComData.iChId)

                Case Else

                    Return False

            End Select

            Return True

        End If

    End Function

End Class
