Imports MessageCompClient

' SipServerComm, the parts' globals and the forms are process-wide, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the procedures that a test hands to SipServerComm's intern server object, as the
''' server would: Answer gets the procedure number and the request and gives the reply.
''' </summary>
Public Class InternServer
    Implements IMessageComp

    Public Answer As Func(Of Integer, String, String)
    Public ReadOnly Requests As New List(Of KeyValuePair(Of Integer, String))

    Public Shared Function Register(ByVal answer As Func(Of Integer, String, String), ByVal ParamArray procNo() As Integer) As InternServer
        ' SipServerComm reads the proxy settings from config.ini before its first request; a
        ' portable run keeps it beside the program.
        LicenceInfo.LicenceInfo.IsPortable = True
        If Not IO.File.Exists(ConfigFile) Then IO.File.WriteAllText(ConfigFile, "[Client]" & vbCrLf & "Hostname=127.0.0.1" & vbCrLf)
        Dim s As New InternServer
        s.Answer = answer
        SipServerComm.SimpleInterface.SetInternServerServices(procNo)
        SipServerComm.SimpleInterface.SetInternServerObject(s)
        Return s
    End Function

    Public Shared ReadOnly Property ConfigFile As String
        Get
            Return Application.StartupPath & "\config.ini"
        End Get
    End Property

    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        SyncLock Requests
            Requests.Add(New KeyValuePair(Of Integer, String)(procNo, inXML))
        End SyncLock
        Dim r As New MessageCompResponse
        r.ReturnStr = Answer(procNo, inXML)
        Return r
    End Function

    Public Property UserId As Integer Implements IMessageComp.UserId

    ''' <summary>The requests sent for one procedure, read as XML.</summary>
    Public Function RequestsFor(ByVal procNo As SipServerComm.ServerObject.Type) As List(Of IxsaLix.Data.XML.Manager)
        SyncLock Requests
            Return Requests.Where(Function(r) r.Key = CInt(procNo)).Select(Function(r) New IxsaLix.Data.XML.Manager(r.Value)).ToList()
        End SyncLock
    End Function

    ''' <summary>Adds a table with the given fields and rows to x.</summary>
    Public Shared Sub AddTable(ByVal x As IxsaLix.Data.XML.Manager, ByVal name As String, ByVal fields() As String, ByVal rows()() As Object)
        x.AddTable(name)
        For Each f As String In fields
            x.AddField(f)
        Next
        For Each r As Object() In rows
            x.AddNew()
            For i As Integer = 0 To fields.Length - 1
                If TypeOf r(i) Is Date Then
                    x.ValDate(fields(i)) = CDate(r(i))
                Else
                    x.ValStr(fields(i)) = CStr(r(i))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Runs act on the UI thread whenever a visible form of which pick finds a part is open (a
    ''' user's answer to a dialog), until the returned timer is stopped.
    ''' </summary>
    Public Shared Function Answering(ByVal pick As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As Timer
        Dim tm As New Timer With {.Interval = 100}
        Dim busy As Boolean = False
        AddHandler tm.Tick, Sub()
                                If busy Then Return
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                    If f.Visible AndAlso pick(f) Then
                                        busy = True
                                        Try
                                            act(f)
                                        Finally
                                            busy = False
                                        End Try
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>Lets the forms' threads and Invoke calls run until cond holds (at most 20 s).</summary>
    Public Shared Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(20)
        While Not cond() AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(cond(), "timed out")
    End Sub

    Public Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>A click on a control that has no PerformClick (IxsaLix's SipSimpleButton).</summary>
    Public Shared Sub ClickControl(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub
End Class
