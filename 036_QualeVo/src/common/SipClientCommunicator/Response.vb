Imports QualeVo.Common

Namespace common.SipClientCommunicator

  ''' <summary>
  ''' Parses a server reply. It reads host and handler details, then moves the root to response\data
  ''' and reads its restype.
  ''' </summary>
  Friend Class Response : Inherits QualeVo.Common.XmlEditor

    Private m_sOs, m_sLg, m_sTm, m_sSrvAppNm, m_sSrvAppVsn, m_sSrvHanNm, m_sSrvHanVsn As String
    Private m_iResTyp As Integer

    Public Sub New(sXml As String)
      ' An empty body, or XML that fails to load, skips parsing and leaves resTyp at 0.
      ' regainServerStatus treats 0 as an unknown type.
      If sXml.Length > 0 Then
        Try
          xmlSource = sXml
        Catch e As Exception
          Exit Sub
        End Try
        init()
      End If
    End Sub

    Private Sub init()
      moveTo("response\host\sysinfo")
      m_sOs = getSubNodeValue("os")
      m_sLg = getSubNodeValue("language")
      m_sTm = getSubNodeValue("time")
      move("..\app\communicator")
      m_sSrvAppNm = getSubNodeValue("name")
      m_sSrvAppVsn = getSubNodeValue("version")
      move("..\calledhandler")
      m_sSrvHanNm = getSubNodeValue("name")
      m_sSrvHanVsn = getSubNodeValue("version")
      xmlRoot = moveTo("response\data")
      ' Integer.Parse runs outside the constructor's Try, so a missing or non-numeric restype
      ' throws to the caller.
      m_iResTyp = Integer.Parse(attribValue("restype"))
    End Sub

    Public ReadOnly Property resTyp() As Integer
      Get
        Return m_iResTyp
      End Get
    End Property

  End Class
End Namespace
