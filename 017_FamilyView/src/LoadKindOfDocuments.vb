' Loads the kinds of documents (cc, kd, description text, type number) from the fkdMAt table into
' a shared list, then uses that list to fill the filter form and to collect document ids from the
' families held by the control. LoadKdDes must run before the other methods, because AddRows,
' AllGetKoD and GetKoD all loop over m_kdDes, and a For Each over Nothing throws. Since the list
' is Shared, one load serves every instance. Each lookup walks the control's families, then their
' members, then each member's documents, and matches each document's Kd and CC against the loaded
' entries.
Imports IxsaLix.Types
Imports IxsaLix.Dialogs
Imports IxsaLix.Data.Database
Imports LngSelect.LocalisationDb
Imports System.Windows.Forms
Imports SipServerComm
Imports TaskState = SipServerComm.TaskState
''' -------------------------------------------------------------------
''' <summary>
''' Class will load the content of fkdMAt into liststbox
''' </summary>
''' <remarks></remarks>
''' -------------------------------------------------------------------
Public Class LoadKindOfDocuments
    Private m_fmlycntrl As FamilyViewCtrl
    ''' <summary>
    ''' Set only by LoadKdDes and shared by all instances; it stays Nothing until that method has
    ''' run once.
    ''' </summary>
    Public Shared m_kdDes As List(Of typeKdDes)


    Public Sub New(ByVal cntrl As FamilyViewCtrl)
        m_fmlycntrl = cntrl
    End Sub

    ''' <summary>
    ''' frmSearch is ByRef because a new form is created here and handed back to the caller; any
    ''' form the caller passed in is replaced. Both grids get the same three columns, and only the
    ''' description header is localized.
    ''' </summary>
    Public Sub InitComponents(ByRef frmSearch As FormFilter)

        Dim docLst As New List(Of Int64)


        ' The form receives the id of every document in every family, hidden or not, as built by
        ' AddDocid.
        frmSearch = New FormFilter(Me.AddDocid())

        With frmSearch
            .lstAllDcmnts.Columns.Add("clmCC", "CC")
            .lstAllDcmnts.Columns.Add("clmCode", "Kd")
            .lstAllDcmnts.Columns.Add("clmKDBeschreibung", LngSelect.LocalisationDb.GetLng(7061))

            .lstSlctDcmnts.Columns.Add("clmCC", "CC")
            .lstSlctDcmnts.Columns.Add("clmCode", "Kd")
            .lstSlctDcmnts.Columns.Add("clmKDBeschreibung", LngSelect.LocalisationDb.GetLng(7061))
        End With

        AddRows(frmSearch)
    End Sub

    Private Sub AddRows(ByVal frmSearch As FormFilter)
        Dim ccLst As New List(Of typeKdDes)
        ' Each loaded kind of document is offered to CCFilter, so the rows follow the cc order of
        ' the query in LoadKdDes.
        For Each k In m_kdDes
            CCFilter(frmSearch, k)
        Next
    End Sub

    ''' <summary>
    ''' Adds a single row for the first document whose Kd and CC match the entry, then leaves. A
    ''' kind of document therefore appears at most once, however many documents share it, and a kind
    ''' that no document uses adds no row.
    ''' </summary>
    Private Sub CCFilter(ByVal frmSearch As FormFilter, ByVal des As typeKdDes)
        Dim strErrorMsg As String = ""
        For Each Fam As Family In m_fmlycntrl.Families
            For Each Mmb As Member In Fam.Members
                For Each Doc As Document In Mmb.Documents
                    If Doc.Kd = des.kd And Doc.CC = des.cc Then
                        frmSearch.lstAllDcmnts.Rows.Add(Doc.DocId, New Object() {Doc.CC, Doc.Kd, des.txt})
                        Exit Sub
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Flattens families, then members, then documents into one list of DocIds, in that nesting
    ''' order, with no visibility check.
    ''' </summary>
    Private Function AddDocid()
        Dim Lst As New List(Of Int64)
        For Each Fam In m_fmlycntrl.Families
            For Each Mmb In Fam.Members
                For Each doc In Mmb.Documents
                    Lst.Add(doc.DocId)
                Next
            Next
        Next
        Return Lst
    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     used in filter form to get docids that match kind of document
    ''' </summary>
    ''' -------------------------------------------------------------------
    Public Sub AllGetKoD(ByVal kdNr As Integer, ByRef docIds As List(Of Int64))
        Dim errorStr As String
        Dim allDates As New List(Of Date)
        Dim minDate As Date = Date.MaxValue
        errorStr = ""
        Dim f As Boolean = False


        For Each k In m_kdDes
            For Each Fam In m_fmlycntrl.Families
                For Each Mmb In Fam.Members
                    For Each doc In Mmb.Documents
                        If kdNr = k.type And doc.Kd = k.kd And k.cc = doc.CC Then
                            docIds.Add(doc.DocId)
                            f = True
                        End If
                    Next
                Next
            Next
        Next
        ' The message appears only when no document matched in this call, even if docIds already
        ' held ids from earlier.
        If Not f Then
            SipDialog.Show(GetLng(7078), "", MessageBoxButtons.OK)
        End If
    End Sub

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     gets the docids that match kind of document and one of the given ccs
    ''' </summary>
    ''' <param name="kdNr"></param>
    ''' <param name="docIds"></param>
    ''' <param name="ccs"></param>
    ''' -------------------------------------------------------------------
    Public Sub GetKoD(ByVal kdNr As Integer, ByRef docIds As List(Of Int64), ByVal ccs As List(Of String))
        Dim errorStr As String
        Dim allDates As New List(Of Date)
        Dim minDate As Date = Date.MaxValue
        errorStr = ""
        Dim f As Boolean = False

        ' Unlike AllGetKoD, the result is rebuilt from empty, and nothing is reported when it
        ' stays empty.
        docIds.Clear()

        For Each k In m_kdDes
            For Each cc As String In ccs
                For Each Fam In m_fmlycntrl.Families
                    For Each Mmb In Fam.Members
                        For Each doc In Mmb.Documents
                            ' The document's CC must also equal the current item of ccs. An empty
                            ' ccs gives an empty result, and a cc listed twice adds its documents
                            ' twice.
                            If kdNr = k.type And doc.Kd = k.kd And k.cc = doc.CC And cc = doc.CC Then
                                docIds.Add(doc.DocId)
                            End If
                        Next
                    Next
                Next
            Next
        Next
    End Sub

    ''' -------------------------------------------------------------------
    ''' <summary>
    ''' Loads the kinds of documents from the table fkdMAt.
    ''' </summary>
    ''' <remarks></remarks>
    ''' -------------------------------------------------------------------
    Public Shared Sub LoadKdDes()
        Dim strLst As New List(Of String)
        Dim Conn As New Connector
        Dim rs As RecordSet
        ' typeKdDes is a Structure, so each List.Add stores a copy and reusing this one variable
        ' across rows is sound.
        Dim tyKodDes As New typeKdDes
        Dim lstKdDes As New List(Of typeKdDes)

        If Conn.Connect(INavOptions.ExtendedInterface.Default.ConstDbPath, True) Then
            rs = Conn.GetRecordSet("Select * from fkdMAt order by cc")
            If Not rs Is Nothing Then
                While rs.ReadNext
                    With tyKodDes
                        .cc = rs.ValStr("CC")
                        .kd = rs.ValStr("KD")
                        .txt = rs.ValStr("txt")
                        ' CInt on the TYPE text throws if the text is not numeric, which aborts
                        ' the whole load.
                        .type = CInt(rs.ValStr("TYPE"))
                    End With
                    lstKdDes.Add(tyKodDes)
                End While

                rs.Close()
            End If

            Conn.Close()
        End If
        ' If the connection fails, this assigns an empty list rather than Nothing, so later loops
        ' run zero times and AllGetKoD shows its not-found message.
        m_kdDes = lstKdDes


    End Sub

#Region "Structures"
    Structure typeKdDes
        Dim cc As String
        Dim kd As String
        Dim txt As String
        Dim type As Integer
    End Structure
#End Region
End Class
