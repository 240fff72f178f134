Public Class InitTests
    <Fact>
    Public Sub Probe()
        Dim main As frmMain = InitializeThroughFrmInit("RPG Maker MZ")
        Assert.NotNull(main)
        Assert.True(File.Exists(GetDatabaseFolder() & "category.dat"))
        Console.WriteLine(GetGeneratorPath())
    End Sub
End Class
