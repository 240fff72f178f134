''' <summary>
''' Prepares a fresh log folder, checks that the basic folders and database files exist, then either
''' opens the initialization form or reads the database and opens the main form. In both paths it
''' runs an update check and closes itself.
''' </summary>
Public Class frmStartup

    Private Sub frmStartup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SafeDirectoryCreation(GetLogFolder())
        ResetLogs()

        AddLog(LOG_FILE.Startup, "Startup of the Extended RPG Maker Generator")
        AddLog(LOG_FILE.Startup, "Version:  " & generatorVersion)
        AddLog(LOG_FILE.Startup, "------------------------------------")

        ' Stays true on any failed check; only both checks passing clear it.
        Dim initRequired As Boolean = True

        If BasicFoldersExist() = True Then
            AddLog(LOG_FILE.Startup, "Checking basic folders: OK")

            ' Database files are checked only when the basic folders exist.
            If DatabaseFilesExist() = True Then
                AddLog(LOG_FILE.Startup, "Checking database files: OK")

                initRequired = False
            Else
                AddLog(LOG_FILE.Startup, "Checking database files: NOK")
            End If

        Else
            AddLog(LOG_FILE.Startup, "Checking basic folders: NOK")
        End If

        loadingForm = New frmLoading()
        CreateAlphaBrush(16)

        If initRequired = True Then
            AddLog(LOG_FILE.Startup, "Initialization of the generator required. Opening Initialization form.")
            ShowForm(frmInit)

            CheckUpdatesAndClose()
        Else
            AddLog(LOG_FILE.Startup, "Reading generator database.")
            ' The database is read before frmMain is constructed.
            generatorDatabase.ReadDatabase()

            AddLog(LOG_FILE.Startup, "Database loaded. Opening Main form.")
            mainForm = New frmMain()
            ShowForm(mainForm)

            CheckUpdatesAndClose()
        End If
    End Sub

    Private Sub CheckUpdatesAndClose()
        ' The notice shows only when IsUpToDate returns "N"; any other result shows nothing.
        If IsUpToDate() = "N" Then MessageBox.Show("Version " & serverVersion & " of the RPG Maker Extended Generator has been released. You can download it on Cymenex's website, or through the RPG Maker official forum.", "New version released", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Me.Close()
    End Sub

End Class
