''' <summary>
''' Drives Image2Icon the way the main window does, then checks the .ico it writes by reading header
''' fields at fixed byte offsets.
''' </summary>
Public Class Image2IconTests

    ' Converts an opaque 200x100 image as the main window does; returns the .ico's bytes.
    Private Shared Function ConvertImage(AspectRatio As Boolean, ParamArray Sizes As Integer()) As Byte()
        Dim SourcePath As String = Path.GetTempFileName()
        Using Source As New Bitmap(200, 100)
            Graphics.FromImage(Source).Clear(Color.Red)
            Source.Save(SourcePath)
        End Using
        Image2Icon.SetAspectRatio(AspectRatio)
        Image2Icon.SetSizes(Sizes.ToList())
        Image2Icon.Convert(SourcePath, SourcePath & ".ico")
        Return File.ReadAllBytes(SourcePath & ".ico")
    End Function

    <Fact>
    Public Sub ConvertWritesOneEntryPerSizeAndForgetsThePreviousSizes()
        Dim Icon As Byte() = ConvertImage(False, 16, 32)
        ' Byte 4 is the image count, and 16-byte directory entries start at byte 6 with width then
        ' height, hence offsets 6/7 and 22/23.
        Assert.Equal({2, 16, 16, 32, 32}, {Icon(4), Icon(6), Icon(7), Icon(22), Icon(23)})
        Icon = ConvertImage(False, 48)
        Assert.Equal({1, 48}, {Icon(4), Icon(6)})
    End Sub

    <Theory>
    <InlineData(True, 0)>
    <InlineData(False, 255)>
    Public Sub AspectRatioLeavesTheTopAndBottomRowsTransparent(AspectRatio As Boolean, EdgeAlpha As Byte)
        Dim Icon As Byte() = ConvertImage(AspectRatio, 32)
        ' Bytes 14 and 18 give the first entry's data size and offset, so the stream holds just
        ' that entry's image.
        Dim Picture As New Bitmap(New MemoryStream(Icon, BitConverter.ToInt32(Icon, 18), BitConverter.ToInt32(Icon, 14)))
        ' With the aspect ratio kept, the 200x100 source is expected to fill only a middle band,
        ' so rows 0 and 31 expect alpha 0.
        Assert.Equal({EdgeAlpha, 255, EdgeAlpha}, {Picture.GetPixel(16, 0).A, Picture.GetPixel(16, 16).A, Picture.GetPixel(16, 31).A})
    End Sub

End Class
