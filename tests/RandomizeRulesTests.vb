''' <summary>
''' The randomization rules editor: the fill probability of each part and the fixed parts of a set.
''' </summary>
Public Class RandomizeRulesTests

    Private Sub MoveSlider(form As frmRandomizeRules, value As Integer)
        form.sldProba.Value = value
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.sldProba, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Face has no rule and so no row: the slider moved on the Front Hair row changes that row
    ''' alone, and Apply stores each probability for its own part.
    ''' </summary>
    <Fact>
    Public Sub APartWithoutARuleLeavesEachRowItsOwnPart()
        InitializeThroughFrmInit("RPG Maker MZ")
        generatorDatabase.RemovePartFromRules("Face")
        Dim form As New frmRandomizeRules
        form.Show()
        Dim row As Integer = form.lstPartsData.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Front Hair").Index
        form.lstPartsData.Items(row).Selected = True
        MoveSlider(form, 30)
        Assert.Equal("Front Hair", form.lstPartsData.Items(row).Text)
        Assert.Equal("30 %", form.lstPartsData.Items(row).SubItems(1).Text)

        form.btnApply.PerformClick()
        Dim saved As New genDatabase
        saved.ReadRandomizerDatabase()
        Dim rules As Dictionary(Of String, genRandomizer.PartRandomRules) = saved.GetRandomRules().GetPartRules()
        Assert.Equal(30, rules("Front Hair").FillProbability)
        Assert.Equal(100, rules("Rear Hair").FillProbability)
        Assert.Equal(5, rules("Glasses").FillProbability)
        Assert.False(rules.ContainsKey("Face"))
    End Sub

    ''' <summary>
    ''' With no row selected in the probability list, unticking a fixed part of the set is a change
    ''' that Apply stores.
    ''' </summary>
    <Fact>
    Public Sub UntickingASetPartWithNoRowSelectedIsStored()
        Dim main As frmMain = OpenMainFormWithResources()
        Dim setFile As String = TempFile(".rxgs2")
        AddElement(main, "MZ_Male_Body_p01")
        generatorCharacter.SetSavePath(setFile)
        main.mnuSaveCharacter.PerformClick()
        generatorDatabase.ChangeRulesSetPath(setFile)
        generatorDatabase.ChangeRulesSetParts({"Body"}.ToList())

        Dim form As New frmRandomizeRules
        form.Show()
        form.lstPartsData.SelectedItems.Clear()
        form.lstSetParts.SetItemChecked(0, False)
        Assert.True(form.btnApply.Visible)
        form.btnApply.PerformClick()
        Assert.Equal(setFile, generatorDatabase.GetRandomRules().GetSetPath())
        Assert.Empty(generatorDatabase.GetRandomRules().GetSetParts())
    End Sub
End Class
