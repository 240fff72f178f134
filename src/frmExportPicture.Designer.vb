<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmExportPicture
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
        Me.pnlExport = New System.Windows.Forms.Panel()
        Me.picExport = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkEraseBehind = New System.Windows.Forms.CheckBox()
        Me.chkAutomatic = New System.Windows.Forms.CheckBox()
        Me.btnRemoveImage = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.lstTemplates = New System.Windows.Forms.ListBox()
        Me.btnLoadImage = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlExport.SuspendLayout()
        CType(Me.picExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlExport
        '
        Me.pnlExport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlExport.AutoScroll = True
        Me.pnlExport.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlExport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlExport.Controls.Add(Me.picExport)
        Me.pnlExport.Location = New System.Drawing.Point(168, 46)
        Me.pnlExport.Name = "pnlExport"
        Me.pnlExport.Size = New System.Drawing.Size(602, 403)
        Me.pnlExport.TabIndex = 1
        '
        'picExport
        '
        Me.picExport.Location = New System.Drawing.Point(0, 0)
        Me.picExport.Name = "picExport"
        Me.picExport.Size = New System.Drawing.Size(302, 291)
        Me.picExport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picExport.TabIndex = 0
        Me.picExport.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(17, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(752, 34)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Use this window to export your pictures. Select the template you want to export a" &
    "nd place the character where you want on the sheet. You can load an existing pict" &
    "ure to add your character to it."
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkEraseBehind)
        Me.GroupBox1.Controls.Add(Me.chkAutomatic)
        Me.GroupBox1.Controls.Add(Me.btnRemoveImage)
        Me.GroupBox1.Controls.Add(Me.btnExport)
        Me.GroupBox1.Controls.Add(Me.lstTemplates)
        Me.GroupBox1.Controls.Add(Me.btnLoadImage)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(153, 368)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'chkEraseBehind
        '
        Me.chkEraseBehind.AutoSize = True
        Me.chkEraseBehind.Checked = True
        Me.chkEraseBehind.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEraseBehind.Location = New System.Drawing.Point(14, 305)
        Me.chkEraseBehind.Name = "chkEraseBehind"
        Me.chkEraseBehind.Size = New System.Drawing.Size(123, 17)
        Me.chkEraseBehind.TabIndex = 15
        Me.chkEraseBehind.Text = "Erase behind picture"
        Me.chkEraseBehind.UseVisualStyleBackColor = True
        '
        'chkAutomatic
        '
        Me.chkAutomatic.AutoSize = True
        Me.chkAutomatic.Checked = True
        Me.chkAutomatic.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutomatic.Location = New System.Drawing.Point(14, 282)
        Me.chkAutomatic.Name = "chkAutomatic"
        Me.chkAutomatic.Size = New System.Drawing.Size(129, 17)
        Me.chkAutomatic.TabIndex = 14
        Me.chkAutomatic.Text = "Automatic tile location"
        Me.chkAutomatic.UseVisualStyleBackColor = True
        '
        'btnRemoveImage
        '
        Me.btnRemoveImage.Enabled = False
        Me.btnRemoveImage.Location = New System.Drawing.Point(6, 245)
        Me.btnRemoveImage.Name = "btnRemoveImage"
        Me.btnRemoveImage.Size = New System.Drawing.Size(141, 31)
        Me.btnRemoveImage.TabIndex = 13
        Me.btnRemoveImage.Text = "Remove loaded image"
        Me.btnRemoveImage.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(6, 328)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(141, 31)
        Me.btnExport.TabIndex = 12
        Me.btnExport.Text = "Export picture..."
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'lstTemplates
        '
        Me.lstTemplates.FormattingEnabled = True
        Me.lstTemplates.Location = New System.Drawing.Point(6, 33)
        Me.lstTemplates.Name = "lstTemplates"
        Me.lstTemplates.Size = New System.Drawing.Size(141, 160)
        Me.lstTemplates.TabIndex = 11
        '
        'btnLoadImage
        '
        Me.btnLoadImage.Location = New System.Drawing.Point(6, 208)
        Me.btnLoadImage.Name = "btnLoadImage"
        Me.btnLoadImage.Size = New System.Drawing.Size(141, 31)
        Me.btnLoadImage.TabIndex = 10
        Me.btnLoadImage.Text = "Load an existing image..."
        Me.btnLoadImage.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Template"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(12, 418)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(148, 31)
        Me.btnClose.TabIndex = 14
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmExportPicture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlExport)
        Me.MinimumSize = New System.Drawing.Size(800, 500)
        Me.Name = "frmExportPicture"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Character Generator - Export pictures"
        Me.pnlExport.ResumeLayout(False)
        Me.pnlExport.PerformLayout()
        CType(Me.picExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlExport As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents picExport As PictureBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnExport As Button
    Friend WithEvents lstTemplates As ListBox
    Friend WithEvents btnLoadImage As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents btnClose As Button
    Friend WithEvents btnRemoveImage As Button
    Friend WithEvents chkEraseBehind As CheckBox
    Friend WithEvents chkAutomatic As CheckBox
End Class
