<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCategory
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCategory))
        Me.grpCategories = New System.Windows.Forms.GroupBox()
        Me.btnCategoryNameEdit = New System.Windows.Forms.Button()
        Me.btnRemoveCategory = New System.Windows.Forms.Button()
        Me.btnNewCategory = New System.Windows.Forms.Button()
        Me.txtCategoryName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstCategories = New System.Windows.Forms.ListBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnPartNameEdit = New System.Windows.Forms.Button()
        Me.btnSelectNoParts = New System.Windows.Forms.Button()
        Me.txtPartName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnSelectAllParts = New System.Windows.Forms.Button()
        Me.lstParts = New System.Windows.Forms.CheckedListBox()
        Me.btnRemovePart = New System.Windows.Forms.Button()
        Me.btnNewPart = New System.Windows.Forms.Button()
        Me.txtWarnings = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnCategoryDown = New System.Windows.Forms.Button()
        Me.btnCategoryUp = New System.Windows.Forms.Button()
        Me.btnPartDown = New System.Windows.Forms.Button()
        Me.btnPartUp = New System.Windows.Forms.Button()
        Me.grpCategories.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCategories
        '
        Me.grpCategories.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpCategories.Controls.Add(Me.btnCategoryDown)
        Me.grpCategories.Controls.Add(Me.btnCategoryUp)
        Me.grpCategories.Controls.Add(Me.btnCategoryNameEdit)
        Me.grpCategories.Controls.Add(Me.btnRemoveCategory)
        Me.grpCategories.Controls.Add(Me.btnNewCategory)
        Me.grpCategories.Controls.Add(Me.txtCategoryName)
        Me.grpCategories.Controls.Add(Me.Label1)
        Me.grpCategories.Controls.Add(Me.lstCategories)
        Me.grpCategories.Location = New System.Drawing.Point(6, 77)
        Me.grpCategories.Name = "grpCategories"
        Me.grpCategories.Size = New System.Drawing.Size(241, 277)
        Me.grpCategories.TabIndex = 0
        Me.grpCategories.TabStop = False
        Me.grpCategories.Text = "Category list"
        '
        'btnCategoryNameEdit
        '
        Me.btnCategoryNameEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCategoryNameEdit.Enabled = False
        Me.btnCategoryNameEdit.Location = New System.Drawing.Point(186, 203)
        Me.btnCategoryNameEdit.Name = "btnCategoryNameEdit"
        Me.btnCategoryNameEdit.Size = New System.Drawing.Size(49, 22)
        Me.btnCategoryNameEdit.TabIndex = 6
        Me.btnCategoryNameEdit.Text = "Edit"
        Me.btnCategoryNameEdit.UseVisualStyleBackColor = True
        '
        'btnRemoveCategory
        '
        Me.btnRemoveCategory.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnRemoveCategory.Enabled = False
        Me.btnRemoveCategory.Location = New System.Drawing.Point(86, 235)
        Me.btnRemoveCategory.Name = "btnRemoveCategory"
        Me.btnRemoveCategory.Size = New System.Drawing.Size(68, 31)
        Me.btnRemoveCategory.TabIndex = 5
        Me.btnRemoveCategory.Text = "Remove"
        Me.btnRemoveCategory.UseVisualStyleBackColor = True
        '
        'btnNewCategory
        '
        Me.btnNewCategory.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnNewCategory.Location = New System.Drawing.Point(12, 235)
        Me.btnNewCategory.Name = "btnNewCategory"
        Me.btnNewCategory.Size = New System.Drawing.Size(68, 31)
        Me.btnNewCategory.TabIndex = 3
        Me.btnNewCategory.Text = "New"
        Me.btnNewCategory.UseVisualStyleBackColor = True
        '
        'txtCategoryName
        '
        Me.txtCategoryName.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtCategoryName.Enabled = False
        Me.txtCategoryName.Location = New System.Drawing.Point(58, 205)
        Me.txtCategoryName.MaxLength = 50
        Me.txtCategoryName.Name = "txtCategoryName"
        Me.txtCategoryName.Size = New System.Drawing.Size(122, 20)
        Me.txtCategoryName.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 210)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name:"
        '
        'lstCategories
        '
        Me.lstCategories.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCategories.FormattingEnabled = True
        Me.lstCategories.Location = New System.Drawing.Point(6, 19)
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.Size = New System.Drawing.Size(192, 173)
        Me.lstCategories.TabIndex = 0
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Location = New System.Drawing.Point(16, 10)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(471, 64)
        Me.lblDescription.TabIndex = 1
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(254, 454)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(124, 27)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "&Apply and Close"
        Me.btnApply.UseVisualStyleBackColor = True
        Me.btnApply.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(384, 454)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 27)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnPartDown)
        Me.GroupBox1.Controls.Add(Me.btnPartUp)
        Me.GroupBox1.Controls.Add(Me.btnPartNameEdit)
        Me.GroupBox1.Controls.Add(Me.btnSelectNoParts)
        Me.GroupBox1.Controls.Add(Me.txtPartName)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.btnSelectAllParts)
        Me.GroupBox1.Controls.Add(Me.lstParts)
        Me.GroupBox1.Controls.Add(Me.btnRemovePart)
        Me.GroupBox1.Controls.Add(Me.btnNewPart)
        Me.GroupBox1.Location = New System.Drawing.Point(253, 77)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(237, 277)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selected parts"
        '
        'btnPartNameEdit
        '
        Me.btnPartNameEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPartNameEdit.Location = New System.Drawing.Point(182, 203)
        Me.btnPartNameEdit.Name = "btnPartNameEdit"
        Me.btnPartNameEdit.Size = New System.Drawing.Size(49, 22)
        Me.btnPartNameEdit.TabIndex = 9
        Me.btnPartNameEdit.Text = "Edit"
        Me.btnPartNameEdit.UseVisualStyleBackColor = True
        '
        'btnSelectNoParts
        '
        Me.btnSelectNoParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectNoParts.Location = New System.Drawing.Point(182, 142)
        Me.btnSelectNoParts.Name = "btnSelectNoParts"
        Me.btnSelectNoParts.Size = New System.Drawing.Size(47, 46)
        Me.btnSelectNoParts.TabIndex = 9
        Me.btnSelectNoParts.Text = "Select None"
        Me.btnSelectNoParts.UseVisualStyleBackColor = True
        '
        'txtPartName
        '
        Me.txtPartName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartName.Location = New System.Drawing.Point(52, 203)
        Me.txtPartName.MaxLength = 50
        Me.txtPartName.Name = "txtPartName"
        Me.txtPartName.Size = New System.Drawing.Size(124, 20)
        Me.txtPartName.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 206)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Name:"
        '
        'btnSelectAllParts
        '
        Me.btnSelectAllParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAllParts.Location = New System.Drawing.Point(184, 19)
        Me.btnSelectAllParts.Name = "btnSelectAllParts"
        Me.btnSelectAllParts.Size = New System.Drawing.Size(47, 46)
        Me.btnSelectAllParts.TabIndex = 8
        Me.btnSelectAllParts.Text = "Select All"
        Me.btnSelectAllParts.UseVisualStyleBackColor = True
        '
        'lstParts
        '
        Me.lstParts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstParts.FormattingEnabled = True
        Me.lstParts.Location = New System.Drawing.Point(6, 19)
        Me.lstParts.Name = "lstParts"
        Me.lstParts.Size = New System.Drawing.Size(172, 169)
        Me.lstParts.TabIndex = 7
        '
        'btnRemovePart
        '
        Me.btnRemovePart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemovePart.Location = New System.Drawing.Point(80, 235)
        Me.btnRemovePart.Name = "btnRemovePart"
        Me.btnRemovePart.Size = New System.Drawing.Size(65, 31)
        Me.btnRemovePart.TabIndex = 6
        Me.btnRemovePart.Text = "Remove"
        Me.btnRemovePart.UseVisualStyleBackColor = True
        '
        'btnNewPart
        '
        Me.btnNewPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewPart.Location = New System.Drawing.Point(11, 235)
        Me.btnNewPart.Name = "btnNewPart"
        Me.btnNewPart.Size = New System.Drawing.Size(63, 31)
        Me.btnNewPart.TabIndex = 5
        Me.btnNewPart.Text = "New"
        Me.btnNewPart.UseVisualStyleBackColor = True
        '
        'txtWarnings
        '
        Me.txtWarnings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWarnings.BackColor = System.Drawing.SystemColors.Window
        Me.txtWarnings.Location = New System.Drawing.Point(12, 379)
        Me.txtWarnings.Multiline = True
        Me.txtWarnings.Name = "txtWarnings"
        Me.txtWarnings.ReadOnly = True
        Me.txtWarnings.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtWarnings.Size = New System.Drawing.Size(478, 70)
        Me.txtWarnings.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 363)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Warnings"
        '
        'btnCategoryDown
        '
        Me.btnCategoryDown.Enabled = False
        Me.btnCategoryDown.Location = New System.Drawing.Point(204, 114)
        Me.btnCategoryDown.Name = "btnCategoryDown"
        Me.btnCategoryDown.Size = New System.Drawing.Size(31, 27)
        Me.btnCategoryDown.TabIndex = 15
        Me.btnCategoryDown.Text = "↓"
        Me.btnCategoryDown.UseVisualStyleBackColor = True
        '
        'btnCategoryUp
        '
        Me.btnCategoryUp.Enabled = False
        Me.btnCategoryUp.Location = New System.Drawing.Point(204, 81)
        Me.btnCategoryUp.Name = "btnCategoryUp"
        Me.btnCategoryUp.Size = New System.Drawing.Size(31, 27)
        Me.btnCategoryUp.TabIndex = 14
        Me.btnCategoryUp.Text = "↑"
        Me.btnCategoryUp.UseVisualStyleBackColor = True
        '
        'btnPartDown
        '
        Me.btnPartDown.Enabled = False
        Me.btnPartDown.Location = New System.Drawing.Point(184, 109)
        Me.btnPartDown.Name = "btnPartDown"
        Me.btnPartDown.Size = New System.Drawing.Size(31, 27)
        Me.btnPartDown.TabIndex = 17
        Me.btnPartDown.Text = "↓"
        Me.btnPartDown.UseVisualStyleBackColor = True
        '
        'btnPartUp
        '
        Me.btnPartUp.Enabled = False
        Me.btnPartUp.Location = New System.Drawing.Point(184, 71)
        Me.btnPartUp.Name = "btnPartUp"
        Me.btnPartUp.Size = New System.Drawing.Size(31, 27)
        Me.btnPartUp.TabIndex = 16
        Me.btnPartUp.Text = "↑"
        Me.btnPartUp.UseVisualStyleBackColor = True
        '
        'frmCategory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(499, 493)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtWarnings)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.grpCategories)
        Me.Controls.Add(Me.lblDescription)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(515, 65536)
        Me.MinimumSize = New System.Drawing.Size(515, 532)
        Me.Name = "frmCategory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Categories and Parts"
        Me.grpCategories.ResumeLayout(False)
        Me.grpCategories.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpCategories As System.Windows.Forms.GroupBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lstCategories As System.Windows.Forms.ListBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemoveCategory As Button
    Friend WithEvents btnNewCategory As Button
    Friend WithEvents txtCategoryName As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtWarnings As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btnCategoryNameEdit As Button
    Friend WithEvents btnPartNameEdit As Button
    Friend WithEvents btnSelectNoParts As Button
    Friend WithEvents txtPartName As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents btnSelectAllParts As Button
    Friend WithEvents lstParts As CheckedListBox
    Friend WithEvents btnRemovePart As Button
    Friend WithEvents btnNewPart As Button
    Friend WithEvents btnCategoryDown As Button
    Friend WithEvents btnCategoryUp As Button
    Friend WithEvents btnPartDown As Button
    Friend WithEvents btnPartUp As Button
End Class
