<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaskColors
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
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.grpMasks = New System.Windows.Forms.GroupBox()
        Me.btnRemoveMask = New System.Windows.Forms.Button()
        Me.btnNewMask = New System.Windows.Forms.Button()
        Me.lstMasks = New System.Windows.Forms.ListBox()
        Me.grpMaskProperties = New System.Windows.Forms.GroupBox()
        Me.lstCategories = New System.Windows.Forms.CheckedListBox()
        Me.lblCategories = New System.Windows.Forms.Label()
        Me.chkAffectAll = New System.Windows.Forms.CheckBox()
        Me.nudBlue = New System.Windows.Forms.NumericUpDown()
        Me.nudGreen = New System.Windows.Forms.NumericUpDown()
        Me.nudRed = New System.Windows.Forms.NumericUpDown()
        Me.picColor = New System.Windows.Forms.PictureBox()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpMasks.SuspendLayout()
        Me.grpMaskProperties.SuspendLayout()
        CType(Me.nudBlue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudGreen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(12, 9)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(536, 43)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Mask colors are the colors painted in the mask files of the resources. Each one takes a gradient from the ticked categories. The key of an existing mask cannot change, since resources refer to it."
        '
        'grpMasks
        '
        Me.grpMasks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpMasks.Controls.Add(Me.btnRemoveMask)
        Me.grpMasks.Controls.Add(Me.btnNewMask)
        Me.grpMasks.Controls.Add(Me.lstMasks)
        Me.grpMasks.Location = New System.Drawing.Point(12, 55)
        Me.grpMasks.Name = "grpMasks"
        Me.grpMasks.Size = New System.Drawing.Size(250, 315)
        Me.grpMasks.TabIndex = 1
        Me.grpMasks.TabStop = False
        Me.grpMasks.Text = "Mask colors"
        '
        'btnRemoveMask
        '
        Me.btnRemoveMask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveMask.Location = New System.Drawing.Point(129, 278)
        Me.btnRemoveMask.Name = "btnRemoveMask"
        Me.btnRemoveMask.Size = New System.Drawing.Size(115, 28)
        Me.btnRemoveMask.TabIndex = 2
        Me.btnRemoveMask.Text = "Remove mask"
        Me.btnRemoveMask.UseVisualStyleBackColor = True
        '
        'btnNewMask
        '
        Me.btnNewMask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewMask.Location = New System.Drawing.Point(6, 278)
        Me.btnNewMask.Name = "btnNewMask"
        Me.btnNewMask.Size = New System.Drawing.Size(115, 28)
        Me.btnNewMask.TabIndex = 1
        Me.btnNewMask.Text = "New mask"
        Me.btnNewMask.UseVisualStyleBackColor = True
        '
        'lstMasks
        '
        Me.lstMasks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstMasks.FormattingEnabled = True
        Me.lstMasks.IntegralHeight = False
        Me.lstMasks.Location = New System.Drawing.Point(6, 19)
        Me.lstMasks.Name = "lstMasks"
        Me.lstMasks.Size = New System.Drawing.Size(238, 253)
        Me.lstMasks.TabIndex = 0
        '
        'grpMaskProperties
        '
        Me.grpMaskProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpMaskProperties.Controls.Add(Me.lstCategories)
        Me.grpMaskProperties.Controls.Add(Me.lblCategories)
        Me.grpMaskProperties.Controls.Add(Me.chkAffectAll)
        Me.grpMaskProperties.Controls.Add(Me.nudBlue)
        Me.grpMaskProperties.Controls.Add(Me.nudGreen)
        Me.grpMaskProperties.Controls.Add(Me.nudRed)
        Me.grpMaskProperties.Controls.Add(Me.picColor)
        Me.grpMaskProperties.Controls.Add(Me.lblColor)
        Me.grpMaskProperties.Controls.Add(Me.txtName)
        Me.grpMaskProperties.Controls.Add(Me.lblName)
        Me.grpMaskProperties.Controls.Add(Me.txtKey)
        Me.grpMaskProperties.Controls.Add(Me.lblKey)
        Me.grpMaskProperties.Location = New System.Drawing.Point(268, 55)
        Me.grpMaskProperties.Name = "grpMaskProperties"
        Me.grpMaskProperties.Size = New System.Drawing.Size(280, 315)
        Me.grpMaskProperties.TabIndex = 2
        Me.grpMaskProperties.TabStop = False
        Me.grpMaskProperties.Text = "Mask properties"
        '
        'lstCategories
        '
        Me.lstCategories.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCategories.CheckOnClick = True
        Me.lstCategories.FormattingEnabled = True
        Me.lstCategories.IntegralHeight = False
        Me.lstCategories.Location = New System.Drawing.Point(12, 148)
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.Size = New System.Drawing.Size(256, 158)
        Me.lstCategories.TabIndex = 11
        '
        'lblCategories
        '
        Me.lblCategories.AutoSize = True
        Me.lblCategories.Location = New System.Drawing.Point(9, 130)
        Me.lblCategories.Name = "lblCategories"
        Me.lblCategories.Size = New System.Drawing.Size(162, 13)
        Me.lblCategories.TabIndex = 10
        Me.lblCategories.Text = "Gradient categories it may take"
        '
        'chkAffectAll
        '
        Me.chkAffectAll.AutoSize = True
        Me.chkAffectAll.Location = New System.Drawing.Point(12, 104)
        Me.chkAffectAll.Name = "chkAffectAll"
        Me.chkAffectAll.Size = New System.Drawing.Size(218, 17)
        Me.chkAffectAll.TabIndex = 9
        Me.chkAffectAll.Text = "Affects every element (one shared color)"
        Me.chkAffectAll.UseVisualStyleBackColor = True
        '
        'nudBlue
        '
        Me.nudBlue.Location = New System.Drawing.Point(222, 74)
        Me.nudBlue.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudBlue.Name = "nudBlue"
        Me.nudBlue.Size = New System.Drawing.Size(46, 20)
        Me.nudBlue.TabIndex = 8
        '
        'nudGreen
        '
        Me.nudGreen.Location = New System.Drawing.Point(172, 74)
        Me.nudGreen.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudGreen.Name = "nudGreen"
        Me.nudGreen.Size = New System.Drawing.Size(46, 20)
        Me.nudGreen.TabIndex = 7
        '
        'nudRed
        '
        Me.nudRed.Location = New System.Drawing.Point(122, 74)
        Me.nudRed.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudRed.Name = "nudRed"
        Me.nudRed.Size = New System.Drawing.Size(46, 20)
        Me.nudRed.TabIndex = 6
        '
        'picColor
        '
        Me.picColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picColor.Location = New System.Drawing.Point(80, 72)
        Me.picColor.Name = "picColor"
        Me.picColor.Size = New System.Drawing.Size(36, 24)
        Me.picColor.TabIndex = 5
        Me.picColor.TabStop = False
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(9, 76)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(58, 13)
        Me.lblColor.TabIndex = 4
        Me.lblColor.Text = "Color RGB"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(80, 45)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(188, 20)
        Me.txtName.TabIndex = 3
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(9, 48)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Name"
        '
        'txtKey
        '
        Me.txtKey.Location = New System.Drawing.Point(80, 19)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(188, 20)
        Me.txtKey.TabIndex = 1
        '
        'lblKey
        '
        Me.lblKey.AutoSize = True
        Me.lblKey.Location = New System.Drawing.Point(9, 22)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(25, 13)
        Me.lblKey.TabIndex = 0
        Me.lblKey.Text = "Key"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(312, 380)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(124, 28)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "&Apply and Close"
        Me.btnApply.UseVisualStyleBackColor = True
        Me.btnApply.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(442, 380)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 28)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmMaskColors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 420)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.grpMaskProperties)
        Me.Controls.Add(Me.grpMasks)
        Me.Controls.Add(Me.lblDescription)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(576, 459)
        Me.Name = "frmMaskColors"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Mask colors"
        Me.grpMasks.ResumeLayout(False)
        Me.grpMaskProperties.ResumeLayout(False)
        Me.grpMaskProperties.PerformLayout()
        CType(Me.nudBlue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudGreen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents grpMasks As System.Windows.Forms.GroupBox
    Friend WithEvents lstMasks As System.Windows.Forms.ListBox
    Friend WithEvents btnNewMask As System.Windows.Forms.Button
    Friend WithEvents btnRemoveMask As System.Windows.Forms.Button
    Friend WithEvents grpMaskProperties As System.Windows.Forms.GroupBox
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents picColor As System.Windows.Forms.PictureBox
    Friend WithEvents nudRed As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudGreen As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudBlue As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAffectAll As System.Windows.Forms.CheckBox
    Friend WithEvents lblCategories As System.Windows.Forms.Label
    Friend WithEvents lstCategories As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
