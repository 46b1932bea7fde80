Imports BELTETO.TextHighlighting
Imports SipServerComm
Imports System.Drawing
Imports LngSelect
Imports BELTETO.UO

Partial Public Class WordCountDialog
    Inherits IxsaLix.Forms.SipSimpleForm

    ''' <summary>
    ''' View flags that mirror the check state of the View menu items. The Show* properties keep
    ''' them, the menu items and the stored options in step.
    ''' </summary>
    Protected m_showDetails As Boolean
    ''' <summary>
    ''' This flag, m_showThGroups and m_showThSyns are the three that CreateTextProfile passes to
    ''' GetTextprofile. The other four view flags only change how wordControl and its header draw.
    ''' </summary>
    Protected m_showAnonWords As Boolean
    Protected m_showThGroups As Boolean
    Protected m_showScore As Boolean
    Protected m_showCount As Boolean
    Protected m_showWeightBar As Boolean
    Protected m_showThSyns As Boolean

    ''' <summary>
    ''' The order matters. The controls must exist before LoadOptions touches them. The profile is
    ''' built while m_creating is still True, so nothing is drawn yet. The schema is bound only
    ''' after m_creating is cleared, so schema events can rebuild the list.
    ''' </summary>
    Public Sub New(ByVal keyWordSetList As DocumentDataBase.IKeyWordSetList)
        ' Stored first because CreateTextProfile reads it further down. A Nothing list makes that
        ' call fail with a NullReferenceException before the dialog is usable.
        m_keyWordSetList = keyWordSetList
        InitializeComponent2()
        ' Translate writes to controls that InitializeComponent2 creates, so it must run after it.
        Translate()
        LoadOptions()
        ' The profile is only built here. The constructor never calls CreateOutPut, so the word
        ' list stays empty until a view toggle, a schema event, SetTextProfile or an outside call
        ' to CreateOutPut draws it.
        CreateTextProfile()
        m_creating = False
        ' Assigning the WithEvents field here subscribes the handlers below to the default schema.
        ' Any event it raises from now on can rebuild the list, because m_creating is already
        ' False.
        SetCurrentSchema()
    End Sub

    ''' <summary>
    ''' Raises m_creating so the CheckedChanged event fired here does not re-enter the property
    ''' setter. Callers run only when m_creating is False, so resetting it to False restores the
    ''' previous state.
    ''' </summary>
    Private Sub SetChecked(ByVal toolStripMenuItem As LocalisedControls.ToolStripMenuItem, ByVal value As Boolean)
        ' Example: when ShowCount is set to True in code while the menu item is unchecked, Checked
        ' changes and CountToolStripMenuItem_CheckedChanged runs. It calls the setter again, which
        ' sees m_creating True, stores True and returns. If the value already matches, no event
        ' fires at all.
        m_creating = True
        toolStripMenuItem.Checked = value
        m_creating = False
    End Sub

    ''' <summary>
    ''' Used by CreateOutPut to re-run itself on the UI thread through Control.Invoke.
    ''' </summary>
    Protected Delegate Sub CreateOutPutDelegate()
    ''' <summary>
    ''' A user click takes this path: CheckOnClick flips Checked,
    ''' DetailsToolStripMenuItem_CheckedChanged assigns the new value here, and SetChecked then
    ''' writes the same value back without raising another event.
    ''' </summary>
    Public Property ShowDetails() As Boolean
        Get
            Return m_showDetails
        End Get
        Set(ByVal value As Boolean)
            m_showDetails = value
            ' While constructing, only the field is stored. The menu, word control and saved
            ' option are left untouched.
            If Not m_creating Then
                SetChecked(Me.DetailsToolStripMenuItem, value)
                ' The header was linked to wordControl in InitializeComponent2. Each column toggle
                ' therefore repaints the header after changing the word control.
                Me.wordControl.DetailView = m_showDetails
                Me.WordControlHeader.Invalidate()
                ' Every setter writes its option straight away, so a toggle is kept even if
                ' SaveOptions is never called.
                INavOptions.ExtendedInterface.Default.KeyWords_ShowDetails = m_showDetails
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as ShowDetails. It changes only the count column, so no profile rebuild is
    ''' needed.
    ''' </summary>
    Public Property ShowCount() As Boolean
        Get
            Return m_showCount
        End Get
        Set(ByVal value As Boolean)
            m_showCount = value
            If Not m_creating Then
                SetChecked(Me.CountToolStripMenuItem, value)
                Me.wordControl.ShowCount = m_showCount
                Me.WordControlHeader.Invalidate()
                INavOptions.ExtendedInterface.Default.KeyWords_ShowCount = m_showCount
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as ShowCount, for the score column.
    ''' </summary>
    Public Property ShowScore() As Boolean
        Get
            Return m_showScore
        End Get
        Set(ByVal value As Boolean)
            m_showScore = value
            If Not m_creating Then
                SetChecked(Me.ScoreToolStripMenuItem, value)
                Me.wordControl.ShowScore = m_showScore
                Me.WordControlHeader.Invalidate()
                INavOptions.ExtendedInterface.Default.KeyWords_ShowScore = m_showScore
            End If
        End Set
    End Property

    Public Property ShowWeightBar() As Boolean
        Get
            Return m_showWeightBar
        End Get
        Set(ByVal value As Boolean)
            m_showWeightBar = value
            If Not m_creating Then
                SetChecked(Me.WeightBarToolStripMenuItem, value)
                Me.wordControl.ShowWeightBar = m_showWeightBar
                Me.WordControlHeader.Invalidate()
                ' Unlike the other column toggles, the bars are drawn inside the word list, so the
                ' list is repainted as well as the header.
                wordControl.Invalidate()
                INavOptions.ExtendedInterface.Default.KeyWords_ShowWeightBar = m_showWeightBar
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the column toggles, this setter reruns GetTextprofile with all three profile flags
    ''' and redraws the whole list.
    ''' </summary>
    Public Property ShowAnonWords() As Boolean
        Get
            Return Me.m_showAnonWords
        End Get
        Set(ByVal value As Boolean)
            Me.m_showAnonWords = value
            If Not m_creating Then
                SetChecked(Me.AnonWordsToolStripMenuItem, value)
                ' Anonymous words, synonyms and groups are inputs to GetTextprofile, so these
                ' three toggles rebuild the profile. The column toggles only repaint.
                Me.CreateTextProfile()
                ' CreateOutPut throws if the rebuilt profile is Nothing. In that case the option
                ' write below is skipped, while the field and the menu item already hold the new
                ' value. The CheckedChanged handler catches and reports the exception.
                Me.CreateOutPut()
                INavOptions.ExtendedInterface.Default.KeyWords_ShowAnonWords = m_showAnonWords
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backed by m_showThGroups and stored as KeyWords_ShowThGroups. The property name and the
    ''' option name differ.
    ''' </summary>
    Public Property ShowGroups() As Boolean
        Get
            Return m_showThGroups
        End Get
        Set(ByVal value As Boolean)
            m_showThGroups = value
            If Not m_creating Then
                SetChecked(Me.GroupsToolStripMenuItem, value)
                Me.CreateTextProfile()
                Me.CreateOutPut()
                INavOptions.ExtendedInterface.Default.KeyWords_ShowThGroups = m_showThGroups
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backed by m_showThSyns and stored as KeyWords_ShowThSynonyms. It is the third input to
    ''' GetTextprofile.
    ''' </summary>
    Public Property ShowSynonyms() As Boolean
        Get
            Return m_showThSyns
        End Get
        Set(ByVal value As Boolean)
            m_showThSyns = value
            If Not m_creating Then
                SetChecked(Me.SynonymsToolStripMenuItem, value)
                Me.CreateTextProfile()
                Me.CreateOutPut()
                INavOptions.ExtendedInterface.Default.KeyWords_ShowThSynonyms = m_showThSyns
            End If
        End Set
    End Property

    ''' <summary>
    ''' Writes all seven view flags and the four section scores to the options store.
    ''' </summary>
    Public Sub SaveOptions()
        ' SaveOptions does not call the setters, so it writes the fields without touching the menu
        ' or the word control.
        INavOptions.ExtendedInterface.Default.KeyWords_ShowAnonWords = m_showAnonWords
        INavOptions.ExtendedInterface.Default.KeyWords_ShowThGroups = m_showThGroups
        INavOptions.ExtendedInterface.Default.KeyWords_ShowThSynonyms = m_showThSyns
        INavOptions.ExtendedInterface.Default.KeyWords_ShowDetails = m_showDetails
        INavOptions.ExtendedInterface.Default.KeyWords_ShowScore = m_showScore
        INavOptions.ExtendedInterface.Default.KeyWords_ShowCount = m_showCount
        INavOptions.ExtendedInterface.Default.KeyWords_ShowWeightBar = m_showWeightBar
        ' The patent score weights are written with the view flags, so LoadOptions' first-run
        ' branch also stores whatever PatentScore holds at that moment as their defaults.
        SavePatentScore()
    End Sub

    ''' <summary>
    ''' Copies the four shared PatentScore section weights into the options store. LoadOptions reads
    ''' them back field by field, so the order of these writes does not matter.
    ''' </summary>
    Public Sub SavePatentScore()
        INavOptions.ExtendedInterface.Default.KeyWords_ScoreTitle = PatentScore.scoreTitle
        INavOptions.ExtendedInterface.Default.KeyWords_ScoreAbstract = PatentScore.scoreAbstract
        INavOptions.ExtendedInterface.Default.KeyWords_ScoreClaim = PatentScore.scoreClaim
        INavOptions.ExtendedInterface.Default.KeyWords_ScoreDescription = PatentScore.scoreDescription
    End Sub

    Public Sub LoadOptions()
        ' First run with no stored options: the current values are saved as the defaults and
        ' become the stored options. These are the designer check states, so anonymous words,
        ' groups and weight bar are on. The word control is not touched because it already shows
        ' those designer values.
        If Not INavOptions.ExtendedInterface.Default.KeyWords_OptSet Then
            ' Here m_creating is still True and the fields hold their default Boolean values.
            ' SaveOptions stores them as they are.
            SaveOptions()
            ' The marker is set only after the values are written. Every later LoadOptions call
            ' takes the read path below.
            INavOptions.ExtendedInterface.Default.KeyWords_OptSet = True
            Exit Sub
        End If
        ' The three profile flags are read before CreateTextProfile runs in the constructor, so
        ' the first profile is built with the stored choices.
        Me.m_showAnonWords = INavOptions.ExtendedInterface.Default.KeyWords_ShowAnonWords
        Me.m_showThGroups = INavOptions.ExtendedInterface.Default.KeyWords_ShowThGroups
        Me.m_showThSyns = INavOptions.ExtendedInterface.Default.KeyWords_ShowThSynonyms
        ' Setting Checked raises CheckedChanged. With m_creating still True, the setters only
        ' store the same value back into the field.
        Me.AnonWordsToolStripMenuItem.Checked = m_showAnonWords
        ' Checked raises CheckedChanged only when the stored value differs from the designer
        ' state. For example, a stored False for groups unchecks the item and fires the handler
        ' once.
        Me.GroupsToolStripMenuItem.Checked = m_showThGroups
        Me.SynonymsToolStripMenuItem.Checked = m_showThSyns
        ' The four column flags follow the same pattern: field first, then menu item, then word
        ' control.
        Me.m_showDetails = INavOptions.ExtendedInterface.Default.KeyWords_ShowDetails
        Me.m_showScore = INavOptions.ExtendedInterface.Default.KeyWords_ShowScore
        Me.m_showCount = INavOptions.ExtendedInterface.Default.KeyWords_ShowCount
        Me.m_showWeightBar = INavOptions.ExtendedInterface.Default.KeyWords_ShowWeightBar
        Me.DetailsToolStripMenuItem.Checked = m_showDetails
        Me.ScoreToolStripMenuItem.Checked = m_showScore
        Me.CountToolStripMenuItem.Checked = m_showCount
        Me.WeightBarToolStripMenuItem.Checked = m_showWeightBar
        ' Applied directly because the property setters skip the word control while m_creating is
        ' True.
        wordControl.DetailView = m_showDetails
        wordControl.ShowScore = m_showScore
        wordControl.ShowCount = m_showCount
        wordControl.ShowWeightBar = m_showWeightBar
        ' PatentScore weights are loaded last and are independent of the view flags.
        PatentScore.scoreAbstract = INavOptions.ExtendedInterface.Default.KeyWords_ScoreAbstract
        PatentScore.scoreClaim = INavOptions.ExtendedInterface.Default.KeyWords_ScoreClaim
        PatentScore.scoreDescription = INavOptions.ExtendedInterface.Default.KeyWords_ScoreDescription
        PatentScore.scoreTitle = INavOptions.ExtendedInterface.Default.KeyWords_ScoreTitle
    End Sub

    'Insert into OnLoad to change
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Runs the base form's load logic first so the colour below is applied afterwards.
        MyBase.OnLoad(e)
        ' Set after MyBase.OnLoad, so this colour wins over any colour set during the base load.
        Me.BackColor = Color.FromArgb(255, 255, 255, 255)
    End Sub

    ''' <summary>
    ''' WithEvents lets the AddToSW and SelectionChanged handlers below bind to it through Handles.
    ''' </summary>
    Friend WithEvents wordControl As WordControl
    ''' <summary>
    ''' Reassigned only by SetCurrentSchema. Every Handles m_currentSchema.* method follows the
    ''' instance held here.
    ''' </summary>
    Protected WithEvents m_currentSchema As BELTETO.TextHighlighting.Schema

    ''' <summary>
    ''' Starts True and is cleared only at the end of the constructor. Until then setters skip side
    ''' effects and CreateOutPut draws nothing, including for CheckedChanged events raised by the
    ''' designer's Checked = True settings.
    ''' </summary>
    Protected m_creating As Boolean = True
    ''' <summary>
    ''' Nothing until CreateTextProfile or CreateNewTextProfile runs. While it is Nothing, the
    ''' parameterless CreateOutPut throws.
    ''' </summary>
    Protected m_textProfile As DocumentDataBase.Textprofile
    ''' <summary>
    ''' The source that every profile build queries with the three profile flags. SetTextProfile
    ''' swaps it and redraws.
    ''' </summary>
    Protected m_keyWordSetList As DocumentDataBase.IKeyWordSetList
    ''' <summary>
    ''' Linked to wordControl in InitializeComponent2 and invalidated after every column change or
    ''' rebuild.
    ''' </summary>
    Friend WithEvents WordControlHeader As KeyWords.WordControlHeader

    Protected Sub Translate()
        ' The tool strip buttons are plain ToolStripButtons without LngId, so their text is set
        ' here from the localisation table.
        Me.Text = LocalisationDb.GetLng(2557)
        ' SetZeroSelection and SetMenuButtonsEnabled later overwrite this button's text from the
        ' same table, so this is only its first value.
        Me.tsbAssignAsPosword.Text = LocalisationDb.GetLng(2666)
        Me.tsbAssignAsStopword.Text = LocalisationDb.GetLng(4976)
        Me.tsbAssignAsStopwordLocal.Text = LocalisationDb.GetLng(2670)

        ' These ids equal the ones InitializeComponent2 assigns to the same items.
        Me.tsmEditProject.LngId = 84
        Me.tsbSaveProject.LngId = 211
        Me.tsbOpenProject.LngId = 13
    End Sub


    Private Sub InitializeComponent2()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WordCountDialog))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.HighlightingToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.AddToHLToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.StopwordToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsmNewProject = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsmEditProject = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsbOpenProject = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsbSaveProject = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsmSaveProjectAs = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmDisableStopwords = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.OverallStopwordToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsmNewGlobal = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsmEditGlobal = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsmOpenGlobal = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsmSaveGlobal = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.tsmSaveGlobalAs = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmDisableGlobalStopwords = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.CountToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ScoreToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.WeightBarToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.DetailsToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnonWordsToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.GroupsToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.SynonymsToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.PasteOwnTextToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbAssignAsPosword = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbAssignAsStopword = New System.Windows.Forms.ToolStripButton()
        Me.tsbAssignAsStopwordLocal = New System.Windows.Forms.ToolStripButton()
        Me.WordControlHeader = New KeyWords.WordControlHeader()
        Me.wordControl = New KeyWords.WordControl()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HighlightingToolStripMenuItem, Me.StopwordToolStripMenuItem, Me.OverallStopwordToolStripMenuItem, Me.ViewToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(472, 24)
        Me.MenuStrip1.TabIndex = 33
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'HighlightingToolStripMenuItem
        '
        Me.HighlightingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToHLToolStripMenuItem, Me.EditToolStripMenuItem})
        Me.HighlightingToolStripMenuItem.LngId = 2188
        Me.HighlightingToolStripMenuItem.Name = "HighlightingToolStripMenuItem"
        Me.HighlightingToolStripMenuItem.Size = New System.Drawing.Size(86, 20)
        Me.HighlightingToolStripMenuItem.Text = "Highlighting"
        '
        'AddToHLToolStripMenuItem
        '
        Me.AddToHLToolStripMenuItem.Image = My.Resources.Resources.highlighter_text
        Me.AddToHLToolStripMenuItem.LngId = 2666
        Me.AddToHLToolStripMenuItem.Name = "AddToHLToolStripMenuItem"
        Me.AddToHLToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.AddToHLToolStripMenuItem.Text = "Highlight"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.LngId = 2431
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.EditToolStripMenuItem.Text = "Highlighting bearbeiten"
        '
        'StopwordToolStripMenuItem
        '
        Me.StopwordToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNewProject, Me.tsmEditProject, Me.tsbOpenProject, Me.tsbSaveProject, Me.tsmSaveProjectAs, Me.ToolStripSeparator3, Me.tsmDisableStopwords})
        Me.StopwordToolStripMenuItem.LngId = 2564
        Me.StopwordToolStripMenuItem.Name = "StopwordToolStripMenuItem"
        Me.StopwordToolStripMenuItem.Size = New System.Drawing.Size(91, 20)
        Me.StopwordToolStripMenuItem.Text = "Stopwortliste"
        '
        'tsmNewProject
        '
        Me.tsmNewProject.LngId = 333
        Me.tsmNewProject.Name = "tsmNewProject"
        Me.tsmNewProject.Size = New System.Drawing.Size(223, 22)
        Me.tsmNewProject.Text = "Neu"
        '
        'tsmEditProject
        '
        Me.tsmEditProject.LngId = 84
        Me.tsmEditProject.Name = "tsmEditProject"
        Me.tsmEditProject.Size = New System.Drawing.Size(223, 22)
        Me.tsmEditProject.Text = "Bearbeiten"
        '
        'tsbOpenProject
        '
        Me.tsbOpenProject.LngId = 13
        Me.tsbOpenProject.Name = "tsbOpenProject"
        Me.tsbOpenProject.Size = New System.Drawing.Size(205, 22)
        Me.tsbOpenProject.Text = "Open"
        '
        'tsbSaveProject
        '
        Me.tsbSaveProject.LngId = 211
        Me.tsbSaveProject.Name = "tsbSaveProject"
        Me.tsbSaveProject.Size = New System.Drawing.Size(223, 22)
        Me.tsbSaveProject.Text = "Speichern"
        '
        'tsmSaveProjectAs
        '
        Me.tsmSaveProjectAs.LngId = 1509
        Me.tsmSaveProjectAs.Name = "tsmSaveProjectAs"
        Me.tsmSaveProjectAs.Size = New System.Drawing.Size(223, 22)
        Me.tsmSaveProjectAs.Text = "Speichern unter"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(220, 6)
        '
        'tsmDisableStopwords
        '
        Me.tsmDisableStopwords.CheckOnClick = True
        Me.tsmDisableStopwords.LngId = 5013
        Me.tsmDisableStopwords.Name = "tsmDisableStopwords"
        Me.tsmDisableStopwords.Size = New System.Drawing.Size(223, 22)
        Me.tsmDisableStopwords.Text = "Stopwörter nicht verwenden"
        '
        'OverallStopwordToolStripMenuItem
        '
        Me.OverallStopwordToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNewGlobal, Me.tsmEditGlobal, Me.tsmOpenGlobal, Me.tsmSaveGlobal, Me.tsmSaveGlobalAs, Me.ToolStripSeparator4, Me.tsmDisableGlobalStopwords})
        Me.OverallStopwordToolStripMenuItem.LngId = 2668
        Me.OverallStopwordToolStripMenuItem.Name = "OverallStopwordToolStripMenuItem"
        Me.OverallStopwordToolStripMenuItem.Size = New System.Drawing.Size(140, 20)
        Me.OverallStopwordToolStripMenuItem.Text = "Allgemeine Stopwörter"
        '
        'tsmNewGlobal
        '
        Me.tsmNewGlobal.LngId = 333
        Me.tsmNewGlobal.Name = "tsmNewGlobal"
        Me.tsmNewGlobal.Size = New System.Drawing.Size(223, 22)
        Me.tsmNewGlobal.Text = "Neu"
        '
        'tsmEditGlobal
        '
        Me.tsmEditGlobal.LngId = 84
        Me.tsmEditGlobal.Name = "tsmEditGlobal"
        Me.tsmEditGlobal.Size = New System.Drawing.Size(223, 22)
        Me.tsmEditGlobal.Text = "Bearbeiten"
        '
        'tsmOpenGlobal
        '
        Me.tsmOpenGlobal.LngId = 13
        Me.tsmOpenGlobal.Name = "tsmOpenGlobal"
        Me.tsmOpenGlobal.Size = New System.Drawing.Size(223, 22)
        Me.tsmOpenGlobal.Text = "Öffnen"
        '
        'tsmSaveGlobal
        '
        Me.tsmSaveGlobal.LngId = 211
        Me.tsmSaveGlobal.Name = "tsmSaveGlobal"
        Me.tsmSaveGlobal.Size = New System.Drawing.Size(223, 22)
        Me.tsmSaveGlobal.Text = "Speichern"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(220, 6)
        '
        'tsmDisableGlobalStopwords
        '
        Me.tsmDisableGlobalStopwords.CheckOnClick = True
        Me.tsmDisableGlobalStopwords.LngId = 5013
        Me.tsmDisableGlobalStopwords.Name = "tsmDisableGlobalStopwords"
        Me.tsmDisableGlobalStopwords.Size = New System.Drawing.Size(223, 22)
        Me.tsmDisableGlobalStopwords.Text = "Stopwörter nicht verwenden"
        '
        'tsmSaveGlobalAs
        '
        Me.tsmSaveGlobalAs.LngId = 1509
        Me.tsmSaveGlobalAs.Name = "tsmSaveGlobalAs"
        Me.tsmSaveGlobalAs.Size = New System.Drawing.Size(223, 22)
        Me.tsmSaveGlobalAs.Text = "Speichern unter"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CountToolStripMenuItem, Me.ScoreToolStripMenuItem, Me.WeightBarToolStripMenuItem, Me.DetailsToolStripMenuItem, Me.ToolStripSeparator2, Me.AnonWordsToolStripMenuItem, Me.GroupsToolStripMenuItem, Me.SynonymsToolStripMenuItem})
        Me.ViewToolStripMenuItem.LngId = 994
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ViewToolStripMenuItem.Text = "Ansicht"
        '
        'CountToolStripMenuItem
        '
        Me.CountToolStripMenuItem.CheckOnClick = True
        Me.CountToolStripMenuItem.LngId = 5004
        Me.CountToolStripMenuItem.Name = "CountToolStripMenuItem"
        Me.CountToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.CountToolStripMenuItem.Text = "Anzahl der Wörter"
        '
        'ScoreToolStripMenuItem
        '
        Me.ScoreToolStripMenuItem.CheckOnClick = True
        Me.ScoreToolStripMenuItem.LngId = 5005
        Me.ScoreToolStripMenuItem.Name = "ScoreToolStripMenuItem"
        Me.ScoreToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ScoreToolStripMenuItem.Text = "Gewichtung"
        '
        'WeightBarToolStripMenuItem
        '
        Me.WeightBarToolStripMenuItem.Checked = True
        Me.WeightBarToolStripMenuItem.CheckOnClick = True
        Me.WeightBarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WeightBarToolStripMenuItem.LngId = 5006
        Me.WeightBarToolStripMenuItem.Name = "WeightBarToolStripMenuItem"
        Me.WeightBarToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.WeightBarToolStripMenuItem.Text = "Gewichtung als Balken"
        '
        'DetailsToolStripMenuItem
        '
        Me.DetailsToolStripMenuItem.CheckOnClick = True
        Me.DetailsToolStripMenuItem.LngId = 1630
        Me.DetailsToolStripMenuItem.Name = "DetailsToolStripMenuItem"
        Me.DetailsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.DetailsToolStripMenuItem.Text = "Details"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(190, 6)
        '
        'AnonWordsToolStripMenuItem
        '
        Me.AnonWordsToolStripMenuItem.Checked = True
        Me.AnonWordsToolStripMenuItem.CheckOnClick = True
        Me.AnonWordsToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AnonWordsToolStripMenuItem.LngId = 2580
        Me.AnonWordsToolStripMenuItem.Name = "AnonWordsToolStripMenuItem"
        Me.AnonWordsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.AnonWordsToolStripMenuItem.Text = "Unbekannte"
        '
        'GroupsToolStripMenuItem
        '
        Me.GroupsToolStripMenuItem.Checked = True
        Me.GroupsToolStripMenuItem.CheckOnClick = True
        Me.GroupsToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GroupsToolStripMenuItem.LngId = 2581
        Me.GroupsToolStripMenuItem.Name = "GroupsToolStripMenuItem"
        Me.GroupsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.GroupsToolStripMenuItem.Text = "Synonymgruppen"
        '
        'SynonymsToolStripMenuItem
        '
        Me.SynonymsToolStripMenuItem.CheckOnClick = True
        Me.SynonymsToolStripMenuItem.LngId = 2582
        Me.SynonymsToolStripMenuItem.Name = "SynonymsToolStripMenuItem"
        Me.SynonymsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.SynonymsToolStripMenuItem.Text = "Show synonyms"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PasteOwnTextToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.LngId = 1001
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'PasteOwnTextToolStripMenuItem
        '
        Me.PasteOwnTextToolStripMenuItem.LngId = 2616
        Me.PasteOwnTextToolStripMenuItem.Name = "PasteOwnTextToolStripMenuItem"
        Me.PasteOwnTextToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.PasteOwnTextToolStripMenuItem.Text = "Paste own text"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Image = My.Resources.Resources.Options
        Me.OptionsToolStripMenuItem.LngId = 2067
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.LngId = 0
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(24, 20)
        Me.HelpToolStripMenuItem.Text = "?"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAssignAsPosword, Me.ToolStripSeparator1, Me.tsbAssignAsStopword, Me.tsbAssignAsStopwordLocal})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(472, 25)
        Me.ToolStrip1.TabIndex = 34
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbAssignAsPosword
        '
        Me.tsbAssignAsPosword.Image = My.Resources.Resources.highlighter_text
        Me.tsbAssignAsPosword.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAssignAsPosword.Name = "tsbAssignAsPosword"
        Me.tsbAssignAsPosword.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbAssignAsStopword
        '
        Me.tsbAssignAsStopword.Image = My.Resources.Resources.target
        Me.tsbAssignAsStopword.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAssignAsStopword.Name = "tsbAssignAsStopword"
        Me.tsbAssignAsStopword.Size = New System.Drawing.Size(117, 22)
        Me.tsbAssignAsStopword.Text = "ToolStripButton2"
        '
        'tsbAssignAsStopwordLocal
        '
        Me.tsbAssignAsStopwordLocal.Image = My.Resources.Resources.target__arrow
        Me.tsbAssignAsStopwordLocal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAssignAsStopwordLocal.Name = "tsbAssignAsStopwordLocal"
        Me.tsbAssignAsStopwordLocal.Size = New System.Drawing.Size(117, 22)
        Me.tsbAssignAsStopwordLocal.Text = "ToolStripButton3"
        '
        'WordControlHeader
        '
        Me.WordControlHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WordControlHeader.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.WordControlHeader.Location = New System.Drawing.Point(0, 48)
        Me.WordControlHeader.Name = "WordControlHeader"
        Me.WordControlHeader.Size = New System.Drawing.Size(472, 19)
        Me.WordControlHeader.TabIndex = 30
        Me.WordControlHeader.Text = "WordControlHeader1"
        Me.WordControlHeader.WordControl = Me.wordControl
        '
        'wordControl
        '
        Me.wordControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wordControl.AutoScroll = True
        Me.wordControl.DetailView = False
        Me.wordControl.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wordControl.Location = New System.Drawing.Point(0, 69)
        Me.wordControl.Name = "wordControl"
        Me.wordControl.ShowCount = False
        Me.wordControl.ShowScore = False
        Me.wordControl.ShowWeightBar = True
        Me.wordControl.Size = New System.Drawing.Size(472, 517)
        Me.wordControl.SortField = KeyWords.WordControl.SortFielda.unknown
        Me.wordControl.TabIndex = 14
        '
        'WordCountDialog
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(472, 585)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.wordControl)
        Me.Controls.Add(Me.WordControlHeader)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(309, 357)
        Me.Name = "WordCountDialog"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    ''' <summary>
    ''' Replaces the source list and redraws at once with the current view flags.
    ''' </summary>
    Public Sub SetTextProfile(ByVal textProfile As DocumentDataBase.IKeyWordSetList)
        ' The parameter is a keyword set list, not a profile. GetTextprofile builds the profile
        ' from it in CreateNewTextProfile.
        m_keyWordSetList = textProfile
        CreateNewTextProfile()
    End Sub

    'Sub-Methods for Justify-Function

    Public Sub CreateOutPut()
        ' Checked before the thread switch, so the exception is thrown on the calling thread.
        If m_textProfile Is Nothing Then
            Throw New Exception("No Textprofile selected!")
        End If
        ' Example: when a worker thread calls this, Invoke blocks until the UI thread reruns
        ' CreateOutPut. On that second pass InvokeRequired is False, and the call falls through to
        ' the overload below.
        If Me.wordControl.InvokeRequired = True Then
            wordControl.Invoke(New CreateOutPutDelegate(AddressOf CreateOutPut))
            Exit Sub
        End If
        ' The stored profile is passed explicitly, so the overload's Nothing fallback is not
        ' needed on this path.
        CreateOutPut(m_textProfile)
    End Sub

    ''' <summary>
    ''' Can be called directly with any profile. It does not replace m_textProfile, so the next
    ''' parameterless CreateOutPut redraws the stored profile again.
    ''' </summary>
    Public Sub CreateOutPut(ByVal textProfile As DocumentDataBase.Textprofile)
        'Text aufbauen
        Dim wrd As DocumentDataBase.Word

        ' Drawing is suppressed until the constructor has finished.
        If m_creating Then Exit Sub

        ' Passing Nothing falls back to the dialog's current profile.
        If textProfile Is Nothing Then textProfile = m_textProfile
        ' BeginUpdate and EndUpdate bracket the whole rebuild, so the control is not repainted for
        ' each added word.
        wordControl.BeginUpdate()

        ' The list is fully rebuilt each time, so any selection is lost. SetZeroSelection below
        ' makes the buttons match that.
        wordControl.Clear()

        ' If both the argument and m_textProfile are Nothing, this call throws a
        ' NullReferenceException. Words are added in the order GetTop returns them.
        For Each wrd In textProfile.GetTop(-1)
            wordControl.AddWord(wrd)
        Next

        wordControl.EndUpdate()
        Me.WordControlHeader.Invalidate()
        ' Clear removed every item, so the toolbar and menu are set to the no-selection state
        ' rather than recomputed from the selection.
        Me.SetZeroSelection()
    End Sub

    Private Function CountWords(ByVal str As String) As Long
        ' Consecutive separators produce empty entries, and these are counted. For example, "a, b"
        ' gives 3 and an empty string gives 1.
        Dim spaceChars As String = " ,.;:-" & vbTab & vbLf & vbCr
        ' Split returns one more piece than there are separator characters. For example, "a b c"
        ' has two separators and gives 3. The Integer length widens to Long.
        Return str.Split(spaceChars.ToCharArray).Length
    End Function

    ''' <summary>
    ''' True adds to the project stopword list, False to the global list.
    ''' </summary>
    Public Sub AssignAsStopWord(ByVal project As Boolean)
        Dim sList As DocumentDataBase.SubWordList
        ' The flag selects the list and is also stored on each new stopword as IsProject, so both
        ' always agree.
        If project Then
            sList = WordList.Default.ProjectList
        Else
            sList = WordList.Default.GlobalList
        End If
        wordControl.BeginUpdate()
        ' Only the selected words are affected. An empty selection adds nothing and only refreshes
        ' the buttons.
        For Each wrd As DocumentDataBase.Word In wordControl.SelectedItems
            ' Every version of the word becomes its own stopword, so all of its forms are
            ' filtered, not just the shown one.
            For Each ver As DocumentDataBase.WordVersion In wrd.GetVersions()
                ' Example: a word with two versions, such as a singular and a plural form, adds
                ' two stopwords to the chosen list.
                Dim newStopWord As New DocumentDataBase.Stopword
                newStopWord.StopWord = ver.Version
                newStopWord.IsProject = project
                ' The language code is stored in lower case.
                newStopWord.Lng = ver.Lng.ToLower
                sList.AddStopWord(newStopWord)
            Next
            ' The word is removed from the view directly. The text profile is not rebuilt here.
            wordControl.RemoveWord(wrd)
        Next

        wordControl.EndUpdate()
        ' Refreshes the buttons because the removed words were part of the selection.
        Me.SetMenuButtonsEnabled()
    End Sub

    Private Sub cmdAssignAsStopwordLocal_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            AssignAsStopWord(True)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The word control raises this with the target list chosen there. It follows the same path as
    ''' the two toolbar buttons.
    ''' </summary>
    Private Sub wordControl_AddToSW(ByVal project As Boolean) Handles wordControl.AddToSW
        Try
            AssignAsStopWord(project)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Reassigning a WithEvents field moves every "Handles m_currentSchema" subscription to the new
    ''' default schema, so synonym events from it reach this dialog. This also handles
    ''' DefaultSchemaChanged, as onSchemaChanged does.
    ''' </summary>
    Protected Sub SetCurrentSchema() Handles m_currentSchema.DefaultSchemaChanged
        ' Runs once from the constructor and again on DefaultSchemaChanged of the schema currently
        ' held.
        m_currentSchema = Schema.Default
    End Sub

    ''' <summary>
    ''' A synonym's expression can change which words it matches, so the whole profile is rebuilt
    ''' with the current flags.
    ''' </summary>
    Protected Sub SchemaChanged(ByVal syn As BELTETO.TextHighlighting.Synonym) Handles m_currentSchema.SynonymExpressionChanged
        Try
            CreateNewTextProfile()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Protected Sub onSynonymAdded(ByVal syn As BELTETO.TextHighlighting.Synonym) Handles m_currentSchema.SynonymAdded
        Try
            CreateNewTextProfile()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    Protected Sub onSynonymRemoved(ByVal syn As BELTETO.TextHighlighting.Synonym) Handles m_currentSchema.SynonymRemoved
        ' Removes the entry in place instead of rebuilding. Nothing happens when both synonym
        ' views are off.
        If m_showThSyns Or m_showThGroups Then
            ' The synonym itself is passed as the word to remove from the list. m_textProfile
            ' still contains it until the next rebuild.
            wordControl.RemoveWord(syn)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the style change, this rebuilds whether or not groups are shown. There is no Try
    ''' here, so an exception reaches the code that raised the event.
    ''' </summary>
    Protected Sub onSynonymGroupAdded(ByVal synGrp As BELTETO.TextHighlighting.SynonymGroup) Handles m_currentSchema.SynonymGroupAdded
        CreateNewTextProfile()
    End Sub

    ''' <summary>
    ''' Same as a group being added: a full rebuild with no local error handling.
    ''' </summary>
    Protected Sub onSynonymGroupRemoved(ByVal synGrp As BELTETO.TextHighlighting.SynonymGroup) Handles m_currentSchema.SynonymGroupRemoved
        CreateNewTextProfile()
    End Sub

    Protected Sub onSynonymGroupStyleChanged(ByVal synGrp As BELTETO.TextHighlighting.SynonymGroup) Handles m_currentSchema.SynonymGroupStyleChanged
        ' A style change only affects drawing, so a repaint is enough, and only when groups are
        ' shown.
        If m_showThGroups Then
            wordControl.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' SetCurrentSchema handles the same event, so a default-schema switch both rebinds
    ''' m_currentSchema and rebuilds the profile from the list.
    ''' </summary>
    Protected Sub onSchemaChanged() Handles m_currentSchema.DefaultSchemaChanged
        CreateNewTextProfile()
    End Sub

    ''' <summary>
    ''' A renamed group is rebuilt rather than repainted, so the list takes its text from a fresh
    ''' profile.
    ''' </summary>
    Private Sub m_currentSchema_SynonymGroupNameChanged(ByVal synGrp As BELTETO.TextHighlighting.SynonymGroup) Handles m_currentSchema.SynonymGroupNameChanged
        CreateNewTextProfile()
    End Sub

    ''' <summary>
    ''' Builds the profile from the current flags and draws it. CreateOutPut throws if
    ''' GetTextprofile returns Nothing.
    ''' </summary>
    Private Sub CreateNewTextProfile()
        ' Uses the same three inputs as CreateTextProfile. Any change to them must be made in both
        ' methods.
        m_textProfile = m_keyWordSetList.GetTextprofile(m_showAnonWords, m_showThSyns, m_showThGroups)
        CreateOutPut()
    End Sub

    ''' <summary>
    ''' Each selection change recomputes which actions are enabled. SetMenuButtonsEnabled describes
    ''' the rules.
    ''' </summary>
    Private Sub wordControl_SelectionChanged() Handles wordControl.SelectionChanged
        Try
            SetMenuButtonsEnabled()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the profile without drawing it. Used by the constructor and by setters that then call
    ''' CreateOutPut themselves.
    ''' </summary>
    Public Sub CreateTextProfile()
        ' Replaces m_textProfile without drawing. A caller that wants the list updated must call
        ' CreateOutPut afterwards.
        m_textProfile = m_keyWordSetList.GetTextprofile(m_showAnonWords, m_showThSyns, m_showThGroups)
    End Sub

    Private Sub ShowHLDialog()
        ' No rebuild follows here. The list changes only if the schema raises one of the events
        ' handled above.
        Schema.Default.ShowDialog(False)
    End Sub

    ''' <summary>
    ''' Raised by the form's help request. It opens the same help page as the "?" menu item.
    ''' </summary>
    Private Sub WordCountDialog_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

        ShowHelp()

    End Sub

    Protected Sub ShowHelp()
        Try
            ' The string is the help key passed to HelpLink. Errors are reported and shown as a
            ' plain message box.
            SipServerComm.HelpLink.OpenHelp("G_Lnk_Help_Keywords_")
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AssignOrRemoveAsPosWord()
        ' Toggles highlighting of the selected words. The profile is then rebuilt because
        ' highlighting changes how the words are listed.
        wordControl.AddOrRemoveSelectedWordsToHL(Nothing, KeyWords.WordControl.Truncation.none)
        ' Rebuilt from m_keyWordSetList with the current flags, so the new highlight state is read
        ' back from the source rather than patched into the list.
        CreateNewTextProfile()
    End Sub

    ''' <summary>
    ''' The toolbar button and AddToHLToolStripMenuItem run the same action. SetMenuButtonsEnabled
    ''' keeps their enabled state and label in step.
    ''' </summary>
    Private Sub tsbAssignAsPosword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAssignAsPosword.Click
        Try
            AssignOrRemoveAsPosWord()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub AddToHLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToHLToolStripMenuItem.Click
        Try
            AssignOrRemoveAsPosWord()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the schema dialog. Resulting changes come back through the m_currentSchema event
    ''' handlers.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        Try
            ShowHLDialog()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' False targets the global list, chosen through WordList.Default.GlobalList.
    ''' </summary>
    Private Sub tsbAssignAsStopword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAssignAsStopword.Click
        Try
            AssignAsStopWord(False)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' True targets the project list, chosen through WordList.Default.ProjectList.
    ''' </summary>
    Private Sub tsbAssignAsStopwordLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAssignAsStopwordLocal.Click
        Try
            AssignAsStopWord(True)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

