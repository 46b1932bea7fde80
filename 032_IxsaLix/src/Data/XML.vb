Imports System.Text
Imports IxsaLix.Diagnostics

Namespace Data
Public Class XML
    Public Enum Version
        notSet = &H1000 'Erster Wert 4096
        AttributeValue = 1
        TagValue = 2
    End Enum

    Public Class Manager

        Private meXDoc As New System.Xml.XmlDocument
        Private meRootNode As System.Xml.XmlNode
        Private meActTab As System.Xml.XmlNode
        Private meActRow As System.Xml.XmlNode
        Private meVersion As Version
        Private meActTabVersion As Version
        Private meRowNo As Integer
        Private meNextRow As Boolean = False
        Private meFieldList As New Hashtable
        Private meIsValid As Boolean = True

        ''' <summary>
        ''' Wird lediglich für den Fall, dass der XML angegeben wurden ist ausgefüllt
        ''' </summary>
        ''' <remarks></remarks>
        Private meLastMessage As String = ""

#Region "Constructor"
        Public Sub New()
            Init(Version.TagValue)
        End Sub

        ''' <summary>
        ''' Initialisiert mit der übergebenen Version
        ''' </summary>
        ''' <param name="inVersion"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal inVersion As Version)
            Init(inVersion)
        End Sub

        ''' <summary>
        ''' Nimmt die übergebenen Werte als XML an
        ''' </summary>
        ''' <param name="inXML"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal inXML As String)
            ' This constructor never calls Init, so no root node exists. With null or empty input
            ' IsValid is False, RootNode is Nothing and SetTable returns False.
            If String.IsNullOrEmpty(inXML) Then
                meIsValid = False
            Else
                Source = inXML
            End If
        End Sub
