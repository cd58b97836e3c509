' Stand-in for IconLib (System.Drawing.IconLib), which no package registry serves: only the members
' that J2I calls. Save writes a real .ico file with each image stored as PNG.
Imports System.IO

Namespace Global.System.Drawing.IconLib

    Public Class MultiIcon
        Inherits List(Of SingleIcon)

        ' A single .ico file has no place for the name, so it is not kept.
        Public Overloads Function Add(Name As String) As SingleIcon
            Add = New SingleIcon
            MyBase.Add(Add)
        End Function

    End Class

    Public Class SingleIcon

        Private Images As New List(Of Bitmap)

        ' The PNG's alpha carries the transparency, so the mask needs no bytes.
        Public Sub Add(Image As Bitmap, Mask As Bitmap)
            Images.Add(Image)
        End Sub

        Public Sub Save(Path As String)
            Dim Pngs As New List(Of Byte())
            For Each Image As Bitmap In Images
                Using Stream As New MemoryStream
                    Image.Save(Stream, Imaging.ImageFormat.Png)
                    Pngs.Add(Stream.ToArray())
                End Using
            Next
            Using Writer As New BinaryWriter(File.Create(Path))
                ' Header: reserved, type 1 (icon), image count.
                Writer.Write(0S)
                Writer.Write(1S)
                Writer.Write(CShort(Images.Count))
                Dim Offset As Integer = 6 + 16 * Images.Count
                For I As Integer = 0 To Images.Count - 1
                    ' A 256-pixel side is written as 0; then colour count, reserved, planes, bits per pixel.
                    Writer.Write(New Byte() {CByte(Images(I).Width Mod 256), CByte(Images(I).Height Mod 256), 0, 0, 1, 0, 32, 0})
                    Writer.Write(Pngs(I).Length)
                    Writer.Write(Offset)
                    Offset += Pngs(I).Length
                Next
                For Each Png As Byte() In Pngs
                    Writer.Write(Png)
                Next
            End Using
        End Sub

    End Class

End Namespace
