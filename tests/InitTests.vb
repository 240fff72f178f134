''' <summary>
''' The first run, the resource imports of RPG Maker MZ and MV, and the main window set up from the
''' database.
''' </summary>
Public Class InitTests

    ''' <summary>
    ''' Runs the first-run setup once for each of the three choices. The MZ and MV choices each
    ''' expect 4 templates and Custom expects none, and that count is checked on the database read
    ''' back from disk, not on the one in memory.
    ''' </summary>
    <Theory>
    <InlineData("RPG Maker MZ", 4)>
    <InlineData("RPG Maker MV", 4)>
    <InlineData("Custom", 0)>
    Public Sub EachFirstRunChoiceWritesADatabaseThatReadsBackTheSame(choice As String, templates As Integer)
        Dim main As frmMain = InitializeThroughFrmInit(choice)

        Assert.True(main.Visible)
        Assert.True(DatabaseFilesExist())
        ' written is the database the choice built in memory, and read is a new instance loaded
        ' only from the files. Each pair of lists is compared in order, so a save that reorders
        ' templates, parts, categories or masks fails here.
        Dim written As genDatabase = generatorDatabase
        Dim read As New genDatabase
        read.ReadDatabase()
        Assert.Equal(templates, read.GetTemplateCount())
        Assert.Equal(written.GetTemplateList(), read.GetTemplateList())
        Assert.Equal(written.GetPartList(), read.GetPartList())
        Assert.Equal(written.GetCategoryList(), read.GetCategoryList())
        ' Comparing the category lists alone says nothing about which parts each category holds,
        ' so every category's part list is compared as well.
        For Each category As String In written.GetCategoryList()
            Assert.Equal(written.GetCategory(category).GetPartList(), read.GetCategory(category).GetPartList())
        Next
        Assert.Equal(written.GetMaskList(), read.GetMaskList())
        ' For each mask only its color and its affect-all flag are compared.
        For Each mask As String In written.GetMaskList()
            Assert.Equal(written.GetMask(mask).GetArgbColor(), read.GetMask(mask).GetArgbColor())
            Assert.Equal(written.GetMask(mask).GetAffectAll(), read.GetMask(mask).GetAffectAll())
        Next
        ' The main window's category list must show the saved categories in the saved order.
        Assert.Equal(read.GetCategoryList(), main.lstCategories.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub MZImportBringsPicturesIconsAndGradientsIntoTheMainWindow()
        InitializeThroughFrmInit("RPG Maker MZ")
        Dim import As New frmImportMZ
        import.Show()
        ' The import reads its source from the path typed into this box; MakeGeneratorFolder
        ' builds that folder on disk first.
        import.txtPageDefaultMZPath.Text = MakeGeneratorFolder("MZ")
        ' The import runs within the Begin click, so the database can be checked as soon as the
        ' dialog is closed.
        import.btnBeginImport.PerformClick()
        import.btnClose.PerformClick()

        AssertBodyImported("MZ_Male_Body_p01")
        Dim read As New genDatabase
        read.ReadDatabase()
        ' The skin gradient is checked at column 127, where it must hold (127,0,0), on the copy
        ' read back from disk.
        Assert.Equal(Color.FromArgb(127, 0, 0).ToArgb(), read.GetGradientFromName("RMMZ Skin Color 1").GetColorArray()(127).ToArgb())
        ' The global main window lists two elements once the dialog closes, with no ReloadAll
        ' called here, so the import itself refreshes the window.
        Assert.Equal(2, mainForm.lstElements.Items.Count)
    End Sub

    <Fact>
    Public Sub MVImportIsOfferedForAnMVFolderAndBringsItsResources()
        InitializeThroughFrmInit("RPG Maker MV")
        Dim import As New frmImportMV
        import.Show()
        Dim folder As String = MakeGeneratorFolder("MV")
        ' With Variation moved out, the folder is incomplete, and typing its path must leave Begin
        ' disabled. The button state therefore depends on what the folder contains when the text
        ' changes.
        Directory.Move(Path.Combine(folder, "Variation"), folder & "-icons")
        import.txtPageDefaultMVPath.Text = folder
        Assert.False(import.btnBeginImport.Enabled)
        Directory.Move(folder & "-icons", Path.Combine(folder, "Variation"))
        ' After Variation is put back, the path is typed again with a trailing "/". This changes
        ' the text so the check runs again, and it shows that a trailing separator is accepted.
        import.txtPageDefaultMVPath.Text = folder & "/"
        import.btnBeginImport.PerformClick()
        import.btnClose.PerformClick()

        AssertBodyImported("MV_Male_Body_p01")
        Dim read As New genDatabase
        read.ReadDatabase()
        ' The MV import brings two gradients in, counted on the database read from disk.
        Assert.Equal(2, read.GetGradients().Count)
        Assert.Equal(2, mainForm.lstElements.Items.Count)
    End Sub

    ''' <summary>
    ''' The resource's picture and mask were copied into Resources\ where its files say, and
    ''' resources.dat holds it.
    ''' </summary>
    Private Sub AssertBodyImported(key As String)
        Dim read As New genDatabase
        read.ReadDatabase()
        Dim resource As genResource = read.GetResourceFromKey(key)
        ' Intersect keeps whichever of the two skin masks the database defines, in that order. The
        ' resource's own mask list must equal that exactly.
        Assert.Equal({"MZ_Skin", "MV_Skin"}.Intersect(read.GetMaskList()), resource.GetMasksList())
        Dim picture As genResource.RESOURCE_FILE_DATA = resource.GetFiles().First(Function(f) Not f.IsMaskFile)
        ' The first picture that is not a mask, loaded through the resource, must be BodyGray at
        ' (143,191). This shows the copied file reaches that far.
        Assert.Equal(BodyGray.ToArgb(), CType(resource.GetImage(picture), Bitmap).GetPixel(143, 191).ToArgb())
        ' The resource's icon must be blue at its top-left pixel.
        Assert.Equal(Color.Blue.ToArgb(), CType(resource.GetIcon(), Bitmap).GetPixel(0, 0).ToArgb())
    End Sub

    <Fact>
    Public Sub MainWindowListsTheDatabaseAndShowsItsChangesAfterReloadAll()
        ' OpenMainFormWithResources starts with the categories Male, Female and Kid, with Body
        ' selected and its two resources listed.
        Dim main As frmMain = OpenMainFormWithResources()
        Assert.Equal({"Male", "Female", "Kid"}, main.lstCategories.Items.Cast(Of String)())
        Assert.Equal("Body", main.lstParts.SelectedItem)
        Assert.Equal({"MZ_Male_Body_p01", "MZ_Male_Body_p02"}, main.lstElements.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t))

        ' These changes go straight to generatorDatabase, and the window does not show them until
        ' ReloadAll runs. Elder gets Body, and deleting p02 leaves one Body resource to list.
        generatorDatabase.CreateCategory("Elder")
        generatorDatabase.GetCategory("Elder").AddPart("Body")
        generatorDatabase.DeleteResource("MZ_Male_Body_p02")
        main.ReloadAll()

        Assert.Contains("Elder", main.lstCategories.Items.Cast(Of String)())
        Assert.Equal({"MZ_Male_Body_p01"}, main.lstElements.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub MVLikeFolderIsAcceptedAndImportedWithItsPrefixTagsAndAuthors()
        InitializeThroughFrmInit("RPG Maker MV")
        Dim import As New frmImportMVLike
        import.Show()
        ' The tags are typed as one comma-separated string and must come back as the two trimmed
        ' tags "Heroes" and "Test".
        import.txtTags.Text = "Heroes, Test"
        import.txtAuthors.Text = "Me"
        import.txtFolder.Text = MakeGeneratorFolder("MV")
        ' Begin is enabled as soon as a complete MV folder is typed, and the tags and authors are
        ' set before it.
        Assert.True(import.btnBeginImport.Enabled)
        import.btnBeginImport.PerformClick()
        import.btnClose.PerformClick()

        AssertBodyImported("NI_Male_Body_p01")
        Dim resource As genResource = generatorDatabase.GetResourceFromKey("NI_Male_Body_p01")
        Assert.Equal({"Heroes", "Test"}, resource.GetTags())
        Assert.Equal({"Me"}, resource.GetAuthors())
        Assert.Equal(2, mainForm.lstElements.Items.Count)
    End Sub

    ''' <summary>
    ''' A second import replaces each resource of the first: the new time keys still differ past
    ''' the tick count, as resources created within one tick must.
    ''' </summary>
    <Theory>
    <InlineData("MZ")>
    <InlineData("MV")>
    <InlineData("MV-like")>
    Public Sub AReimportGivesEachResourceItsOwnTimeKey(kind As String)
        ' The state is set up without the first-run dialog. MV and MV-like share the MV database
        ' and folder, and only the import call differs.
        ResetProgram()
        CreateBasicFolders()
        If kind = "MZ" Then generatorDatabase.InitializeDatabaseForMZ() Else generatorDatabase.InitializeDatabaseForMV()
        Dim folder As String = MakeGeneratorFolder(If(kind = "MZ", "MZ", "MV"))
        ' The same folder is imported twice, so the second pass replaces each resource of the
        ' first, which happens fast enough for keys to be made within one tick.
        For i As Integer = 1 To 2
            If kind = "MZ" Then
                generatorDatabase.ImportMZFolder(folder, Nothing, New Label)
            ElseIf kind = "MV" Then
                generatorDatabase.ImportMVFolder(folder, Nothing, New Label)
            Else
                generatorDatabase.ImportMVLikeFolder(folder, "NI", "", "", Nothing, New Label)
            End If
        Next

        ' Each time key is split at "-" and the part after the first "-" is kept. These values
        ' must be distinct across the remaining resources, so two resources made in one pass never
        ' share one.
        Dim counts As IEnumerable(Of String) = generatorDatabase.GetResources().Values.Select(Function(r) Split(r.GetTimeKey(), "-")(1))
        Assert.Equal(2, counts.Distinct().Count())
    End Sub

    ''' <summary>
    ''' An old RXGE package with two resources, read within one tick or not: their time keys, and
    ''' so their file names, differ past the tick count.
    ''' </summary>
    <Fact>
    Public Sub AnRXGEPackageGivesEachResourceItsOwnTimeKey()
        ResetProgram()
        Dim file As String = TempFile(".rxge")
        ' The package is written field by field with BinaryWriter, which writes strings with a
        ' length prefix. The loop writes two resources that differ only in their name.
        Using w As New BinaryWriter(IO.File.Create(file))
            w.Write(UInteger.MaxValue)
            w.Write("RXGE")
            w.Write(0UI)
            w.Write("")
            w.Write(0)
            w.Write(2)
            For Each name As String In {"Long", "Short"}
                w.Write("Hair")
                w.Write(False)
                w.Write(name)
                w.Write("Me")
                w.Write("Hair")
                w.Write(0)
                w.Write(0)
            Next
        End Using

        ' The resources returned by ImportRXGE are checked in the same way as the reimport: the
        ' part of the time key after the first "-" must differ.
        Dim data As RXGE2 = generatorDatabase.ImportRXGE(file)
        Dim counts As IEnumerable(Of String) = data.resources.Values.Select(Function(r) Split(r.GetTimeKey(), "-")(1))
        Assert.Equal(2, counts.Distinct().Count())
    End Sub

    ''' <summary>
    ''' A database of the old generator (data.dat, gradients.png and the pictures beside it) whose
    ''' parts are Body and Hair, imported twice from one dialog: the imported database has those
    ''' parts, and the main window lists Hair and its resource.
    ''' </summary>
    <Fact>
    Public Sub OldDatabaseImportBringsItsParts()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim folder As String = MakeGeneratorFolder("MV")
        ' A copy of the body picture is placed beside data.dat as Male_Short_hair.png, so the Hair
        ' resource described in data.dat has a picture to import.
        File.Copy(Path.Combine(folder, "TV", "Male", "TV_Body_p01.png"), Path.Combine(folder, "Male_Short_hair.png"))
        Dim dataFile As String = Path.Combine(folder, "data.dat")
        ' data.dat is written one value per line; per the summary above, it describes a database
        ' whose parts are Body and Hair.
        File.WriteAllLines(dataFile, {"v0.10", "1", "Character", "TV", "0", "0", "144", "192", "3", "4", "2", "Body", "Hair", "0",
                                      "1", "Male", "2", "0", "1",
                                      "2", "Body", "-", "1", "Body", "Hair", "-", "1", "Hair",
                                      "0",
                                      "1", "Short", "Old", "Male", "Hair", "False", "0", "1", "hair", "TV", "Hair", "0", "-1"})

        Dim import As New frmImportOldResources
        import.Show()
        ' OpenInFileDialog is called before each Select click, since each click opens its own file
        ' dialog.
        OpenInFileDialog(dataFile)
        import.btnSelectFile.PerformClick()
        import.btnBeginImport.PerformClick()
        OpenInFileDialog(dataFile)
        import.btnSelectFile.PerformClick()
        ' A second import from the same dialog must not add Body or Hair again: the part list read
        ' back is checked for exactly two entries.
        import.btnBeginImport.PerformClick()
        import.btnClose.PerformClick()

        Dim read As New genDatabase
        read.ReadDatabase()
        Assert.Equal({"Body", "Hair"}, read.GetPartList())
        Assert.Equal({"Body", "Hair"}, main.lstParts.Items.Cast(Of String)())
        ' Selecting Hair in the refreshed main window must list the imported resource under the
        ' key Male_Short.
        main.lstParts.SelectedItem = "Hair"
        Assert.Equal({"Male_Short"}, main.lstElements.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Sub
End Class
