''' <summary>
''' Lets the user point at the RPG Maker MV Generator folder, prefilled from the registry or picked
''' by browsing, and enables the import only when the folder holds gradients.png and a Variation
''' folder. The import runs through generatorDatabase and reports on the form's progress bar and
''' label. A five-tick countdown then closes the form. The main form reloads whenever something was
''' imported, whether the countdown or the Close button ends the dialog.
''' </summary>
Public Class frmImportMV
    ''' <summary>
    ''' Set after an import so that closing before the countdown ends still reloads the main form.
    ''' </summary>
    Private has_anything_imported As Boolean = False

    Private Sub frmImportMV_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sRegKey As String
        Try
            ' A missing registry key leaves GetValue returning Nothing, so ToString throws and the
            ' catch empties the path box.
            sRegKey = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\KADOKAWA\RPGMV", "applicationpath", Nothing).ToString()
            txtPageDefaultMVPath.Text = sRegKey + "\Generator"
        Catch ex As Exception
            txtPageDefaultMVPath.Text = ""

        End Try

        ' Called here too, so the button and status match the path even when the text did not
        ' change.
        CheckPathValidity()
    End Sub

    Private Sub CheckPathValidity()
        Dim path As String = txtPageDefaultMVPath.Text
        Dim bCorrectPath As Boolean = True

        If IO.Directory.Exists(path) Then
            ' The backslash makes the joins below valid, e.g. "C:\MV\Generator" becomes
            ' "C:\MV\Generator\gradients.png".
            If Strings.Right(path, 1) <> "\" Then
                path = path & "\"
            End If

            ' ImportMVFolder reads the gradients and the icons of the Variation folder beside the
            ' template folders.
            bCorrectPath = bCorrectPath And IO.File.Exists(path & "gradients.png")
            bCorrectPath = bCorrectPath And IO.Directory.Exists(path & "Variation")

        Else
            bCorrectPath = False
        End If

        If bCorrectPath Then
            btnBeginImport.Enabled = True
            lblPageDefaultMVImportStatus.Text = ""
        Else
            btnBeginImport.Enabled = False
            lblPageDefaultMVImportStatus.Text = "Please select the MV Generator folder to import the resources."
        End If

        pBarPageDefaultMV.Visible = False
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Stopped first so a pending tick cannot call Close a second time.
        timeCloseWindow.Stop()
        If has_anything_imported Then
            mainForm.ReloadAll()
        End If
        Close()
    End Sub

    Private Sub btnBeginImport_Click(sender As Object, e As EventArgs) Handles btnBeginImport.Click
        lblPageDefaultMVImportStatus.Text = "Importation..."
        ' Runs on the UI thread. The label text it leaves is replaced just after.
        generatorDatabase.ImportMVFolder(txtPageDefaultMVPath.Text, pBarPageDefaultMV, lblPageDefaultMVImportStatus)
        lblPageDefaultMVImportStatus.Text = "Importation completed."
        has_anything_imported = True
        timeCloseWindow.Start()
    End Sub

    Private Sub txtPageDefaultMVPath_TextChanged(sender As Object, e As EventArgs) Handles txtPageDefaultMVPath.TextChanged
        CheckPathValidity()
    End Sub

    Private Sub timeCloseWindow_Tick(sender As Object, e As EventArgs) Handles timeCloseWindow.Tick
        ' Static keeps k between ticks of this form, counting 4, 3, 2, 1, 0 and closing on the
        ' fifth tick.
        Static k As Integer = 5

        k -= 1
        btnClose.Text = "Close (" & k.ToString & ")"

        If k = 0 Then
            timeCloseWindow.Stop()
            mainForm.ReloadAll()
            Close()
        End If
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim browserFolder As New FolderBrowserDialog
        browserFolder.ShowNewFolderButton = False
        browserFolder.Description = "Select the Generator folder of RPG Maker MV installation"

        If browserFolder.ShowDialog = DialogResult.OK Then
            txtPageDefaultMVPath.Text = browserFolder.SelectedPath
        End If
    End Sub
End Class
