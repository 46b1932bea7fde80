Imports WPFCommon
Imports SipServerComm
Imports IxsaLix
Imports IxsaLix.Diagnostics
Imports System.Windows.Controls
Imports SIPServerTreeWPF.GlobModule
Imports IxsaLix.Dialogs

Partial Class FormSegmentDetails
    Inherits System.Windows.Window

    ''' <summary>
    ''' InitializeComponent creates chkEmailNotify; don't touch named controls before this call.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

End Class
