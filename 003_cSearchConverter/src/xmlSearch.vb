Imports System.Xml
Imports IxsaLix.Data.Database

''' <summary>
''' Builds and walks a search tree under a "search" element, using actNde as a cursor. AddCol,
''' AddBrk and AddFct append a node and move into it, and CloseCol, CloseBrk and CloseFct move back
''' to its parent. AddOp, AddComp, AddVal and AddSelect append without moving, so every open call
''' needs its close, or later nodes land under the wrong parent.
''' </summary>
Public Class xmlSearch
    ''' <summary>
    ''' These values are written as numbers into the cmp attribute, and GetCmp reads them back.
    ''' </summary>
    Public Enum compareType
        xsDefault = 0
        xsEqual = 1
        xsLowerThan = 2
        xsGreaterThan = 3
        xsLowerEqual = 4
        xsGreaterEqual = 5
        xsBetween = 6
        xsLike = 7
        xsIn = 8
        xsMultiTab = 9
        xsNoTab = 10
        xsAsIsFtSrch = 11
        xsIs = 12
        xsInIs = 13
    End Enum

    Public xDoc As New XmlDocument
    ''' <summary>
    ''' Set by ChkEof through MoveFirst, MoveNext and a matching SetTable: true once the cursor has
    ''' run past the last node.
    ''' </summary>
    Public EOF As Boolean
    ''' <summary>
    ''' Running counter behind the idx attribute; the first node gets 1, and neither Clear nor
    ''' SetSource resets it.
    ''' </summary>
    Private idx As Integer
    Private mainNde As XmlNode
    Private rootNde As XmlNode
    Public actNde As XmlNode
    ''' <summary>
    ''' The node appended last; AddVal checks it to decide whether to merge values.
    ''' </summary>
    Private lastNde As XmlNode

    ''' <summary>
    ''' Only the "search" element exists after construction; actNde stays Nothing until
    ''' CreateRootEntry or SetSource is called, so an Add call has to come after one of them.
    ''' </summary>
    Public Sub New()
        mainNde = xDoc.CreateNode(XmlNodeType.Element, "search", "")
        xDoc.AppendChild(mainNde)
    End Sub
    Public Sub CreateRootEntry(ByVal etyName As String)
        rootNde = xDoc.CreateNode(XmlNodeType.Element, etyName, "")
        mainNde.AppendChild(rootNde)
        actNde = rootNde
        lastNde = actNde
    End Sub

    ''' <summary>
    ''' Maps the comparison to a two-letter code; xsMultiTab and the values after it give "??".
    ''' </summary>
    Private Function GetCmpStr(ByVal cmpType As compareType) As String
        Select Case cmpType
            Case compareType.xsDefault
                Return "df"
            Case compareType.xsEqual
                Return "eq"
            Case compareType.xsLowerThan
                Return "lt"
            Case compareType.xsGreaterThan
                Return "gt"
            Case compareType.xsLowerEqual
                Return "le"
            Case compareType.xsGreaterEqual
                Return "ge"
            Case compareType.xsBetween
                Return "bt"
            Case compareType.xsLike
                Return "lk"
            Case compareType.xsIn
                Return "in"
            Case Else
                Return "??"
        End Select
    End Function

    Public Sub AddCol(ByVal colName As String, ByVal pos As Long, Optional ByVal cmp As compareType = compareType.xsDefault)
        lastNde = xDoc.CreateNode(XmlNodeType.Element, "col", "")
        AddAttribute(lastNde, colName, pos, cmp)
        actNde.AppendChild(lastNde)
        actNde = lastNde
    End Sub
    ''' <summary>
    ''' The name is lower-cased, and SetNamedItem replaces an attribute of the same name, so a
    ''' repeated name overwrites the earlier value, "val" included.
    ''' </summary>
    Public Sub AddMoreAttribute(ByVal attrName As String, ByVal attrVal As String)
        attrName = LCase(attrName)
        Dim att As XmlAttribute = xDoc.CreateNode(XmlNodeType.Attribute, attrName, "")
        att.InnerText = attrVal
        actNde.Attributes.SetNamedItem(att)
    End Sub
    ''' <summary>
    ''' CloseCol, CloseBrk and CloseFct do the same thing and do not check the kind of node they
    ''' leave.
    ''' </summary>
    Public Function CloseCol() As XmlNode
        actNde = actNde.ParentNode
        Return actNde
    End Function
    Public Sub AddBrk(ByVal pos As Long, Optional ByVal val As String = "")
        lastNde = xDoc.CreateNode(XmlNodeType.Element, "brk", "")
        AddAttribute(lastNde, val, pos)
        actNde.AppendChild(lastNde)
        actNde = lastNde
    End Sub
    Public Function CloseBrk() As XmlNode
        actNde = actNde.ParentNode
        Return actNde
    End Function
    Public Function AddSelect(ByVal attName As String) As XmlNode
        lastNde = xDoc.CreateNode(XmlNodeType.Element, "col", "")
        AddAttribute(lastNde, attName, 0)
        actNde.AppendChild(lastNde)
        Return lastNde
    End Function
    Public Function AddOrder(ByVal attName As String) As XmlNode
        Return AddSelect(attName)
    End Function
    ''' <summary>
    ''' After AddCol, lastNde is the column, so the first AddVal creates a val child. Another AddVal
    ''' right after it appends to that node with a space and ignores the new pos and cmp: "a" then
    ''' "b" gives val="a b".
    ''' </summary>
    Public Sub AddVal(ByVal val As String, ByVal pos As Long, Optional ByVal cmp As compareType = compareType.xsDefault)
        ' The Close methods leave lastNde alone, so callers put AddOp or AddCol between a CloseCol
        ' and the next AddVal, which keeps values from merging into the previous column.
        If IsVal(lastNde) Then
            ConcatVal(val)
        Else
            lastNde = xDoc.CreateNode(XmlNodeType.Element, "val", "")
            AddAttribute(lastNde, val, pos, cmp)
            actNde.AppendChild(lastNde)
        End If
    End Sub

    Private Sub ConcatVal(ByVal val As String)
        Dim tempVal As String = lastNde.Attributes.GetNamedItem("val").InnerText & " " & val
        lastNde.Attributes.GetNamedItem("val").InnerText = tempVal
    End Sub

    Public Sub AddOp(ByVal opName As String, ByVal pos As Long)
        lastNde = xDoc.CreateNode(XmlNodeType.Element, "op", "")
        AddAttribute(lastNde, opName, pos)
        actNde.AppendChild(lastNde)
    End Sub
    Public Sub AddComp(ByVal compName As String, ByVal pos As Long)
        lastNde = xDoc.CreateNode(XmlNodeType.Element, "comp", "")
        AddAttribute(lastNde, compName, pos)
        actNde.AppendChild(lastNde)
    End Sub
    Public Sub AddFct(ByVal fctName As String, ByVal pos As Long)
        lastNde = xDoc.CreateNode(XmlNodeType.Element, "fct", "")
        AddAttribute(lastNde, fctName, pos)
        actNde.AppendChild(lastNde)
        actNde = lastNde
    End Sub

    Public Function CloseFct() As XmlNode
        actNde = actNde.ParentNode
        Return actNde
    End Function
    ''' <summary>
    ''' Every created node gets val, idx, pos and cmp, with cmp stored as its enum number, for
    ''' example xsLike as "7".
    ''' </summary>
    Private Sub AddAttribute(ByVal nde As XmlNode, ByVal val As String, ByVal pos As Long, Optional ByVal cmp As compareType = compareType.xsDefault)
        idx = idx + 1
        Dim att As XmlAttribute = xDoc.CreateNode(XmlNodeType.Attribute, "val", "")
        att.Value = val
        nde.Attributes.SetNamedItem(att)
        att = xDoc.CreateNode(XmlNodeType.Attribute, "idx", "")
        att.Value = idx
        nde.Attributes.SetNamedItem(att)
        att = xDoc.CreateNode(XmlNodeType.Attribute, "pos", "")
        att.Value = pos
        nde.Attributes.SetNamedItem(att)
        att = xDoc.CreateNode(XmlNodeType.Attribute, "cmp", "")
        att.Value = cmp
        nde.Attributes.SetNamedItem(att)
    End Sub
    
    ''' <summary>
    ''' The cursor moves to the first child of the root entry; EOF turns true when the root has no
    ''' children.
    ''' </summary>
    Public Sub MoveFirst()
        actNde = rootNde.FirstChild
        ChkEof()
    End Sub

    Public Sub MoveNext()
        actNde = actNde.NextSibling
        ChkEof()
    End Sub
    ''' <summary>
    ''' Unlike MoveNext, this does not update EOF, so a childless node leaves actNde Nothing with
    ''' EOF unchanged.
    ''' </summary>
    Public Sub MoveChild()
        actNde = actNde.FirstChild
    End Sub
    Public Sub MoveParent()
        actNde = actNde.ParentNode
    End Sub
    Public Function GetTyp() As String
        Return actNde.Name
    End Function
    Public Function GetPos() As String
        Return actNde.Attributes.GetNamedItem("pos").InnerText
    End Function
    Public Function GetVal() As String
        Return actNde.Attributes.GetNamedItem("val").InnerText
    End Function
    Public Function GetCmp() As compareType
        Return actNde.Attributes.GetNamedItem("cmp").InnerText
    End Function
    ''' <summary>
    ''' None of the Add methods write an "id" attribute, so only nodes from a source loaded with
    ''' SetSource can carry it.
    ''' </summary>
    Public Function GetId() As String
        Return actNde.Attributes.GetNamedItem("id").InnerText
    End Function
    Public Function IsVal(ByVal nde As XmlNode) As Boolean
        If nde.Name = "val" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsOp() As Boolean
        If actNde.Name = "or" Or actNde.Name = "and" Or actNde.Name = "not" Or actNde.Name = "," Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GetSource() As String
        GetSource = xDoc.InnerXml
    End Function
    ''' <summary>
    ''' Returns the inner XML of the first child of "search", which after CreateRootEntry is the
    ''' content of the root entry.
    ''' </summary>
    Public Function GetFirstFieldXml() As String
        Return xDoc.DocumentElement.FirstChild.InnerXml
    End Function

    ''' <summary>
    ''' The loaded document element becomes both the root entry and the cursor.
    ''' </summary>
    Public Sub SetSource(ByVal xmlSrc As String)
        xDoc.LoadXml(xmlSrc)
        rootNde = xDoc.DocumentElement
        actNde = rootNde
    End Sub
    Public Sub SaveToFile(ByVal fName As String)
        xDoc.Save(fName)
    End Sub
    ''' <summary>
    ''' The root entry is swapped for an empty "cnd" element appended to the same parent, whatever
    ''' name CreateRootEntry used.
    ''' </summary>
    Public Sub Clear()
        Dim parentNde As XmlNode = rootNde.ParentNode
        parentNde.RemoveChild(rootNde)
        rootNde = xDoc.CreateNode(XmlNodeType.Element, "cnd", "")
        parentNde.AppendChild(rootNde)
        actNde = rootNde
        lastNde = actNde
    End Sub
    Private Sub ChkEof()
        If actNde Is Nothing Then
            EOF = True
        Else
            EOF = False
        End If
    End Sub
    ''' <summary>
    ''' Looks for a child of the root whose name matches, ignoring case, and moves the cursor to
    ''' that child's first child, which it returns. With no match it returns Nothing, leaves actNde
    ''' Nothing and does not touch EOF.
    ''' </summary>
    Public Function SetTable(ByVal tblName As String) As XmlNode
        actNde = rootNde.FirstChild
        Do Until actNde Is Nothing
            If LCase(actNde.Name) = LCase(tblName) Then
                actNde = actNde.FirstChild
                lastNde = actNde
                ChkEof()
                Return actNde
            End If
            actNde = actNde.NextSibling
        Loop
        Return Nothing
    End Function
End Class
