''' <summary>
''' Window that collects icon sizes and an aspect-ratio choice, asks for a source image and a target
''' .ico path, then passes the options to Image2Icon before calling Convert with both paths.
''' </summary>
Public Class MainForm
    Inherits Form

    Private SizeList As New CheckedListBox

    Private AspectRatioCheckBox As New CheckBox

    Private WithEvents ConvertButton As New Button

    Public Sub New()
        Text = "J2I"
        For Each IconSize As Integer In {16, 24, 32, 48, 64, 128, 256}
            ' The second argument sets the initial check state, so 16, 32 and 48 start ticked and
            ' the other sizes start unticked.
            SizeList.Items.Add(IconSize, IconSize = 16 OrElse IconSize = 32 OrElse IconSize = 48)
        Next
        SizeList.SetBounds(12, 12, 120, 120)
        AspectRatioCheckBox.Text = "Keep aspect ratio"
        AspectRatioCheckBox.SetBounds(12, 140, 160, 24)
        ConvertButton.Text = "Convert..."
        ConvertButton.SetBounds(12, 170, 100, 28)
        Controls.AddRange({SizeList, AspectRatioCheckBox, ConvertButton})
    End Sub

    Private Sub ConvertButton_Click(sender As Object, e As EventArgs) Handles ConvertButton.Click
        Dim OpenDialog As New OpenFileDialog With {.Filter = "Images|*.jpg;*.jpeg;*.png;*.bmp;*.gif"}
        ' Cancelling either dialog returns before any Image2Icon setting is changed.
        If OpenDialog.ShowDialog() <> DialogResult.OK Then Return
        Dim SaveDialog As New SaveFileDialog With {.Filter = "Icons|*.ico", .FileName = IO.Path.ChangeExtension(IO.Path.GetFileName(OpenDialog.FileName), ".ico")}
        If SaveDialog.ShowDialog() <> DialogResult.OK Then Return
        Image2Icon.SetAspectRatio(AspectRatioCheckBox.Checked)
        Image2Icon.SetSizes(SizeList.CheckedItems.Cast(Of Integer).ToList())
        Image2Icon.Convert(OpenDialog.FileName, SaveDialog.FileName)
    End Sub

End Class
