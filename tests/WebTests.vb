Imports System.Net
Imports smartcoverart.Tests.Program

''' <summary>The jobs that ask the web, answered by the web stand-in (stubs/web) through http_proxy.</summary>
<TestFixture, Order(1)>
Public Class WebTests
    Inherits MediaFolderTests

    ''' <summary>
    ''' Each match is shown as a PictureBox inside foundmov, so this list is the result of the
    ''' latest search.
    ''' </summary>
    Private Function Found() As List(Of PictureBox)
        Return form.foundmov.Controls.OfType(Of PictureBox)().ToList()
    End Function

    <Test>
    Public Sub MovieSearchListsTheMatchesAndAClickFillsAndQueuesTheFieldsAndADoubleClickGetsTheTrailer()
        LoadFolder(form, folder, 4)
        ClickThumbnail("Beta.mp4")
        form.M_Name.Text = "Blue"
        form.namelookup.PerformClick()
        Assert.IsTrue(Pump(Function() Found().Count = 2))
        CollectionAssert.AreEquivalent({"9100101", "9100103"}, Found().Select(Function(p) p.Name))

        Dim blueTone As PictureBox = Found().Single(Function(p) p.Name = "9100101")
        ' A single click fills the fields from the chosen match and queues its metadata.
        Raise(blueTone, "OnClick", EventArgs.Empty)
        ' Artist, year and genre keep a leading space, as the program fills them.
        Assert.AreEqual({"The Blue Tone", " Ada Lumen", " 2010", " Drama"}, {form.M_Name.Text, form.M_Artist.Text, form.M_Year.Text, form.M_Genre.Text})
        StringAssert.StartsWith("(PG-13)  ", form.M_Comments.Text)
        StringAssert.Contains("A lighthouse keeper hears one note every night and follows it out to sea.", form.M_Comments.Text)
        ' The queued entry starts with MARK, the file's full path, and then the fields in the
        ' order of the form.
        StringAssert.StartsWith("MARK|" & Path.Combine(folder, "Beta.mp4") & "|The Blue Tone| Ada Lumen| 2010|", CStr(CType(Field(form, "holdmeta"), ArrayList)(0)))

        ' The trailer is saved under Movie_Trailers with the title's spaces removed; it is deleted
        ' first so that its presence proves the double click downloaded it.
        Dim trailer As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Movie_Trailers", "TheBlueTone.m4v")
        File.Delete(trailer)
        Raise(blueTone, "OnDoubleClick", EventArgs.Empty)
        Assert.IsTrue(Pump(Function() File.Exists(trailer)))
        Assert.AreEqual(New FileInfo(Media("tone.mp4")).Length, New FileInfo(trailer).Length)
    End Sub

    <Test>
    Public Sub ClickingTheAudioReferenceIdentifiesTheTrackAndOffersItsCover()
        LoadFolder(form, folder, 4)
        ClickThumbnail("alpha.mp3")
        ' The audio file's lookup gives a single match, the track's cover.
        Raise(Found().Single(), "OnClick", EventArgs.Empty)
        ' The user's next action repaints the preview, which the audio file's bytes must leave as it was.
        form.thumb_pic.Refresh()
        Assert.AreEqual({"Signal Tones", "Harbour Lights #3", "Night Ferry", "03", "Synth-Pop", "2008"},
                        {form.M_Album_Artist.Text, form.M_Name.Text, form.M_Album.Text, form.M_Track1.Text, form.M_Genre.Text, form.M_Year.Text})
        Assert.AreEqual("Harbour Lights is the third track of Signal Tones' album Night Ferry & its single.", form.M_Comments.Text)
        ' The remaining box is named by the cover's URL.
        Assert.AreEqual("http://ws.audioscrobbler.com/covers/7201.png", Found().Single().Name)
    End Sub

    <Test>
    Public Sub AutoCoverQueuesACoverPerFileAndWithMetadataTheirFieldsThenSaveWritesThem()
        File.Move(Path.Combine(folder, "Charlie.mp4"), Path.Combine(folder, "The Blue Tone.mp4"))
        LoadFolder(form, folder, 4)
        ' Beta's search, the first for a film, finds no network; the run goes on.
        WebRequest.DefaultWebProxy = New Outage()
        Try
            form.CoverOnlyToolStripMenuItem.PerformClick()
            ' The run is over when the worker is idle and the menu is enabled again.
            Assert.IsTrue(Pump(Function() Not form.BackgroundWorker3.IsBusy AndAlso form.ToolStripMenuItem2.Enabled))
        Finally
            WebRequest.DefaultWebProxy = New WebProxy(Environment.GetEnvironmentVariable("http_proxy"))
        End Try
        Dim blueTone As String = Path.Combine(folder, "The Blue Tone.mp4")
        Dim alpha As String = Path.Combine(folder, "alpha.mp3")
        ' Each queued cover is "URL|path"; Beta has none because its search failed.
        CollectionAssert.AreEquivalent({"http://ws.audioscrobbler.com/covers/7201.png|" & alpha, "http://www.imdb.com/images/tt9100101.png|" & blueTone},
                                       CType(Field(form, "holdart"), ArrayList))
        Assert.AreEqual(2, CType(Field(form, "addborder"), ArrayList).Count)
        Dim holdmeta = CType(Field(form, "holdmeta"), ArrayList)
        ' A cover-only run queues no metadata for the film.
        Assert.IsFalse(holdmeta.Cast(Of String)().Any(Function(m) m.Contains(blueTone)))

        form.CoverAndMetadataToolStripMenuItem.PerformClick()
        Assert.IsTrue(Pump(Function() Not form.BackgroundWorker3.IsBusy AndAlso form.ToolStripMenuItem2.Enabled))
        ' The metadata run queues the film's fields separated by bars, with the rating at the
        ' front of the comments.
        CollectionAssert.Contains(holdmeta, "MARK|" & blueTone & "|The Blue Tone| Ada Lumen| 2010||||||||(PG-13)    A lighthouse keeper hears one note every night and follows it out to sea.| Drama|||||")
        ' Save writes the queues to the files, which TagLib then reads back.
        Save(form)
        Using movie As TagLib.File = TagLib.File.Create(blueTone)
            Assert.AreEqual({"The Blue Tone", "1"}, {movie.Tag.Title, CStr(movie.Tag.Pictures.Length)})
        End Using
        Using song As TagLib.File = TagLib.File.Create(alpha)
            Assert.AreEqual({"Harbour Lights #3", "Night Ferry", "Synth-Pop", "1"}, {song.Tag.Title, song.Tag.Album, song.Tag.FirstGenre, CStr(song.Tag.Pictures.Length)})
        End Using
    End Sub

    ''' <summary>The web stand-in, but with no network for the searches of Beta.</summary>
    Private Class Outage
        Implements IWebProxy

        Public Property Credentials As ICredentials Implements IWebProxy.Credentials

        Public Function GetProxy(ByVal destination As Uri) As Uri Implements IWebProxy.GetProxy
            Return New Uri(If(destination.Query.Contains("Beta"), "http://127.0.0.1:9", Environment.GetEnvironmentVariable("http_proxy")))
        End Function

        Public Function IsBypassed(ByVal host As Uri) As Boolean Implements IWebProxy.IsBypassed
            ' Nothing is bypassed, so every request passes through GetProxy.
            Return False
        End Function
    End Class

    <Test>
    Public Sub RegisterAsksTheLicenceServerWhichRefusesAndAStoredKeyStillGivesTheDemo()
        form.RegisterToolStripMenuItem1.PerformClick()
        Dim reg As register = Global.smartcoverart.My.MyProject.Forms.register
        Assert.IsTrue(reg.REGNO.Visible)
        reg.TextBox1.Text = "ABCD-1234"
        ' A value that is not an email address is refused before the server is asked.
        reg.TextBox2.Text = "no address"
        reg.Button2.PerformClick()
        CollectionAssert.Contains(Seen, "Need Email|We need your email to properly register the product.  Your email will not be used for any other purpose other than to resend you your key should you lose it.  This should be an email you remember!")
        reg.TextBox2.Text = "user@mail.example"
        reg.Button2.PerformClick()
        CollectionAssert.Contains(Seen, "Key Not Issued|Key entered has not been issued to you.  Please purchase another key or contact support.")
        Assert.AreEqual("", Stored("BuyCode"))
        reg.Hide()

        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\OWL2", True)
            ' A key stored directly, without the server's approval.
            key.SetValue("BuyCode", "ABCD-1234")
        End Using
        form.checkregistered()
        ' nag stays True after checkregistered, so a stored key alone still gives the demo.
        Assert.IsTrue(CBool(Field(form, "nag")))
    End Sub

    <Test>
    Public Sub TrackInfoRules()
        ' Two words capitalised, a one-word publication date, a two-digit position.
        form.xmlreadmore("http://ws.audioscrobbler.com/2.0/?method=track.getinfo&api_key=K&artist=Harbour Band&track=Low Tide")
        ' Album, position, genre and year come from the track's info: the genre in capitalised
        ' words, the year from the publication date.
        Assert.AreEqual({"Coastline", "11", "Hip Hop", "2011"}, {form.M_Album.Text, form.M_Track1.Text, form.M_Genre.Text, form.M_Year.Text})
        ' A track last.fm does not know.
        form.xmlreadmore("http://ws.audioscrobbler.com/2.0/?method=track.getinfo&api_key=K&artist=Nobody&track=Nothing")
        Assert.AreEqual("Other", form.M_Genre.Text)
    End Sub

    <Test>
    Public Sub AMovieSearchWithNoMatchListsNothing()
        form.M_Name.Text = "Nothing Like This"
        Seen.Clear()
        form.namelookup.PerformClick()
        ' The condition never holds, so this just waits out the search before checking.
        Pump(Function() False, 2)
        CollectionAssert.IsEmpty(Found())
        ' No match is shown, and no message either.
        CollectionAssert.IsEmpty(Seen)
    End Sub

End Class
