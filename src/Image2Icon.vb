' Turns an image file into an icon file with one square image per configured size, using IconLib's
' MultiIcon and SingleIcon. SetSizes and SetAspectRatio fill shared state that Convert reads, so
' they must be called first. Convert resizes the source once per size, pairs each result with a
' blank 1-bit mask and saves the icon.
Option Strict On

Imports System.Drawing.IconLib

Public Class Image2Icon

    Private Shared mIcon As New MultiIcon

    Private Shared AspectRatio As Boolean

    Private Shared Sizes As New List(Of Integer)

    Public Shared Sub SetAspectRatio(AspectRatio As Boolean)
        Image2Icon.AspectRatio = AspectRatio
    End Sub

    Public Shared Sub SetSizes(Sizes As List(Of Integer))
        Image2Icon.Sizes.Clear()
        ' Copies the entries, so later edits to the caller's list do not change the sizes used.
        Image2Icon.Sizes.AddRange(Sizes)
    End Sub

    Private Shared Function ResizeImage(InputImage As Image, Width As Integer, Height As Integer, AspectRatio As Boolean) As Image
        If AspectRatio Then
            ResizeImage = New Bitmap(Width, Height)
            Using ResizedGraphics As Graphics = Graphics.FromImage(ResizeImage)
                If InputImage.Width > InputImage.Height Then
                    ' A 200x100 source at 32x32 gets height 16 and is drawn from y 8, centred with
                    ' empty bands above and below.
                    Dim ImageHeight As Integer = CInt(InputImage.Height * Width / InputImage.Width)
                    ResizedGraphics.DrawImage(InputImage, 0, CInt((Height - ImageHeight) / 2), Width, ImageHeight)
                Else
                    Dim ImageWidth As Integer = CInt(InputImage.Width * Height / InputImage.Height)
                    ResizedGraphics.DrawImage(InputImage, CInt((Width - ImageWidth) / 2), 0, ImageWidth, Height)
                End If
            End Using
        Else
            ' Stretches to the exact size, distorting non-square sources.
            ResizeImage = New Bitmap(InputImage, New Size(Width, Height))
        End If
    End Function

    Public Shared Sub Convert(SourcePath As String, DestinationPath As String)
        mIcon.Clear()
        Dim _SingleIcon As SingleIcon = mIcon.Add("Icon1") ' Da icon name
        Using SourceImage As Bitmap = New Bitmap(SourcePath)
            For Each Size As Integer In Sizes
                _SingleIcon.Add(CType(ResizeImage(SourceImage, Size, Size, AspectRatio), Bitmap), New Bitmap(Size, Size, Imaging.PixelFormat.Format1bppIndexed))
            Next
        End Using
        _SingleIcon.Save(DestinationPath)
    End Sub

End Class
