<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmTemplates
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTemplates))
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDuplicateTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtWarnings = New System.Windows.Forms.TextBox()
        Me.cmbTemplates = New System.Windows.Forms.ComboBox()
        Me.grpSets = New System.Windows.Forms.GroupBox()
        Me.txtNY = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtNX = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.grpEditorPlacement = New System.Windows.Forms.GroupBox()
        Me.txtY = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtX = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.grpTemplateProperties = New System.Windows.Forms.GroupBox()
        Me.optColorFiles = New System.Windows.Forms.RadioButton()
        Me.optColorMask = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.grpDrawingOrder = New System.Windows.Forms.GroupBox()
        Me.btnRemoveLayer = New System.Windows.Forms.Button()
        Me.btnNewLayer = New System.Windows.Forms.Button()
        Me.btnLayerDown = New System.Windows.Forms.Button()
        Me.btnLayerUp = New System.Windows.Forms.Button()
        Me.cmbAssociatedPart = New System.Windows.Forms.ComboBox()
        Me.txtLayerKey = New System.Windows.Forms.TextBox()
        Me.txtLayerDescription = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lstDrawingOrder = New System.Windows.Forms.ListBox()
        Me.chkDisplayRemoved = New System.Windows.Forms.CheckBox()
        Me.picTemplateProperties = New System.Windows.Forms.PictureBox()
        Me.mnuContext.SuspendLayout()
        Me.grpSets.SuspendLayout()
        Me.grpEditorPlacement.SuspendLayout()
        Me.grpTemplateProperties.SuspendLayout()
        Me.grpDrawingOrder.SuspendLayout()
        CType(Me.picTemplateProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewTemplate, Me.mnuDuplicateTemplate, Me.mnuDeleteTemplate})
        Me.mnuContext.Name = "mnuContext"
        Me.mnuContext.Size = New System.Drawing.Size(193, 70)
        '
        'mnuNewTemplate
        '
        Me.mnuNewTemplate.Name = "mnuNewTemplate"
        Me.mnuNewTemplate.Size = New System.Drawing.Size(192, 22)
        Me.mnuNewTemplate.Text = "Create a &new template"
        '
        'mnuDuplicateTemplate
        '
        Me.mnuDuplicateTemplate.Name = "mnuDuplicateTemplate"
        Me.mnuDuplicateTemplate.Size = New System.Drawing.Size(192, 22)
        Me.mnuDuplicateTemplate.Text = "&Duplicate template"
        '
        'mnuDeleteTemplate
        '
        Me.mnuDeleteTemplate.Name = "mnuDeleteTemplate"
        Me.mnuDeleteTemplate.Size = New System.Drawing.Size(192, 22)
        Me.mnuDeleteTemplate.Text = "&Remove template"
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.Location = New System.Drawing.Point(685, 533)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(110, 29)
        Me.btnDone.TabIndex = 1
        Me.btnDone.Text = "&Apply and Close"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(814, 533)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(110, 29)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(4, 423)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(52, 13)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "Warnings"
        '
        'txtWarnings
        '
        Me.txtWarnings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWarnings.BackColor = System.Drawing.SystemColors.Window
        Me.txtWarnings.Location = New System.Drawing.Point(16, 439)
        Me.txtWarnings.Multiline = True
        Me.txtWarnings.Name = "txtWarnings"
        Me.txtWarnings.ReadOnly = True
        Me.txtWarnings.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtWarnings.Size = New System.Drawing.Size(694, 88)
        Me.txtWarnings.TabIndex = 17
        '
        'cmbTemplates
        '
        Me.cmbTemplates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTemplates.FormattingEnabled = True
        Me.cmbTemplates.Location = New System.Drawing.Point(475, 56)
        Me.cmbTemplates.Name = "cmbTemplates"
        Me.cmbTemplates.Size = New System.Drawing.Size(235, 21)
        Me.cmbTemplates.TabIndex = 22
        '
        'grpSets
        '
        Me.grpSets.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSets.Controls.Add(Me.txtNY)
        Me.grpSets.Controls.Add(Me.Label8)
        Me.grpSets.Controls.Add(Me.txtNX)
        Me.grpSets.Controls.Add(Me.Label9)
        Me.grpSets.Location = New System.Drawing.Point(471, 306)
        Me.grpSets.Name = "grpSets"
        Me.grpSets.Size = New System.Drawing.Size(238, 82)
        Me.grpSets.TabIndex = 21
        Me.grpSets.TabStop = False
        Me.grpSets.Text = "Sets per exported sheet"
        '
        'txtNY
        '
        Me.txtNY.Location = New System.Drawing.Point(78, 50)
        Me.txtNY.MaxLength = 2
        Me.txtNY.Name = "txtNY"
        Me.txtNY.Size = New System.Drawing.Size(51, 20)
        Me.txtNY.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(30, 55)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(42, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Vertical"
        '
        'txtNX
        '
        Me.txtNX.Location = New System.Drawing.Point(78, 24)
        Me.txtNX.MaxLength = 2
        Me.txtNX.Name = "txtNX"
        Me.txtNX.Size = New System.Drawing.Size(51, 20)
        Me.txtNX.TabIndex = 11
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 27)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(54, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Horizontal"
        '
        'grpEditorPlacement
        '
        Me.grpEditorPlacement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpEditorPlacement.Controls.Add(Me.txtY)
        Me.grpEditorPlacement.Controls.Add(Me.Label7)
        Me.grpEditorPlacement.Controls.Add(Me.txtX)
        Me.grpEditorPlacement.Controls.Add(Me.Label6)
        Me.grpEditorPlacement.Location = New System.Drawing.Point(471, 227)
        Me.grpEditorPlacement.Name = "grpEditorPlacement"
        Me.grpEditorPlacement.Size = New System.Drawing.Size(238, 73)
        Me.grpEditorPlacement.TabIndex = 20
        Me.grpEditorPlacement.TabStop = False
        Me.grpEditorPlacement.Text = "Editor placement"
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(79, 47)
        Me.txtY.MaxLength = 4
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(104, 20)
        Me.txtY.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(56, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(14, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Y"
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(79, 23)
        Me.txtX.MaxLength = 4
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(104, 20)
        Me.txtX.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(56, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "X"
        '
        'grpTemplateProperties
        '
        Me.grpTemplateProperties.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTemplateProperties.Controls.Add(Me.optColorFiles)
        Me.grpTemplateProperties.Controls.Add(Me.optColorMask)
        Me.grpTemplateProperties.Controls.Add(Me.Label5)
        Me.grpTemplateProperties.Controls.Add(Me.Label4)
        Me.grpTemplateProperties.Controls.Add(Me.txtHeight)
        Me.grpTemplateProperties.Controls.Add(Me.txtWidth)
        Me.grpTemplateProperties.Controls.Add(Me.Label3)
        Me.grpTemplateProperties.Controls.Add(Me.txtKey)
        Me.grpTemplateProperties.Controls.Add(Me.Label2)
        Me.grpTemplateProperties.Controls.Add(Me.Label1)
        Me.grpTemplateProperties.Controls.Add(Me.txtName)
        Me.grpTemplateProperties.Location = New System.Drawing.Point(471, 83)
        Me.grpTemplateProperties.Name = "grpTemplateProperties"
        Me.grpTemplateProperties.Size = New System.Drawing.Size(239, 138)
        Me.grpTemplateProperties.TabIndex = 19
        Me.grpTemplateProperties.TabStop = False
        Me.grpTemplateProperties.Text = "Template Properties"
        '
        'optColorFiles
        '
        Me.optColorFiles.AutoSize = True
        Me.optColorFiles.Location = New System.Drawing.Point(136, 112)
        Me.optColorFiles.Name = "optColorFiles"
        Me.optColorFiles.Size = New System.Drawing.Size(62, 17)
        Me.optColorFiles.TabIndex = 10
        Me.optColorFiles.TabStop = True
        Me.optColorFiles.Text = "Subfiles"
        Me.optColorFiles.UseVisualStyleBackColor = True
        '
        'optColorMask
        '
        Me.optColorMask.AutoSize = True
        Me.optColorMask.Location = New System.Drawing.Point(79, 112)
        Me.optColorMask.Name = "optColorMask"
        Me.optColorMask.Size = New System.Drawing.Size(51, 17)
        Me.optColorMask.TabIndex = 9
        Me.optColorMask.TabStop = True
        Me.optColorMask.Text = "Mask"
        Me.optColorMask.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 114)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Color Type"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(150, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "×"
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(169, 80)
        Me.txtHeight.MaxLength = 4
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(64, 20)
        Me.txtHeight.TabIndex = 6
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(79, 80)
        Me.txtWidth.MaxLength = 4
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(64, 20)
        Me.txtWidth.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Dimensions"
        '
        'txtKey
        '
        Me.txtKey.Location = New System.Drawing.Point(79, 54)
        Me.txtKey.MaxLength = 50
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(154, 20)
        Me.txtKey.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(48, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Key"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(38, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(79, 28)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(154, 20)
        Me.txtName.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(20, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(909, 47)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'grpDrawingOrder
        '
        Me.grpDrawingOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDrawingOrder.Controls.Add(Me.btnRemoveLayer)
        Me.grpDrawingOrder.Controls.Add(Me.btnNewLayer)
        Me.grpDrawingOrder.Controls.Add(Me.btnLayerDown)
        Me.grpDrawingOrder.Controls.Add(Me.btnLayerUp)
        Me.grpDrawingOrder.Controls.Add(Me.cmbAssociatedPart)
        Me.grpDrawingOrder.Controls.Add(Me.txtLayerKey)
        Me.grpDrawingOrder.Controls.Add(Me.txtLayerDescription)
        Me.grpDrawingOrder.Controls.Add(Me.Label14)
        Me.grpDrawingOrder.Controls.Add(Me.Label13)
        Me.grpDrawingOrder.Controls.Add(Me.Label12)
        Me.grpDrawingOrder.Controls.Add(Me.lstDrawingOrder)
        Me.grpDrawingOrder.Location = New System.Drawing.Point(719, 50)
        Me.grpDrawingOrder.Name = "grpDrawingOrder"
        Me.grpDrawingOrder.Size = New System.Drawing.Size(204, 477)
        Me.grpDrawingOrder.TabIndex = 24
        Me.grpDrawingOrder.TabStop = False
        Me.grpDrawingOrder.Text = "Drawing order"
        '
        'btnRemoveLayer
        '
        Me.btnRemoveLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveLayer.Enabled = False
        Me.btnRemoveLayer.Location = New System.Drawing.Point(167, 294)
        Me.btnRemoveLayer.Name = "btnRemoveLayer"
        Me.btnRemoveLayer.Size = New System.Drawing.Size(31, 27)
        Me.btnRemoveLayer.TabIndex = 17
        Me.btnRemoveLayer.Text = "x"
        Me.btnRemoveLayer.UseVisualStyleBackColor = True
        '
        'btnNewLayer
        '
        Me.btnNewLayer.Enabled = False
        Me.btnNewLayer.Location = New System.Drawing.Point(166, 19)
        Me.btnNewLayer.Name = "btnNewLayer"
        Me.btnNewLayer.Size = New System.Drawing.Size(31, 27)
        Me.btnNewLayer.TabIndex = 16
        Me.btnNewLayer.Text = "+"
        Me.btnNewLayer.UseVisualStyleBackColor = True
        '
        'btnLayerDown
        '
        Me.btnLayerDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLayerDown.Enabled = False
        Me.btnLayerDown.Location = New System.Drawing.Point(166, 178)
        Me.btnLayerDown.Name = "btnLayerDown"
        Me.btnLayerDown.Size = New System.Drawing.Size(31, 27)
        Me.btnLayerDown.TabIndex = 15
        Me.btnLayerDown.Text = "↓"
        Me.btnLayerDown.UseVisualStyleBackColor = True
        '
        'btnLayerUp
        '
        Me.btnLayerUp.Enabled = False
        Me.btnLayerUp.Location = New System.Drawing.Point(166, 133)
        Me.btnLayerUp.Name = "btnLayerUp"
        Me.btnLayerUp.Size = New System.Drawing.Size(31, 27)
        Me.btnLayerUp.TabIndex = 14
        Me.btnLayerUp.Text = "↑"
        Me.btnLayerUp.UseVisualStyleBackColor = True
        '
        'cmbAssociatedPart
        '
        Me.cmbAssociatedPart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAssociatedPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAssociatedPart.FormattingEnabled = True
        Me.cmbAssociatedPart.Location = New System.Drawing.Point(75, 363)
        Me.cmbAssociatedPart.Name = "cmbAssociatedPart"
        Me.cmbAssociatedPart.Size = New System.Drawing.Size(116, 21)
        Me.cmbAssociatedPart.TabIndex = 6
        '
        'txtLayerKey
        '
        Me.txtLayerKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLayerKey.Location = New System.Drawing.Point(74, 335)
        Me.txtLayerKey.MaxLength = 50
        Me.txtLayerKey.Name = "txtLayerKey"
        Me.txtLayerKey.Size = New System.Drawing.Size(118, 20)
        Me.txtLayerKey.TabIndex = 5
        '
        'txtLayerDescription
        '
        Me.txtLayerDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLayerDescription.Location = New System.Drawing.Point(13, 408)
        Me.txtLayerDescription.MaxLength = 200
        Me.txtLayerDescription.Multiline = True
        Me.txtLayerDescription.Name = "txtLayerDescription"
        Me.txtLayerDescription.Size = New System.Drawing.Size(179, 58)
        Me.txtLayerDescription.TabIndex = 4
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(16, 366)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(26, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Part"
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(16, 338)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(35, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Name"
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(16, 389)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Description"
        '
        'lstDrawingOrder
        '
        Me.lstDrawingOrder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstDrawingOrder.FormattingEnabled = True
        Me.lstDrawingOrder.Location = New System.Drawing.Point(11, 18)
        Me.lstDrawingOrder.Name = "lstDrawingOrder"
        Me.lstDrawingOrder.Size = New System.Drawing.Size(149, 303)
        Me.lstDrawingOrder.TabIndex = 0
        '
        'chkDisplayRemoved
        '
        Me.chkDisplayRemoved.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDisplayRemoved.AutoSize = True
        Me.chkDisplayRemoved.Checked = True
        Me.chkDisplayRemoved.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDisplayRemoved.Location = New System.Drawing.Point(462, 403)
        Me.chkDisplayRemoved.Name = "chkDisplayRemoved"
        Me.chkDisplayRemoved.Size = New System.Drawing.Size(152, 17)
        Me.chkDisplayRemoved.TabIndex = 25
        Me.chkDisplayRemoved.Text = "Display removed templates"
        Me.chkDisplayRemoved.UseVisualStyleBackColor = True
        '
        'picTemplateProperties
        '
        Me.picTemplateProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picTemplateProperties.BackColor = System.Drawing.SystemColors.Window
        Me.picTemplateProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTemplateProperties.Location = New System.Drawing.Point(16, 53)
        Me.picTemplateProperties.Name = "picTemplateProperties"
        Me.picTemplateProperties.Size = New System.Drawing.Size(436, 367)
        Me.picTemplateProperties.TabIndex = 18
        Me.picTemplateProperties.TabStop = False
        '
        'frmTemplates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(941, 567)
        Me.Controls.Add(Me.chkDisplayRemoved)
        Me.Controls.Add(Me.grpDrawingOrder)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmbTemplates)
        Me.Controls.Add(Me.grpSets)
        Me.Controls.Add(Me.grpEditorPlacement)
        Me.Controls.Add(Me.grpTemplateProperties)
        Me.Controls.Add(Me.picTemplateProperties)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtWarnings)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDone)
        Me.MinimumSize = New System.Drawing.Size(950, 600)
        Me.Name = "frmTemplates"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Templates "
        Me.mnuContext.ResumeLayout(False)
        Me.grpSets.ResumeLayout(False)
        Me.grpSets.PerformLayout()
        Me.grpEditorPlacement.ResumeLayout(False)
        Me.grpEditorPlacement.PerformLayout()
        Me.grpTemplateProperties.ResumeLayout(False)
        Me.grpTemplateProperties.PerformLayout()
        Me.grpDrawingOrder.ResumeLayout(False)
        Me.grpDrawingOrder.PerformLayout()
        CType(Me.picTemplateProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuContext As ContextMenuStrip
    Friend WithEvents mnuNewTemplate As ToolStripMenuItem
    Friend WithEvents mnuDeleteTemplate As ToolStripMenuItem
    Friend WithEvents btnDone As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents txtWarnings As TextBox
    Friend WithEvents cmbTemplates As ComboBox
    Friend WithEvents grpSets As GroupBox
    Friend WithEvents txtNY As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtNX As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents grpEditorPlacement As GroupBox
    Friend WithEvents txtY As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtX As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents grpTemplateProperties As GroupBox
    Friend WithEvents optColorFiles As RadioButton
    Friend WithEvents optColorMask As RadioButton
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtHeight As TextBox
    Friend WithEvents txtWidth As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtKey As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents picTemplateProperties As PictureBox
    Friend WithEvents Label10 As Label
    Friend WithEvents grpDrawingOrder As GroupBox
    Friend WithEvents lstDrawingOrder As ListBox
    Friend WithEvents cmbAssociatedPart As ComboBox
    Friend WithEvents txtLayerKey As TextBox
    Friend WithEvents txtLayerDescription As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents mnuDuplicateTemplate As ToolStripMenuItem
    Friend WithEvents btnRemoveLayer As Button
    Friend WithEvents btnNewLayer As Button
    Friend WithEvents btnLayerDown As Button
    Friend WithEvents btnLayerUp As Button
    Friend WithEvents chkDisplayRemoved As CheckBox
End Class
