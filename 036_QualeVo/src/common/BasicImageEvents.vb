' Turns calls about document and page loading into typed events, with a dispatch step in the base
' class between them. Each Raise method packs its arguments into one tEventData, tags it with an
' event type and hands it to the inherited raise. raiseNow turns such a record back into the
' matching event by its tag. Values that listeners may change (iRet, bRaiseData, page bytes) reach
' the events ByRef through fields of that same record. The Raise method copies them back after
' raise returns.
Option Strict Off
Option Explicit On

Namespace common

    Friend Partial Class BasicImageEvents
        Inherits BasicEventManager

        ''' <summary>
        ''' These are the tags stored in tEventData.lEventTyp. The first five values count up from
        ''' 0, so ET_MAX is 4 and no event uses it. ET_PAGELOADED is set explicitly to 5, past
        ''' ET_MAX.
        ''' </summary>
        Protected Enum tEventTyp
            ET_DOCSTATUSCHANGED = 0
            ET_GOTDOCINFO
            ET_PAGESTATUSCHANGED
            ET_GOTPAGEDATA
            ET_MAX

            ET_PAGELOADED = 5
        End Enum

        ''' <summary>
        ''' One record type carries the arguments of every event. Each Raise method fills only the
        ''' fields its event uses and leaves the rest at their defaults.
        ''' </summary>
        Protected Class tEventData
            Public sCc As String
            Public sDocNo As String
            Public sKd As String
            Public iStatus As Integer
            Public iPgNo As Integer
            Public iTyp As Integer
            Public oData As Byte()
            Public iRot As Integer
            Public iZoom As Integer
            Public iPgCnt As Integer
            Public iBibPos As Integer
            Public iDscPos As Integer
            Public iClmPos As Integer
            Public iFigPos As Integer
            Public iRepPos As Integer
            ''' <summary>
            ''' Carries the ByRef bRaiseData flag of PageStatusChanged in and out of the handlers.
            ''' </summary>
            Public bCanRaise As Boolean
            ''' <summary>
            ''' Carries the ByRef iRet of DocStatusChanged and PageStatusChanged in and out of the
            ''' handlers.
            ''' </summary>
            Public iRet As Integer
            ''' <summary>
            ''' Holds a tEventTyp value, and raiseNow picks the event by it.
            ''' </summary>
            Public lEventTyp As Long
#Region "Constructors"
            Public Sub New()
            End Sub
#End Region
        End Class

        Public Event DocStatusChanged(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal iStatus As Integer, ByRef iRet As Integer)
        Public Event GotDocInfo(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal iPgCnt As Integer, ByVal iBibPos As Integer, ByVal iDscPos As Integer, ByVal iClmPos As Integer, ByVal iFigPos As Integer, ByVal iRepPos As Integer)
        Public Event PageLoaded(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal oData As Byte(), ByVal iPgNo As Integer, ByVal iPgCnt As Integer, ByVal iBibPos As Integer, ByVal iDscPos As Integer, ByVal iClmPos As Integer, ByVal iFigPos As Integer, ByVal iRepPos As Integer)
        Public Event PageStatusChanged(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal iPgNo As Integer, ByVal iStatus As Integer, ByVal iTyp As Integer, ByRef iRet As Integer, ByRef bRaiseData As Boolean)
        Public Event GotPageData(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal iPgNo As Integer, ByRef oData As Byte(), ByVal iRot As Integer, ByVal iZoom As Integer)

#Region "Constructors"
        ''' <summary>
        ''' Passes bMT unchanged to BasicEventManager; this class does not read it.
        ''' </summary>
        Public Sub New(ByVal bMT As Boolean)
            MyBase.New(bMT)
        End Sub
#End Region

