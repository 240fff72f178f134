Public Class CategoryEditorTests
    ''' <summary>
    ''' Moves Beard, a part of Male only, down past Ears, a part of every category, and applies:
    ''' the database keeps the new part order and each category exactly its parts.
    ''' </summary>
    <Fact>
    Public Sub PartDownSavesNewOrderAndKeepsEachCategorysParts()
        InitializeThroughFrmInit("RPG Maker MZ")
        Dim partsOf As New Dictionary(Of String, List(Of String))
        For Each c As String In generatorDatabase.GetCategoryList()
            partsOf.Add(c, generatorDatabase.GetCategory(c).GetPartList().OrderBy(Function(p) p).ToList())
        Next

        Dim form As New frmCategory
        form.Show()
        Dim order As List(Of String) = form.lstParts.Items.Cast(Of String).ToList()
        Dim beard As Integer = order.IndexOf("Beard")
        Assert.Equal("Ears", order(beard + 1))
        form.lstParts.SelectedIndex = beard
        form.btnPartDown.PerformClick()
        form.btnApply.PerformClick()

        order(beard) = "Ears"
        order(beard + 1) = "Beard"
        Dim saved As New genDatabase
        saved.ReadCategoryDatabase()
        Assert.Equal(order, saved.GetPartList())
        For Each c As String In partsOf.Keys
            Assert.Equal(partsOf(c), saved.GetCategory(c).GetPartList().OrderBy(Function(p) p).ToList())
        Next
        Assert.False(form.Visible)
    End Sub

    ''' <summary>
    ''' A part added to the empty Custom database is ticked while there is no category: nothing
    ''' is stored for it, and the editor goes on.
    ''' </summary>
    <Fact>
    Public Sub APartTickedWithNoCategoryIsNoChange()
        InitializeThroughFrmInit("Custom")
        Dim form As New frmCategory
        form.Show()
        form.btnNewPart.PerformClick()
        form.lstParts.SetItemChecked(0, True)
        Assert.True(form.btnApply.Visible)
        form.btnApply.PerformClick()
        Dim saved As New genDatabase
        saved.ReadCategoryDatabase()
        Assert.Empty(saved.GetCategoryList())
    End Sub

    ''' <summary>
    ''' While randomizer.dat is open elsewhere, Apply saves nothing, and category.dat and
    ''' resources.dat keep what they held.
    ''' </summary>
    <Fact>
    Public Sub ApplyWithALockedDatabaseFileKeepsTheOtherFiles()
        OpenMainFormWithResources()
        Dim form As New frmCategory
        form.Show()
        form.lstParts.SelectedIndex = 0
        form.btnPartDown.PerformClick()
        Dim caption As String = Nothing
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f)
                                                                       caption = f.Text
                                                                       f.Close()
                                                                   End Sub)
        Using New FileStream(GetDatabaseFolder() & "randomizer.dat", FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            form.btnApply.PerformClick()
        End Using
        Assert.Equal("Database cannot be saved", caption)
        Dim saved As New genDatabase
        saved.ReadDatabase()
        Assert.Equal({"Male", "Female", "Kid"}, saved.GetCategoryList())
        Assert.Equal(2, saved.GetResourceCount())
    End Sub
End Class
