''' <summary>
''' The gradient colors editor (Configuration, Gradient colors).
''' </summary>
Public Class GradientColorsTests

    ''' <summary>
    ''' Whether the icon shown on the row is red rather than green, as the test gradients are.
    ''' </summary>
    Private Function RowIconIsRed(form As frmGradientColors, row As Integer) As Boolean
        Dim icon As Bitmap = CType(form.imlGradients.Images(form.lstGradientColors.Items(row).ImageIndex), Bitmap)
        Return icon.GetPixel(8, 8).R > icon.GetPixel(8, 8).G
    End Function

    Private Function GradientIsRed(name As String) As Boolean
        Dim icon As Bitmap = CType(generatorDatabase.GetGradientFromName(name).GetIcon16(), Bitmap)
        Return icon.GetPixel(8, 8).R > icon.GetPixel(8, 8).G
    End Function

    Private Sub AssertEachRowShowsItsOwnIcon(form As frmGradientColors)
        For row As Integer = 0 To form.lstGradientColors.Items.Count - 1
            Assert.Equal(GradientIsRed(form.lstGradientColors.Items(row).Text), RowIconIsRed(form, row))
        Next
    End Sub

    ''' <summary>
    ''' Moving gradients up and down keeps each row's own icon, counts as a change that Apply
    ''' offers, and Apply saves the new order.
    ''' </summary>
    <Fact>
    Public Sub MovedGradientsKeepTheirIconsAndApplySavesTheOrder()
        OpenMainFormWithResources()
        Dim names As List(Of String) = generatorDatabase.GetGradients().Select(Function(g) g.GetName()).ToList()
        Assert.NotEqual(GradientIsRed(names(0)), GradientIsRed(names(1)))
        Assert.NotEqual(GradientIsRed(names(2)), GradientIsRed(names(3)))

        Dim form As New frmGradientColors
        form.Show()
        form.lstGradientColors.Items(1).Selected = True
        form.btnGradientUp.PerformClick()
        AssertEachRowShowsItsOwnIcon(form)
        Assert.True(form.btnApply.Visible)

        form.lstGradientColors.Items(2).Selected = True
        form.btnGradientDown.PerformClick()
        AssertEachRowShowsItsOwnIcon(form)

        form.btnApply.PerformClick()
        Dim read As New genDatabase
        read.ReadDatabase()
        Assert.Equal({names(1), names(0), names(3), names(2)}, read.GetGradients().Take(4).Select(Function(g) g.GetName()))
    End Sub
End Class
