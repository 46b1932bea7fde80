' Wraps an XmlDocument with a movable cursor so callers can navigate and build XML step by step.
' Navigation (moveTo, move, moveUp, moveNext, movePrevious) and creation (addNode, addCNode,
' addAttrib) all work relative to the location property. That property remembers the last non-null
' node, so stepping past the end still leaves a usable position. Attribute values are stored with
' a trailing "$" marker that attribValue strips, and binary content is kept as base64 text flagged
' by a coded attribute.
Imports System.Runtime.InteropServices
Imports System.XML

Namespace Common
Friend Class XmlEditor

    Private m_oXml As XmlDocument
    Private m_oRoot As XmlNode
    Private m_oLocation As XmlNode
    Private m_oLastLocation As XmlNode

    ''' <summary>
    ''' The getter returns the document's markup; the setter replaces the document via createNew
    ''' before parsing value, so a parse failure leaves an empty document with the cursor on it.
    ''' </summary>
    Public Property xmlSource() As String
        Get
            Return xml.InnerXml
        End Get
        Set(ByVal value As String)
            Call createNew()
            Try
                xml.InnerXml = value
            Catch ex As Exception
                Throw ex
            End Try
        End Set
    End Property

    Public Property xmlDoc() As XmlDocument
        Get
            Return m_oXml
        End Get
        Set(ByVal value As XmlDocument)
            m_oXml = value
        End Set
    End Property
    ''' <summary>
    ''' Falls back to the document itself when no root node was assigned, so moveTo starts from the
    ''' document node by default.
    ''' </summary>
    Public Property xmlRoot() As XmlNode
        Get
            If m_oRoot Is Nothing Then Return xml
            Return m_oRoot
        End Get
        Set(ByVal value As XmlNode)
            m_oRoot = value
        End Set
    End Property
    Private ReadOnly Property xml() As XmlDocument
        Get
            If m_oXml Is Nothing Then Throw New Exception("Xml Document not set!")
            Return m_oXml
        End Get
    End Property
    ''' <summary>
    ''' When the current node is Nothing, as after moveNext past the last sibling, the getter yields
    ''' the node held before. The setter saves the outgoing node only if it is not Nothing, so
    ''' repeated Nothing assignments keep the earlier saved node.
    ''' </summary>
    Public Property location() As XmlNode
        Get
            If m_oLocation Is Nothing Then Return m_oLastLocation
            Return m_oLocation
        End Get
        Set(ByVal Value As XmlNode)
            If Not (m_oLocation) Is Nothing Then m_oLastLocation = m_oLocation
            m_oLocation = Value
        End Set
    End Property

    Public Sub createNew()
        m_oXml = New XmlDocument
        ' With no resolver, external resources referenced by loaded markup are not fetched.
        m_oXml.XmlResolver = Nothing
        location = m_oXml
    End Sub
    Public Sub moveUp()
        location = location.ParentNode
    End Sub
    Public Function moveTo(ByVal sPath As String) As XmlNode
        location = xmlRoot
        Return move(sPath)
    End Function
    ''' <summary>
    ''' Splits on backslash and applies each token in turn as an XPath for SelectSingleNode, with
    ''' ".." moving to the parent. If a token matches nothing it returns Nothing and leaves the
    ''' cursor on the last node matched, so "a\x" with no x leaves it on a.
    ''' </summary>
    Public Function move(ByVal sPath As String) As XmlNode
        Dim aPath() As String = sPath.Split("\")
        Dim sToken As String
        For Each sToken In aPath
            If sToken = ".." Then
                moveUp()
            ElseIf sToken = "." Then
                ' Reassigning the same node keeps the position but records it as the last
                ' location.
                location = location
            Else
                If location.SelectSingleNode(sToken) Is Nothing Then
                    Return Nothing
                Else
                    location = location.SelectSingleNode(sToken)
                End If
            End If
        Next
        Return location
    End Function
    ''' <summary>
    ''' Example: addAttrib("coded", "True") stores "True$", which attribValue reads back as "True";
    ''' with no As clause the attribute is returned typed as Object.
    ''' </summary>
    Public Function addAttrib(ByVal sName As String, ByVal sValue As String)
        Dim oAttr As XmlAttribute
        oAttr = xml.CreateNode(XmlNodeType.Attribute, sName, "")
        location.Attributes.Append(oAttr)
        sValue += "$"
        oAttr.Value = sValue
        Return oAttr
    End Function
    ''' <summary>
    ''' The new element becomes the last child of the cursor, and with bFollow the cursor moves into
    ''' it so later adds nest inside.
    ''' </summary>
    Public Function addNode(ByVal sName As String, ByVal sValue As String, ByVal bFollow As Boolean) As XmlNode
        Dim oNode As XmlNode
        oNode = xml.CreateNode(XmlNodeType.Element, sName, "")
        location.AppendChild(oNode)
        oNode.InnerText = sValue
        If bFollow Then location = oNode
        Return oNode
    End Function
	Public Function addCNode(ByVal sName As String, ByVal sValue() As Byte, ByVal bFollow As Boolean) As XmlNode
		Dim oNode As XmlNode
		oNode = xml.CreateNode(XmlNodeType.Element, sName, "")
		location.AppendChild(oNode)
		oNode.InnerText = Convert.ToBase64String(sValue)
		' The cursor enters the new node so addAttrib can flag it as coded, then goes back to the
		' parent unless bFollow is set.
		location = oNode
		addAttrib("coded", "True")
		If Not bFollow Then location = location.ParentNode
		Return oNode
	End Function
    ''' <summary>
    ''' Reads the field, not the location property, so it reports True after stepping past the first
    ''' or last sibling even though location still returns the old node.
    ''' </summary>
    Public Function EOF() As Boolean
        Return (m_oLocation Is Nothing)
    End Function
    Public Function moveNext() As XmlNode
        location = location.NextSibling
        Return location
    End Function
    Public Function movePrevious() As XmlNode
        location = location.PreviousSibling
        Return location
    End Function
    Public Function hasSubNode(ByVal sName As String) As Boolean
        Return Not (location.SelectSingleNode(sName) Is Nothing)
    End Function
    ''' <summary>
    ''' Steps into sName, reads it and steps up once, so the cursor returns to where it started only
    ''' when sName is a single level.
    ''' </summary>
    Public Function getSubNodeValue(ByVal sName As String) As String
        Call move(sName)
        getSubNodeValue = getNodeValue()
        Call moveUp()
    End Function
    ''' <summary>
    ''' A node whose coded attribute is missing or not "True" returns its InnerText, and one marked
    ''' "True" throws.
    ''' </summary>
    Public Function getNodeValue() As String
        If attribValue("coded") Is Nothing Then
            Return location.InnerText
        Else
            If attribValue("coded") = "True" Then
                Throw New Exception("Base64 encoded string nodes currently unsupported.")
            Else
                Return location.InnerText
            End If
        End If
    End Function
    ''' <summary>
    ''' Only nodes flagged coded "True", as addCNode writes them, are decoded from base64; anything
    ''' else throws.
    ''' </summary>
    Public Function getNodeValueB() As Byte()
        If location.Attributes.GetNamedItem("coded") Is Nothing Then Throw New Exception("Binary node has to base64 encoded.")
        If attribValue("coded") = "True" Then
            Return Convert.FromBase64String(location.InnerText)
        Else
            Throw New Exception("Binary node has to base64 encoded.")
        End If
    End Function

    ''' <summary>
    ''' An attribute that lacks the trailing "$" written by addAttrib throws, and a missing or empty
    ''' attribute returns an empty string.
    ''' </summary>
    Public Function attribValue(ByVal sName As String) As String
        Dim oAttr As XmlAttribute
        oAttr = location.Attributes.GetNamedItem(sName)
        If oAttr Is Nothing Then Return ""
        Dim sRetval As String = oAttr.Value
        If sRetval.Length > 0 Then
            If Right(sRetval, 1) = "$" Then
                Return sRetval.Substring(0, sRetval.Length - 1)
            Else : Throw New Exception("Base64 encoded attributes currently unsupported.")
            End If
        Else
            Return ""
        End If
    End Function

End Class
End Namespace
