''' <summary>
''' The files of a resource, as the imports add them and the template editor's changes remove them.
''' </summary>
Public Class ResourceFilesTests
    ''' <summary>
    ''' Subfiles _pic1 (layer Hair1) and _pic2 (layer Hair2) of template TV; removing layer Hair1
    ''' drops _pic1, and the next subfile of Hair2 takes a new name rather than _pic2's.
    ''' </summary>
    <Fact>
    Public Sub ASubfileAddedAfterARemovalTakesANewName()
        ResetProgram()
        Dim resource As New genResource("Test", "ff-1")
        generatorDatabase.AddResource(resource)
        resource.AddFile("TV", "Hair1", "")
        resource.AddFile("TV", "Hair2", "")
        generatorDatabase.DeleteTemplateLayer("TV", "Hair1")
        resource.AddFile("TV", "Hair2", "")

        Assert.Equal(2, resource.GetFiles().Select(Function(f) f.Name).Distinct().Count())
    End Sub
End Class
