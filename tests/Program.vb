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

    ''' <summary>The buttons to press on the next message boxes, in order; then OK, else No.</summary>
    Public Sub Answer(ByVal ParamArray buttons() As String)
        For Each b In buttons
            answers.Enqueue(b)
        Next
    End Sub

    Private Sub AnswerOpenBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name <> "MessageBoxForm" OrElse Not f.Visible Then Continue For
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

    ''' <summary>Hides Form1 and drops it without closing it: its FormClosed ends the process.</summary>
    Public Sub DropForm1()
        If Global.smartcoverart.My.MyProject.Forms.m_Form1 Is Nothing Then Return
        Global.smartcoverart.My.MyProject.Forms.m_Form1.Hide()
        Global.smartcoverart.My.MyProject.Forms.m_Form1 = Nothing
    End Sub

    Public Function Field(ByVal form As Object, ByVal name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Public Sub SetField(ByVal form As Object, ByVal name As String, ByVal value As Object)
        GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, value)
    End Sub

End Module
