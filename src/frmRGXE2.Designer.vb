<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGXE2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRGXE2))
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.chkCategories = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.chkTags = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.chkAuthors = New System.Windows.Forms.CheckedListBox()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblExportResourceData = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnExportSelectNone = New System.Windows.Forms.Button()
        Me.btnExportSelectAll = New System.Windows.Forms.Button()
        Me.chkExportResources = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkExportTemplates = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.chkImportConflictResources = New System.Windows.Forms.CheckedListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkImportResources = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.btnCloseWindow = New System.Windows.Forms.Button()
        Me.picImportIcon = New System.Windows.Forms.PictureBox()
        Me.picExportIcon = New System.Windows.Forms.PictureBox()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        CType(Me.picImportIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picExportIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox9)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.btnExport)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(738, 465)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Export RXGE2 file"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.chkCategories)
        Me.GroupBox9.Location = New System.Drawing.Point(6, 54)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(184, 140)
        Me.GroupBox9.TabIndex = 6
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Filter by categories"
        '
        'chkCategories
        '
        Me.chkCategories.CheckOnClick = True
        Me.chkCategories.FormattingEnabled = True
        Me.chkCategories.Location = New System.Drawing.Point(6, 19)
        Me.chkCategories.Name = "chkCategories"
        Me.chkCategories.Size = New System.Drawing.Size(163, 109)
        Me.chkCategories.TabIndex = 1
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.chkTags)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 332)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(184, 127)
        Me.GroupBox8.TabIndex = 6
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Filter by tags"
        '
        'chkTags
        '
        Me.chkTags.CheckOnClick = True
        Me.chkTags.FormattingEnabled = True
        Me.chkTags.Location = New System.Drawing.Point(6, 19)
        Me.chkTags.Name = "chkTags"
        Me.chkTags.Size = New System.Drawing.Size(163, 94)
        Me.chkTags.TabIndex = 1
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.chkAuthors)
        Me.GroupBox7.Location = New System.Drawing.Point(8, 200)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(184, 126)
        Me.GroupBox7.TabIndex = 5
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Filter by authors"
        '
        'chkAuthors
        '
        Me.chkAuthors.CheckOnClick = True
        Me.chkAuthors.FormattingEnabled = True
        Me.chkAuthors.Location = New System.Drawing.Point(6, 19)
        Me.chkAuthors.Name = "chkAuthors"
        Me.chkAuthors.Size = New System.Drawing.Size(163, 94)
        Me.chkAuthors.TabIndex = 1
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(560, 424)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(144, 35)
        Me.btnExport.TabIndex = 4
        Me.btnExport.Text = "Export..."
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.picExportIcon)
        Me.GroupBox3.Controls.Add(Me.lblExportResourceData)
        Me.GroupBox3.Location = New System.Drawing.Point(535, 307)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(184, 114)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Resource Information"
        '
        'lblExportResourceData
        '
        Me.lblExportResourceData.Location = New System.Drawing.Point(6, 86)
        Me.lblExportResourceData.Name = "lblExportResourceData"
        Me.lblExportResourceData.Size = New System.Drawing.Size(172, 17)
        Me.lblExportResourceData.TabIndex = 0
        Me.lblExportResourceData.Text = "Label2"
        Me.lblExportResourceData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnExportSelectNone)
        Me.GroupBox2.Controls.Add(Me.btnExportSelectAll)
        Me.GroupBox2.Controls.Add(Me.chkExportResources)
        Me.GroupBox2.Location = New System.Drawing.Point(203, 54)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(326, 405)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Resources"
        '
        'btnExportSelectNone
        '
        Me.btnExportSelectNone.Location = New System.Drawing.Point(212, 370)
        Me.btnExportSelectNone.Name = "btnExportSelectNone"
        Me.btnExportSelectNone.Size = New System.Drawing.Size(108, 28)
        Me.btnExportSelectNone.TabIndex = 2
        Me.btnExportSelectNone.Text = "Select None"
        Me.btnExportSelectNone.UseVisualStyleBackColor = True
        '
        'btnExportSelectAll
        '
        Me.btnExportSelectAll.Location = New System.Drawing.Point(10, 370)
        Me.btnExportSelectAll.Name = "btnExportSelectAll"
        Me.btnExportSelectAll.Size = New System.Drawing.Size(112, 28)
        Me.btnExportSelectAll.TabIndex = 1
        Me.btnExportSelectAll.Text = "Select All"
        Me.btnExportSelectAll.UseVisualStyleBackColor = True
        '
        'chkExportResources
        '
        Me.chkExportResources.CheckOnClick = True
        Me.chkExportResources.FormattingEnabled = True
        Me.chkExportResources.Location = New System.Drawing.Point(10, 18)
        Me.chkExportResources.Name = "chkExportResources"
        Me.chkExportResources.Size = New System.Drawing.Size(310, 349)
        Me.chkExportResources.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkExportTemplates)
        Me.GroupBox1.Location = New System.Drawing.Point(535, 54)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(186, 247)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Templates"
        '
        'chkExportTemplates
        '
        Me.chkExportTemplates.CheckOnClick = True
        Me.chkExportTemplates.FormattingEnabled = True
        Me.chkExportTemplates.Location = New System.Drawing.Point(6, 19)
        Me.chkExportTemplates.Name = "chkExportTemplates"
        Me.chkExportTemplates.Size = New System.Drawing.Size(174, 214)
        Me.chkExportTemplates.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(5, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(716, 39)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(738, 465)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Import RXGE2 file"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(724, 69)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnImport)
        Me.GroupBox6.Controls.Add(Me.chkImportConflictResources)
        Me.GroupBox6.Controls.Add(Me.Label5)
        Me.GroupBox6.Controls.Add(Me.Label4)
        Me.GroupBox6.Controls.Add(Me.chkImportResources)
        Me.GroupBox6.Controls.Add(Me.picImportIcon)
        Me.GroupBox6.Location = New System.Drawing.Point(10, 142)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(710, 319)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Importation criteria"
        '
        'btnImport
        '
        Me.btnImport.Enabled = False
        Me.btnImport.Location = New System.Drawing.Point(303, 254)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(105, 43)
        Me.btnImport.TabIndex = 3
        Me.btnImport.Text = "Start Importation"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'chkImportConflictResources
        '
        Me.chkImportConflictResources.CheckOnClick = True
        Me.chkImportConflictResources.FormattingEnabled = True
        Me.chkImportConflictResources.Location = New System.Drawing.Point(414, 38)
        Me.chkImportConflictResources.Name = "chkImportConflictResources"
        Me.chkImportConflictResources.Size = New System.Drawing.Size(290, 259)
        Me.chkImportConflictResources.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(411, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Conflicted resources"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "New resources"
        '
        'chkImportResources
        '
        Me.chkImportResources.CheckOnClick = True
        Me.chkImportResources.FormattingEnabled = True
        Me.chkImportResources.Location = New System.Drawing.Point(7, 38)
        Me.chkImportResources.Name = "chkImportResources"
        Me.chkImportResources.Size = New System.Drawing.Size(290, 259)
        Me.chkImportResources.TabIndex = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnSelectFile)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Controls.Add(Me.lblFile)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 78)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(715, 58)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "File"
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Location = New System.Drawing.Point(601, 19)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(108, 29)
        Me.btnSelectFile.TabIndex = 2
        Me.btnSelectFile.Text = "Select File..."
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(0, 75)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(196, 209)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "GroupBox5"
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.Location = New System.Drawing.Point(11, 27)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(98, 13)
        Me.lblFile.TabIndex = 0
        Me.lblFile.Text = "Please select a file."
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(11, 11)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(746, 491)
        Me.TabControl1.TabIndex = 1
        '
        'btnCloseWindow
        '
        Me.btnCloseWindow.Location = New System.Drawing.Point(646, 504)
        Me.btnCloseWindow.Name = "btnCloseWindow"
        Me.btnCloseWindow.Size = New System.Drawing.Size(111, 31)
        Me.btnCloseWindow.TabIndex = 2
        Me.btnCloseWindow.Text = "Close Window"
        Me.btnCloseWindow.UseVisualStyleBackColor = True
        '
        'picImportIcon
        '
        Me.picImportIcon.Location = New System.Drawing.Point(323, 105)
        Me.picImportIcon.Name = "picImportIcon"
        Me.picImportIcon.Size = New System.Drawing.Size(64, 64)
        Me.picImportIcon.TabIndex = 2
        Me.picImportIcon.TabStop = False
        '
        'picExportIcon
        '
        Me.picExportIcon.Location = New System.Drawing.Point(60, 19)
        Me.picExportIcon.Name = "picExportIcon"
        Me.picExportIcon.Size = New System.Drawing.Size(64, 64)
        Me.picExportIcon.TabIndex = 1
        Me.picExportIcon.TabStop = False
        '
        'frmRGXE2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 540)
        Me.Controls.Add(Me.btnCloseWindow)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRGXE2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Import/Export Resources"
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        CType(Me.picImportIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picExportIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents picExportIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblExportResourceData As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnExportSelectNone As System.Windows.Forms.Button
    Friend WithEvents btnExportSelectAll As System.Windows.Forms.Button
    Friend WithEvents chkExportResources As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkExportTemplates As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents picImportIcon As System.Windows.Forms.PictureBox
    Friend WithEvents chkImportResources As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAuthors As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents chkTags As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCategories As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkImportConflictResources As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnCloseWindow As System.Windows.Forms.Button
End Class
