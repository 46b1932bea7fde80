''' <summary>
''' Call SetDatabasePath and SetExpandHstrTree before Init, because Init reads both. After the form
''' hides, the caller reads isOk and SelectedValue.
''' </summary>
Public Class frmHistory

    'this class is used to show the history of additional fields and their values
    'a document can have multiple same fields with different values
    'if an user selects a history value, a revert action occurs which uses the selected value as the current value for that field/document
    'in this way one user can revert to a value selected from another user to the current version

#Region "Declarations"

    'revert to this version button was clicked
    Public isOk As Boolean = False

    'keeps the additional fields history
    Private hstrList As Hashtable

    'keeps the document where there is history
    Private docList As Hashtable

    'keeps track of the latest selected value
    Private lastSelectedValue As String

    'keeps track of the latest valid selection
    Private validSelection As Boolean = False

    'keep track of if we previously expanded the additional field history tree
    Private expandHstrTree As Boolean = False

    'the db path
    Private dbPath As String = ""

    'name for the memory database
    Private Const qMemDb = "qMem"

    ''' <summary>
    ''' Holds one docRel row. docList keys it by docId.
    ''' </summary>
    Private Class DocumentType
        'the document
        Public docId As Long
        Public cc As String
        Public docNo As String
        Public kd As String
    End Class

    ''' <summary>
    ''' Each value matches the digit in a node name prefix "#n_". GetKey maps a prefix back to its
    ''' type.
    ''' </summary>
    Private Enum NodeType
        field = 1
        document = 2
        value = 3
        noField = 4
        noDocument = 5
        noValue = 6
    End Enum

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Visual styles have to be enabled before InitializeComponent creates the control handles.
    ''' </summary>
    Public Sub New()

        ' This message enables visual styles in the form.
        Application.EnableVisualStyles()


        ' This call is required by the designer.
        InitializeComponent()


    End Sub

#End Region

#Region "Methods"

    Public Sub SetDatabasePath(ByVal inDbPath As String)
        'in VB.Net when a new Thread is created the Main Application DB is not accesible
        'in the new thread
        dbPath = inDbPath
    End Sub

    Public Sub SetRevertButtonEnabled(ByVal inVal As Boolean)
        btnOk.Enabled = inVal
    End Sub

    Public Sub SetExpandHstrTree(ByVal inVal As Boolean)
        expandHstrTree = inVal
    End Sub

    'calls all the private methods
    Public Sub Init(ByVal inHstrList As Hashtable)
        ' hstrList must be keyed by field id as Int64, because GetParentField looks fields up with
        ' Convert.ToInt64.
        hstrList = inHstrList
        docList = New Hashtable()

        'set the list of documents where there is valuehistory
        SetDocumentList()
        ' SetDocumentList must run before SetTree, because a document only gets a node if it is in
        ' docList.
        SetTree()
    End Sub

#Region "DocumentList"

    Private Sub SetDocumentList()
        'this sets all the document where there is history for the previously selected additional fields
        Dim db As New IxsaLix.Data.Database.Connector()
        Dim ndeDoc As DocumentType
        Dim rstMem As IxsaLix.Data.Database.RecordSet = Nothing

        db.Connect(dbPath)

        'attach the internal database into a new memory database
        If Not db.AttachDb(dbPath, ":memory:", qMemDb) Then
            ' If the attach fails, docList stays empty, so every field shows "No Documents found".
            Exit Sub
        End If

        'create a new table which we will use to select only the document needed and not all values
        db.Execute("create table qMem.updDoc (docid integer)")

        DocIdsToDb(db)

        'get the history values
        rstMem = db.GetRecordSet("select docId, cc, docNo, kd from docRel where docId in (select docId from qMem.updDoc)")
        While rstMem.ReadNext
            ndeDoc = New DocumentType()
            ndeDoc.docId = rstMem.ValNum("docId")
            ndeDoc.cc = rstMem.ValStr("cc")
            ndeDoc.docNo = rstMem.ValStr("docNo")
            ndeDoc.kd = rstMem.ValStr("kd")

            ' Hashtable.Add throws on a duplicate key, so docRel may return each docId only once.
            docList.Add(ndeDoc.docId, ndeDoc)
        End While
    End Sub

    Private Sub DocIdsToDb(ByVal db As IxsaLix.Data.Database.Connector)
        'write to the database the list of documents where there is history
        'so we will select only the document needed and not all values
        Dim rstmem As IxsaLix.Data.Database.RecordSet = Nothing

        ' The table is emptied first so it holds only this run's ids.
        db.Execute("delete from qMem.updDoc")
        rstmem = db.GetRecordSet("qMem.updDoc")

        Dim fldValue As FieldObject
        Dim docValue As DocObject
        'loop for all the additional fields for which we want to know the history
        For Each fldValue In hstrList.Values
            'loop for all the documents nodes
            For Each docValue In fldValue.Documents.Values
                ' A docId shared by several fields is inserted once per field. The IN subquery
                ' makes those repeats harmless.
                rstmem.AddNew()
                rstmem.ValNum("docid") = docValue.docId
                rstmem.Update(True)
            Next
        Next

        rstmem.Close()
    End Sub

