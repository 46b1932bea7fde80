' Shared state for the top-applicants windows: user, server tab id, owner window, both forms and
' both applicant lists.
Imports System.Collections.Generic

Public Class GlobalDeclarations

        'Global declarations
        Public User As IxsaLix.Types.User

        Public ServerOptions As SipServerComm.ServerUserOptions
        Public serverTabId As Long

        Public frmTpAppAutoClass As FormTopAppAutoClass
        Public frmTpAppUserClass As FormTopAppUserClass

        Public own As System.Windows.Forms.IWin32Window

        ''' <summary>
        ''' The auto-class builder stores its own list object here.
        ''' </summary>
        Public appLstAutoClass As List(Of ApplicantEntry) ' Indexed by ORDINAL
        Public appLstUserClass As List(Of ApplicantEntry) ' Indexed by ORDINAL


    End Class
