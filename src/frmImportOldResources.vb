''' <summary>
''' Lets the user pick a data file from the old generator and import it, replacing the current
''' resources and files. Choosing a file stores its path and enables Begin import. Importing first
''' clears the database, then reads the stored path while driving the form's progress bar. After
''' that it sets a flag, disables the button and forgets the path, so another import needs a new
''' selection. Closing the form reloads the main form only if that flag was set.
''' </summary>
Public Class frmImportOldResources

    Private selected_file_path As String = ""
    ''' <summary>
    ''' Read on closing so the main form reloads only after an import has run.
    ''' </summary>
    Private has_anything_imported As Boolean = False

    Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click

        ' Select a text file
        Dim file_dialog As New OpenFileDialog
        With file_dialog

            ' Defines properties for the dialog
            .CheckFileExists = True
            .CheckPathExists = True
            ' Only files named data.dat are offered.
            .Filter = "Database file from the old generator|data.dat"
            .Multiselect = False
            .ReadOnlyChecked = False
            .ShowHelp = False
            .ShowReadOnly = False

            ' Opens the dialog
            If .ShowDialog = DialogResult.OK Then

                selected_file_path = .FileName
                lblSelectedFile.Text = selected_file_path
                ' This is the only place the button is enabled, so an import always has a selected
                ' path.
                btnBeginImport.Enabled = True
                lblImportStatus.Text = "Click Begin import to start."
            End If
        End With
    End Sub

    Private Sub btnBeginImport_Click(sender As Object, e As EventArgs) Handles btnBeginImport.Click
        lblImportStatus.Text = "Clearing current database..."
        ' Existing resources and files are discarded before the import starts.
        generatorDatabase.ClearResourcesAndFiles()
        lblImportStatus.Text = "Importing former database..."
        generatorDatabase.Importv010(selected_file_path, pBarImport)

        has_anything_imported = True

        lblImportStatus.Text = "Importation completed."
        ' Disabling the button and clearing the path stops the same file being imported twice
        ' without selecting it again.
        btnBeginImport.Enabled = False
        selected_file_path = ""
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Private Sub frmImportOldResources_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If has_anything_imported Then

            mainForm.ReloadAll()

        End If
    End Sub
End Class
