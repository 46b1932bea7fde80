Imports QualeVo.Common
Imports System.Xml

Namespace common.SipClientCommunicator

  Friend Class Request : Inherits QualeVo.Common.XmlEditor

    Private m_oOnFinish As ClientCommunicator.gotResponse
    Private m_oXml As XmlDocument

    Public Sub New(iReqTyp As Integer)
      buildOutline(iReqTyp, True)
    End Sub

    Public Property onFinish() As ClientCommunicator.gotResponse
      Get
        Return m_oOnFinish
      End Get
      Set(value As ClientCommunicator.gotResponse)
        m_oOnFinish = value
      End Set
    End Property

    ''' <summary>
    ''' With bShort False, host, app and callingapp blocks are added before info. The constructor
    ''' always passes True.
    ''' </summary>
    Private Sub buildOutline(iReqTyp As Integer, bShort As Boolean)
      createNew()
      addNode("request", "", True)
      If bShort = False Then
        addNode("host", "", True)
        addNode("sysinfo", "", True)
        addNode("os", "", False)
        addNode("language", "", False)
        addNode("time", "", False)
        moveUp()
        addNode("app", "", True)
        addNode("communicator", "", True)
        addNode("name", ClientCommunicator.commName, False)
        addNode("version", ClientCommunicator.commVersion, False)
        moveUp()
        addNode("callingapp", "", True)
        addNode("name", "", False)
        addNode("version", "", False)
        addNode("name", "", False)
        addNode("version", "", False)
        moveTo("request")
      End If
      addNode("info", "", True)
      addNode("userid", "", False)
      moveUp()
      ' data becomes the root, so later additions land under it. The reqtype attribute goes on
      ' that node, while Response reads restype from the server's data node.
      xmlRoot = addNode("data", "", True)
      addAttrib("reqtype", iReqTyp.ToString())
    End Sub

  End Class
End Namespace
