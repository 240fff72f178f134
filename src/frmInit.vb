''' <summary>
''' Lets the user pick a starting template and sets the program up for it. Changing the list
''' selection shows a description of the chosen option. Done creates the basic folders, initializes
''' generatorDatabase for that option and opens a new frmMain as mainForm. For the two RPG Maker
''' options it then shows the matching import form with mainForm passed in, and finally closes
''' itself.
''' </summary>
Public Class frmInit
    Private Sub lstMaker_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstMaker.SelectedIndexChanged
        Dim tmpDescription As String = ""
        ' Assumes an item is selected; frmInit_Load selects the first entry before the user can
        ' interact.
        Dim selectedMaker As String = lstMaker.SelectedItem.ToString()

        ' The strings must match the list entries exactly; any other entry leaves the description
        ' blank.
        Select Case selectedMaker
            Case "RPG Maker MZ"
                tmpDescription = "This option predefines the database like RPG Maker MZ's generator, with the following templates:" & vbNewLine & vbNewLine &
                    "- Faceset : 144×144 pixels, 4×2 facesets per sheet." & vbNewLine &
                    "- Charset : 48×48 pixels, 3x4 sprites per set, 4×2 sets per sheet." & vbNewLine &
                    "- Damage : 48×48 pixles, 3×1 sprites per set, 4×8 sets per sheet." & vbNewLine &
                    "- Sideview : 64×64 pixels, 9×6 sprites per sheet."

            Case "RPG Maker MV"
                tmpDescription = "This option predefines the database like RPG Maker MV's generator, with the following templates:" & vbNewLine & vbNewLine &
                    "- Faceset : 144×144 pixels, 4×2 facesets per sheet." & vbNewLine &
                    "- Charset : 48×48 pixels, 3x4 sprites per set, 4×2 sets per sheet." & vbNewLine &
                    "- Damage : 48×48 pixles, 3×1 sprites per set, 4×8 sets per sheet." & vbNewLine &
                    "- Sideview : 64×64 pixels, 9×6 sprites per sheet."

            Case "Custom"
                tmpDescription = "This option leaves the database empty. You'll have to configure everything by yourself. Be sure to read the tutorials."
        End Select

        lblDescription.Text = tmpDescription
    End Sub
    Private Sub frmInit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting the index raises SelectedIndexChanged, so the description is filled as soon as
        ' the form opens and btnDone_Click has a selection to read.
        lstMaker.SelectedIndex = 0
    End Sub

    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        ' Runs before the branch, so folders are created even for an unmatched entry.
        CreateBasicFolders()
        Dim selectedMaker As String = lstMaker.SelectedItem.ToString()

        Select Case selectedMaker
            Case "RPG Maker MZ"
                'initialize MZ
                generatorDatabase.InitializeDatabaseForMZ()

                mainForm = New frmMain
                ShowForm(mainForm)

                ' Runs only after mainForm exists and has been shown, so it can be passed along.
                ShowDialogForm(New frmImportMZ(), mainForm)
            Case "RPG Maker MV"
                'initialize MV
                generatorDatabase.InitializeDatabaseForMV()

                mainForm = New frmMain
                ShowForm(mainForm)

                ShowDialogForm(New frmImportMV(), mainForm)
            Case "Custom"
                'initialize custom
                generatorDatabase.InitializeDatabaseForCustom()

                mainForm = New frmMain
                ShowForm(mainForm)
        End Select

        ' Reached after every branch, so this form always closes once Done has run.
        Close()
    End Sub
End Class
