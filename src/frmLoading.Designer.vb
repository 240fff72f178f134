<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoading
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
        Me.lblLoadingData = New System.Windows.Forms.Label()
        Me.pbarLoading = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'lblLoadingData
        '
        Me.lblLoadingData.AutoSize = True
        Me.lblLoadingData.Location = New System.Drawing.Point(18, 12)
        Me.lblLoadingData.Name = "lblLoadingData"
        Me.lblLoadingData.Size = New System.Drawing.Size(0, 13)
        Me.lblLoadingData.TabIndex = 0
        '
        'pbarLoading
        '
        Me.pbarLoading.Location = New System.Drawing.Point(17, 39)
        Me.pbarLoading.Name = "pbarLoading"
        Me.pbarLoading.Size = New System.Drawing.Size(438, 26)
        Me.pbarLoading.TabIndex = 1
        '
        'frmLoading
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(476, 83)
        Me.Controls.Add(Me.pbarLoading)
        Me.Controls.Add(Me.lblLoadingData)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLoading"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RPG Maker Extended Generator - Loading"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblLoadingData As Label
    Friend WithEvents pbarLoading As ProgressBar
End Class
