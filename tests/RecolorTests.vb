''' <summary>
''' Checks that bitmaps are recolored through a gradient or through a color mask, and that a
''' gradient's color array can be generated from its stops. TwoGrayPixels gives a 2x1 BodyGray
''' source and RedGradient a gradient made from a picture cleared to red, so each recolored pixel is
''' expected to be red; the tests check pixel 1, the last column.
''' </summary>
Public Class RecolorTests
    Private Function TwoGrayPixels() As Bitmap
        Dim source As New Bitmap(2, 1)
        source.SetPixel(0, 0, BodyGray)
        source.SetPixel(1, 0, BodyGray)
        Return source
    End Function

    ''' <summary>
    ''' Every column of the 256-wide picture is red, so the expected red doesn't depend on which
    ''' column the recolor reads.
    ''' </summary>
    Private Function RedGradient() As genGradientColor
        Dim red As New Bitmap(256, 1)
        Using g As Graphics = Graphics.FromImage(red)
            g.Clear(Color.Red)
        End Using
        Return New genGradientColor(red, 0)
    End Function

    <Fact>
    Public Sub GradientRecolorsLastPixel()
        Dim result As Bitmap = generatorDatabase.AlterBitmapWithGradient(TwoGrayPixels(), RedGradient())
        Assert.Equal(Color.Red.ToArgb(), result.GetPixel(1, 0).ToArgb())
    End Sub

    ''' <summary>
    ''' A stop added at the X of another, as a double click at the end of the gradient picture
    ''' adds it, still lets the gradient be generated from its stops.
    ''' </summary>
    <Fact>
    Public Sub GeneratedGradientTakesTwoStopsAtOneX()
        Dim gradient As New genGradientColor("Other", "Test", Color.Red)
        ' A second stop at X 0, after which generation is still expected to give red at entry 127
        ' and black at 255.
        gradient.GetGeneratedData().Add(New genGradientColor.GRADIENT_GENERATION_DATA With {.X = 0, .Color = Color.Blue})
        gradient.GenerateColorArray()
        Assert.Equal(Color.Red.ToArgb(), gradient.GetColorArray()(127).ToArgb())
        Assert.Equal(Color.Black.ToArgb(), gradient.GetColorArray()(255).ToArgb())
    End Sub

    <Fact>
    Public Sub MaskRecolorsLastPixel()
        ' Starts from a fresh program state with an MZ database built, before the mask recolor
        ' runs.
        ResetProgram()
        CreateBasicFolders()
        generatorDatabase.InitializeDatabaseForMZ()
        Dim mask As New Bitmap(2, 1)
        mask.SetPixel(0, 0, SkinMask)
        mask.SetPixel(1, 0, SkinMask)
        ' Both mask pixels carry SkinMask and MZ_Skin maps to the red gradient, so the masked gray
        ' pixels are expected to turn red.
        Dim colors As New Dictionary(Of String, genGradientColor) From {{"MZ_Skin", RedGradient()}}
        Dim result As Bitmap = generatorDatabase.AlterBitmapWithMask(TwoGrayPixels(), mask, colors)
        Assert.Equal(Color.Red.ToArgb(), result.GetPixel(1, 0).ToArgb())
    End Sub
End Class
