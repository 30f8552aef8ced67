Imports DrawerLibrary
Imports Xunit

Public Class DrawerTests
    ''' <summary>
    ''' A red-to-green scale over 0..120 on a 6 pixel wide strip: column j shows value 120*j/6, so
    ''' column 3 is hue 60 (yellow). Nearest mode snaps each column to one end.
    ''' </summary>
    <Fact>
    Public Sub ImageWithVariationRunsColourScaleAcrossColumns()
        Dim red As New Drawer.HSV(0, 100, 100), green As New Drawer.HSV(120, 100, 100)
        Dim img As Bitmap = Drawer.Image_withVariation(New Size(7, 3), 0, 120, red, green)
        Assert.Equal(6, img.Width)
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb, img.GetPixel(0, 0).ToArgb)
        Assert.Equal(Color.FromArgb(255, 255, 0).ToArgb, img.GetPixel(3, 0).ToArgb)
        Assert.Equal(img.GetPixel(3, 0), img.GetPixel(3, 1))
        img = Drawer.Image_withVariation(New Size(7, 3), 0, 120, red, green, False)
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb, img.GetPixel(2, 0).ToArgb)
        Assert.Equal(Color.FromArgb(0, 255, 0).ToArgb, img.GetPixel(4, 0).ToArgb)
    End Sub

End Class
