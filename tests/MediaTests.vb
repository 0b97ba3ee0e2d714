Imports smartcoverart.Tests.Program

''' <summary>
''' Each test starts from FirstRunTests and MediaFolderTests setup: the registry key is deleted,
''' Form1 is shown, and a new folder holds alpha.mp3, Beta.mp4, Charlie.mp4, sub/bravo.m4v and
''' notes.txt.
''' </summary>
<TestFixture, Order(1)>
Public Class MediaTests
    Inherits MediaFolderTests

    <Test>
    Public Sub LoadMediaShowsAThumbnailPerMediaFileWithLettersAndTooltips()
        ' A count of four means the file in the subfolder is loaded and notes.txt is skipped.
        Dim thumbs = LoadFolder(form, folder, 4)
        Dim labels = form.FL.Controls.OfType(Of Label)().Select(Function(l) l.Text).ToList()
        ' Beta.mp4 and sub/bravo.m4v share an initial, yet only one "- B -" label appears, so a
        ' label is added once per initial letter. Case is ignored, since alpha gives "- A -".
        CollectionAssert.AreEqual({"- A -", "- B -", "- C -"}, labels)
        ' Mono draws no text in a label lower than one line of its font.
        Assert.IsTrue(form.FL.Controls.OfType(Of Label)().All(Function(l) l.Height >= l.Font.Height), "a label fits its line")
        ' Thumbnails are named by full path, and Single fails unless exactly one matches.
        Dim beta As PictureBox = thumbs.Single(Function(p) p.Name = Path.Combine(folder, "Beta.mp4"))
        ' The tooltip joins its lines with vbLf; the size and duration come from the tone.mp4
        ' fixture.
        Assert.AreEqual("Beta.mp4" & vbLf & "Size: 10.8 KB" & vbLf & "Duration: 00:00:02" & vbLf & vbLf & "-Double Click to Play" & vbLf & vbLf & "-Right Click for More...",
                        form.thumb_tip.GetToolTip(beta))
    End Sub

    <Test>
    Public Sub DroppedMediaFilesLoadTheSameWay()
        ' The files are dropped in the order Charlie, alpha, notes. They come out alpha then
        ' Charlie, which an ordinal sort would reverse ('C' is 67, 'a' is 97), so the order
        ' ignores case.
        Drop(form.FL, Path.Combine(folder, "Charlie.mp4"), Path.Combine(folder, "alpha.mp3"), Path.Combine(folder, "notes.txt"))
        ' Thumbnails arrive over later message-loop turns, so the count is awaited rather than
        ' read at once.
        Assert.IsTrue(Pump(Function() Thumbnails(form).Count = 2))
        CollectionAssert.AreEqual({Path.Combine(folder, "alpha.mp3"), Path.Combine(folder, "Charlie.mp4")}, Thumbnails(form).Select(Function(p) p.Name))
        CollectionAssert.AreEqual({"- A -", "- C -"}, form.FL.Controls.OfType(Of Label)().Select(Function(l) l.Text))
    End Sub

    <Test>
    Public Sub ClickingAThumbnailPreviewsItAndFillsTheFieldsFromItsTags()
        LoadFolder(form, folder, 4)
        ClickThumbnail("Beta.mp4")
        Assert.IsNotNull(form.thumb_pic.Image)
        ' AtomicParsley's lines end in the text, as they did on Windows; a one-line box shows the line.
        Assert.AreEqual({"Tone Movie", "Movie Maker", "Movie Album", "Drama", "1999", "A short tone."},
                        {form.M_Name.Text, form.M_Artist.Text, form.M_Album.Text, form.M_Genre.Text, form.M_Year.Text, form.M_Description.Text}.Select(Function(t) t.TrimEnd()))

        ' An mp3 also fills the album artist and a track of the form "03 of 12".
        ClickThumbnail("alpha.mp3")
        Assert.AreEqual({"Tone Song", "Test Artist", "Test Artist", "Test Album", "Rock", "2001", "03 of 12"},
                        {form.M_Name.Text, form.M_Artist.Text, form.M_Album_Artist.Text, form.M_Album.Text, form.M_Genre.Text, form.M_Year.Text, form.M_Track1.Text})
        ' Only one reference picture remains after two clicks, so each click replaces the previous
        ' one.
        Dim reference As PictureBox = form.foundmov.Controls.OfType(Of PictureBox)().Single()
        Assert.AreEqual(Path.Combine(folder, "alpha.mp3"), reference.Name)
    End Sub

    <Test>
    Public Sub EscapeStopsTheLoadAfterTheCurrentThumbnailAndSoDoesStopMediaLoad()
        ' The ten copies bring the folder to fourteen media files.
        For i As Integer = 1 To 10
            File.Copy(Media("tone.mp4"), Path.Combine(folder, "More" & i & ".mp4"))
        Next
        ' Setting the dialog's path in advance lets the Program timer press OK on Browse For
        ' Folder.
        CType(Field(form, "folder"), FolderBrowserDialog).SelectedPath = folder
        form.StartToolStripMenuItem.PerformClick()
        ' Escape comes straight after Start, and two seconds of pumping with a false condition let
        ' any loading run. A count of one means the thumbnail already in progress still finishes.
        Raise(form, "OnKeyDown", New KeyEventArgs(Keys.Escape))
        Pump(Function() False, 2)
        Assert.AreEqual(1, Thumbnails(form).Count)
        Assert.IsFalse(CBool(Field(form, "pause")))

        ' A second Start followed at once by Stop Load leaves the count at one again.
        form.StartToolStripMenuItem.PerformClick()
        form.StopLoadToolStripMenuItem.PerformClick()
        Pump(Function() False, 2)
        Assert.AreEqual(1, Thumbnails(form).Count)
        form.StartToolStripMenuItem.PerformClick()
        ' The third Start is left alone and loads all fourteen files.
        Assert.IsTrue(Pump(Function() Thumbnails(form).Count = 14))
    End Sub

    ''' <summary>Selects a file's thumbnail and drops the cover on the preview.</summary>
    Private Function DropCover(ByVal name As String) As CheckBox
        ClickThumbnail(name)
        Drop(form.thumb_pic, Media("cover.jpg"))
        ' The preview is awaited for up to five seconds until it reaches the cover's 60 by 80
        ' size; the result is not checked here.
        Pump(Function() form.thumb_pic.Image.Size = New Size(60, 80), 5)
        ' SingleOrDefault returns Nothing when the preview carries no box, as in Bulk Cover Mode.
        Return form.thumb_pic.Controls.OfType(Of CheckBox)().SingleOrDefault()
    End Function

    <Test>
    Public Sub AnImageDroppedOnThePreviewIsShownWithACheckToSaveBox()
        LoadFolder(form, folder, 4)
        Dim box As CheckBox = DropCover("Beta.mp4")
        Assert.AreEqual(Media("cover.jpg"), form.thumb_pic.ImageLocation)
        Assert.AreEqual(New Size(60, 80), form.thumb_pic.Image.Size)
        Assert.IsFalse(box.Checked)
        Assert.AreEqual("Check to Save ", form.thumb_tip.GetToolTip(box))

        ' Dropping a file that is not an image raises a message box, which the timer records in
        ' Seen, and the earlier preview stays.
        Drop(form.thumb_pic, Path.Combine(folder, "notes.txt"))
        CollectionAssert.Contains(Seen, "Bad Image Type|Only .jpg or .png files allowed.")
        Assert.AreEqual(Media("cover.jpg"), form.thumb_pic.ImageLocation)
    End Sub

    <Test>
    Public Sub CheckingThePreviewQueuesTheCoverAndUncheckingUnqueuesIt()
        LoadFolder(form, folder, 4)
        Dim box As CheckBox = DropCover("Beta.mp4")
        ' The first click checks the box and queues one "image|target" entry.
        Raise(box, "OnClick", EventArgs.Empty)
        Dim beta As String = Path.Combine(folder, "Beta.mp4")
        CollectionAssert.AreEqual({Media("cover.jpg") & "|" & beta}, CType(Field(form, "holdart"), ArrayList))
        ' addborder holds a control index, and here it points at Beta's thumbnail.
        Dim border As Integer = CInt(CType(Field(form, "addborder"), ArrayList)(0))
        Assert.AreEqual(beta, form.FL.Controls(border).Name)
        ' ToolStripMenuItem2 is the item that Program.Save clicks, and it becomes enabled once
        ' something is queued.
        Assert.IsTrue(form.ToolStripMenuItem2.Enabled)

        ' A second click unchecks the box and empties both lists.
        Raise(box, "OnClick", EventArgs.Empty)
        CollectionAssert.IsEmpty(CType(Field(form, "holdart"), ArrayList))
        CollectionAssert.IsEmpty(CType(Field(form, "addborder"), ArrayList))
    End Sub

    <Test>
    Public Sub SaveImageWritesThePreviewToAFile()
        LoadFolder(form, folder, 4)
        DropCover("Beta.mp4")
        ' The timer types SaveAs into the Save As dialog once the dialog has been open for a
        ' second.
        SaveAs = Path.Combine(folder, "saved.jpg")
        form.SaveImageToolStripMenuItem.PerformClick()
        ' Disposing the image releases the file it was read from.
        Using saved As Image = Image.FromFile(SaveAs)
            Assert.AreEqual(New Size(60, 80), saved.Size)
        End Using
    End Sub

    <Test>
    Public Sub MarkQueuesAndLocksTheFieldsAndEditUnlocksThem()
        LoadFolder(form, folder, 4)
        ClickThumbnail("alpha.mp3")
        form.M_Name.Text = "New Name"
        form.BTN_MARK1.PerformClick()
        Dim alpha As String = Path.Combine(folder, "alpha.mp3")
        Dim holdmeta = CType(Field(form, "holdmeta"), ArrayList)
        ' The record is "MARK|", the path, then the fields joined by "|", with empty slots for
        ' fields that have no value.
        CollectionAssert.AreEqual({"MARK|" & alpha & "|New Name|Test Artist|2001|Test Artist|03 of 12|Test Album||||||Rock|||||"}, holdmeta)
        Assert.IsTrue(form.markedon1.Visible)
        Assert.IsFalse(form.GBINFO.Enabled)
        Assert.IsFalse(form.GBVIDEO.Enabled)

        ' The same holdmeta list read earlier now lacks the prefix, so unmarking edits the list in
        ' place rather than replacing it.
        Raise(form.markedon1, "OnClick", EventArgs.Empty)
        CollectionAssert.AreEqual({alpha & "|New Name|Test Artist|2001|Test Artist|03 of 12|Test Album||||||Rock|||||"}, holdmeta)
        Assert.IsFalse(form.markedon1.Visible)
        Assert.IsTrue(form.GBINFO.Enabled)

        ' Mark under the video fields marks as Save to File does.
        ClickThumbnail("Beta.mp4")
        ' BTN_MARK2 is raised through OnClick instead of PerformClick.
        Raise(form.BTN_MARK2, "OnClick", EventArgs.Empty)
        ' Alpha's record stays at index 0, so marks from different files add up.
        StringAssert.StartsWith("MARK|" & Path.Combine(folder, "Beta.mp4") & "|Tone Movie", CStr(holdmeta(1)))
    End Sub

    <Test>
    Public Sub PopulatedataReadsAStoredRecordWithOrWithoutItsMarkPrefix()
        LoadFolder(form, folder, 4)
        ClickThumbnail("alpha.mp3")
        form.M_Name.Text = "Stored Song"
        form.BTN_MARK1.PerformClick()
        ' Clicking a marked file shows its stored record, not its tags.
        ClickThumbnail("alpha.mp3")
        Assert.IsTrue(form.markedon1.Visible)
        Assert.AreEqual("Stored Song", form.M_Name.Text)
        Raise(form.markedon1, "OnClick", EventArgs.Empty)
        ' After unmarking, the record without its prefix still shows, and the marked flag comes
        ' back on.
        ClickThumbnail("alpha.mp3")
        Assert.IsTrue(form.markedon1.Visible)
        Assert.AreEqual("Stored Song", form.M_Name.Text)

        ' A video's stored record shows in place of its tags too.
        ClickThumbnail("Beta.mp4")
        form.M_Name.Text = "Stored Movie"
        form.BTN_MARK1.PerformClick()
        ClickThumbnail("alpha.mp3")
        ClickThumbnail("Beta.mp4")
        Assert.IsTrue(form.markedon1.Visible)
        Assert.AreEqual("Stored Movie", form.M_Name.Text)
    End Sub


    <Test>
    Public Sub SaveWritesTheQueuedCoversAndFieldsIntoTheFilesAndReloads()
        ' An upper-case extension is an mp3 all the same.
        File.Move(Path.Combine(folder, "alpha.mp3"), Path.Combine(folder, "alpha.MP3"))
        LoadFolder(form, folder, 4)
        ' Raising OnClick on the returned box checks it, which queues the cover.
        Raise(DropCover("alpha.MP3"), "OnClick", EventArgs.Empty)
        form.M_Name.Text = "Saved Song"
        form.M_Track1.Text = "4 of 9"
        form.BTN_MARK1.PerformClick()
        Raise(DropCover("Beta.mp4"), "OnClick", EventArgs.Empty)
        form.M_Name.Text = "Saved Movie"
        form.M_Track1.Text = "3 of 12"
        form.M_Disk1.Text = "1 of 2"
        form.BTN_MARK1.PerformClick()
        ' The save's worker touches the progress panel's controls only through the UI thread.
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            Save(form)
        Finally
            Control.CheckForIllegalCrossThreadCalls = False
        End Try

        Using movie As TagLib.File = TagLib.File.Create(Path.Combine(folder, "Beta.mp4"))
            ' "3 of 12" is written as track 3 of 12, and "1 of 2" as disc 1 of 2.
            Assert.AreEqual({"Saved Movie", "3", "12", "1", "2", "1"}, {movie.Tag.Title, CStr(movie.Tag.Track), CStr(movie.Tag.TrackCount), CStr(movie.Tag.Disc), CStr(movie.Tag.DiscCount), CStr(movie.Tag.Pictures.Length)})
        End Using
        Using song As TagLib.File = TagLib.File.Create(Path.Combine(folder, "alpha.MP3"))
            Assert.AreEqual({"Saved Song", "4", "9", "Test Album", "1"}, {song.Tag.Title, CStr(song.Tag.Track), CStr(song.Tag.TrackCount), song.Tag.Album, CStr(song.Tag.Pictures.Length)})
        End Using
        ' Only the original names remain, so no temp copy or renamed file is left in the folder.
        CollectionAssert.AreEquivalent({"alpha.MP3", "Beta.mp4", "Charlie.mp4", "notes.txt"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)))

        ' The reload shows the new covers; the demo has one save fewer left (the file AtomicParsley wrote).
        Assert.IsTrue(Pump(Function() Thumbnails(form).Count = 4))
        Dim reloaded As Bitmap = CType(Thumbnails(form).Single(Function(p) p.Name.EndsWith("Beta.mp4")).Image, Bitmap)
        ' The pixel must be strongly red, which ties the reloaded thumbnail to the dropped cover.
        Assert.Greater(reloaded.GetPixel(10, 10).R, 200)
        Assert.Less(reloaded.GetPixel(10, 10).G, 50)
        ' Reset deleted the key, so the stored count starts from nothing.
        Assert.AreEqual(1, Stored("DayCount"))
    End Sub

    <Test>
    Public Sub SaveTellsOfWhatFailsAndLosesNoFile()
        LoadFolder(form, folder, 4)
        ' A full date can't be an mp3's year; the other fields are written all the same.
        ClickThumbnail("alpha.mp3")
        form.M_Name.Text = "Dated Song"
        form.M_Year.Text = "2008-07-27"
        form.BTN_MARK1.PerformClick()
        Save(form)
        ' Title returns "title picture-count", so "Dated Song 0" means the title was written and
        ' no cover was added.
        Assert.AreEqual("Dated Song 0", Title("alpha.mp3"))

        ' The mp3's temp copy can't be made, so none can be copied back: the original keeps its name.
        Dim blocked As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "temp_posters", "alpha.mp3")
        Directory.CreateDirectory(blocked)
        Try
            ' The first save triggered a reload, which has to finish before the thumbnail is
            ' clicked.
            Assert.IsTrue(Pump(Function() Thumbnails(form).Count = 4))
            Raise(DropCover("alpha.mp3"), "OnClick", EventArgs.Empty)
            Save(form)
            CollectionAssert.AreEquivalent({"alpha.mp3", "Beta.mp4", "Charlie.mp4", "notes.txt"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)))
            Assert.IsTrue(Seen.Any(Function(m) m.StartsWith("Write Error|")))
        Finally
            ' Directory.Delete needs the directory to be empty, and removing it here keeps later
            ' saves working.
            Directory.Delete(blocked)
        End Try
    End Sub

    ''' <summary>Bulk Cover Mode over the loaded folder of count files: every thumbnail gets a checked box.</summary>
    Private Function Bulk(Optional ByVal count As Integer = 4) As List(Of CheckBox)
        ' The count defaults to four.
        LoadFolder(form, folder, count)
        form.BulkToolStripMenuItem.PerformClick()
        ' Each thumbnail gains exactly one child, its CheckBox, once the mode is on.
        Assert.IsTrue(Pump(Function() Thumbnails(form).Count = count AndAlso Thumbnails(form).All(Function(p) p.Controls.Count = 1)))
        Return Thumbnails(form).Select(Function(p) CType(p.Controls(0), CheckBox)).ToList()
    End Function

    Private Function Title(ByVal file As String) As String
        Using media As TagLib.File = TagLib.File.Create(Path.Combine(folder, file))
            ' Both the title and the picture count are returned, so one assert covers each file.
            Return media.Tag.Title & " " & media.Tag.Pictures.Length
        End Using
    End Function

    <Test>
    Public Sub BulkCoverModeWritesOneImageAndOneSetOfFieldsToEveryCheckedFile()
        Dim boxes = Bulk()
        Assert.IsTrue(boxes.All(Function(b) b.Checked))
        ' Clicking bravo's box unchecks it.
        Raise(Thumbnails(form).Single(Function(p) p.Name.EndsWith("bravo.m4v")).Controls(0), "OnClick", EventArgs.Empty)
        Drop(form.thumb_pic, Media("cover.jpg"))
        ' In bulk mode the dropped image gets no save box on the preview.
        CollectionAssert.IsEmpty(form.thumb_pic.Controls)
        form.M_Name.Text = "Bulk Title"
        Answer("Yes")
        Save(form)
        ' Bravo is absent from the list, so only checked files are named.
        CollectionAssert.Contains(Seen, "ATTENTION|BULK WARNING!  The following files will all have the same selected image and/or metadata encoded..." &
                                  vbLf & vbLf & "alpha.mp3, Beta.mp4, Charlie.mp4, " & vbLf & vbLf & "IS THIS OK?")
        ' Bravo keeps "Tone Movie 0", so unchecked files are not written.
        Assert.AreEqual({"Bulk Title 1", "Bulk Title 1", "Bulk Title 1", "Tone Movie 0"}, {Title("alpha.mp3"), Title("Beta.mp4"), Title("Charlie.mp4"), Title(Path.Combine("sub", "bravo.m4v"))})
    End Sub

    <Test>
    Public Sub BulkSaveRefusesWithoutAnImageAndWritesNothingWhenNotConfirmed()
        Bulk()
        ClickThumbnail("alpha.mp3")
        ' The mark is made before the name changes, so the record keeps "Tone Song".
        form.BTN_MARK1.PerformClick()
        form.M_Name.Text = "Bulk Title"
        Answer("Yes")
        form.ToolStripMenuItem2.PerformClick()
        CollectionAssert.Contains(Seen, "No image selected|Please select a new poster image or drag and drop an image.")
        ' The refused save keeps the fields marked before it.
        StringAssert.StartsWith("MARK|" & Path.Combine(folder, "alpha.mp3") & "|Tone Song|", CStr(CType(Field(form, "holdmeta"), ArrayList).Cast(Of String)().Single()))
        Drop(form.thumb_pic, Media("cover.jpg"))
        ' Answering No to the bulk warning starts no worker and leaves both files unchanged.
        Answer("No")
        form.ToolStripMenuItem2.PerformClick()
        Assert.IsFalse(form.BackgroundWorker1.IsBusy)
        Assert.AreEqual({"Tone Song 0", "Tone Movie 0"}, {Title("alpha.mp3"), Title("Beta.mp4")})
    End Sub

    <Test>
    Public Sub CancelStopsTheSaveBeforeTheNextFile()
        ' The four copies bring the folder to eight media files.
        For i As Integer = 1 To 4
            File.Copy(Media("tone.mp4"), Path.Combine(folder, "More" & i & ".mp4"))
        Next
        Bulk(8)
        Drop(form.thumb_pic, Media("cover.jpg"))
        Answer("Yes")
        form.ToolStripMenuItem2.PerformClick()
        ' Cancel comes straight after the save starts.
        form.btncancel.PerformClick()
        Assert.IsTrue(Pump(Function() Not form.BackgroundWorker1.IsBusy AndAlso Not CBool(Field(form, "stopworking")), 30))
        Assert.AreEqual("Aborting job...", form.upnext.Text)
        ' Bravo is still unwritten, so the job ended before reaching every file.
        Assert.AreEqual("Tone Movie 0", Title(Path.Combine("sub", "bravo.m4v")))
        ' killjob is cleared once the abort is done.
        Assert.IsFalse(CBool(Field(form, "killjob")))
    End Sub

    <Test>
    Public Sub TheDemoStopsSavingPastTwentyFiveSaves()
        LoadFolder(form, folder, 4)
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\OWL2", True)
            ' The stored count is set to 25 before the save.
            key.SetValue("DayCount", 25)
        End Using
        ClickThumbnail("Beta.mp4")
        form.M_Name.Text = "Saved Movie"
        form.BTN_MARK1.PerformClick()
        Save(form)
        Assert.AreEqual("DEMO LIMIT REACHED ABORTING JOB...", form.upnext.Text)
        ' The save raises the count to 26 and aborts; Beta's title, checked at the end, shows
        ' nothing was written.
        Assert.AreEqual(26, Stored("DayCount"))
        Assert.IsTrue(Pump(Function() Thumbnails(form).Count = 4))


        ClickThumbnail("Beta.mp4")
        form.BTN_MARK1.PerformClick()
        ' The menu item is clicked directly because stopworking stays True afterwards, so
        ' Program.Save would wait for it in vain.
        form.ToolStripMenuItem2.PerformClick()
        CollectionAssert.Contains(Seen, "FREE DEMO save limit reached|FREE DEMO save limit reached.  Please register to remove this limitation.")
        Assert.IsTrue(CBool(Field(form, "stopworking")))
        Assert.AreEqual("Tone Movie 0", Title("Beta.mp4"))
    End Sub

    <Test>
    Public Sub QuoteArgQuotesAsWindowsCommandLinesUnquote()
        ' QuoteArg is private and Shared, so it is called through reflection with no instance.
        Dim quote = Function(value As String) CStr(GetType(Form1).GetMethod("QuoteArg", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {value}))
        Assert.AreEqual("""plain name""", quote("plain name"))
        Assert.AreEqual("""a\""b""", quote("a""b"))
        ' A trailing backslash is doubled so the closing quote stays a quote: C:\dir\ becomes
        ' "C:\dir\\".
        Assert.AreEqual("""C:\dir\\""", quote("C:\dir\"))
        ' The one backslash before a quote becomes two, and the quote becomes \", giving x\\\"y.
        Assert.AreEqual("""x\\\""y""", quote("x\""y"))
        ' Backslashes not followed by a quote are kept as they are.
        Assert.AreEqual("""C:\a\b""", quote("C:\a\b"))
    End Sub

End Class
