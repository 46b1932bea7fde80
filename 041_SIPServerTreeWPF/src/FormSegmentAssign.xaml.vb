Imports WPFCommon
Imports SipServerComm
Imports IxsaLix
Imports IxsaLix.Diagnostics
Imports System.Windows.Controls
Imports SIPServerTreeWPF.GlobModule
Imports IxsaLix.Dialogs

Partial Class FormSegmentAssign
    Inherits DockPane

    ''' <summary>
    ''' Loads the pane's XAML layout, then hands it the given view model for its bindings.
    ''' </summary>
    Public Sub New(ByVal inDataContext As FormSegmentAssignViewModel)
        InitializeComponent()
        ' Assigned after InitializeComponent, so the bindings resolve against this view model.
        Me.DataContext = inDataContext
    End Sub

End Class
