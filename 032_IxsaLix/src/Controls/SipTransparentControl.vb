' A user control whose window asks not to be drawn over what lies beneath it. The Opaque style
' skips background painting, and CreateParams adds the WS_EX_TRANSPARENT extended style. The
' ISupportInitialize methods are empty overridable hooks.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Namespace Controls
Public Class SipTransparentControl
    Inherits UserControl
    Implements ISupportInitialize

    Private Const WS_EX_TRANSPARENT As Short = &H20S


    Public Sub New()
        Me.SetStyle(ControlStyles.Opaque, True)
        Me.UpdateStyles()
        InitializeComponent()


    End Sub
    Protected Overloads Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = ((cp.ExStyle) Or WS_EX_TRANSPARENT)
            Return cp
        End Get
    End Property
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)


    End Sub



    Public Overridable Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub

    Public Overridable Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit

    End Sub
End Class
End Namespace