#Region "public events"
        ''' <summary>
        ''' iRet goes into the record and is read back from it on the last line. The copy back only
        ''' picks up a change that a handler made before raise returned. For example, a handler that
        ''' sets iRet to 1 in time leaves the caller holding 1.
        ''' </summary>
        Public Sub RaiseDocStatusChanged(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal iStatus As Integer, ByRef iRet As Integer)
            Dim oData As New tEventData

            oData.sCc = sCc
            oData.sDocNo = sDocNo
            oData.sKd = sKd
            oData.iStatus = iStatus
            oData.iRet = iRet
            oData.lEventTyp = tEventTyp.ET_DOCSTATUSCHANGED
            raise(oData)
            iRet = oData.iRet
        End Sub

        Public Sub RaiseGotDocInfo(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal iPgCnt As Integer, ByVal iBibPos As Integer, ByVal iDscPos As Integer, ByVal iClmPos As Integer, ByVal iFigPos As Integer, ByVal iRepPos As Integer)
            Dim oData As New tEventData

            oData.sCc = sCc
            oData.sDocNo = sDocNo
            oData.sKd = sKd
            oData.iPgCnt = iPgCnt
            oData.iBibPos = iBibPos
            oData.iDscPos = iDscPos
            oData.iClmPos = iClmPos
            oData.iFigPos = iFigPos
            oData.iRepPos = iRepPos
            oData.lEventTyp = tEventTyp.ET_GOTDOCINFO
            raise(oData)
        End Sub

        ''' <summary>
        ''' Takes the key, the page count (from pgMax) and the section positions from inDoc rather
        ''' than from separate arguments. It then adds the page bytes and the page number.
        ''' </summary>
        Public Sub RaisePageLoaded(ByVal inDoc As DownloadDocument, ByVal oData As Byte(), ByVal iPgNo As Integer)
            Dim oEvntData As New tEventData

            oEvntData.sCc = inDoc.cc
            oEvntData.sDocNo = inDoc.docno
            oEvntData.sKd = inDoc.kd
            oEvntData.iPgNo = iPgNo
            oEvntData.iPgCnt = inDoc.pgMax
            oEvntData.iBibPos = inDoc.iBibPos
            oEvntData.iDscPos = inDoc.iDscPos
            oEvntData.iClmPos = inDoc.iClmPos
            oEvntData.iFigPos = inDoc.iFigPos
            oEvntData.iRepPos = inDoc.iRepPos
            oEvntData.lEventTyp = tEventTyp.ET_PAGELOADED
            oEvntData.oData = oData
            raise(oEvntData)
        End Sub

        ''' <summary>
        ''' Both iRet and bRaiseData travel through the record and are read back afterwards. This
        ''' lets handlers change the return code and the flag before the caller sees them.
        ''' </summary>
        Public Sub RaisePageStatusChanged(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal iPgNo As Integer, ByVal iStatus As Integer, ByVal iTyp As Integer, ByRef iRet As Integer, ByRef bRaiseData As Boolean)
            Dim oData As New tEventData

            oData.sCc = sCc
            oData.sDocNo = sDocNo
            oData.sKd = sKd
            oData.iPgNo = iPgNo
            oData.iStatus = iStatus
            oData.iTyp = iTyp
            oData.bCanRaise = bRaiseData
            oData.iRet = iRet
            oData.lEventTyp = tEventTyp.ET_PAGESTATUSCHANGED
            raise(oData)
            iRet = oData.iRet
            bRaiseData = oData.bCanRaise
        End Sub

        ''' <summary>
        ''' oData is ByRef. The array passed in goes to the handlers, and any array a handler
        ''' assigns to its oData argument replaces the caller's once raise returns.
        ''' </summary>
        Public Sub RaiseGotPageData(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal iPgNo As Integer, ByRef oData As Byte(), ByVal iRot As Integer, ByVal iZoom As Integer)
            Dim oEvntData As New tEventData

            oEvntData.sCc = sCc
            oEvntData.sDocNo = sDocNo
            oEvntData.sKd = sKd
            oEvntData.iPgNo = iPgNo
            oEvntData.oData = oData
            oEvntData.iRot = iRot
            oEvntData.iZoom = iZoom
            oEvntData.lEventTyp = tEventTyp.ET_GOTPAGEDATA
            raise(oEvntData)
            oData = oEvntData.oData
        End Sub
#End Region

#Region "interface BasicEventManager"
        ''' <summary>
        ''' Dispatches one record by its event tag and returns whether the tag matched a known
        ''' event. RaiseEvent with a ByRef parameter bound to a record field writes a handler's
        ''' change into that field. The Raise methods read those changes back from the record.
        ''' </summary>
        Protected Overrides Function raiseNow(ByVal oEventData As System.Object) As Boolean
            Dim iRet As Integer
            ' CType throws InvalidCastException for any object that is not a tEventData.
            Dim oData As tEventData = CType(oEventData, tEventData)

            Select Case oData.lEventTyp
                Case tEventTyp.ET_DOCSTATUSCHANGED
                    RaiseEvent DocStatusChanged(oData.sCc, oData.sDocNo, oData.sKd, oData.iStatus, oData.iRet)

                Case tEventTyp.ET_GOTDOCINFO
                    RaiseEvent GotDocInfo(oData.sCc, oData.sDocNo, oData.sKd, oData.iPgCnt, oData.iBibPos, oData.iDscPos, oData.iClmPos, oData.iFigPos, oData.iRepPos)

                Case tEventTyp.ET_PAGESTATUSCHANGED
                    RaiseEvent PageStatusChanged(oData.sCc, oData.sDocNo, oData.sKd, oData.iPgNo, oData.iStatus, oData.iTyp, oData.iRet, oData.bCanRaise)

                Case tEventTyp.ET_GOTPAGEDATA
                    RaiseEvent GotPageData(oData.sCc, oData.sDocNo, oData.sKd, oData.iPgNo, oData.oData, oData.iRot, oData.iZoom)

                Case tEventTyp.ET_PAGELOADED
                    RaiseEvent PageLoaded(oData.sCc, oData.sDocNo, oData.sKd, oData.oData, oData.iPgNo, oData.iPgCnt, oData.iBibPos, oData.iDscPos, oData.iClmPos, oData.iFigPos, oData.iRepPos)

                ' ET_MAX and any other unknown tag raise nothing and return False.
                Case Else
                    Return False
            End Select

            Return True
        End Function
#End Region

    End Class

End Namespace
