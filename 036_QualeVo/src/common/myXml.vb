' Wraps an XmlDocument as a small in-memory table store: a root element holds one child element
' per table, each table holds row elements, and each row holds one value per column. All reads and
' writes share a cursor of current table and current row, so SetTable, AddTable or the Move
' methods must select a table and row before values are set or read. Writing runs AddTable, then
' AddAttribute for each column, then AddNew for each row followed by SetValue calls, and
' AddRsTable runs that sequence over a recordset. Two layouts exist: the new one stores columns as
' child elements and marks root and tables with version attributes, while the old one stores them
' as lowercased attributes, and the loaded root decides which is used.
Option Strict Off
Option Explicit On
Imports System.Xml
Namespace Common
 
<System.Runtime.InteropServices.ComVisible(False)> Public Class myXml

    Public m_xDoc As XmlDocument                                                       ' Dokument
    Public m_rootNde As XmlNode                                                       ' Root Element
    Public m_actRow As XmlNode                                                        ' Zeiger auf aktuellen Row
    ''' <summary>
    ''' Template row built by AddTable and filled by AddAttribute; it is never attached to the
    ''' document, and AddNew clones it for each new row.
    ''' </summary>
    Private m_tabAttr As XmlNode
    ''' <summary>
    ''' Table that the cursor is in; AddNew, MoveFirst, RecordCount and TabHasNewFormat all act on
    ''' it.
    ''' </summary>
    Private m_actTab As XmlNode
    ''' <summary>
    ''' True when the row cursor has run past the last row or the table has no rows; refreshed by
    ''' ChkEof.
    ''' </summary>
    Private m_bIsEof As Boolean
    ''' <summary>
    ''' Selects the old attribute-based layout; it is False after construction and set again by
    ''' ChkIsOld when a document is loaded.
    ''' </summary>
    Private isOld As Boolean

    ''' <summary>
    ''' Starts an empty document whose root is "Search". isOld is always False here, so SetVersion
    ''' always runs for a new document.
    ''' </summary>
    Public Sub New()
        m_xDoc = New XmlDocument
        m_rootNde = m_xDoc.CreateNode(XmlNodeType.Element, "Search", "")
        m_xDoc.AppendChild(m_rootNde)

        isOld = False
        '
        ' Set Version to XML-Doc (New XML-Format with <Row> elements)
        '
        If Not isOld Then
            SetVersion()
        End If

    End Sub

    ''' <summary>
    ''' The SipVersion attribute on the root is what ChkIsOld later reads to tell a new-format
    ''' document from an old one.
    ''' </summary>
    Private Sub SetVersion()
        ''''''
        ' Setting Version for XML-Doc (for new XML-Format with <Row> elements)
        '
        m_rootNde.Attributes.SetNamedItem(m_xDoc.CreateNode(XmlNodeType.Attribute, "SipVersion", ""))
        m_rootNde.Attributes("SipVersion").Value = "1"
    End Sub

    Public Function isEOF() As Boolean
        isEOF = m_bIsEof
    End Function

    ''' <summary>
    ''' Creates the table element under the root and a fresh, empty row template; AddTable must run
    ''' before AddAttribute and AddNew, which use that template. EOF is set because the new table
    ''' has no rows yet.
    ''' </summary>
    Public Function AddTable(ByRef tblName As String) As XmlNode
        '''''''''''''''
        ' Add Table, create Attribute-Structure
        '
        If isOld Then
            m_actRow = Nothing
            m_actTab = m_xDoc.CreateNode(XmlNodeType.Element, tblName, "")
            m_rootNde.AppendChild(m_actTab)
            m_tabAttr = m_xDoc.CreateNode(XmlNodeType.Element, "COL", "")
            m_bIsEof = True
        Else
            '
            ' Setting Version for XML-Table (for new XML-Format with <Row> elements)
            '
            m_actTab = m_xDoc.CreateNode(XmlNodeType.Element, tblName, "")
            ' TabVersion lets TabHasNewFormat recognise this table as element-based, even inside a
            ' document whose root lacks SipVersion.
            m_actTab.Attributes.SetNamedItem(m_xDoc.CreateNode(XmlNodeType.Attribute, "TabVersion", ""))
            m_actTab.Attributes("TabVersion").Value = "1"
            m_rootNde.AppendChild(m_actTab)

            m_tabAttr = m_xDoc.CreateNode(XmlNodeType.Element, "Row", "")
            m_bIsEof = True
        End If


        Return m_actTab
    End Function

    ''' <summary>
    ''' Scans the root's children and compares names case-insensitively, so "Orders" finds "ORDERS".
    ''' When nothing matches, the loop leaves m_actTab as Nothing and the function returns Nothing,
    ''' so callers must select a table again.
    ''' </summary>
    Public Function SetTable(ByRef tblName As String) As XmlNode
        '''''''''''''''
        ' Setzt Table und Return True wenn gefunden
        '
        Try
            m_actTab = m_rootNde.FirstChild
            While Not m_actTab Is Nothing
                If m_actTab.Name.ToLower = tblName.ToLower Then
                    m_actRow = m_actTab.FirstChild
                    ChkEof()
                    Return m_actTab
                End If
                m_actTab = m_actTab.NextSibling
            End While
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "SIP")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' New format keeps the column name's case, while old format lowercases it; reads use
    ''' case-insensitive lookups in both layouts.
    ''' </summary>
    Public Sub AddAttribute(ByRef atbName As String)
        '''''''''''''''''''''''''
        ' Add Attribute
        '
        If isOld Then
            ' old XML-Format (without <Rows>)
            Dim atDo As XmlAttribute
            atDo = m_xDoc.CreateNode(XmlNodeType.Attribute, atbName.ToLower, "")
            m_tabAttr.Attributes.SetNamedItem(atDo)

        Else
            ' new XML-Format (with <Rows>)
            Dim atNde As XmlNode
            atNde = m_xDoc.CreateNode(XmlNodeType.Element, atbName, "")
            m_tabAttr.AppendChild(atNde)

        End If
    End Sub

    ''' <summary>
    ''' Deep-clones the template so each row gets its own set of empty column elements, then appends
    ''' it and makes it the current row. It fails if AddTable has not created a template.
    ''' </summary>
    Public Sub AddNew()
        ''''''''''''''''''''''''''''''
        'Add New Row
        '
        m_actRow = m_tabAttr.CloneNode(True)
        m_actTab.AppendChild(m_actRow)
    End Sub

    Public Sub MoveFirst()
        ''''''''''''''''''''''''''''''''
        ' Move to First Element
        '
        m_actRow = m_actTab.FirstChild
        ChkEof()
    End Sub


    ''' <summary>
    ''' Descends into the first child of the current row, which is the first column element in the
    ''' new format; EOF is not updated.
    ''' </summary>
    Public Sub MoveChild()
        m_actRow = m_actRow.FirstChild
    End Sub
    Public Sub MoveNext()
        ''''''''''''''''''''''''''''''''
        ' Move to Next Element
        '
        On Error Resume Next
        m_actRow = m_actRow.NextSibling()
        ChkEof()
    End Sub

    ''' <summary>
    ''' The column must exist in the current row: GetAttr or GetNamedItem returns Nothing otherwise,
    ''' and the assignment throws.
    ''' </summary>
    Public Sub SetValue(ByRef sName As String, ByRef sVal As String)
        If isOld Then
            m_actRow.Attributes.GetNamedItem(sName.ToLower).Value = sVal
        Else ' new XML-Format (with <Rows>)
            GetAttr(sName).innerText = sVal
        End If
    End Sub

    ''' <summary>
    ''' Linear, case-insensitive search of the current row's child elements; it returns Nothing when
    ''' no column matches.
    ''' </summary>
    Private Function GetAttr(ByVal sName As String) As XmlNode

        '
        ' Get an element of the xmlTable
        '
        Dim xNde As XmlNode
        For Each xNde In m_actRow.ChildNodes
            If LCase(xNde.Name) = LCase(sName) Then
                GetAttr = xNde
                Exit Function
            End If
        Next
        Return Nothing
    End Function

    Public Sub SetValueBool(ByVal attrName As String, ByVal val As Boolean)
        If isOld Then
            If val Then
                m_actRow.Attributes.GetNamedItem(LCase(attrName)).Value = "true"
            Else
                m_actRow.Attributes.GetNamedItem(LCase(attrName)).Value = "false"
            End If
        Else ' new XML-Format (with <Rows>)
            If val Then
                GetAttr(attrName).innerText = "true"
            Else
                GetAttr(attrName).innerText = "false"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The 14-digit yyyyMMddHHmmss text is the form that GetValueDte and GetValueTme parse back.
    ''' </summary>
    Public Sub SetValueDte(ByRef sName As String, ByRef sVal As Date)
        ''''''''''''''''''''''''''''''''''''''
        ' String Funktion wurde verwendet da mydoc.m_inidate = "YYYYMMDD", aber Date ist Region Abhegnig.
        ' IST_Format = DD.MM.YY -> speichern im String YYYYMMDDHHNNSS
        '
        If isOld Then
            m_actRow.Attributes.GetNamedItem(sName.ToLower).Value = sVal.ToString("yyyyMMddHHmmss")
        Else ' new XML-Format (with <Rows>)
            GetAttr(sName).innerText = sVal.ToString("yyyyMMddHHmmss")
        End If
    End Sub

    Public Function GetValue(ByRef sName As String) As String
        GetValue = GetValueStr(sName)
    End Function

    ''' <summary>
    ''' Any failure yields "", such as a missing column (a Nothing node) or no current row or table.
    ''' VB's Or evaluates both sides, so TabHasNewFormat runs even when isOld is False.
    ''' </summary>
    Public Function GetValueStr(ByRef sName As String) As String
        Try
            If Not isOld Or TabHasNewFormat() Then
                Dim value As String = GetAttr(sName).InnerText
                ' A whitespace-only InnerText falls back to InnerXml, so an element holding only
                ' markup still returns something.
                If value.Trim.Length = 0 Then value = GetAttr(sName).InnerXml
                GetValueStr = value
            Else
                GetValueStr = m_actRow.Attributes.GetNamedItem(sName.ToLower).Value
            End If
        Catch ex As Exception
            GetValueStr = ""
        End Try
    End Function

    ''' <summary>
    ''' Lets an old-format document still hold element-based tables: only the current table's
    ''' TabVersion attribute is checked.
    ''' </summary>
    Private Function TabHasNewFormat() As Boolean

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Returns true, if xmlTable is writed with new XML-Format (data in ROW elements)
        ' 
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If m_actTab.Attributes("TabVersion") Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function GetValueNum(ByRef sName As String) As Integer
        Try
            ' Empty or non-numeric text makes Convert.ToInt32 throw, which maps to 0; for example
            ' "42" gives 42 and "" gives 0.
            GetValueNum = Convert.ToInt32(GetValueStr(sName))
        Catch ex As Exception
            GetValueNum = 0
        End Try

    End Function

    Public Function GetValueBool(ByRef sName As String) As Boolean
        Try
            ' Only the text "true", in any case, gives True; every other value, including a read
            ' failure, gives False.
            If GetValueStr(sName).ToLower = "true" Then
                GetValueBool = True
            Else
                GetValueBool = False
            End If
        Catch ex As Exception
            GetValueBool = False
        End Try

    End Function

    Public Function GetValueDte(ByRef sName As String) As Date
        Try
            ' A new DateTimeFormatInfo gives culture-independent parsing, so the result does not
            ' depend on regional settings.
            Dim cultInfo As New Globalization.DateTimeFormatInfo() 'culture Info
            GetValueDte = Date.ParseExact(GetValueStr(sName), "yyyyMMddHHmmss", cultInfo)
        Catch ex As Exception
            ' On failure the result is the OLE Automation base date, FromOADate(0).
            GetValueDte = Date.FromOADate(0)
        End Try

    End Function

    ''' <summary>
    ''' Fewer than 8 characters is rejected. From 8 to 13 characters gives a date at midnight, and
    ''' 14 or more also reads hours, minutes and seconds from positions 9, 11 and 13.
    ''' </summary>
    Public Function GetValueTme(ByRef sName As String) As Date
        Dim ys, ms, ds, hs, nss, sss As Short
        Dim sVal As String
        Try
            sVal = GetValueStr(sName)
            If Len(sVal) < 8 Then Throw New Exception() ' not valid

            ys = CShort(Mid(sVal, 1, 4))
            ms = CShort(Mid(sVal, 5, 2))
            ds = CShort(Mid(sVal, 7, 2))

            If Len(sVal) < 14 Then
                GetValueTme = DateSerial(ys, ms, ds)
            Else
                hs = CShort(Mid(sVal, 9, 2))
                nss = CShort(Mid(sVal, 11, 2))
                sss = CShort(Mid(sVal, 13, 2))

                ' The time becomes a day fraction that is added to the whole-day value: 12:00:00
                ' has an OADate of 0.5, so it lands at noon of that day.
                GetValueTme = Date.FromOADate(DateSerial(ys, ms, ds).ToOADate + TimeSerial(hs, nss, sss).ToOADate)
            End If
        Catch ex As Exception
            GetValueTme = Date.FromOADate(0)
        End Try

    End Function

    Public Function GetSource() As String
        GetSource = m_xDoc.InnerXml
    End Function

    Public Function SetSource(ByRef xmlSrc As String) As Boolean
        Try
            ' Clearing the resolver stops LoadXml from fetching external DTDs or entities.
            m_xDoc.XmlResolver = Nothing
            m_xDoc.LoadXml(xmlSrc)
            m_rootNde = m_xDoc.DocumentElement
            If m_rootNde Is Nothing Then
                Return False
            End If
            ' The loaded root's SipVersion attribute decides which layout every later read and
            ' write uses.
            ChkIsOld()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub ChkIsOld()
        If m_rootNde.Attributes("SipVersion") Is Nothing Then
            isOld = True
        Else
            isOld = False
        End If
    End Sub

    Public ReadOnly Property IsOldXML() As Boolean
        Get
            Return isOld
        End Get
    End Property

    Public Sub SaveToFile(ByRef fName As String)
        m_xDoc.Save(fName)
    End Sub

    ''' <summary>
    ''' Unlike SetSource, errors from Load are not caught and reach the caller.
    ''' </summary>
    Public Sub LoadFromFile(ByRef fName As String)
        m_xDoc.XmlResolver = Nothing
        m_xDoc.Load(fName)
        m_rootNde = m_xDoc.DocumentElement
        ChkIsOld()
    End Sub

    Private Sub ChkEof()
        If m_actRow Is Nothing Then
            m_bIsEof = True
        Else
            m_bIsEof = False
        End If
    End Sub

    ''' <summary>
    ''' Returns False, leaving an empty table with no columns, when the recordset starts at EOF.
    ''' Otherwise it returns True after closing the recordset.
    ''' </summary>
    Public Function AddRsTable(ByRef rs As Object, ByRef tblNme As String) As Boolean
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' nimmt recordset auf. Alle Daten werden am Client als Variante verwaltet. Date werden als String des Format yyyyMMddHHmmss geschrieben
        '
        Dim fi As Object

        AddTable(tblNme)
        If rs.EOF = True Then Exit Function
        For Each fi In rs.Fields
            ' A column is added only when no table shares the field's name. Each SetTable call
            ' moves m_actTab, and a miss leaves it Nothing.
            If SetTable(CStr(fi.Name)) Is Nothing Then
                AddAttribute(CStr(fi.Name))
            End If
        Next fi

        ' Re-selects the target table, because the column loop above left m_actTab pointing
        ' elsewhere or at Nothing.
        SetTable(tblNme)
        While rs.EOF = False
            AddNew()
            ' Errors while filling a field are skipped and the next field is tried; Null fields
            ' keep the template's empty element.
            On Error Resume Next
            For Each fi In rs.Fields
                If VarType(fi.Value) = VariantType.Date Then
                    SetValueDte(CStr(fi.Name), CDate(fi.Value))
                ElseIf VarType(fi.Value) = VariantType.Boolean Then
                    ' Booleans are stored as CInt text, so True becomes "-1" and False becomes
                    ' "0".
                    SetValue(CStr(fi.Name), CStr(CInt(fi.Value)))
                ElseIf VarType(fi.Value) <> VariantType.Null Then
                    SetValue(CStr(fi.Name), CStr(fi.Value))
                End If
            Next fi
            rs.MoveNext()
        End While

        rs.Close()

        Return True

    End Function

    ''' <summary>
    ''' Counts every child node of the current table, which is one per row added by AddNew.
    ''' </summary>
    Public Function RecordCount() As Integer
        RecordCount = m_actTab.ChildNodes.Count
    End Function


End Class
End Namespace
