<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportMV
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportMV))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtPageDefaultMVPath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pBarPageDefaultMV = New System.Windows.Forms.ProgressBar()
        Me.btnBeginImport = New System.Windows.Forms.Button()
        Me.lblPageDefaultMVImportStatus = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.timeCloseWindow = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnBrowse)
        Me.GroupBox1.Controls.Add(Me.txtPageDefaultMVPath)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 66)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(662, 55)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Importation folder"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(526, 22)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(119, 20)
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'txtPageDefaultMVPath
        '
        Me.txtPageDefaultMVPath.Location = New System.Drawing.Point(11, 22)
        Me.txtPageDefaultMVPath.Name = "txtPageDefaultMVPath"
        Me.txtPageDefaultMVPath.Size = New System.Drawing.Size(510, 20)
        Me.txtPageDefaultMVPath.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(676, 39)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.pBarPageDefaultMV)
        Me.GroupBox2.Controls.Add(Me.btnBeginImport)
        Me.GroupBox2.Controls.Add(Me.lblPageDefaultMVImportStatus)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 127)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(662, 81)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Importation"
        '
        'pBarPageDefaultMV
        '
        Me.pBarPageDefaultMV.Location = New System.Drawing.Point(150, 44)
        Me.pBarPageDefaultMV.Name = "pBarPageDefaultMV"
        Me.pBarPageDefaultMV.Size = New System.Drawing.Size(496, 17)
        Me.pBarPageDefaultMV.TabIndex = 2
        Me.pBarPageDefaultMV.Visible = False
        '
        'btnBeginImport
        '
        Me.btnBeginImport.Enabled = False
        Me.btnBeginImport.Location = New System.Drawing.Point(12, 19)
        Me.btnBeginImport.Name = "btnBeginImport"
        Me.btnBeginImport.Size = New System.Drawing.Size(118, 43)
        Me.btnBeginImport.TabIndex = 1
        Me.btnBeginImport.Text = "Begin Importation"
        Me.btnBeginImport.UseVisualStyleBackColor = True
        '
        'lblPageDefaultMVImportStatus
        '
        Me.lblPageDefaultMVImportStatus.AutoSize = True
        Me.lblPageDefaultMVImportStatus.Location = New System.Drawing.Point(147, 19)
        Me.lblPageDefaultMVImportStatus.Name = "lblPageDefaultMVImportStatus"
        Me.lblPageDefaultMVImportStatus.Size = New System.Drawing.Size(39, 13)
        Me.lblPageDefaultMVImportStatus.TabIndex = 0
        Me.lblPageDefaultMVImportStatus.Text = "Label2"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(551, 214)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(123, 23)
        Me.btnClose.TabIndex = 11
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'timeCloseWindow
        '
        Me.timeCloseWindow.Interval = 1000
        '
        'frmImportMV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(693, 241)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportMV"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Import RPG Maker MV default generator resources"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnBrowse As Button
    Friend WithEvents txtPageDefaultMVPath As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents pBarPageDefaultMV As ProgressBar
    Friend WithEvents btnBeginImport As Button
    Friend WithEvents lblPageDefaultMVImportStatus As Label
    Friend WithEvents btnClose As Button
    Friend WithEvents timeCloseWindow As Timer
End Class
