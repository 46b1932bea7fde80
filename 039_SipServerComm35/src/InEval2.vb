''' <summary>
''' Wraps one server process for evaluation data. Every request is an XML document with an "info"
''' row holding the user id and a numeric action, followed by a "data" table the caller fills, and
''' every reply is read back through the same XML manager. GetXml and then GetResponse form the
''' fixed two-step path each public method follows. Replies become nested EvalGroup, Eval and
''' EvalVal objects that keep a reference back to this instance, so their Update, AssignEval and
''' Delete call straight back into it. The assign, edit and delete methods, apart from
''' SetEvalParent, end by handing the reply table and the expected status word to CheckStatus.
''' </summary>
Public Class InEval2
    Inherits ServerCommClass


    ''' <summary>
    ''' CheckUsrId runs before anything is built, then "info" gets exactly one row with the user id
    ''' and the action number chosen by the calling method. The "data" table is added last and left
    ''' empty: the create, edit, assign and delete methods add their fields and one row right after
    ''' this returns, without calling SetTable, while the read methods send it with no rows.
    ''' </summary>
    Protected Function GetXml(ByVal action As Integer) As IxsaLix.Data.XML.Manager
        CheckUsrId()
        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("usrid")
        xml.AddField("action")
        xml.AddNew()
        xml.ValNum("usrid") = m_userId
        xml.ValNum("action") = action

        xml.AddTable("data")

        Return xml
    End Function
    ''' <summary>
    ''' Sends the serialized request to the InEvaluation2 server object and wraps whatever reply
    ''' string comes back in a new manager. The pmsout value filled by the call is dropped, and no
    ''' outcome is inspected here; any checking is left to the parse or CheckStatus step that
    ''' follows.
    ''' </summary>
    Protected Function GetResponse(ByVal xml As IxsaLix.Data.XML.Manager) As IxsaLix.Data.XML.Manager
        Dim pmsout As Long
        Dim resp As String = ""

        m_svr.ExecuteProcess(ServerObject.Type.InEvaluation2, xml.Source, resp, pmsout)

        Return New IxsaLix.Data.XML.Manager(resp)
    End Function

    ''' <summary>
    ''' One reply carries groups, evaluations, group links and values together, and
    ''' ParseDetailsComplete stitches them into linked objects.
    ''' </summary>
    Public Function GetEvalGroupsComplete() As EvalGroup()
        Dim xml As IxsaLix.Data.XML.Manager = GetXml(0)
        xml = GetResponse(xml)

        Return ParseDetailsComplete(xml)
    End Function
    Public Function GetEvalGroups() As EvalGroup()
        Dim xml As IxsaLix.Data.XML.Manager = GetXml(1)
        xml = GetResponse(xml)

        Return ParseDetailsGrp(xml)
    End Function
    Public Function GetEvals() As Eval()
        Dim xml As IxsaLix.Data.XML.Manager = GetXml(101)
        xml = GetResponse(xml)

        xml.SetTable("evevals")
        Return ParseDetailsEval(xml)
    End Function

    ''' <summary>
    ''' The limits compare String.Length, a count of UTF-16 characters, and run before any request
    ''' is built, so an over-long name or description throws without contacting the server. A parid
    ''' of -1 is sent as is when no parent is given.
    ''' </summary>
    Public Function CreateEvalGroup(ByVal name As String, ByVal dsc As String, Optional ByVal parid As Long = -1) As EvalGroup
        If name.Length > 250 Then
            Throw New InvalidOperationException("Name exceeds 250 B")
        End If

        If dsc.Length > 4000 Then
            Throw New InvalidOperationException("Description exceeds 4000 B")
        End If

        Dim xml As IxsaLix.Data.XML.Manager = GetXml(2)

        xml.AddField("parid")
        xml.AddField("name")
        xml.AddField("dsc")
        xml.AddNew()
        xml.ValNum("parid") = parid
        xml.ValStr("name") = name
        xml.ValStr("dsc") = dsc
        xml = GetResponse(xml)
        xml.SetTable("evgroups")

        ' Only the first created group is returned; a reply with no "evgroups" rows makes grps(0)
        ' throw IndexOutOfRangeException.
        Dim grps As EvalGroup() = ParseDetailsGrp(xml)
        Return grps(0)
    End Function

    Public Function CreateEval(ByVal name As String, ByVal dsc As String, ByVal canCmt As Boolean) As Eval
        If name.Length > 250 Then
            Throw New InvalidOperationException("Name exceeds 250 B")
        End If

        If dsc.Length > 4000 Then
            Throw New InvalidOperationException("Description exceeds 4000 B")
        End If

        Dim xml As IxsaLix.Data.XML.Manager = GetXml(102)

        xml.AddField("name")
        xml.AddField("dsc")
        xml.AddField("cancmt")



        xml.AddNew()

        xml.ValStr("name") = name
        xml.ValStr("dsc") = dsc
        xml.ValBool("cancmt") = canCmt

        xml = GetResponse(xml)
        ' ParseDetailsEval selects "evevals" itself; as with groups, an empty reply makes evals(0)
        ' throw IndexOutOfRangeException.
        Dim evals As Eval() = ParseDetailsEval(xml)
        Return evals(0)
    End Function

    ''' <summary>
    ''' Adds one value row under evaluation evid. rid is fixed at 1, and parent 0 with pos 0 make it
    ''' a top-level value, because Eval.AddVal nests only rows whose parent is above 0.
    ''' </summary>
    Public Sub CreateEvalvalue(ByVal evid As Long, ByVal name As String, ByVal dsc As String, Optional ByVal requireCmt As Boolean = False)
        If name.Length > 250 Then
            Throw New InvalidOperationException("Name exceeds 250 B")
        End If

        If dsc.Length > 4000 Then
            Throw New InvalidOperationException("Description exceeds 4000 B")
        End If

        Dim xml As IxsaLix.Data.XML.Manager = GetXml(202)

        xml.AddField("rid")
        xml.AddField("evid")
        xml.AddField("parent")
        xml.AddField("pos")
        xml.AddField("str")
        xml.AddField("dsc")
        xml.AddField("requirecmt")

        xml.AddNew()

        xml.ValNum("rid") = 1
        xml.ValNum("evid") = evid
        xml.ValNum("parent") = 0
        xml.ValNum("pos") = 0
        xml.ValStr("str") = name
        xml.ValStr("dsc") = dsc
        xml.ValBool("requirecmt") = requireCmt


        xml = GetResponse(xml)

        xml.SetTable("evvalues")


    End Sub

    ''' <summary>
    ''' EvalGroup.AssignEval and Eval.AssignToGroup both forward here with their own ids, so the pos
    ''' given there reaches the server unchanged.
    ''' </summary>
    Public Sub AssignEvalToGrp(ByVal evid As Long, ByVal evGrpId As Long, ByVal pos As Long)
        Dim xml As IxsaLix.Data.XML.Manager = GetXml(104)
        xml.AddField("rid")
        xml.AddField("id")
        xml.AddField("grpid")
        xml.AddField("pos")

        xml.AddNew()
        xml.ValNum("rid") = 1
        xml.ValNum("id") = evid
        xml.ValNum("grpid") = evGrpId
        xml.ValNum("pos") = pos

        xml = GetResponse(xml)

        xml.SetTable("evevals")
        CheckStatus(xml, "UPDATED")
    End Sub

    ''' <summary>
    ''' The full current name, description and parent are sent, not just changed fields;
    ''' EvalGroup.Update calls this with its cached values.
    ''' </summary>
    Public Sub EditEvalGroup(ByVal id As Long, ByVal name As String, ByVal dsc As String, Optional ByVal parid As Long = -1)
        If name.Length > 250 Then
            Throw New InvalidOperationException("Name exceeds 250 B")
        End If

        If dsc.Length > 4000 Then
            Throw New InvalidOperationException("Description exceeds 4000 B")
        End If

        Dim xml As IxsaLix.Data.XML.Manager = GetXml(3)

        xml.AddField("id")
        xml.AddField("parid")
        xml.AddField("name")
        xml.AddField("dsc")
        xml.AddNew()
        xml.ValNum("id") = id
        xml.ValNum("parid") = parid
        xml.ValStr("name") = name
        xml.ValStr("dsc") = dsc

        xml = GetResponse(xml)

        xml.SetTable("evgroups")
        CheckStatus(xml, "UPDATED")
    End Sub
    Public Sub EditEval(ByVal id As Long, ByVal name As String, ByVal dsc As String, ByVal canCmt As Boolean)
        If name.Length > 250 Then
            Throw New InvalidOperationException("Name exceeds 250 B")
        End If

        If dsc.Length > 4000 Then
            Throw New InvalidOperationException("Description exceeds 4000 B")
        End If

        Dim xml As IxsaLix.Data.XML.Manager = GetXml(103)

        xml.AddField("id")
        xml.AddField("name")
        xml.AddField("dsc")
        xml.AddField("cancmt")

        xml.AddNew()

        xml.ValNum("id") = id
        xml.ValStr("name") = name
        xml.ValStr("dsc") = dsc
        xml.ValBool("canCmt") = canCmt

        xml = GetResponse(xml)

        xml.SetTable("evevals")
        CheckStatus(xml, "UPDATED")
    End Sub

    ''' <summary>
    ''' Sends only the id and the new parid, which is -1 when omitted.
    ''' </summary>
    Public Sub SetEvalParent(ByVal id As Long, Optional ByVal parid As Long = -1)
        Dim xml As IxsaLix.Data.XML.Manager = GetXml(4)

        xml.AddField("id")
        xml.AddField("parid")
        xml.AddNew()
        xml.ValNum("id") = id
        xml.ValNum("parid") = parid

        xml = GetResponse(xml)
    End Sub
    Public Sub DeleteEvalGrp(ByVal id As Long)
        Dim xml As IxsaLix.Data.XML.Manager = GetXml(5)

        xml.AddField("id")
        xml.AddNew()
        xml.ValNum("id") = id

        xml = GetResponse(xml)
        xml.SetTable("evgroups")
        CheckStatus(xml, "DELETED")
    End Sub
    Public Sub DeleteEval(ByVal id As Long)
        Dim xml As IxsaLix.Data.XML.Manager = GetXml(105)

        xml.AddField("id")
        xml.AddNew()
        xml.ValNum("id") = id

        xml = GetResponse(xml)
        xml.SetTable("evevals")
        CheckStatus(xml, "DELETED")
    End Sub


    ''' <summary>
    ''' The steps run in a fixed order: groups and evaluations are indexed by id first, because the
    ''' "evtogrp" link rows and the "val" rows read afterwards look them up by id. Dictionary.Add
    ''' throws ArgumentException on a repeated group or evaluation id. The indexers throw
    ''' KeyNotFoundException when a link or value names an id missing from its table.
    ''' </summary>
    Protected Function ParseDetailsComplete(ByVal x As IxsaLix.Data.XML.Manager) As EvalGroup()
        Dim grps As New Dictionary(Of Long, EvalGroup)
        Dim evals As New Dictionary(Of Long, Eval)
        Dim grp As EvalGroup
        For Each grp In ParseDetailsGrp(x)
            grps.Add(grp.Id, grp)
        Next

        Dim ev As Eval
        For Each ev In ParseDetailsEval(x)
            evals.Add(ev.ID, ev)
        Next

        Dim evid As Long
        Dim grpid As Long
        Dim pos As Long

        x.SetTable("evtogrp")

        Dim gr As EvalGroup
        Dim e As Eval
        ' Each link row attaches an evaluation to its group; AddEval ignores a second link of the
        ' same evaluation to the same group.
        While Not x.EOF
            grpid = x.ValNum("grpid")
            evid = x.ValNum("evid")
            pos = x.ValNum("pos")

            gr = grps(grpid)
            e = evals(evid)

            gr.AddEval(e)

            x.MoveNext()
        End While

        Dim val As EvalVal
        Dim v As Eval

        x.SetTable("val")

        ' Values are attached in reply order, and Eval.AddVal looks a nested value's parent up
        ' among values already added. A parent row must therefore come before its children.
        While Not x.EOF
            val = EvalVal.FromXml(x, Me)
            v = evals(val.EvId)
            v.AddVal(val)


            x.MoveNext()

        End While

        ' Every group in the reply is in the result, including groups that have a parent.
        Return grps.Values.ToArray()
    End Function

    ''' <summary>
    ''' Shared by GetEvalGroups, CreateEvalGroup and ParseDetailsComplete. It selects "evgroups"
    ''' itself and turns each row into an EvalGroup until EOF.
    ''' </summary>
    Protected Function ParseDetailsGrp(ByVal x As IxsaLix.Data.XML.Manager) As EvalGroup()
        Dim grps As New List(Of EvalGroup)

        x.SetTable("evgroups")

        While Not x.EOF
            Dim ev As EvalGroup = EvalGroup.FromXml(x, Me)
            grps.Add(ev)

            x.MoveNext()
        End While

        Return grps.ToArray()
    End Function
    Protected Function ParseDetailsEval(ByVal x As IxsaLix.Data.XML.Manager) As Eval()
        Dim evs As New List(Of Eval)

        x.SetTable("evevals")

        While Not x.EOF
            Dim ev As Eval = Eval.FromXml(x, Me)
            evs.Add(ev)

            x.MoveNext()
        End While

        Return evs.ToArray()
    End Function

    ''' <summary>
    ''' GetGrps returns a new array on each call, so changing that array does not change the held
    ''' list.
    ''' </summary>
    Public Class EvalInfo
        Protected m_evalGroups As List(Of EvalGroup)

        Public Sub New()
            m_evalGroups = New List(Of EvalGroup)
        End Sub

        Public Sub AddGrp(ByVal grp As EvalGroup)
            m_evalGroups.Add(grp)
        End Sub

        Public Function GetGrps() As EvalGroup()
            Return m_evalGroups.ToArray()
        End Function

    End Class

    ''' <summary>
    ''' A local copy of one group row. Its back-reference to InEval2 lets Update, AssignEval and
    ''' Delete go straight to the server.
    ''' </summary>
    Public Class EvalGroup
        Protected m_eval As InEval2
        ''' <summary>
        ''' Set by the Name, Description and Parent setters and cleared by SetDetails; Update does
        ''' not consult it.
        ''' </summary>
        Protected m_dirty As Boolean
        Protected m_id As Long
        Protected m_parentId As Long
        Protected m_parent As EvalGroup
        Protected m_name As String
        Protected m_dsc As String
        Protected m_pms As Long
        Protected m_evals As Dictionary(Of Long, Eval)
        Protected m_childGrps As Dictionary(Of Long, EvalGroup)


        ''' <summary>
        ''' Reads only the current row; the caller moves the cursor. When status is given, the row's
        ''' "status" column must equal it, or an Exception carrying the server's status text is
        ''' thrown before any object is built.
        ''' </summary>
        Public Shared Function FromXml(ByVal xml As IxsaLix.Data.XML.Manager, ByVal eval As InEval2, Optional ByVal status As String = Nothing) As EvalGroup
            Dim id As Long = xml.ValNum("id")
            Dim parid As Long = xml.ValNum("parid")
            Dim name As String = xml.ValStr("name")
            Dim dsc As String = xml.ValStr("dsc")
            Dim pms As Long = xml.ValNum("pms")

            If status IsNot Nothing Then
                Dim stat As String = xml.ValStr("status")
                If stat <> status Then
                    Throw New Exception(stat)
                End If
            End If

            Dim grp As New EvalGroup(id, eval)
            grp.SetDetails(parid, name, dsc, pms)

            Return grp
        End Function

        Public Sub New(ByVal id As Long, ByVal eval As InEval2)
            m_id = id
            m_eval = eval

            m_evals = New Dictionary(Of Long, Eval)
            m_childGrps = New Dictionary(Of Long, EvalGroup)
        End Sub
        ''' <summary>
        ''' Keyed by evaluation id, so a repeated link is ignored instead of throwing.
        ''' </summary>
        Public Sub AddEval(ByVal ev As Eval)
            If Not m_evals.ContainsKey(ev.ID) Then
                m_evals.Add(ev.ID, ev)
            End If
        End Sub


        Public ReadOnly Property Id() As Long
            Get
                Return m_id
            End Get
        End Property
        Public Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
                m_dirty = True
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_dsc
            End Get
            Set(ByVal value As String)
                m_dsc = value
                m_dirty = True
            End Set
        End Property
        Public Property Parent() As EvalGroup
            Get
                Return m_parent
            End Get
            Set(ByVal value As EvalGroup)
                ' The new parent's id is what the next Update sends; passing Nothing throws
                ' NullReferenceException here.
                m_parentId = value.Id
                m_dirty = True
                m_parent = value


            End Set
        End Property
        Public ReadOnly Property Pms() As Long
            Get
                Return m_pms
            End Get
        End Property
        Protected Sub SetDetails(ByVal parentid As Long, ByVal name As String, ByVal dsc As String, ByVal pms As Long)
            m_parentId = parentid
            m_name = name
            m_dsc = dsc
            m_pms = pms

            m_dirty = False
        End Sub
        ''' <summary>
        ''' Sends the cached values on every call, whether or not a setter changed anything.
        ''' </summary>
        Public Sub Update()
            m_eval.EditEvalGroup(m_id, m_name, m_dsc, m_parentId)
        End Sub
        Public Sub AssignEval(ByVal ev As Eval, Optional ByVal pos As Long = 0)
            m_eval.AssignEvalToGrp(ev.ID, m_id, pos)
        End Sub
        ''' <summary>
        ''' After this the id is -1 and the back-reference is Nothing, so any later Update,
        ''' AssignEval or Delete on this object throws NullReferenceException.
        ''' </summary>
        Public Sub Delete()
            m_eval.DeleteEvalGrp(m_id)
            m_id = -1
            m_eval = Nothing
        End Sub

        Public Function GetChilds() As EvalGroup()
            Return m_childGrps.Values.ToArray()
        End Function
        Public Function GetEvals() As Eval()
            Return m_evals.Values.ToArray()
        End Function
    End Class

    ''' <summary>
    ''' A local copy of one evaluation row, holding its top-level values keyed by value id.
    ''' </summary>
    Public Class Eval
        Protected m_eval As InEval2
        Protected m_id As Long
        Protected m_dirty As Boolean
        Protected m_Name As String
        Protected m_dsc As String
        Protected m_cancmt As Boolean
        Protected m_pms As Long

        Protected m_values As Dictionary(Of Long, EvalVal)

        ''' <summary>
        ''' Works like EvalGroup.FromXml: it reads only the current row and checks "status" only
        ''' when a status is passed.
        ''' </summary>
        Public Shared Function FromXml(ByVal xml As IxsaLix.Data.XML.Manager, ByVal eval As InEval2, Optional ByVal status As String = Nothing) As Eval
            Dim id As Long = xml.ValNum("id")
            Dim name As String = xml.ValStr("name")
            Dim dsc As String = xml.ValStr("dsc")
            Dim cancmt As Boolean = xml.ValBool("cancmt")
            Dim pms As Long = xml.ValNum("pms")

            If status IsNot Nothing Then
                Dim stat As String = xml.ValStr("status")
                If stat <> status Then
                    Throw New Exception(stat)
                End If
            End If

            Dim ev As New Eval(id, eval)
            ev.SetDetails(name, dsc, cancmt, pms)

            Return ev
        End Function
        Public Sub New(ByVal id As Long, ByVal eval As InEval2)
            m_id = id
            m_eval = eval

            m_values = New Dictionary(Of Long, EvalVal)
        End Sub

        Public ReadOnly Property ID() As Long
            Get
                Return m_id
            End Get
        End Property

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
                m_dirty = True
            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_dsc
            End Get
            Set(ByVal value As String)
                m_dsc = value
                m_dirty = True
            End Set
        End Property

        Public Property CanCmt() As Boolean
            Get
                Return m_cancmt
            End Get
            Set(ByVal value As Boolean)
                m_cancmt = value
                m_dirty = True
            End Set
        End Property
        Public ReadOnly Property Pms() As Long
            Get
                Return m_pms
            End Get
        End Property
        Protected Sub SetDetails(ByVal name As String, ByVal dsc As String, ByVal cancmt As Boolean, ByVal pms As Long)
            m_Name = name
            m_dsc = dsc
            m_cancmt = cancmt
            m_pms = pms

            m_dirty = False
        End Sub

        ''' <summary>
        ''' Like EvalGroup.Delete, this leaves the object unusable for further server calls.
        ''' </summary>
        Public Sub Delete()
            m_eval.DeleteEval(m_id)
            m_eval = Nothing
            m_id = -1
        End Sub

        Public Sub AssignToGroup(ByVal ev As EvalGroup, Optional ByVal pos As Long = 0)
            m_eval.AssignEvalToGrp(m_id, ev.Id, pos)
        End Sub

        ''' <summary>
        ''' Contacts the server only when a setter has run since SetDetails.
        ''' </summary>
        Public Sub Update()
            If m_dirty Then
                m_eval.EditEval(m_id, m_Name, m_dsc, m_cancmt)
            End If
        End Sub

        ''' <summary>
        ''' A value with parent above 0 is handed to that parent among the top-level values. For
        ''' example, values 3 (parent 0), 7 (parent 3) and 9 (parent 7) arrive in that order: 3 is
        ''' stored, 7 goes into 3's sub-values, and 9 throws KeyNotFoundException because 7 is not
        ''' top-level. A repeated top-level id throws ArgumentException.
        ''' </summary>
        Public Sub AddVal(ByVal val As EvalVal)
            Dim vid As Long = val.Getparentid()

            If vid > 0 Then
                Dim p As EvalVal = m_values.Item(vid)
                p.AddSubValue(val)
            Else
                m_values.Add(val.ID(), val)
            End If
        End Sub

        Public Function GetValues() As EvalVal()
            Return m_values.Values.ToArray()
        End Function

    End Class

    ''' <summary>
    ''' One value of an evaluation; nested values sit in m_subValues keyed by their id.
    ''' </summary>
    Public Class EvalVal
        Protected m_evId As Long
        Protected m_id As Long
        Protected m_eval As InEval2
        Protected m_parId As Long
        Protected m_parValue As EvalVal
        Protected m_pos As Long
        Protected m_name As String
        Protected m_dsc As String
        Protected m_requireCmt As Boolean
        Protected m_subValues As Dictionary(Of Long, EvalVal)

        ''' <summary>
        ''' Fields are set directly instead of through the properties. Only the parent id from
        ''' "parent" is kept and m_parValue stays Nothing; nesting is done afterwards by
        ''' Eval.AddVal.
        ''' </summary>
        Public Shared Function FromXml(ByVal xml As IxsaLix.Data.XML.Manager, ByVal eval As InEval2) As EvalVal
            Dim evid As Long = xml.ValNum("evid")
            Dim id As Long = xml.ValNum("id")
            Dim parid As Long = xml.ValNum("parent")
            Dim pos As Long = xml.ValNum("pos")
            Dim name As String = xml.ValStr("name")
            Dim dsc As String = xml.ValStr("dsc")
            Dim requireCmt As Boolean = xml.ValBool("requirecmt")

            Dim val As New EvalVal
            val.m_eval = eval
            val.m_evId = evid
            val.m_id = id
            val.m_parId = parid
            val.m_pos = pos
            val.m_name = name
            val.m_dsc = dsc
            val.m_requireCmt = requireCmt

            Return val
        End Function

        Public Sub New()
            m_subValues = New Dictionary(Of Long, EvalVal)
        End Sub

        Public Property EvId() As Long
            Get
                Return m_evId
            End Get
            Set(ByVal value As Long)
                m_evId = value
            End Set
        End Property
        Public Property ID() As Long
            Get
                Return m_id
            End Get
            Set(ByVal value As Long)
                m_id = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_dsc
            End Get
            Set(ByVal value As String)
                m_dsc = value
            End Set
        End Property
        Public Property RequireCmt() As Boolean
            Get
                Return m_requireCmt
            End Get
            Set(ByVal value As Boolean)
                m_requireCmt = value
            End Set
        End Property
        Public Function Getparentid() As Long
            Return m_parId
        End Function
        ''' <summary>
        ''' Also registers this value in the new parent's sub-values under the current ID, so ID
        ''' must be set first. A repeated id throws ArgumentException.
        ''' </summary>
        Public Property Parent() As EvalVal
            Get
                Return m_parValue
            End Get
            Set(ByVal value As EvalVal)
                m_parValue = value
                m_parValue.m_subValues.Add(m_id, Me)
            End Set
        End Property
        Public Function GetSubValues() As EvalVal()
            Return m_subValues.Values.ToArray()
        End Function
        ''' <summary>
        ''' The child's Parent property is not set here, only the parent's dictionary.
        ''' </summary>
        Public Sub AddSubValue(ByVal val As EvalVal)
            m_subValues.Add(val.ID, val)
        End Sub
    End Class

End Class
