<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRandomizeRules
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRandomizeRules))
        Me.lstPartsData = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.sldProba = New System.Windows.Forms.TrackBar()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grpSetPart = New System.Windows.Forms.GroupBox()
        Me.lstSetParts = New System.Windows.Forms.CheckedListBox()
        Me.btnRemoveSet = New System.Windows.Forms.Button()
        Me.lblSet = New System.Windows.Forms.Label()
        Me.btnLoadSet = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.sldProba, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.grpSetPart.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstPartsData
        '
        Me.lstPartsData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstPartsData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lstPartsData.FullRowSelect = True
        Me.lstPartsData.GridLines = True
        Me.lstPartsData.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstPartsData.HideSelection = False
        Me.lstPartsData.LabelWrap = False
        Me.lstPartsData.Location = New System.Drawing.Point(12, 66)
        Me.lstPartsData.MultiSelect = False
        Me.lstPartsData.Name = "lstPartsData"
        Me.lstPartsData.Size = New System.Drawing.Size(339, 382)
        Me.lstPartsData.TabIndex = 3
        Me.lstPartsData.UseCompatibleStateImageBehavior = False
        Me.lstPartsData.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Part"
        Me.ColumnHeader1.Width = 119
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Probability to be added"
        Me.ColumnHeader2.Width = 140
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(646, 55)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.sldProba)
        Me.GroupBox1.Location = New System.Drawing.Point(362, 66)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(281, 71)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Probability"
        '
        'sldProba
        '
        Me.sldProba.LargeChange = 20
        Me.sldProba.Location = New System.Drawing.Point(17, 19)
        Me.sldProba.Maximum = 100
        Me.sldProba.Name = "sldProba"
        Me.sldProba.Size = New System.Drawing.Size(253, 45)
        Me.sldProba.SmallChange = 5
        Me.sldProba.TabIndex = 0
        Me.sldProba.TickFrequency = 5
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grpSetPart)
        Me.GroupBox2.Controls.Add(Me.btnRemoveSet)
        Me.GroupBox2.Controls.Add(Me.lblSet)
        Me.GroupBox2.Controls.Add(Me.btnLoadSet)
        Me.GroupBox2.Location = New System.Drawing.Point(362, 143)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(280, 270)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Set"
        '
        'grpSetPart
        '
        Me.grpSetPart.Controls.Add(Me.lstSetParts)
        Me.grpSetPart.Location = New System.Drawing.Point(14, 86)
        Me.grpSetPart.Name = "grpSetPart"
        Me.grpSetPart.Size = New System.Drawing.Size(255, 174)
        Me.grpSetPart.TabIndex = 3
        Me.grpSetPart.TabStop = False
        '
        'lstSetParts
        '
        Me.lstSetParts.FormattingEnabled = True
        Me.lstSetParts.Location = New System.Drawing.Point(14, 17)
        Me.lstSetParts.Name = "lstSetParts"
        Me.lstSetParts.Size = New System.Drawing.Size(224, 139)
        Me.lstSetParts.TabIndex = 0
        '
        'btnRemoveSet
        '
        Me.btnRemoveSet.Location = New System.Drawing.Point(153, 19)
        Me.btnRemoveSet.Name = "btnRemoveSet"
        Me.btnRemoveSet.Size = New System.Drawing.Size(114, 26)
        Me.btnRemoveSet.TabIndex = 2
        Me.btnRemoveSet.Text = "Remove set"
        Me.btnRemoveSet.UseVisualStyleBackColor = True
        '
        'lblSet
        '
        Me.lblSet.Location = New System.Drawing.Point(14, 58)
        Me.lblSet.Name = "lblSet"
        Me.lblSet.Size = New System.Drawing.Size(253, 26)
        Me.lblSet.TabIndex = 1
        Me.lblSet.Text = "No set has been selected."
        '
        'btnLoadSet
        '
        Me.btnLoadSet.Location = New System.Drawing.Point(17, 19)
        Me.btnLoadSet.Name = "btnLoadSet"
        Me.btnLoadSet.Size = New System.Drawing.Size(114, 26)
        Me.btnLoadSet.TabIndex = 0
        Me.btnLoadSet.Text = "Load a set..."
        Me.btnLoadSet.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(533, 419)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(110, 29)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(404, 419)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(110, 29)
        Me.btnApply.TabIndex = 7
        Me.btnApply.Text = "&Apply and Close"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'frmRandomizeRules
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(661, 460)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstPartsData)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmRandomizeRules"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Randomization Rules"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.sldProba, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.grpSetPart.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lstPartsData As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents sldProba As TrackBar
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnRemoveSet As Button
    Friend WithEvents lblSet As Label
    Friend WithEvents btnLoadSet As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnApply As Button
    Friend WithEvents grpSetPart As GroupBox
    Friend WithEvents lstSetParts As CheckedListBox
End Class
