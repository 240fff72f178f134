<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportOldResources
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportOldResources))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.lblSelectedFile = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pBarImport = New System.Windows.Forms.ProgressBar()
        Me.btnBeginImport = New System.Windows.Forms.Button()
        Me.lblImportStatus = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(743, 46)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSelectFile)
        Me.GroupBox1.Controls.Add(Me.lblSelectedFile)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 78)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(740, 60)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Please select the data.dat file in the Resource folder of v0.10 of the generator"
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Location = New System.Drawing.Point(14, 21)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(85, 28)
        Me.btnSelectFile.TabIndex = 1
        Me.btnSelectFile.Text = "Select file..."
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'lblSelectedFile
        '
        Me.lblSelectedFile.AutoSize = True
        Me.lblSelectedFile.Location = New System.Drawing.Point(120, 29)
        Me.lblSelectedFile.Name = "lblSelectedFile"
        Me.lblSelectedFile.Size = New System.Drawing.Size(83, 13)
        Me.lblSelectedFile.TabIndex = 0
        Me.lblSelectedFile.Text = "No file selected."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(382, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "/!\ If you import the file, all of your current resources will be completely remov" &
    "ed."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.pBarImport)
        Me.GroupBox2.Controls.Add(Me.btnBeginImport)
        Me.GroupBox2.Controls.Add(Me.lblImportStatus)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 144)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(740, 81)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Importation"
        '
        'pBarImport
        '
        Me.pBarImport.Location = New System.Drawing.Point(150, 44)
        Me.pBarImport.Name = "pBarImport"
        Me.pBarImport.Size = New System.Drawing.Size(584, 17)
        Me.pBarImport.TabIndex = 2
        Me.pBarImport.Visible = False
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
        'lblImportStatus
        '
        Me.lblImportStatus.AutoSize = True
        Me.lblImportStatus.Location = New System.Drawing.Point(147, 19)
        Me.lblImportStatus.Name = "lblImportStatus"
        Me.lblImportStatus.Size = New System.Drawing.Size(98, 13)
        Me.lblImportStatus.TabIndex = 0
        Me.lblImportStatus.Text = "Please select a file."
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(632, 231)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(123, 23)
        Me.btnClose.TabIndex = 13
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmImportOldResources
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(765, 266)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmImportOldResources"
        Me.Text = "RPG Maker Extended Generator - Import resources and database from version 0.10"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnSelectFile As Button
    Friend WithEvents lblSelectedFile As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents pBarImport As ProgressBar
    Friend WithEvents btnBeginImport As Button
    Friend WithEvents lblImportStatus As Label
    Friend WithEvents btnClose As Button
End Class
