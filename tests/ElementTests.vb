''' <summary>
''' Building a character in the main window: the element lists and their tag filter, adding,
''' replacing and removing elements, their colors and offsets, and the preview.
''' </summary>
Public Class ElementTests

    ''' <summary>
    ''' The left half of each test body is masked with the skin color; on template TV, at (0,144),
    ''' the preview shows it at (10,200) and the right half at (130,200).
    ''' </summary>
    Private ReadOnly LeftHalf As New Point(10, 200)
    Private ReadOnly RightHalf As New Point(130, 200)

    Private Function Pixel(main As frmMain, at As Point) As Integer
        Return PreviewPixel(main, at.X, at.Y).ToArgb()
    End Function

    Private Function Keys(list As ListView) As IEnumerable(Of String)
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t)
    End Function

    <Fact>
    Public Sub ElementsAreFilteredByTheCheckedTags()
        Dim main As frmMain = OpenMainFormWithResources()
        generatorDatabase.GetResourceFromKey("MZ_Male_Body_p02").AddTag("Hero")
        main.ReloadAll()
        Assert.Equal({"RPG Maker MZ", "Hero"}, main.lstTags.CheckedItems.Cast(Of String)())

        main.lstTags.SetItemChecked(0, False)
        Assert.Equal({"MZ_Male_Body_p02"}, Keys(main.lstElements))
        main.btnTagAll.PerformClick()
        Assert.Equal({"MZ_Male_Body_p01", "MZ_Male_Body_p02"}, Keys(main.lstElements))
        main.lstCategories.SelectedItem = "Female"
        Assert.Empty(main.lstElements.Items)
    End Sub

    <Fact>
    Public Sub ElementsAreAddedReplacedAndRemovedOnTheCharacterAndItsPicture()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim empty As Integer = Pixel(main, LeftHalf)
        Assert.False(main.btnAddElement.Enabled)

        AddElement(main, "MZ_Male_Body_p01")
        Dim element As genCharacter.CharacterElement = generatorCharacter.GetElements().Single()
        Assert.Equal("Male\Body\" & element.resource.GetTimeKey(), element.name)
        Assert.Equal(BodyGray.ToArgb(), Pixel(main, LeftHalf))
        Assert.Equal(1, main.lstCharacterData.Items.Count)
        Assert.EndsWith("*", main.Text)

        SelectElement(main, "MZ_Male_Body_p02")
        Assert.True(main.btnReplaceElement.Enabled)
        main.btnReplaceElement.PerformClick()
        Assert.Equal("MZ_Male_Body_p02", generatorCharacter.GetElements().Single().resource.GetKey())

        main.btnElementRemove.PerformClick()
        Assert.Empty(generatorCharacter.GetElements())
        Assert.Equal(empty, Pixel(main, LeftHalf))
        Assert.Empty(main.lstCharacterData.Items)
    End Sub

    ''' <summary>
    ''' Hair color 2 colors the selected element alone; the skin color, which affects every element,
    ''' colors them all. Gray 128 takes column 127 of a gradient: (0,127,0) in the green one,
    ''' (127,0,0) in the red one.
    ''' </summary>
    <Fact>
    Public Sub AMaskIsColoredOnItsElementAndAnEverywhereMaskOnAll()
        Dim main As frmMain = OpenMainFormWithResources()
        AddElement(main, "MZ_Male_Body_p01")
        AddElement(main, "MZ_Male_Body_p02")
        Assert.True(main.lstCharacterData.Items(1).Selected)
        Assert.Equal({"Hair color 2", "Skin color"}, main.lstColors.Items.Cast(Of String)())

        main.lstColors.SelectedItem = "Hair color 2"
        Assert.Equal({"Hair"}, main.tabColors.TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
        CType(main.tabColors.TabPages(0).Controls(0), ListView).Items(1).Selected = True
        Assert.Equal(Color.FromArgb(0, 127, 0).ToArgb(), Pixel(main, RightHalf))
        Assert.Equal(BodyGray.ToArgb(), Pixel(main, LeftHalf))

        main.lstColors.SelectedItem = "Skin color"
        CType(main.tabColors.TabPages(0).Controls(0), ListView).Items(0).Selected = True
        Assert.Equal(Color.FromArgb(127, 0, 0).ToArgb(), Pixel(main, LeftHalf))
        Assert.All(generatorCharacter.GetElements(), Sub(e) Assert.Equal("RMMZ Skin Color 1", e.colors("MZ_Skin").GetName()))

        main.lstCharacterData.Items(0).Selected = True
        main.lstColors.SelectedItem = "Skin color"
        Assert.True(CType(main.tabColors.SelectedTab.Controls(0), ListView).Items(0).Selected)
    End Sub

    ''' <summary>
    ''' A left click on template TV selects it for the offsets; the right shift button moves the
    ''' element one pixel there, so the picture's first column is left empty. A click beside the
    ''' picture ends the selection and its frame.
    ''' </summary>
    <Fact>
    Public Sub AnElementShiftsOnTheTemplateSelectedInThePreview()
        Dim main As frmMain = OpenMainFormWithResources()
        AddElement(main, "MZ_Male_Body_p01")
        Assert.False(main.btnShiftRight.Enabled)

        RaiseMouse(main.picPreview, "OnMouseClick", MouseButtons.Left, 10, 200)
        Assert.Equal(Color.Red.ToArgb(), PreviewPixel(main, 0, 144).ToArgb())
        Assert.True(main.btnShiftRight.Enabled)
        RaiseMouse(main.btnShiftRight, "OnMouseDown", MouseButtons.Left, 5, 5)
        RaiseMouse(main.btnShiftRight, "OnMouseUp", MouseButtons.Left, 5, 5)

        Assert.Equal(New Point(1, 0), generatorCharacter.GetElements().Single().offsets("TV"))
        Assert.Equal("X: 1  Y: 0", main.lblOffset.Text)
        Assert.True(main.mnuUndo.Enabled)

        RaiseMouse(main.pnlPreview, "OnMouseClick", MouseButtons.Left, 900, 600)
        Assert.False(main.btnShiftRight.Enabled)
        Assert.NotEqual(BodyGray.ToArgb(), PreviewPixel(main, 0, 200).ToArgb())
        Assert.Equal(BodyGray.ToArgb(), PreviewPixel(main, 1, 200).ToArgb())
    End Sub

    ''' <summary>
    ''' A 96x96 picture and mask on template TV (144x192, mask mode) is centered and copied one to
    ''' one: its last pixel lands 24 + 95 from the left and 48 + 95 below the template's top.
    ''' </summary>
    <Fact>
    Public Sub APictureSmallerThanItsTemplateIsCopiedOneToOne()
        Dim main As frmMain = OpenMainFormWithResources()
        For Each file As genResource.RESOURCE_FILE_DATA In generatorDatabase.GetResourceFromKey("MZ_Male_Body_p01").GetFiles()
            Using small As New Bitmap(96, 96)
                Using g As Graphics = Graphics.FromImage(small)
                    g.Clear(If(file.IsMaskFile, Color.Black, BodyGray))
                End Using
                small.Save((GetResourceFolder() & file.Name).Replace("\", Path.DirectorySeparatorChar), Imaging.ImageFormat.Png)
            End Using
        Next

        AddElement(main, "MZ_Male_Body_p01")
        Assert.Equal(BodyGray.ToArgb(), PreviewPixel(main, 24 + 95, 144 + 48 + 95).ToArgb())
        Assert.Equal(BodyGray.ToArgb(), PreviewPixel(main, 24, 144 + 48).ToArgb())
    End Sub

    <Fact>
    Public Sub ThePreviewZoomsAndItsTemplatesAreFoundAtTheZoom()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim width As Integer = main.picPreview.Image.Width

        main.btnZoomPlus.PerformClick()
        Assert.Equal("125 %", main.lblZoom.Text)
        main.sldZoom.Value = 8
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main.sldZoom, {EventArgs.Empty})
        Assert.Equal("200 %", main.lblZoom.Text)
        Assert.Equal(2 * width, main.picPreview.Image.Width)

        RaiseMouse(main.picPreview, "OnMouseClick", MouseButtons.Left, 20, 400)
        Assert.Equal("Offsets - [TV] Character", main.lblOffsetName.Text)
    End Sub
End Class
