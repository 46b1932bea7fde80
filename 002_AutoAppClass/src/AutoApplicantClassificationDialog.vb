' Finds applicant names that have no term yet, groups them into proposed new terms, lets the user
' review and rearrange the proposals in a tree, and writes the accepted ones back to the database.
' CmdStart_Click loads the unrelated names and the existing term relations into a new
' RelationManager, runs CreateRelation with the trackbar score, and fills TvTermChanges with every
' proposed term that has more than one name. The tree's check and drag-drop handlers change
' DoNotCommit flags and call MergeTermOrg or SetRelation on the same objects that the nodes carry
' in their Tags. CmdCommit_Click then inserts AssTerm and AssRel rows for those objects and saves
' ClassAssignerTermOrg.Max, so it relies on the RelationManager that Start built.
Imports System.Collections.Generic
Imports LngSelect
Imports IxsaLix.Data.Database

Public Class AutoApplicantClassificationDialog
  ''' <summary>
  ''' Path of the main database that both Start and Commit connect to. The applicant tables are
  ''' attached to it as "appdb" unless the applicant path contains ".inav".
  ''' </summary>
  Public DbFile As String = ""
  ''' <summary>
  ''' Declared WithEvents so ProgressChngd drives the progress bar. Each Start assigns a new
  ''' instance, which moves the handler to that instance.
  ''' </summary>
  Public WithEvents RelationManager As ClassAssUniAssTermOrgRelation
  Public Sub New()
      ' Needed since otherwise the dialog seems to load the file twice and an exception is thrown.
      Application.EnableVisualStyles()
      InitializeComponent()
      Me.LblProgressInfo2.Text = ""
      Me.LblProgressInfo1.Text = ""
      Me.GbTermChanges.Text = LngSelect.LocalisationDb.GetLng(2363)
      Me.ToolTip.SetToolTip(Me.TBscore, LngSelect.LocalisationDb.GetLng(2281))
      ' The format string must be set before the trackbar value below, because
      ' TBscore_ValueChanged only updates the caption when this string is not empty.
      Me.TbScoreString = LngSelect.LocalisationDb.GetLng(2280)
      Me.TBscore.Value = 90
  End Sub
  ''' <summary>
  ''' Sets Maximum before Value so that Value stays in range. DoEvents lets a CmdCancel click be
  ''' handled while CreateRelation is still running.
  ''' </summary>
  Private Sub RelationManager_ProgressChngd(ByVal Prog As Integer, ByVal ProgMax As Integer) Handles RelationManager.ProgressChngd
    Me.PbRelationProg.Maximum = ProgMax
    Me.PbRelationProg.Value = Prog
    Application.DoEvents()
  End Sub
  ''' <summary>
  ''' Locks the start button and the options that feed CreateRelation while a run or a commit is in
  ''' progress.
  ''' </summary>
  Private Sub disableui(ByVal disable As Boolean)
    Me.CmdStart.Enabled = Not disable
    Me.CbLoadReplaceEng.Enabled = Not disable
    Me.CbReplaceSpecialChars.Enabled = Not disable
    Me.TBscore.Enabled = Not disable
    Application.DoEvents()
  End Sub
  Private Sub CmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStart.Click
    disableui(True)
    Me.LblProgressInfo1.Text = LngSelect.LocalisationDb.GetLng(2358)
    Application.DoEvents()
    Dim db As New Connector
    ' If the connection fails, the controls are unlocked again and Start returns with no message.
    If Not db.Connect(DbFile) Then
      disableui(False)
      Return
    End If
    ' An applicant path containing ".inav" means the relation tables are in the main database, so
    ' no prefix is used. Otherwise the file is attached and every relation table name is prefixed
    ' with "appdb.".
    Dim appdb As String = Me.GetApplicantPath
    If appdb.ToLower.Contains(".inav") Then
      appdb = ""
    Else
      db.AttachDb(DbFile, appdb, "appdb")
      appdb = "appdb."
    End If
    ' Term 9 is recreated as 'Other' on every run, so it always exists before names are linked to
    ' it.
    db.Execute("Delete from " & appdb & " AssTerm where atId = 9")
    db.Execute("INSERT INTO " & appdb & " AssTerm ( AtId, Ass ) VALUES (9, 'Other')")

    ' Links to term 9 every name whose Ass matches an InvUni.Inv entry and that has no AssRel row.
    ' This removes those names from the unrelated-name query below.
    db.Execute("INSERT INTO " & appdb & " AssRel ( AtId, AuId ) SELECT 9 AS AtId, AssUni.AuId FROM (AssUni INNER JOIN InvUni ON AssUni.Ass = InvUni.Inv) LEFT JOIN " & appdb & " AssRel ON AssUni.AuId = AssRel.AuId WHERE (((AssRel.AuId) Is Null));")

    ' Vorbereitung
    RelationManager = New ClassAssUniAssTermOrgRelation()
    RelationManager.ReplaceSpecialChars = Me.CbReplaceSpecialChars.Checked
    ' Loads find/replace pairs from the constant database into RelationManager.ReplaceRules. When
    ' the record set is Nothing, that connection is left open.
    If Me.CbLoadReplaceEng.Checked Then
      Dim database As String = INavOptions.ExtendedInterface.Default.ConstDbPath
      Dim dbreplacechar As New Connector
      If dbreplacechar.Connect(database) Then
        Dim rsc As RecordSet
        rsc = dbreplacechar.GetRecordSet("SELECT CharReplace.SpyFind, CharReplace.SpyReplace FROM CharReplace")
        If Not rsc Is Nothing Then
          While rsc.ReadNext
            RelationManager.ReplaceRules.Add(rsc.ValStr("SpyFind"), rsc.ValStr("SpyReplace"))
          End While
          rsc.Close()
          dbreplacechar.Close()
        End If
      End If
    End If
    ' Selects names that have no AssRel row but at least one ASS document, because of the inner
    ' join. DocCnt is the number of ASS rows for each name.
    Dim asql As String = "SELECT AssUni.AuId, AssUni.Ass, Count(ASS.DocId) AS DocCnt " & _
                           "FROM (AssUni LEFT JOIN " & appdb & " AssRel ON AssUni.AuId = AssRel.AuId) Inner JOIN ASS ON AssUni.AuId = ASS.AuId " & _
                           "WHERE AssRel.AuId Is Null " & _
                           "GROUP BY AssUni.AuId, AssUni.Ass"
    Dim rsa As RecordSet = db.GetRecordSet(asql)
    Dim au As ClassAssignerUni, at As ClassAssignerTermOrg
    If Not rsa Is Nothing Then
      Dim curass As String
      While rsa.ReadNext
        curass = rsa.ValStr("Ass")
        ' Names that are empty or null are left out of the matching.
        If String.IsNullOrEmpty(curass) Then Continue While
        au = New ClassAssignerUni
        au.AssId = rsa.ValNum("AuId")
        au.AssName = curass
        au.AssRelDocuments = rsa.ValNum("DocCnt")
        au.IsManualRelated = False
        ' Restliche Initialisierung an zentraler Stelle (ClassAssignerUni Me, Byref Item)
        RelationManager.AddAssUni(au)
      End While
      rsa.Close()
    End If

    ' Loads existing links to terms with AtId 100 or above. Each row becomes a new locked term
    ' object and a locked name object that point at each other, so CreateRelation cannot move them
    ' and Commit does not write them again.
    Dim sql As String = _
    "SELECT distinct AssUni.AuId, AssUni.Ass, AssTerm.AtId FROM AssUni, " & appdb & " AssRel, " & appdb & " AssTerm,Ass " & _
    "WHERE AssUni.AuId=Ass.AuId AND AssUni.AuId = AssRel.AuId AND AssRel.AtId = AssTerm.AtId AND AssTerm.AtId >= 100"
    Dim rs As RecordSet = db.GetRecordSet(sql)
    If Not rs Is Nothing Then
      While rs.ReadNext
        ' Bisherige Zuordnung zu Terms/Org auslesen --> Kann nicht gelöscht werden!
        at = New ClassAssignerTermOrg
        at.AssTermId = rs.ValNum("AtId")
        at.IsManualRelated = True

        ' Und in die Auflistung übertragen
        RelationManager.AddAssTermOrg(at)

        ' Die bisherige Zuordnung als Knoten auch in den Uni eintragen
        au = New ClassAssignerUni
        au.AssId = rs.ValNum("AuId")
        au.AssName = rs.ValStr("Ass")
        au.AssRelDocuments = 0
        ' Zuordnung sperren
        au.IsManualRelated = True
        ' Und Verknüpfung aufzeichnen, sie bleibt bestehen
        au.RelatedTo = at
        ' Restliche Initialisierung an zuentraler Stelle (ClassAssignerUni Me, Byref Item)
        RelationManager.AddAssUni(au)

        ' Nun auch die Verknüpfung zurückverfolgen
        at.CreatedFrom = au
      End While
      rs.Close()
    End If

    ' Loads the term id counter into the shared ClassAssignerTermOrg.Max. Commit writes it back
    ' after AssignIndex has advanced it. The main connection is closed only when this record set
    ' exists.
    sql = "SELECT SeqNo FROM Seq WHERE Seq.SeqName = 'asgnCls'"
    Dim rsx As RecordSet = db.GetRecordSet(sql)
    If Not rsx Is Nothing Then
      rsx.ReadNext()
      ClassAssignerTermOrg.Max = CInt(rsx.ValNum("SeqNo"))
      rsx.Close()
      db.Close()
    End If

    Me.LblProgressInfo1.Text = String.Format(LngSelect.LocalisationDb.GetLng(2288), RelationManager.LstAssUni.Count)
    Me.LblProgressInfo1.Update()

    ' Cancel is cleared before the run; CmdCancel_Click sets it during the DoEvents calls that
    ' happen inside the progress events.
    Me.RelationManager.Cancel = False
    Me.CmdCancel.Enabled = True

    RelationManager.CreateRelation(Me.TBscore.Value)


    ' After a cancel, the progress bar is reset and the tree is left unchanged.
    If RelationManager.Cancel Then
      disableui(False)
      Me.PbRelationProg.Value = 0
      Me.PbRelationProg.Maximum = 1
      Return
    End If

    Application.DoEvents()

    Dim count As Integer = 0

    Me.TvTermChanges.BeginUpdate()
    Me.TvTermChanges.Nodes.Clear()
    ' The tree has three levels: level 0 is this root with no Tag, level 1 holds a
    ' ClassAssignerTermOrg, and level 2 holds a ClassAssignerUni. The check and drag handlers
    ' depend on this layout.
    Dim tnp As TreeNode = Me.TvTermChanges.Nodes.Add("New Terms")
    tnp.Checked = True
    For Each AssTermOrg As ClassAssignerTermOrg In RelationManager.LstAssTermOrg
      ' Only terms with at least two related names are listed. Proposals with a single name get no
      ' node and therefore cannot be excluded in the tree.
      If AssTermOrg.RelCnt > 1 Then
        Dim tno As TreeNode = tnp.Nodes.Add(AssTermOrg.CreatedFrom.AssName)
        tno.Tag = AssTermOrg
        tno.Checked = True
        count = 0
        For Each AssUni As ClassAssignerUni In RelationManager.LstAssUni
          ' Locked terms get a node but no child names, because this check skips every name for
          ' them.
          If AssTermOrg.IsManualRelated = True Then Continue For
          If AssUni.RelatedTo.Equals(AssTermOrg) Then
            Dim tn As TreeNode = tno.Nodes.Add(AssUni.AssName)
            tn.Tag = AssUni
            tn.Checked = True
            count += 1
            ' Stops scanning once RelCnt names have been found. For example, with RelCnt 3 the
            ' loop ends at the third matching name.
            If count = AssTermOrg.RelCnt Then Exit For
          End If
        Next
      End If
    Next
    tnp.Expand()
    Me.TvTermChanges.EndUpdate()
    Me.CmdCommit.Enabled = True

    Me.LblProgressInfo1.Text = LngSelect.LocalisationDb.GetLng(2359)

    disableui(False)
  End Sub

  Private Sub CmdCommit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCommit.Click
    Dim db As New Connector()
    If Not db.Connect(Me.DbFile) Then
      MsgBox("Could not access Database")
      Return
    End If
    Me.LblProgressInfo1.Text = LngSelect.LocalisationDb.GetLng(2360)
    disableui(True)
    ' The progress bar counts terms, including the ones that are skipped.
    Me.PbRelationProg.Maximum = Me.RelationManager.LstAssTermOrg.Count
    Me.PbRelationProg.Value = 0
    Dim appdb As String = Me.GetApplicantPath
    If appdb.ToLower.Contains(".inav") Then
      appdb = ""
    Else
      db.AttachDb(Me.DbFile, Me.GetApplicantPath, "appdb")
      appdb = "appdb."
    End If

    db.BeginTransaction()

    For Each AssTermOrg As ClassAssignerTermOrg In Me.RelationManager.LstAssTermOrg
      Me.PbRelationProg.Value += 1
      System.Windows.Forms.Application.DoEvents()
      ' Commits and starts a new transaction every 250 terms, for example at terms 250 and 500.
      ' This runs before the DoNotCommit check, so skipped terms also count toward it.
      If Me.PbRelationProg.Value Mod 250 = 0 Then
        db.CommitTransaction()
        db.BeginTransaction()
      End If
      If AssTermOrg.DoNotCommit Then Continue For

      If AssTermOrg.RelCnt > 1 Then

        ' Only new terms receive an id from AssignIndex and an AssTerm row, named after the name
        ' they were created from. Single quotes are doubled for the SQL literal.
        If AssTermOrg.IsManualRelated = False Then
          AssTermOrg.AssignIndex()
          db.Execute(String.Format("INSERT INTO " & appdb & " AssTerm (AtId,Ass) VALUES ({0},'{1}')", AssTermOrg.AssTermId.ToString, AssTermOrg.CreatedFrom.AssName.Replace("'", "''")))
        End If

        'Schauen ob es auch schon alle sind, dann können wir uns eine Liste sparen
        Dim count As Integer = 0

        For Each AssUni As ClassAssignerUni In Me.RelationManager.LstAssUni

          If AssUni.DoNotCommit Then Continue For

          ' Locked names already have their AssRel row, so they are skipped here to avoid writing
          ' it twice.
          If AssUni.IsManualRelated = True Then Continue For
          If AssUni.RelatedTo.Equals(AssTermOrg) Then
            'Falls noch nicht vorhanden ---> zuordnen
            AssUni.RelatedTo.AssignIndex()
            db.Execute(String.Format("INSERT INTO " & appdb & " AssRel (AuId,AtId, isRel) VALUES ({0},{1}, 1)", AssUni.AssId.ToString, AssUni.RelatedTo.AssTermId.ToString))
            count += 1
            If count = AssTermOrg.RelCnt Then Exit For
          End If
        Next

        Dim dbact As New Connector()

      End If
    Next
    db.CommitTransaction()

    ' Runs after the last commit, so the next run continues numbering from the highest id given
    ' out.
    db.Execute(String.Format("UPDATE Seq SET SeqNo = {0} WHERE SeqName='asgnCls'", ClassAssignerTermOrg.Max))

    db.Close()

    Me.PbRelationProg.Value = Me.PbRelationProg.Maximum

    disableui(False)
    Me.Close()
  End Sub
  Private Function GetApplicantPath() As String
    Return INavOptions.ExtendedInterface.Default.ApplicantPath
  End Function
  ''' <summary>
  ''' Returns the "value" column of the init row whose Par matches, or an empty string if the
  ''' connection fails. A Nothing parameter is treated as empty and single quotes are doubled.
  ''' </summary>
  Private Function InitPar(ByVal par As String, Optional ByVal noMsg As Boolean = False) As String
    Dim db As New Connector
    Dim rs As RecordSet = Nothing
    Dim result As String = ""
    If db.Connect(INavOptions.ExtendedInterface.Default.InitDbPath) Then

      rs = db.GetRecordSet("select * from init where Par = '" & If(par, "").Replace("'", "''") & "'")
      If Not rs Is Nothing Then
        rs.ReadNext()
        result = rs.ValStr("value")
      End If
      If Not rs Is Nothing Then rs.Close()
      db.Close()
    End If
    Return result
  End Function
  ''' <summary>
  ''' Only sets the flag. Start checks it after CreateRelation returns.
  ''' </summary>
  Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
    RelationManager.Cancel = True
    Return
  End Sub

  ''' <summary>
  ''' Maps a node's check state to DoNotCommit and then copies it to the node's children. Each child
  ''' raises this event again, so unchecking a term also excludes every name under it.
  ''' </summary>
  Private Sub TvTermChanges_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TvTermChanges.AfterCheck
    If e.Node.Level = 1 Then
      Dim at As ClassAssignerTermOrg = e.Node.Tag
      at.DoNotCommit = Not e.Node.Checked
    End If
    If e.Node.Level = 2 Then
      Dim au As ClassAssignerUni = e.Node.Tag
      au.DoNotCommit = Not e.Node.Checked
    End If

    For Each node As TreeNode In e.Node.Nodes
      node.Checked = e.Node.Checked
    Next
  End Sub

  Private Sub TvTermChanges_BeforeLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TvTermChanges.BeforeLabelEdit
    ' Only term labels (level 1) can be edited.
    If e.Node.Level <> 1 Then e.CancelEdit = True
  End Sub

  Private Sub TvTermChanges_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TvTermChanges.DragEnter
    e.Effect = DragDropEffects.Move
  End Sub

  Private Sub TvTermChanges_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TvTermChanges.ItemDrag
    Me.DoDragDrop(e.Item, DragDropEffects.Move)
  End Sub

  ''' <summary>
  ''' Dropping a term onto a term, or onto a name, merges it into the target's term. Dropping a name
  ''' onto a term, or onto another term's name, moves the name to that term. The model change is
  ''' always made before the nodes are moved.
  ''' </summary>
  Private Sub TvTermChanges_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TvTermChanges.DragDrop
    If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
      Dim draggedNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
      If draggedNode Is Nothing Then Exit Sub
      If Not draggedNode.TreeView.Equals(Me.TvTermChanges) Then Exit Sub

      ' Keine Level 0-Nodes bewegbar
      If draggedNode.Level = 0 Then Exit Sub

      Dim targetPoint As Point = TvTermChanges.PointToClient(New Point(e.X, e.Y))
      Dim targetNode As TreeNode = TvTermChanges.GetNodeAt(targetPoint)

      If targetNode Is Nothing Then Exit Sub
      ' Keine Level 0-Nodes als Ziel erlauben
      If targetNode.Level = 0 Then Exit Sub
      ' Keine Selbstreferenz (Auf sich selbst ablegen)
      If draggedNode.Equals(targetNode) Then Exit Sub
      ' Keine Eltern auf die Kinder ziehen
      If draggedNode.Parent.Equals(targetNode) Then Exit Sub
      ' Keine Kinder auf Eltern ziehen
      If draggedNode.Equals(targetNode.Parent) Then Exit Sub

      If draggedNode.Level = 1 Then
        'Merge
        If targetNode.Level = 1 Then
          Dim targetOrg As ClassAssignerTermOrg = CType(targetNode.Tag, ClassAssignerTermOrg)
          Dim draggedOrg As ClassAssignerTermOrg = CType(draggedNode.Tag, ClassAssignerTermOrg)
          Me.RelationManager.MergeTermOrg(targetOrg, draggedOrg)
          'Unterknoten übertragen
          While draggedNode.Nodes.Count > 0
            Dim n As TreeNode = draggedNode.Nodes(0)
            n.Remove()
            targetNode.Nodes.Add(n)
          End While
        End If
        'Merge
        If targetNode.Level = 2 Then
          Dim targetOrg As ClassAssignerTermOrg = CType(targetNode.Parent.Tag, ClassAssignerTermOrg)
          Dim draggedOrg As ClassAssignerTermOrg = CType(draggedNode.Tag, ClassAssignerTermOrg)
          Me.RelationManager.MergeTermOrg(targetOrg, draggedOrg)
          While draggedNode.Nodes.Count > 0
            Dim n As TreeNode = draggedNode.Nodes(0)
            n.Remove()
            targetNode.Parent.Nodes.Add(n)
          End While
        End If
        'Knoten komplett übernommen
        draggedNode.Remove()
      End If

      If draggedNode.Level = 2 Then
        If targetNode.Level = 1 Then
          Dim targetOrg As ClassAssignerTermOrg = CType(targetNode.Tag, ClassAssignerTermOrg)
          Dim draggedUni As ClassAssignerUni = CType(draggedNode.Tag, ClassAssignerUni)
          Me.RelationManager.SetRelation(draggedUni, targetOrg)
          ' When the moved name is its term's last child, the now empty term node is removed as
          ' well.
          If draggedNode.Parent.Nodes.Count = 1 Then draggedNode.Parent.Remove()
          draggedNode.Remove()
          targetNode.Nodes.Add(draggedNode)
        End If
        If targetNode.Level = 2 Then
          Dim targetOrg As ClassAssignerTermOrg = CType(targetNode.Parent.Tag, ClassAssignerTermOrg)
          Dim draggedUni As ClassAssignerUni = CType(draggedNode.Tag, ClassAssignerUni)
          Me.RelationManager.SetRelation(draggedUni, targetOrg)
          If draggedNode.Parent.Nodes.Count = 1 Then draggedNode.Parent.Remove()
          draggedNode.Remove()
          targetNode.Parent.Nodes.Add(draggedNode)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Caption format for GBscore with the score as {0}. It stays empty until the constructor sets
  ''' it.
  ''' </summary>
  Private TbScoreString As String = ""
  Private Sub TBscore_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBscore.ValueChanged
    If Not String.IsNullOrEmpty(Me.TbScoreString) Then
      GBscore.Text = String.Format(Me.TbScoreString, TBscore.Value)
    End If
  End Sub
End Class
