<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmResources
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResources))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnDuplicateResource = New System.Windows.Forms.Button()
        Me.chkFilterNewResources = New System.Windows.Forms.CheckBox()
        Me.btnRemoveResource = New System.Windows.Forms.Button()
        Me.cmbFilterTag = New System.Windows.Forms.ComboBox()
        Me.cmbFilterAuthor = New System.Windows.Forms.ComboBox()
        Me.btnNewResource = New System.Windows.Forms.Button()
        Me.cmbFilterPart = New System.Windows.Forms.ComboBox()
        Me.cmbFilterCategory = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.grpResourceProperties = New System.Windows.Forms.GroupBox()
        Me.txtTags = New System.Windows.Forms.TextBox()
        Me.txtAuthors = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbPart = New System.Windows.Forms.ComboBox()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtResourceName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lstCategories = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lsvResourceList = New System.Windows.Forms.ListView()
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colCategories = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPart = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colAuthors = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTags = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.grpFiles = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lstMaskColor = New System.Windows.Forms.ListView()
        Me.imlMask = New System.Windows.Forms.ImageList(Me.components)
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbFileTemplate = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbFileLayer = New System.Windows.Forms.ComboBox()
        Me.chkMaskFile = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnRemoveFile = New System.Windows.Forms.Button()
        Me.btnNewFile = New System.Windows.Forms.Button()
        Me.btnFileDown = New System.Windows.Forms.Button()
        Me.btnFileUp = New System.Windows.Forms.Button()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.lsvFileList = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.timTrick = New System.Windows.Forms.Timer(Me.components)
        Me.rtfWarnings = New System.Windows.Forms.RichTextBox()
        Me.GroupBox1.SuspendLayout()
        Me.grpResourceProperties.SuspendLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFiles.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnDuplicateResource)
        Me.GroupBox1.Controls.Add(Me.chkFilterNewResources)
        Me.GroupBox1.Controls.Add(Me.btnRemoveResource)
        Me.GroupBox1.Controls.Add(Me.cmbFilterTag)
        Me.GroupBox1.Controls.Add(Me.cmbFilterAuthor)
        Me.GroupBox1.Controls.Add(Me.btnNewResource)
        Me.GroupBox1.Controls.Add(Me.cmbFilterPart)
        Me.GroupBox1.Controls.Add(Me.cmbFilterCategory)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.grpResourceProperties)
        Me.GroupBox1.Controls.Add(Me.lsvResourceList)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(457, 513)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Resources"
        '
        'btnDuplicateResource
        '
        Me.btnDuplicateResource.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDuplicateResource.Enabled = False
        Me.btnDuplicateResource.Location = New System.Drawing.Point(189, 257)
        Me.btnDuplicateResource.Name = "btnDuplicateResource"
        Me.btnDuplicateResource.Size = New System.Drawing.Size(78, 27)
        Me.btnDuplicateResource.TabIndex = 13
        Me.btnDuplicateResource.Text = "Duplicate"
        Me.btnDuplicateResource.UseVisualStyleBackColor = True
        Me.btnDuplicateResource.Visible = False
        '
        'chkFilterNewResources
        '
        Me.chkFilterNewResources.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkFilterNewResources.AutoSize = True
        Me.chkFilterNewResources.Location = New System.Drawing.Point(292, 263)
        Me.chkFilterNewResources.Name = "chkFilterNewResources"
        Me.chkFilterNewResources.Size = New System.Drawing.Size(154, 17)
        Me.chkFilterNewResources.TabIndex = 12
        Me.chkFilterNewResources.Text = "Only display new resources"
        Me.chkFilterNewResources.UseVisualStyleBackColor = True
        '
        'btnRemoveResource
        '
        Me.btnRemoveResource.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveResource.Location = New System.Drawing.Point(105, 257)
        Me.btnRemoveResource.Name = "btnRemoveResource"
        Me.btnRemoveResource.Size = New System.Drawing.Size(80, 27)
        Me.btnRemoveResource.TabIndex = 11
        Me.btnRemoveResource.Text = "Remove"
        Me.btnRemoveResource.UseVisualStyleBackColor = True
        '
        'cmbFilterTag
        '
        Me.cmbFilterTag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterTag.FormattingEnabled = True
        Me.cmbFilterTag.Location = New System.Drawing.Point(348, 16)
        Me.cmbFilterTag.Name = "cmbFilterTag"
        Me.cmbFilterTag.Size = New System.Drawing.Size(103, 21)
        Me.cmbFilterTag.TabIndex = 9
        '
        'cmbFilterAuthor
        '
        Me.cmbFilterAuthor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterAuthor.FormattingEnabled = True
        Me.cmbFilterAuthor.Location = New System.Drawing.Point(254, 16)
        Me.cmbFilterAuthor.Name = "cmbFilterAuthor"
        Me.cmbFilterAuthor.Size = New System.Drawing.Size(88, 21)
        Me.cmbFilterAuthor.TabIndex = 8
        '
        'btnNewResource
        '
        Me.btnNewResource.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewResource.Location = New System.Drawing.Point(21, 257)
        Me.btnNewResource.Name = "btnNewResource"
        Me.btnNewResource.Size = New System.Drawing.Size(78, 27)
        Me.btnNewResource.TabIndex = 10
        Me.btnNewResource.Text = "New"
        Me.btnNewResource.UseVisualStyleBackColor = True
        '
        'cmbFilterPart
        '
        Me.cmbFilterPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterPart.FormattingEnabled = True
        Me.cmbFilterPart.Location = New System.Drawing.Point(160, 16)
        Me.cmbFilterPart.Name = "cmbFilterPart"
        Me.cmbFilterPart.Size = New System.Drawing.Size(88, 21)
        Me.cmbFilterPart.TabIndex = 7
        '
        'cmbFilterCategory
        '
        Me.cmbFilterCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterCategory.FormattingEnabled = True
        Me.cmbFilterCategory.Location = New System.Drawing.Point(58, 16)
        Me.cmbFilterCategory.Name = "cmbFilterCategory"
        Me.cmbFilterCategory.Size = New System.Drawing.Size(96, 21)
        Me.cmbFilterCategory.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Filters"
        '
        'grpResourceProperties
        '
        Me.grpResourceProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpResourceProperties.Controls.Add(Me.txtTags)
        Me.grpResourceProperties.Controls.Add(Me.txtAuthors)
        Me.grpResourceProperties.Controls.Add(Me.Label4)
        Me.grpResourceProperties.Controls.Add(Me.cmbPart)
        Me.grpResourceProperties.Controls.Add(Me.picIcon)
        Me.grpResourceProperties.Controls.Add(Me.Label6)
        Me.grpResourceProperties.Controls.Add(Me.txtResourceName)
        Me.grpResourceProperties.Controls.Add(Me.Label5)
        Me.grpResourceProperties.Controls.Add(Me.Label3)
        Me.grpResourceProperties.Controls.Add(Me.Label2)
        Me.grpResourceProperties.Controls.Add(Me.lstCategories)
        Me.grpResourceProperties.Controls.Add(Me.Label1)
        Me.grpResourceProperties.Location = New System.Drawing.Point(19, 290)
        Me.grpResourceProperties.Name = "grpResourceProperties"
        Me.grpResourceProperties.Size = New System.Drawing.Size(427, 217)
        Me.grpResourceProperties.TabIndex = 4
        Me.grpResourceProperties.TabStop = False
        Me.grpResourceProperties.Text = "Resource properties"
        '
        'txtTags
        '
        Me.txtTags.Location = New System.Drawing.Point(170, 139)
        Me.txtTags.Multiline = True
        Me.txtTags.Name = "txtTags"
        Me.txtTags.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTags.Size = New System.Drawing.Size(120, 66)
        Me.txtTags.TabIndex = 11
        '
        'txtAuthors
        '
        Me.txtAuthors.Location = New System.Drawing.Point(296, 139)
        Me.txtAuthors.Multiline = True
        Me.txtAuthors.Name = "txtAuthors"
        Me.txtAuthors.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAuthors.Size = New System.Drawing.Size(120, 66)
        Me.txtAuthors.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(308, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Icon"
        '
        'cmbPart
        '
        Me.cmbPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPart.FormattingEnabled = True
        Me.cmbPart.Location = New System.Drawing.Point(170, 85)
        Me.cmbPart.Name = "cmbPart"
        Me.cmbPart.Size = New System.Drawing.Size(120, 21)
        Me.cmbPart.TabIndex = 9
        '
        'picIcon
        '
        Me.picIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picIcon.Location = New System.Drawing.Point(342, 69)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(64, 64)
        Me.picIcon.TabIndex = 2
        Me.picIcon.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(167, 69)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Part"
        '
        'txtResourceName
        '
        Me.txtResourceName.Location = New System.Drawing.Point(170, 36)
        Me.txtResourceName.Name = "txtResourceName"
        Me.txtResourceName.Size = New System.Drawing.Size(246, 20)
        Me.txtResourceName.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(167, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(167, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Tags"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(293, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Authors"
        '
        'lstCategories
        '
        Me.lstCategories.FormattingEnabled = True
        Me.lstCategories.Location = New System.Drawing.Point(14, 36)
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.Size = New System.Drawing.Size(147, 169)
        Me.lstCategories.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Categories"
        '
        'lsvResourceList
        '
        Me.lsvResourceList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsvResourceList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colCategories, Me.colPart, Me.colAuthors, Me.colTags})
        Me.lsvResourceList.FullRowSelect = True
        Me.lsvResourceList.GridLines = True
        Me.lsvResourceList.HideSelection = False
        Me.lsvResourceList.Location = New System.Drawing.Point(19, 41)
        Me.lsvResourceList.Name = "lsvResourceList"
        Me.lsvResourceList.Size = New System.Drawing.Size(427, 210)
        Me.lsvResourceList.TabIndex = 1
        Me.lsvResourceList.UseCompatibleStateImageBehavior = False
        Me.lsvResourceList.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 69
        '
        'colCategories
        '
        Me.colCategories.Text = "Categories"
        Me.colCategories.Width = 74
        '
        'colPart
        '
        Me.colPart.Text = "Part"
        Me.colPart.Width = 54
        '
        'colAuthors
        '
        Me.colAuthors.Text = "Authors"
        Me.colAuthors.Width = 65
        '
        'colTags
        '
        Me.colTags.Text = "Tags"
        '
        'grpFiles
        '
        Me.grpFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFiles.Controls.Add(Me.GroupBox3)
        Me.grpFiles.Controls.Add(Me.btnRemoveFile)
        Me.grpFiles.Controls.Add(Me.btnNewFile)
        Me.grpFiles.Controls.Add(Me.btnFileDown)
        Me.grpFiles.Controls.Add(Me.btnFileUp)
        Me.grpFiles.Controls.Add(Me.pnlPreview)
        Me.grpFiles.Controls.Add(Me.lsvFileList)
        Me.grpFiles.Location = New System.Drawing.Point(3, 3)
        Me.grpFiles.Name = "grpFiles"
        Me.grpFiles.Size = New System.Drawing.Size(526, 516)
        Me.grpFiles.TabIndex = 1
        Me.grpFiles.TabStop = False
        Me.grpFiles.Text = "Files"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.lstMaskColor)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.cmbFileTemplate)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.cmbFileLayer)
        Me.GroupBox3.Controls.Add(Me.chkMaskFile)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Location = New System.Drawing.Point(345, 7)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(175, 287)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "File properties"
        '
        'lstMaskColor
        '
        Me.lstMaskColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstMaskColor.Enabled = False
        Me.lstMaskColor.HideSelection = False
        Me.lstMaskColor.Location = New System.Drawing.Point(11, 151)
        Me.lstMaskColor.MultiSelect = False
        Me.lstMaskColor.Name = "lstMaskColor"
        Me.lstMaskColor.Size = New System.Drawing.Size(154, 130)
        Me.lstMaskColor.SmallImageList = Me.imlMask
        Me.lstMaskColor.TabIndex = 19
        Me.lstMaskColor.UseCompatibleStateImageBehavior = False
        Me.lstMaskColor.View = System.Windows.Forms.View.SmallIcon
        '
        'imlMask
        '
        Me.imlMask.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlMask.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlMask.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(5, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(51, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Template"
        '
        'cmbFileTemplate
        '
        Me.cmbFileTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileTemplate.Enabled = False
        Me.cmbFileTemplate.FormattingEnabled = True
        Me.cmbFileTemplate.Location = New System.Drawing.Point(11, 35)
        Me.cmbFileTemplate.Name = "cmbFileTemplate"
        Me.cmbFileTemplate.Size = New System.Drawing.Size(154, 21)
        Me.cmbFileTemplate.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 64)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Layer"
        '
        'cmbFileLayer
        '
        Me.cmbFileLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileLayer.Enabled = False
        Me.cmbFileLayer.FormattingEnabled = True
        Me.cmbFileLayer.Location = New System.Drawing.Point(11, 82)
        Me.cmbFileLayer.Name = "cmbFileLayer"
        Me.cmbFileLayer.Size = New System.Drawing.Size(154, 21)
        Me.cmbFileLayer.TabIndex = 16
        '
        'chkMaskFile
        '
        Me.chkMaskFile.AutoSize = True
        Me.chkMaskFile.Enabled = False
        Me.chkMaskFile.Location = New System.Drawing.Point(11, 109)
        Me.chkMaskFile.Name = "chkMaskFile"
        Me.chkMaskFile.Size = New System.Drawing.Size(68, 17)
        Me.chkMaskFile.TabIndex = 17
        Me.chkMaskFile.Text = "Mask file"
        Me.chkMaskFile.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 135)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 13)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "MaskColor"
        '
        'btnRemoveFile
        '
        Me.btnRemoveFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveFile.Enabled = False
        Me.btnRemoveFile.Location = New System.Drawing.Point(308, 267)
        Me.btnRemoveFile.Name = "btnRemoveFile"
        Me.btnRemoveFile.Size = New System.Drawing.Size(31, 27)
        Me.btnRemoveFile.TabIndex = 25
        Me.btnRemoveFile.Text = "x"
        Me.btnRemoveFile.UseVisualStyleBackColor = True
        '
        'btnNewFile
        '
        Me.btnNewFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewFile.Enabled = False
        Me.btnNewFile.Location = New System.Drawing.Point(308, 21)
        Me.btnNewFile.Name = "btnNewFile"
        Me.btnNewFile.Size = New System.Drawing.Size(31, 27)
        Me.btnNewFile.TabIndex = 24
        Me.btnNewFile.Text = "+"
        Me.btnNewFile.UseVisualStyleBackColor = True
        '
        'btnFileDown
        '
        Me.btnFileDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFileDown.Enabled = False
        Me.btnFileDown.Location = New System.Drawing.Point(308, 158)
        Me.btnFileDown.Name = "btnFileDown"
        Me.btnFileDown.Size = New System.Drawing.Size(31, 27)
        Me.btnFileDown.TabIndex = 23
        Me.btnFileDown.Text = "↓"
        Me.btnFileDown.UseVisualStyleBackColor = True
        '
        'btnFileUp
        '
        Me.btnFileUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFileUp.Enabled = False
        Me.btnFileUp.Location = New System.Drawing.Point(308, 128)
        Me.btnFileUp.Name = "btnFileUp"
        Me.btnFileUp.Size = New System.Drawing.Size(31, 27)
        Me.btnFileUp.TabIndex = 22
        Me.btnFileUp.Text = "↑"
        Me.btnFileUp.UseVisualStyleBackColor = True
        '
        'pnlPreview
        '
        Me.pnlPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPreview.AutoScroll = True
        Me.pnlPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPreview.Controls.Add(Me.picPreview)
        Me.pnlPreview.Location = New System.Drawing.Point(9, 320)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(504, 186)
        Me.pnlPreview.TabIndex = 20
        '
        'picPreview
        '
        Me.picPreview.Location = New System.Drawing.Point(0, 0)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(175, 165)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'lsvFileList
        '
        Me.lsvFileList.AllowDrop = True
        Me.lsvFileList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsvFileList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lsvFileList.FullRowSelect = True
        Me.lsvFileList.GridLines = True
        Me.lsvFileList.HideSelection = False
        Me.lsvFileList.Location = New System.Drawing.Point(6, 19)
        Me.lsvFileList.Name = "lsvFileList"
        Me.lsvFileList.ShowItemToolTips = True
        Me.lsvFileList.Size = New System.Drawing.Size(296, 275)
        Me.lsvFileList.TabIndex = 2
        Me.lsvFileList.UseCompatibleStateImageBehavior = False
        Me.lsvFileList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Template"
        Me.ColumnHeader1.Width = 69
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Layer"
        Me.ColumnHeader2.Width = 74
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Type"
        Me.ColumnHeader3.Width = 54
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Mask Color"
        Me.ColumnHeader4.Width = 65
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(14, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(979, 51)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 48)
        Me.SplitContainer1.MinimumSize = New System.Drawing.Size(920, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1MinSize = 465
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grpFiles)
        Me.SplitContainer1.Panel2MinSize = 445
        Me.SplitContainer1.Size = New System.Drawing.Size(1007, 534)
        Me.SplitContainer1.SplitterDistance = 465
        Me.SplitContainer1.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(893, 659)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 27)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(763, 659)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(124, 27)
        Me.btnApply.TabIndex = 11
        Me.btnApply.Text = "&Apply and Close"
        Me.btnApply.UseVisualStyleBackColor = True
        Me.btnApply.Visible = False
        '
        'timTrick
        '
        Me.timTrick.Interval = 200
        '
        'rtfWarnings
        '
        Me.rtfWarnings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtfWarnings.BackColor = System.Drawing.SystemColors.Window
        Me.rtfWarnings.Location = New System.Drawing.Point(12, 592)
        Me.rtfWarnings.Name = "rtfWarnings"
        Me.rtfWarnings.ReadOnly = True
        Me.rtfWarnings.Size = New System.Drawing.Size(984, 61)
        Me.rtfWarnings.TabIndex = 14
        Me.rtfWarnings.Text = ""
        '
        'frmResources
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 696)
        Me.Controls.Add(Me.rtfWarnings)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label8)
        Me.MinimumSize = New System.Drawing.Size(920, 600)
        Me.Name = "frmResources"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Resources"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpResourceProperties.ResumeLayout(False)
        Me.grpResourceProperties.PerformLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFiles.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlPreview.PerformLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lsvResourceList As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCategories As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPart As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAuthors As System.Windows.Forms.ColumnHeader
    Friend WithEvents grpFiles As System.Windows.Forms.GroupBox
    Friend WithEvents grpResourceProperties As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbPart As System.Windows.Forms.ComboBox
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtResourceName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstCategories As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbFilterTag As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilterAuthor As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilterPart As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilterCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnRemoveResource As System.Windows.Forms.Button
    Friend WithEvents btnNewResource As System.Windows.Forms.Button
    Friend WithEvents colTags As System.Windows.Forms.ColumnHeader
    Friend WithEvents lsvFileList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbFileLayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbFileTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents lstMaskColor As System.Windows.Forms.ListView
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkMaskFile As System.Windows.Forms.CheckBox
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents imlMask As System.Windows.Forms.ImageList
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents txtTags As System.Windows.Forms.TextBox
    Friend WithEvents txtAuthors As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemoveFile As System.Windows.Forms.Button
    Friend WithEvents btnNewFile As System.Windows.Forms.Button
    Friend WithEvents btnFileDown As System.Windows.Forms.Button
    Friend WithEvents btnFileUp As System.Windows.Forms.Button
    Friend WithEvents chkFilterNewResources As System.Windows.Forms.CheckBox
    Friend WithEvents timTrick As System.Windows.Forms.Timer
    Friend WithEvents rtfWarnings As System.Windows.Forms.RichTextBox
    Friend WithEvents btnDuplicateResource As Button
End Class
