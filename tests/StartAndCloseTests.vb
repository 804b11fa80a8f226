''' <summary>
''' Starting with the saved settings, and saving them on close.
''' </summary>
Public Class StartAndCloseTests
    Inherits FormTest

    <Fact>
    Public Sub StartRestoresTheSettings()
        Dim pics As String = Path.Combine(Temp, "pics")
        Directory.CreateDirectory(pics)
        File.WriteAllText(Path.Combine(pics, "a.png"), "")
        Dim form As Form1 = ShowForm(pics, "Gif", "", Temp)

        Assert.Equal("Photo Cutter 1.0", form.Text)
        Assert.Equal(16, form.Icon.Width)
        Assert.Equal(Temp, form.Text1.Text)
        Assert.Equal("Gif", form.c3.Text)
        Assert.Equal(Environment.GetLogicalDrives()(0), form.DriveListBox1.Drive)
        Assert.Equal(pics, form.DirListBox1.Path)
        Assert.Equal({"a.png"}, form.FileListBox1.Items.Cast(Of String)())
        Assert.False(form.CheckBox1.Checked)
    End Sub

    ''' <summary>
    ''' Form1_Closed ends its process, so this runs the program in a home of its own and closes it
    ''' through a window manager.
    ''' </summary>
    <Fact>
    Public Sub ClosingTheWindowSavesTheSettings()
        Dim home As String = Path.Combine(Temp, "home")
        Directory.CreateDirectory(home)
        Dim wm As Process = Process.Start(New ProcessStartInfo("openbox") With {.UseShellExecute = False})
        Try
            Dim info As New ProcessStartInfo("mono", """" & New Uri(GetType(Form1).Assembly.CodeBase).LocalPath & """") With {.UseShellExecute = False}
            info.EnvironmentVariables("HOME") = home
            Dim app As Process = Process.Start(info)
            For i As Int32 = 1 To 120
                If app.WaitForExit(500) Then Exit For
                Process.Start(New ProcessStartInfo("wmctrl", "-c ""Photo Cutter""") With {.UseShellExecute = False}).WaitForExit()
            Next
            Assert.True(app.HasExited)
        Finally
            If Not wm.HasExited Then wm.Kill()
        End Try

        ' On this first run Form1_Load stored the missing home/Pictures as folder; the list stayed
        ' at the drive, and that is what closing stores.
        Dim values As XDocument = XDocument.Load(Path.Combine(home, ".mono/registry/CurrentUser/software/photo cutter/values.xml"))
        Dim value = Function(name As String) values.Root.Elements("value").First(Function(v) v.@name = name).Value
        Assert.Equal(Environment.GetLogicalDrives()(0), value("folder"))
        Assert.Equal("Jpg", value("if"))
        Assert.Equal("y", value("p"))
    End Sub
End Class
