' Test helpers: the program started on a registry of the tests' own, its message boxes answered as a
' user would, and reads of Form1's private fields.
Imports System.Reflection
Imports System.Threading

Public Module Program

    ''' <summary>"caption|text" of every message box answered since the last Reset.</summary>
    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly answers As New Queue(Of String)
    Private watcher As System.Windows.Forms.Timer

    ''' <summary>A first run: no HKCU\SOFTWARE\OWL2, no Form1, nothing seen.</summary>
    Public Sub Reset()
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\OWL2", False)
        Seen.Clear()
        answers.Clear()
        If watcher Is Nothing Then
            watcher = New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler watcher.Tick, AddressOf AnswerOpenBoxes
            watcher.Start()
        End If
    End Sub

    ''' <summary>A value of HKCU\SOFTWARE\OWL2, read with a handle that is closed at once.</summary>
    Public Function Stored(ByVal name As String) As Object
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\OWL2")
            Return key.GetValue(name)
        End Using
    End Function

    ''' <summary>The buttons to press on the next message boxes, in order; then OK, else No.</summary>
    Public Sub Answer(ByVal ParamArray buttons() As String)
        For Each b In buttons
            answers.Enqueue(b)
        Next
    End Sub

    ''' <summary>The file name to give the next Save As dialog.</summary>
    Public SaveAs As String

    Private Sub AnswerOpenBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible Then Continue For
            If f.Text = "Browse For Folder" Then f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            ' Mono's file dialog locks up when Save is pressed while it still reads the folder.
            If f.Text = "Save As" AndAlso Now > CDate(If(f.Tag, Now.AddSeconds(1))) Then
                f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = SaveAs
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
            ElseIf f.Text = "Save As" AndAlso f.Tag Is Nothing Then
                f.Tag = Now.AddSeconds(1)
            End If
            If f.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim buttons = f.Controls.OfType(Of Button)().ToList()
            Dim wanted As String = If(answers.Count > 0, answers.Dequeue(), If(buttons.Any(Function(b) b.Text = "OK"), "OK", "No"))
            Seen.Add(f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
            buttons.First(Function(b) b.Text = wanted).PerformClick()
        Next
    End Sub

    ''' <summary>Runs the message loop until the condition holds or the seconds pass.</summary>
    Public Function Pump(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 20) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        Loop While Now < until
        Return condition()
    End Function

    ''' <summary>Form1 shown as SS1's timer shows it, on the registry as it stands.</summary>
    Public Function ShowForm1() As Form1
        Dim form As Form1 = Global.smartcoverart.My.MyProject.Forms.Form1
        form.Show()
        Pump(Function() form.Visible, 5)
        Return form
    End Function

    ''' <summary>Hides Form1 and drops it without closing it (its FormClosed ends the process), once
    ''' the lookups that it started on other threads have had time to end.</summary>
    Public Sub DropForm1()
        If Global.smartcoverart.My.MyProject.Forms.m_Form1 Is Nothing Then Return
        Pump(Function() False, 1)
        Global.smartcoverart.My.MyProject.Forms.m_Form1.Hide()
        Global.smartcoverart.My.MyProject.Forms.m_Form1 = Nothing
    End Sub

    ''' <summary>A new folder with media files in it and in a subfolder, and a file of another kind.</summary>
    Public Function MediaFolder() As String
        Dim folder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "media", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        File.Copy(Media("tone.mp3"), Path.Combine(folder, "alpha.mp3"))
        File.Copy(Media("tone.mp4"), Path.Combine(folder, "Beta.mp4"))
        File.Copy(Media("tone.mp4"), Path.Combine(folder, "Charlie.mp4"))
        File.Copy(Media("tone.mp4"), Path.Combine(folder, "sub", "bravo.m4v"))
        File.WriteAllText(Path.Combine(folder, "notes.txt"), "not media")
        Return folder
    End Function

    ''' <summary>A file of tests/media.</summary>
    Public Function Media(ByVal name As String) As String
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "media", name))
    End Function

    ''' <summary>Loads a folder as the user does: Load Media, the folder picked, OK.</summary>
    Public Function LoadFolder(ByVal form As Form1, ByVal folder As String, ByVal count As Integer) As List(Of PictureBox)
        CType(Field(form, "folder"), FolderBrowserDialog).SelectedPath = folder
        form.StartToolStripMenuItem.PerformClick()
        Assert.IsTrue(Pump(Function() Thumbnails(form).Count = count), "thumbnails")
        Return Thumbnails(form)
    End Function

    Public Function Thumbnails(ByVal form As Form1) As List(Of PictureBox)
        Return form.FL.Controls.OfType(Of PictureBox)().ToList()
    End Function

    ''' <summary>Raises a control's event as the mouse or the keyboard would: OnClick, OnDoubleClick, ...</summary>
    Public Sub Raise(ByVal control As Control, ByVal onEvent As String, ByVal args As EventArgs)
        GetType(Control).GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {args})
    End Sub

    Public Sub Drop(ByVal control As Control, ByVal ParamArray files() As String)
        Dim data As New DataObject(DataFormats.FileDrop, files)
        Raise(control, "OnDragEnter", New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None))
        Raise(control, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.Move))
    End Sub

    ''' <summary>Saves as the user does (menu Save) and waits for the writing to end.</summary>
    Public Sub Save(ByVal form As Form1)
        Assert.IsTrue(Pump(Function() form.ToolStripMenuItem2.Enabled, 5), "Save enabled")
        form.ToolStripMenuItem2.PerformClick()
        Assert.IsTrue(Pump(Function() Not form.BackgroundWorker1.IsBusy AndAlso Not CBool(Field(form, "stopworking")), 30), "save")
    End Sub


    Public Function Field(ByVal form As Object, ByVal name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Public Sub SetField(ByVal form As Object, ByVal name As String, ByVal value As Object)
        GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, value)
    End Sub

End Module

''' <summary>A fixture whose tests start on a first run and drop Form1 at their end.</summary>
Public MustInherit Class FirstRunTests

    <SetUp>
    Public Sub FirstRun()
        Reset()
    End Sub

    <TearDown>
    Public Sub Finish()
        DropForm1()
    End Sub

End Class

''' <summary>A first run with Form1 shown and a new folder of media files.</summary>
Public MustInherit Class MediaFolderTests
    Inherits FirstRunTests

    Protected form As Form1
    Protected folder As String

    <SetUp>
    Public Sub Start()
        form = ShowForm1()
        folder = MediaFolder()
    End Sub

    ''' <summary>Clicks the thumbnail of the file whose name ends so.</summary>
    Protected Sub ClickThumbnail(ByVal name As String)
        Raise(Thumbnails(form).Single(Function(p) p.Name.EndsWith(name)), "OnClick", EventArgs.Empty)
    End Sub

End Class
