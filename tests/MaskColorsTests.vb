Public Class MaskColorsTests
    ''' <summary>
    ''' Removes MZ_Skin, whose color the test bodies' mask files are painted with, and adds a mask
    ''' of that color: Apply saves the masks in order, and the main window's element takes the new
    ''' mask when the window reloads.
    ''' </summary>
    <Fact>
    Public Sub ApplySavesMasksAndReloadsMainWindow()
        OpenMainFormWithResources()
        Dim body As genResource = generatorDatabase.GetResources().Values.First()
        generatorCharacter.AddElement(body, "Body", New Dictionary(Of String, genGradientColor))
        Assert.Contains("MZ_Skin", generatorCharacter.GetElements()(0).colors.Keys)

        Dim form As New frmMaskColors
        form.Show()
        form.lstMasks.SelectedIndex = generatorDatabase.GetMaskList().IndexOf("MZ_Skin")
        form.btnRemoveMask.PerformClick()
        form.btnNewMask.PerformClick()
        form.txtKey.Text = "Test_Skin"
        form.txtName.Text = "Test skin"
        form.nudRed.Value = SkinMask.R
        form.nudGreen.Value = SkinMask.G
        form.nudBlue.Value = SkinMask.B
        form.chkAffectAll.Checked = True
        form.lstCategories.SetItemChecked(form.lstCategories.Items.IndexOf("Skin"), True)
        form.btnApply.PerformClick()

        Dim saved As New genDatabase
        saved.ReadMaskcolorDatabase()
        Assert.DoesNotContain("MZ_Skin", saved.GetMaskList())
        Assert.Equal("Test_Skin", saved.GetMaskList().Last())
        Dim mask As genMaskColor = saved.GetMask("Test_Skin")
        Assert.Equal("Test skin", mask.GetName())
        Assert.Equal(SkinMask.ToArgb(), mask.GetArgbColor())
        Assert.True(mask.GetAffectAll())
        Assert.Equal({"Skin"}, mask.GetCategories())
        Assert.Contains("Test_Skin", generatorCharacter.GetElements()(0).colors.Keys)
        Assert.DoesNotContain("MZ_Skin", generatorCharacter.GetElements()(0).colors.Keys)
        Assert.False(form.Visible)
    End Sub
End Class
