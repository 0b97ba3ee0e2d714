Imports smartcoverart.Tests.Program

''' <summary>The update check, skins, players, help and the demo's count.</summary>
<TestFixture, Order(2)>
Public Class ProgramTests
    Inherits FirstRunTests

    ''' <summary>
    ''' Start of the message that the update check records in Seen when the server offers 1.6 to
    ''' this 1.5 build.
    ''' </summary>
    Private Const UpdateOffer As String = "New Version : 1.5 --> 1.6|There is a new version of Smart Cover Art!"

    <Test, Order(1)>
    Public Sub TheStartOffersANewerVersionFromTheUpdateServerButNotTheCurrentOne()
        Dim form As Form1 = ShowForm1()
        ' Showing the form alone runs the update check, so the offer must already be in Seen
        ' before the test calls anything.
        Assert.IsTrue(Seen.Any(Function(s) s.StartsWith(UpdateOffer & vbLf & vbLf & "Your current version is 1.5 the new version is 1.6")))

        ' The stub FTP server's update folder, four levels above the build folder; its file
        ' 1.6.txt is what makes 1.6 the offered version.
        Dim served As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "ftp", "smartcoverart", "update"))
        ' With the file renamed to the current version, the server offers nothing newer and
        ' updatechk must record no message.
        File.Move(Path.Combine(served, "1.6.txt"), Path.Combine(served, "1.5.txt"))
        Try
            ' Cleared first so that only updatechk's own messages are checked.
            Seen.Clear()
            form.updatechk()
            CollectionAssert.IsEmpty(Seen)
        Finally
            ' Restored even when the assertion fails, so later starts still see version 1.6 on the
            ' server.
            File.Move(Path.Combine(served, "1.5.txt"), Path.Combine(served, "1.6.txt"))
        End Try
    End Sub

    <Test, Order(1)>
    Public Sub TheDemoLocksTheSkinsAfterTheFourthAndARegisteredCopyNone()
        Dim form As Form1 = ShowForm1()
        ' In the demo the first four skins are usable and the last two end in " - OFF DEMO".
        Assert.AreEqual({True, True, True, True, False, False}, form.ToolStripMenuItem1.DropDownItems.Cast(Of ToolStripMenuItem)().Select(Function(s) Not s.Text.EndsWith(" - OFF DEMO")))
        ' Cleared so that GetSkin builds the menu afresh rather than adding to the demo's items.
        form.ToolStripMenuItem1.DropDownItems.Clear()
        ' With nag False, which the test's name calls a registered copy, GetSkin marks no skin as
        ' demo-only.
        SetField(form, "nag", False)
        form.GetSkin()
        Assert.IsFalse(form.ToolStripMenuItem1.DropDownItems.Cast(Of ToolStripMenuItem)().Any(Function(s) s.Text.EndsWith(" - OFF DEMO")))
    End Sub

    ''' <summary>Last of all the tests (the only one with no Order): Form1_Load leaves the key's handle
    ''' open on a later start, and Mono's registry cache then finds the key after a later test's Reset
    ''' has deleted it.</summary>
    <Test>
    Public Sub TheSkinAppliedMessageShowsOnceAfterARestart()
        ShowForm1()
        ' The first start and drop leave the OWL2 key in place for the Restart value below.
        DropForm1()
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\OWL2", True)
            ' Restart "1" stands for a skin change made before the next start.
            key.SetValue("Restart", "1")
        End Using
        ShowForm1()
        CollectionAssert.Contains(Seen, "In New Skin|New application skin has been successfully applied.")
        ' The start that shows the message also sets Restart back to "0", so the message appears
        ' only once.
        Assert.AreEqual("0", Stored("Restart"))
        DropForm1()
        ' Cleared so the third start is judged only by its own messages.
        Seen.Clear()
        ShowForm1()
        CollectionAssert.DoesNotContain(Seen, "In New Skin|New application skin has been successfully applied.")
    End Sub

    <Test, Order(1)>
    Public Sub ThePlayersMenuListsTheRegistrysProgramsForTheTrailer()
        ' MRUList "ba" orders the entries b before a, so the menu must list mplayer before vlc,
        ' without the ".exe".
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.m4v\OpenWithList")
            key.SetValue("a", "vlc.exe")
            key.SetValue("b", "mplayer.exe")
            key.SetValue("MRUList", "ba")
        End Using
        Dim form As Form1 = ShowForm1()
        ' The players are offered on the context menu of foundmov, the panel that holds the
        ' matches.
        Dim players = form.foundmov.ContextMenu.MenuItems.Cast(Of MenuItem)().ToList()
        CollectionAssert.AreEqual({"mplayer", "vlc"}, players.Select(Function(m) m.Text))
        ' Nothing can be opened here (Mono's Process.Start opens no documents), so any choice asks for another.
        players(1).PerformClick()
        Assert.IsTrue(Seen.Any(Function(s) s.StartsWith("Exception With Player - Pick Another|")))
    End Sub

    <Test, Order(1)>
    Public Sub AboutShowsTheTitleAndVersion()
        Dim form As Form1 = ShowForm1()
        form.AboutToolStripMenuItem.PerformClick()
        Dim about As About = Global.smartcoverart.My.MyProject.Forms.About
        Assert.IsTrue(about.Visible)
        ' The version shown here is the 1.5 that the update check compares against.
        Assert.AreEqual({"Smart Cover Art", "Version 1.5.0.0"}, {about.LabelTitle.Text, about.LabelVersion.Text})
        about.OKButton.PerformClick()
        ' Closing the About form may take a few message loops, so the test pumps until it is
        ' hidden.
        Assert.IsTrue(Pump(Function() Not about.Visible, 5))
    End Sub

    <Test, Order(1)>
    Public Sub TheDemoCountsTheSavesLeftAndIsOverAtTwentyFive()
        Dim form As Form1 = ShowForm1()
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\OWL2", True)
            ' With 20 saves counted, the message must report 25 - 20 = 5 left.
            key.SetValue("DayCount", 20)
        End Using
        form.nagscreen()
        Assert.IsTrue(Seen.Last().Contains("You have 5 COVER saves left to evaluate."))

        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\OWL2", True)
            ' At 25 the count reaches the limit and the demo is over.
            key.SetValue("DayCount", 25)
        End Using
        ' The buy page that follows can't be opened here: Mono's Process.Start opens no web pages.
        Assert.Throws(Of ComponentModel.Win32Exception)(Sub() form.nagscreen())
        StringAssert.StartsWith("FREE DEMO OVER - Please Register.|", Seen.Last())
        Assert.IsTrue(Global.smartcoverart.My.MyProject.Forms.register.Visible)
        ' After the limit is reached, the stopworking flag is set and the register form is shown.
        Assert.IsTrue(CBool(Field(form, "stopworking")))
        Global.smartcoverart.My.MyProject.Forms.register.Hide()
    End Sub

End Class
