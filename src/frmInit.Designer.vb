<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmInit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInit))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lstMaker = New System.Windows.Forms.ListBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(590, 69)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(286, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Welcome to the RPG Maker Extended Generator!"
        '
        'lstMaker
        '
        Me.lstMaker.FormattingEnabled = True
        Me.lstMaker.Items.AddRange(New Object() {"RPG Maker MZ", "RPG Maker MV", "Custom"})
        Me.lstMaker.Location = New System.Drawing.Point(20, 95)
        Me.lstMaker.Name = "lstMaker"
        Me.lstMaker.Size = New System.Drawing.Size(169, 69)
        Me.lstMaker.TabIndex = 2
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(207, 95)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(375, 111)
        Me.lblDescription.TabIndex = 4
        Me.lblDescription.Text = "Label3"
        '
        'btnDone
        '
        Me.btnDone.Location = New System.Drawing.Point(59, 170)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(78, 36)
        Me.btnDone.TabIndex = 5
        Me.btnDone.Text = "Go!"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'frmInit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(604, 218)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lstMaker)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmInit"
        Me.Text = "RPG Maker Extended Generator - Initialization"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lstMaker As ListBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents btnDone As Button
End Class
