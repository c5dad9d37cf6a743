Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuItem104 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem105 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem106 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuPlateCompare As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowTopAndBottomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowTopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowBottomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IdentifyTopAndBottomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateNewTankToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadTankToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadTestExampleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Floormap3DDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdditionalFloormap3DDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FloormapVSDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdditionalFloormapVSDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Floormap2000DataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenWizardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintCurrentPlateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NominalPlateThicknessToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FloormapDocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents RadioButton37 As System.Windows.Forms.RadioButton
    Friend WithEvents RecoverImportedFloormap3DDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
