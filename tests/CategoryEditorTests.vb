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
End Class
