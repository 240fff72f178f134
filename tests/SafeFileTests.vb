Public Class SafeFileTests
    ''' <summary>
    ''' Removes the Character template (TV) while its resource folder holds a file that no
    ''' resource lists, and applies: the folder goes with the template, where Mono's "not empty"
    ''' error ended the program.
    ''' </summary>
    <Fact>
    Public Sub ApplyDeletesTemplateWhoseFolderHoldsFiles()
        InitializeThroughFrmInit("RPG Maker MZ")
        Dim folder As String = GetResourceFolder() & "TV"
        File.WriteAllText(folder & "\stray.png", "")

        Dim form As New frmTemplates
        form.Show()
        form.cmbTemplates.SelectedIndex = generatorDatabase.GetTemplateList().IndexOf("TV")
        form.mnuDeleteTemplate.PerformClick()
        form.btnDone.PerformClick()

        Assert.False(Directory.Exists(folder))
        Assert.DoesNotContain("TV", generatorDatabase.GetTemplateList())
    End Sub

    ''' <summary>
    ''' Removes the layer Wing1 of the Character template (TV) and applies: the pictures of its
    ''' other layers stay in the template's folder.
    ''' </summary>
    <Fact>
    Public Sub ApplyRemovingALayerKeepsTheOtherLayersPictures()
        OpenMainFormWithResources()
        Dim picture As String = GetResourceFolder() & generatorDatabase.GetResourceFromKey("MZ_Male_Body_p01").GetFiles()(0).Name

        Dim form As New frmTemplates
        form.Show()
        form.cmbTemplates.SelectedIndex = generatorDatabase.GetTemplateList().IndexOf("TV")
        form.lstDrawingOrder.SelectedItem = "Wing1"
        form.btnRemoveLayer.PerformClick()
        form.btnDone.PerformClick()

        Assert.DoesNotContain("Wing1", generatorDatabase.GetTemplate("TV").GetLayerList())
        Assert.True(File.Exists(picture))
    End Sub
End Class
