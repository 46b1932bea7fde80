Option Strict Off
Option Explicit On
<ComClass("0b37163a-7cd9-49d7-9a0f-6c92dff86520", "2e97c305-d9f3-495c-9308-a5c6643c8d13", "747eb4cd-6b1c-4378-a147-6a40b2e648d5")> _
Public Class AutoAppClassInterface

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "0b37163a-7cd9-49d7-9a0f-6c92dff86520"
    Public Const InterfaceId As String = "2e97c305-d9f3-495c-9308-a5c6643c8d13"
    Public Const EventsId As String = "747eb4cd-6b1c-4378-a147-6a40b2e648d5"
#End Region

    '  A creatable COM class must have a Public Sub New() 
    '  with no parameters, otherwise, the class will not be 
    '  registered in the COM registry and cannot be created 
    '  via CreateObject.
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub ShowAssTermMergeDlg(Optional ByVal DbFile As String = "")

        If DbFile = "" Then
            DbFile = INavOptions.ExtendedInterface.Default.AppDataPath + "\default.inav"
        End If

        Using dlg As New AutoApplicantClassificationDialog()
            dlg.DbFile = DbFile
            dlg.ShowDialog()
        End Using

    End Sub

End Class
