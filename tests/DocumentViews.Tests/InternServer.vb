Imports MessageCompClient
Imports IxsaLix.Data.XML

' SipServerComm, the options and the forms are process-wide, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the procedures that a test hands to SipServerComm's intern server object, as the
''' server would: Answer gets the procedure number and the request and gives the reply.
''' </summary>
Public Class InternServer
    Implements IMessageComp

    Public Answer As Func(Of Integer, Manager, String)
    Public ReadOnly Requests As New List(Of String)

    Public Shared Function Register(ByVal answer As Func(Of Integer, Manager, String), ByVal ParamArray procNo() As Integer) As InternServer
        ' SipServerComm reads the proxy settings from config.ini before its first request; a
        ' portable run keeps it beside the program.
        LicenceInfo.LicenceInfo.IsPortable = True
        Dim configFile As String = Application.StartupPath & "\config.ini"
        If Not IO.File.Exists(configFile) Then IO.File.WriteAllText(configFile, "[Client]" & vbCrLf & "Hostname=127.0.0.1" & vbCrLf)
        Dim s As New InternServer
        s.Answer = answer
        SipServerComm.SimpleInterface.SetInternServerServices(procNo)
        SipServerComm.SimpleInterface.SetInternServerObject(s)
        Return s
    End Function

    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        SyncLock Requests
            Requests.Add(inXML)
        End SyncLock
        Dim r As New MessageCompResponse
        r.ReturnStr = Answer(procNo, New Manager(inXML))
        Return r
    End Function

    Public Property UserId As Integer Implements IMessageComp.UserId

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
        Dim tm As New Timer With {.Interval = 100}
        Dim busy As Boolean = False
        AddHandler tm.Tick, Sub()
                                If busy Then Return
                                For Each f As T In Application.OpenForms.OfType(Of T).ToArray()
                                    If f.Visible Then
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

    ''' <summary>Lets the UI thread work until cond holds or the time is up.</summary>
    Public Shared Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 5000) As Boolean
        Dim till As Date = Date.Now.AddMilliseconds(ms)
        While Not cond()
            If Date.Now > till Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function
End Class
