<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGradientColors
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGradientColors))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnDuplicateGradient = New System.Windows.Forms.Button()
        Me.btnExportGradients = New System.Windows.Forms.Button()
        Me.btnImportGradients = New System.Windows.Forms.Button()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnRemoveGradient = New System.Windows.Forms.Button()
        Me.btnNewGradient = New System.Windows.Forms.Button()
        Me.btnEditGradientName = New System.Windows.Forms.Button()
        Me.txtGradientName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnGradientDown = New System.Windows.Forms.Button()
        Me.btnGradientUp = New System.Windows.Forms.Button()
        Me.lstGradientColors = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.imlGradients = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnRemoveCategory = New System.Windows.Forms.Button()
        Me.btnNewCategory = New System.Windows.Forms.Button()
        Me.btnCategoryDown = New System.Windows.Forms.Button()
        Me.btnCategoryUp = New System.Windows.Forms.Button()
        Me.btnEditCategoryName = New System.Windows.Forms.Button()
        Me.txtCategoryName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstGradientCategories = New System.Windows.Forms.ListBox()
        Me.grpGradientProperties = New System.Windows.Forms.GroupBox()
        Me.btnAddSubdivisions = New System.Windows.Forms.Button()
        Me.btnSliderLocationEdit = New System.Windows.Forms.Button()
        Me.txtSliderLocation = New System.Windows.Forms.TextBox()
        Me.lblSliderLocation = New System.Windows.Forms.Label()
        Me.pnlSliders = New System.Windows.Forms.Panel()
        Me.lblGradientProperties = New System.Windows.Forms.Label()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.picGradient = New System.Windows.Forms.PictureBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblColorWarning = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpGradientProperties.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGradient, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnDuplicateGradient)
        Me.GroupBox1.Controls.Add(Me.btnExportGradients)
        Me.GroupBox1.Controls.Add(Me.btnImportGradients)
        Me.GroupBox1.Controls.Add(Me.cmbCategory)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.btnRemoveGradient)
        Me.GroupBox1.Controls.Add(Me.btnNewGradient)
        Me.GroupBox1.Controls.Add(Me.btnEditGradientName)
        Me.GroupBox1.Controls.Add(Me.txtGradientName)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.btnGradientDown)
        Me.GroupBox1.Controls.Add(Me.btnGradientUp)
        Me.GroupBox1.Controls.Add(Me.lstGradientColors)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 62)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(451, 280)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Gradient list"
        '
        'btnDuplicateGradient
        '
        Me.btnDuplicateGradient.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDuplicateGradient.Enabled = False
        Me.btnDuplicateGradient.Location = New System.Drawing.Point(316, 165)
        Me.btnDuplicateGradient.Name = "btnDuplicateGradient"
        Me.btnDuplicateGradient.Size = New System.Drawing.Size(127, 31)
        Me.btnDuplicateGradient.TabIndex = 24
        Me.btnDuplicateGradient.Text = "Duplicate gradient"
        Me.btnDuplicateGradient.UseVisualStyleBackColor = True
        '
        'btnExportGradients
        '
        Me.btnExportGradients.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportGradients.Location = New System.Drawing.Point(177, 242)
        Me.btnExportGradients.Name = "btnExportGradients"
        Me.btnExportGradients.Size = New System.Drawing.Size(130, 31)
        Me.btnExportGradients.TabIndex = 23
        Me.btnExportGradients.Text = "Export gradients..."
        Me.btnExportGradients.UseVisualStyleBackColor = True
        '
        'btnImportGradients
        '
        Me.btnImportGradients.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportGradients.Location = New System.Drawing.Point(47, 242)
        Me.btnImportGradients.Name = "btnImportGradients"
        Me.btnImportGradients.Size = New System.Drawing.Size(124, 31)
        Me.btnImportGradients.TabIndex = 21
        Me.btnImportGradients.Text = "Import gradient file..."
        Me.btnImportGradients.UseVisualStyleBackColor = True
        '
        'cmbCategory
        '
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(315, 101)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(130, 21)
        Me.cmbCategory.TabIndex = 20
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(313, 85)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Category"
        '
        'btnRemoveGradient
        '
        Me.btnRemoveGradient.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveGradient.Enabled = False
        Me.btnRemoveGradient.Location = New System.Drawing.Point(320, 239)
        Me.btnRemoveGradient.Name = "btnRemoveGradient"
        Me.btnRemoveGradient.Size = New System.Drawing.Size(123, 31)
        Me.btnRemoveGradient.TabIndex = 18
        Me.btnRemoveGradient.Text = "Remove gradient"
        Me.btnRemoveGradient.UseVisualStyleBackColor = True
        '
        'btnNewGradient
        '
        Me.btnNewGradient.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewGradient.Location = New System.Drawing.Point(316, 128)
        Me.btnNewGradient.Name = "btnNewGradient"
        Me.btnNewGradient.Size = New System.Drawing.Size(127, 31)
        Me.btnNewGradient.TabIndex = 17
        Me.btnNewGradient.Text = "New gradient..."
        Me.btnNewGradient.UseVisualStyleBackColor = True
        '
        'btnEditGradientName
        '
        Me.btnEditGradientName.Enabled = False
        Me.btnEditGradientName.Location = New System.Drawing.Point(328, 61)
        Me.btnEditGradientName.Name = "btnEditGradientName"
        Me.btnEditGradientName.Size = New System.Drawing.Size(102, 22)
        Me.btnEditGradientName.TabIndex = 16
        Me.btnEditGradientName.Text = "Edit name"
        Me.btnEditGradientName.UseVisualStyleBackColor = True
        '
        'txtGradientName
        '
        Me.txtGradientName.Enabled = False
        Me.txtGradientName.Location = New System.Drawing.Point(313, 35)
        Me.txtGradientName.Name = "txtGradientName"
        Me.txtGradientName.Size = New System.Drawing.Size(132, 20)
        Me.txtGradientName.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(313, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Name"
        '
        'btnGradientDown
        '
        Me.btnGradientDown.Enabled = False
        Me.btnGradientDown.Location = New System.Drawing.Point(6, 137)
        Me.btnGradientDown.Name = "btnGradientDown"
        Me.btnGradientDown.Size = New System.Drawing.Size(31, 27)
        Me.btnGradientDown.TabIndex = 13
        Me.btnGradientDown.Text = "↓"
        Me.btnGradientDown.UseVisualStyleBackColor = True
        '
        'btnGradientUp
        '
        Me.btnGradientUp.Enabled = False
        Me.btnGradientUp.Location = New System.Drawing.Point(6, 92)
        Me.btnGradientUp.Name = "btnGradientUp"
        Me.btnGradientUp.Size = New System.Drawing.Size(31, 27)
        Me.btnGradientUp.TabIndex = 10
        Me.btnGradientUp.Text = "↑"
        Me.btnGradientUp.UseVisualStyleBackColor = True
        '
        'lstGradientColors
        '
        Me.lstGradientColors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstGradientColors.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lstGradientColors.FullRowSelect = True
        Me.lstGradientColors.GridLines = True
        Me.lstGradientColors.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstGradientColors.HideSelection = False
        Me.lstGradientColors.LabelWrap = False
        Me.lstGradientColors.Location = New System.Drawing.Point(47, 19)
        Me.lstGradientColors.MultiSelect = False
        Me.lstGradientColors.Name = "lstGradientColors"
        Me.lstGradientColors.Size = New System.Drawing.Size(260, 218)
        Me.lstGradientColors.SmallImageList = Me.imlGradients
        Me.lstGradientColors.TabIndex = 3
        Me.lstGradientColors.UseCompatibleStateImageBehavior = False
        Me.lstGradientColors.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Mask"
        Me.ColumnHeader1.Width = 159
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Category"
        Me.ColumnHeader2.Width = 75
        '
        'imlGradients
        '
        Me.imlGradients.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlGradients.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlGradients.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnRemoveCategory)
        Me.GroupBox2.Controls.Add(Me.btnNewCategory)
        Me.GroupBox2.Controls.Add(Me.btnCategoryDown)
        Me.GroupBox2.Controls.Add(Me.btnCategoryUp)
        Me.GroupBox2.Controls.Add(Me.btnEditCategoryName)
        Me.GroupBox2.Controls.Add(Me.txtCategoryName)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.lstGradientCategories)
        Me.GroupBox2.Location = New System.Drawing.Point(467, 62)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(343, 280)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Gradient categories"
        '
        'btnRemoveCategory
        '
        Me.btnRemoveCategory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveCategory.Enabled = False
        Me.btnRemoveCategory.Location = New System.Drawing.Point(208, 239)
        Me.btnRemoveCategory.Name = "btnRemoveCategory"
        Me.btnRemoveCategory.Size = New System.Drawing.Size(123, 31)
        Me.btnRemoveCategory.TabIndex = 12
        Me.btnRemoveCategory.Text = "Remove category"
        Me.btnRemoveCategory.UseVisualStyleBackColor = True
        '
        'btnNewCategory
        '
        Me.btnNewCategory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewCategory.Location = New System.Drawing.Point(208, 202)
        Me.btnNewCategory.Name = "btnNewCategory"
        Me.btnNewCategory.Size = New System.Drawing.Size(123, 31)
        Me.btnNewCategory.TabIndex = 11
        Me.btnNewCategory.Text = "New category"
        Me.btnNewCategory.UseVisualStyleBackColor = True
        '
        'btnCategoryDown
        '
        Me.btnCategoryDown.Enabled = False
        Me.btnCategoryDown.Location = New System.Drawing.Point(6, 137)
        Me.btnCategoryDown.Name = "btnCategoryDown"
        Me.btnCategoryDown.Size = New System.Drawing.Size(31, 27)
        Me.btnCategoryDown.TabIndex = 10
        Me.btnCategoryDown.Text = "↓"
        Me.btnCategoryDown.UseVisualStyleBackColor = True
        '
        'btnCategoryUp
        '
        Me.btnCategoryUp.Enabled = False
        Me.btnCategoryUp.Location = New System.Drawing.Point(6, 92)
        Me.btnCategoryUp.Name = "btnCategoryUp"
        Me.btnCategoryUp.Size = New System.Drawing.Size(31, 27)
        Me.btnCategoryUp.TabIndex = 9
        Me.btnCategoryUp.Text = "↑"
        Me.btnCategoryUp.UseVisualStyleBackColor = True
        '
        'btnEditCategoryName
        '
        Me.btnEditCategoryName.Enabled = False
        Me.btnEditCategoryName.Location = New System.Drawing.Point(214, 61)
        Me.btnEditCategoryName.Name = "btnEditCategoryName"
        Me.btnEditCategoryName.Size = New System.Drawing.Size(102, 22)
        Me.btnEditCategoryName.TabIndex = 8
        Me.btnEditCategoryName.Text = "Edit name"
        Me.btnEditCategoryName.UseVisualStyleBackColor = True
        '
        'txtCategoryName
        '
        Me.txtCategoryName.Enabled = False
        Me.txtCategoryName.Location = New System.Drawing.Point(199, 35)
        Me.txtCategoryName.Name = "txtCategoryName"
        Me.txtCategoryName.Size = New System.Drawing.Size(132, 20)
        Me.txtCategoryName.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(199, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Name"
        '
        'lstGradientCategories
        '
        Me.lstGradientCategories.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstGradientCategories.FormattingEnabled = True
        Me.lstGradientCategories.Location = New System.Drawing.Point(43, 19)
        Me.lstGradientCategories.Name = "lstGradientCategories"
        Me.lstGradientCategories.Size = New System.Drawing.Size(150, 251)
        Me.lstGradientCategories.TabIndex = 0
        '
        'grpGradientProperties
        '
        Me.grpGradientProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpGradientProperties.Controls.Add(Me.btnAddSubdivisions)
        Me.grpGradientProperties.Controls.Add(Me.btnSliderLocationEdit)
        Me.grpGradientProperties.Controls.Add(Me.txtSliderLocation)
        Me.grpGradientProperties.Controls.Add(Me.lblSliderLocation)
        Me.grpGradientProperties.Controls.Add(Me.pnlSliders)
        Me.grpGradientProperties.Controls.Add(Me.lblGradientProperties)
        Me.grpGradientProperties.Controls.Add(Me.picPreview)
        Me.grpGradientProperties.Controls.Add(Me.picGradient)
        Me.grpGradientProperties.Location = New System.Drawing.Point(10, 348)
        Me.grpGradientProperties.Name = "grpGradientProperties"
        Me.grpGradientProperties.Size = New System.Drawing.Size(799, 166)
        Me.grpGradientProperties.TabIndex = 2
        Me.grpGradientProperties.TabStop = False
        Me.grpGradientProperties.Text = "Gradient properties"
        '
        'btnAddSubdivisions
        '
        Me.btnAddSubdivisions.Location = New System.Drawing.Point(498, 138)
        Me.btnAddSubdivisions.Name = "btnAddSubdivisions"
        Me.btnAddSubdivisions.Size = New System.Drawing.Size(133, 23)
        Me.btnAddSubdivisions.TabIndex = 9
        Me.btnAddSubdivisions.Text = "Add Subdivisions"
        Me.btnAddSubdivisions.UseVisualStyleBackColor = True
        '
        'btnSliderLocationEdit
        '
        Me.btnSliderLocationEdit.Location = New System.Drawing.Point(192, 135)
        Me.btnSliderLocationEdit.Name = "btnSliderLocationEdit"
        Me.btnSliderLocationEdit.Size = New System.Drawing.Size(53, 22)
        Me.btnSliderLocationEdit.TabIndex = 8
        Me.btnSliderLocationEdit.Text = "Set"
        Me.btnSliderLocationEdit.UseVisualStyleBackColor = True
        '
        'txtSliderLocation
        '
        Me.txtSliderLocation.Location = New System.Drawing.Point(131, 135)
        Me.txtSliderLocation.MaxLength = 3
        Me.txtSliderLocation.Name = "txtSliderLocation"
        Me.txtSliderLocation.Size = New System.Drawing.Size(55, 20)
        Me.txtSliderLocation.TabIndex = 7
        '
        'lblSliderLocation
        '
        Me.lblSliderLocation.AutoSize = True
        Me.lblSliderLocation.Location = New System.Drawing.Point(9, 138)
        Me.lblSliderLocation.Name = "lblSliderLocation"
        Me.lblSliderLocation.Size = New System.Drawing.Size(111, 13)
        Me.lblSliderLocation.TabIndex = 6
        Me.lblSliderLocation.Text = "Color Location (0-255)"
        '
        'pnlSliders
        '
        Me.pnlSliders.Location = New System.Drawing.Point(12, 97)
        Me.pnlSliders.Name = "pnlSliders"
        Me.pnlSliders.Size = New System.Drawing.Size(619, 33)
        Me.pnlSliders.TabIndex = 5
        '
        'lblGradientProperties
        '
        Me.lblGradientProperties.Location = New System.Drawing.Point(14, 19)
        Me.lblGradientProperties.Name = "lblGradientProperties"
        Me.lblGradientProperties.Size = New System.Drawing.Size(610, 41)
        Me.lblGradientProperties.TabIndex = 4
        Me.lblGradientProperties.Text = "Label5"
        '
        'picPreview
        '
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPreview.Image = My.Resources.Resources.preview
        Me.picPreview.Location = New System.Drawing.Point(643, 16)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(144, 144)
        Me.picPreview.TabIndex = 3
        Me.picPreview.TabStop = False
        '
        'picGradient
        '
        Me.picGradient.Location = New System.Drawing.Point(17, 63)
        Me.picGradient.Name = "picGradient"
        Me.picGradient.Size = New System.Drawing.Size(609, 32)
        Me.picGradient.TabIndex = 0
        Me.picGradient.TabStop = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(696, 522)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 27)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(566, 522)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(124, 27)
        Me.btnApply.TabIndex = 9
        Me.btnApply.Text = "&Apply and Close"
        Me.btnApply.UseVisualStyleBackColor = True
        Me.btnApply.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(16, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(796, 52)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'lblColorWarning
        '
        Me.lblColorWarning.AutoSize = True
        Me.lblColorWarning.ForeColor = System.Drawing.Color.Red
        Me.lblColorWarning.Location = New System.Drawing.Point(9, 521)
        Me.lblColorWarning.Name = "lblColorWarning"
        Me.lblColorWarning.Size = New System.Drawing.Size(0, 13)
        Me.lblColorWarning.TabIndex = 12
        '
        'frmGradientColors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(814, 561)
        Me.Controls.Add(Me.lblColorWarning)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.grpGradientProperties)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(830, 32767)
        Me.MinimumSize = New System.Drawing.Size(830, 600)
        Me.Name = "frmGradientColors"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Gradient colors"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpGradientProperties.ResumeLayout(False)
        Me.grpGradientProperties.PerformLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGradient, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents grpGradientProperties As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents lstGradientCategories As System.Windows.Forms.ListBox
    Friend WithEvents btnEditCategoryName As System.Windows.Forms.Button
    Friend WithEvents txtCategoryName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCategoryDown As System.Windows.Forms.Button
    Friend WithEvents btnCategoryUp As System.Windows.Forms.Button
    Friend WithEvents btnRemoveCategory As System.Windows.Forms.Button
    Friend WithEvents btnNewCategory As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstGradientColors As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnGradientDown As System.Windows.Forms.Button
    Friend WithEvents btnGradientUp As System.Windows.Forms.Button
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnRemoveGradient As System.Windows.Forms.Button
    Friend WithEvents btnNewGradient As System.Windows.Forms.Button
    Friend WithEvents btnEditGradientName As System.Windows.Forms.Button
    Friend WithEvents txtGradientName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents imlGradients As System.Windows.Forms.ImageList
    Friend WithEvents btnImportGradients As System.Windows.Forms.Button
    Friend WithEvents picGradient As System.Windows.Forms.PictureBox
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents lblGradientProperties As System.Windows.Forms.Label
    Friend WithEvents pnlSliders As System.Windows.Forms.Panel
    Friend WithEvents btnSliderLocationEdit As System.Windows.Forms.Button
    Friend WithEvents txtSliderLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblSliderLocation As System.Windows.Forms.Label
    Friend WithEvents lblColorWarning As System.Windows.Forms.Label
    Friend WithEvents btnExportGradients As System.Windows.Forms.Button
    Friend WithEvents btnDuplicateGradient As System.Windows.Forms.Button
    Friend WithEvents btnAddSubdivisions As System.Windows.Forms.Button
End Class
