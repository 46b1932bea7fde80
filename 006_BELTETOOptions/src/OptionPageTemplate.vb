Imports LngSelect.LocalisedControls

Public Class OptionPageTemplate
    Inherits OptionPageBase
    ''' <summary>
    ''' WithEvents means any Handles Button1 handler attaches when InitializeComponent assigns the
    ''' field.
    ''' </summary>
    Friend WithEvents Button1 As LngSelect.LocalisedControls.Button

    Public Sub New(ByVal panel As System.Windows.Forms.Panel)
        MyBase.New(panel)
    End Sub

    ''' <summary>
    ''' Button1 stays Nothing until this runs, because the constructor creates no controls.
    ''' </summary>
    Public Overrides Sub AddControls()
        ' The button is placed while layout is suspended, and ResumeLayout(False) skips an
        ' immediate layout pass.
        Me.InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Button1 = New LngSelect.LocalisedControls.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(153, 155)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(200, 121)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Use this template to create a new option Page --Talravio!"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Name
        '
        Me.ClientSize = New System.Drawing.Size(484, 462)
        Me.Controls.Add(Me.Button1)
        Me.Name = "OptionPageTemplate"
        Me.ResumeLayout(False)

    End Sub


End Class
