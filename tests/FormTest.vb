<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of the tests: keeps the developer's HKCU\Software\Photo Cutter as it was, writes the
''' settings Form1_Load reads, shows Form1 and answers the modal boxes that it opens.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Private Const KeyName As String = "Software\Photo Cutter"
    Private saved As Dictionary(Of String, Object)
    Private forms As New List(Of Form)
    Private answered As New List(Of Form)
    Private answer As Timer
    Protected ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly Boxes As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(Temp)
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyName)
        If key IsNot Nothing Then
            saved = New Dictionary(Of String, Object)
            For Each name As String In key.GetValueNames()
                saved(name) = key.GetValue(name)
            Next
            key.Close()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If answer IsNot Nothing Then answer.Dispose()
        For Each f As Form In forms
            f.Dispose()
        Next
        Application.DoEvents()
        Registry.CurrentUser.DeleteSubKeyTree(KeyName, False)
        If saved IsNot Nothing Then
            Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyName)
            For Each pair As KeyValuePair(Of String, Object) In saved
                key.SetValue(pair.Key, pair.Value)
            Next
            key.Close()
        End If
        Directory.Delete(Temp, True)
    End Sub

    Protected Function ShowForm(ByVal folder As String, Optional ByVal format As String = "Png",
                                Optional ByVal preview As String = "", Optional ByVal destination As String = "") As Form1
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyName)
        key.SetValue("of", destination)
        key.SetValue("if", format)
        key.SetValue("drive", Environment.GetLogicalDrives()(0))
        key.SetValue("folder", folder)
        key.SetValue("p", preview)
        key.Close()
        ' Started on the test's own thread, whose message loop runs the timer.
        answer = New Timer With {.Interval = 100}
        AddHandler answer.Tick, AddressOf AnswerBoxes
        answer.Start()
        Dim form As New Form1()
        forms.Add(form)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Presses the default button of each modal box that opens, until it closes, and keeps its
    ''' caption and message in Boxes.
    ''' </summary>
    Private Sub AnswerBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms
            If Not forms.Contains(f) AndAlso f.Visible Then
                If Not answered.Contains(f) Then
                    answered.Add(f)
                    Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    Boxes.Add(f.Text & ": " & If(message Is Nothing, "", message.GetValue(f)))
                End If
                f.AcceptButton.PerformClick()
                Exit For
            End If
        Next
    End Sub
End Class