#Region " Toolbar functions "


    Private Sub PasteOwnTextToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteOwnTextToolStripMenuItem.Click
        Try
            Itf.OpenPasteDialog()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Try
            ' Using disposes the options dialog as soon as its modal ShowDialog returns.
            Using dlg As New KeyWordOptionsDialog(Me)
                dlg.ShowDialog()
            End Using
            ' Rebuilt after the dialog closes, whatever button closed it.
            CreateNewTextProfile()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Fires for user clicks and for Checked changes made in code. During construction the setter
    ''' only stores the field, because m_creating is True.
    ''' </summary>
    Private Sub DetailsToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsToolStripMenuItem.CheckedChanged
        Try
            Me.ShowDetails = Me.DetailsToolStripMenuItem.Checked
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub CountToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountToolStripMenuItem.CheckedChanged
        Try
            Me.ShowCount = Me.CountToolStripMenuItem.Checked
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ScoreToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScoreToolStripMenuItem.CheckedChanged
        Try
            Me.ShowScore = Me.ScoreToolStripMenuItem.Checked
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Leads to a full profile rebuild through ShowAnonWords. Any exception from that rebuild is
    ''' reported here.
    ''' </summary>
    Private Sub AnonWordsToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnonWordsToolStripMenuItem.CheckedChanged
        Try
            Me.ShowAnonWords = Me.AnonWordsToolStripMenuItem.Checked
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub GroupsToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupsToolStripMenuItem.CheckedChanged
        Try
            Me.ShowGroups = Me.GroupsToolStripMenuItem.Checked
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Repaints both the header and the list through ShowWeightBar.
    ''' </summary>
    Private Sub WeightBarToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeightBarToolStripMenuItem.CheckedChanged
        Try
            Me.ShowWeightBar = Me.WeightBarToolStripMenuItem.Checked
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub SynonymsToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynonymsToolStripMenuItem.CheckedChanged
        Try
            Me.ShowSynonyms = Me.SynonymsToolStripMenuItem.Checked
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
#End Region

#Region "Menu"

    ''' <summary>
    ''' The new project list is opened for editing straight away, and the profile is rebuilt
    ''' afterwards. Errors in this menu region are shown but not passed to ErrorReporting.
    ''' </summary>
    Private Sub tsmNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmNewProject.Click

        Try
            WordList.Default.CreateNewProjectList()
            WordList.Default.EditProjectList()
            CreateNewTextProfile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilt after editing so the changed project stopwords take effect in the list.
    ''' </summary>
    Private Sub tsmEditProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmEditProject.Click

        Try
            WordList.Default.EditProjectList()
            CreateNewTextProfile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Unlike the Open, New and Edit handlers, saving is not followed by a rebuild.
    ''' </summary>
    Private Sub tsbSaveProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSaveProject.Click

        Try
            WordList.Default.SaveProjectList()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub tsmSaveProjectAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSaveProjectAs.Click

        Try
            WordList.Default.SaveProjectListAs()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' A newly opened project list replaces the stopwords in use, so the profile is rebuilt.
    ''' </summary>
    Private Sub tsbOpenProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpenProject.Click

        Try
            WordList.Default.OpenProjectList()
            CreateNewTextProfile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub tsmDisableStopwords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmDisableStopwords.Click
        Try
            ' With CheckOnClick, ToolStripMenuItem toggles Checked before raising Click, so this
            ' reads the new state.
            WordList.Default.DisableStopwords = Me.tsmDisableStopwords.Checked
            CreateNewTextProfile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Same CheckOnClick rule as tsmDisableStopwords: Checked already holds the new state here.
    ''' </summary>
    Private Sub tsmDisableGlobalStopwords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmDisableGlobalStopwords.Click
        Try
            WordList.Default.DisableGlobalStopwords = Me.tsmDisableGlobalStopwords.Checked
            CreateNewTextProfile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub


    ''' <summary>
    ''' Mirrors tsmNewProject_Click for the global list.
    ''' </summary>
    Private Sub tsmNewGlobal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmNewGlobal.Click

        Try
            WordList.Default.CreateNewGlobalList()
            WordList.Default.EditGlobalList()
            CreateNewTextProfile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub tsmEditGlobal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmEditGlobal.Click

        Try
            WordList.Default.EditGlobalList()
            CreateNewTextProfile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors tsbOpenProject_Click for the global list.
    ''' </summary>
    Private Sub tsmOpenGlobal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmOpenGlobal.Click

        Try
            WordList.Default.OpenGlobalList()
            CreateNewTextProfile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub


    Private Sub tsmSaveGlobal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSaveGlobal.Click

        Try
            WordList.Default.SaveGlobalList()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub tsmSaveGlobalAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSaveGlobalAs.Click

        Try
            WordList.Default.SaveGlobalListAs()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub


    ''' <summary>
    ''' Same help path as the form's HelpRequested handler.
    ''' </summary>
    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click

        Try
            ShowHelp()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' State after a rebuild: nothing is selected, so every action is disabled and the highlight
    ''' label goes back to text id 2666.
    ''' </summary>
    Private Sub SetZeroSelection()
        ' The button takes its text directly, while the localised menu item takes an LngId.
        tsbAssignAsPosword.Text = LocalisationDb.GetLng(2666)
        tsbAssignAsPosword.Enabled = False
        AddToHLToolStripMenuItem.LngId = 2666
        AddToHLToolStripMenuItem.Enabled = False
        tsbAssignAsStopword.Enabled = False
        tsbAssignAsStopwordLocal.Enabled = False
    End Sub

    Private Sub SetMenuButtonsEnabled()
        ' Example: selecting two anonymous words and one synonym disables both stopword buttons,
        ' while highlighting stays enabled with label 2666. Selecting only groups disables
        ' stopwords and switches highlighting to label 4988.
        Dim sel As WordControlSelection = wordControl.GetSelection
        ' Stopword actions need anonymous words and no synonym or group in the selection. A mixed
        ' selection disables them.
        If sel.ContainsWordAnonymous And Not (sel.ContainsWordSynonym Or sel.ContainsWordSynonymGroup) Then
            tsbAssignAsStopword.Enabled = True
            tsbAssignAsStopwordLocal.Enabled = True
        Else
            tsbAssignAsStopword.Enabled = False
            tsbAssignAsStopwordLocal.Enabled = False
        End If

        ' Anonymous words without groups keep label 2666. Groups without anonymous words switch to
        ' label 4988. A mix of both, or neither, disables highlighting. Anonymous words mixed with
        ' synonyms still allow highlighting but not stopwords.
        If sel.ContainsWordAnonymous And Not sel.ContainsWordSynonymGroup Then
            tsbAssignAsPosword.Text = LocalisationDb.GetLng(2666)
            tsbAssignAsPosword.Enabled = True
            AddToHLToolStripMenuItem.LngId = 2666
            AddToHLToolStripMenuItem.Enabled = True
        ElseIf sel.ContainsWordSynonymGroup And Not sel.ContainsWordAnonymous Then
            tsbAssignAsPosword.Text = LocalisationDb.GetLng(4988)
            tsbAssignAsPosword.Enabled = True
            AddToHLToolStripMenuItem.LngId = 4988
            AddToHLToolStripMenuItem.Enabled = True
        Else
            tsbAssignAsPosword.Text = LocalisationDb.GetLng(2666)
            tsbAssignAsPosword.Enabled = False
            AddToHLToolStripMenuItem.LngId = 2666
            AddToHLToolStripMenuItem.Enabled = False
        End If
    End Sub
End Class
