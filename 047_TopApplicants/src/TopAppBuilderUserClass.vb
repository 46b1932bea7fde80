' Fetches a ranked applicant list from the server as XML, parses it into ApplicantEntry items and
' shows them in a checkbox grid on a shared form. Start drives the sequence: it clears the list,
' fetches the XML, parses it with CreateLst, then calls BuildAssClassList. BuildAssClassList
' reuses or recreates the form held in Glob and fills its grid on the UI thread. The parsed list
' is published through Glob.appLstUserClass and the form through Glob.frmTpAppUserClass.
' AddToSearch events raised by the form are passed on unchanged to this class's listeners.
Imports IxsaLix.Data.XML
Imports IxsaLix.Handlers
Imports IxsaLix
Imports ApplicantClass2
Imports SipServerComm
Imports System.Windows.Forms
Imports System.Xml
Imports MeGlob

Partial Public Class TopAppBuilderUserClass
    ''' <summary>
    ''' Filled by CreateLst and emptied at the start of each Start call, so it only ever holds the
    ''' result of the latest fetch.
    ''' </summary>
    Private lst As New List(Of ApplicantEntry)
    Private WithEvents frmTpApp As FormTopAppUserClass
    Public Event AddToSearch(ByVal lst As Dictionary(Of Int64, String))

    Public Sub Start()
        Dim xml As String = ""
        lst.Clear()
        ' Or evaluates both sides, but the fetch runs first and fills xml. A False result or an
        ' empty reply shows the error and stops, leaving lst empty and the grid untouched.
        If GetAnlFromServer(xml) = False Or xml = "" Then
            Dim d As New Forms.DialogBox
            d.ShowError("Server Error in Analyse")
            Exit Sub
        End If
        CreateLst(xml)
        BuildAssClassList()
    End Sub
    Private Sub CreateLst(ByVal xml As String)
        Dim node As XmlNode
        Dim xmlDoc As New XmlDocument
        xmlDoc.LoadXml(xml)
        Dim xmlTopCont As XmlElement = xmlDoc.SelectSingleNode("RN/topapp")
        Dim applEntry As ApplicantEntry
        ' Each child of RN/topapp is one applicant, and its fields are read by position: child 0
        ' is the id, child 1 the name, child 2 the count.
        For Each node In xmlTopCont
            applEntry = New ApplicantEntry
            applEntry.ApplicantId = node.ChildNodes(0).InnerText
            applEntry.Name = node.ChildNodes(1).InnerText
            ' Entities are decoded before the two replacements, so a name such as "A<BR>B;C" ends
            ' up displayed as "A B C".
            applEntry.Name = IxsaLix.Data.XML.EntityConverter.Convert(applEntry.Name, True)
            applEntry.Name = Replace(applEntry.Name, "<BR>", " ")
            applEntry.Name = Replace(applEntry.Name, ";", " ")
            applEntry.cnt = node.ChildNodes(2).InnerText
            applEntry.maxCnt = 10000
            lst.Add(applEntry)
        Next
        ' Makes the parsed entries available to other code through Glob.
        Glob.appLstUserClass = lst
    End Sub
    Private Sub BuildAssClassList()
        ' frmTpApp is declared WithEvents, so the form's AddToSearch event reaches AddToSrch only
        ' while the form is held in this field.
        If frmTpApp Is Nothing Then  '## not open before
            frmTpApp = New FormTopAppUserClass()
        End If
        If Glob.frmTpAppUserClass Is Nothing Then 'not in GLOB; neither open nor closed
            Glob.frmTpAppUserClass = frmTpApp
        End If
        ' A closed form is disposed. It is replaced in both the field and Glob so the grid is
        ' never filled on a dead form.
        If Glob.frmTpAppUserClass.IsDisposed Then
            frmTpApp = New FormTopAppUserClass
            Glob.frmTpAppUserClass = frmTpApp
        End If
        ' The grid may only be changed on its own thread, so the fill is marshalled through Invoke
        ' when called from another thread.
        If Glob.frmTpAppUserClass.lstTopApp.InvokeRequired Then
            Glob.frmTpAppUserClass.Invoke(New OneParameterHandler(AddressOf BuildTopAppAssClass), lst)
        Else
            BuildTopAppAssClass(lst)
        End If
        ' A hidden form is shown with Glob.own as its owner. An already visible form is only
        ' brought to the front.
        If Glob.frmTpAppUserClass.Visible = False Then
            Glob.frmTpAppUserClass.Show(Glob.own)
        Else
            If Glob.frmTpAppUserClass.InvokeRequired Then
                Glob.frmTpAppUserClass.Invoke(New Handlers.NoParameterHandler(AddressOf BringToFront))
            Else
                Glob.frmTpAppUserClass.BringToFront()
            End If
        End If
    End Sub

    Private Sub BringToFront()
        Glob.frmTpAppUserClass.BringToFront()
    End Sub

    Private Sub BuildTopAppAssClass(ByVal appLst As List(Of ApplicantEntry))
        ' Columns and rows are rebuilt on every call, so repeated Start calls do not stack
        ' columns.
        Glob.frmTpAppUserClass.lstTopApp.Rows.Clear()
        Glob.frmTpAppUserClass.lstTopApp.Columns.Clear()
        Dim check As New DataGridViewCheckBoxColumn
        check.SortMode = DataGridViewColumnSortMode.NotSortable
        check.Width = 75
        check.HeaderText = LngSelect.LocalisationDb.GetLng(2778)
        check.Name = "clmCheck"
        Dim clmRank As New DataGridViewTextBoxColumn
        clmRank.HeaderCell = New Controls.SipSortArrowColumnHeaderCell
        clmRank.Width = 55
        clmRank.SortMode = DataGridViewColumnSortMode.Automatic
        clmRank.HeaderText = LngSelect.LocalisationDb.GetLng(1021)
        clmRank.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmRank.Name = "clmRank"
        Dim clmApp As New DataGridViewTextBoxColumn
        clmApp.HeaderCell = New Controls.SipSortArrowColumnHeaderCell
        clmApp.SortMode = DataGridViewColumnSortMode.Automatic
        clmApp.HeaderText = LngSelect.LocalisationDb.GetLng(78)
        clmApp.Name = "clmApp"
        clmApp.Width = 200
        Dim clmCount As New DataGridViewTextBoxColumn
        clmCount.HeaderCell = New Controls.SipSortArrowColumnHeaderCell
        clmCount.Width = 80
        clmCount.SortMode = DataGridViewColumnSortMode.Automatic
        clmCount.HeaderText = LngSelect.LocalisationDb.GetLng(1050)
        clmCount.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmCount.Name = "clmCount"

        Glob.frmTpAppUserClass.lstTopApp.Columns.Add(check)
        Glob.frmTpAppUserClass.lstTopApp.Columns.Add(clmRank)
        Glob.frmTpAppUserClass.lstTopApp.Columns.Add(clmApp)
        Glob.frmTpAppUserClass.lstTopApp.Columns.Add(clmCount)
        Dim textCell As DataGridViewTextBoxCell
        Dim row As Controls.SipViewRow
        Dim cellChecked As DataGridViewCheckBoxCell
        ' Rank is the entry's position in lst plus one, so the first XML entry gets rank 1.
        For i = 0 To lst.Count - 1
            row = New Controls.SipViewRow
            cellChecked = New DataGridViewCheckBoxCell
            cellChecked.Value = False
            row.Cells.Add(cellChecked)
            textCell = New DataGridViewTextBoxCell
            textCell.Value = i + 1
            row.Cells.Add(textCell)
            textCell = New DataGridViewTextBoxCell
            textCell.Value = lst(i).Name
            row.Cells.Add(textCell)

            textCell = New DataGridViewTextBoxCell
            textCell.Value = lst(i).cnt
            row.Cells.Add(textCell)
            Glob.frmTpAppUserClass.lstTopApp.Rows.Add(i, row)
        Next
        Glob.frmTpAppUserClass.lstTopApp.Columns.Item(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' After this sort, rows are ordered by count, but each rank cell still holds its position
        ' from the XML.
        Glob.frmTpAppUserClass.lstTopApp.Sort(Glob.frmTpAppUserClass.lstTopApp.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)

        ' The applicant names also become the suggestion list of the form's text box.
        Dim smrtTxtBoxLst As New List(Of String)
        For Each app As ApplicantEntry In lst
            smrtTxtBoxLst.Add(app.Name)
        Next

        Glob.frmTpAppUserClass.smrtTxtBox.ItemList = smrtTxtBoxLst

    End Sub
    ''' <summary>
    ''' True only when a form is stored in Glob and is currently visible.
    ''' </summary>
    Public ReadOnly Property isVisible() As Boolean
        Get
            If Glob.frmTpAppUserClass Is Nothing Then
                Return False
            Else
                If Glob.frmTpAppUserClass.Visible = False Then
                    Return False
                Else
                    Return True
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Re-raises the form's event with the same dictionary, so callers subscribe here and never to
    ''' the form.
    ''' </summary>
    Private Sub AddToSrch(ByVal lst As Dictionary(Of Int64, String)) Handles frmTpApp.AddToSearch
        RaiseEvent AddToSearch(lst)
    End Sub


End Class
