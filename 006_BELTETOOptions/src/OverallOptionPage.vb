''' <summary>
''' Option page built on the given panel; AddControls sizes it to 484 by 462 and names it.
''' </summary>
Public Class OverallOptionPage
    Inherits OptionPageBase


    Public Sub New(ByVal panel As System.Windows.Forms.Panel)
        MyBase.New(panel)
    End Sub


    Public Overrides Sub AddControls()
        Me.InitializeComponent()
    End Sub

    Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'Name
        '
        Me.ClientSize = New System.Drawing.Size(484, 462)
        Me.Name = "OverallOptionPage"
        Me.ResumeLayout(False)

    End Sub

End Class
