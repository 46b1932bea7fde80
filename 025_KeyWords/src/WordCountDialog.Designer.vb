Partial Class WordCountDialog
    Inherits IxsaLix.Forms.SipSimpleForm

    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents HighlightingToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents AddToHLToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents StopwordToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents DetailsToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents AnonWordsToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents GroupsToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents SynonymsToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents PasteOwnTextToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAssignAsPosword As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAssignAsStopword As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAssignAsStopwordLocal As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CountToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ScoreToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WeightBarToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsmEditProject As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsbSaveProject As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsbOpenProject As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmDisableStopwords As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsmNewProject As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsmNewGlobal As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsmOpenGlobal As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsmSaveGlobal As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsmSaveGlobalAs As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsmSaveProjectAs As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsmEditGlobal As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents OverallStopwordToolStripMenuItem As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmDisableGlobalStopwords As LngSelect.LocalisedControls.ToolStripMenuItem
End Class
