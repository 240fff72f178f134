''' <summary>
''' Lets the user choose an RPG Maker MZ Generator folder, checks it, and passes it to
''' generatorDatabase.ImportMZFolder along with this form's progress bar and status label. On load
''' the path is filled from the registry, and each later text change re-runs the check, which
''' enables Import only when the four grad_*.png files exist. After an import, a timer counts down,
''' then reloads mainForm and closes the form.
''' </summary>
Public Class frmImportMZ
    ''' <summary>
    ''' Set after an import so that a manual close also reloads mainForm.
    ''' </summary>
    Private has_anything_imported As Boolean = False

    Private Sub frmImportMZ_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sRegKey As String
        Try
            ' When the value is absent, GetValue returns Nothing and ToString throws, so the Catch
            ' clears the path.
            sRegKey = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\KADOKAWA\RPGMZ", "applicationpath", Nothing).ToString()
            txtPageDefaultMZPath.Text = sRegKey + "\Generator"
        Catch ex As Exception
            txtPageDefaultMZPath.Text = ""

        End Try

        CheckPathValidity()
    End Sub

    Private Sub CheckPathValidity()
        Dim path As String = txtPageDefaultMZPath.Text
        Dim bCorrectPath As Boolean = True

        If IO.Directory.Exists(path) Then
            ' The trailing backslash lets file names be appended directly, e.g. "C:\MZ\Generator"
            ' gives "C:\MZ\Generator\grad_common.png".
            If Strings.Right(path, 1) <> "\" Then
                path = path & "\"
            End If

            ' Non-short-circuit And runs all four checks, and any missing file leaves the result
            ' False.
            bCorrectPath = bCorrectPath And IO.File.Exists(path & "grad_common.png")
            bCorrectPath = bCorrectPath And IO.File.Exists(path & "grad_eyes.png")
            bCorrectPath = bCorrectPath And IO.File.Exists(path & "grad_hair.png")
            bCorrectPath = bCorrectPath And IO.File.Exists(path & "grad_skin.png")

        Else
            bCorrectPath = False
        End If

        If bCorrectPath Then
            btnBeginImport.Enabled = True
            lblPageDefaultMZImportStatus.Text = ""
        Else
            btnBeginImport.Enabled = False
            lblPageDefaultMZImportStatus.Text = "Please select the MZ Generator folder to import the resources."
        End If

        pBarPageDefaultMZ.Visible = False
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Stops any running countdown so that the tick handler cannot reload and close a second
        ' time.
        timeCloseWindow.Stop()
        If has_anything_imported Then
            mainForm.ReloadAll()
        End If
        Close()
    End Sub

    Private Sub btnBeginImport_Click(sender As Object, e As EventArgs) Handles btnBeginImport.Click
        lblPageDefaultMZImportStatus.Text = "Importation..."
        generatorDatabase.ImportMZFolder(txtPageDefaultMZPath.Text, pBarPageDefaultMZ, lblPageDefaultMZImportStatus)
        lblPageDefaultMZImportStatus.Text = "Importation completed."
        has_anything_imported = True
        timeCloseWindow.Start()
    End Sub

    Private Sub txtPageDefaultMZPath_TextChanged(sender As Object, e As EventArgs) Handles txtPageDefaultMZPath.TextChanged
        CheckPathValidity()
    End Sub

    Private Sub timeCloseWindow_Tick(sender As Object, e As EventArgs) Handles timeCloseWindow.Tick
        ' Static keeps k across ticks and it is never reset, so the button shows 4, 3, 2, 1, 0
        ' before the form closes.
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
        browserFolder.Description = "Select the Generator folder of RPG Maker MZ installation"

        If browserFolder.ShowDialog = DialogResult.OK Then
            txtPageDefaultMZPath.Text = browserFolder.SelectedPath
        End If
    End Sub
End Class
