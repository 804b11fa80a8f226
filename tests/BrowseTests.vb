''' <summary>
''' Browsing to a folder, and choosing the destination folder.
''' </summary>
Public Class BrowseTests
    Inherits FormTest

    <Fact>
    Public Sub FolderDoubleClickListsMatchingFilesAndSetsSaveFolder()
        Dim pics As String = Path.Combine(Temp, "pics")
        Directory.CreateDirectory(pics)
        For Each name As String In {"b.JPG", "a.png", "notes.txt"}
            File.WriteAllText(Path.Combine(pics, name), "")
        Next
        Dim form As Form1 = ShowForm(Temp)
        ' DirListBox indents each entry by two spaces per depth, so the entry is found by its
        ' trimmed name; selecting it alone leaves Path unchanged.
        form.DirListBox1.SelectedIndex = form.DirListBox1.Items.Cast(Of String)().ToList().FindIndex(Function(i) i.Trim() = "pics")

        ' The override sets Path to the selected folder, since it differs from the current one,
        ' then raises DoubleClick.
        DoubleClick(form.DirListBox1)

        Assert.Empty(Boxes)
        Assert.Equal(pics, form.FileListBox1.Path)
        ' notes.txt is left out, and the names are sorted ignoring case, so a.png comes before
        ' b.JPG.
        Assert.Equal({"a.png", "b.JPG"}, form.FileListBox1.Items.Cast(Of String)())
        Assert.Equal(pics, GetType(Form1).GetField("curdir", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form))

        Directory.Delete(pics, True)
        ' Path now equals the selected pics entry, so the list keeps it; the one expected box
        ' names the deleted folder.
        DoubleClick(form.DirListBox1)

        Assert.StartsWith("Photo Cutter: ", Assert.Single(Boxes))
        Assert.Contains(pics, Boxes(0))
    End Sub

    <Fact>
    Public Sub BrowseAcceptsOnlyAWritableFolder()
        Dim form As Form1 = ShowForm(Temp)
        form.folder.SelectedPath = Temp
        form.Button1.PerformClick()

        Assert.Equal(Temp, form.Text1.Text)
        Assert.Empty(Directory.GetFiles(Temp))

        ' /proc cannot be written to, so the choice is refused and Text1 keeps Temp.
        form.folder.SelectedPath = "/proc"
        form.Button1.PerformClick()

        Assert.Equal(Temp, form.Text1.Text)
        Assert.Equal("Photo Cutter: Write access to selected folder is denied. Please select another one.", Boxes.Last())
    End Sub

    Private Shared Sub DoubleClick(ByVal list As ListBox)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
    End Sub
End Class
