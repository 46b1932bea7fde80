Imports WPFCommon
Imports SipServerComm
Imports IxsaLix
Imports IxsaLix.Diagnostics
Imports System.Windows.Controls
Imports SIPServerTreeWPF.GlobModule
Imports IxsaLix.Dialogs

Partial Class FormSegmentAssign
    Inherits DockPane


End Class
