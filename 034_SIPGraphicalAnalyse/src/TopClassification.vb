' Fetches top-classification statistics from the server and hands them to a chart creator. Both
' public methods follow the same path. They make sure the server helper exists and ask it to fill
' a result collection. If the call returns False, they show an error dialog and stop with no
' chart. Otherwise they make sure the chart creator exists and pass it the result together with
' the caller's parameters. The two fields are shared by both methods and are rebuilt on demand if
' they are Nothing.
Imports SipServerComm

Public Class TopClassification

    Private _svrTopCls As New SpecificClasses.Analyse.ServerTopClassification
    ''' <summary>
    ''' Built with the global owner and user at field initialisation, and rebuilt with the same
    ''' arguments if it has become Nothing.
    ''' </summary>
    Private WithEvents _chrtCreatr As New ChartCreator.Itf(MeGlob.Glob.own, MeGlob.Glob.User)

    ''' <summary>
    ''' starts IPC statistic per year creation
    ''' </summary>
    Public Sub StartIpcPerYear(ByVal isMemberbased As Boolean, ByVal startYear As Short, ByVal endYear As Short, ByVal isIpc As Boolean, ByVal dteType As IxsaLix.Types.Analyse.AnalyseDate, ByVal range As Long, ByVal memLst() As Long)
        ' This same dictionary instance is handed to the server call and then to the chart
        ' creator, so the chart receives whatever the server call left in it.
        Dim result As New Dictionary(Of Long, IxsaLix.Types.Analyse.ClassPerYearEty)


        If Me._svrTopCls Is Nothing Then Me._svrTopCls = New SpecificClasses.Analyse.ServerTopClassification
        ' A False return means no chart is drawn and the user only sees the generic error dialog.
        If Not Me._svrTopCls.GetClassesPerYear(MeGlob.Glob.serverTabId, MeGlob.Glob.User.Id, isIpc, isMemberbased, _
                                               0, startYear, endYear, _
                                               result, _
                                               dteType, range, memLst) Then
            Dim diag As New IxsaLix.Forms.DialogBox
            diag.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        If Me._chrtCreatr Is Nothing Then Me._chrtCreatr = New ChartCreator.Itf(MeGlob.Glob.own, MeGlob.Glob.User)
        Me._chrtCreatr.CreateTopIpcPerYear(MeGlob.Glob.User, result, MeGlob.Glob.serverTabId, isMemberbased, startYear, endYear, isIpc, dteType, memLst)

    End Sub


    ''' <summary>
    ''' starts IPC statistic creation
    ''' </summary>
    Public Sub StartIpc(ByVal isIpc As Boolean, ByVal isMemberbased As Boolean, ByVal range As Long, ByVal memLst() As Long)
        ' This list is shared between the server call and the chart call in the same way as the
        ' per-year dictionary.
        Dim result As New List(Of IxsaLix.Types.Analyse.ClassEty)

        If Me._svrTopCls Is Nothing Then Me._svrTopCls = New SpecificClasses.Analyse.ServerTopClassification
        If Not Me._svrTopCls.GetClasses(MeGlob.Glob.serverTabId, MeGlob.Glob.User.Id, _
                                        isIpc, isMemberbased, _
                                        0, result, _
                                        range, memLst) Then
            Dim diag As New IxsaLix.Forms.DialogBox
            diag.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        If Me._chrtCreatr Is Nothing Then Me._chrtCreatr = New ChartCreator.Itf(MeGlob.Glob.own, MeGlob.Glob.User)
        Me._chrtCreatr.CreateTopIpc(MeGlob.Glob.User, MeGlob.Glob.serverTabId, result, isMemberbased, isIpc, memLst)
    End Sub

End Class
