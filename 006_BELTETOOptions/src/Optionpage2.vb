''' <summary>
''' Builds an options page of five group boxes stacked in a one-column table that fills the page,
''' each holding localised check boxes, labels, text boxes or a button. The constructor only hands
''' the panel to the base class, and the controls exist once AddControls runs InitializeComponent.
''' Each localised control gets a LngId number, and CheckBox9 and CheckBox10 share 1602.
''' </summary>
Public Class OptionPage2
    Inherits OptionPageBase

    ''' <summary>
    ''' Creates no controls; AddControls does.
    ''' </summary>
    Public Sub New(panel As Panel)
        ' Passes the panel to the base class and builds nothing.
        MyBase.New(panel)

    End Sub

    ''' <summary>
    ''' Builds every control; until it runs, all WithEvents fields below are Nothing. A second call
    ''' adds another full set to the page.
    ''' </summary>
    Public Overrides Sub AddControls()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the first table row, 48 pixels high, so it ends up 42 pixels high after the 3-pixel
    ''' margins.
    ''' </summary>
    Friend WithEvents GroupBox1 As LngSelect.LocalisedControls.GroupBox
    ''' <summary>
    ''' Fixed row heights total 357 of 462 pixels, so the last row takes the rest: 116 + 105 = 221,
    ''' less 3-pixel margins gives GroupBox5 its 215 height.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    ''' <summary>
    ''' Fills the last table row and holds CheckBox8 to CheckBox10, TextBox4 and Button1.
    ''' </summary>
    Friend WithEvents GroupBox5 As LngSelect.LocalisedControls.GroupBox
    ''' <summary>
    ''' Holds the day, month and year boxes. TextBox1 follows Tag, TextBox3 follows Monat, and
    ''' TextBox2 follows Jahr.
    ''' </summary>
    Friend WithEvents GroupBox4 As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents GroupBox3 As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents GroupBox2 As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents CheckBox4 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CheckBox3 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CheckBox2 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CheckBox1 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents Button1 As LngSelect.LocalisedControls.Button
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents CheckBox10 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CheckBox9 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CheckBox8 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label3 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label2 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label1 As LngSelect.LocalisedControls.Label
    Friend WithEvents CheckBox7 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CheckBox6 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CheckBox5 As LngSelect.LocalisedControls.CheckBox

    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox5 = New LngSelect.LocalisedControls.GroupBox()
        Me.Button1 = New LngSelect.LocalisedControls.Button()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.CheckBox10 = New LngSelect.LocalisedControls.CheckBox()
        Me.CheckBox9 = New LngSelect.LocalisedControls.CheckBox()
        Me.CheckBox8 = New LngSelect.LocalisedControls.CheckBox()
        Me.GroupBox4 = New LngSelect.LocalisedControls.GroupBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New LngSelect.LocalisedControls.Label()
        Me.Label2 = New LngSelect.LocalisedControls.Label()
        Me.Label1 = New LngSelect.LocalisedControls.Label()
        Me.CheckBox7 = New LngSelect.LocalisedControls.CheckBox()
        Me.GroupBox3 = New LngSelect.LocalisedControls.GroupBox()
        Me.CheckBox6 = New LngSelect.LocalisedControls.CheckBox()
        Me.CheckBox5 = New LngSelect.LocalisedControls.CheckBox()
        Me.GroupBox2 = New LngSelect.LocalisedControls.GroupBox()
        Me.CheckBox4 = New LngSelect.LocalisedControls.CheckBox()
        Me.CheckBox3 = New LngSelect.LocalisedControls.CheckBox()
        Me.GroupBox1 = New LngSelect.LocalisedControls.GroupBox()
        Me.CheckBox2 = New LngSelect.LocalisedControls.CheckBox()
        Me.CheckBox1 = New LngSelect.LocalisedControls.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox5, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 74.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 51.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 116.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(484, 462)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Button1)
        Me.GroupBox5.Controls.Add(Me.TextBox4)
        Me.GroupBox5.Controls.Add(Me.CheckBox10)
        Me.GroupBox5.Controls.Add(Me.CheckBox9)
        Me.GroupBox5.Controls.Add(Me.CheckBox8)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.LngId = CType(1600, Long)
        Me.GroupBox5.Location = New System.Drawing.Point(3, 244)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(478, 215)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Öffentliche Segmente"
        '
        'Button1
        '
        Me.Button1.LngId = CType(158, Long)
        Me.Button1.Location = New System.Drawing.Point(415, 88)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(57, 20)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(45, 88)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(364, 20)
        Me.TextBox4.TabIndex = 3
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.LngId = CType(1602, Long)
        Me.CheckBox10.Location = New System.Drawing.Point(25, 65)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(154, 17)
        Me.CheckBox10.TabIndex = 2
        Me.CheckBox10.Text = "Lade alle Familienmitglieder"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.LngId = CType(1602, Long)
        Me.CheckBox9.Location = New System.Drawing.Point(25, 42)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(154, 17)
        Me.CheckBox9.TabIndex = 1
        Me.CheckBox9.Text = "Lade alle Familienmitglieder"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.LngId = CType(1601, Long)
        Me.CheckBox8.Location = New System.Drawing.Point(9, 19)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(69, 17)
        Me.CheckBox8.TabIndex = 0
        Me.CheckBox8.Text = "Standard"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TextBox3)
        Me.GroupBox4.Controls.Add(Me.TextBox2)
        Me.GroupBox4.Controls.Add(Me.TextBox1)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.CheckBox7)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.LngId = CType(1595, Long)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 193)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(478, 45)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Letzter Netzwerkdownload der aktuellen Datenbank."
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(318, 17)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(48, 20)
        Me.TextBox3.TabIndex = 6
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(405, 19)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(64, 20)
        Me.TextBox2.TabIndex = 5
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(225, 17)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(48, 20)
        Me.TextBox1.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.LngId = CType(1599, Long)
        Me.Label3.Location = New System.Drawing.Point(372, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Jahr"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.LngId = CType(1598, Long)
        Me.Label2.Location = New System.Drawing.Point(279, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Monat"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.LngId = CType(1597, Long)
        Me.Label1.Location = New System.Drawing.Point(193, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Tag"
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.LngId = CType(1596, Long)
        Me.CheckBox7.Location = New System.Drawing.Point(9, 19)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(159, 17)
        Me.CheckBox7.TabIndex = 0
        Me.CheckBox7.Text = "Ändere Netzwerk Download"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBox6)
        Me.GroupBox3.Controls.Add(Me.CheckBox5)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.LngId = CType(1592, Long)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 119)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(478, 68)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Netzwerk Segmente"
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.LngId = CType(1594, Long)
        Me.CheckBox6.Location = New System.Drawing.Point(9, 44)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(236, 17)
        Me.CheckBox6.TabIndex = 1
        Me.CheckBox6.Text = "Sende beim Beenden die Daten zum Server."
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.LngId = CType(1593, Long)
        Me.CheckBox5.Location = New System.Drawing.Point(9, 21)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(221, 17)
        Me.CheckBox5.TabIndex = 0
        Me.CheckBox5.Text = "Lade beim Starten die Daten vom Server."
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox4)
        Me.GroupBox2.Controls.Add(Me.CheckBox3)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.LngId = CType(138, Long)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 51)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(478, 62)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Bewertung"
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.LngId = CType(1591, Long)
        Me.CheckBox4.Location = New System.Drawing.Point(9, 42)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(288, 17)
        Me.CheckBox4.TabIndex = 1
        Me.CheckBox4.Text = "E-Mail senden wenn neue Bewertungen verfügbar sind."
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.LngId = CType(2257, Long)
        Me.CheckBox3.Location = New System.Drawing.Point(9, 19)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(210, 17)
        Me.CheckBox3.TabIndex = 0
        Me.CheckBox3.Text = "Neue Bewertungen automatisch laden."
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox2)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.LngId = CType(1588, Long)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(478, 42)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Image Server"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.LngId = CType(1590, Long)
        Me.CheckBox2.Location = New System.Drawing.Point(227, 19)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(113, 17)
        Me.CheckBox2.TabIndex = 1
        Me.CheckBox2.Text = "Automatisch laden"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.LngId = CType(1589, Long)
        Me.CheckBox1.Location = New System.Drawing.Point(9, 19)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(145, 17)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "Image Server verwenden"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'OptionPage2
        '
        Me.ClientSize = New System.Drawing.Size(484, 462)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "OptionPage2"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
