Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents barRXGE As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuImportMVLike As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvancedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportOldDatabaseResources As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As ToolStripSeparator
    Friend WithEvents mnuEraseDatabaseResources As ToolStripMenuItem
    Friend WithEvents RPGMakerMZJSONToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuRMMZJSONImport As ToolStripMenuItem
    Friend WithEvents btnZoomMinus As Button
    Friend WithEvents btnZoomPlus As Button

    Public Enum EditorMessage As Integer
        LoseCharacter = 1
        DatabaseOpens = 2
    End Enum

End Class
