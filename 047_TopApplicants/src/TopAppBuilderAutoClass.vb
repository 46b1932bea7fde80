' Fetches a ranked applicant list from the server, parses it into ApplicantEntry items and shows
' them in a sortable grid on a form. Start runs the whole chain each time: it clears the list,
' fetches the XML, has createLst parse it, then has BuildList display it. The list field is shared
' with Glob.appLstAutoClass, and the form is kept both in frmTpApp and in Glob.frmTpAppAutoClass.
' The form's AddToSearch event is passed on to this class's listeners. Its UpdateList event reruns
' Start with a new count.
Imports System.Windows.Forms

Partial Public Class TopAppBuilderAutoClass

    'Global declarations
    Dim lst As New List(Of ApplicantEntry)

    ''' <summary>
    ''' WithEvents connects the form's AddToSearch and UpdateList events to the handlers at the end
    ''' of this class.
    ''' </summary>
    Dim WithEvents frmTpApp As FormTopAppAutoClass
    Public Event AddToSearch(ByVal lst As Dictionary(Of Long, String))

    ''' <summary>
    ''' Each call rebuilds everything from scratch, so calling it again after UpdateList fully
    ''' replaces the previous rows.
    ''' </summary>
    Public Sub Start(Optional ByVal maxCnt As Long = 100)
        'maxCnt = max entries nr
        'create the topapplications

        Dim xml As String = ""

        lst.Clear()

        ' Or evaluates both sides. A failed fetch or an empty reply ends here, with the list
        ' already cleared and the grid left as it was.
        If Not getAnlFromServer(xml, maxCnt) Or xml = "" Then
            Dim dlg As New IxsaLix.Forms.DialogBox

            dlg.ShowError("Server Error in Analyse")
            Exit Sub
        End If


        createLst(xml)   'sort and reduce amount of records

        BuildList()
    End Sub

    ''' <summary>
    ''' Parses the reply into the lst field. Each topapp node's children are read by position, not
    ''' by tag name, so their order must be atid, nme, cnt, maxcnt.
    ''' </summary>
    Private Sub createLst(ByVal xml As String)

        'lst is in the form:
        '<topapp>
        '<topapp>
        '<atid>8600024</atid>
        '<nme>Independent Means</nme>
        '<cnt>1361</cnt>
        '<maxcnt>1849</maxcnt>
        '</topapp>
        '<topapp>
        '<atid>8600028</atid>
        '<nme>Non Salaried</nme>
        '<cnt>395</cnt>
        '<maxcnt>1849</maxcnt>
        '</topapp>
        '</topapp>

        'convert entity reference to characters

        Dim topAv As Xml.XmlNode
        Dim applEntry As ApplicantEntry

        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.LoadXml(xml)
        Dim xmlTopCont As Xml.XmlElement
        ' If the reply has no RN/topapp node, this returns Nothing and the loop below throws.
        xmlTopCont = xmlDoc.SelectSingleNode("RN/topapp")

        For Each topAv In xmlTopCont         'RN
            applEntry = New ApplicantEntry
            ' CLng throws if atid, cnt or maxcnt is not numeric, which abandons the whole parse.
            applEntry.ApplicantId = CLng(topAv.ChildNodes(0).InnerText)
            applEntry.Name = topAv.ChildNodes(1).InnerText
            ' Entities are decoded before the replacements, so an encoded break such as &lt;BR&gt;
            ' becomes <BR> and is then replaced by a space.
            applEntry.Name = IxsaLix.Data.XML.EntityConverter.Convert(applEntry.Name, True)
            ' Both replacements turn a name such as "A<BR>B;C" into "A B C", so names stay on one
            ' line and contain no semicolons.
            applEntry.Name = Replace(applEntry.Name, "<BR>", " ")
            applEntry.Name = Replace(applEntry.Name, ";", " ")
            applEntry.cnt = CLng(topAv.ChildNodes(2).InnerText)
            applEntry.maxCnt = CLng(topAv.ChildNodes(3).InnerText)
            lst.Add(applEntry)
        Next
        ' This is the same list object, not a copy, so the Clear at the start of the next Start
        ' also empties Glob.appLstAutoClass.
        Glob.appLstAutoClass = lst

    End Sub

    ''' <summary>
    ''' Makes sure a live form exists and fills its grid on the thread that owns it. It then either
    ''' shows the form, owned by Glob.own, or brings it to the front.
    ''' </summary>
    Private Sub BuildList()

        'Just in case the frmTpApp has not been opened yet.
        If frmTpApp Is Nothing Then
            frmTpApp = New FormTopAppAutoClass
            'Repair missing frmTpApp if needed 
        End If
        If Glob.frmTpAppAutoClass Is Nothing Then
            Glob.frmTpAppAutoClass = frmTpApp
        End If

        ' A shown form that the user closes is disposed. The replacement is stored both in the
        ' WithEvents field, so its events stay wired, and in Glob.
        If Glob.frmTpAppAutoClass.IsDisposed Then
            frmTpApp = New FormTopAppAutoClass
            Glob.frmTpAppAutoClass = frmTpApp
        End If

        ' When Start runs off the UI thread, the rebuild is marshalled through Invoke. The list
        ' travels as the single element of the argument array.
        If Glob.frmTpAppAutoClass.lstTopApp.InvokeRequired Then
            Glob.frmTpAppAutoClass.Invoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf BuildTopApp), New Object() {lst})
        Else
            BuildTopApp(lst)
        End If

        ' A hidden form is shown; a visible one is only raised, again through Invoke when called
        ' from another thread.
        If Not Glob.frmTpAppAutoClass.Visible Then
            Glob.frmTpAppAutoClass.Show(Glob.own)
        ElseIf Glob.frmTpAppAutoClass.InvokeRequired Then
            Glob.frmTpAppAutoClass.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf BringToFront))
        Else
            Glob.frmTpAppAutoClass.BringToFront()
        End If
    End Sub

    Private Sub BringToFront()
        Glob.frmTpAppAutoClass.BringToFront()
    End Sub

    ''' <summary>
    ''' The rows come from the lst field, which BuildList also passes in as appLst.
    ''' </summary>
    Private Sub BuildTopApp(ByVal appLst As List(Of ApplicantEntry))
        Glob.frmTpAppAutoClass.lstTopApp.Rows.Clear()
        Glob.frmTpAppAutoClass.lstTopApp.Columns.Clear()


        ' The column order (check, rank, applicant, count, progress) fixes the cell positions used
        ' below, such as Cells(4) for progress.
        Dim newColCheck As New DataGridViewCheckBoxColumn() 'DataGridViewColumn
        Dim newColCount As DataGridViewColumn
        Dim newColRank As DataGridViewColumn
        Dim newColApp As DataGridViewColumn
        Dim newColPrgr As IxsaLix.Controls.SipProgressColumn

        newColCheck.SortMode = DataGridViewColumnSortMode.NotSortable
        newColCheck.Width = 75
        ' Header texts come from the localisation table by numeric id.
        newColCheck.HeaderText = LngSelect.LocalisationDb.GetLng(2778)  '"Active"   
        newColCheck.Name = "clmCheck"

        newColRank = New DataGridViewTextBoxColumn
        newColRank.HeaderCell = New IxsaLix.Controls.SipSortArrowColumnHeaderCell
        newColRank.Width = 50
        newColRank.SortMode = DataGridViewColumnSortMode.Automatic
        newColRank.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        newColRank.HeaderText = LngSelect.LocalisationDb.GetLng(1021)  '"Rank" 
        newColRank.Name = "clmRank"

        newColApp = New DataGridViewTextBoxColumn
        newColApp.HeaderCell = New IxsaLix.Controls.SipSortArrowColumnHeaderCell
        newColApp.SortMode = DataGridViewColumnSortMode.Automatic
        newColApp.HeaderText = LngSelect.LocalisationDb.GetLng(78)  '"Applicant" 
        newColApp.Width = 210
        newColApp.Name = "clmApp"

        newColCount = New DataGridViewTextBoxColumn
        newColCount.HeaderCell = New IxsaLix.Controls.SipSortArrowColumnHeaderCell
        newColCount.Width = 60
        newColCount.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        newColCount.SortMode = DataGridViewColumnSortMode.Automatic
        newColCount.HeaderText = LngSelect.LocalisationDb.GetLng(1050)              '"Count" 
        newColCount.Name = "clmCount"
        newColPrgr = New IxsaLix.Controls.SipProgressColumn
        newColPrgr.HeaderCell = New IxsaLix.Controls.SipSortArrowColumnHeaderCell
        newColPrgr.Width = 110
        newColPrgr.SortMode = DataGridViewColumnSortMode.Automatic
        newColPrgr.HeaderText = LngSelect.LocalisationDb.GetLng(2654)               '"Progress" 
        newColPrgr.Name = "clmPrgr"

        Glob.frmTpAppAutoClass.lstTopApp.Columns.Add(newColCheck)
        Glob.frmTpAppAutoClass.lstTopApp.Columns.Add(newColRank)
        Glob.frmTpAppAutoClass.lstTopApp.Columns.Add(newColApp)
        Glob.frmTpAppAutoClass.lstTopApp.Columns.Add(newColCount)
        Glob.frmTpAppAutoClass.lstTopApp.Columns.Add(newColPrgr)

        Dim i As Integer

        'Fill the listview
        For i = 0 To lst.Count - 1
            ' Cells are added in the same order as the columns.
            Dim stListItm As New IxsaLix.Controls.SipViewRow
            Dim tabcell As DataGridViewTextBoxCell

            Dim newCellCheck As New DataGridViewCheckBoxCell
            newCellCheck.Value = False
            stListItm.Cells.Add(newCellCheck)

            tabcell = New DataGridViewTextBoxCell
            ' Rank is the 1-based position in the server's order. It is set before the grid is
            ' sorted by count, so it keeps that original position.
            tabcell.Value = i + 1
            stListItm.Cells.Add(tabcell)

            tabcell = New DataGridViewTextBoxCell
            tabcell.Value = lst(i).Name
            stListItm.Cells.Add(tabcell)

            tabcell = New DataGridViewTextBoxCell
            tabcell.Value = lst(i).cnt
            stListItm.Cells.Add(tabcell)

            Dim newCellPrgr As New IxsaLix.Controls.SipProgressCellSimple
            newCellPrgr.TextAlignment = System.Drawing.ContentAlignment.MiddleRight

            ' This is the share of maxCnt as a percentage. For example, with cnt 1361 and maxCnt
            ' 1849 the divisor is 18.49 and the result is about 73.61. A maxCnt of 0 gives
            ' Infinity, or NaN when cnt is also 0, instead of an error.
            Dim fctr As Double = (lst(i).maxCnt) / 100
            fctr = lst(i).cnt / fctr

            Dim strFctr As String
            Dim strmaxCnt As String

            fctr = Math.Round(fctr, 2)
            ' Format "n" gives two decimals, such as 5.00 or 73.61. Values under 10 get two
            ' leading spaces so the right-aligned text lines up.
            If fctr < 10 Then
                strFctr = "  " & Format(fctr, "n")
            Else
                strFctr = Format(fctr, "n")
            End If

            ' Fewer spaces are added as maxCnt gains digits, so 1849 gets four spaces and values
            ' from 100000 up get none.
            If lst(i).maxCnt < 10 Then
                strmaxCnt = "          " & CStr(lst(i).maxCnt)
            ElseIf lst(i).maxCnt < 100 Then
                strmaxCnt = "        " & CStr(lst(i).maxCnt)
            ElseIf lst(i).maxCnt < 1000 Then
                strmaxCnt = "      " & CStr(lst(i).maxCnt)
            ElseIf lst(i).maxCnt < 10000 Then
                strmaxCnt = "    " & CStr(lst(i).maxCnt)
            ElseIf lst(i).maxCnt < 100000 Then
                strmaxCnt = "  " & CStr(lst(i).maxCnt)
            Else
                strmaxCnt = CStr(lst(i).maxCnt)
            End If

            ' The result looks like "    1849 (73.61%)".
            newCellPrgr.Text = strmaxCnt & " (" & strFctr & "%)"

            stListItm.Cells.Add(newCellPrgr)

            Glob.frmTpAppAutoClass.lstTopApp.Rows.Add(i, stListItm)
        Next

        'Add RAW_Progress (for sort)
        For Each vrRow As IxsaLix.Controls.SipViewRow In Glob.frmTpAppAutoClass.lstTopApp.Rows
            Dim fctr As Double

            ' This runs before the sort, while each row's Index still matches its position in lst.
            ' It stores the unrounded percentage as the cell value, separate from the rounded
            ' text.
            fctr = (lst(vrRow.Index).maxCnt) / 100
            fctr = lst(vrRow.Index).cnt / fctr
            vrRow.Cells(4).Value = fctr
        Next vrRow

        ' The progress column takes up whatever width the other columns leave.
        Glob.frmTpAppAutoClass.lstTopApp.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        'Sort by Count Dec
        Glob.frmTpAppAutoClass.lstTopApp.Sort(Glob.frmTpAppAutoClass.lstTopApp.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)

        'Split smartbox
        Dim arrstr As New List(Of String)

        ' The smart text box gets the names in the server's order, not the grid's sorted order.
        For Each ApE As ApplicantEntry In lst
            arrstr.Add(ApE.Name)
        Next ApE

        Glob.frmTpAppAutoClass.smrtTxtBox.ItemList = arrstr

    End Sub


    ''' <summary>
    ''' Returns False when no form has been assigned yet or the form is hidden.
    ''' </summary>
    Public ReadOnly Property isVisible() As Boolean
        Get
            If Glob.frmTpAppAutoClass Is Nothing Then Return False
            If Not Glob.frmTpAppAutoClass.Visible Then Return False

            Return True
        End Get
    End Property


    ''' <summary>
    ''' The form's event is passed straight on, so listeners of this class receive the same
    ''' dictionary.
    ''' </summary>
    Private Sub addToSrch(ByVal lst As Dictionary(Of Long, String)) Handles frmTpApp.AddToSearch 'this sub activates as soon as user clicks Add To Filter or Add/Remove button
        RaiseEvent AddToSearch(lst)
    End Sub


    ''' <summary>
    ''' when in autoClass mode, this function will try and rebuild the list based on the new count obtained
    ''' when in userClass mode, this function simply refreshes the conteent (so that any changes are reflected)
    ''' 
    ''' RefreshUserClass() added to handle UserClass refresh
    ''' (can not use same function for both modes because of different SQL sp passed to RefreshAutoClass. 
    ''' </summary> 
    ''' <param name="cnt"></param>
    ''' <remarks>Called from frmToAppAutoClass when the "update count" is clicked</remarks>
    Private Sub updateList(ByVal cnt As Integer, ByVal svrTabId As Long) Handles frmTpApp.UpdateList
        ' The form's chosen count becomes maxCnt, and the whole fetch, parse and grid rebuild runs
        ' again.
        Start(cnt)
    End Sub

End Class