#End Region

#Region "Tree Management"

    Private Sub SetTree()

        Dim docNode As TreeNode
        Dim ndeDoc As DocumentType
        Dim fldNode As TreeNode

        Dim chlFirst As Boolean
        Dim hasDocs As Boolean
        Dim hasValues As Boolean
        Dim lstSort As IxsaLix.Collections.SortedList
        Dim valNode As TreeNode

        Dim valKey As ValueObject
        Dim fldKey As FieldObject
        Dim docKey As DocObject

        'loop for all the additional field previously selected and for which we want to see the history
        For Each fldKey In hstrList.Values

            'if there are additinal fields for which we request the history set the var to true
            chlFirst = True
            ' chlFirst is only set inside the loop, so "No Fields found" appears only when
            ' hstrList is empty.
            hasDocs = False

            fldNode = treeMain.Nodes.Add(fldKey.name)
            ' The node name is the type prefix plus an id. GetKey strips the first 3 characters to
            ' get the id back.
            fldNode.Name = "#1_" + fldKey.id.ToString

            'loop for the document nodes
            For Each docKey In fldKey.Documents.Values

                ' Hashtable.Item returns Nothing for a missing key, so documents without a docRel
                ' row get no node.
                ndeDoc = docList.Item(docKey.docId)

                'if there is history for that document
                If ndeDoc IsNot Nothing Then

                    'set the variable to indicate that we have history
                    hasDocs = True
                    hasValues = False

                    'add this document to the history tree
                    docNode = fldNode.Nodes.Add(ndeDoc.cc + " " + ndeDoc.docNo + " " + ndeDoc.kd)
                    docNode.Name = "#2_" + docKey.docId.ToString

                    'sort the values based on LastModTime
                    lstSort = New IxsaLix.Collections.SortedList(docKey.Values.Values, "LastModTime", IxsaLix.Collections.SortedList.AttributeType.attDateTime)

                    'loop for all the values
                    valKey = lstSort.First
                    While Not valKey Is Nothing
                        'there are values for this document node
                        hasValues = True
                        valNode = docNode.Nodes.Add(valKey.LastModTime.ToString("yyyy.MM.dd HH:mm:ss") + " " + valKey.LastModUserName.ToUpper + " " + Chr(34) + GetShortText(valKey.Value) + Chr(34))
                        ' This key format must match the ParseExact format in
                        ' treeMain_AfterSelect. It keeps the time only to the second.
                        valNode.Name = "#3_" + valKey.LastModTime.ToString("yyyyMMddHHmmss")

                        valKey = lstSort.Next
                    End While

                    If hasValues = False Then
                        'node for no versions found
                        valNode = docNode.Nodes.Add("No Versons found")
                        valNode.Name = "#6_" + "-999"
                    End If
                End If
            Next

            If hasDocs = False Then
                'if there are no docs and version for a field than add a node telling this information
                docNode = fldNode.Nodes.Add("No Documents found")
                docNode.Name = "#5_" + "-99"
            End If
        Next

        If chlFirst = False Then
            'if there are no fields than add a node telling this information
            fldNode = treeMain.Nodes.Add("No Fields found")
            fldNode.Name = "#4_" + "-9"
        End If

        If expandHstrTree Then
            'if value from the previous step was to expand the tree then we expand
            treeMain.ExpandAll()
        End If

    End Sub

    Private Function GetShortText(ByVal inVal As String)
        'if value is > 50 crop it
        Dim rsVal As String = inVal

        ' For example, a 60-character value becomes its first 46 characters, trimmed, plus " ...",
        ' which is at most 50 characters.
        If rsVal.Length > 50 Then
            rsVal = rsVal.Substring(0, 46).Trim + " ..."
        End If

        Return rsVal
    End Function

#End Region

#End Region

