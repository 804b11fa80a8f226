' Crops photos. A drive, folder and file list pick an image, which is shown scaled to fit a 688 by
' 464 area, and a left-button drag on it marks the crop rectangle. The mouse handlers share cropX,
' cropY, cropWidth, cropHeight, cornerX, cornerY and factor. They turn screen positions into
' source-image pixels by dividing by factor, which the file-selection handler sets when it loads
' the image. On release, the region is cut from a fresh load of the file. It is then either saved
' at once under a unique _cropped name before moving on to the next file, or, with CheckBox1
' ticked, shown as a preview that Button3 saves or Button4 discards. The output folder, format,
' location and preview choice are kept under the current user's registry key, read on load and
' written on close.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Holds the drag start in display pixels from MouseDown. MouseUp then overwrites it with the
    ''' rectangle's top-left corner in source-image pixels, which Button3 reuses.
    ''' </summary>
    Private cropX As Int32
    Private cropY As Int32
    ''' <summary>
    ''' The crop size is already in source-image pixels, because MouseMove divides it by factor. A
    ''' save or a discard resets it to 0.
    ''' </summary>
    Private cropWidth As Int32
    Private cropHeight As Int32
    ''' <summary>
    ''' Holds the folder last chosen in the directory list, which is used as the output folder
    ''' whenever Text1 is empty.
    ''' </summary>
    Private curdir As String
    ''' <summary>
    ''' Top-left corner of the current drag rectangle in display pixels, recomputed on each
    ''' MouseMove.
    ''' </summary>
    Private cornerX As Int32
    Private cornerY As Int32
    ''' <summary>
    ''' Rebuilt on each left-button press from the three public pen settings below, so changes to
    ''' them apply from the next drag.
    ''' </summary>
    Public cropPen As Pen
    Public cropPenSize As Int32 = 1
    Public cropDashStyle As DashStyle = DashStyle.Dash
    Public cropPenColor As Color = Color.Beige
    ''' <summary>
    ''' Display size divided by source size for the loaded image. For 1376 by 928 it is 0.5, so a
    ''' drag of 100 display pixels covers 200 source pixels.
    ''' </summary>
    Private factor As Double
    Public c As Cursors

    ''' <summary>
    ''' If the drive can't be read, pointing the folder list at it fails; the error is shown and the
    ''' drive list is redrawn.
    ''' </summary>
    Private Sub DriveListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DriveListBox1.SelectedIndexChanged
        Try
            DirListBox1.Path = DriveListBox1.Drive
        Catch ex As Exception
            MsgBox(ex.Message, , "Photo Cutter")
            DriveListBox1.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' Handles both Change and DoubleClick, so the file list and curdir follow every folder change.
    ''' </summary>
    Private Sub DirListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirListBox1.Change, DirListBox1.DoubleClick
        Try
            FileListBox1.Path = DirListBox1.Path
            curdir = DirListBox1.Path
        Catch ex As Exception
            MsgBox(ex.Message, , "Photo Cutter")
            DriveListBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected file and scales it by whichever side overflows the area. The comparisons
    ''' are strict, so a side exactly at its limit falls to the Else branch and is left to the loop
    ''' below.
    ''' </summary>
    Private Sub FileListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileListBox1.SelectedIndexChanged
        Try
            factor = 1
            Dim bmap As Bitmap
            Dim w As Int32 = 688
            Dim h As Int32 = 464
            Dim imagew As Int32
            Dim imageh As Int32
            bmap = New Bitmap(FileListBox1.Path & IO.Path.DirectorySeparatorChar & FileListBox1.FileName)
            ' Example: 1376 by 928 takes the third branch with the wider side, giving factor
            ' 688/1376 = 0.5 and a display of 688 by 464 with no loop steps.
            If bmap.Width > w And bmap.Height < h Then
                factor = w / bmap.Width
                imagew = w
                imageh = bmap.Height * factor
            ElseIf bmap.Width < w And bmap.Height > h Then
                factor = h / bmap.Height
                imageh = h
                imagew = bmap.Width * factor
            ElseIf bmap.Width > w And bmap.Height > h Then
                If bmap.Width > bmap.Height Then
                    factor = w / bmap.Width
                    imagew = w
                    imageh = factor * bmap.Height
                Else
                    factor = h / bmap.Height
                    imageh = h
                    imagew = bmap.Width * factor
                End If
            Else
                imagew = bmap.Width
                imageh = bmap.Height
            End If
            ' Shrinks sizes the branches leave too large. For 800 by 700, factor 0.86 gives 688 by
            ' 602, so both sides and factor shrink by 1% per pass until the height fits.
            While imagew > w Or imageh > h
                imagew = imagew * 0.99
                imageh = imageh * 0.99
                factor = factor * 0.99
            End While
            p.Width = imagew
            p.Height = imageh
            ' The old image is disposed only after the new one is assigned, so the picture box
            ' never holds a disposed image.
            Dim shown As Image = p.Image
            p.Image = bmap
            If shown IsNot Nothing Then shown.Dispose()
            GC.Collect()
        Catch ex As Exception
            ' Every failure here, whatever its cause, is reported as an unsupported format.
            MsgBox("Format not supported",, "Photo Cutter")
        End Try
    End Sub

    ''' <summary>
    ''' Only the left button starts a drag. The refresh, run for any button, erases a rectangle
    ''' drawn earlier through CreateGraphics.
    ''' </summary>
    Private Sub p_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles p.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                cropX = e.X
                cropY = e.Y
                cropPen = New Pen(cropPenColor, cropPenSize)
                cropPen.DashStyle = cropDashStyle
                Me.Cursor = Cursors.Cross
            End If
            GC.Collect()
            p.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub p_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles p.MouseUp
        Try
            If e.Button = MouseButtons.Right Then
                ' On the first file the index -1 makes SetSelected throw, and the Catch below only
                ' refreshes.
                FileListBox1.SetSelected(FileListBox1.SelectedIndex - 1, True)
                Exit Sub
            End If

            Me.Cursor = System.Windows.Forms.Cursors.Default
            ' cornerX and cornerY hold the ordered top-left from the last MouseMove. With factor
            ' 0.5, a corner at 10, 20 becomes source pixel 20, 40.
            cropX = cornerX
            cropY = cornerY
            cropX = cropX / factor
            cropY = cropY / factor
            Dim obmap As Bitmap
            Dim bmap As Bitmap = New Bitmap(FileListBox1.Path & IO.Path.DirectorySeparatorChar & FileListBox1.FileName, True)
            Dim imagew As Int32
            Dim imageh As Int32

            ' If either size is 1 pixel or less, for example after a click with no drag, nothing
            ' is written and the selection still moves to the next file below.
            If cropWidth > 1 And cropHeight > 1 Then
                If CheckBox1.Checked = False Then
                    Dim rect As New Rectangle(cropX, cropY, cropWidth, cropHeight)
                    Dim inpic As New Bitmap(bmap, bmap.Width, bmap.Height)
                    obmap = New Bitmap(Me.cropWidth, Me.cropHeight)
                    Dim objgraphics As Graphics = Graphics.FromImage(obmap)
                    ' Copies only the region in rect, placed at 0,0 of a bitmap of exactly the
                    ' crop size.
                    objgraphics.DrawImage(inpic, 0, 0, rect, GraphicsUnit.Pixel)
                    objgraphics.Dispose()
                    inpic.Dispose()
                    ' Strips any path and the extension. A name without a dot makes Substring
                    ' throw, which ends in the outer Catch.
                    Dim fn As String = FileListBox1.FileName.Substring(FileListBox1.FileName.LastIndexOf("\") + 1)
                    fn = fn.Substring(0, fn.LastIndexOf("."))
                    Dim d As String
                    Dim di As String
                    If Text1.Text = "" Then d = curdir Else d = Text1.Text
                    ' Tries name_cropped.ext first, then name_cropped0, name_cropped1 and so on.
                    ' If photo_cropped.jpg and photo_cropped0.jpg exist, the loop ends at
                    ' photo_cropped1.jpg.
                    di = d + IO.Path.DirectorySeparatorChar + fn + "_cropped." + c3.Text.ToLower
                    Dim imagex As New IO.FileInfo(di)
                    Dim c As Int32 = 0
                    While imagex.Exists
                        di = d + IO.Path.DirectorySeparatorChar + fn + "_cropped" + c.ToString + "." + c3.Text.ToLower
                        imagex = New IO.FileInfo(di)
                        c = c + 1
                    End While

                    Try
                        ' c3.Text must match one of these exact spellings. With any other text
                        ' nothing is written, but the flow continues as after a save.
                        If c3.Text = "Jpg" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Jpeg)
                        If c3.Text = "Bmp" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Bmp)
                        If c3.Text = "Gif" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Gif)
                        If c3.Text = "Tiff" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Tiff)
                        If c3.Text = "Png" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Png)
                        If c3.Text = "Emf" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Emf)
                        If c3.Text = "Wmf" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Wmf)
                    Catch ex As Exception
                        ' A failed save keeps the current file, so the crop can be made again.
                        MsgBox(ex.Message, , "Photo Cutter")
                        obmap.Dispose()
                        bmap.Dispose()
                        Exit Sub
                    End Try
                    obmap.Dispose()

                Else
                    ' Preview path: Button3 and Button4 are enabled, and the crop is shown in
                    ' place of the photo.
                    Button3.Enabled = True
                    Button4.Enabled = True
                    Dim rect As New Rectangle(cropX, cropY, cropWidth, cropHeight)
                    Dim inpic As New Bitmap(bmap, bmap.Width, bmap.Height)
                    obmap = New Bitmap(Me.cropWidth, Me.cropHeight)
                    Dim objgraphics As Graphics = Graphics.FromImage(obmap)
                    objgraphics.DrawImage(inpic, 0, 0, rect, GraphicsUnit.Pixel)
                    objgraphics.Dispose()
                    inpic.Dispose()

                    ' This is the same fit as on load, but factor here is a local, so the field
                    ' keeps the photo's scale and the stored crop values stay valid for Button3.
                    Dim w As Int32 = 688
                    Dim h As Int32 = 464
                    If obmap.Width > w And obmap.Height < h Then
                        Dim factor As Double = w / obmap.Width
                        imagew = w
                        imageh = obmap.Height * factor
                    ElseIf obmap.Width < w And obmap.Height > h Then
                        Dim factor As Double = h / obmap.Height
                        imageh = h
                        imagew = obmap.Width * factor
                    ElseIf obmap.Width > w And obmap.Height > h Then
                        If obmap.Width > obmap.Height Then
                            Dim factor As Double = w / obmap.Width
                            imagew = w
                            imageh = factor * obmap.Height
                        Else
                            Dim factor As Double = h / obmap.Height
                            imageh = h
                            imagew = obmap.Width * factor
                        End If
                    Else
                        imagew = obmap.Width
                        imageh = obmap.Height
                    End If
                    While imagew > w Or imageh > h
                        imagew = imagew * 0.99
                        imageh = imageh * 0.99
                    End While

                    p.Width = imagew
                    p.Height = imageh
                    p.Image = obmap
                    ' Disabling the picture box and the lists stops a new drag or file choice from
                    ' changing the crop, or the file that Button3 reads again.
                    p.Enabled = False
                    DriveListBox1.Enabled = False
                    DirListBox1.Enabled = False
                    FileListBox1.Enabled = False
                    bmap.Dispose()
                    GC.Collect()
                    Exit Sub
                End If
                ' Reset after a direct save, so a later click with no drag finds a size of 0.
                cropWidth = 0
                cropHeight = 0
            End If
            bmap.Dispose()
            GC.Collect()
            ' At the last file the index is out of range, and the Catch only refreshes, leaving
            ' that file shown.
            FileListBox1.SetSelected(FileListBox1.SelectedIndex + 1, True)
        Catch ex As Exception
            p.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' While the left button is held, erases the previous rectangle and orders the start point and
    ''' pointer into a corner and a size. It then clamps them to the box, draws the rectangle and
    ''' converts the size to source pixels.
    ''' </summary>
    Private Sub p_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles p.MouseMove
        Try
            If p.Image Is Nothing Then Exit Sub
            If e.Button = MouseButtons.Left Then
                p.Refresh()
                Dim mouseX As Int32 = e.X
                Dim mouseY As Int32 = e.Y
                Dim a As Int32
                cornerX = cropX
                cornerY = cropY
                ' The swap lets a drag go in any direction: starting at 300 and moving to 100
                ' gives a corner at 100 and a width of 200.
                If mouseX < cornerX Then
                    a = cornerX
                    cornerX = mouseX
                    mouseX = a
                End If
                If mouseY < cornerY Then
                    a = cornerY
                    cornerY = mouseY
                    mouseY = a
                End If
                If cornerX < 0 Then cornerX = 0
                ' A pointer past the right or bottom edge is pulled back to 5 pixels inside that
                ' edge.
                If mouseX > p.Width Then mouseX = p.Width - 5
                If cornerY < 0 Then cornerY = 0
                If mouseY > p.Height Then mouseY = p.Height - 5
                cropWidth = mouseX - cornerX
                cropHeight = mouseY - cornerY
                Using g As Graphics = p.CreateGraphics()
                    g.DrawRectangle(cropPen, cornerX, cornerY, cropWidth, cropHeight)
                End Using
                ' Only the size is converted here; the corner stays in display pixels until
                ' MouseUp divides it.
                cropWidth = cropWidth / factor
                cropHeight = cropHeight / factor
            End If
            GC.Collect()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Accepts the chosen folder only if a test file named vic.vic can be created and then deleted
    ''' there.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            folder.ShowDialog()
            If folder.SelectedPath <> "" Then
                Dim f1 As IO.FileStream
                Try
                    f1 = IO.File.Create(folder.SelectedPath & "\vic.vic")
                Catch ex As Exception
                    MsgBox("Write access to selected folder is denied. Please select another one.",, "Photo Cutter")
                    Exit Sub
                End Try
                f1.Close()
                IO.File.Delete(folder.SelectedPath & "\vic.vic")
                Text1.Text = folder.SelectedPath
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Shell("explorer.exe http://www.vendor-site.example")
    End Sub

    ''' <summary>
    ''' Stores the settings as strings. If the key can't be opened, the exception is swallowed and
    ''' nothing is stored, and End then stops the application.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Photo Cutter", True)
            key.SetValue("of", Text1.Text)
            key.SetValue("if", c3.Text)
            key.SetValue("drive", DriveListBox1.Drive)
            key.SetValue("folder", DirListBox1.Path)
            If CheckBox1.Checked = True Then key.SetValue("p", "y") Else key.SetValue("p", "")
            key.Close()
        Catch ex As Exception
        End Try
        End
    End Sub

    ''' <summary>
    ''' If the settings key is missing, it is created with defaults: no output folder, Jpg, the
    ''' first logical drive, the user's Pictures folder and preview on.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Photo Cutter")
            If key Is Nothing Then
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                key.CreateSubKey("Photo Cutter")
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Photo Cutter", True)
                key.SetValue("of", "")
                key.SetValue("if", "Jpg")
                key.SetValue("drive", Environment.GetLogicalDrives()(0))
                key.SetValue("folder", Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
                key.SetValue("p", "y")

            End If
            Text1.Text = key.GetValue("of", "")
            c3.Text = key.GetValue("if", "Jpg")
            Try
                ' Separate Try blocks let a stored drive or folder that no longer exists be
                ' skipped while the remaining settings still load.
                DriveListBox1.Drive = key.GetValue("drive", "")
            Catch ex As Exception

            End Try
            Try
                DirListBox1.Path = key.GetValue("folder", "")
            Catch ex As Exception

            End Try
            ' An empty value means preview off; any other value, including the default y, means
            ' on.
            If key.GetValue("p", "") = "" Then CheckBox1.Checked = False Else CheckBox1.Checked = True
            key.Close()
        Catch ex As Exception

        End Try
        ' Set outside the Try, so the scale is 1 even when reading the registry fails.
        factor = 1
        WebBrowser1.Navigate("http://www.vendor-info.example/info.php?n=photo-cutter")
    End Sub

    ''' <summary>
    ''' Saves the previewed crop by cropping the file again with the stored source-pixel rectangle,
    ''' then restores the controls and moves to the next file.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            Dim obmap As Bitmap
            Dim bmap As Bitmap = New Bitmap(FileListBox1.Path & IO.Path.DirectorySeparatorChar & FileListBox1.FileName)
            Dim rect As New Rectangle(cropX, cropY, cropWidth, cropHeight)
            Dim inpic As New Bitmap(bmap, bmap.Width, bmap.Height)
            obmap = New Bitmap(Me.cropWidth, Me.cropHeight)
            Dim objgraphics As Graphics = Graphics.FromImage(obmap)
            objgraphics.DrawImage(inpic, 0, 0, rect, GraphicsUnit.Pixel)
            objgraphics.Dispose()
            inpic.Dispose()
            Dim fn As String = FileListBox1.FileName.Substring(FileListBox1.FileName.LastIndexOf("\") + 1)
            fn = fn.Substring(0, fn.LastIndexOf("."))
            Dim d As String
            Dim di As String
            If Text1.Text = "" Then d = curdir Else d = Text1.Text
            di = d + IO.Path.DirectorySeparatorChar + fn + "_cropped." + c3.Text.ToLower
            Dim imagex As New IO.FileInfo(di)
            Dim c As Int32 = 0
            While imagex.Exists
                di = d + IO.Path.DirectorySeparatorChar + fn + "_cropped" + c.ToString + "." + c3.Text.ToLower
                imagex = New IO.FileInfo(di)
                c = c + 1
            End While

            If c3.Text = "Jpg" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Jpeg)
            If c3.Text = "Bmp" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Bmp)
            If c3.Text = "Gif" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Gif)
            If c3.Text = "Tiff" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Tiff)
            If c3.Text = "Png" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Png)
            If c3.Text = "Emf" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Emf)
            If c3.Text = "Wmf" Then obmap.Save(di, System.Drawing.Imaging.ImageFormat.Wmf)
            obmap.Dispose()
            ' Left in preview until the crop is saved, so a failed save can be tried again.
            Button3.Enabled = False
            Button4.Enabled = False
            DriveListBox1.Enabled = True
            DirListBox1.Enabled = True
            FileListBox1.Enabled = True
            p.Enabled = True
            cropWidth = 0
            cropHeight = 0
            bmap.Dispose()
            GC.Collect()
            ' At the last file this throws ArgumentOutOfRangeException, and the first Catch wraps
            ' round to the first file.
            FileListBox1.SetSelected(FileListBox1.SelectedIndex + 1, True)
        Catch ex As ArgumentOutOfRangeException
            FileListBox1.SetSelected(0, True)
        Catch ex As Exception
            ' Any other failure, such as a failed save, is shown and the preview stays, because
            ' the controls are restored only after the save lines.
            MsgBox(ex.Message, , "Photo Cutter")
        End Try
    End Sub

    ''' <summary>
    ''' Discards the preview, restoring the same controls as Button3 without writing a file.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Button3.Enabled = False
        Button4.Enabled = False
        DriveListBox1.Enabled = True
        DirListBox1.Enabled = True
        FileListBox1.Enabled = True
        p.Enabled = True
        cropWidth = 0
        cropHeight = 0
        Try
            ' Moving forward and back forces SelectedIndexChanged, reloading the current image at
            ' its fit size. At the last file the +1 throws and the Catch reloads it directly.
            FileListBox1.SetSelected(FileListBox1.SelectedIndex + 1, True)
            FileListBox1.SetSelected(FileListBox1.SelectedIndex - 1, True)
        Catch ex As Exception
            FileListBox1_SelectedIndexChanged(FileListBox1, EventArgs.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' With the output folder cleared, crops are saved in the folder chosen in the directory list.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Text1.Text = ""
    End Sub
End Class
