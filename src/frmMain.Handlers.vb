' Event handlers and helpers of the main window, which edit the character in generatorCharacter
' against the resources, masks, gradients and templates of generatorDatabase. Every edit follows
' one path: the affected layers are drawn into the drawn_templates cache, RefreshPreview composes
' picture_preview from that cache, and DrawPreview scales the result onto picPreview.
' AfterCharacterChange, or the same steps written out, then rebuilds the character list, records
' an undo snapshot and updates the title. The is_setup_gui flag is shared by most list handlers:
' it is raised while the code fills or selects items itself, so the change events that this raises
' return at once. ReloadAll runs SetupGUI, which builds existing_colors, everywhere_colors and the
' color list views, before any picture is drawn or any file is opened.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form

#Region "Character operations"

    ''' <summary>
    ''' Replaces the character with the one described by an mzCharacter JSON file. Each pattern
    ''' entry is mapped to a database resource, its masks are mapped to gradients, and the entry's
    ''' offset is applied if it has one. Names that cannot be found are collected instead of
    ''' stopping the import, and a single summary message reports them at the end.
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

        ' If the dialog is cancelled, nothing is changed, so generatorCharacter keeps the same
        ' instance. ImportJSONCharacter relies on this to decide whether to start a new undo
        ' history.
        If diaOpen.ShowDialog() = DialogResult.OK Then
            loadingForm = New frmLoading

            Dim strCategory As String = ""
            Dim boolIsGrid As Boolean = False

            Dim rawJSON As String = ""
            Using sr As New StreamReader(diaOpen.FileName) ' Reads the JSON
                rawJSON = sr.ReadToEnd()
            End Using
            ' The whole file is passed to mzCharacter, and IsImported reports whether its content
            ' was recognised. When it is False, the current character stays as it was.
            Dim mzChara As New mzCharacter(rawJSON)
            If mzChara.IsImported Then ' If it's a valid datafile
                Dim missingGenResources As New List(Of String)
                Dim missingGenMaskColors As New List(Of String)
                Dim missingGenGradients As New List(Of String)

                ' The new character is created only once the file is known to be valid, so a
                ' rejected file leaves the open character untouched.
                generatorCharacter = New genCharacter

                loadingForm.InitializeForm(Me, "Generating character data...", 0)

                ' Each entry key is a part name from the JSON file. It is translated twice: once
                ' into a resource key of the database, and once into the list of masks used for
                ' that part.
                For Each entry In mzChara.Patterns ' Stores each generator resource to add after generating the color gradients
                    Dim mzResourceName = mzChara.AssociateMZNameToResources(entry.Key) ' Gets the right resource name to use
                    If generatorDatabase.ResourceExists(mzResourceName) Then
                        Dim correspondingResource = generatorDatabase.GetResourceFromKey(mzResourceName)
                        ' The element name follows the category\part\time key pattern that
                        ' GetElementName also builds. For example, category Kid, part Face and
                        ' time key 01 give Kid\Face\01. lstCharacterData_MouseClick later reads
                        ' the first segment back to select the category.
                        Dim categoryPath = mzChara.GetCategory() & "\" & correspondingResource.GetPart() & "\" & correspondingResource.GetTimeKey()

                        Dim realGradient As New Dictionary(Of String, genGradientColor) ' New gradient for our genCharacterElement
                        Dim masks = mzChara.AssociateMZMaskToPart(entry.Key) ' Gets the resource part name (mask color) to use
                        ' A mask without an entry in mzChara.Gradients is skipped, and so is one
                        ' whose color maps to an empty string. Only a color name that maps to a
                        ' string but has no gradient in the database is reported as missing.
                        For Each rawMask In masks ' Prepare the mask color linked
                            If mzChara.Gradients.ContainsKey(rawMask) Then
                                Dim colorString = mzChara.AssociateMZColorToNames(mzChara.Gradients(rawMask), rawMask) ' Gets the right color name to use, depending on the previous key value (part name)
                                If colorString <> "" Then
                                    Dim refGradient = generatorDatabase.GetGradientFromName(colorString)
                                    If refGradient IsNot Nothing Then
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
                            ' An offset of (0,0) takes the same overload as having no offset at
                            ' all, so the element only gets an offsets entry when it has actually
                            ' moved.
                            If offset.X <> 0 Or offset.Y <> 0 Then
                                generatorCharacter.AddElement(correspondingResource, categoryPath, correspondingResource.GetPart(), mzChara.Offsets(entry.Key), realGradient, everywhere_colors)
                            Else
                                generatorCharacter.AddElement(correspondingResource, categoryPath, correspondingResource.GetPart(), realGradient, everywhere_colors)
                            End If
                        Else
                            generatorCharacter.AddElement(correspondingResource, categoryPath, correspondingResource.GetPart(), realGradient, everywhere_colors)
                        End If

                    Else
                        ' The resource key is recorded and the part is left out of the character.
                        ' The remaining parts are still imported.
                        missingGenResources.Add(mzResourceName)
                    End If
                Next

                ' The layer cache is rebuilt from scratch because every element is new. The
                ' progress form stays open until the list has been refilled.
                loadingForm.ResetProgressBar("Generating character picture...", 0)
                GenerateCharacterPicture()
                loadingForm.ResetProgressBar("Refresh...", 0)
                RecreateCharacterDataList()
                loadingForm.Close()

                UpdateFormTitle()
                ' The first element is selected so that its masks appear in lstColors straight
                ' away. A character with no elements is left with nothing selected.
                If generatorCharacter.GetElements().Count > 0 Then lstCharacterData.Items(0).Selected = True

                ' Each combination of non-empty missing lists has its own message; for instance,
                ' only resources and colors missing gives the second message. When all three lists
                ' are empty, no message is shown.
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
                ' The open character is not changed when the file is rejected.
                MessageBox.Show("The provided file doesn't correspond to a character file from RPG Maker MZ's character generator.", "Import failure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the character with one category of an mvCharacter JSON file. The category argument
    ''' names the body type, and every part of that type with a chosen variation becomes an element.
    ''' Masks are found by their color value, and gradients by the color index stored in the file.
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
            ' Nothing here means the file has no data for this category, which is handled the same
            ' way as a file that is not valid.
            Dim mvCategory As List(Of mvCharacter.CharacterObject) = mvChara.GetCharacter(category)

            If mvCategory IsNot Nothing Then
                Dim missingGenResources As New List(Of String)
                Dim missingGenMaskColors As New List(Of String)
                Dim missingGenGradients As New List(Of String)

                generatorCharacter = New genCharacter

                loadingForm.InitializeForm(Me, "Generating character data...", 0)

                For Each charapart In mvCategory
                    ' A variation of -1 marks a part that is not used, so it produces no element
                    ' and is not reported as missing.
                    If charapart.variation > -1 Then
                        ' The resource key depends on the part name, the category and the
                        ' variation together. The same part name can therefore give a different
                        ' resource for male, female and kid.
                        Dim mvResourceName = mvCharacter.AssociateMVNameToResources(charapart.name, category, charapart.variation) ' Gets the right resource name to use
                        If generatorDatabase.ResourceExists(mvResourceName) Then
                            Dim correspondingResource = generatorDatabase.GetResourceFromKey(mvResourceName)
                            ' The folder-style name uses the category name returned by
                            ' GetRealCategoryName, not the raw argument, so it matches the
                            ' database's own category names.
                            Dim categoryPath = mvCharacter.GetRealCategoryName(category) & "\" & correspondingResource.GetPart() & "\" & correspondingResource.GetTimeKey()

                            Dim realGradient As New Dictionary(Of String, genGradientColor) ' New gradient for our genCharacterElement
                            For Each rawmvGradient In charapart.gradient.Values ' Prepare the mask color linked
                                ' A gradient index of -1 means the mask keeps no color, so it is
                                ' left out of realGradient rather than recorded as missing.
                                If rawmvGradient.index > -1 Then
                                    ' Now, the grand addition! Prepare to endure what's below
                                    ' JSON -> genMaskColor -> genGradientColor -> Dictionary(Of genMaskColor, genGradientColor)

                                    Dim castedMaskColor = generatorDatabase.GetMaskFromColor(rawmvGradient.color) ' Gets the right mask color to consider
                                    If castedMaskColor IsNot Nothing Then ' If the color exists
                                        Dim key = castedMaskColor.GetKey ' Let's get the key (the part name)
                                        Dim colorString = mvCharacter.AssociateMVColorToNames(rawmvGradient.index) ' Gets the right color name to use, depending on the previous key value (part name)
                                        Dim refGradient = generatorDatabase.GetGradientFromName(colorString)
                                        If refGradient IsNot Nothing Then
                                            realGradient.Add(key, refGradient)
                                        Else
                                            missingGenGradients.Add(colorString)
                                        End If
                                    Else
                                        ' The raw color value is stored as text, because there is
                                        ' no mask key for it to be reported under.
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

                ' As in the other import, the full layer cache is redrawn and the list is refilled
                ' before the progress form closes.
                loadingForm.ResetProgressBar("Generating character picture...", 0)
                GenerateCharacterPicture()
                loadingForm.ResetProgressBar("Refresh...", 0)
                RecreateCharacterDataList()
                loadingForm.Close()

                UpdateFormTitle()
                If generatorCharacter.GetElements().Count > 0 Then lstCharacterData.Items(0).Selected = True

                ' The message chain works the same way as in the other import: a combination of
                ' missing kinds picks its message, and no message appears when nothing is missing.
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
                ' The character on screen is kept when the file has no data for the requested
                ' category.
                MessageBox.Show("The provided file doesn't correspond to a character file from RPG Maker MV's character generator.", "Import failure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws every template's layers of generatorCharacter into drawn_templates, then the preview.
    ''' </summary>
    Private Sub GenerateCharacterPicture()
        ' A new cache is built with one layer dictionary per template. This is a full redraw,
        ' whereas the element buttons redraw only the layers that changed through
        ' RedrawElementAllTemplates.
        drawn_templates = New Dictionary(Of String, Dictionary(Of String, Image))
        For Each tkey As String In generatorDatabase.GetTemplateList()
            drawn_templates.Add(tkey, generatorDatabase.GenerateTemplateCharacterLayerImages(tkey))
        Next
        RefreshPreview()
    End Sub

    ''' <summary>
    ''' Rebuilds picture_preview from the cached layers. A database without templates has no
    ''' preview, since the templates' area is then empty.
    ''' </summary>
    Private Sub RefreshPreview()
        ' A template count of zero gives no preview picture, and DrawPreview then clears
        ' picPreview.
        If generatorDatabase.GetTemplateCount() > 0 Then
            picture_preview = generatorDatabase.GenerateCharacterImagePreviewFromLayers(drawn_templates)
        Else
            picture_preview = Nothing
        End If
        DrawPreview()
    End Sub

    ''' <summary>
    ''' One item per character element, in the character's order, so an item's index is the
    ''' element's index in GetElements.
    ''' </summary>
    Private Sub RecreateCharacterDataList()
        ' Icons are added to imlCharacterData in the same loop as the items, so image index i
        ' always belongs to item i. A missing icon is replaced so that this alignment holds.
        Dim elements As List(Of genCharacter.CharacterElement) = generatorCharacter.GetElements()
        ' BeginUpdate and EndUpdate keep the list from repainting once per added item.
        lstCharacterData.BeginUpdate()
        lstCharacterData.Items.Clear()
        imlCharacterData.Images.Clear()
        For i As Integer = 0 To elements.Count - 1
            Dim icon As Image = elements(i).resource.GetIcon()
            If icon Is Nothing Then icon = My.Resources.MissingIcon
            imlCharacterData.Images.Add(icon)

            Dim lvi As New ListViewItem(elements(i).resource.GetPart(), i)
            lvi.ToolTipText = elements(i).resource.GetKey()
            lstCharacterData.Items.Add(lvi)
        Next
        lstCharacterData.EndUpdate()
        ' The list was cleared, so the selection-dependent state (masks, buttons and shift labels)
        ' is worked out again. It starts with nothing selected.
        UpdateCharacterDataSelection()
    End Sub

    ''' <summary>
    ''' Follows a change of the character, once its picture is redrawn: character list with the
    ''' given element selected, an undo step and the title.
    ''' </summary>
    Private Sub AfterCharacterChange(selected_index As Integer)
        ' The list rebuild clears the selection, so the requested index is reselected afterwards.
        ' Any index outside the new item range, -1 included, leaves nothing selected.
        RecreateCharacterDataList()
        If selected_index > -1 And selected_index < lstCharacterData.Items.Count Then lstCharacterData.Items(selected_index).Selected = True
        ' The undo snapshot is taken after the picture and list reflect the change, so each step
        ' matches what is on screen.
        AddUndoStep()
        UpdateFormTitle()
    End Sub

    Private Sub UpdateFormTitle()
        ' For example, a character saved as hero.rxgc2 with pending changes gives a title ending
        ' in "hero.rxgc2 *", while one never saved shows "New character".
        Dim title As String = "RPG Maker Extended Generator - "
        If generatorCharacter.GetSavePath() = "" Then
            title &= "New character"
        Else
            title &= IO.Path.GetFileName(generatorCharacter.GetSavePath())
        End If
        If generatorCharacter.NeedSave() Then title &= " *"
        Me.Text = title
    End Sub

    ''' <summary>
    ''' Returns True when the caller may go on: nothing to save, the character saved, or the user
    ''' chose to go on without saving. Cancel, or a save dialog left, returns False.
    ''' </summary>
    Private Function AskForCharacterClose(message As EditorMessage) As Boolean
        ' A character without pending changes never triggers the question.
        If Not generatorCharacter.NeedSave() Then Return True

        Dim text As String
        If message = EditorMessage.DatabaseOpens Then
            text = "A database editor is opening, and its changes can alter the current character, which isn't saved. Do you want to save it first?"
        Else
            text = "The current character hasn't been saved, and its changes will be lost. Do you want to save it first?"
        End If

        Select Case MessageBox.Show(Me, text, "Unsaved character", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes
                ' Saving uses the character's own path, or asks for one if it has none. Leaving
                ' that save dialog makes SaveCharacter return False, which here blocks the caller
                ' like Cancel does.
                Return SaveCharacter(False)
            Case DialogResult.No
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Saves to the character's own path, or asks for one for Save As and for a character never
    ''' saved. The extension chosen decides between a character and a set file.
    ''' </summary>
    Private Function SaveCharacter(save_as As Boolean) As Boolean
        Dim path As String = generatorCharacter.GetSavePath()

        If save_as Or path = "" Then
            Dim diaSave As New SaveFileDialog
            With diaSave
                .Filter = "Character (*.rxgc2)|*.rxgc2|Character set (*.rxgs2)|*.rxgs2"
                ' FilterIndex is 1-based, so a set character opens with the .rxgs2 filter
                ' preselected and any other character with .rxgc2.
                .FilterIndex = If(generatorCharacter.IsSet(), 2, 1)
                .InitialDirectory = chara_save_path
                .OverwritePrompt = True
                .Title = "Saving character information"
            End With
            ' Closing the dialog returns False, and callers such as AskForCharacterClose treat
            ' that as a reason not to go on.
            If diaSave.ShowDialog() <> DialogResult.OK Then Return False
            path = diaSave.FileName
        End If

        ' The chosen path is also used for the recent lists and the title, so both name the file
        ' just written.
        generatorCharacter.Save(path)
        AddRecentFile(path)
        UpdateFormTitle()
        Return True
    End Function

    Friend Sub OpenCharacterFile(path As String)
        ' The question is asked before the file is checked. A Cancel answer therefore stops
        ' without any message about the file.
        If Not AskForCharacterClose(EditorMessage.LoseCharacter) Then Return

        ' The file is validated before anything is cleared, so a wrong file leaves the character,
        ' its colors and its undo history unchanged.
        If Not IO.File.Exists(path) OrElse Not generatorCharacter.IsValidFile(path) Then
            MessageBox.Show("The file " & path & " isn't a character or set file of the generator.", "Opening failure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' The colors shared by every element are emptied but keep their mask keys, so Open can
        ' fill them from the file through everywhere_colors.
        ClearEverywhereColors()
        ' Open reports its progress on loadingForm.
        loadingForm = New frmLoading
        ' The returned messages describe whatever could not be restored. An empty list means
        ' everything was opened.
        Dim messages As List(Of String) = generatorCharacter.Open(path, everywhere_colors, existing_colors)
        loadingForm.Close()

        AddRecentFile(path)
        ' Opening replaces every element, so all layers are redrawn. ResetUndo then makes the
        ' opened state the first step of the undo history.
        GenerateCharacterPicture()
        RecreateCharacterDataList()
        ResetUndo()
        UpdateFormTitle()

        If messages.Count > 0 Then MessageBox.Show("The character has been opened. However:" & vbNewLine & String.Join(vbNewLine, messages), "Partial opening", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Merges the elements of a set file into the open character.
    ''' </summary>
    Friend Sub AddSetFile(path As String)
        ' Unlike opening a file, adding a set merges into the current character, so the user is
        ' not asked about unsaved changes.
        If Not IO.File.Exists(path) OrElse Not generatorCharacter.IsSetFile(path) Then
            MessageBox.Show("The file " & path & " isn't a set file of the generator.", "Adding failure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        loadingForm = New frmLoading
        ' The set's elements are added to the existing ones. everywhere_colors and existing_colors
        ' are passed so the set's colors can be resolved against the database.
        Dim messages As List(Of String) = generatorCharacter.AddSet(path, everywhere_colors, existing_colors, True)
        loadingForm.Close()

        ' Only the recent sets list is updated here, because the set file was merged rather than
        ' opened as the current character.
        AddToRecentList(recent_sets, path, GetRecentsetsFile())
        RefreshRecentMenus()
        GenerateCharacterPicture()
        ' No element is selected afterwards, and AfterCharacterChange records one undo step for
        ' the whole set.
        AfterCharacterChange(-1)

        If messages.Count > 0 Then MessageBox.Show("The set has been added. However:" & vbNewLine & String.Join(vbNewLine, messages), "Partial addition", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub ClearEverywhereColors()
        ' The loop runs over a copy of the keys, which keeps it separate from the writes into
        ' everywhere_colors. Every key remains, with its value set to Nothing.
        For Each mkey As String In New List(Of String)(everywhere_colors.Keys)
            everywhere_colors(mkey) = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Replaces the character through one of the JSON imports, and starts a new undo history when
    ''' it did.
    ''' </summary>
    Private Sub ImportJSONCharacter(import As Action)
        ' Both JSON imports ask for confirmation only after this point, through their own file
        ' dialogs.
        If Not AskForCharacterClose(EditorMessage.LoseCharacter) Then Return

        Dim previous As genCharacter = generatorCharacter
        ' Each import replaces generatorCharacter only when its file is accepted, so a reference
        ' comparison shows whether a new character was loaded.
        import()
        If generatorCharacter IsNot previous Then ResetUndo()
    End Sub

    ''' <summary>
    ''' Each template picture is composed from its cached layers. This requires drawn_templates to
    ''' hold an entry for every template key, which SetupGUI and GenerateCharacterPicture ensure.
    ''' </summary>
    Private Sub ExportPictures(tkey As String)
        Dim exportForm As New frmExportPicture
        For Each key As String In generatorDatabase.GetTemplateList()
            exportForm.AddTemplateImage(key, generatorDatabase.GetTemplatePictureFromLayers(generatorDatabase.GetTemplate(key), drawn_templates(key)))
        Next
        ' The key chosen by the caller decides which template the export form shows first.
        exportForm.SetSelectedTemplate(tkey)
        ShowDialogForm(exportForm, Me)
    End Sub

    Friend Sub ImportDatabaseFile(path As String)
        ' The file is imported first and the database is then read again, so ReloadAll rebuilds
        ' the window from the new content.
        If generatorDatabase.IsRXGD2(path) Then
            generatorDatabase.ImportDatabase(path)
            generatorDatabase.ReadDatabase()
            ReloadAll()
        Else
            MessageBox.Show("The provided file isn't a database configuration of the generator.", "Import failure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

#Region "Recent files"
    ''' <summary>
    ''' A list longer than this keeps only the newest entries; AddToRecentList trims it.
    ''' </summary>
    Private Const max_recent_files As Integer = 10

    Private Sub LoadRecentFiles()
        ' Both lists are read from their own files at startup. This happens before ReloadAll, so
        ' the menus are filled early.
        recent_files = ReadRecentList(GetRecentfilesFile())
        recent_sets = ReadRecentList(GetRecentsetsFile())
        RefreshRecentMenus()
    End Sub

    ''' <summary>
    ''' Empty lines and repeated paths are dropped, keeping the first occurrence in order. For
    ''' example, lines a, (empty), b, a give the list a, b. The list is not cut to max_recent_files
    ''' until the next addition.
    ''' </summary>
    Private Function ReadRecentList(path As String) As List(Of String)
        Dim list As New List(Of String)
        If IO.File.Exists(path) Then
            For Each line As String In IO.File.ReadAllLines(path)
                If line <> "" And Not list.Contains(line) Then list.Add(line)
            Next
        End If
        Return list
    End Function

    ''' <summary>
    ''' Files opened and saved go into the recent files, and set files also into the recent sets.
    ''' </summary>
    Private Sub AddRecentFile(path As String)
        ' The folder of the last file opened or saved becomes the starting folder of the character
        ' dialogs.
        chara_save_path = IO.Path.GetDirectoryName(path)
        AddToRecentList(recent_files, path, GetRecentfilesFile())
        ' IsSet refers to the character that was just saved or opened, so a set file appears in
        ' both menus.
        If generatorCharacter.IsSet() Then AddToRecentList(recent_sets, path, GetRecentsetsFile())
        RefreshRecentMenus()
    End Sub

    ''' <summary>
    ''' The newest file comes first, and the list is written at once so it outlasts the program.
    ''' </summary>
    Private Sub AddToRecentList(list As List(Of String), path As String, file As String)
        ' Removing the path first means a file that is added again moves to the top instead of
        ' appearing twice. For example, with ten entries and a new path, the insert gives eleven
        ' and RemoveRange(10, 1) drops the oldest.
        list.Remove(path)
        list.Insert(0, path)
        If list.Count > max_recent_files Then list.RemoveRange(max_recent_files, list.Count - max_recent_files)
        IO.File.WriteAllLines(file, list)
    End Sub

    Private Sub RefreshRecentMenus()
        FillRecentMenu(mnuOpenCharacter, mnuEmptyOpenCharacter, recent_files, AddressOf mnuRecentFile_Click)
        FillRecentMenu(mnuAddSet, mnuEmptyAddSet, recent_sets, AddressOf mnuRecentSet_Click)
    End Sub

    ''' <summary>
    ''' The recent items follow the separator, which shows only when there is an item.
    ''' </summary>
    Private Sub FillRecentMenu(menu As ToolStripMenuItem, separator As ToolStripSeparator, list As List(Of String), handler As EventHandler)
        ' Every item after the separator is removed, from the end backwards, while the fixed items
        ' above it stay. Refilling the menu therefore never duplicates entries.
        While menu.DropDownItems.Count > menu.DropDownItems.IndexOf(separator) + 1
            menu.DropDownItems.RemoveAt(menu.DropDownItems.Count - 1)
        End While
        For Each path As String In list
            ' The ampersand is doubled because a menu item's text treats a single & as a mnemonic
            ' marker. The Tag keeps the path unchanged for the click handler.
            Dim item As New ToolStripMenuItem(path.Replace("&", "&&"))
            item.Tag = path
            AddHandler item.Click, handler
            menu.DropDownItems.Add(item)
        Next
        separator.Visible = list.Count > 0
    End Sub

    Private Sub mnuRecentFile_Click(sender As Object, e As EventArgs)
        ' The path stored in Tag is used directly. A file that has disappeared since it was listed
        ' is reported by OpenCharacterFile's check.
        OpenCharacterFile(CType(sender, ToolStripMenuItem).Tag.ToString())
    End Sub

    Private Sub mnuRecentSet_Click(sender As Object, e As EventArgs)
        AddSetFile(CType(sender, ToolStripMenuItem).Tag.ToString())
    End Sub
#End Region

#Region "Undo history"
    ''' <summary>
    ''' The history starts from a single snapshot of the current state, at level 0, so Undo is
    ''' disabled until the next change.
    ''' </summary>
    Private Sub ResetUndo()
        undo_character = New List(Of genCharacter)
        undo_ecolor = New List(Of Dictionary(Of String, genGradientColor))
        undo_level = -1
        AddUndoStep()
    End Sub

    ''' <summary>
    ''' Snapshots the character and the colors shared by every element after a change. Steps that
    ''' were undone can no longer be redone.
    ''' </summary>
    Private Sub AddUndoStep()
        ' New steps are always added after undo_level. For example, with three snapshots at level
        ' 0 after two undos, RemoveRange(1, 2) drops the undone steps, the new snapshot becomes
        ' the second one, and undo_level becomes 1.
        If undo_level + 1 < undo_character.Count Then
            undo_character.RemoveRange(undo_level + 1, undo_character.Count - undo_level - 1)
            undo_ecolor.RemoveRange(undo_level + 1, undo_ecolor.Count - undo_level - 1)
        End If
        undo_character.Add(generatorCharacter.CloneDeep())
        ' The shared colors are copied into a new dictionary, so later assignments to
        ' everywhere_colors entries do not change this step.
        undo_ecolor.Add(New Dictionary(Of String, genGradientColor)(everywhere_colors))
        undo_level = undo_character.Count - 1
        UpdateUndoButtons()
    End Sub

    ''' <summary>
    ''' The snapshot is cloned again, so later changes leave it as it was.
    ''' </summary>
    Private Sub RestoreUndoStep()
        ' undo_level has already been moved by the Undo or Redo handler before this runs.
        generatorCharacter = undo_character(undo_level).CloneDeep()
        ' The character is rebuilt from the snapshot, so the full layer cache and the list are
        ' redrawn rather than updated piece by piece.
        everywhere_colors = New Dictionary(Of String, genGradientColor)(undo_ecolor(undo_level))
        GenerateCharacterPicture()
        RecreateCharacterDataList()
        UpdateUndoButtons()
        UpdateFormTitle()
    End Sub

    Private Sub UpdateUndoButtons()
        ' Undo needs an earlier step and Redo needs a later one. The toolbar buttons copy the menu
        ' states so the two always agree.
        mnuUndo.Enabled = undo_level > 0
        barUndo.Enabled = mnuUndo.Enabled
        mnuRedo.Enabled = undo_level < undo_character.Count - 1
        barRedo.Enabled = mnuRedo.Enabled
    End Sub
#End Region

#End Region

#Region "Menu strip"

#Region "Root"

    Private Sub btnShiftLeft_Click(sender As Object, e As EventArgs) Handles btnShiftLeft.Click
        ' Nothing
    End Sub

#End Region

#Region "File"
    Private Sub mnuNewCharacter_Click(sender As Object, e As EventArgs) Handles mnuNewCharacter.Click
        ' A new character discards the current one, so the same unsaved-changes question applies
        ' as when opening a file.
        If Not AskForCharacterClose(EditorMessage.LoseCharacter) Then Return

        generatorCharacter = New genCharacter
        ' The shared colors keep their mask keys but lose their gradients, just as they do when a
        ' file is opened.
        ClearEverywhereColors()
        GenerateCharacterPicture()
        RecreateCharacterDataList()
        ' ResetUndo runs after the picture and list are rebuilt, so the first undo step is the
        ' empty character.
        ResetUndo()
        UpdateFormTitle()
    End Sub

    Private Sub mnuOpenCharacterDialog_Click(sender As Object, e As EventArgs) Handles mnuOpenCharacterDialog.Click
        Dim diaOpen As New OpenFileDialog
        With diaOpen
            .CheckFileExists = True
            .CheckPathExists = True
            ' One filter accepts both extensions, because OpenCharacterFile tells a character file
            ' from a set file itself.
            .Filter = "Character or set (*.rxgc2;*.rxgs2)|*.rxgc2;*.rxgs2"
            .InitialDirectory = chara_save_path
            .Multiselect = False
            .Title = "Opening a character"
        End With

        If diaOpen.ShowDialog() = DialogResult.OK Then OpenCharacterFile(diaOpen.FileName)
    End Sub

    Private Sub mnuAddSetDialog_Click(sender As Object, e As EventArgs) Handles mnuAddSetDialog.Click
        Dim diaOpen As New OpenFileDialog
        With diaOpen
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "Character set (*.rxgs2)|*.rxgs2"
            .InitialDirectory = chara_save_path
            .Multiselect = False
            .Title = "Adding a character set"
        End With

        If diaOpen.ShowDialog() = DialogResult.OK Then AddSetFile(diaOpen.FileName)
    End Sub

    Private Sub mnuSaveCharacter_Click(sender As Object, e As EventArgs) Handles mnuSaveCharacter.Click
        SaveCharacter(False)
    End Sub

    Private Sub mnuSaveAs_Click(sender As Object, e As EventArgs) Handles mnuSaveAs.Click
        SaveCharacter(True)
    End Sub

    Private Sub mnuRMMVJSONImportMale_Click(sender As Object, e As EventArgs) Handles mnuRMMVJSONImportMale.Click
        ' Each JSON import goes through ImportJSONCharacter, which asks about unsaved changes and
        ' starts a new undo history when the character was replaced.
        ImportJSONCharacter(Sub() ImportMVJSONCharacter("male"))
    End Sub

    Private Sub mnuRMMVJSONImportFemale_Click(sender As Object, e As EventArgs) Handles mnuRMMVJSONImportFemale.Click
        ImportJSONCharacter(Sub() ImportMVJSONCharacter("female"))
    End Sub

    Private Sub mnuRMMVJSONImportKid_Click(sender As Object, e As EventArgs) Handles mnuRMMVJSONImportKid.Click
        ImportJSONCharacter(Sub() ImportMVJSONCharacter("kid"))
    End Sub

    Private Sub mnuRMMZJSONImport_Click(sender As Object, e As EventArgs) Handles mnuRMMZJSONImport.Click
        ImportJSONCharacter(AddressOf ImportMZJSONCharacter)
    End Sub

    ''' <summary>
    ''' Opens on the template selected in the preview, or on the first one.
    ''' </summary>
    Private Sub mnuExportPictures_Click(sender As Object, e As EventArgs) Handles mnuExportPictures.Click
        ' An empty key means no template is selected in the preview, so the export form opens on
        ' the database's first template.
        If gui_selectedTemplateKey <> "" Then
            ExportPictures(gui_selectedTemplateKey)
        Else
            ExportPictures(generatorDatabase.GetFirstTemplateKey())
        End If
    End Sub

    Private Sub mnuContextExportPictures_Click(sender As Object, e As EventArgs) Handles mnuContextExportPictures.Click
        ' gui_contextTemplateKey is set by the right click that opened this context menu.
        ExportPictures(gui_contextTemplateKey)
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub
#End Region

#Region "Edit"
    Private Sub mnuUndo_Click(sender As Object, e As EventArgs) Handles mnuUndo.Click
        ' The bounds check guards the shortcut and the toolbar path, which can arrive here even
        ' when the level is already at an end.
        If undo_level > 0 Then
            undo_level -= 1
            RestoreUndoStep()
        End If
    End Sub

    Private Sub mnuRedo_Click(sender As Object, e As EventArgs) Handles mnuRedo.Click
        If undo_level < undo_character.Count - 1 Then
            undo_level += 1
            RestoreUndoStep()
        End If
    End Sub

    ''' <summary>
    ''' Randomizes the selected category. When the random rules name a set file, its fixed parts
    ''' are then added from it.
    ''' </summary>
    Private Sub mnuRandomizeCharacter_Click(sender As Object, e As EventArgs) Handles mnuRandomizeCharacter.Click
        ' Randomizing works within one category, so it does nothing while no category is selected.
        If gui_selectedCategory Is Nothing Then Return

        ' The current loadingForm instance is passed to Randomize. No new form is created here.
        generatorCharacter.Randomize(loadingForm, gui_selectedCategory, everywhere_colors)
        Dim setPath As String = generatorDatabase.GetRandomRules().GetSetPath()
        ' A set path that is missing, or that points to a file which is not a set, is ignored
        ' without a message.
        If IO.File.Exists(setPath) AndAlso generatorCharacter.IsSetFile(setPath) Then
            generatorCharacter.AddRandomSet(setPath, everywhere_colors, existing_colors)
        End If

        ' Randomizing can change many elements, so every layer is redrawn and one undo step covers
        ' the whole result.
        GenerateCharacterPicture()
        AfterCharacterChange(-1)
    End Sub

    Private Sub mnuDefineRandomRules_Click(sender As Object, e As EventArgs) Handles mnuDefineRandomRules.Click
        ShowDialogForm(New frmRandomizeRules, Me)
    End Sub
#End Region

#Region "Database"
    Private Sub mnuCategories_Click(sender As Object, e As EventArgs) Handles mnuCategories.Click
        ' The database editors are opened only after the user has answered the unsaved-changes
        ' question. This message explains that the editor's changes can alter the current
        ' character.
        If AskForCharacterClose(EditorMessage.DatabaseOpens) Then ShowDialogForm(New frmCategory, Me)
    End Sub

    Private Sub mnuTemplates_Click(sender As Object, e As EventArgs) Handles mnuTemplates.Click
        If AskForCharacterClose(EditorMessage.DatabaseOpens) Then ShowDialogForm(New frmTemplates, Me)
    End Sub

    Private Sub mnuGradientColors_Click(sender As Object, e As EventArgs) Handles mnuGradientColors.Click
        If AskForCharacterClose(EditorMessage.DatabaseOpens) Then ShowDialogForm(New frmGradientColors, Me)
    End Sub

    Private Sub mnuColors_Click(sender As Object, e As EventArgs) Handles mnuColors.Click
        If AskForCharacterClose(EditorMessage.DatabaseOpens) Then ShowDialogForm(New frmMaskColors, Me)
    End Sub

    Private Sub mnuImportDatabase_Click(sender As Object, e As EventArgs) Handles mnuImportDatabase.Click
        ' Importing replaces the database, so the question is asked before the file dialog
        ' appears.
        If Not AskForCharacterClose(EditorMessage.DatabaseOpens) Then Return

        Dim diaOpen As New OpenFileDialog
        With diaOpen
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "Database configuration (*.rxgd2)|*.rxgd2"
            .Multiselect = False
            .Title = "Importing a database configuration"
        End With

        If diaOpen.ShowDialog() = DialogResult.OK Then ImportDatabaseFile(diaOpen.FileName)
    End Sub

    Private Sub mnuExportDatabase_Click(sender As Object, e As EventArgs) Handles mnuExportDatabase.Click
        Dim diaSave As New SaveFileDialog
        With diaSave
            .Filter = "Database configuration (*.rxgd2)|*.rxgd2"
            .OverwritePrompt = True
            .Title = "Exporting the database configuration"
        End With

        ' Exporting only writes the current database out, so the character is not affected and no
        ' question is asked.
        If diaSave.ShowDialog() = DialogResult.OK Then generatorDatabase.ExportDatabase(diaSave.FileName)
    End Sub
#End Region

#Region "Resources"
    Private Sub mnuManageResources_Click(sender As Object, e As EventArgs) Handles mnuManageResources.Click
        ' The resource editor changes the database the character uses, so the same question as the
        ' other database editors comes first.
        If AskForCharacterClose(EditorMessage.DatabaseOpens) Then ShowDialogForm(New frmResources, Me)
    End Sub

    Private Sub mnuImportMV_Click(sender As Object, e As EventArgs) Handles mnuImportMV.Click
        ShowDialogForm(New frmImportMV, Me)
    End Sub

    Private Sub mnuImportExportRGXE2_Click(sender As Object, e As EventArgs) Handles mnuImportExportRXGE2.Click
        If AskForCharacterClose(EditorMessage.DatabaseOpens) Then ShowDialogForm(New frmRGXE2, Me)
    End Sub
#End Region

#Region "Help"
    Private Sub mnuAbout_Click(sender As Object, e As EventArgs) Handles mnuAbout.Click
        ShowDialogForm(New frmAbout, Me)
    End Sub
#End Region

#End Region

#Region "Toolbar"

#Region "Root"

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
    ''' The saved paths are loaded before the recent lists, and ReloadAll comes last so that
    ''' SetupGUI fills the window from the database already in memory. chara_save_path starts empty,
    ''' so the first dialog uses its default folder.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadSavedPaths()
        chara_save_path = ""
        LoadRecentFiles()
        ReloadAll()
    End Sub

    ''' <summary>
    ''' Fills the window's lists from generatorDatabase: categories, tags (all checked), a tab of
    ''' gradients for each gradient category, the masks shared by every element and one empty
    ''' layer cache per template. The selected category and part are kept when they still exist.
    ''' </summary>
    Public Sub SetupGUI()
        ' The flag stays raised while the category list and its selection are rebuilt. The
        ' SelectedIndexChanged raised by those changes returns early, and RefreshPartList runs
        ' once at the end instead.
        is_setup_gui = True
        ' The templates' area is recalculated first, because the preview size and template
        ' rectangles depend on it after a database change.
        generatorDatabase.CalculateTemplatesArea()

        Dim previousCategory As String = ""
        ' The selected category is remembered by name, since the list of genCategory objects is
        ' about to be rebuilt.
        If gui_selectedCategory IsNot Nothing Then previousCategory = gui_selectedCategory.GetName()

        'Categories
        gui_listCategories = New List(Of genCategory)
        lstCategories.BeginUpdate()
        lstCategories.Items.Clear()
        For Each ckey As String In generatorDatabase.GetCategoryList()
            gui_listCategories.Add(generatorDatabase.GetCategory(ckey))
            lstCategories.Items.Add(ckey)
        Next
        lstCategories.EndUpdate()

        'Tags
        gui_selectedTags = generatorDatabase.GetAllExistingTags()
        lstTags.BeginUpdate()
        lstTags.Items.Clear()
        For Each tag As String In gui_selectedTags
            lstTags.Items.Add(tag, True)
        Next
        lstTags.EndUpdate()

        'Gradients by category and color string, as genCharacter looks them up
        existing_colors = New Dictionary(Of String, Dictionary(Of String, genGradientColor))
        For Each gcat As String In generatorDatabase.GetGradientsCategories()
            existing_colors.Add(gcat, New Dictionary(Of String, genGradientColor))
        Next
        ' When two gradients share a category and color string, the first one stays in
        ' existing_colors and later ones are ignored. Gradients whose category is not in
        ' GetGradientsCategories still get an entry of their own.
        For Each gradient As genGradientColor In generatorDatabase.GetGradients()
            If Not existing_colors.ContainsKey(gradient.GetCategory()) Then existing_colors.Add(gradient.GetCategory(), New Dictionary(Of String, genGradientColor))
            If Not existing_colors(gradient.GetCategory()).ContainsKey(gradient.GetColorString()) Then existing_colors(gradient.GetCategory()).Add(gradient.GetColorString(), gradient)
        Next

        'Color tabs, shown by lstColors for the categories of the selected mask
        tabColors.TabPages.Clear()
        imlColors.Images.Clear()
        gui_listviewColors = New Dictionary(Of String, ListView)
        ' Every tab page is built here but not added to tabColors. lstColors_SelectedIndexChanged
        ' adds only the pages for the categories of the selected mask, finding each through its
        ' list view's Parent.
        For Each gcat As String In generatorDatabase.GetGradientsCategories()
            Dim lsvColors As New ListView
            With lsvColors
                .Dock = DockStyle.Fill
                .HideSelection = False
                .LargeImageList = imlColors
                .MultiSelect = False
                .View = View.LargeIcon
            End With
            For Each gradient As genGradientColor In generatorDatabase.GetGradients()
                If gradient.GetCategory() = gcat Then
                    imlColors.Images.Add(gradient.GetIcon())
                    ' Icons go into the one imlColors list shared by all categories, so each
                    ' item's image index is the list's count after its icon was added.
                    Dim lvi As New ListViewItem(gradient.GetName(), imlColors.Images.Count - 1)
                    lvi.Tag = gradient
                    lsvColors.Items.Add(lvi)
                End If
            Next
            ' One handler serves every gradient list view; it finds the chosen gradient through
            ' the item's Tag.
            AddHandler lsvColors.SelectedIndexChanged, AddressOf lsvColors_SelectedIndexChanged

            Dim tabPage As New TabPage(gcat)
            tabPage.Controls.Add(lsvColors)
            SetSkinMode(tabPage, generatorSkin)
            gui_listviewColors.Add(gcat, lsvColors)
        Next

        'Masks that color every element, keeping the colors already chosen
        Dim previousEverywhere As Dictionary(Of String, genGradientColor) = everywhere_colors
        everywhere_colors = New Dictionary(Of String, genGradientColor)
        For Each mkey As String In generatorDatabase.GetMaskList()
            If generatorDatabase.GetMask(mkey).GetAffectAll() Then
                If previousEverywhere IsNot Nothing AndAlso previousEverywhere.ContainsKey(mkey) Then
                    everywhere_colors.Add(mkey, previousEverywhere(mkey))
                Else
                    everywhere_colors.Add(mkey, Nothing)
                End If
            End If
        Next

        'Layer cache
        drawn_templates = New Dictionary(Of String, Dictionary(Of String, Image))
        ' Every template gets an empty layer dictionary, so lookups by template key work before
        ' anything has been drawn.
        For Each tkey As String In generatorDatabase.GetTemplateList()
            drawn_templates.Add(tkey, New Dictionary(Of String, Image))
        Next
        ' The selected template is cleared when the database no longer has it, so DrawPreview
        ' never frames a missing template.
        If gui_selectedTemplateKey = "" OrElse Not generatorDatabase.TemplatesContainKey(gui_selectedTemplateKey) Then gui_selectedTemplateKey = ""
        gui_contextTemplateKey = ""

        'Selection
        Dim categoryIndex As Integer = lstCategories.Items.IndexOf(previousCategory)
        ' When the previous category is gone, the first one is selected. An empty category list
        ' keeps the index at -1.
        If categoryIndex < 0 And lstCategories.Items.Count > 0 Then categoryIndex = 0
        lstCategories.SelectedIndex = categoryIndex
        is_setup_gui = False

        ' Part and element lists are rebuilt for the restored category after the flag has been
        ' lowered.
        RefreshPartList()
    End Sub

    ''' <summary>
    ''' Rebuilds the window after the database changed. The open character keeps its elements
    ''' whose resource still exists, with that resource's masks and the offsets of the templates
    ''' that still exist.
    ''' </summary>
    Public Sub ReloadAll()
        ' Elements whose resource key no longer resolves to a resource are dropped. Each kept
        ' element is given the current resource, colors for exactly that resource's masks (those
        ' missing start as Nothing) and only the offsets of templates that still exist.
        Dim elements As List(Of genCharacter.CharacterElement) = generatorCharacter.GetElements()
        Dim kept As New List(Of genCharacter.CharacterElement)
        For Each element As genCharacter.CharacterElement In elements
            Dim resource As genResource = generatorDatabase.GetResourceFromKey(element.resource.GetKey())
            If resource IsNot Nothing Then
                Dim keptElement As genCharacter.CharacterElement = element
                keptElement.resource = resource
                keptElement.colors = New Dictionary(Of String, genGradientColor)
                For Each mkey As String In resource.GetMasksList()
                    If element.colors.ContainsKey(mkey) Then
                        keptElement.colors.Add(mkey, element.colors(mkey))
                    Else
                        keptElement.colors.Add(mkey, Nothing)
                    End If
                Next
                keptElement.offsets = New Dictionary(Of String, Point)
                For Each offset As KeyValuePair(Of String, Point) In element.offsets
                    If generatorDatabase.TemplatesContainKey(offset.Key) Then keptElement.offsets.Add(offset.Key, offset.Value)
                Next
                kept.Add(keptElement)
            End If
        Next
        ' The kept elements are written back into the list that GetElements returned, replacing
        ' its previous contents.
        elements.Clear()
        elements.AddRange(kept)

        ' SetupGUI rebuilds the lists and shared colors before the picture is drawn. ResetUndo
        ' comes afterwards, so older snapshots, which can hold resources and masks from before the
        ' reload, cannot be restored.
        SetupGUI()
        GenerateCharacterPicture()
        RecreateCharacterDataList()
        ResetUndo()
        UpdateFormTitle()
    End Sub


    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Setting Cancel keeps the window open when the user picks Cancel or leaves the save
        ' dialog without saving.
        If Not AskForCharacterClose(EditorMessage.LoseCharacter) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub mnuHelp_Click(sender As Object, e As EventArgs) Handles mnuHelp.Click
        OpenUrl("http://generator-help.example/mvxgen_tutorials.html")

    End Sub

#End Region

#Region "Elements"
    Private Sub lstCategories_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCategories.SelectedIndexChanged
        ' While the code itself changes the selection, it also refreshes the part list explicitly,
        ' so this handler skips that work.
        If is_setup_gui Then Return
        RefreshPartList()
    End Sub

    ''' <summary>
    ''' Lists the selected category's parts in the database's part order, keeping the selected part
    ''' when the category has it.
    ''' </summary>
    Private Sub RefreshPartList()
        gui_listParts = New List(Of String)
        If lstCategories.SelectedIndex > -1 Then
            gui_selectedCategory = gui_listCategories(lstCategories.SelectedIndex)
            ' The parts follow the database's overall part order, filtered to the parts of the
            ' selected category. For example, database parts Body, Hair, Eyes and category parts
            ' Eyes, Body give Body, Eyes.
            For Each part As String In generatorDatabase.GetPartList()
                If gui_selectedCategory.GetPartList().Contains(part) Then gui_listParts.Add(part)
            Next
        Else
            gui_selectedCategory = Nothing
        End If

        ' Setting SelectedIndex raises lstParts_SelectedIndexChanged, which the flag silences.
        ' gui_selectedPart is then assigned explicitly below.
        is_setup_gui = True
        lstParts.BeginUpdate()
        lstParts.Items.Clear()
        For Each part As String In gui_listParts
            lstParts.Items.Add(part)
        Next
        lstParts.EndUpdate()

        ' The previous part stays selected when the new category has it; otherwise the first part
        ' is chosen, or none when the category has no parts.
        Dim partIndex As Integer = gui_listParts.IndexOf(gui_selectedPart)
        If partIndex < 0 And gui_listParts.Count > 0 Then partIndex = 0
        lstParts.SelectedIndex = partIndex
        is_setup_gui = False

        If partIndex > -1 Then gui_selectedPart = gui_listParts(partIndex) Else gui_selectedPart = Nothing
        RefreshElementList()
    End Sub

    Private Sub lstParts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstParts.SelectedIndexChanged
        If is_setup_gui Then Return
        If lstParts.SelectedIndex > -1 Then gui_selectedPart = gui_listParts(lstParts.SelectedIndex) Else gui_selectedPart = Nothing
        RefreshElementList()
    End Sub

    ''' <summary>
    ''' Lists the resources of the selected category and part that carry a checked tag.
    ''' </summary>
    Private Sub RefreshElementList()
        ' Without both a category and a part, the element list is left empty.
        gui_listElements = New List(Of genResource)
        If gui_selectedCategory IsNot Nothing And gui_selectedPart IsNot Nothing Then
            gui_listElements = generatorDatabase.GetMatchingResources(gui_selectedCategory.GetName(), gui_selectedPart, gui_selectedTags)
        End If

        is_setup_gui = True
        lstElements.BeginUpdate()
        lstElements.Items.Clear()
        imlElements.Images.Clear()
        ' As with the character list, image i of imlElements belongs to item i, and the fallback
        ' icon keeps that alignment.
        For i As Integer = 0 To gui_listElements.Count - 1
            Dim icon As Image = gui_listElements(i).GetIcon()
            If icon Is Nothing Then icon = My.Resources.MissingIcon
            imlElements.Images.Add(icon)
            lstElements.Items.Add(New ListViewItem(gui_listElements(i).GetKey(), i))
        Next
        lstElements.EndUpdate()
        is_setup_gui = False

        ' Clearing the list drops any selection, so Add and Replace stay disabled until an element
        ' is picked again.
        gui_selectedElement = Nothing
        UpdateElementButtons()
    End Sub

    ''' <summary>
    ''' MouseClick is also routed here, so clicking an item that is already selected still refreshes
    ''' gui_selectedElement and the buttons.
    ''' </summary>
    Private Sub lstElements_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstElements.SelectedIndexChanged, lstElements.MouseClick
        If is_setup_gui Then Return
        If lstElements.SelectedIndices.Count > 0 Then
            gui_selectedElement = gui_listElements(lstElements.SelectedIndices(0))
        Else
            gui_selectedElement = Nothing
        End If
        UpdateElementButtons()
    End Sub

    Private Sub UpdateElementButtons()
        btnAddElement.Enabled = gui_selectedElement IsNot Nothing
        ' Replacing needs both an element to insert and a character element to replace.
        btnReplaceElement.Enabled = gui_selectedElement IsNot Nothing And lstCharacterData.SelectedIndices.Count > 0
    End Sub

    ''' <summary>
    ''' ItemCheck comes before the box changes, so the new state is read from the event.
    ''' </summary>
    Private Sub lstTags_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstTags.ItemCheck
        If is_setup_gui Then Return
        Dim tag As String = lstTags.Items(e.Index).ToString()
        If e.NewValue = CheckState.Checked Then
            ' The Contains check keeps a tag from being listed twice in gui_selectedTags.
            If Not gui_selectedTags.Contains(tag) Then gui_selectedTags.Add(tag)
        Else
            gui_selectedTags.Remove(tag)
        End If
        RefreshElementList()
    End Sub

    Private Sub btnTagAll_Click(sender As Object, e As EventArgs) Handles btnTagAll.Click
        SetAllTags(True)
    End Sub

    Private Sub btnTagNone_Click(sender As Object, e As EventArgs) Handles btnTagNone.Click
        SetAllTags(False)
    End Sub

    Private Sub SetAllTags(checked As Boolean)
        ' SetItemChecked raises ItemCheck, so the flag silences it. The tag list is rebuilt
        ' directly, and the element list is refreshed only once at the end.
        is_setup_gui = True
        gui_selectedTags = New List(Of String)
        For i As Integer = 0 To lstTags.Items.Count - 1
            lstTags.SetItemChecked(i, checked)
            If checked Then gui_selectedTags.Add(lstTags.Items(i).ToString())
        Next
        is_setup_gui = False
        RefreshElementList()
    End Sub

    ''' <summary>
    ''' Elements are named category\part\time key, as the program's other additions name them.
    ''' </summary>
    Private Function GetElementName(resource As genResource) As String
        ' The category comes from the selection, not the resource. lstCharacterData_MouseClick
        ' reads it back from the first segment of the name.
        Return gui_selectedCategory.GetName() & "\" & resource.GetPart() & "\" & resource.GetTimeKey()
    End Function

    Private Sub btnAddElement_Click(sender As Object, e As EventArgs) Handles btnAddElement.Click
        If gui_selectedElement Is Nothing Then Return

        ' Only the layers of the new element are redrawn, through RedrawElementAllTemplates,
        ' instead of the full cache. The element at the end of the list is then selected.
        Dim element As genCharacter.CharacterElement = generatorCharacter.AddElement(gui_selectedElement, GetElementName(gui_selectedElement), everywhere_colors)
        generatorDatabase.RedrawElementAllTemplates(element, drawn_templates)
        RefreshPreview()
        AfterCharacterChange(generatorCharacter.GetElements().Count - 1)
    End Sub

    Private Sub btnReplaceElement_Click(sender As Object, e As EventArgs) Handles btnReplaceElement.Click
        If gui_selectedElement Is Nothing Or lstCharacterData.SelectedIndices.Count = 0 Then Return

        ' Only the first selected character element is replaced, and the same index is selected
        ' again afterwards.
        Dim index As Integer = lstCharacterData.SelectedIndices(0)
        Dim oldelement As genCharacter.CharacterElement = generatorCharacter.GetElements()(index)
        Dim element As genCharacter.CharacterElement = generatorCharacter.ReplaceElement(oldelement, gui_selectedElement, GetElementName(gui_selectedElement), everywhere_colors)
        ' Both the old and the new element are passed, so every layer either of them is drawn on
        ' is redrawn.
        generatorDatabase.RedrawElementAllTemplates(element, oldelement, drawn_templates)
        RefreshPreview()
        AfterCharacterChange(index)
    End Sub

    Private Sub btnElementRemove_Click(sender As Object, e As EventArgs) Handles btnElementRemove.Click
        If lstCharacterData.SelectedIndices.Count = 0 Then Return

        Dim index As Integer = lstCharacterData.SelectedIndices(0)
        Dim oldelement As genCharacter.CharacterElement = generatorCharacter.GetElements()(index)
        generatorCharacter.RemoveElement(oldelement)
        ' The layers that the element was drawn on are drawn again without it.
        generatorDatabase.RedrawElementAllTemplates(oldelement, drawn_templates)
        RefreshPreview()
        ' The selection moves to the element that now occupies the same index, or to the last one.
        ' For example, removing index 2 of three selects index 1, and removing the only element
        ' gives -1, which selects nothing.
        AfterCharacterChange(Math.Min(index, generatorCharacter.GetElements().Count - 1))
    End Sub

    Private Sub btnCharacterCredits_Click(sender As Object, e As EventArgs) Handles btnCharacterCredits.Click
        Dim creditsForm As New frmCredits
        ' One credit per line, in the order GetCredits returns them.
        creditsForm.SetCredits(String.Join(vbNewLine, generatorCharacter.GetCredits()))
        ShowDialogForm(creditsForm, Me)
    End Sub

    Private Sub lstCharacterData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCharacterData.SelectedIndexChanged
        UpdateCharacterDataSelection()
    End Sub

    ''' <summary>
    ''' A click also shows the element's category, part and resource in the lists above.
    ''' </summary>
    Private Sub lstCharacterData_MouseClick(sender As Object, e As MouseEventArgs) Handles lstCharacterData.MouseClick
        UpdateCharacterDataSelection()
        If lstCharacterData.SelectedIndices.Count = 0 Then Return

        Dim element As genCharacter.CharacterElement = gui_selectedCharacterData
        ' The category is taken from the element name's first segment. An element whose category
        ' is not in lstCategories only updates the mask list.
        Dim categoryIndex As Integer = lstCategories.Items.IndexOf(Split(element.name, "\")(0))
        If categoryIndex > -1 Then
            ' The category is selected with the handler silenced, so that RefreshPartList runs
            ' once, after gui_selectedPart has been set to the element's part.
            is_setup_gui = True
            lstCategories.SelectedIndex = categoryIndex
            is_setup_gui = False
            gui_selectedPart = element.resource.GetPart()
            RefreshPartList()

            Dim elementIndex As Integer = gui_listElements.FindIndex(Function(r) r.GetKey() = element.resource.GetKey())
            ' The resource is selected only when the checked tags leave it in the list. Selecting
            ' it raises lstElements_SelectedIndexChanged, which sets gui_selectedElement.
            If elementIndex > -1 Then lstElements.Items(elementIndex).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Takes the selected character element, lists its masks in lstColors and sets the buttons
    ''' that act on it.
    ''' </summary>
    Private Sub UpdateCharacterDataSelection()
        gui_listColors = New List(Of String)
        If lstCharacterData.SelectedIndices.Count > 0 Then
            gui_selectedCharacterData = generatorCharacter.GetElements()(lstCharacterData.SelectedIndices(0))
            Dim masks As List(Of String) = generatorDatabase.GetMaskList()
            ' Only mask keys that still exist in the database are listed, in the order of the
            ' element's colors. Index i of lstColors is gui_listColors(i).
            For Each mkey As String In gui_selectedCharacterData.colors.Keys
                If masks.Contains(mkey) Then gui_listColors.Add(mkey)
            Next
        Else
            gui_selectedCharacterData = Nothing
        End If

        lstColors.BeginUpdate()
        lstColors.Items.Clear()
        For Each mkey As String In gui_listColors
            lstColors.Items.Add(generatorDatabase.GetMask(mkey).GetName())
        Next
        lstColors.EndUpdate()
        grpColors.Visible = gui_listColors.Count > 0
        ' Selecting the first mask raises lstColors_SelectedIndexChanged, which shows the matching
        ' color tabs.
        If gui_listColors.Count > 0 Then lstColors.SelectedIndex = 0

        btnElementRemove.Enabled = lstCharacterData.SelectedIndices.Count > 0
        ' The credits button depends on the character as a whole, not on the selection.
        btnCharacterCredits.Enabled = Not generatorCharacter.IsEmpty()
        UpdateElementButtons()
        UpdateShiftControls()
    End Sub

    ''' <summary>
    ''' Shows the tabs of the gradient categories that the selected mask may take, with the
    ''' element's current gradient selected.
    ''' </summary>
    Private Sub lstColors_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstColors.SelectedIndexChanged
        ' Selecting items in the list views below raises lsvColors_SelectedIndexChanged. The flag
        ' stops that handler from writing a color while the current one is only being displayed.
        is_setup_gui = True
        tabColors.TabPages.Clear()
        If lstColors.SelectedIndex > -1 Then
            Dim mkey As String = gui_listColors(lstColors.SelectedIndex)
            ' The dictionary is read with the mask key directly, since
            ' UpdateCharacterDataSelection only lists keys the element's colors contain. A value
            ' of Nothing leaves every gradient unselected.
            Dim current As genGradientColor = gui_selectedCharacterData.colors(mkey)
            For Each gcat As String In generatorDatabase.GetMask(mkey).GetCategories()
                If gui_listviewColors.ContainsKey(gcat) Then
                    Dim lsvColors As ListView = gui_listviewColors(gcat)
                    ' A mask can accept several gradient categories, and each one gets its own
                    ' tab. Categories without a list view are skipped.
                    tabColors.TabPages.Add(CType(lsvColors.Parent, TabPage))
                    For Each lvi As ListViewItem In lsvColors.Items
                        ' Undo snapshots hold copies of the gradients, so they are compared by value.
                        lvi.Selected = current IsNot Nothing AndAlso CType(lvi.Tag, genGradientColor).GetColorString() = current.GetColorString()
                        ' The tab that holds the current gradient is brought to the front; when no
                        ' gradient matches, the first added tab stays selected.
                        If lvi.Selected Then tabColors.SelectedTab = CType(lsvColors.Parent, TabPage)
                    Next
                End If
            Next
        End If
        is_setup_gui = False
    End Sub

    ''' <summary>
    ''' Colors the selected mask of the selected element with the chosen gradient, or of every
    ''' element for a mask that affects them all.
    ''' </summary>
    Private Sub lsvColors_SelectedIndexChanged(sender As Object, e As EventArgs)
        If is_setup_gui Then Return
        Dim lsvColors As ListView = CType(sender, ListView)
        ' A gradient, a mask and a character element must all be selected; a click that deselects
        ' an item also lands here and is ignored.
        If lsvColors.SelectedItems.Count = 0 Or lstColors.SelectedIndex < 0 Or lstCharacterData.SelectedIndices.Count = 0 Then Return

        Dim gradient As genGradientColor = CType(lsvColors.SelectedItems(0).Tag, genGradientColor)
        Dim mkey As String = gui_listColors(lstColors.SelectedIndex)
        ' A mask listed in everywhere_colors is shared by every element. The shared value is set,
        ' and UpdateEverywhereMaskColor returns the elements that must be redrawn.
        If everywhere_colors.ContainsKey(mkey) Then
            everywhere_colors(mkey) = gradient
            For Each element As genCharacter.CharacterElement In generatorDatabase.UpdateEverywhereMaskColor(mkey, gradient)
                generatorDatabase.RedrawElementAllTemplates(element, drawn_templates)
            Next
        Else
            ' Any other mask colors only the selected element, so only its layers are redrawn.
            gui_selectedCharacterData.colors(mkey) = gradient
            generatorDatabase.RedrawElementAllTemplates(gui_selectedCharacterData, drawn_templates)
        End If
        generatorCharacter.HasBeenChanged(True)

        ' Preview, undo step and title follow every color change, just as they follow element
        ' changes in AfterCharacterChange.
        RefreshPreview()
        AddUndoStep()
        UpdateFormTitle()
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
        If MessageBox.Show("You've chosen to erase your entire database and resources. Doing so will remove everything, and this operation cannot be canceled. Are you sure you want to erase everything?", "Complete erasure of the database and resources", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
            ' The form is disabled for the duration of the deletion, so no other command can run
            ' against folders that are being removed.
            Me.Enabled = False
            ' Database is deleted before Resources; a folder already gone is skipped. If a delete
            ' throws, for example on a locked file, the form is enabled again and no restart
            ' happens.
            Try
                If Directory.Exists(GetGeneratorPath() & "Database") Then Directory.Delete(GetGeneratorPath() & "Database", True)
                If Directory.Exists(GetGeneratorPath() & "Resources") Then Directory.Delete(GetGeneratorPath() & "Resources", True)
            Catch ex As IOException
                Me.Enabled = True
                MessageBox.Show("The database and resources could not be erased entirely: " & ex.Message, "Erasure failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            ' The application restarts so it can begin again without the Database and Resources
            ' folders.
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
        ' The button steps the slider by one and stops at its bounds. The label and the picture
        ' are updated in the same way as after a scroll.
        If sldZoom.Value > sldZoom.Minimum Then
            sldZoom.Value -= 1
            lblZoom.Text = (100 * ZoomFactor(sldZoom.Value)).ToString & " %"
            DrawPreview()
        End If
    End Sub

    Private Sub btnZoomPlus_Click(sender As Object, e As EventArgs) Handles btnZoomPlus.Click
        If sldZoom.Value < sldZoom.Maximum Then
            sldZoom.Value += 1
            lblZoom.Text = (100 * ZoomFactor(sldZoom.Value)).ToString & " %"
            DrawPreview()
        End If
    End Sub

    ''' <summary>
    ''' The slider runs from 1 to 8 in quarters, so its middle value 4 shows the picture at its own
    ''' size.
    ''' </summary>
    Private Function ZoomFactor(value As Integer) As Double
        ' For example, 6 gives 1.5, which the label shows as 150 %, and 2 gives 0.5.
        Return value / 4
    End Function

    ''' <summary>
    ''' Shows picture_preview at the zoom factor over the checkerboard, with the selected template
    ''' framed.
    ''' </summary>
    Private Sub DrawPreview()
        If picture_preview Is Nothing Then
            picPreview.Image = Nothing
            Return
        End If

        Dim zoom As Double = ZoomFactor(sldZoom.Value)
        ' Int truncates the scaled size. For example, a 33-pixel width at 0.75 gives 24.75, which
        ' becomes 24. A 100 by 80 picture at 1.5 gives 150 by 120.
        Dim preview As New Bitmap(CInt(Int(picture_preview.Width * zoom)), CInt(Int(picture_preview.Height * zoom)))
        Dim gphcs As Graphics = Graphics.FromImage(preview)
        ' Only the template rectangles are filled with alphaBrush, so transparent pixels show the
        ' pattern inside a template and the bare bitmap outside it.
        For Each template As genTemplate In generatorDatabase.GetTemplates().Values
            gphcs.FillRectangle(alphaBrush, template.GetRectangle(zoom))
        Next
        ' Nearest-neighbour sampling keeps each source pixel a sharp block when the picture is
        ' scaled. The half-pixel offset mode keeps those blocks aligned with the bitmap's edges.
        gphcs.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        gphcs.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        gphcs.DrawImage(picture_preview, New Rectangle(0, 0, preview.Width, preview.Height))
        If gui_selectedTemplateKey <> "" Then
            Dim frame As Rectangle = generatorDatabase.GetTemplate(gui_selectedTemplateKey).GetRectangle(zoom)
            ' One is subtracted from the width and height because DrawRectangle draws one pixel
            ' beyond the given size. The frame therefore stays inside the template's area.
            gphcs.DrawRectangle(Pens.Red, frame.X, frame.Y, frame.Width - 1, frame.Height - 1)
        End If
        ' The Graphics object is released before the bitmap is shown; the new bitmap simply
        ' replaces the previous picPreview image.
        gphcs.Dispose()

        picPreview.Image = preview
    End Sub

    Private Sub sldZoom_Scroll(sender As Object, e As EventArgs) Handles sldZoom.Scroll
        lblZoom.Text = (100 * ZoomFactor(sldZoom.Value)).ToString & " %"
        DrawPreview()
    End Sub

    ''' <summary>
    ''' A left click selects the template under the pointer for the offsets; a right click on a
    ''' template opens the context menu for it.
    ''' </summary>
    Private Sub picPreview_MouseClick(sender As Object, e As MouseEventArgs) Handles picPreview.MouseClick
        ' The click position is in zoomed pixels, so the zoom factor is passed along for the
        ' lookup.
        Dim tkey As String = generatorDatabase.GetTemplateKeyAtCoordinates(e.X, e.Y, ZoomFactor(sldZoom.Value))
        If e.Button = MouseButtons.Left Then
            ' A left click where no template is hit selects the empty key, which removes the frame
            ' and disables the shift buttons.
            SelectTemplate(tkey)
        ElseIf e.Button = MouseButtons.Right And tkey <> "" Then
            ' The key is stored before the menu opens, because mnuContextExportPictures_Click
            ' reads it later.
            gui_contextTemplateKey = tkey
            mnuContext.Show(picPreview, e.Location)
        End If
    End Sub

    Private Sub picPreview_Click(sender As Object, e As EventArgs) Handles picPreview.Click
        ' The panel scrolls the preview with the mouse wheel once it has the focus.
        pnlPreview.Focus()
    End Sub

    Private Sub pnlPreview_MouseClick(sender As Object, e As MouseEventArgs) Handles pnlPreview.MouseClick
        ' A click on the panel around the picture clears the template selection.
        SelectTemplate("")
    End Sub

    Private Sub SelectTemplate(tkey As String)
        gui_selectedTemplateKey = tkey
        DrawPreview()
        UpdateShiftControls()
    End Sub

    ''' <summary>
    ''' The shift buttons act on the selected element in the selected template.
    ''' </summary>
    Private Sub UpdateShiftControls()
        ' Shifting needs both a selected element and a selected template, because offsets are
        ' stored per template.
        Dim canShift As Boolean = lstCharacterData.SelectedIndices.Count > 0 And gui_selectedTemplateKey <> ""
        btnShiftUp.Enabled = canShift
        btnShiftDown.Enabled = canShift
        btnShiftLeft.Enabled = canShift
        btnShiftRight.Enabled = canShift

        If gui_selectedTemplateKey <> "" Then
            lblOffsetName.Text = "Offsets - " & generatorDatabase.GetTemplate(gui_selectedTemplateKey).GetFullName()
        Else
            lblOffsetName.Text = "Offsets"
        End If
        If canShift Then
            Dim offset As Point = Point.Empty
            ' An element without an entry for this template is treated as (0,0); for example, an
            ' entry of (2,-1) is shown as X: 2  Y: -1.
            If gui_selectedCharacterData.offsets.ContainsKey(gui_selectedTemplateKey) Then offset = gui_selectedCharacterData.offsets(gui_selectedTemplateKey)
            lblOffset.Text = "X: " & offset.X.ToString & "  Y: " & offset.Y.ToString
        Else
            lblOffset.Text = "Shifting"
        End If
    End Sub

    ''' <summary>
    ''' The element moves once at once on press. The counter and timer then handle repetition while
    ''' the button stays down.
    ''' </summary>
    Private Sub btnShift_MouseDown(sender As Object, e As MouseEventArgs) Handles btnShiftUp.MouseDown, btnShiftDown.MouseDown, btnShiftLeft.MouseDown, btnShiftRight.MouseDown
        If sender Is btnShiftUp Then
            shift_direction = New Point(0, -1)
        ElseIf sender Is btnShiftDown Then
            shift_direction = New Point(0, 1)
        ElseIf sender Is btnShiftLeft Then
            shift_direction = New Point(-1, 0)
        Else
            shift_direction = New Point(1, 0)
        End If
        ShiftSelectedElement()
        timer_counter = 0
        mouseTimer.Start()
    End Sub

    Private Sub btnShift_MouseUp(sender As Object, e As MouseEventArgs) Handles btnShiftUp.MouseUp, btnShiftDown.MouseUp, btnShiftLeft.MouseUp, btnShiftRight.MouseUp
        ' The timer stops, and a single undo step records the whole movement of one press, however
        ' many ticks it lasted.
        mouseTimer.Stop()
        AddUndoStep()
        UpdateFormTitle()
    End Sub

    ''' <summary>
    ''' While a shift button is held, the element moves again on every tick after the first
    ''' max_timer_counter ticks.
    ''' </summary>
    Private Sub mouseTimer_Tick(sender As Object, e As EventArgs) Handles mouseTimer.Tick
        ' The first max_timer_counter ticks only count, which gives a pause before the repetition
        ' begins.
        If timer_counter < max_timer_counter Then
            timer_counter += 1
        Else
            ShiftSelectedElement()
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected element one pixel in shift_direction on the selected template.
    ''' </summary>
    Private Sub ShiftSelectedElement()
        ' This repeats the UpdateShiftControls condition, so a selection that changes while the
        ' timer runs stops the movement.
        If lstCharacterData.SelectedIndices.Count = 0 Or gui_selectedTemplateKey = "" Then Return

        Dim offset As Point = Point.Empty
        If gui_selectedCharacterData.offsets.ContainsKey(gui_selectedTemplateKey) Then offset = gui_selectedCharacterData.offsets(gui_selectedTemplateKey)
        ' For example, offset (2,-1) shifted left by (-1,0) becomes (1,-1). A missing entry starts
        ' from (0,0) and is created here.
        gui_selectedCharacterData.offsets(gui_selectedTemplateKey) = New Point(offset.X + shift_direction.X, offset.Y + shift_direction.Y)
        ' Only the selected template's layers are redrawn, since the offset affects no other
        ' template.
        generatorDatabase.RedrawElementOfTemplate(gui_selectedCharacterData, gui_selectedTemplateKey, drawn_templates)
        generatorCharacter.HasBeenChanged(True)

        RefreshPreview()
        UpdateShiftControls()
    End Sub

#End Region

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if releasing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
