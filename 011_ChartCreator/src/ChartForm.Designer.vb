<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Chart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.ContextMenuStripMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TransparencyComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ChangeAxesFontToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ContextMenuStripSub = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetColorToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.UniqueTransparencyCombo = New System.Windows.Forms.ToolStripComboBox()
        Me.MoveOneSeriesForwardToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.MoveOneSerToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.SendSeriesToBackToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.BringSeriesToFrontToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.MainTopMenue = New System.Windows.Forms.MenuStrip()
        Me.DataToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.LoadToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.SaveAsPictureToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ExportToCSVToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.OptionenToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ShowLegendToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.Enable3DToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.EnableCrosshairToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.EnableExplodeToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.RechtsstandToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ToolStripHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.trackRotate = New System.Windows.Forms.TrackBar()
        Me.lblRotate = New LngSelect.LocalisedControls.Label()
        Me.lbl0Rotate = New LngSelect.LocalisedControls.Label()
        Me.lblMinus180 = New LngSelect.LocalisedControls.Label()
        Me.lblPlus180 = New LngSelect.LocalisedControls.Label()
        Me.trackInclination = New System.Windows.Forms.TrackBar()
        Me.lblChgInclination = New LngSelect.LocalisedControls.Label()
        Me.lblMinus90 = New LngSelect.LocalisedControls.Label()
        Me.lblPlus90 = New LngSelect.LocalisedControls.Label()
        Me.lbl0Inclination = New LngSelect.LocalisedControls.Label()
        Me.pan3DSetting = New System.Windows.Forms.Panel()
        Me.lblInterval = New LngSelect.LocalisedControls.Label()
        Me.lblIntervalMax = New LngSelect.LocalisedControls.Label()
        Me.lblPointDep100 = New LngSelect.LocalisedControls.Label()
        Me.lblInterval0 = New LngSelect.LocalisedControls.Label()
        Me.lblPointGapDep0 = New LngSelect.LocalisedControls.Label()
        Me.trackInterval = New System.Windows.Forms.TrackBar()
        Me.lblPointGapDep100 = New LngSelect.LocalisedControls.Label()
        Me.lblPointDep0 = New LngSelect.LocalisedControls.Label()
        Me.lblchgPtDepth = New LngSelect.LocalisedControls.Label()
        Me.lblChgPtGapDepth = New LngSelect.LocalisedControls.Label()
        Me.TrackPointGapDepth = New System.Windows.Forms.TrackBar()
        Me.TrackPointDepth = New System.Windows.Forms.TrackBar()
        Me.lblPerspec100 = New LngSelect.LocalisedControls.Label()
        Me.lblPerspec0 = New LngSelect.LocalisedControls.Label()
        Me.lblChgPerspec = New LngSelect.LocalisedControls.Label()
        Me.TrackPerspec = New System.Windows.Forms.TrackBar()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdClose = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ChangeHeadline = New LngSelect.LocalisedControls.ToolStripMenuItem()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripMain.SuspendLayout()
        Me.ContextMenuStripSub.SuspendLayout()
        Me.MainTopMenue.SuspendLayout()
        CType(Me.trackRotate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackInclination, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan3DSetting.SuspendLayout()
        CType(Me.trackInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackPointGapDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackPointDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackPerspec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.cmdClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Chart
        '
        Me.Chart.BackColor = System.Drawing.Color.Transparent
        Me.Chart.BackSecondaryColor = System.Drawing.Color.PaleVioletRed
        Me.Chart.BorderlineColor = System.Drawing.Color.Maroon
        Me.Chart.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Me.Chart.BorderSkin.PageColor = System.Drawing.Color.Maroon
        Me.Chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart.Location = New System.Drawing.Point(3, 3)
        Me.Chart.Name = "Chart"
        Me.Chart.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.Chart.Size = New System.Drawing.Size(1044, 320)
        Me.Chart.TabIndex = 0
        Me.Chart.Text = "Chart"
        '
        'ContextMenuStripMain
        '
        Me.ContextMenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TransparencyComboBox, Me.ChangeAxesFontToolStripMenuItem, Me.ChangeHeadline})
        Me.ContextMenuStripMain.Name = "ContextMenuStrip1"
        Me.ContextMenuStripMain.Size = New System.Drawing.Size(182, 97)
        '
        'TransparencyComboBox
        '
        Me.TransparencyComboBox.Items.AddRange(New Object() {"0%", "10%", "20%", "30%", "40%", "50%", "60%", "70%", "80%", "90%", "100%"})
        Me.TransparencyComboBox.Name = "TransparencyComboBox"
        Me.TransparencyComboBox.Size = New System.Drawing.Size(121, 23)
        '
        'ChangeAxesFontToolStripMenuItem
        '
        Me.ChangeAxesFontToolStripMenuItem.LngId = CType(2754, Long)
        Me.ChangeAxesFontToolStripMenuItem.Name = "ChangeAxesFontToolStripMenuItem"
        Me.ChangeAxesFontToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        '
        'ContextMenuStripSub
        '
        Me.ContextMenuStripSub.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetColorToolStripMenuItem, Me.UniqueTransparencyCombo, Me.MoveOneSeriesForwardToolStripMenuItem, Me.MoveOneSerToolStripMenuItem, Me.SendSeriesToBackToolStripMenuItem, Me.BringSeriesToFrontToolStripMenuItem})
        Me.ContextMenuStripSub.Name = "ContextMenuStripSub"
        Me.ContextMenuStripSub.Size = New System.Drawing.Size(182, 141)
        '
        'SetColorToolStripMenuItem
        '
        Me.SetColorToolStripMenuItem.LngId = CType(2757, Long)
        Me.SetColorToolStripMenuItem.Name = "SetColorToolStripMenuItem"
        Me.SetColorToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        '
        'UniqueTransparencyCombo
        '
        Me.UniqueTransparencyCombo.Items.AddRange(New Object() {"0%", "10%", "20%", "30%", "40%", "50%", "60%", "70%", "80%", "90%", "100%"})
        Me.UniqueTransparencyCombo.Name = "UniqueTransparencyCombo"
        Me.UniqueTransparencyCombo.Size = New System.Drawing.Size(121, 23)
        '
        'MoveOneSeriesForwardToolStripMenuItem
        '
        Me.MoveOneSeriesForwardToolStripMenuItem.LngId = CType(2758, Long)
        Me.MoveOneSeriesForwardToolStripMenuItem.Name = "MoveOneSeriesForwardToolStripMenuItem"
        Me.MoveOneSeriesForwardToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        '
        'MoveOneSerToolStripMenuItem
        '
        Me.MoveOneSerToolStripMenuItem.LngId = CType(2759, Long)
        Me.MoveOneSerToolStripMenuItem.Name = "MoveOneSerToolStripMenuItem"
        Me.MoveOneSerToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        '
        'SendSeriesToBackToolStripMenuItem
        '
        Me.SendSeriesToBackToolStripMenuItem.LngId = CType(2760, Long)
        Me.SendSeriesToBackToolStripMenuItem.Name = "SendSeriesToBackToolStripMenuItem"
        Me.SendSeriesToBackToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        '
        'BringSeriesToFrontToolStripMenuItem
        '
        Me.BringSeriesToFrontToolStripMenuItem.LngId = CType(2761, Long)
        Me.BringSeriesToFrontToolStripMenuItem.Name = "BringSeriesToFrontToolStripMenuItem"
        Me.BringSeriesToFrontToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        '
        'MainTopMenue
        '
        Me.MainTopMenue.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MainTopMenue.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.MainTopMenue.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DataToolStripMenuItem, Me.OptionenToolStripMenuItem, Me.RechtsstandToolStripMenuItem, Me.ToolStripHelp})
        Me.MainTopMenue.Location = New System.Drawing.Point(0, 0)
        Me.MainTopMenue.Name = "MainTopMenue"
        Me.MainTopMenue.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainTopMenue.Size = New System.Drawing.Size(1050, 24)
        Me.MainTopMenue.TabIndex = 2
        Me.MainTopMenue.Text = "MainMenu"
        '
        'DataToolStripMenuItem
        '
        Me.DataToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveToolStripMenuItem, Me.LoadToolStripMenuItem, Me.SaveAsPictureToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ExportToCSVToolStripMenuItem})
        Me.DataToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DataToolStripMenuItem.LngId = CType(2762, Long)
        Me.DataToolStripMenuItem.Name = "DataToolStripMenuItem"
        Me.DataToolStripMenuItem.Size = New System.Drawing.Size(12, 20)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.LngId = CType(2440, Long)
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.SaveToolStripMenuItem.Text = "Speichern"
        '
        'LoadToolStripMenuItem
        '
        Me.LoadToolStripMenuItem.LngId = CType(2439, Long)
        Me.LoadToolStripMenuItem.Name = "LoadToolStripMenuItem"
        Me.LoadToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.LoadToolStripMenuItem.Text = "Öffnen"
        '
        'SaveAsPictureToolStripMenuItem
        '
        Me.SaveAsPictureToolStripMenuItem.LngId = CType(2763, Long)
        Me.SaveAsPictureToolStripMenuItem.Name = "SaveAsPictureToolStripMenuItem"
        Me.SaveAsPictureToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.LngId = CType(125, Long)
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.PrintToolStripMenuItem.Text = "Drucken"
        '
        'ExportToCSVToolStripMenuItem
        '
        Me.ExportToCSVToolStripMenuItem.LngId = CType(0, Long)
        Me.ExportToCSVToolStripMenuItem.Name = "ExportToCSVToolStripMenuItem"
        Me.ExportToCSVToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.ExportToCSVToolStripMenuItem.Text = "Excel Export"
        '
        'OptionenToolStripMenuItem
        '
        Me.OptionenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowLegendToolStripMenuItem, Me.Enable3DToolStripMenuItem, Me.EnableCrosshairToolStripMenuItem, Me.EnableExplodeToolStripMenuItem})
        Me.OptionenToolStripMenuItem.LngId = CType(8, Long)
        Me.OptionenToolStripMenuItem.Name = "OptionenToolStripMenuItem"
        Me.OptionenToolStripMenuItem.Size = New System.Drawing.Size(70, 20)
        Me.OptionenToolStripMenuItem.Text = "Optionen"
        '
        'ShowLegendToolStripMenuItem
        '
        Me.ShowLegendToolStripMenuItem.CheckOnClick = True
        Me.ShowLegendToolStripMenuItem.LngId = CType(2765, Long)
        Me.ShowLegendToolStripMenuItem.Name = "ShowLegendToolStripMenuItem"
        Me.ShowLegendToolStripMenuItem.Size = New System.Drawing.Size(67, 22)
        '
        'Enable3DToolStripMenuItem
        '
        Me.Enable3DToolStripMenuItem.CheckOnClick = True
        Me.Enable3DToolStripMenuItem.LngId = CType(2766, Long)
        Me.Enable3DToolStripMenuItem.Name = "Enable3DToolStripMenuItem"
        Me.Enable3DToolStripMenuItem.Size = New System.Drawing.Size(67, 22)
        '
        'EnableCrosshairToolStripMenuItem
        '
        Me.EnableCrosshairToolStripMenuItem.CheckOnClick = True
        Me.EnableCrosshairToolStripMenuItem.LngId = CType(2767, Long)
        Me.EnableCrosshairToolStripMenuItem.Name = "EnableCrosshairToolStripMenuItem"
        Me.EnableCrosshairToolStripMenuItem.Size = New System.Drawing.Size(67, 22)
        '
        'EnableExplodeToolStripMenuItem
        '
        Me.EnableExplodeToolStripMenuItem.LngId = CType(2768, Long)
        Me.EnableExplodeToolStripMenuItem.Name = "EnableExplodeToolStripMenuItem"
        Me.EnableExplodeToolStripMenuItem.Size = New System.Drawing.Size(67, 22)
        '
        'RechtsstandToolStripMenuItem
        '
        Me.RechtsstandToolStripMenuItem.LngId = CType(72, Long)
        Me.RechtsstandToolStripMenuItem.Name = "RechtsstandToolStripMenuItem"
        Me.RechtsstandToolStripMenuItem.Size = New System.Drawing.Size(88, 20)
        Me.RechtsstandToolStripMenuItem.Text = "Rechtsstand"
        '
        'ToolStripHelp
        '
        Me.ToolStripHelp.Name = "ToolStripHelp"
        Me.ToolStripHelp.Size = New System.Drawing.Size(25, 20)
        Me.ToolStripHelp.Text = "?"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'trackRotate
        '
        Me.trackRotate.LargeChange = 10
        Me.trackRotate.Location = New System.Drawing.Point(244, 6)
        Me.trackRotate.Maximum = 180
        Me.trackRotate.Minimum = -180
        Me.trackRotate.Name = "trackRotate"
        Me.trackRotate.Size = New System.Drawing.Size(103, 45)
        Me.trackRotate.TabIndex = 5
        Me.trackRotate.TickFrequency = 10
        '
        'lblRotate
        '
        Me.lblRotate.AutoSize = True
        Me.lblRotate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblRotate.LngId = CType(2769, Long)
        Me.lblRotate.Location = New System.Drawing.Point(153, 6)
        Me.lblRotate.Name = "lblRotate"
        Me.lblRotate.Size = New System.Drawing.Size(0, 13)
        Me.lblRotate.TabIndex = 6
        '
        'lbl0Rotate
        '
        Me.lbl0Rotate.AutoSize = True
        Me.lbl0Rotate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lbl0Rotate.LngId = CType(0, Long)
        Me.lbl0Rotate.Location = New System.Drawing.Point(290, 35)
        Me.lbl0Rotate.Name = "lbl0Rotate"
        Me.lbl0Rotate.Size = New System.Drawing.Size(14, 13)
        Me.lbl0Rotate.TabIndex = 7
        Me.lbl0Rotate.Text = "0"
        '
        'lblMinus180
        '
        Me.lblMinus180.AutoSize = True
        Me.lblMinus180.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblMinus180.LngId = CType(0, Long)
        Me.lblMinus180.Location = New System.Drawing.Point(241, 35)
        Me.lblMinus180.Name = "lblMinus180"
        Me.lblMinus180.Size = New System.Drawing.Size(33, 13)
        Me.lblMinus180.TabIndex = 8
        Me.lblMinus180.Text = "-180"
        '
        'lblPlus180
        '
        Me.lblPlus180.AutoSize = True
        Me.lblPlus180.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPlus180.LngId = CType(0, Long)
        Me.lblPlus180.Location = New System.Drawing.Point(319, 35)
        Me.lblPlus180.Name = "lblPlus180"
        Me.lblPlus180.Size = New System.Drawing.Size(28, 13)
        Me.lblPlus180.TabIndex = 9
        Me.lblPlus180.Text = "180"
        '
        'trackInclination
        '
        Me.trackInclination.Location = New System.Drawing.Point(80, 6)
        Me.trackInclination.Maximum = 90
        Me.trackInclination.Minimum = -90
        Me.trackInclination.Name = "trackInclination"
        Me.trackInclination.Size = New System.Drawing.Size(67, 45)
        Me.trackInclination.TabIndex = 10
        Me.trackInclination.TickFrequency = 10
        '
        'lblChgInclination
        '
        Me.lblChgInclination.AutoSize = True
        Me.lblChgInclination.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblChgInclination.ForeColor = System.Drawing.Color.Black
        Me.lblChgInclination.LngId = CType(2770, Long)
        Me.lblChgInclination.Location = New System.Drawing.Point(3, 6)
        Me.lblChgInclination.Name = "lblChgInclination"
        Me.lblChgInclination.Size = New System.Drawing.Size(0, 13)
        Me.lblChgInclination.TabIndex = 11
        '
        'lblMinus90
        '
        Me.lblMinus90.AutoSize = True
        Me.lblMinus90.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblMinus90.LngId = CType(0, Long)
        Me.lblMinus90.Location = New System.Drawing.Point(76, 35)
        Me.lblMinus90.Name = "lblMinus90"
        Me.lblMinus90.Size = New System.Drawing.Size(26, 13)
        Me.lblMinus90.TabIndex = 12
        Me.lblMinus90.Text = "-90"
        '
        'lblPlus90
        '
        Me.lblPlus90.AutoSize = True
        Me.lblPlus90.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPlus90.LngId = CType(0, Long)
        Me.lblPlus90.Location = New System.Drawing.Point(128, 35)
        Me.lblPlus90.Name = "lblPlus90"
        Me.lblPlus90.Size = New System.Drawing.Size(21, 13)
        Me.lblPlus90.TabIndex = 13
        Me.lblPlus90.Text = "90"
        '
        'lbl0Inclination
        '
        Me.lbl0Inclination.AutoSize = True
        Me.lbl0Inclination.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lbl0Inclination.LngId = CType(0, Long)
        Me.lbl0Inclination.Location = New System.Drawing.Point(108, 35)
        Me.lbl0Inclination.Name = "lbl0Inclination"
        Me.lbl0Inclination.Size = New System.Drawing.Size(14, 13)
        Me.lbl0Inclination.TabIndex = 14
        Me.lbl0Inclination.Text = "0"
        '
        'pan3DSetting
        '
        Me.pan3DSetting.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.pan3DSetting.Controls.Add(Me.lblInterval)
        Me.pan3DSetting.Controls.Add(Me.lblIntervalMax)
        Me.pan3DSetting.Controls.Add(Me.lblPointDep100)
        Me.pan3DSetting.Controls.Add(Me.lblInterval0)
        Me.pan3DSetting.Controls.Add(Me.lblPointGapDep0)
        Me.pan3DSetting.Controls.Add(Me.trackInterval)
        Me.pan3DSetting.Controls.Add(Me.lblPointGapDep100)
        Me.pan3DSetting.Controls.Add(Me.lblPointDep0)
        Me.pan3DSetting.Controls.Add(Me.lblchgPtDepth)
        Me.pan3DSetting.Controls.Add(Me.lblChgPtGapDepth)
        Me.pan3DSetting.Controls.Add(Me.TrackPointGapDepth)
        Me.pan3DSetting.Controls.Add(Me.TrackPointDepth)
        Me.pan3DSetting.Controls.Add(Me.lblPerspec100)
        Me.pan3DSetting.Controls.Add(Me.lblPerspec0)
        Me.pan3DSetting.Controls.Add(Me.lblChgPerspec)
        Me.pan3DSetting.Controls.Add(Me.TrackPerspec)
        Me.pan3DSetting.Controls.Add(Me.lblPlus180)
        Me.pan3DSetting.Controls.Add(Me.lblChgInclination)
        Me.pan3DSetting.Controls.Add(Me.lbl0Rotate)
        Me.pan3DSetting.Controls.Add(Me.lbl0Inclination)
        Me.pan3DSetting.Controls.Add(Me.lblMinus180)
        Me.pan3DSetting.Controls.Add(Me.lblPlus90)
        Me.pan3DSetting.Controls.Add(Me.trackRotate)
        Me.pan3DSetting.Controls.Add(Me.lblMinus90)
        Me.pan3DSetting.Controls.Add(Me.lblRotate)
        Me.pan3DSetting.Controls.Add(Me.trackInclination)
        Me.pan3DSetting.ForeColor = System.Drawing.Color.Black
        Me.pan3DSetting.Location = New System.Drawing.Point(3, 529)
        Me.pan3DSetting.Name = "pan3DSetting"
        Me.pan3DSetting.Size = New System.Drawing.Size(1044, 50)
        Me.pan3DSetting.TabIndex = 16
        '
        'lblInterval
        '
        Me.lblInterval.AutoSize = True
        Me.lblInterval.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblInterval.LngId = CType(2771, Long)
        Me.lblInterval.Location = New System.Drawing.Point(893, 6)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(0, 13)
        Me.lblInterval.TabIndex = 31
        '
        'lblIntervalMax
        '
        Me.lblIntervalMax.AutoSize = True
        Me.lblIntervalMax.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblIntervalMax.LngId = CType(0, Long)
        Me.lblIntervalMax.Location = New System.Drawing.Point(986, 36)
        Me.lblIntervalMax.Name = "lblIntervalMax"
        Me.lblIntervalMax.Size = New System.Drawing.Size(30, 13)
        Me.lblIntervalMax.TabIndex = 30
        Me.lblIntervalMax.Text = "Max"
        '
        'lblPointDep100
        '
        Me.lblPointDep100.AutoSize = True
        Me.lblPointDep100.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPointDep100.LngId = CType(0, Long)
        Me.lblPointDep100.Location = New System.Drawing.Point(669, 36)
        Me.lblPointDep100.Name = "lblPointDep100"
        Me.lblPointDep100.Size = New System.Drawing.Size(28, 13)
        Me.lblPointDep100.TabIndex = 27
        Me.lblPointDep100.Text = "100"
        '
        'lblInterval0
        '
        Me.lblInterval0.AutoSize = True
        Me.lblInterval0.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblInterval0.LngId = CType(0, Long)
        Me.lblInterval0.Location = New System.Drawing.Point(943, 35)
        Me.lblInterval0.Name = "lblInterval0"
        Me.lblInterval0.Size = New System.Drawing.Size(14, 13)
        Me.lblInterval0.TabIndex = 29
        Me.lblInterval0.Text = "0"
        '
        'lblPointGapDep0
        '
        Me.lblPointGapDep0.AutoSize = True
        Me.lblPointGapDep0.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPointGapDep0.LngId = CType(0, Long)
        Me.lblPointGapDep0.Location = New System.Drawing.Point(804, 36)
        Me.lblPointGapDep0.Name = "lblPointGapDep0"
        Me.lblPointGapDep0.Size = New System.Drawing.Size(14, 13)
        Me.lblPointGapDep0.TabIndex = 26
        Me.lblPointGapDep0.Text = "0"
        '
        'trackInterval
        '
        Me.trackInterval.Location = New System.Drawing.Point(946, 4)
        Me.trackInterval.Maximum = 90
        Me.trackInterval.Minimum = 0
        Me.trackInterval.Name = "trackInterval"
        Me.trackInterval.Size = New System.Drawing.Size(70, 45)
        Me.trackInterval.TabIndex = 28
        Me.trackInterval.TickFrequency = 10
        '
        'lblPointGapDep100
        '
        Me.lblPointGapDep100.AutoSize = True
        Me.lblPointGapDep100.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPointGapDep100.LngId = CType(0, Long)
        Me.lblPointGapDep100.Location = New System.Drawing.Point(859, 35)
        Me.lblPointGapDep100.Name = "lblPointGapDep100"
        Me.lblPointGapDep100.Size = New System.Drawing.Size(28, 13)
        Me.lblPointGapDep100.TabIndex = 25
        Me.lblPointGapDep100.Text = "100"
        '
        'lblPointDep0
        '
        Me.lblPointDep0.AutoSize = True
        Me.lblPointDep0.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPointDep0.LngId = CType(0, Long)
        Me.lblPointDep0.Location = New System.Drawing.Point(615, 35)
        Me.lblPointDep0.Name = "lblPointDep0"
        Me.lblPointDep0.Size = New System.Drawing.Size(14, 13)
        Me.lblPointDep0.TabIndex = 24
        Me.lblPointDep0.Text = "0"
        '
        'lblchgPtDepth
        '
        Me.lblchgPtDepth.AutoSize = True
        Me.lblchgPtDepth.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblchgPtDepth.LngId = CType(2772, Long)
        Me.lblchgPtDepth.Location = New System.Drawing.Point(534, 6)
        Me.lblchgPtDepth.Name = "lblchgPtDepth"
        Me.lblchgPtDepth.Size = New System.Drawing.Size(0, 13)
        Me.lblchgPtDepth.TabIndex = 23
        '
        'lblChgPtGapDepth
        '
        Me.lblChgPtGapDepth.AutoSize = True
        Me.lblChgPtGapDepth.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChgPtGapDepth.LngId = CType(2773, Long)
        Me.lblChgPtGapDepth.Location = New System.Drawing.Point(703, 6)
        Me.lblChgPtGapDepth.Name = "lblChgPtGapDepth"
        Me.lblChgPtGapDepth.Size = New System.Drawing.Size(0, 13)
        Me.lblChgPtGapDepth.TabIndex = 18
        '
        'TrackPointGapDepth
        '
        Me.TrackPointGapDepth.Location = New System.Drawing.Point(807, 6)
        Me.TrackPointGapDepth.Maximum = 1000
        Me.TrackPointGapDepth.Name = "TrackPointGapDepth"
        Me.TrackPointGapDepth.Size = New System.Drawing.Size(80, 45)
        Me.TrackPointGapDepth.TabIndex = 22
        Me.TrackPointGapDepth.TickFrequency = 50
        '
        'TrackPointDepth
        '
        Me.TrackPointDepth.Location = New System.Drawing.Point(618, 6)
        Me.TrackPointDepth.Maximum = 1000
        Me.TrackPointDepth.Name = "TrackPointDepth"
        Me.TrackPointDepth.Size = New System.Drawing.Size(79, 45)
        Me.TrackPointDepth.TabIndex = 21
        Me.TrackPointDepth.TickFrequency = 50
        '
        'lblPerspec100
        '
        Me.lblPerspec100.AutoSize = True
        Me.lblPerspec100.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPerspec100.LngId = CType(0, Long)
        Me.lblPerspec100.Location = New System.Drawing.Point(500, 35)
        Me.lblPerspec100.Name = "lblPerspec100"
        Me.lblPerspec100.Size = New System.Drawing.Size(28, 13)
        Me.lblPerspec100.TabIndex = 20
        Me.lblPerspec100.Text = "100"
        '
        'lblPerspec0
        '
        Me.lblPerspec0.AutoSize = True
        Me.lblPerspec0.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPerspec0.LngId = CType(0, Long)
        Me.lblPerspec0.Location = New System.Drawing.Point(434, 35)
        Me.lblPerspec0.Name = "lblPerspec0"
        Me.lblPerspec0.Size = New System.Drawing.Size(14, 13)
        Me.lblPerspec0.TabIndex = 18
        Me.lblPerspec0.Text = "0"
        '
        'lblChgPerspec
        '
        Me.lblChgPerspec.AutoSize = True
        Me.lblChgPerspec.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblChgPerspec.LngId = CType(2774, Long)
        Me.lblChgPerspec.Location = New System.Drawing.Point(353, 6)
        Me.lblChgPerspec.Name = "lblChgPerspec"
        Me.lblChgPerspec.Size = New System.Drawing.Size(0, 13)
        Me.lblChgPerspec.TabIndex = 19
        '
        'TrackPerspec
        '
        Me.TrackPerspec.Location = New System.Drawing.Point(437, 6)
        Me.TrackPerspec.Maximum = 100
        Me.TrackPerspec.Name = "TrackPerspec"
        Me.TrackPerspec.Size = New System.Drawing.Size(91, 45)
        Me.TrackPerspec.TabIndex = 18
        Me.TrackPerspec.TickFrequency = 10
        '
        'PrintDocument1
        '
        Me.PrintDocument1.DocumentName = "Graph"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Chart, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdClose, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.pan3DSetting, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridView1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 24)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1050, 611)
        Me.TableLayoutPanel1.TabIndex = 29
        '
        'cmdClose
        '
        Me.cmdClose.AllowDrag = False
        Me.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdClose.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdClose.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdClose.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.lfButtonNoMenu
        Me.cmdClose.ButtonText = "1999"
        Me.cmdClose.Checked = False
        Me.cmdClose.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.pink
        Me.cmdClose.DrawEdge = True
        Me.cmdClose.FixedBackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdClose.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.cmdClose.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdClose.GlowEnabled = False
        Me.cmdClose.Image = My.Resources.door_open_in
        Me.cmdClose.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.CenterVertImageLeft
        Me.cmdClose.LngId = CType(1999, Long)
        Me.cmdClose.Location = New System.Drawing.Point(908, 585)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.PaintBorder = True
        Me.cmdClose.ShowFocus = True
        Me.cmdClose.Size = New System.Drawing.Size(139, 23)
        Me.cmdClose.TabIndex = 28
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.CenterText
        Me.cmdClose.ToolTip = ""
        Me.cmdClose.UseFixedBackColor = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.Location = New System.Drawing.Point(3, 329)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.ShowEditingIcon = False
        Me.DataGridView1.Size = New System.Drawing.Size(1044, 194)
        Me.DataGridView1.TabIndex = 29
        '
        'ChangeHeadline
        '
        Me.ChangeHeadline.Name = "ChangeHeadline"
        Me.ChangeHeadline.Size = New System.Drawing.Size(181, 22)
        Me.ChangeHeadline.LngId = CType(2805, Long)
        Me.ChangeHeadline.Text = ""
        '
        'ChartForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1050, 635)
        Me.ContextMenuStrip = Me.ContextMenuStripMain
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.MainTopMenue)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.MainMenuStrip = Me.MainTopMenue
        Me.MinimumSize = New System.Drawing.Size(1066, 673)
        Me.Name = "ChartForm"
        Me.Text = "ChartForm"
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripMain.ResumeLayout(False)
        Me.ContextMenuStripSub.ResumeLayout(False)
        Me.MainTopMenue.ResumeLayout(False)
        Me.MainTopMenue.PerformLayout()
        CType(Me.trackRotate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackInclination, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan3DSetting.ResumeLayout(False)
        Me.pan3DSetting.PerformLayout()
        CType(Me.trackInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackPointGapDepth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackPointDepth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackPerspec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.cmdClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents Chart As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ContextMenuStripMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TransparencyComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ContextMenuStripSub As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SetColorToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents UniqueTransparencyCombo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents ChangeAxesFontToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents MainTopMenue As System.Windows.Forms.MenuStrip
    Friend WithEvents DataToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents LoadToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveAsPictureToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents trackRotate As System.Windows.Forms.TrackBar
    Friend WithEvents lblRotate As LngSelect.LocalisedControls.Label
    Friend WithEvents lbl0Rotate As LngSelect.LocalisedControls.Label
    Friend WithEvents lblMinus180 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblPlus180 As LngSelect.LocalisedControls.Label
    Friend WithEvents trackInclination As System.Windows.Forms.TrackBar
    Friend WithEvents lblChgInclination As LngSelect.LocalisedControls.Label
    Friend WithEvents lblMinus90 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblPlus90 As LngSelect.LocalisedControls.Label
    Friend WithEvents lbl0Inclination As LngSelect.LocalisedControls.Label
    Friend WithEvents pan3DSetting As System.Windows.Forms.Panel
    Friend WithEvents MoveOneSeriesForwardToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents MoveOneSerToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents SendSeriesToBackToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents BringSeriesToFrontToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents TrackPerspec As System.Windows.Forms.TrackBar
    Friend WithEvents lblPerspec100 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblPerspec0 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblChgPerspec As LngSelect.LocalisedControls.Label
    Friend WithEvents TrackPointGapDepth As System.Windows.Forms.TrackBar
    Friend WithEvents TrackPointDepth As System.Windows.Forms.TrackBar
    Friend WithEvents lblchgPtDepth As LngSelect.LocalisedControls.Label
    Friend WithEvents lblChgPtGapDepth As LngSelect.LocalisedControls.Label
    Friend WithEvents lblPointDep100 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblPointGapDep0 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblPointGapDep100 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblPointDep0 As LngSelect.LocalisedControls.Label
    Friend WithEvents PrintToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents cmdClose As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents OptionenToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ShowLegendToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents Enable3DToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents EnableCrosshairToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents RechtsstandToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ExportToCSVToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents EnableExplodeToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents trackInterval As System.Windows.Forms.TrackBar
    Friend WithEvents lblInterval0 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblIntervalMax As LngSelect.LocalisedControls.Label
    Friend WithEvents lblInterval As LngSelect.LocalisedControls.Label
    Friend WithEvents ToolStripHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents ChangeHeadline As LngSelect.LocalisedControls.ToolStripMenuItem
End Class
