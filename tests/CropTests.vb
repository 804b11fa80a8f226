''' <summary>
''' Loading, cropping and saving, preview and stepping back, over pictures made in a temporary folder.
''' </summary>
Public Class CropTests
    Inherits FormTest

    <Fact>
    Public Sub SelectingAFileShowsItShrunkToFit()
        Picture("a.png", 1376, 928)
        Picture("b.png", 1000, 1000)
        File.WriteAllText(Path.Combine(Temp, "c.gif"), "not a picture")
        Dim form As Form1 = ShowForm(Temp)

        form.FileListBox1.SetSelected(0, True)
        ' Both sizes fit 688 by 464 with the aspect kept: 1376x928 halves exactly, and 1000x1000
        ' scales by 0.464 to 464x464, while the image itself stays full size.
        Assert.Equal(New Size(688, 464), form.p.Size)
        Assert.Equal(New Size(1376, 928), form.p.Image.Size)

        form.FileListBox1.SetSelected(1, True)
        Assert.Equal(New Size(464, 464), form.p.Size)

        Assert.Empty(Boxes)

        ' c.gif is listed but holds text, so loading it opens one box.
        form.FileListBox1.SetSelected(2, True)

        Assert.Equal({"Photo Cutter: Format not supported"}, Boxes)
    End Sub

    <Fact>
    Public Sub DragSavesTheCropUnderAFreeNameAndLoadsTheNextFile()
        Dim out As String = Path.Combine(Temp, "out")
        Directory.CreateDirectory(out)
        ' With a_cropped.bmp already taken, the crop goes to a_cropped0.bmp.
        File.WriteAllText(Path.Combine(out, "a_cropped.bmp"), "taken")
        Picture("a.png", 1376, 928)
        Picture("b.png", 50, 40)
        Picture("c.png", 30, 20)
        Dim form As Form1 = ShowForm(Temp, "Bmp", "", out)
        form.FileListBox1.SetSelected(0, True)

        ' Shown at half size, this drag covers 200 by 200 source pixels from (200, 100); saving
        ' then loads b.png.
        Drag(form.p, 100, 50, 200, 150)

        AssertCrop(Path.Combine(out, "a_cropped0.bmp"), Imaging.ImageFormat.Bmp)
        Assert.Equal(1, form.FileListBox1.SelectedIndex)
        Assert.Equal(New Size(50, 40), form.p.Image.Size)

        ' A drag that covers no area writes no file, yet still moves on to c.png.
        Drag(form.p, 10, 10, 10, 10)

        Assert.Equal(2, Directory.GetFiles(out).Length)
        Assert.Equal(2, form.FileListBox1.SelectedIndex)
        Assert.Empty(Boxes)

        Directory.Delete(out, True)
        ' With the destination folder gone, saving fails with one box and the selection stays on
        ' c.png.
        Drag(form.p, 2, 2, 20, 15)

        Assert.StartsWith("Photo Cutter: ", Assert.Single(Boxes))
        Assert.Equal(2, form.FileListBox1.SelectedIndex)
    End Sub

    <Fact>
    Public Sub PreviewShowsTheCropUntilSaveOrSelectAgain()
        Picture("a.png", 1376, 928)
        Picture("b.png", 50, 40)
        Dim form As Form1 = ShowForm(Temp, "Png", "y")
        form.FileListBox1.SetSelected(0, True)

        ' With preview on, the crop is only shown: the lists and the picture are disabled and
        ' nothing is written to Temp.
        Drag(form.p, 100, 50, 200, 150)

        Assert.Equal(New Size(200, 200), form.p.Image.Size)
        Assert.False(form.p.Enabled Or form.DriveListBox1.Enabled Or form.DirListBox1.Enabled Or form.FileListBox1.Enabled)
        Assert.Equal(2, Directory.GetFiles(Temp).Length)

        ' Button4 drops the preview, enables the controls again and reloads the same file at full
        ' size.
        form.Button4.PerformClick()

        Assert.True(form.p.Enabled And form.DriveListBox1.Enabled And form.DirListBox1.Enabled And form.FileListBox1.Enabled)
        Assert.Equal(0, form.FileListBox1.SelectedIndex)
        Assert.Equal(New Size(1376, 928), form.p.Image.Size)

        Drag(form.p, 100, 50, 200, 150)
        form.Text1.Text = Path.Combine(Temp, "gone")
        ' Saving into a folder that does not exist opens a box and leaves Button3 enabled, so the
        ' save can be tried again.
        form.Button3.PerformClick()

        Assert.StartsWith("Photo Cutter: ", Assert.Single(Boxes))
        Assert.True(form.Button3.Enabled)
        Assert.Equal(0, form.FileListBox1.SelectedIndex)

        ' An empty destination writes the crop beside the source, as a_cropped.png in Temp, then
        ' loads the next file.
        form.Text1.Text = ""
        form.Button3.PerformClick()

        AssertCrop(Path.Combine(Temp, "a_cropped.png"), Imaging.ImageFormat.Png)
        Assert.True(form.p.Enabled And form.DriveListBox1.Enabled And form.DirListBox1.Enabled And form.FileListBox1.Enabled)
        Assert.Equal(1, form.FileListBox1.SelectedIndex)

        Drag(form.p, 5, 5, 40, 30)
        form.Button4.PerformClick()

        Assert.Equal(New Size(50, 40), form.p.Image.Size)
    End Sub

    <Fact>
    Public Sub RightClickLoadsThePreviousFile()
        Picture("a.png", 60, 50)
        Picture("b.png", 50, 40)
        Dim form As Form1 = ShowForm(Temp)
        form.FileListBox1.SetSelected(1, True)

        ' A right-button release steps back to the previous file.
        Mouse(form.p, "OnMouseUp", MouseButtons.Right, 10, 10)

        Assert.Equal(0, form.FileListBox1.SelectedIndex)
        Assert.Equal(New Size(60, 50), form.p.Image.Size)
    End Sub

    ''' <summary>
    ''' Each pixel tells where it stands: red is x \ 8 and green is y \ 8.
    ''' </summary>
    Private Sub Picture(ByVal name As String, ByVal width As Int32, ByVal height As Int32)
        Using bmap As New Bitmap(width, height)
            For x As Int32 = 0 To width - 1
                For y As Int32 = 0 To height - 1
                    ' Integer division keeps red and green within a byte: the widest picture here
                    ' gives 1375 \ 8 = 171.
                    bmap.SetPixel(x, y, Color.FromArgb(x \ 8, y \ 8, 0))
                Next
            Next
            bmap.Save(Path.Combine(Temp, name), Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' A drag from (100, 50) to (200, 150) over a 1376x928 picture shown at half size cuts its
    ''' 200x200 pixels from (200, 100).
    ''' </summary>
    Private Shared Sub AssertCrop(ByVal file As String, ByVal format As Imaging.ImageFormat)
        Using crop As New Bitmap(file)
            Assert.Equal(format, crop.RawFormat)
            Assert.Equal(New Size(200, 200), crop.Size)
            ' (200, 100) gives 200 \ 8 = 25 and 100 \ 8 = 12; the opposite corner (399, 299) gives
            ' 49 and 37.
            Assert.Equal(Color.FromArgb(25, 12, 0).ToArgb(), crop.GetPixel(0, 0).ToArgb())
            Assert.Equal(Color.FromArgb(49, 37, 0).ToArgb(), crop.GetPixel(199, 199).ToArgb())
        End Using
    End Sub

    Private Shared Sub Drag(ByVal p As PictureBox, ByVal x1 As Int32, ByVal y1 As Int32, ByVal x2 As Int32, ByVal y2 As Int32)
        ' Down, move and up are raised in order with the left button, the release at the same
        ' point as the move.
        Mouse(p, "OnMouseDown", MouseButtons.Left, x1, y1)
        Mouse(p, "OnMouseMove", MouseButtons.Left, x2, y2)
        Mouse(p, "OnMouseUp", MouseButtons.Left, x2, y2)
    End Sub

    Private Shared Sub Mouse(ByVal p As PictureBox, ByVal handler As String, ByVal button As MouseButtons, ByVal x As Int32, ByVal y As Int32)
        ' These handlers are protected, so they are invoked by reflection; the call still reaches
        ' any override.
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub
End Class
