Imports smartcoverart.Tests.Program

''' <summary>
''' Order(1) runs these first-start checks before ProgramTests, whose fixture is Order(2).
''' </summary>
<TestFixture, Order(1)>
Public Class StartTests
    Inherits FirstRunTests

    <Test>
    Public Sub FirstStartWritesTrialValuesAndShowsTheDemo()
        ' The start goes through the splash form, as the program's own start does; the test waits
        ' until Form1's default instance exists and is visible.
        Dim splash As New SS1
        splash.Show()
        Assert.IsTrue(Pump(Function() Global.smartcoverart.My.MyProject.Forms.m_Form1 IsNot Nothing AndAlso Global.smartcoverart.My.MyProject.Forms.m_Form1.Visible))
        ' The splash hides once the main form is up.
        Assert.IsFalse(splash.Visible)
        Dim form As Form1 = Global.smartcoverart.My.MyProject.Forms.Form1

        Assert.AreEqual(Format(Now, "MM-dd-yyyy"), Stored("InstallDate"))
        ' The stop date is seven days after the install date, both in MM-dd-yyyy form.
        Assert.AreEqual(Format(Now.AddDays(7), "MM-dd-yyyy"), Stored("StopDate"))
        ' A DayCount of 0 is why the demo message below reports all 25 saves left.
        Assert.AreEqual(0, Stored("DayCount"))
        Assert.AreEqual("ON", Stored("Trial"))
        Assert.AreEqual("Default.skf", Stored("SkinInfo"))
        Assert.AreEqual("|-vf ""transpose=2,transpose=2""|-vf ""transpose=1""|-vf format=gray", Stored("Switches"))

        Dim version As Version = GetType(Form1).Assembly.GetName().Version
        ' The title shows only the major and minor parts of the assembly version.
        Assert.AreEqual("Smart Cover Art  v" & version.Major & "." & version.Minor & " ** DEMO **", form.Text)
        CollectionAssert.Contains(Seen, "DEMO - Register Product - DEMO|This is a limited use of the product." & vbLf & vbLf &
                                  "You have 25 COVER saves left to evaluate." & vbLf & vbLf & "To remove this limitation, please register.")

        Dim skins = form.ToolStripMenuItem1.DropDownItems.Cast(Of ToolStripMenuItem)().ToList()
        Assert.AreEqual(6, skins.Count)
        Assert.IsTrue(skins.Single(Function(s) s.Name = "Default").Checked)
        ' The two demo-locked skins are both marked and disabled.
        Assert.AreEqual(2, skins.Where(Function(s) s.Text.EndsWith(" - OFF DEMO") AndAlso Not s.Enabled).Count())
    End Sub

End Class
