Imports MessageCompClient
Imports IxsaLix.Data.XML

' SipServerComm, the parts' globals and the forms are process-wide, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the procedures that a test hands to SipServerComm's intern server object, as the
''' server would: Answer gets the procedure number and the request and gives the reply. The VB
''' test projects link this file (tests/Shared).
''' </summary>
Public Class InternServer
    Implements IMessageComp

    Public Answer As Func(Of Integer, String, String)
    Public ReadOnly Requests As New List(Of String)
    Private ReadOnly procNos As New List(Of Integer)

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
            Requests.Add(inXML)
            procNos.Add(procNo)
        End SyncLock
        Dim r As New MessageCompResponse
        r.ReturnStr = Answer(procNo, inXML)
        Return r
    End Function

    Public Property UserId As Integer Implements IMessageComp.UserId

    ''' <summary>The requests sent for one procedure, read as XML.</summary>
    Public Function RequestsFor(ByVal procNo As SipServerComm.ServerObject.Type) As List(Of Manager)
        SyncLock Requests
            Return Requests.Where(Function(r, i) procNos(i) = CInt(procNo)).Select(Function(r) New Manager(r)).ToList()
        End SyncLock
    End Function

    ''' <summary>The requests with the given value in a field of their first table.</summary>
    Public Function RequestsWith(ByVal table As String, ByVal field As String, ByVal value As String) As List(Of Manager)
        SyncLock Requests
            Return Requests.Select(Function(r) New Manager(r)).Where(
                Function(x) x.SetTable(table) AndAlso x.ValStr(field) = value).ToList()
        End SyncLock
    End Function

    ''' <summary>A reply table: the fields, then a row of values for each row.</summary>
    Public Shared Sub AddTable(ByVal x As Manager, ByVal table As String, ByVal fields As String(), ByVal ParamArray rows As Object()())
        x.AddTable(table)
        For Each f As String In fields
            x.AddField(f)
        Next
        For Each row As Object() In rows
            x.AddNew()
            For i As Integer = 0 To fields.Length - 1
                If TypeOf row(i) Is Date Then
                    x.ValDate(fields(i)) = CDate(row(i))
                Else
                    x.ValStr(fields(i)) = CStr(row(i))
                End If
            Next
        Next
    End Sub

    ''' <summary>The value of a field in the first row of a request's table.</summary>
    Public Shared Function Value(ByVal x As Manager, ByVal table As String, ByVal field As String) As String
        If Not x.SetTable(table) OrElse x.EOF Then Return Nothing
        Return x.ValStr(field)
    End Function

    ''' <summary>
    ''' Runs act on the UI thread whenever a form of type T is shown (a user's answer to a dialog),
    ''' until the returned timer is stopped.
    ''' </summary>
    Public Shared Function Answering(Of T As Form)(ByVal act As Action(Of T)) As Timer
        Return Answering(Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T)))
    End Function

    ''' <summary>
    ''' Runs act on the UI thread whenever a visible form that pick chooses is open (a user's answer
    ''' to a dialog), until the returned timer is stopped.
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

    ''' <summary>A click on a control that has no PerformClick (IxsaLix's SipSimpleButton, a panel).</summary>
    Public Shared Sub ClickControl(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub
End Class