#Region "Events"

    Private Sub treeMain_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeMain.AfterSelect

        'when selected a value display it
        Dim lModTime As Date
        Dim strKey As String
        Dim ndeValue As ValueObject
        Dim ndeDoc As DocObject

        Dim ndeType As NodeType
        strKey = GetKey(e.Node.Name, ndeType)

        Dim displayText As String

        ' Only value nodes set validSelection. Every other node clears it, so btnOk_Click refuses
        ' to revert.
        If ndeType = NodeType.value Then
            'it is a value node
            lModTime = Date.ParseExact(strKey, "yyyyMMddHHmmss", Nothing)
            ' The time key alone is not unique, so the value is found through its parent document
            ' node.
            ndeDoc = GetParentDoc(e.Node)
            ndeValue = ndeDoc.Item(lModTime)
            lastSelectedValue = ndeValue.Value

            'set the content of the rich text box
            displayText = lastSelectedValue

            validSelection = True
        Else
            'all other cases there is no value to display so we show just a message to indicate this fact

            displayText = "Please select a version"
            validSelection = False
            lastSelectedValue = ""
        End If

        ' These messages replace the generic prompt for the three placeholder node types.
        If ndeType = NodeType.noField Then
            displayText = "No history available"


        ElseIf ndeType = NodeType.noDocument Then
            displayText = "No history available for this field"

        ElseIf ndeType = NodeType.noValue Then
            displayText = "No history available for this document"

        End If

        txtValue.Text = displayText

    End Sub

    Private Function GetParentDoc(ByVal inNode As TreeNode) As DocObject
        'get the document for a value node

        Dim ndeDocKey As String
        Dim ndeType As NodeType
        Dim fldValue As FieldObject
        Dim ndeDoc As TreeNode

        ' A value node's parent is its "#2_" document node, and that node's parent is its "#1_"
        ' field node.
        ndeDoc = inNode.Parent

        ndeDocKey = GetKey(ndeDoc.Name, ndeType)

        fldValue = GetParentField(ndeDoc)

        Return fldValue.Item(Convert.ToInt64(ndeDocKey))
    End Function

    Private Function GetParentField(ByVal inNode As TreeNode) As FieldObject
        'get the field node of a value or document node

        Dim ndeFldKey As String
        Dim ndeType As NodeType
        Dim ndeFld As TreeNode

        ndeFld = inNode.Parent

        ndeFldKey = GetKey(ndeFld.Name, ndeType)

        Return hstrList.Item(Convert.ToInt64(ndeFldKey))
    End Function

    Private Function GetKey(ByVal inKey As String, ByRef ndeType As NodeType) As String

        If inKey.StartsWith("#1_") Then
            ndeType = NodeType.field
        ElseIf inKey.StartsWith("#2_") Then
            ndeType = NodeType.document
        ElseIf inKey.StartsWith("#3_") Then
            ndeType = NodeType.value
        ElseIf inKey.StartsWith("#4_") Then
            ndeType = NodeType.noField
        ElseIf inKey.StartsWith("#5_") Then
            ndeType = NodeType.noDocument
        ElseIf inKey.StartsWith("#6_") Then
            ndeType = NodeType.noValue
        End If

        ' Every name has a 3-character prefix, so this returns the id or time part.
        Return inKey.Substring(3)

    End Function


    Private Sub frmHistory_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'draws the borders for the textbox where we show the values for additional field
        Dim borderColor As Color = Color.Gray
        ' This draws a gray 1-pixel frame 2 pixels outside the borderless text box and fills the
        ' gap with the box's back color.
        Using borderPen As New Pen(borderColor), backPen As New Pen(txtValue.BackColor), backBrush As New SolidBrush(BackColor)
        e.Graphics.DrawRectangle(borderPen, txtValue.Left - 2, txtValue.Top - 2, txtValue.Width + 3, txtValue.Height + 3)
        e.Graphics.DrawRectangle(backPen, txtValue.Left - 1, txtValue.Top - 1, txtValue.Width + 1, txtValue.Height + 1)
        ' The outer corner pixels are painted in the form color, and the inner corners in DimGray,
        ' to soften the corners.
        e.Graphics.FillRectangle(backBrush, txtValue.Left - 2, txtValue.Top - 2, 1, 1)
        e.Graphics.FillRectangle(backBrush, txtValue.Left + txtValue.Width + 1, txtValue.Top - 2, 1, 1)
        e.Graphics.FillRectangle(backBrush, txtValue.Left + txtValue.Width + 1, txtValue.Top + txtValue.Height + 1, 1, 1)
        e.Graphics.FillRectangle(backBrush, txtValue.Left - 2, txtValue.Top + txtValue.Height + 1, 1, 1)
        End Using

        e.Graphics.FillRectangle(Brushes.DimGray, txtValue.Left - 1, txtValue.Top - 1, 1, 1)
        e.Graphics.FillRectangle(Brushes.DimGray, txtValue.Left + txtValue.Width, txtValue.Top - 1, 1, 1)
        e.Graphics.FillRectangle(Brushes.DimGray, txtValue.Left + txtValue.Width, txtValue.Top + txtValue.Height, 1, 1)
        e.Graphics.FillRectangle(Brushes.DimGray, txtValue.Left - 1, txtValue.Top + txtValue.Height, 1, 1)
    End Sub

    ''' <summary>
    ''' Cancel leaves isOk False, so the caller does not revert.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Hide()
    End Sub

    Private Sub frmHistory_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing by the user is cancelled and the form is hidden instead, so the caller can still read isOk
        ' and SelectedValue.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If validSelection Then
            isOk = True
            Hide()
        Else
            ' The form stays open until a value node is chosen or the user cancels.
            MessageBox.Show("You dont have selected a valid version", "Invalid Selection", MessageBoxButtons.OK)
        End If

    End Sub

    ''' <summary>
    ''' This is empty unless the last selected node was a value node.
    ''' </summary>
    Public ReadOnly Property SelectedValue() As String
        Get
            Return lastSelectedValue
        End Get
    End Property

#End Region

End Class
