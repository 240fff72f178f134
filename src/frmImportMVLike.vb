Imports System.IO

Public Class frmImportMVLike

    Dim has_anything_imported As Boolean = False


    'Check whether the import is possible or not
    Dim is_folder_correct As Boolean = False

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        'In this function, the browse button will show a dialog box and automatically fill the txtFolder's text with the selected path
        Dim fdlg As FolderBrowserDialog = New FolderBrowserDialog()
        fdlg.ShowNewFolderButton = False
        fdlg.Description = "Select the folder containing your resources"

        If fdlg.ShowDialog() = DialogResult.OK Then
            txtFolder.Text = fdlg.SelectedPath
        End If
    End Sub

    Private Sub txtFolder_TextChanged(sender As Object, e As EventArgs) Handles txtFolder.TextChanged
        'In this function, a check will be done once the Folder's text is changed.
        CheckFolder()
        ' CheckFolder must run first because CheckImportAbility reads is_folder_correct.
        CheckImportAbility()
    End Sub

    Private Sub txtPrefix_TextChanged(sender As Object, e As EventArgs) Handles txtPrefix.TextChanged
        ' Only the text boxes are rechecked here; the folder's structure is not scanned again.
        CheckImportAbility()
    End Sub

    Private Sub txtTags_TextChanged(sender As Object, e As EventArgs) Handles txtTags.TextChanged
        CheckImportAbility()
    End Sub

    Private Sub txtAuthors_TextChanged(sender As Object, e As EventArgs) Handles txtAuthors.TextChanged
        CheckImportAbility()
    End Sub

    Private Sub CheckFolder()
        'To begin with, the folder will be considered incorrect
        is_folder_correct = False

        'Retrieve the folder from the folder's text box
        Dim folder As String
        folder = Trim(txtFolder.Text)

        'Add the last backslash if it is not there
        If Strings.Right(folder, 1) <> "\" Then
            folder = folder + "\"
        End If

        'If the directory exists, check files and properties to know if it is the right directory
        If (Directory.Exists(folder)) Then
            ' These entries come back as full paths; their last name is matched against
            ' "Variation", whichever separator the platform put before it.
            Dim subFolders = Directory.GetDirectories(folder)

            'Inside, if there are no subfolders, and if it is not the Variation folder, the folder is incorrect
            'That same logic should apply for every subfolder


            If subFolders.Select(AddressOf Path.GetFileName).Contains("Variation") And subFolders.Count >= 2 Then
                'Everything is fine, and it can be considered as a potentially correct directory
                is_folder_correct = True

                'Do the other checks to dig into the sub-folder
                For Each subFolder As String In subFolders
                    ' A folder counts as correct only if it holds a Variation subfolder, has at
                    ' least two subfolders, and every subfolder except Variation has subfolders of
                    ' its own. For example, Root\Variation with Root\Body\Male passes, but an
                    ' empty Root\Body fails it.
                    If Directory.GetDirectories(subFolder).Count() = 0 Then
                        'If it is the Variation folder, no need to check for subfolders
                        If Path.GetFileName(subFolder) <> "Variation" Then
                            is_folder_correct = False
                        End If
                    End If
                Next

            End If

        End If

    End Sub

    Private Sub CheckImportAbility()
        'First of all, the import button is clickable only if everything is alright
        'Otherwise, a comment will tell that you have to complete something before starting importing

        'Variable that checks if you can, or cannot, click the "Import" button
        Dim can_import As Boolean = True

        Dim prefix, authors, tags As String

        'Retrieving datas from the text boxes
        prefix = txtPrefix.Text
        ' Authors and tags are trimmed for the check, but the prefix is not; its keys go through
        ' txtPrefix_KeyPress.
        authors = Trim(txtAuthors.Text)
        tags = Trim(txtTags.Text)

        'The importation of a filled folder is only possible when certain things are completed
        'Firstly, a prefix must exist
        'Secondly, the folder must exist
        'Thirdly, the author text box cannot be empty
        'Fourthly, the tag text box cannot be empty

        If prefix <> "" And authors <> "" And tags <> "" Then
            ' A missing prefix, author or tag is reported before a wrong folder.
            If Not is_folder_correct Then
                can_import = False
                lblImportStatus.Text = "Select a folder that matches the RPG Maker MV directory structure."

            End If

        Else
            lblImportStatus.Text = "Please make sure to add at least, a prefix, one author and one tag."
            can_import = False

        End If


        If can_import Then
            lblImportStatus.Text = ""
        End If

        btnBeginImport.Enabled = can_import

        'Show the progress bar only if it is possible to import
        pBarImport.Visible = can_import

    End Sub

    Private Sub txtPrefix_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPrefix.KeyPress
        If Not IsAlphanumericalChar(e.KeyChar) Then

            ' Rejected keys are dropped, so they never reach the prefix box.
            e.KeyChar = Chr(0)
            e.Handled = True
        End If
    End Sub

    Private Sub frmImportMVLike_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'When loading the frame, automatically put the correct prefix based on the prefix set in the database

        'First of all, check if NI already exists
        Dim prefixes As List(Of String) = generatorDatabase.GetAllPrefixes()

        'A temporary value will be used to change the prefix further
        Dim suffix As Integer = 0

        'The new prefix will by default be NI
        Dim new_prefix As String = "NI"

        'Then, it is tested if the id is already taken. First if the ID is NI, then NI1, NI2 and so on.

        While prefixes.Contains(new_prefix)
            ' If NI and NI1 are taken, this stops at NI2.
            suffix += 1
            new_prefix = "NI" + suffix.ToString()
        End While

        'Once the loop is broken because the ID or prefix is not yet taken, use it
        txtPrefix.Text = new_prefix

        txtFolder.Select()

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnBeginImport_Click(sender As Object, e As EventArgs) Handles btnBeginImport.Click
        'When clicked, this function will begin the importation of the assets present in the folder based on the prefix
        lblImportStatus.Text = "Importation..."

        ' The progress bar and status label are passed in so the import can update them while it
        ' runs.
        generatorDatabase.ImportMVLikeFolder(Trim(txtFolder.Text), txtPrefix.Text, txtTags.Text, txtAuthors.Text, pBarImport, lblImportStatus)

        lblImportStatus.Text = "Importation completed."
        ' This is read on closing to decide whether the main window reloads.
        has_anything_imported = True
    End Sub

    Private Sub frmImportMVLike_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If has_anything_imported Then
            ' The reload happens only after at least one import, so closing without importing does
            ' not refresh the main window.
            mainForm.ReloadAll()
        End If
    End Sub
End Class