#End Region

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Zugriff auf die Wurzel des XMLs
        '---------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property RootNode() As System.Xml.XmlNode
            Get
                Return meRootNode
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Löscht den internen XML-Stream
        '---------------------------------------------------------------------------------------------------------------
        Public Sub Clear()
            ' A new empty document replaces the old one, so Source can load another XML. Until
            ' then there is no root node, so AddTable has nothing to build on.
            meXDoc = New System.Xml.XmlDocument
            meRootNode = Nothing
            meActTab = Nothing
            meActRow = Nothing
            ' 0 matches none of the Version members, so neither the tag branches nor the attribute
            ' branches run afterwards.
            meVersion = 0
            meActTabVersion = 0
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Initialisiert das Dokument 
        '---------------------------------------------------------------------------------------------------------------
        Private Sub Init(ByVal inVersion As Version)
            meVersion = inVersion
            SetRootNode()
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Setzt die Kopfdaten
        '---------------------------------------------------------------------------------------------------------------
        Private Sub SetRootNode()
            meRootNode = GetNewNode("SipRoot")
            ' Only tag-style documents get SipVersion. CheckXMLVersion relies on its absence to
            ' recognise attribute-style documents when they are loaded again, and it checks only
            ' presence, not the value.
            If meVersion = Version.TagValue Then
                SetRootNodeVersion()
            End If
            meXDoc.AppendChild(meRootNode)
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Setzt die Versionsinfo für einen Tabellen-Knoten
        '---------------------------------------------------------------------------------------------------------------
        Private Sub SetTabVersion(ByVal inTab As System.Xml.XmlNode)
            AddNodeAttribute(inTab, "TabVersion")
            SetNodeAttributeValue(inTab, "TabVersion", "1")
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Setzt die Version beim Root-Node
        '---------------------------------------------------------------------------------------------------------------
        Private Sub SetRootNodeVersion()
            AddNodeAttribute(meRootNode, "SipVersion")
            SetNodeAttributeValue(meRootNode, "SipVersion", "1")
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Fügt einen Knoten zu dem XML hinzu 
        '---------------------------------------------------------------------------------------------------------------
        Private Function AddNode(ByVal inNode As System.Xml.XmlNode, ByVal inNodeName As String) As System.Xml.XmlNode
            Return inNode.AppendChild(GetNewNode(inNodeName))
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Sucht den Child-Node zu einer vorgegebenen Spalte und setzt den Inhalt
        '---------------------------------------------------------------------------------------------------------------
        Private Sub SetNodeValue(ByVal inNode As System.Xml.XmlNode, ByVal inChildNodeName As String, ByVal inChildValue As String)
            GetChildNodeByName(inNode, inChildNodeName).InnerText = inChildValue
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Fügt einem Knoten ein Attribut hinzu
        '---------------------------------------------------------------------------------------------------------------
        Private Function AddNodeAttribute(ByVal inNode As System.Xml.XmlNode, ByVal inAttributeName As String) As System.Xml.XmlNode
            Return inNode.Attributes.SetNamedItem(GetNewAttribute(inAttributeName))
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Setzt den Wert eines Attributes
        '---------------------------------------------------------------------------------------------------------------
        Private Sub SetNodeAttributeValue(ByVal inNode As System.Xml.XmlNode, ByVal inAttributeName As String, ByVal inValue As String)
            inNode.Attributes(inAttributeName).Value = inValue
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Setzt einen Attributwert bei der aktuellen Tabelle
        '---------------------------------------------------------------------------------------------------------------
        Public Sub AddTabAttribute(ByVal inName As String, ByVal inVal As String)
            AddNodeAttribute(meActTab, inName)
            SetNodeAttributeValue(meActTab, inName, inVal)
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Fügt eine Tabelle ein und setzt Sie zur aktuellen Tabelle 
        '---------------------------------------------------------------------------------------------------------------
        Public Function AddTable(ByVal inTabName As String) As Boolean
            Dim lcTab As System.Xml.XmlNode = Nothing

            AddNode(meRootNode, inTabName)
            ' The lookup returns the first child with this name, ignoring case. Adding a table
            ' whose name already exists appends a new empty element but makes the earlier table
            ' current.
            lcTab = GetChildNodeByName(meRootNode, inTabName)
            If meVersion = Version.TagValue Then
                ' Tables work the same way: CheckActTabVersion reads TabVersion back only by its
                ' presence.
                SetTabVersion(lcTab)
            End If
            ' The row pointer and meNextRow are left as they were, so call SetTable before
            ' iterating with Next.
            meActTab = lcTab

            Return True
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Prüft ob ein Attribut vorhanden ist
        '---------------------------------------------------------------------------------------------------------------
        Private Function GetAttribute(ByVal inNode As System.Xml.XmlNode, ByVal inAttributeName As String) As System.Xml.XmlAttribute
            Dim nod As System.Xml.XmlAttribute
            Dim nodeEnum As IEnumerator

            nod = Nothing

            'Spalte suchen
            nodeEnum = inNode.Attributes.GetEnumerator
            While (nodeEnum.MoveNext)
                ' Names are compared trimmed and lower-cased, and the first match wins. Nothing
                ' means there is no such attribute.
                If CType(nodeEnum.Current, System.Xml.XmlAttribute).Name.Trim.ToLower.Equals(inAttributeName.Trim.ToLower) Then
                    nod = nodeEnum.Current
                    Exit While
                End If
            End While
            Return nod
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Suche einen Node
        '---------------------------------------------------------------------------------------------------------------
        Private Function GetChildNodeByName(ByVal inNode As System.Xml.XmlNode, ByVal inChildNodeName As String) As System.Xml.XmlNode
            Dim nod As System.Xml.XmlNode
            Dim nodeEnum As IEnumerator

            nod = Nothing

            'Spalte suchen
            nodeEnum = inNode.ChildNodes.GetEnumerator
            While (nodeEnum.MoveNext)
                ' Matching is the same as in GetAttribute. Child nodes of any kind are searched,
                ' and Nothing means no match.
                If CType(nodeEnum.Current, System.Xml.XmlNode).Name.Trim.ToLower.Equals(inChildNodeName.Trim.ToLower) Then
                    nod = nodeEnum.Current
                    Exit While
                End If
            End While
            Return nod
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Holt ein neues Attribut
        '---------------------------------------------------------------------------------------------------------------
        Private Function GetNewAttribute(ByVal inAttrName As String) As System.Xml.XmlNode
            Return meXDoc.CreateNode(System.Xml.XmlNodeType.Attribute, inAttrName, "")
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Holt einen neuen Node
        '---------------------------------------------------------------------------------------------------------------
        Private Function GetNewNode(ByVal inNodeName As String) As System.Xml.XmlNode
            Return meXDoc.CreateNode(System.Xml.XmlNodeType.Element, inNodeName, "")
        End Function


        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Fügt ein Feld hinzu
        '---------------------------------------------------------------------------------------------------------------
        Public Sub AddField(ByVal inFieldName As String)
            Dim list As ArrayList

            ' Field lists are keyed by the table element name as written, case-sensitively, unlike
            ' the node lookups.
            list = meFieldList(meActTab.Name)
            If list Is Nothing Then
                list = New ArrayList
            Else
                ' Hashtable.Add throws on an existing key, so the entry is removed and added back
                ' with the extended list.
                meFieldList.Remove(meActTab.Name)
            End If

            ' Names are stored lower-cased, and lookups ignore case, so callers may read them back
            ' in any case. Adding the same name twice creates two elements in tag mode, and reads
            ' then return the first.
            list.Add(inFieldName.ToLower)
            meFieldList.Add(meActTab.Name, list)
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Fügt einen neuen Datensatz ein
        '---------------------------------------------------------------------------------------------------------------
        Public Sub AddNew()
            Dim field As String
            Dim vrow As System.Xml.XmlNode
            Dim list As ArrayList


            'Zeile einfügen
            vrow = AddNode(meActTab, "Row")

            'Spalten einfügen je nach Version
            list = meFieldList(meActTab.Name)
            ' A table with no AddField call, such as one loaded from Source, gets a row without fields.
            If list Is Nothing Then list = New ArrayList

            For Each field In list
                ' With notSet neither branch applies, and the row gets no fields.
                If meVersion = Version.AttributeValue Then
                    'Als Attribut                    
                    AddNodeAttribute(vrow, field)
                ElseIf meVersion = Version.TagValue Then
                    'Als Knoten
                    AddNode(vrow, field)
                End If
            Next
            ' The new row becomes current so the Value setters fill it.
            meActRow = vrow
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   An den Anfang (erste Zeile) positionieren
        '---------------------------------------------------------------------------------------------------------------
        Public Sub MoveFirst()
            meRowNo = 1
            meActRow = meActTab.FirstChild
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   zum Vorgänger gehen
        '---------------------------------------------------------------------------------------------------------------
        Public Sub MovePrevious()
            meRowNo -= 1
            meActRow = meActRow.PreviousSibling
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Zum Nachfolger bewegen
        '---------------------------------------------------------------------------------------------------------------
        Public Sub MoveNext()
            ' With no current row (EOF) this throws NullReferenceException. The same holds for
            ' MovePrevious.
            meRowNo += 1
            meActRow = meActRow.NextSibling
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Letzte Zeile aktivieren
        '---------------------------------------------------------------------------------------------------------------
        Public Sub MoveLast()
            meRowNo = meActTab.ChildNodes.Count
            meActRow = meActTab.LastChild
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Zeigt an, ob das Tabellen-Ende erreicht wurde
        '---------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property EOF() As Boolean
            Get
                Dim ret As Boolean = False

                If meActRow Is Nothing Then
                    ret = True
                End If

                Return ret
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Checken ob wir EOF (End Of File) erreicht haben
        '---------------------------------------------------------------------------------------------------------------
        Public Function [Next]() As Boolean
            ' The first call after SetTable stays on the row that MoveFirst selected, so "While
            ' m.Next()" visits every row. Three rows give True three times, then False.
            If Not meNextRow Then
                ' Nicht inkrementieren
                meNextRow = True
            Else
                MoveNext()
            End If

            If meActRow Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function


        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Gibt den Inhalt eine Spalte aus
        '---------------------------------------------------------------------------------------------------------------
        Default Public ReadOnly Property ValXml(ByVal inFieldName As String) As String
            Get

                ' The default property returns InnerXml, so markup inside a tag-style field is
                ' kept and entities stay escaped. Value returns the plain text instead. In
                ' attribute mode both give the attribute value.
                Try
                    Return GetFieldValue(inFieldName, True)
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return ""
                End Try
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Gibt den Inhalt einer Spalte zurück
        '---------------------------------------------------------------------------------------------------------------
        Public Property Value(ByVal inFieldName As String) As String
            Get
                Try
                    Return GetFieldValue(inFieldName, False)
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                Try
                    ' The setter looks only at the document version, not at TabVersion. A field
                    ' name with no matching attribute or element yields Nothing here. The
                    ' resulting exception is reported and the value is not stored.
                    If meVersion = Version.AttributeValue Then
                        GetAttribute(meActRow, inFieldName).Value = value
                    Else
                        GetChildNodeByName(meActRow, inFieldName).InnerText = value
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Set
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Spaltenwert zurückgeben
        '---------------------------------------------------------------------------------------------------------------
        Private Function GetFieldValue(ByVal inFieldName As String, ByVal xml As Boolean) As String
            Dim ret As String

            ret = ""

            'Je nach Version beides unterstützen
            If meVersion = Version.TagValue Or meActTabVersion = Version.TagValue Then
                Dim nod As System.Xml.XmlNode

                nod = GetChildNodeByName(meActRow, inFieldName)
                If Not nod Is Nothing Then
                    If xml Then
                        ret = nod.InnerXml
                    Else
                        ret = nod.InnerText
                    End If
                End If
            Else
                Dim attr As System.Xml.XmlAttribute

                attr = GetAttribute(meActRow, inFieldName)
                If Not attr Is Nothing Then
                    ret = attr.Value
                End If
            End If

            Return ret
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Inhalt einer Spalte als Datum zurückgeben
        '---------------------------------------------------------------------------------------------------------------
        Public Property ValDate(ByVal fieldName As String) As Date
            Get
                Dim lcValue As String

                Try
                    lcValue = Me.Value(fieldName)
                    ' Only 8-character (yyyyMMdd) and 14-character (yyyyMMddHHmmss) values are
                    ' parsed. Any other length, including an empty or missing field, gives the
                    ' 1899-01-01 fallback without a report.
                    If lcValue.Length = 8 Then
                        Return Date.ParseExact(lcValue, "yyyyMMdd", Nothing)
                    ElseIf lcValue.Length = 14 Then
                        Return Date.ParseExact(lcValue, "yyyyMMddHHmmss", Nothing)
                    Else
                        Return New Date(1899, 1, 1)
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return New Date(1899, 1, 1)
                End Try
            End Get
            Set(ByVal inVal As Date)
                ' This always writes the 14-character form, so a value set here reads back with
                ' its time of day to the second.
                Value(fieldName) = inVal.ToString("yyyyMMddHHmmss")
            End Set
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Inhalt einer Spalte als String zurückgeben
        '---------------------------------------------------------------------------------------------------------------
        Public Property ValStr(ByVal fieldName As String) As String
            Get
                ' Value already returns parsed text, so entity-like text stored in the field is
                ' decoded again: a field whose text is "&#65;" reads as "A". Unlike in Value, an
                ' exception from the conversion is not caught.
                Return XML.EntityConverter.Convert(Value(fieldName).ToString, True)
            End Get
            Set(ByVal inVal As String)
                Value(fieldName) = inVal
            End Set
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Inhalt der Spalte als Integer zurückgeben
        '---------------------------------------------------------------------------------------------------------------
        Public Property ValNum(ByVal fieldName As String) As Long
            Get
                Dim lcValue As String

                Try
                    lcValue = Me.Value(fieldName)
                    ' IsNumeric also accepts fractions and numbers too large for Long.
                    ' Convert.ToInt64 then throws, and the catch returns 0. Empty or non-numeric
                    ' text gives 0 without a report.
                    If IsNumeric(lcValue) Then
                        Return Convert.ToInt64(lcValue)
                    Else
                        Return 0
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return 0
                End Try
            End Get
            Set(ByVal inVal As Long)
                Value(fieldName) = inVal.ToString
            End Set
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Wert als Boolean zurückgeben
        '---------------------------------------------------------------------------------------------------------------
        Public Property ValBool(ByVal fieldName As String) As Boolean
            Get
                Dim lcValue As String

                lcValue = Me.Value(fieldName)
                ' "1", "0" and "" are handled without Convert, so no error is reported for them.
                ' Convert.ToBoolean accepts only "True" or "False" in any case, with surrounding
                ' spaces. Anything else is reported and read as False.
                If lcValue = "1" Then
                    Return True
                ElseIf lcValue = "0" Then
                    Return False
                ElseIf lcValue = "" Then
                    Return False
                Else
                    Try
                        Return Convert.ToBoolean(lcValue)
                    Catch ex As Exception
                        ErrorReporting.ReportError(ex)
                        Return False
                    End Try
                End If
            End Get
            Set(ByVal inVal As Boolean)
                If inVal Then
                    ' Written as "true"/"false", which the Convert.ToBoolean branch reads back.
                    Value(fieldName) = "true"
                Else
                    Value(fieldName) = "false"
                End If
            End Set
        End Property


        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Versucht einen Wert aus einer XML zu lesen
        '---------------------------------------------------------------------------------------------------------------
        Public Shared Function GetValueFromTabB(ByVal inXML As String, ByVal tabName As String, ByVal fieldName As String) As Boolean
            Try
                ' Convert.ToBoolean of a string accepts only "True" or "False". Unlike ValBool,
                ' "1", "0" or an empty result are reported as errors and give False.
                Return Convert.ToBoolean(GetValueFromTab(inXML, tabName, fieldName))
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return False
            End Try
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Versucht einen Wert aus einer XML zu lesen
        '---------------------------------------------------------------------------------------------------------------
        Public Shared Function GetValueFromTabN(ByVal inXML As String, ByVal tabName As String, ByVal fieldName As String) As Integer
            Try
                ' An empty result (missing table, row or field) makes Convert.ToInt32 throw, so it
                ' is reported and 0 is returned.
                Return Convert.ToInt32(GetValueFromTab(inXML, tabName, fieldName))
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return 0
            End Try
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Versucht einen Wert aus einer XML zu lesen
        '---------------------------------------------------------------------------------------------------------------
        Public Shared Function GetValueFromTab(ByVal inXML As String, ByVal tabName As String, ByVal fieldName As String) As String
            Dim lcXML As XML.Manager

            lcXML = New XML.Manager(inXML)
            GetValueFromTab = ""

            ' Reads from the first row only. "" covers invalid XML, a missing table and an empty
            ' table alike.
            If lcXML.IsValid AndAlso lcXML.SetTable(tabName) AndAlso Not lcXML.EOF Then
                'Wert aus der XML auslesen
                GetValueFromTab = lcXML.ValStr(fieldName)
            End If

        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Zugriff auf die aktuelle Spalte
        '---------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property ActRow() As System.Xml.XmlNode
            Get
                Return meActRow
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Zugriff auf die aktuelle Tabelle 
        '---------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property ActTab() As System.Xml.XmlNode
            Get
                Return meActTab
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Anzahl der Datenzeilen in der aktuellen Tabelle
        '---------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property Count() As Long
            Get
                If meActTab Is Nothing Then
                    Return 0
                Else
                    ' Counts all child nodes of the table element.
                    Return meActTab.ChildNodes.Count
                End If
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Tabelle als aktuelle Tabelle einstellen
        '---------------------------------------------------------------------------------------------------------------
        Public Function SetTable(ByVal inTabName As String) As Boolean
            SetTable = False
            meRowNo = 0
            ' Resetting meNextRow makes the next call to Next return the first row instead of
            ' skipping it.
            meNextRow = False

            If Not meRootNode Is Nothing Then
                ' On a miss meActTab becomes Nothing, while meActRow keeps whatever row was
                ' current before. EOF alone therefore does not show the failure.
                meActTab = GetChildNodeByName(meRootNode, inTabName)
                If Not meActTab Is Nothing Then
                    CheckActTabVersion()
                    SetTable = True
                    ' On an empty table FirstChild is Nothing, so EOF is True right away.
                    MoveFirst()
                End If
            End If
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Gibt die XML zurück bzw. befüllt diese
        '---------------------------------------------------------------------------------------------------------------
        Public Property Source() As String
            Get
                Return meXDoc.InnerXml
            End Get
            Set(ByVal value As String)
                SetSource(value)
            End Set
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Gibt die XML zurück
        '---------------------------------------------------------------------------------------------------------------
        Public Function GetSource(ByVal withRootNode As Boolean) As Object
            If withRootNode Then
                Return meXDoc.InnerXml
            Else
                ' Returns the inner XML of the root element, which leaves out the root's own tag
                ' and attributes. Throws if the document has no root.
                Return meXDoc.DocumentElement.InnerXml
            End If
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Gibt falls gesetzt die letzte Meldung zurück
        '---------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property LastMessage() As String
            Get
                Return meLastMessage
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Gibt an ob die XML-Quelle gültig ist
        '---------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property IsValid() As Boolean
            Get
                Return meIsValid
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Setzt die XML Source 
        '---------------------------------------------------------------------------------------------------------------
        Private Sub SetSource(ByVal inXML As String)
            Try
                ' With no resolver, LoadXml does not fetch external DTDs or entities referenced by
                ' the source.
                meXDoc.XmlResolver = Nothing
                meXDoc.LoadXml(inXML)
                meRootNode = meXDoc.DocumentElement
                ' The version comes from the loaded root and overrides any version given earlier.
                CheckXMLVersion()
                meIsValid = True
                meLastMessage = ""
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                meLastMessage = ex.Message
                meIsValid = False
            End Try
        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Returns Version of XML-Document
        '---------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property XMLVersion() As Version
            Get
                Return meVersion
            End Get
        End Property

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Checkt ob die XML Attribut oder Werteversion ist
        '---------------------------------------------------------------------------------------------------------------
        Private Sub CheckXMLVersion()
            Dim attr As Object



            attr = Nothing
            attr = GetAttribute(meRootNode, "SipVersion")

            If attr Is Nothing Then
                'XML-Attribut-Version
                meVersion = XML.Version.AttributeValue
            Else
                'XML-Tag-Version
                meVersion = XML.Version.TagValue
            End If

        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Checkt ob die XML Attribut oder Werteversion ist
        '---------------------------------------------------------------------------------------------------------------
        Private Sub CheckActTabVersion()
            Dim attr As Object

            attr = Nothing
            attr = GetAttribute(meActTab, "TabVersion")

            If attr Is Nothing Then
                'XML-Attribut-Version
                meActTabVersion = XML.Version.AttributeValue
            Else
                'XML-Tag-Version
                meActTabVersion = XML.Version.TagValue
            End If

        End Sub

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Wandelt einen Text der beliebige Zeichen enthält in einen XML konformen Textzeichenfolge
        '---------------------------------------------------------------------------------------------------------------
        Public Shared Function FormatToNonXML(ByVal inXML As String) As String
            Dim lcXML As System.Xml.XmlDocument
            Dim lcRet As String

            lcRet = ""
            Try
                lcXML = New System.Xml.XmlDocument
                inXML = inXML.Replace("<", "&lt;")
                inXML = inXML.Replace(">", "&gt;")
                ' The order matters. "&" is escaped after "<" and ">", so their new entities are
                ' escaped a second time, and the parse below undoes only one level. Input "a<b &
                ' c" therefore comes back as "a&lt;b & c", while ampersands and quotes come back
                ' unchanged.
                inXML = inXML.Replace("&", "&amp;")
                inXML = inXML.Replace(Chr(34), "&quot;")
                inXML = inXML.Replace(Chr(39), "&apos;")
                lcXML.LoadXml("<xxx>" & inXML & "</xxx>")
                lcRet = lcXML.InnerText
                Return lcRet
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                ' On a parse error the input is returned with the replacements above already
                ' applied, not as it was passed in.
                Return inXML
            End Try
        End Function

        '  Public Class Manager
        '---------------------------------------------------------------------------------------------------------------
        '   Beschreibung:   Gibt die Info zu allen XML-Tabellen mit den internen Werten wieder
        '---------------------------------------------------------------------------------------------------------------
        Public Overrides Function ToString() As String
            Try
                Return meXDoc.InnerXml
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return "XML creation failed (" & ex.Message & ")"
            End Try
        End Function

    End Class

    Public Class EntityConverter
        Public Shared Function Convert(ByVal inStr As String, ByVal convertStdXMLEntities As Boolean) As String

            inStr = Convert(inStr)
            If convertStdXMLEntities Then
                inStr = inStr.Replace("&lt;", "<")
                inStr = inStr.Replace("&gt;", ">")
                inStr = inStr.Replace("&amp;", "&")
                inStr = inStr.Replace("&quot;", Chr(34))
                inStr = inStr.Replace("&apos;", Chr(39))
            End If

            Return inStr
        End Function
        Public Shared Function Convert(ByVal inStr As String) As String
            Dim entity As String
            Dim ascCode As Integer
            Dim lcChar As Char
            Dim startPos As Integer

            entity = ""
            startPos = 0
            ascCode = 0

            ' FindEntity always starts at the first "&#" in the whole string. If that one is not
            ' closed by ";" before a space, tab, CR or LF, the loop stops and any later entities
            ' stay as they are.
            While FindEntity(inStr, entity, startPos, ascCode)
                ' Each pass replaces an entity of at least three characters with one character or
                ' none, so the string gets shorter and the loop ends. A decoded "&" can form a new
                ' entity with the text after it: "&#38;#65;" becomes "&#65;" and then "A".
                ascCode = GetEntityAscCode(entity)
                If ascCode > &HFFFF Then
                    ' Codes above &HFFFF do not fit a Char and become a surrogate pair.
                    inStr = inStr.Replace(entity, Char.ConvertFromUtf32(ascCode))
                ElseIf ascCode > 0 Then
                    lcChar = System.Convert.ToChar(ascCode)
                    ' Replace changes every copy of this entity at once, not only the one found.
                    inStr = inStr.Replace(entity, lcChar.ToString)
                Else
                    ' Entities that yield no positive code, such as "&#;" or "&#abc;", are
                    ' removed.
                    inStr = inStr.Replace(entity, "")
                End If
            End While

            Return inStr
        End Function

        ''' <summary>
        ''' Konvertiert eine Hex- oder Zeichencode-Darstellung in eine Ganze Zahl
        ''' </summary>
        ''' <param name="inEntity"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetEntityAscCode(ByVal inEntity As String) As Integer
            Dim retValue As Integer
            Dim decimalValue As Integer
            Dim convertedNumber As String

            retValue = 0
            decimalValue = 0
            convertedNumber = ""

            ' The caller passes an entity that starts with "&#" and ends with ";", so index 2 is
            ' the first character after "&#". Hex example: "&#x41;" keeps "41" (length 6 minus 4),
            ' which parses to 65.
            If inEntity.Substring(2, 1).ToLower.Equals("x") Then
                'Hex-Entity - &#xA6F4;
                convertedNumber = inEntity.Substring(3, inEntity.Length - 4)
                If Int32.TryParse(convertedNumber, Globalization.NumberStyles.HexNumber, System.Windows.Forms.Application.CurrentCulture, decimalValue) Then
                    retValue = decimalValue
                End If
            ElseIf IsNumeric(inEntity.Substring(2, 1)) Then
                'dezimal - &#38;
                convertedNumber = inEntity.Substring(2, inEntity.Length - 3)
                If IsNumeric(convertedNumber) Then
                    retValue = System.Convert.ToInt32(convertedNumber)
                End If
            End If

            Return retValue
        End Function

        ''' <summary>
        ''' startPos and endPos are ByVal, so assigning them here has no effect for the caller. Only
        ''' entity and the return value carry results. On False, entity keeps its previous value.
        ''' </summary>
        Public Shared Function FindEntity(ByRef inStr As String, ByRef entity As String, ByVal startPos As Integer, ByVal endPos As Integer) As Boolean
            Dim retValue As Boolean
            Dim strArray As Char()
            Dim currChar As String
            Dim entityStart As Integer

            retValue = False
            entityStart = 0
            currChar = ""

            entityStart = inStr.IndexOf("&#")
            If entityStart > -1 Then
                strArray = inStr.ToCharArray
                For indX As Integer = entityStart To strArray.Length - 1
                    currChar = strArray(indX)
                    If currChar = ";" Then
                        startPos = entityStart
                        endPos = indX + 1
                        entity = inStr.Substring(startPos, endPos - startPos)
                        retValue = True
                        Exit For
                    ElseIf currChar = vbCr Or currChar = vbLf Or currChar = vbTab Or currChar = Chr(32) Then
                        Exit For
                    End If
                Next
            End If

            Return retValue
        End Function

        ''' <summary>
        ''' inStr is ByRef but only read. The result is the returned string.
        ''' </summary>
        Public Shared Function RemoveXMLTags(ByRef inStr As String) As String
            Dim startPos As Integer
            Dim p1 As Integer
            Dim p2 As Integer
            Dim lcOK As Boolean
            Dim lcRet As System.Text.StringBuilder

            startPos = 0
            p1 = -1
            p2 = -1
            lcOK = False

            'String-Builder wegen Performance
            lcRet = New StringBuilder(inStr)
            ' FindXMLTag returns the last "<" before the first ">" that follows it. So in "a <
            ' b<i>" the tag is "<i>" and the lone "<" is kept.
            lcOK = FindXMLTag(lcRet, startPos, p1, p2)
            While lcOK
                ' Tags shorter than 50 characters are removed everywhere they occur, because
                ' StringBuilder.Replace replaces all copies. For a longer span every "<" and ">"
                ' in the text is dropped instead, which leaves no "<" and ends the loop.
                If p2 - p1 < 50 Then
                    lcRet.Replace(lcRet.ToString(p1, p2 - p1), "")
                Else
                    lcRet.Replace("<", "")
                    lcRet.Replace(">", "")
                End If

                ' Removal shifts the text left, so the next search resumes where the removed tag
                ' started. Example: "a<b>c</b>" loses "<b>" and then "</b>", leaving "ac".
                startPos = p1
                If startPos < 0 Then startPos = 0
                lcOK = FindXMLTag(lcRet, startPos, p1, p2)
            End While


            Return lcRet.ToString
        End Function

        Private Shared Function FindXMLTag(ByRef str As StringBuilder, ByVal startAt As Integer, ByRef p1 As Integer, ByRef p2 As Integer) As Boolean
            Dim charCode As Integer
            Dim retOkay As Boolean

            retOkay = False

            p1 = -1
            p2 = -1

            For indX As Integer = startAt To str.Length - 1
                charCode = System.Convert.ToInt32(str(indX))
                ' 60 is "<" and 62 is ">". A ">" with no "<" before it is skipped, and a "<" with
                ' no later ">" makes the search return False.
                If charCode = 60 Then
                    p1 = indX
                ElseIf charCode = 62 Then
                    If p1 > -1 Then
                        p2 = indX + 1
                        retOkay = True
                        Exit For
                    End If
                End If
            Next


            Return retOkay
        End Function
    End Class
End Class
End Namespace
