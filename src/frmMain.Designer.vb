Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewCharacter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOpenCharacter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenCharacterDialog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEmptyOpenCharacter = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAddSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddSetDialog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEmptyAddSet = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSaveCharacter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportCharacterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRMMVJSONImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRMMVJSONImportMale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRMMVJSONImportFemale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRMMVJSONImportKid = New System.Windows.Forms.ToolStripMenuItem()
        Me.RPGMakerMZJSONToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRMMZJSONImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportCharacterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportPictures = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDefineRandomRules = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRandomizeCharacter = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCategories = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGradientColors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuColors = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImportDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManageResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportMVLike = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImportMV = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportRPGMakerMZResourcesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RGXE2FilesToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImportExportRXGE2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdvancedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportOldDatabaseResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEraseDatabaseResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.imlElements = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblZoom = New System.Windows.Forms.Label()
        Me.sldZoom = New System.Windows.Forms.TrackBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.imlColors = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnTagNone = New System.Windows.Forms.Button()
        Me.btnTagAll = New System.Windows.Forms.Button()
        Me.lstTags = New System.Windows.Forms.CheckedListBox()
        Me.grpParts = New System.Windows.Forms.GroupBox()
        Me.lstParts = New System.Windows.Forms.ListBox()
        Me.grpCategories = New System.Windows.Forms.GroupBox()
        Me.lstCategories = New System.Windows.Forms.ListBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lstElements = New System.Windows.Forms.ListView()
        Me.btnReplaceElement = New System.Windows.Forms.Button()
        Me.btnAddElement = New System.Windows.Forms.Button()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.grpCharacterData = New System.Windows.Forms.GroupBox()
        Me.lblOffset = New System.Windows.Forms.Label()
        Me.lblOffsetName = New System.Windows.Forms.Label()
        Me.btnShiftDown = New System.Windows.Forms.Button()
        Me.btnShiftRight = New System.Windows.Forms.Button()
        Me.btnShiftLeft = New System.Windows.Forms.Button()
        Me.btnShiftUp = New System.Windows.Forms.Button()
        Me.btnCharacterCredits = New System.Windows.Forms.Button()
        Me.btnElementRemove = New System.Windows.Forms.Button()
        Me.lstCharacterData = New System.Windows.Forms.ListView()
        Me.imlCharacterData = New System.Windows.Forms.ImageList(Me.components)
        Me.grpColors = New System.Windows.Forms.GroupBox()
        Me.tabColors = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lstColors = New System.Windows.Forms.ListBox()
        Me.mouseTimer = New System.Windows.Forms.Timer(Me.components)
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuContextExportPictures = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.barNew = New System.Windows.Forms.ToolStripButton()
        Me.barOpen = New System.Windows.Forms.ToolStripButton()
        Me.barSet = New System.Windows.Forms.ToolStripButton()
        Me.barSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.barUndo = New System.Windows.Forms.ToolStripButton()
        Me.barRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.barRnd = New System.Windows.Forms.ToolStripButton()
        Me.barRndRules = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.barExportPic = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.barDBCategory = New System.Windows.Forms.ToolStripButton()
        Me.barDBTemplate = New System.Windows.Forms.ToolStripButton()
        Me.barGradient = New System.Windows.Forms.ToolStripButton()
        Me.barMaskColor = New System.Windows.Forms.ToolStripButton()
        Me.barResources = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.barRXGE = New System.Windows.Forms.ToolStripButton()
        Me.btnZoomMinus = New System.Windows.Forms.Button()
        Me.btnZoomPlus = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.sldZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpParts.SuspendLayout()
        Me.grpCategories.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.grpCharacterData.SuspendLayout()
        Me.grpColors.SuspendLayout()
        Me.tabColors.SuspendLayout()
        Me.mnuContext.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.EditToolStripMenuItem, Me.DatabaseToolStripMenuItem, Me.ExportsToolStripMenuItem, Me.AdvancedToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1264, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewCharacter, Me.ToolStripMenuItem8, Me.mnuOpenCharacter, Me.mnuAddSet, Me.mnuSaveCharacter, Me.mnuSaveAs, Me.ToolStripMenuItem2, Me.ImportCharacterToolStripMenuItem, Me.ExportCharacterToolStripMenuItem, Me.ToolStripMenuItem5, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuNewCharacter
        '
        Me.mnuNewCharacter.Name = "mnuNewCharacter"
        Me.mnuNewCharacter.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNewCharacter.Size = New System.Drawing.Size(271, 22)
        Me.mnuNewCharacter.Text = "&New character / set"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(268, 6)
        '
        'mnuOpenCharacter
        '
        Me.mnuOpenCharacter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenCharacterDialog, Me.mnuEmptyOpenCharacter})
        Me.mnuOpenCharacter.Name = "mnuOpenCharacter"
        Me.mnuOpenCharacter.Size = New System.Drawing.Size(271, 22)
        Me.mnuOpenCharacter.Text = "&Open a character / set"
        '
        'mnuOpenCharacterDialog
        '
        Me.mnuOpenCharacterDialog.Name = "mnuOpenCharacterDialog"
        Me.mnuOpenCharacterDialog.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpenCharacterDialog.Size = New System.Drawing.Size(210, 22)
        Me.mnuOpenCharacterDialog.Text = "Open file dialog..."
        '
        'mnuEmptyOpenCharacter
        '
        Me.mnuEmptyOpenCharacter.Name = "mnuEmptyOpenCharacter"
        Me.mnuEmptyOpenCharacter.Size = New System.Drawing.Size(207, 6)
        '
        'mnuAddSet
        '
        Me.mnuAddSet.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddSetDialog, Me.mnuEmptyAddSet})
        Me.mnuAddSet.Name = "mnuAddSet"
        Me.mnuAddSet.Size = New System.Drawing.Size(271, 22)
        Me.mnuAddSet.Text = "Add character set"
        '
        'mnuAddSetDialog
        '
        Me.mnuAddSetDialog.Name = "mnuAddSetDialog"
        Me.mnuAddSetDialog.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuAddSetDialog.Size = New System.Drawing.Size(242, 22)
        Me.mnuAddSetDialog.Text = "Open file dialog..."
        '
        'mnuEmptyAddSet
        '
        Me.mnuEmptyAddSet.Name = "mnuEmptyAddSet"
        Me.mnuEmptyAddSet.Size = New System.Drawing.Size(239, 6)
        '
        'mnuSaveCharacter
        '
        Me.mnuSaveCharacter.Name = "mnuSaveCharacter"
        Me.mnuSaveCharacter.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSaveCharacter.Size = New System.Drawing.Size(271, 22)
        Me.mnuSaveCharacter.Text = "&Save character / set"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSaveAs.Size = New System.Drawing.Size(271, 22)
        Me.mnuSaveAs.Text = "Save character / set as..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(268, 6)
        '
        'ImportCharacterToolStripMenuItem
        '
        Me.ImportCharacterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRMMVJSONImport, Me.RPGMakerMZJSONToolStripMenuItem})
        Me.ImportCharacterToolStripMenuItem.Name = "ImportCharacterToolStripMenuItem"
        Me.ImportCharacterToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.ImportCharacterToolStripMenuItem.Text = "Import character"
        '
        'mnuRMMVJSONImport
        '
        Me.mnuRMMVJSONImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRMMVJSONImportMale, Me.mnuRMMVJSONImportFemale, Me.mnuRMMVJSONImportKid})
        Me.mnuRMMVJSONImport.Name = "mnuRMMVJSONImport"
        Me.mnuRMMVJSONImport.Size = New System.Drawing.Size(184, 22)
        Me.mnuRMMVJSONImport.Text = "RPG Maker MV JSON"
        '
        'mnuRMMVJSONImportMale
        '
        Me.mnuRMMVJSONImportMale.Name = "mnuRMMVJSONImportMale"
        Me.mnuRMMVJSONImportMale.Size = New System.Drawing.Size(175, 22)
        Me.mnuRMMVJSONImportMale.Text = "&Male Character..."
        '
        'mnuRMMVJSONImportFemale
        '
        Me.mnuRMMVJSONImportFemale.Name = "mnuRMMVJSONImportFemale"
        Me.mnuRMMVJSONImportFemale.Size = New System.Drawing.Size(175, 22)
        Me.mnuRMMVJSONImportFemale.Text = "&Female Character..."
        '
        'mnuRMMVJSONImportKid
        '
        Me.mnuRMMVJSONImportKid.Name = "mnuRMMVJSONImportKid"
        Me.mnuRMMVJSONImportKid.Size = New System.Drawing.Size(175, 22)
        Me.mnuRMMVJSONImportKid.Text = "&Kid character..."
        '
        'RPGMakerMZJSONToolStripMenuItem
        '
        Me.RPGMakerMZJSONToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRMMZJSONImport})
        Me.RPGMakerMZJSONToolStripMenuItem.Name = "RPGMakerMZJSONToolStripMenuItem"
        Me.RPGMakerMZJSONToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.RPGMakerMZJSONToolStripMenuItem.Text = "RPG Maker MZ JSON"
        '
        'mnuRMMZJSONImport
        '
        Me.mnuRMMZJSONImport.Name = "mnuRMMZJSONImport"
        Me.mnuRMMZJSONImport.Size = New System.Drawing.Size(158, 22)
        Me.mnuRMMZJSONImport.Text = "&Any Character..."
        '
        'ExportCharacterToolStripMenuItem
        '
        Me.ExportCharacterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportPictures})
        Me.ExportCharacterToolStripMenuItem.Name = "ExportCharacterToolStripMenuItem"
        Me.ExportCharacterToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.ExportCharacterToolStripMenuItem.Text = "Export character"
        '
        'mnuExportPictures
        '
        Me.mnuExportPictures.Name = "mnuExportPictures"
        Me.mnuExportPictures.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuExportPictures.Size = New System.Drawing.Size(184, 22)
        Me.mnuExportPictures.Text = "&Picture files..."
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(268, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.mnuExit.Size = New System.Drawing.Size(271, 22)
        Me.mnuExit.Text = "&Exit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.mnuRedo, Me.ToolStripMenuItem6, Me.mnuDefineRandomRules, Me.mnuRandomizeCharacter})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'mnuUndo
        '
        Me.mnuUndo.Enabled = False
        Me.mnuUndo.Name = "mnuUndo"
        Me.mnuUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuUndo.Size = New System.Drawing.Size(324, 22)
        Me.mnuUndo.Text = "&Undo"
        '
        'mnuRedo
        '
        Me.mnuRedo.Enabled = False
        Me.mnuRedo.Name = "mnuRedo"
        Me.mnuRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.mnuRedo.Size = New System.Drawing.Size(324, 22)
        Me.mnuRedo.Text = "&Redo"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(321, 6)
        '
        'mnuDefineRandomRules
        '
        Me.mnuDefineRandomRules.Name = "mnuDefineRandomRules"
        Me.mnuDefineRandomRules.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuDefineRandomRules.Size = New System.Drawing.Size(324, 22)
        Me.mnuDefineRandomRules.Text = "Define randomization rules..."
        '
        'mnuRandomizeCharacter
        '
        Me.mnuRandomizeCharacter.Name = "mnuRandomizeCharacter"
        Me.mnuRandomizeCharacter.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuRandomizeCharacter.Size = New System.Drawing.Size(324, 22)
        Me.mnuRandomizeCharacter.Text = "Randomize character (current category)"
        '
        'DatabaseToolStripMenuItem
        '
        Me.DatabaseToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCategories, Me.mnuTemplates, Me.mnuGradientColors, Me.mnuColors, Me.ToolStripMenuItem7, Me.mnuImportDatabase, Me.mnuExportDatabase})
        Me.DatabaseToolStripMenuItem.Name = "DatabaseToolStripMenuItem"
        Me.DatabaseToolStripMenuItem.Size = New System.Drawing.Size(93, 20)
        Me.DatabaseToolStripMenuItem.Text = "&Configuration"
        '
        'mnuCategories
        '
        Me.mnuCategories.Name = "mnuCategories"
        Me.mnuCategories.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.mnuCategories.Size = New System.Drawing.Size(244, 22)
        Me.mnuCategories.Text = "1. &Categories && Parts..."
        '
        'mnuTemplates
        '
        Me.mnuTemplates.Name = "mnuTemplates"
        Me.mnuTemplates.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D2), System.Windows.Forms.Keys)
        Me.mnuTemplates.Size = New System.Drawing.Size(244, 22)
        Me.mnuTemplates.Text = "2. &Templates..."
        '
        'mnuGradientColors
        '
        Me.mnuGradientColors.Name = "mnuGradientColors"
        Me.mnuGradientColors.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D3), System.Windows.Forms.Keys)
        Me.mnuGradientColors.Size = New System.Drawing.Size(244, 22)
        Me.mnuGradientColors.Text = "3. &Gradient colors..."
        '
        'mnuColors
        '
        Me.mnuColors.Name = "mnuColors"
        Me.mnuColors.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D4), System.Windows.Forms.Keys)
        Me.mnuColors.Size = New System.Drawing.Size(244, 22)
        Me.mnuColors.Text = "4. &Mask colors..."
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(241, 6)
        '
        'mnuImportDatabase
        '
        Me.mnuImportDatabase.Name = "mnuImportDatabase"
        Me.mnuImportDatabase.Size = New System.Drawing.Size(244, 22)
        Me.mnuImportDatabase.Text = "Import database configuration..."
        '
        'mnuExportDatabase
        '
        Me.mnuExportDatabase.Name = "mnuExportDatabase"
        Me.mnuExportDatabase.Size = New System.Drawing.Size(244, 22)
        Me.mnuExportDatabase.Text = "Export database configuration..."
        '
        'ExportsToolStripMenuItem
        '
        Me.ExportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuManageResources, Me.mnuImportMVLike, Me.ToolStripMenuItem3, Me.mnuImportMV, Me.ImportRPGMakerMZResourcesToolStripMenuItem, Me.RGXE2FilesToolStripMenuItem, Me.mnuImportExportRXGE2})
        Me.ExportsToolStripMenuItem.Name = "ExportsToolStripMenuItem"
        Me.ExportsToolStripMenuItem.Size = New System.Drawing.Size(72, 20)
        Me.ExportsToolStripMenuItem.Text = "&Resources"
        '
        'mnuManageResources
        '
        Me.mnuManageResources.Name = "mnuManageResources"
        Me.mnuManageResources.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuManageResources.Size = New System.Drawing.Size(328, 22)
        Me.mnuManageResources.Text = "&Manually edit resources..."
        '
        'mnuImportMVLike
        '
        Me.mnuImportMVLike.Name = "mnuImportMVLike"
        Me.mnuImportMVLike.Size = New System.Drawing.Size(328, 22)
        Me.mnuImportMVLike.Text = "Import resources from a RPG Maker-like folder..."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(325, 6)
        '
        'mnuImportMV
        '
        Me.mnuImportMV.Name = "mnuImportMV"
        Me.mnuImportMV.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuImportMV.Size = New System.Drawing.Size(328, 22)
        Me.mnuImportMV.Text = "Import RPG Maker MV resources..."
        '
        'ImportRPGMakerMZResourcesToolStripMenuItem
        '
        Me.ImportRPGMakerMZResourcesToolStripMenuItem.Name = "ImportRPGMakerMZResourcesToolStripMenuItem"
        Me.ImportRPGMakerMZResourcesToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.ImportRPGMakerMZResourcesToolStripMenuItem.Size = New System.Drawing.Size(328, 22)
        Me.ImportRPGMakerMZResourcesToolStripMenuItem.Text = "Import RPG Maker MZ resources..."
        '
        'RGXE2FilesToolStripMenuItem
        '
        Me.RGXE2FilesToolStripMenuItem.Name = "RGXE2FilesToolStripMenuItem"
        Me.RGXE2FilesToolStripMenuItem.Size = New System.Drawing.Size(325, 6)
        '
        'mnuImportExportRXGE2
        '
        Me.mnuImportExportRXGE2.Name = "mnuImportExportRXGE2"
        Me.mnuImportExportRXGE2.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuImportExportRXGE2.Size = New System.Drawing.Size(328, 22)
        Me.mnuImportExportRXGE2.Text = "Import/Export RXGE2 files..."
        '
        'AdvancedToolStripMenuItem
        '
        Me.AdvancedToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOldDatabaseResources, Me.ToolStripMenuItem9, Me.mnuEraseDatabaseResources})
        Me.AdvancedToolStripMenuItem.Name = "AdvancedToolStripMenuItem"
        Me.AdvancedToolStripMenuItem.Size = New System.Drawing.Size(91, 20)
        Me.AdvancedToolStripMenuItem.Text = "&Compatibility"
        '
        'mnuImportOldDatabaseResources
        '
        Me.mnuImportOldDatabaseResources.Name = "mnuImportOldDatabaseResources"
        Me.mnuImportOldDatabaseResources.Size = New System.Drawing.Size(294, 22)
        Me.mnuImportOldDatabaseResources.Text = "/!\ Import Database/Resources from v0.10"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(291, 6)
        '
        'mnuEraseDatabaseResources
        '
        Me.mnuEraseDatabaseResources.Name = "mnuEraseDatabaseResources"
        Me.mnuEraseDatabaseResources.Size = New System.Drawing.Size(294, 22)
        Me.mnuEraseDatabaseResources.Text = "/!\ Erase All database and resources"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp, Me.ToolStripMenuItem4, Me.mnuAbout})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItem1.Text = "&?"
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelp.Size = New System.Drawing.Size(162, 22)
        Me.mnuHelp.Text = "&Help..."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(159, 6)
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.mnuAbout.Size = New System.Drawing.Size(162, 22)
        Me.mnuAbout.Text = "About..."
        '
        'imlElements
        '
        Me.imlElements.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlElements.ImageSize = New System.Drawing.Size(64, 64)
        Me.imlElements.TransparentColor = System.Drawing.Color.Transparent
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 689)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1264, 22)
        Me.StatusStrip1.TabIndex = 23
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblZoom
        '
        Me.lblZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblZoom.AutoSize = True
        Me.lblZoom.Location = New System.Drawing.Point(1199, 694)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(36, 13)
        Me.lblZoom.TabIndex = 26
        Me.lblZoom.Text = "100 %"
        '
        'sldZoom
        '
        Me.sldZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sldZoom.Location = New System.Drawing.Point(1074, 689)
        Me.sldZoom.Maximum = 8
        Me.sldZoom.Minimum = 1
        Me.sldZoom.Name = "sldZoom"
        Me.sldZoom.Size = New System.Drawing.Size(110, 45)
        Me.sldZoom.TabIndex = 25
        Me.sldZoom.Value = 4
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(992, 694)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Zoom level :"
        '
        'imlColors
        '
        Me.imlColors.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlColors.ImageSize = New System.Drawing.Size(22, 22)
        Me.imlColors.TransparentColor = System.Drawing.Color.Transparent
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(7, 58)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.grpParts)
        Me.SplitContainer1.Panel1.Controls.Add(Me.grpCategories)
        Me.SplitContainer1.Panel1MinSize = 190
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1257, 628)
        Me.SplitContainer1.SplitterDistance = 190
        Me.SplitContainer1.TabIndex = 27
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnTagNone)
        Me.GroupBox1.Controls.Add(Me.btnTagAll)
        Me.GroupBox1.Controls.Add(Me.lstTags)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 458)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(180, 165)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Filter"
        '
        'btnTagNone
        '
        Me.btnTagNone.Location = New System.Drawing.Point(98, 132)
        Me.btnTagNone.Name = "btnTagNone"
        Me.btnTagNone.Size = New System.Drawing.Size(72, 21)
        Me.btnTagNone.TabIndex = 2
        Me.btnTagNone.Text = "None"
        Me.btnTagNone.UseVisualStyleBackColor = True
        '
        'btnTagAll
        '
        Me.btnTagAll.Location = New System.Drawing.Point(10, 132)
        Me.btnTagAll.Name = "btnTagAll"
        Me.btnTagAll.Size = New System.Drawing.Size(72, 21)
        Me.btnTagAll.TabIndex = 1
        Me.btnTagAll.Text = "All"
        Me.btnTagAll.UseVisualStyleBackColor = True
        '
        'lstTags
        '
        Me.lstTags.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstTags.CheckOnClick = True
        Me.lstTags.FormattingEnabled = True
        Me.lstTags.Location = New System.Drawing.Point(10, 17)
        Me.lstTags.Name = "lstTags"
        Me.lstTags.Size = New System.Drawing.Size(157, 109)
        Me.lstTags.TabIndex = 0
        '
        'grpParts
        '
        Me.grpParts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpParts.Controls.Add(Me.lstParts)
        Me.grpParts.Location = New System.Drawing.Point(4, 122)
        Me.grpParts.Name = "grpParts"
        Me.grpParts.Size = New System.Drawing.Size(181, 330)
        Me.grpParts.TabIndex = 2
        Me.grpParts.TabStop = False
        Me.grpParts.Text = "Parts"
        '
        'lstParts
        '
        Me.lstParts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstParts.ColumnWidth = 80
        Me.lstParts.FormattingEnabled = True
        Me.lstParts.Location = New System.Drawing.Point(11, 19)
        Me.lstParts.MultiColumn = True
        Me.lstParts.Name = "lstParts"
        Me.lstParts.Size = New System.Drawing.Size(164, 290)
        Me.lstParts.TabIndex = 0
        '
        'grpCategories
        '
        Me.grpCategories.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCategories.Controls.Add(Me.lstCategories)
        Me.grpCategories.Location = New System.Drawing.Point(4, 3)
        Me.grpCategories.Name = "grpCategories"
        Me.grpCategories.Size = New System.Drawing.Size(181, 120)
        Me.grpCategories.TabIndex = 0
        Me.grpCategories.TabStop = False
        Me.grpCategories.Text = "Categories"
        '
        'lstCategories
        '
        Me.lstCategories.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCategories.FormattingEnabled = True
        Me.lstCategories.Location = New System.Drawing.Point(11, 18)
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.Size = New System.Drawing.Size(163, 95)
        Me.lstCategories.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer2.Panel2MinSize = 250
        Me.SplitContainer2.Size = New System.Drawing.Size(1063, 628)
        Me.SplitContainer2.SplitterDistance = 776
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer3.Panel1MinSize = 110
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.pnlPreview)
        Me.SplitContainer3.Size = New System.Drawing.Size(774, 626)
        Me.SplitContainer3.SplitterDistance = 180
        Me.SplitContainer3.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.lstElements)
        Me.GroupBox2.Controls.Add(Me.btnReplaceElement)
        Me.GroupBox2.Controls.Add(Me.btnAddElement)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(766, 172)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Elements"
        '
        'lstElements
        '
        Me.lstElements.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstElements.AutoArrange = False
        Me.lstElements.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstElements.HideSelection = False
        Me.lstElements.LabelWrap = False
        Me.lstElements.LargeImageList = Me.imlElements
        Me.lstElements.Location = New System.Drawing.Point(6, 17)
        Me.lstElements.MultiSelect = False
        Me.lstElements.Name = "lstElements"
        Me.lstElements.ShowGroups = False
        Me.lstElements.Size = New System.Drawing.Size(687, 149)
        Me.lstElements.TabIndex = 16
        Me.lstElements.TileSize = New System.Drawing.Size(75, 70)
        Me.lstElements.UseCompatibleStateImageBehavior = False
        Me.lstElements.View = System.Windows.Forms.View.Tile
        '
        'btnReplaceElement
        '
        Me.btnReplaceElement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReplaceElement.Location = New System.Drawing.Point(699, 59)
        Me.btnReplaceElement.Name = "btnReplaceElement"
        Me.btnReplaceElement.Size = New System.Drawing.Size(57, 34)
        Me.btnReplaceElement.TabIndex = 15
        Me.btnReplaceElement.Text = "Replace"
        Me.btnReplaceElement.UseVisualStyleBackColor = True
        '
        'btnAddElement
        '
        Me.btnAddElement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddElement.Location = New System.Drawing.Point(699, 19)
        Me.btnAddElement.Name = "btnAddElement"
        Me.btnAddElement.Size = New System.Drawing.Size(57, 34)
        Me.btnAddElement.TabIndex = 14
        Me.btnAddElement.Text = "Add"
        Me.btnAddElement.UseVisualStyleBackColor = True
        '
        'pnlPreview
        '
        Me.pnlPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPreview.AutoScroll = True
        Me.pnlPreview.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlPreview.Controls.Add(Me.picPreview)
        Me.pnlPreview.Location = New System.Drawing.Point(-1, 3)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(769, 433)
        Me.pnlPreview.TabIndex = 0
        '
        'picPreview
        '
        Me.picPreview.Location = New System.Drawing.Point(2, 2)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(409, 256)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.grpCharacterData)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.grpColors)
        Me.SplitContainer4.Size = New System.Drawing.Size(283, 628)
        Me.SplitContainer4.SplitterDistance = 257
        Me.SplitContainer4.TabIndex = 0
        '
        'grpCharacterData
        '
        Me.grpCharacterData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCharacterData.Controls.Add(Me.lblOffset)
        Me.grpCharacterData.Controls.Add(Me.lblOffsetName)
        Me.grpCharacterData.Controls.Add(Me.btnShiftDown)
        Me.grpCharacterData.Controls.Add(Me.btnShiftRight)
        Me.grpCharacterData.Controls.Add(Me.btnShiftLeft)
        Me.grpCharacterData.Controls.Add(Me.btnShiftUp)
        Me.grpCharacterData.Controls.Add(Me.btnCharacterCredits)
        Me.grpCharacterData.Controls.Add(Me.btnElementRemove)
        Me.grpCharacterData.Controls.Add(Me.lstCharacterData)
        Me.grpCharacterData.Location = New System.Drawing.Point(4, 4)
        Me.grpCharacterData.Name = "grpCharacterData"
        Me.grpCharacterData.Size = New System.Drawing.Size(274, 248)
        Me.grpCharacterData.TabIndex = 0
        Me.grpCharacterData.TabStop = False
        Me.grpCharacterData.Text = "Character Data"
        '
        'lblOffset
        '
        Me.lblOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOffset.AutoSize = True
        Me.lblOffset.Location = New System.Drawing.Point(100, 223)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(42, 13)
        Me.lblOffset.TabIndex = 22
        Me.lblOffset.Text = "Shifting"
        Me.lblOffset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOffsetName
        '
        Me.lblOffsetName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOffsetName.AutoSize = True
        Me.lblOffsetName.Location = New System.Drawing.Point(100, 198)
        Me.lblOffsetName.Name = "lblOffsetName"
        Me.lblOffsetName.Size = New System.Drawing.Size(40, 13)
        Me.lblOffsetName.TabIndex = 21
        Me.lblOffsetName.Text = "Offsets"
        '
        'btnShiftDown
        '
        Me.btnShiftDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShiftDown.Enabled = False
        Me.btnShiftDown.Location = New System.Drawing.Point(213, 217)
        Me.btnShiftDown.Name = "btnShiftDown"
        Me.btnShiftDown.Size = New System.Drawing.Size(26, 25)
        Me.btnShiftDown.TabIndex = 20
        Me.btnShiftDown.Text = "↓"
        Me.btnShiftDown.UseVisualStyleBackColor = True
        '
        'btnShiftRight
        '
        Me.btnShiftRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShiftRight.Enabled = False
        Me.btnShiftRight.Location = New System.Drawing.Point(242, 209)
        Me.btnShiftRight.Name = "btnShiftRight"
        Me.btnShiftRight.Size = New System.Drawing.Size(26, 25)
        Me.btnShiftRight.TabIndex = 17
        Me.btnShiftRight.Text = "→"
        Me.btnShiftRight.UseVisualStyleBackColor = True
        '
        'btnShiftLeft
        '
        Me.btnShiftLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShiftLeft.Enabled = False
        Me.btnShiftLeft.Location = New System.Drawing.Point(181, 209)
        Me.btnShiftLeft.Name = "btnShiftLeft"
        Me.btnShiftLeft.Size = New System.Drawing.Size(26, 25)
        Me.btnShiftLeft.TabIndex = 18
        Me.btnShiftLeft.Text = "←"
        Me.btnShiftLeft.UseVisualStyleBackColor = True
        '
        'btnShiftUp
        '
        Me.btnShiftUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShiftUp.Enabled = False
        Me.btnShiftUp.Location = New System.Drawing.Point(213, 192)
        Me.btnShiftUp.Name = "btnShiftUp"
        Me.btnShiftUp.Size = New System.Drawing.Size(26, 25)
        Me.btnShiftUp.TabIndex = 19
        Me.btnShiftUp.Text = "↑"
        Me.btnShiftUp.UseVisualStyleBackColor = True
        '
        'btnCharacterCredits
        '
        Me.btnCharacterCredits.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCharacterCredits.Enabled = False
        Me.btnCharacterCredits.Location = New System.Drawing.Point(9, 221)
        Me.btnCharacterCredits.Name = "btnCharacterCredits"
        Me.btnCharacterCredits.Size = New System.Drawing.Size(85, 21)
        Me.btnCharacterCredits.TabIndex = 4
        Me.btnCharacterCredits.Text = "See credits..."
        Me.btnCharacterCredits.UseVisualStyleBackColor = True
        '
        'btnElementRemove
        '
        Me.btnElementRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnElementRemove.Enabled = False
        Me.btnElementRemove.Location = New System.Drawing.Point(9, 194)
        Me.btnElementRemove.Name = "btnElementRemove"
        Me.btnElementRemove.Size = New System.Drawing.Size(85, 21)
        Me.btnElementRemove.TabIndex = 3
        Me.btnElementRemove.Text = "Remove"
        Me.btnElementRemove.UseVisualStyleBackColor = True
        '
        'lstCharacterData
        '
        Me.lstCharacterData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCharacterData.GridLines = True
        Me.lstCharacterData.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstCharacterData.HideSelection = False
        Me.lstCharacterData.LabelWrap = False
        Me.lstCharacterData.LargeImageList = Me.imlCharacterData
        Me.lstCharacterData.Location = New System.Drawing.Point(9, 17)
        Me.lstCharacterData.MultiSelect = False
        Me.lstCharacterData.Name = "lstCharacterData"
        Me.lstCharacterData.ShowItemToolTips = True
        Me.lstCharacterData.Size = New System.Drawing.Size(254, 171)
        Me.lstCharacterData.TabIndex = 0
        Me.lstCharacterData.TileSize = New System.Drawing.Size(55, 50)
        Me.lstCharacterData.UseCompatibleStateImageBehavior = False
        Me.lstCharacterData.View = System.Windows.Forms.View.Tile
        '
        'imlCharacterData
        '
        Me.imlCharacterData.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlCharacterData.ImageSize = New System.Drawing.Size(45, 45)
        Me.imlCharacterData.TransparentColor = System.Drawing.Color.Transparent
        '
        'grpColors
        '
        Me.grpColors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpColors.Controls.Add(Me.tabColors)
        Me.grpColors.Controls.Add(Me.lstColors)
        Me.grpColors.Location = New System.Drawing.Point(3, 3)
        Me.grpColors.Name = "grpColors"
        Me.grpColors.Size = New System.Drawing.Size(274, 357)
        Me.grpColors.TabIndex = 1
        Me.grpColors.TabStop = False
        Me.grpColors.Text = "Colors"
        Me.grpColors.Visible = False
        '
        'tabColors
        '
        Me.tabColors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabColors.Controls.Add(Me.TabPage1)
        Me.tabColors.Controls.Add(Me.TabPage2)
        Me.tabColors.Location = New System.Drawing.Point(12, 110)
        Me.tabColors.Name = "tabColors"
        Me.tabColors.SelectedIndex = 0
        Me.tabColors.Size = New System.Drawing.Size(257, 241)
        Me.tabColors.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(249, 215)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(247, 214)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lstColors
        '
        Me.lstColors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstColors.FormattingEnabled = True
        Me.lstColors.Location = New System.Drawing.Point(10, 17)
        Me.lstColors.Name = "lstColors"
        Me.lstColors.Size = New System.Drawing.Size(255, 82)
        Me.lstColors.TabIndex = 0
        '
        'mouseTimer
        '
        Me.mouseTimer.Interval = 80
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContextExportPictures})
        Me.mnuContext.Name = "ContextMenuStrip1"
        Me.mnuContext.Size = New System.Drawing.Size(163, 26)
        '
        'mnuContextExportPictures
        '
        Me.mnuContextExportPictures.Name = "mnuContextExportPictures"
        Me.mnuContextExportPictures.Size = New System.Drawing.Size(162, 22)
        Me.mnuContextExportPictures.Text = "&Export pictures..."
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.barNew, Me.barOpen, Me.barSet, Me.barSave, Me.ToolStripSeparator1, Me.barUndo, Me.barRedo, Me.ToolStripSeparator2, Me.barRnd, Me.barRndRules, Me.ToolStripSeparator3, Me.barExportPic, Me.ToolStripSeparator4, Me.barDBCategory, Me.barDBTemplate, Me.barGradient, Me.barMaskColor, Me.barResources, Me.ToolStripSeparator5, Me.barRXGE})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(1264, 31)
        Me.ToolStrip1.TabIndex = 28
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'barNew
        '
        Me.barNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barNew.Image = CType(resources.GetObject("barNew.Image"), System.Drawing.Image)
        Me.barNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barNew.Name = "barNew"
        Me.barNew.Size = New System.Drawing.Size(28, 28)
        Me.barNew.Text = "ToolStripButton1"
        Me.barNew.ToolTipText = "New character"
        '
        'barOpen
        '
        Me.barOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barOpen.Image = CType(resources.GetObject("barOpen.Image"), System.Drawing.Image)
        Me.barOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barOpen.Name = "barOpen"
        Me.barOpen.Size = New System.Drawing.Size(28, 28)
        Me.barOpen.Text = "ToolStripButton1"
        Me.barOpen.ToolTipText = "Open character/set..."
        '
        'barSet
        '
        Me.barSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barSet.Image = CType(resources.GetObject("barSet.Image"), System.Drawing.Image)
        Me.barSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barSet.Name = "barSet"
        Me.barSet.Size = New System.Drawing.Size(28, 28)
        Me.barSet.Text = "ToolStripButton1"
        Me.barSet.ToolTipText = "Add Set..."
        '
        'barSave
        '
        Me.barSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barSave.Image = CType(resources.GetObject("barSave.Image"), System.Drawing.Image)
        Me.barSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barSave.Name = "barSave"
        Me.barSave.Size = New System.Drawing.Size(28, 28)
        Me.barSave.Text = "ToolStripButton1"
        Me.barSave.ToolTipText = "Save character / set"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'barUndo
        '
        Me.barUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barUndo.Enabled = False
        Me.barUndo.Image = CType(resources.GetObject("barUndo.Image"), System.Drawing.Image)
        Me.barUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barUndo.Name = "barUndo"
        Me.barUndo.Size = New System.Drawing.Size(28, 28)
        Me.barUndo.Text = "ToolStripButton1"
        Me.barUndo.ToolTipText = "Undo"
        '
        'barRedo
        '
        Me.barRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barRedo.Enabled = False
        Me.barRedo.Image = CType(resources.GetObject("barRedo.Image"), System.Drawing.Image)
        Me.barRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barRedo.Name = "barRedo"
        Me.barRedo.Size = New System.Drawing.Size(28, 28)
        Me.barRedo.Text = "ToolStripButton1"
        Me.barRedo.ToolTipText = "Redo"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'barRnd
        '
        Me.barRnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barRnd.Image = CType(resources.GetObject("barRnd.Image"), System.Drawing.Image)
        Me.barRnd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barRnd.Name = "barRnd"
        Me.barRnd.Size = New System.Drawing.Size(28, 28)
        Me.barRnd.Text = "ToolStripButton1"
        Me.barRnd.ToolTipText = "Randomize character"
        '
        'barRndRules
        '
        Me.barRndRules.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barRndRules.Image = CType(resources.GetObject("barRndRules.Image"), System.Drawing.Image)
        Me.barRndRules.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barRndRules.Name = "barRndRules"
        Me.barRndRules.Size = New System.Drawing.Size(28, 28)
        Me.barRndRules.Text = "ToolStripButton1"
        Me.barRndRules.ToolTipText = "Define randomization rules..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 31)
        '
        'barExportPic
        '
        Me.barExportPic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barExportPic.Image = CType(resources.GetObject("barExportPic.Image"), System.Drawing.Image)
        Me.barExportPic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barExportPic.Name = "barExportPic"
        Me.barExportPic.Size = New System.Drawing.Size(28, 28)
        Me.barExportPic.Text = "ToolStripButton1"
        Me.barExportPic.ToolTipText = "Export character pictures..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 31)
        '
        'barDBCategory
        '
        Me.barDBCategory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barDBCategory.Image = CType(resources.GetObject("barDBCategory.Image"), System.Drawing.Image)
        Me.barDBCategory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barDBCategory.Name = "barDBCategory"
        Me.barDBCategory.Size = New System.Drawing.Size(28, 28)
        Me.barDBCategory.Text = "ToolStripButton1"
        Me.barDBCategory.ToolTipText = "Configure categories and parts..."
        '
        'barDBTemplate
        '
        Me.barDBTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barDBTemplate.Image = CType(resources.GetObject("barDBTemplate.Image"), System.Drawing.Image)
        Me.barDBTemplate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barDBTemplate.Name = "barDBTemplate"
        Me.barDBTemplate.Size = New System.Drawing.Size(28, 28)
        Me.barDBTemplate.Text = "ToolStripButton1"
        Me.barDBTemplate.ToolTipText = "Configure templates..."
        '
        'barGradient
        '
        Me.barGradient.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barGradient.Image = CType(resources.GetObject("barGradient.Image"), System.Drawing.Image)
        Me.barGradient.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barGradient.Name = "barGradient"
        Me.barGradient.Size = New System.Drawing.Size(28, 28)
        Me.barGradient.Text = "Configure gradient colors..."
        '
        'barMaskColor
        '
        Me.barMaskColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barMaskColor.Image = CType(resources.GetObject("barMaskColor.Image"), System.Drawing.Image)
        Me.barMaskColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barMaskColor.Name = "barMaskColor"
        Me.barMaskColor.Size = New System.Drawing.Size(28, 28)
        Me.barMaskColor.Text = "ToolStripButton1"
        Me.barMaskColor.ToolTipText = "Configure mask colors..."
        '
        'barResources
        '
        Me.barResources.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barResources.Image = CType(resources.GetObject("barResources.Image"), System.Drawing.Image)
        Me.barResources.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barResources.Name = "barResources"
        Me.barResources.Size = New System.Drawing.Size(28, 28)
        Me.barResources.Text = "ToolStripButton1"
        Me.barResources.ToolTipText = "Edit resources..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 31)
        '
        'barRXGE
        '
        Me.barRXGE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.barRXGE.Image = CType(resources.GetObject("barRXGE.Image"), System.Drawing.Image)
        Me.barRXGE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.barRXGE.Name = "barRXGE"
        Me.barRXGE.Size = New System.Drawing.Size(28, 28)
        Me.barRXGE.Text = "ToolStripButton1"
        Me.barRXGE.ToolTipText = "Import / Export RXGE2 files..."
        '
        'btnZoomMinus
        '
        Me.btnZoomMinus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomMinus.Location = New System.Drawing.Point(1058, 689)
        Me.btnZoomMinus.Name = "btnZoomMinus"
        Me.btnZoomMinus.Size = New System.Drawing.Size(20, 20)
        Me.btnZoomMinus.TabIndex = 29
        Me.btnZoomMinus.Text = "-"
        Me.btnZoomMinus.UseVisualStyleBackColor = True
        '
        'btnZoomPlus
        '
        Me.btnZoomPlus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomPlus.Location = New System.Drawing.Point(1178, 689)
        Me.btnZoomPlus.Name = "btnZoomPlus"
        Me.btnZoomPlus.Size = New System.Drawing.Size(20, 20)
        Me.btnZoomPlus.TabIndex = 30
        Me.btnZoomPlus.Text = "+"
        Me.btnZoomPlus.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1264, 711)
        Me.Controls.Add(Me.btnZoomPlus)
        Me.Controls.Add(Me.btnZoomMinus)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblZoom)
        Me.Controls.Add(Me.sldZoom)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximumSize = New System.Drawing.Size(32767, 32767)
        Me.MinimumSize = New System.Drawing.Size(620, 500)
        Me.Name = "frmMain"
        Me.Text = "RPG Maker Extended Generator"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.sldZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.grpParts.ResumeLayout(False)
        Me.grpCategories.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlPreview.PerformLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.grpCharacterData.ResumeLayout(False)
        Me.grpCharacterData.PerformLayout()
        Me.grpColors.ResumeLayout(False)
        Me.tabColors.ResumeLayout(False)
        Me.mnuContext.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
