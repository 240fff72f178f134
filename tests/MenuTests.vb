''' <summary>
''' The main window's File, Edit and Configuration menus: saving, opening and adding characters and
''' sets, the recent lists, undo and redo, randomizing, the database's export and import, and the
''' export of pictures.
''' </summary>
Public Class MenuTests

    ''' <summary>
    ''' The save path is set before Save is clicked, so Save writes to the given file. The path is
    ''' returned so callers can keep it in one expression.
    ''' </summary>
    Private Function SaveAs(main As frmMain, file As String) As String
        generatorCharacter.SetSavePath(file)
        main.mnuSaveCharacter.PerformClick()
        Return file
    End Function

    Private Function ResourceKeys() As IEnumerable(Of String)
        ' The character's resource keys, in the order the character holds its elements.
        Return generatorCharacter.GetElements().Select(Function(e) e.resource.GetKey())
    End Function

    <Fact>
    Public Sub ASavedCharacterOpensFromTheRecentListAfterARestart()
        Dim main As frmMain = OpenMainFormWithResources()
        AddElement(main, "MZ_Male_Body_p01")
        Dim file As String = SaveAs(main, TempFile(".rxgc2"))
        ' After saving, the window title ends with the saved file's name.
        Assert.Equal("RPG Maker Extended Generator - " & Path.GetFileName(file), main.Text)

        ' This simulates a restart: the window is disposed and the globals are replaced with fresh
        ' instances read from disk. Only what was persisted survives, including the recent list.
        main.Dispose()
        generatorCharacter = New genCharacter
        generatorDatabase = New genDatabase
        generatorDatabase.ReadDatabase()
        mainForm = New frmMain
        mainForm.Show()
        Assert.Empty(generatorCharacter.GetElements())

        ' The recent character is the last item of Open's drop-down, and its Tag holds the full
        ' path.
        Dim recent As ToolStripItem = mainForm.mnuOpenCharacter.DropDownItems.Cast(Of ToolStripItem).Last()
        Assert.Equal(file, recent.Tag)
        recent.PerformClick()
        Assert.Equal({"MZ_Male_Body_p01"}, ResourceKeys())
        ' (10,200) lies on the left half of the body on template TV. BodyGray there shows that
        ' opening the character also redraws the preview.
        Assert.Equal(BodyGray.ToArgb(), PreviewPixel(mainForm, 10, 200).ToArgb())
    End Sub

    <Fact>
    Public Sub ASavedSetIsAddedToAnotherCharacter()
        Dim main As frmMain = OpenMainFormWithResources()
        AddElement(main, "MZ_Male_Body_p02")
        ' Saving with the .rxgs2 extension makes the character a set.
        Dim setFile As String = SaveAs(main, TempFile(".rxgs2"))
        Assert.True(generatorCharacter.IsSet())

        main.mnuNewCharacter.PerformClick()
        AddElement(main, "MZ_Male_Body_p01")
        ' The set just saved becomes the last item of the Add set drop-down, with its path in Tag.
        Dim recentSet As ToolStripItem = main.mnuAddSet.DropDownItems.Cast(Of ToolStripItem).Last()
        Assert.Equal(setFile, recentSet.Tag)
        recentSet.PerformClick()

        ' Adding the set appends its element after the existing one, giving p01 then p02.
        Assert.Equal({"MZ_Male_Body_p01", "MZ_Male_Body_p02"}, ResourceKeys())
        Assert.Equal(2, main.lstCharacterData.Items.Count)
    End Sub

    <Fact>
    Public Sub UndoAndRedoStepThroughTheChanges()
        Dim main As frmMain = OpenMainFormWithResources()
        Assert.False(main.mnuUndo.Enabled)
        AddElement(main, "MZ_Male_Body_p01")
        AddElement(main, "MZ_Male_Body_p02")

        ' Each undo removes the last addition. barUndo and barRedo must follow the same enabled
        ' state as the menu items.
        main.mnuUndo.PerformClick()
        Assert.Equal({"MZ_Male_Body_p01"}, ResourceKeys())
        Assert.True(main.barRedo.Enabled)
        main.mnuUndo.PerformClick()
        Assert.Empty(ResourceKeys())
        Assert.False(main.barUndo.Enabled)
        main.mnuRedo.PerformClick()
        main.mnuRedo.PerformClick()
        Assert.Equal({"MZ_Male_Body_p01", "MZ_Male_Body_p02"}, ResourceKeys())
        Assert.Equal(2, main.lstCharacterData.Items.Count)

        ' A new change made after an undo clears the redo history.
        main.mnuUndo.PerformClick()
        AddElement(main, "MZ_Male_Body_p01")
        Assert.False(main.mnuRedo.Enabled)
    End Sub

    ''' <summary>
    ''' When the rules name a set holding Body, Body comes from the set; without it, the MZ rules
    ''' always fill Body at random.
    ''' </summary>
    <Fact>
    Public Sub RandomizingTakesTheRulesSetPartsAndFillsTheCategory()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim setFile As String = TempFile(".rxgs2")
        AddElement(main, "MZ_Male_Body_p02")
        SaveAs(main, setFile)
        main.mnuNewCharacter.PerformClick()
        ' The rules point to the saved set and take Body from it, so randomizing must give exactly
        ' the set's p02.
        generatorDatabase.ChangeRulesSetPath(setFile)
        generatorDatabase.ChangeRulesSetParts({"Body"}.ToList())
        main.mnuRandomizeCharacter.PerformClick()
        Assert.Equal({"MZ_Male_Body_p02"}, ResourceKeys())
        Assert.True(main.mnuUndo.Enabled)

        ' With an empty set path, Body is chosen at random, so only its part and the single
        ' element are checked.
        generatorDatabase.ChangeRulesSetPath("")
        main.mnuRandomizeCharacter.PerformClick()
        Assert.Equal({"Body"}, generatorCharacter.GetElements().Select(Function(e) e.resource.GetPart()))
        Assert.Equal(1, main.lstCharacterData.Items.Count)
    End Sub

    ''' <summary>
    ''' The rules name a set whose resource MZ_Male_Body_p02 was deleted since: the rules editor
    ''' opens and lists the parts of the set's other resources.
    ''' </summary>
    <Fact>
    Public Sub TheRulesEditorOpensOnASetWithADeletedResource()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim setFile As String = TempFile(".rxgs2")
        AddElement(main, "MZ_Male_Body_p02")
        AddElement(main, "MZ_Male_Body_p01")
        SaveAs(main, setFile)
        ' The set is saved before p02 is deleted, so it names a resource the database no longer
        ' has. The rules editor must still open and list Body through p01.
        generatorDatabase.DeleteResource("MZ_Male_Body_p02")
        generatorDatabase.ChangeRulesSetPath(setFile)

        Dim rules As New frmRandomizeRules
        rules.Show()
        Assert.Equal({"Body"}, rules.lstSetParts.Items.Cast(Of String)())
        rules.Close()
    End Sub

    <Fact>
    Public Sub AnExportedDatabaseIsImportedBack()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim file As String = TempFile(".rxgd2")
        ' The export captures the database before Elder is added.
        generatorDatabase.ExportDatabase(file)

        generatorDatabase.CreateCategory("Elder")
        ' Elder is written to category.dat directly, so the file differs from the export until it
        ' is imported.
        generatorDatabase.SaveCategoryDatabase(GetSafeStreamWriter(GetDatabaseFolder() & "category.dat"))
        main.ReloadAll()
        Assert.Equal(4, main.lstCategories.Items.Count)

        ' Importing restores the three exported categories and rewrites category.dat, so Elder
        ' leaves both the window and the file.
        main.ImportDatabaseFile(file)
        Assert.Equal({"Male", "Female", "Kid"}, main.lstCategories.Items.Cast(Of String)())
        Assert.DoesNotContain("Elder", IO.File.ReadAllText(GetDatabaseFolder() & "category.dat"))
        Assert.Equal(2, main.lstElements.Items.Count)
    End Sub

    <Fact>
    Public Sub ARightClickedTemplateOpensThePictureExport()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim selected As String = Nothing
        ' The right click at (300,100) falls on the SV template, and the context menu it opens is
        ' closed before its item is clicked.
        RaiseMouse(main.picPreview, "OnMouseClick", MouseButtons.Right, 300, 100)
        main.mnuContext.Close()
        ' WhenShown is registered before the click, since the export form opens and is handled
        ' inside it. The form reads the selected template and closes.
        WhenShown(Of frmExportPicture)(Sub(f)
                                           selected = f.lstTemplates.SelectedItem.ToString()
                                           f.Close()
                                       End Sub)
        main.mnuContextExportPictures.PerformClick()
        Assert.Equal("[SV] Battler", selected)
    End Sub

    <Fact>
    Public Sub AnMVJSONWithoutTheCategoryIsAnImportFailure()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim file As String = TempFile(".json")
        ' The JSON holds only a "male" list, so importing it as female must end in the "Import
        ' failure" message box.
        IO.File.WriteAllText(file, "{""identity"": ""CharacterGeneratorSettings"", ""version"": ""1.0"", ""male"": []}")
        Dim caption As String = Nothing
        OpenInFileDialog(file)
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f)
                                                                       caption = f.Text
                                                                       f.Close()
                                                                   End Sub)
        main.mnuRMMVJSONImportFemale.PerformClick()
        Assert.Equal("Import failure", caption)
    End Sub

    ''' <summary>
    ''' An MV JSON of a kid whose clothing is variation 2, below 14, names the clothing one below,
    ''' MV_Kid_Clothing_p02; its body, variation 5, is not in the database.
    ''' </summary>
    <Fact>
    Public Sub AnMVJSONKidTakesTheClothingOneBelow()
        InitializeThroughFrmInit("RPG Maker MV")
        Dim folder As String = MakeGeneratorFolder("MV")
        Directory.CreateDirectory(Path.Combine(folder, "TV", "Kid"))
        ' A body picture is copied into Kid as TV_Clothing2_p02.png, so the MV import creates
        ' MV_Kid_Clothing_p02.
        IO.File.Copy(Path.Combine(folder, "TV", "Male", "TV_Body_p01.png"), Path.Combine(folder, "TV", "Kid", "TV_Clothing2_p02.png"))
        generatorDatabase.ImportMVFolder(folder, Nothing, New Label)
        mainForm.ReloadAll()

        Dim file As String = TempFile(".json")
        IO.File.WriteAllText(file, "{""identity"": ""CharacterGeneratorSettings"", ""version"": ""1.0"", ""kid"": [" &
                             "{""name"": ""body"", ""variation"": 5, ""gradient"": {}, ""layer"": []}, " &
                             "{""name"": ""cloth"", ""variation"": 2, ""gradient"": {}, ""layer"": []}]}")
        OpenInFileDialog(file)
        ' Every message box shown during the import, such as one for the missing body, is closed.
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f) f.Close())
        mainForm.mnuRMMVJSONImportKid.PerformClick()
        ' Only the clothing loads; the body's variation 5 finds no resource.
        Assert.Equal({"MV_Kid_Clothing_p02"}, ResourceKeys())
    End Sub
End Class
