''' <summary>
''' The iNav options component that the host program registers ("iNavOptions.Interface"): the
''' message client and INavOptions ask it for the data folder, whose MsgComp\config.ini they read.
''' For the tests it is a folder beside the test assembly.
''' </summary>
<System.Runtime.InteropServices.ProgId("iNavOptions.Interface")>
Public Class INavOptionsComponent

    Public Sub GetDataPath(ByRef dataPath As String)
        dataPath = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iNavData")
    End Sub

End Class
