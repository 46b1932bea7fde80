' Imports XML into a database through a SAX content handler that turns parser callbacks into
' DbAccess calls. When isOld is set, an element without attributes opens a table and each element
' with attributes becomes one record. Otherwise, a table element holds "row" elements whose child
' elements name the columns and whose text gives the values. OpenDb must run before parsing
' because it starts a transaction; CloseDb commits it and Rollback undoes it.
Option Strict Off
Option Explicit On

Imports MSXML2
Imports IxsaLix.Diagnostics

Public Class ContentHandlerImpl
    Implements IVBSAXContentHandler

    ''' <summary>
    ''' Late-bound status bar that receives import progress; when it is Nothing, no progress is
    ''' shown or counted.
    ''' </summary>
    Public statLab As Object
    Public uncriticalTabLst As New Collection
    ''' <summary>
    ''' In the old format, a non-empty xmlTblNme restricts the import to one table element, which is
    ''' written into dbTblNme. The comparison ignores case but uses the prefixed name, so xmlTblNme
    ''' must include QuickXmlGlob.pfx.
    ''' </summary>
    Public dbTblNme As String = ""
    Public xmlTblNme As String = ""
    Public isOld As Boolean
    Dim dbAcc As New DbAccess
    ''' <summary>
    ''' Set again by each old-format table element; it decides whether the records that follow are
    ''' written, up to the next table element.
    ''' </summary>
    Dim writeToDb As Boolean

    ''' <summary>
    ''' True from a "row" start tag to its end tag, so that element names inside a row are read as
    ''' column names rather than table names.
    ''' </summary>
    Dim isField As Boolean
    Dim actTab As String = ""
    Dim actAttr As String = ""

    ''' <summary>
    ''' Falls back to 0 when dbAcc cannot be read, for example after CloseDb has set it to Nothing.
    ''' </summary>
    Public ReadOnly Property LastErrorId As Long
        Get
            Try
                LastErrorId = dbAcc.ErrorId
            Catch ex As Exception
                LastErrorId = 0
            End Try
        End Get
    End Property

    Public ReadOnly Property LastTableName As String
        Get
            Try
                LastTableName = dbAcc.LastTableName
            Catch ex As Exception
                LastTableName = ""
            End Try
        End Get
    End Property

    Sub startElement(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String, ByVal oAttributes As MSXML2.IVBSAXAttributes) Implements MSXML2.IVBSAXContentHandler.startElement
        If isOld Then
            InsertOldXml(strNamespaceURI, strLocalName, strQName, oAttributes)
        Else
            InsertNewXml(strNamespaceURI, strLocalName, strQName, oAttributes)
        End If
    End Sub

    ''' <summary>
    ''' Each "row" first saves the previous pending record and then starts a new one. For
    ''' &lt;T&gt;&lt;row&gt;&lt;A&gt;1&lt;/A&gt;&lt;/row&gt;&lt;/T&gt;, T opens table T, row adds a
    ''' record, and A sets the column that characters fills with "1".
    ''' </summary>
    Private Sub InsertNewXml(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String, ByVal oAttributes As IVBSAXAttributes)
        If LCase(strLocalName) = "row" Then
            dbAcc.UpdateTab()
            dbAcc.AddNew()
            isField = True
        Else
            If isField Then
                actAttr = strLocalName
            Else
                actTab = strLocalName
                dbAcc.OpenTab(actTab)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts record elements across all tables and is never reset; it increases only while statLab
    ''' is set.
    ''' </summary>
    Private progressCount As Long
    Private Sub InsertOldXml(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String, ByVal oAttributes As IVBSAXAttributes)
        ' Any failing DbAccess or status-bar call is skipped, and handling continues with the next
        ' statement.
        On Error Resume Next
        If LCase(strLocalName) = "rn" Then
            Exit Sub
        End If

        If LCase(strLocalName) = "search" Then
            Exit Sub
        End If

        ' endElement builds the same prefixed name again when it closes the table.
        strLocalName = QuickXmlGlob.pfx & strLocalName

        ' An element without attributes opens a table. An element with attributes is one record,
        ' with one column per attribute; the records of a table that xmlTblNme leaves out are skipped.
        If oAttributes.length = 0 Then
            If Len(xmlTblNme) = 0 Then
                dbAcc.OpenTab(strLocalName)
                actTab = strLocalName
                writeToDb = True
            ElseIf Len(xmlTblNme) > 0 And LCase(xmlTblNme) = LCase(strLocalName) Then
                dbAcc.OpenTab(dbTblNme)
                actTab = strLocalName
                writeToDb = True
            Else
                writeToDb = False
            End If
        ElseIf writeToDb Then
            dbAcc.AddNew()

            Dim i As Long
            For i = 0 To oAttributes.length - 1
                dbAcc.SetValue(oAttributes.getLocalName(i), oAttributes.getValue(i))
            Next

            dbAcc.UpdateTab()
        End If

        ' The label updates at counts 0, 1000, 2000 and so on, even for records that are being
        ' skipped.
        If oAttributes.length > 0 Then
            If Not statLab Is Nothing Then
                If progressCount Mod 1000 = 0 Then
                    statLab.Panels(1).text = "prepare table " & actTab & " (" & progressCount & ")"
                    statLab.Refresh()
                End If
                progressCount += 1
            End If
        End If
    End Sub

    Private Sub EventsDo()
        On Error Resume Next
    End Sub

    Public Sub OpenDb(Optional ByVal dbPath As String = "")
        If Len(dbPath) = 0 Then
            dbPath = INavOptions.ExtendedInterface.Default.QuickXmlDbPath
        End If
        dbAcc.Init(dbPath)
        dbAcc.BeginTrans()
    End Sub

    ''' <summary>
    ''' After commit, dbAcc becomes Nothing, so LastErrorId and LastTableName return 0 and "".
    ''' </summary>
    Public Sub CloseDb()
        Try
            If Not dbAcc Is Nothing Then
                dbAcc.CommitTrans()
                dbAcc.CloseDb()

                dbAcc = Nothing
            End If
        Catch e As Exception
            Call ErrorReporting.ReportError(e)
        End Try
    End Sub

    ''' <summary>
    ''' Failures are reported and not rethrown, so the caller continues.
    ''' </summary>
    Public Sub Rollback()
        Try
            dbAcc.RollbackTrans()
            dbAcc.CloseDb()
        Catch e As Exception
            Call ErrorReporting.ReportError(e)
        End Try
    End Sub

    ''' <summary>
    ''' Each text chunk the parser delivers is passed to SetValue on its own; in the old format
    ''' isField is never set, so text is ignored there.
    ''' </summary>
    Sub characters(ByRef strChars As String) Implements MSXML2.IVBSAXContentHandler.characters
        If isField Then
            dbAcc.SetValue(actAttr, strChars)
        End If
    End Sub

    Sub endElement(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String) Implements MSXML2.IVBSAXContentHandler.endElement
        If isOld Then
            ' Wrapper and "v" end tags close nothing; every other end tag, including record
            ' elements, calls CloseTab.
            If strLocalName.ToLower.Trim.Equals("rn") Or strLocalName.ToLower.Trim.Equals("search") Or strLocalName.ToLower.Trim.Equals("v") Then
            Else
                dbAcc.CloseTab(If(Len(xmlTblNme) > 0, dbTblNme, QuickXmlGlob.pfx & strLocalName))
            End If
        Else
            ' Text after any end tag, such as indentation, belongs to no column; SetValue leaves "" out.
            actAttr = ""
            If LCase(strLocalName) = "row" Then
                isField = False
            End If

            If strLocalName.Trim.Length <> 0 Then
                ' Only the currently open table's end tag closes it. Column end tags close nothing.
                If Not isField And strLocalName.Trim.ToLower.Equals(actTab.ToLower.Trim) Then
                    dbAcc.CloseTab(strLocalName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new-format record is saved only when the next "row" starts, so the last record is saved
    ''' here.
    ''' </summary>
    Sub endDocument() Implements MSXML2.IVBSAXContentHandler.endDocument
        dbAcc.UpdateTab()
    End Sub

    ''' <summary>
    ''' The remaining callbacks deliberately do nothing.
    ''' </summary>
    Public WriteOnly Property documentLocator() As MSXML2.IVBSAXLocator Implements MSXML2.IVBSAXContentHandler.documentLocator
        Set(ByVal Value As MSXML2.IVBSAXLocator)
        End Set
    End Property

    Sub endPrefixMapping(ByRef strPrefix As String) Implements MSXML2.IVBSAXContentHandler.endPrefixMapping
    End Sub

    Sub ignorableWhitespace(ByRef strChars As String) Implements MSXML2.IVBSAXContentHandler.ignorableWhitespace
    End Sub

    Sub processingInstruction(ByRef strTarget As String, ByRef strData As String) Implements MSXML2.IVBSAXContentHandler.processingInstruction
    End Sub

    Sub skippedEntity(ByRef strName As String) Implements MSXML2.IVBSAXContentHandler.skippedEntity
    End Sub

    Sub startDocument() Implements MSXML2.IVBSAXContentHandler.startDocument
    End Sub

    Sub startPrefixMapping(ByRef strPrefix As String, ByRef strURI As String) Implements MSXML2.IVBSAXContentHandler.startPrefixMapping
    End Sub

End Class
