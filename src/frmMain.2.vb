Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form

#Region "Character operations"

    ''' <summary>
    ''' Imports an MZ character JSON into a fresh generatorCharacter. Parts, colors or gradients
    ''' missing from the database are skipped, and the import still completes with a partial-import
    ''' notice.
    ''' </summary>
    Private Sub ImportMZJSONCharacter()
        Dim diaOpen As New OpenFileDialog
        With diaOpen
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "RPG Maker MZ Character JSON (*.json)|*.json"
            .Multiselect = False
            .ReadOnlyChecked = False
            .ShowHelp = False
            .ShowReadOnly = False
            .Title = "Opening character information"
        End With

        If diaOpen.ShowDialog() = DialogResult.OK Then
            loadingForm = New frmLoading

            Dim strCategory As String = ""
            Dim boolIsGrid As Boolean = False

            Dim rawJSON As String = ""
            ' The file is read fully and closed before parsing, so the parser never holds the file
            ' open.
            Using sr As New StreamReader(diaOpen.FileName) ' Reads the JSON
                rawJSON = sr.ReadToEnd()
            End Using
            ' IsImported is the only validity check. A file that fails it reaches the warning at
            ' the end of the method.
            Dim mzChara As New mzCharacter(rawJSON)
            If mzChara.IsImported Then ' If it's a valid datafile
                Dim missingGenResources As New List(Of String)
                Dim missingGenMaskColors As New List(Of String)
                Dim missingGenGradients As New List(Of String)

                ' The current character is only replaced once the file parses as MZ data, so an
                ' invalid file leaves the open character untouched.
                generatorCharacter = New genCharacter

                loadingForm.InitializeForm(Me, "Generating character data...", 0)

                For Each entry In mzChara.Patterns ' Stores each generator resource to add after generating the color gradients
                    Dim mzResourceName = mzChara.AssociateMZNameToResources(entry.Key) ' Gets the right resource name to use
                    ' A resource that is not found is recorded by name, and that part is left out
                    ' of the character.
                    If generatorDatabase.ResourceExists(mzResourceName) Then
                        Dim correspondingResource = generatorDatabase.GetResourceFromKey(mzResourceName)
                        ' The path is the category, the part and the time key joined by
                        ' backslashes, the same shape the MV import builds.
                        Dim categoryPath = mzChara.GetCategory() & "\" & correspondingResource.GetPart() & "\" & correspondingResource.GetTimeKey()

                        Dim realGradient As New Dictionary(Of String, genGradientColor) ' New gradient for our genCharacterElement
                        Dim masks = mzChara.AssociateMZMaskToPart(entry.Key) ' Gets the resource part name (mask color) to use
                        For Each rawMask In masks ' Prepare the mask color linked
                            ' A mask with no gradient entry in the file is skipped silently, and
                            ' the part keeps that mask uncolored.
                            If mzChara.Gradients.ContainsKey(rawMask) Then
                                Dim colorString = mzChara.AssociateMZColorToNames(mzChara.Gradients(rawMask), rawMask) ' Gets the right color name to use, depending on the previous key value (part name)
                                ' An empty color name is skipped without being recorded as
                                ' missing, so it never triggers the partial-import message.
                                If colorString <> "" Then
                                    Dim refGradient = generatorDatabase.GetGradientFromName(colorString)
                                    If refGradient IsNot Nothing Then
                                        ' Dictionary.Add throws if the same mask shows up twice in
                                        ' masks, so each mask must be listed only once per part.
                                        realGradient.Add(rawMask, refGradient)
                                    Else
                                        missingGenGradients.Add(colorString)
                                    End If
                                End If
                            End If
                        Next

                        ' Now, the part name will be added to our generator character, including eventual offset
                        If mzChara.Offsets.ContainsKey(entry.Key) Then
                            Dim offset = mzChara.Offsets(entry.Key)
                            ' A zero offset goes through the overload without an offset, so only a
                            ' real shift is stored on the element.
                            If offset.X <> 0 Or offset.Y <> 0 Then
                                generatorCharacter.AddElement(correspondingResource, categoryPath, correspondingResource.GetPart(), mzChara.Offsets(entry.Key), realGradient, everywhere_colors)
                            Else
                                generatorCharacter.AddElement(correspondingResource, categoryPath, correspondingResource.GetPart(), realGradient, everywhere_colors)
                            End If
                        Else
                            generatorCharacter.AddElement(correspondingResource, categoryPath, correspondingResource.GetPart(), realGradient, everywhere_colors)
                        End If

                    Else
                        missingGenResources.Add(mzResourceName)
                    End If
                Next

                ' The picture is generated before the data list is rebuilt, and both run before
                ' the first row is selected.
                loadingForm.ResetProgressBar("Generating character picture...", 0)
                GenerateCharacterPicture()
                loadingForm.ResetProgressBar("Refresh...", 0)
                RecreateCharacterDataList()
                ' The loading form is closed before any message box, so the notice is not shown
                ' while the loading form is still open.
                loadingForm.Close()

                UpdateFormTitle()
                ' This assumes RecreateCharacterDataList has filled the list whenever elements
                ' exist; an empty list here would throw on Items(0).
                If generatorCharacter.GetElements().Count > 0 Then lstCharacterData.Items(0).Selected = True

                ' The branches cover every non-empty combination of the three lists. When nothing
                ' is missing, no message is shown.
                If missingGenResources.Count > 0 And missingGenGradients.Count > 0 And missingGenMaskColors.Count > 0 Then
                    MessageBox.Show("The character has been imported. However, some resources, colors and mask colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count > 0 And missingGenGradients.Count > 0 And missingGenMaskColors.Count = 0 Then
                    MessageBox.Show("The character has been imported. However, some resources and colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count > 0 And missingGenGradients.Count = 0 And missingGenMaskColors.Count > 0 Then
                    MessageBox.Show("The character has been imported. However, some resources and mask colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count > 0 And missingGenGradients.Count = 0 And missingGenMaskColors.Count = 0 Then
                    MessageBox.Show("The character has been imported. However, some resources have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count = 0 And missingGenGradients.Count > 0 And missingGenMaskColors.Count > 0 Then
                    MessageBox.Show("The character has been imported. However, some colors and mask colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count = 0 And missingGenGradients.Count > 0 And missingGenMaskColors.Count = 0 Then
                    MessageBox.Show("The character has been imported. However, some colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count = 0 And missingGenGradients.Count = 0 And missingGenMaskColors.Count > 0 Then
                    MessageBox.Show("The character has been imported. However, some mask colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("The provided file doesn't correspond to a character file from RPG Maker MZ's character generator.", "Import failure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Imports one category of an MV character JSON. Returns without changes if the file has no
    ''' data for that category.
    ''' </summary>
    Private Sub ImportMVJSONCharacter(category As String)
        Dim diaOpen As New OpenFileDialog
        With diaOpen
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "RPG Maker MV Character JSON (*.json)|*.json"
            .Multiselect = False
            .ReadOnlyChecked = False
            .ShowHelp = False
            .ShowReadOnly = False
            .Title = "Opening character information"
        End With

        If diaOpen.ShowDialog() = DialogResult.OK Then
            loadingForm = New frmLoading

            Dim strCategory As String = ""
            Dim boolIsGrid As Boolean = False

            Dim rawJSON As String = ""
            Using sr As New StreamReader(diaOpen.FileName) ' Reads the JSON
                rawJSON = sr.ReadToEnd()
            End Using
            Dim mvChara As New mvCharacter(rawJSON)
            Dim mvCategory As List(Of mvCharacter.CharacterObject) = mvChara.GetCharacter(category)

            ' GetCharacter returns Nothing both for a non-MV file and for a file without this
            ' category. Both cases end in the same failure message.
            If mvCategory IsNot Nothing Then
                Dim missingGenResources As New List(Of String)
                Dim missingGenMaskColors As New List(Of String)
                Dim missingGenGradients As New List(Of String)

                generatorCharacter = New genCharacter

                loadingForm.InitializeForm(Me, "Generating character data...", 0)

                For Each charapart In mvCategory
                    ' A variation of -1 marks an unused slot. It is skipped and never counted as a
                    ' missing resource.
                    If charapart.variation > -1 Then
                        Dim mvResourceName = mvCharacter.AssociateMVNameToResources(charapart.name, category, charapart.variation) ' Gets the right resource name to use
                        If generatorDatabase.ResourceExists(mvResourceName) Then
                            Dim correspondingResource = generatorDatabase.GetResourceFromKey(mvResourceName)
                            ' The path uses the mapped category name rather than the argument
                            ' itself, joined as category\part\time key.
                            Dim categoryPath = mvCharacter.GetRealCategoryName(category) & "\" & correspondingResource.GetPart() & "\" & correspondingResource.GetTimeKey()

                            Dim realGradient As New Dictionary(Of String, genGradientColor) ' New gradient for our genCharacterElement
                            For Each rawmvGradient In charapart.gradient.Values ' Prepare the mask color linked
                                ' An index of -1 marks an unset gradient, so no mask color or
                                ' gradient is looked up for it.
                                If rawmvGradient.index > -1 Then
                                    ' Now, the grand addition! Prepare to endure what's below
                                    ' JSON -> genMaskColor -> genGradientColor -> Dictionary(Of genMaskColor, genGradientColor)

                                    Dim castedMaskColor = generatorDatabase.GetMaskFromColor(rawmvGradient.color) ' Gets the right mask color to consider
                                    If castedMaskColor IsNot Nothing Then ' If the color exists
                                        Dim key = castedMaskColor.GetKey ' Let's get the key (the part name)
                                        Dim colorString = mvCharacter.AssociateMVColorToNames(rawmvGradient.index) ' Gets the right color name to use, depending on the previous key value (part name)
                                        Dim refGradient = generatorDatabase.GetGradientFromName(colorString)
                                        If refGradient IsNot Nothing Then
                                            ' Two gradients whose colors map to the same mask key
                                            ' would make Add throw on the second one.
                                            realGradient.Add(key, refGradient)
                                        Else
                                            missingGenGradients.Add(colorString)
                                        End If
                                    Else
                                        ' The raw color is recorded because no mask exists to name
                                        ' it.
                                        missingGenMaskColors.Add(rawmvGradient.color.ToString)
                                    End If
                                End If
                            Next

                            ' Now, the part name will be added to our generator character
                            generatorCharacter.AddElement(correspondingResource, categoryPath, correspondingResource.GetPart(), realGradient, everywhere_colors)
                        Else
                            missingGenResources.Add(mvResourceName)
                        End If
                    End If
                Next

                loadingForm.ResetProgressBar("Generating character picture...", 0)
                GenerateCharacterPicture()
                loadingForm.ResetProgressBar("Refresh...", 0)
                RecreateCharacterDataList()
                loadingForm.Close()

                UpdateFormTitle()
                If generatorCharacter.GetElements().Count > 0 Then lstCharacterData.Items(0).Selected = True

                If missingGenResources.Count > 0 And missingGenGradients.Count > 0 And missingGenMaskColors.Count > 0 Then
                    MessageBox.Show("The character has been imported. However, some resources, colors and mask colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count > 0 And missingGenGradients.Count > 0 And missingGenMaskColors.Count = 0 Then
                    MessageBox.Show("The character has been imported. However, some resources and colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count > 0 And missingGenGradients.Count = 0 And missingGenMaskColors.Count > 0 Then
                    MessageBox.Show("The character has been imported. However, some resources and mask colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count > 0 And missingGenGradients.Count = 0 And missingGenMaskColors.Count = 0 Then
                    MessageBox.Show("The character has been imported. However, some resources have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count = 0 And missingGenGradients.Count > 0 And missingGenMaskColors.Count > 0 Then
                    MessageBox.Show("The character has been imported. However, some colors and mask colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count = 0 And missingGenGradients.Count > 0 And missingGenMaskColors.Count = 0 Then
                    MessageBox.Show("The character has been imported. However, some colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf missingGenResources.Count = 0 And missingGenGradients.Count = 0 And missingGenMaskColors.Count > 0 Then
                    MessageBox.Show("The character has been imported. However, some mask colors have not been found, probably because you edited/removed them.", "Partial import", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("The provided file doesn't correspond to a character file from RPG Maker MV's character generator.", "Import failure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

#End Region

#Region "Menu strip"

#Region "Root"

    Private Sub btnShiftLeft_Click(sender As Object, e As EventArgs) Handles btnShiftLeft.Click
        ' Nothing
    End Sub

#End Region

#End Region

#Region "Toolbar"

#Region "Root"

    ''' <summary>
    ''' Each toolbar button calls its menu handler, so the button and the menu item always behave
    ''' the same.
    ''' </summary>
    Private Sub barNew_Click(sender As Object, e As EventArgs) Handles barNew.Click
        mnuNewCharacter_Click(sender, e)
    End Sub

    Private Sub barOpen_Click(sender As Object, e As EventArgs) Handles barOpen.Click
        mnuOpenCharacterDialog_Click(sender, e)
    End Sub

    Private Sub barSet_Click(sender As Object, e As EventArgs) Handles barSet.Click
        mnuAddSetDialog_Click(sender, e)
    End Sub

    Private Sub barSave_Click(sender As Object, e As EventArgs) Handles barSave.Click
        mnuSaveCharacter_Click(sender, e)
    End Sub

    Private Sub barUndo_Click(sender As Object, e As EventArgs) Handles barUndo.Click
        mnuUndo_Click(sender, e)
    End Sub

    Private Sub barRedo_Click(sender As Object, e As EventArgs) Handles barRedo.Click
        mnuRedo_Click(sender, e)
    End Sub

    Private Sub barRnd_Click(sender As Object, e As EventArgs) Handles barRnd.Click
        mnuRandomizeCharacter_Click(sender, e)
    End Sub

    Private Sub barRndRules_Click(sender As Object, e As EventArgs) Handles barRndRules.Click
        mnuDefineRandomRules_Click(sender, e)
    End Sub

    Private Sub barExportPic_Click(sender As Object, e As EventArgs) Handles barExportPic.Click
        mnuExportPictures_Click(sender, e)
    End Sub

    Private Sub barDBCategory_Click(sender As Object, e As EventArgs) Handles barDBCategory.Click
        mnuCategories_Click(sender, e)
    End Sub

    Private Sub barDBTemplate_Click(sender As Object, e As EventArgs) Handles barDBTemplate.Click
        mnuTemplates_Click(sender, e)
    End Sub

    Private Sub barGradient_Click(sender As Object, e As EventArgs) Handles barGradient.Click
        mnuGradientColors_Click(sender, e)
    End Sub

    Private Sub barMaskColor_Click(sender As Object, e As EventArgs) Handles barMaskColor.Click
        mnuColors_Click(sender, e)
    End Sub

    Private Sub barResources_Click(sender As Object, e As EventArgs) Handles barResources.Click
        mnuManageResources_Click(sender, e)
    End Sub

    Private Sub barRXGE_Click(sender As Object, e As EventArgs) Handles barRXGE.Click
        mnuImportExportRGXE2_Click(sender, e)
    End Sub

#End Region

#End Region

#Region "Form"

    ''' <summary>
    ''' Cancelling keeps the form open when the user declines to lose the current character.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs)
        If Not AskForCharacterClose(EditorMessage.LoseCharacter) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub mnuHelp_Click(sender As Object, e As EventArgs) Handles mnuHelp.Click
        ' On .NET Framework, passing a URL to Process.Start opens it in the default browser.
        Process.Start("http://generator-help.example/mvxgen_tutorials.html")

    End Sub

#End Region

#Region "Import / Export"

    Private Sub mnuImportMVLike_Click(sender As Object, e As EventArgs) Handles mnuImportMVLike.Click
        ShowDialogForm(New frmImportMVLike, Me)
    End Sub


    ''' <summary>
    ''' Should not be used unless you and I know that your resource database must be erased immediately.
    ''' </summary>
    Private Sub mnuEraseDatabaseResources_Click(sender As Object, e As EventArgs) Handles mnuEraseDatabaseResources.Click
        ' Deletion cannot be undone, so it only proceeds on an explicit Yes.
        If MessageBox.Show("You've chosen to erase your entire database and resources. Doing so will remove everything, and this operation cannot be canceled. Are you sure you want to erase everything?", "Complete erasure of the database and resources", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
            ' The form is disabled so no command can touch the database while its folders are
            ' being removed.
            Me.Enabled = False
            ' Database is deleted before Resources. If this call throws, for example because the
            ' folder is already gone, Resources is not deleted and the restart does not happen.
            Directory.Delete(GetGeneratorPath() & "Database", True)
            Directory.Delete(GetGeneratorPath() & "Resources", True)
            ' Restarting reloads the editor from the now-empty folders instead of keeping stale
            ' data in memory.
            Application.Restart()
        End If
    End Sub

    Private Sub mnuImportOldDatabaseResources_Click(sender As Object, e As EventArgs) Handles mnuImportOldDatabaseResources.Click
        ShowDialogForm(New frmImportOldResources, Me)
    End Sub

    Private Sub ImportRPGMakerMZResourcesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportRPGMakerMZResourcesToolStripMenuItem.Click
        ShowDialogForm(New frmImportMZ, Me)
    End Sub


#End Region

#Region "Preview sidebar"

    Private Sub btnShiftDown_Click(sender As Object, e As EventArgs) Handles btnShiftDown.Click
        ' Nothing
    End Sub

    Private Sub btnZoomMinus_Click(sender As Object, e As EventArgs) Handles btnZoomMinus.Click
        ' TrackBar throws if Value leaves Minimum..Maximum, so the step only happens inside the
        ' range.
        If sldZoom.Value > sldZoom.Minimum Then
            sldZoom.Value -= 1
            ' The label shows the factor as a percentage: a factor of 1.5 displays as "150 %".
            lblZoom.Text = (100 * ZoomFactor(sldZoom.Value)).ToString & " %"
            DrawPreview()
        End If
    End Sub

    Private Sub btnZoomPlus_Click(sender As Object, e As EventArgs) Handles btnZoomPlus.Click
        ' The same range guard as zoom out, applied at the upper bound.
        If sldZoom.Value < sldZoom.Maximum Then
            sldZoom.Value += 1
            lblZoom.Text = (100 * ZoomFactor(sldZoom.Value)).ToString & " %"
            DrawPreview()
        End If
    End Sub

#End Region

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
