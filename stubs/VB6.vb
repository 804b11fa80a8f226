' Stands in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.dll), which is not
' to be had here: the three file-system list controls, with only the members Form1 uses.
Namespace VB6

    ''' <summary>
    ''' Drop-down list of the machine's logical drives.
    ''' </summary>
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            MyBase.New()
            DropDownStyle = ComboBoxStyle.DropDownList
            Items.AddRange(Environment.GetLogicalDrives())
        End Sub

        ''' <summary>
        ''' The selected drive; setting a drive that is not in the list throws.
        ''' </summary>
        Public Property Drive() As String
            Get
                Return CStr(SelectedItem)
            End Get
            Set(ByVal value As String)
                Dim i As Int32 = Items.IndexOf(value)
                If i < 0 Then Throw New IOException("Drive " & value & " is not available.")
                SelectedIndex = i
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The folders above Path, Path itself, then its subfolders, indented by depth. Double-clicking
    ''' an entry makes it the Path.
    ''' </summary>
    Public Class DirListBox
        Inherits ListBox

        Private folders As New List(Of String)
        Private current As String

        Public Event Change As EventHandler

        Public Sub New()
            MyBase.New()
            Path = Environment.CurrentDirectory
        End Sub

        ''' <summary>
        ''' Setting a folder that can't be read throws and leaves the list as it was.
        ''' </summary>
        Public Property Path() As String
            Get
                Return current
            End Get
            Set(ByVal value As String)
                Dim subs() As String = Directory.GetDirectories(value)
                Array.Sort(subs, StringComparer.OrdinalIgnoreCase)
                Dim chain As New List(Of String)
                Dim dir As DirectoryInfo = New DirectoryInfo(value)
                While dir IsNot Nothing
                    chain.Insert(0, dir.FullName)
                    dir = dir.Parent
                End While
                current = chain(chain.Count - 1)
                folders.Clear()
                Items.Clear()
                For Each f As String In chain
                    Items.Add(New String(" "c, 2 * folders.Count) & New DirectoryInfo(f).Name)
                    folders.Add(f)
                Next
                For Each f As String In subs
                    Items.Add(New String(" "c, 2 * chain.Count) & New DirectoryInfo(f).Name)
                    folders.Add(f)
                Next
                SelectedIndex = chain.Count - 1
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            If SelectedIndex >= 0 AndAlso folders(SelectedIndex) <> current Then Path = folders(SelectedIndex)
            MyBase.OnDoubleClick(e)
        End Sub
    End Class

    ''' <summary>
    ''' The names of the files in Path that match Pattern, sorted by name.
    ''' </summary>
    Public Class FileListBox
        Inherits ListBox

        Private folder As String
        Private patterns As String = "*.*"

        Public Sub New()
            MyBase.New()
            Path = Environment.CurrentDirectory
        End Sub

        ''' <summary>
        ''' Setting a folder that can't be read throws and leaves the list as it was.
        ''' </summary>
        Public Property Path() As String
            Get
                Return folder
            End Get
            Set(ByVal value As String)
                Dim names As New List(Of String)
                For Each f As String In Directory.GetFiles(value)
                    Dim name As String = IO.Path.GetFileName(f)
                    For Each pat As String In patterns.Split(";"c)
                        If LCase(name) Like LCase(pat.Trim()) Then
                            names.Add(name)
                            Exit For
                        End If
                    Next
                Next
                names.Sort(StringComparer.OrdinalIgnoreCase)
                folder = New DirectoryInfo(value).FullName
                Items.Clear()
                Items.AddRange(names.ToArray())
            End Set
        End Property

        ''' <summary>
        ''' Wildcards separated by ";", case ignored as on Windows.
        ''' </summary>
        Public Property Pattern() As String
            Get
                Return patterns
            End Get
            Set(ByVal value As String)
                patterns = value
                Path = folder
            End Set
        End Property

        ''' <summary>
        ''' The selected file's name without its folder.
        ''' </summary>
        Public ReadOnly Property FileName() As String
            Get
                Return CStr(SelectedItem)
            End Get
        End Property
    End Class
End Namespace
