' Fills the form's metadata fields for a selected media file and searches the web for cover art.
' populatedata first looks for a stored entry in holdmeta, and otherwise reads MP3 tags through
' Musicinfo or runs AtomicParsley on other files and parses its text; all of these paths write
' through clearfields and media_fields. thumb_artwork sets lock and navigates wb1, and
' wb1_DocumentCompleted then collects image links into holdarray and hands a copy to
' BackgroundWorker4, which adds PictureBoxes to artwork on the UI thread. Clicking a thumbnail
' loads it into thumb_pic with a save checkbox. Checking that box records an "image|file" pair in
' holdart and marks the file's tile in FL red, and Tborder keeps repainting that border.
Imports System.IO
Imports System.Drawing.Text
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Media
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows metadata for MEDIAselectname, trying three sources in turn: a matching holdmeta entry,
    ''' MP3 tags, or AtomicParsley output. Each path calls clearfields first, so fields from the
    ''' previous selection never carry over.
    ''' </summary>
    Public Sub populatedata(ByVal MEDIAselectname As String)
        Dim ms As Integer = 0
        For ms = 0 To holdmeta.Count - 1
            ' An entry with a "MARK|" segment has its fields one place further right. markeropt of
            ' -1 lines up entries without it, so the 17 fields are read from stored(2) to
            ' stored(18) with the marker, or from stored(1) to stored(17) without.
            Dim markeropt As Integer = 0
            If InStr(holdmeta(ms), "MARK|") = 0 Then
                markeropt = -1
            End If
            ' This is a substring match, and only the first matching entry is used. Its fields are
            ' shown in place of the file's tags, which are then not read.
            If InStr(holdmeta(ms), MEDIAselectname) > 0 Then
                clearfields()
                Dim stored() As String = Split(holdmeta(ms), "|")
                media_fields(stored(2 + markeropt), stored(3 + markeropt), stored(4 + markeropt), stored(5 + markeropt), stored(6 + markeropt), stored(7 + markeropt), stored(8 + markeropt), stored(9 + markeropt), stored(10 + markeropt), stored(11 + markeropt), stored(12 + markeropt), stored(13 + markeropt), stored(14 + markeropt), stored(15 + markeropt), stored(16 + markeropt), stored(17 + markeropt), stored(18 + markeropt))
                ' A stored entry shows the marked indicator, hides the mark button and disables
                ' GBINFO, while GBVIDEO stays enabled.
                markedon1.Enabled = True
                markedon1.Visible = True
                BTN_MARK1.Visible = False
                GBINFO.Enabled = False
                GBVIDEO.Enabled = True

                Exit Sub
            End If
        Next

        ' Mid is one-based and LastIndexOf is zero-based, so +2 starts just after the dot: "a.mp3"
        ' gives index 1, start 3, "mp3". Only three characters are taken, in lower case, so ".MP3"
        ' is an mp3 too.
        Dim extension As String = Mid(MEDIAselectname, MEDIAselectname.LastIndexOf(".") + 2, 3).ToLower
        If extension = "mp3" Then
            clearfields()
            Try
                ' A failed read is ignored, and the fields below are read from Musicinfo either
                ' way.
                Musicinfo.Read(MEDIAselectname)
            Catch
            End Try
            Dim album As String = Musicinfo.Album
            Dim artist As String = Musicinfo.Artist
            Dim genre As String = Musicinfo.Genre
            Dim tracktitle As String = Musicinfo.Title
            Dim year As String
            Try
                year = Musicinfo.Year
            Catch
                year = ""
            End Try

            ' Single-digit track numbers get a leading zero: TrackNum "3" and TrackCount "9"
            ' become "03" and " of 09", shown as "03 of 09". Whitespace is trimmed before the
            ' length test.
            Dim track As String = String.Empty
            Try
                If Len(Trim(Musicinfo.TrackNum)) = 1 Then
                    track = "0" & Trim(Musicinfo.TrackNum)
                Else
                    track = Trim(Musicinfo.TrackNum)
                End If
            Catch
                track = ""
            End Try

            Dim [of] As String = String.Empty
            Try
                If Len(Trim(Musicinfo.TrackCount)) = 1 Then
                    [of] = " of " & "0" & Trim(Musicinfo.TrackCount)
                Else
                    [of] = " of " & Trim(Musicinfo.TrackCount)
                End If
            Catch
                [of] = ""
            End Try

            Dim comments As String = Musicinfo.Comments

            ' The arguments are positional, in media_fields' order. The artist value fills both
            ' the artist and the album-artist fields, and disk, grouping, BPM, composer and the TV
            ' fields are left empty.
            media_fields(tracktitle, artist, year, artist, track & [of], album, "", "", "", "", comments, genre, "", "", "", "", "")
        Else
            clearfields()
            ' Anything other than mp3 goes to the atomicparsley program, which must be on the
            ' search path. "-t" makes it print its tags to standard output.
            Dim atomicParsley As New Process()
            With atomicParsley
                .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                .StartInfo.CreateNoWindow = True
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.FileName = "atomicparsley"
                .StartInfo.Arguments = """" + MEDIAselectname + """" + " -t"
                .Start()
            End With
            ' The whole output is read before WaitForExit. Waiting first could block if the child
            ' fills its output pipe.
            Dim output As String = atomicParsley.StandardOutput.ReadToEnd()
            atomicParsley.WaitForExit()
            atomicParsley.Dispose()
            ' Splitting on "Atom" gives one piece per printed atom, so each check below sees a
            ' single tag line.
            Dim info As String() = Split(output, "Atom")

            For Each line As String In info
                ' "contains:" is 9 characters. LastIndexOf is zero-based and Mid is one-based, so
                ' +11 starts two characters past the colon, skipping the space. If "contains:" is
                ' at index 10, Mid starts at position 21, and Trim removes any trailing line
                ' break.
                If InStr(line, "Â©nam"" contains:") > 0 Then
                    M_Name.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "Â©ART"" contains:") > 0 Then
                    M_Artist.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "aART"" contains:") > 0 Then
                    M_Album_Artist.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "Â©alb"" contains:") > 0 Then
                    M_Album.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "Â©gen"" contains:") > 0 Then
                    M_Genre.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "trkn"" contains:") > 0 Then
                    M_Track1.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "disk"" contains:") > 0 Then
                    M_Disk1.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "Â©day"" contains:") > 0 Then
                    M_Year.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                ' Both desc and ldes write M_Description, so if both are printed, whichever comes
                ' later in the output stays.
                If InStr(line, "desc"" contains:") > 0 Then
                    M_Description.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "ldes"" contains:") > 0 Then
                    M_Description.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "tvsh"" contains:") > 0 Then
                    M_Show.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "tven"" contains:") > 0 Then
                    M_EpisodeID.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "tvsn"" contains:") > 0 Then
                    M_SeasonNum.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "tves"" contains:") > 0 Then
                    M_EpisodeNum.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "Â©wrt"" contains:") > 0 Then
                    M_Composer.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "Â©grp"" contains:") > 0 Then
                    M_Grouping.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
                If InStr(line, "Â©cmt"" contains:") > 0 Then
                    M_Comments.Text = Trim(Mid(line, line.LastIndexOf("contains:") + 11, Len(line)))
                End If
            Next
            ' Tag-read files hide the marked indicator, show both mark buttons and enable GBINFO
            ' for editing.
            markedon1.Visible = False
            markedon1.Enabled = False
            BTN_MARK1.Visible = True
            BTN_MARK2.Visible = True
            GBINFO.Enabled = True
            GBVIDEO.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Parameters are untyped and assigned by position. Callers must keep this order, in which year
    ''' comes third, album_artist fourth and the track text fifth.
    ''' </summary>
    Public Sub media_fields(ByVal name, ByVal artist, ByVal year, ByVal album_artist, ByVal track1, ByVal album, ByVal disk1, ByVal grouping, ByVal bpm, ByVal composer, ByVal comments, ByVal genre, ByVal show, ByVal seasonnum, ByVal episodeid, ByVal episodenum, ByVal description)
        M_Name.Text = name
        M_Artist.Text = artist
        M_Year.Text = year
        M_Album_Artist.Text = album_artist
        M_Album.Text = album
        M_Track1.Text = track1
        M_Album.Text = album
        M_Disk1.Text = disk1
        M_Grouping.Text = grouping
        M_BPM.Text = bpm
        M_Composer.Text = composer
        M_Comments.Text = comments
        M_Genre.Text = genre
        M_Show.Text = show
        M_SeasonNum.Text = seasonnum
        M_EpisodeID.Text = episodeid
        M_EpisodeNum.Text = episodenum
        M_Description.Text = description
    End Sub
    ''' <summary>
    ''' Blanks every metadata field. An exception stops the remaining resets and is swallowed.
    ''' </summary>
    Public Sub clearfields()
        Try
            M_Name.Text = String.Empty
            M_Artist.Text = String.Empty
            M_Year.Text = String.Empty
            M_Album_Artist.Text = String.Empty
            M_Album.Text = String.Empty
            M_Track1.Text = String.Empty
            M_Album.Text = String.Empty
            M_Disk1.Text = String.Empty
            M_Grouping.Text = String.Empty
            M_BPM.Text = String.Empty
            M_Composer.Text = String.Empty
            M_Comments.Text = String.Empty
            M_Genre.Text = String.Empty
            M_Show.Text = String.Empty
            M_SeasonNum.Text = String.Empty
            M_EpisodeID.Text = String.Empty
            M_EpisodeNum.Text = String.Empty
            M_Description.Text = String.Empty
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Escape only sets the pause flag. Marking the key handled stops it from being processed
    ''' further.
    ''' </summary>
    Private Sub pause_load(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            e.Handled = True
            pause = True
        End If
    End Sub
    ''' <summary>
    ''' Each art-type checkbox reruns the search with an empty name, so the selected file's name is
    ''' used with the new suffix.
    ''' </summary>
    Private Sub Movieart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Movieart.CheckedChanged
        Try
            thumb_artwork("")
        Catch
        End Try
    End Sub

    Private Sub dvdart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dvdart.CheckedChanged
        Try
            thumb_artwork("")
        Catch
        End Try
    End Sub

    Private Sub Albumart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Albumart.CheckedChanged
        Try
            thumb_artwork("")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs only while stopworking is False. lock is set before navigating so that
    ''' wb1_DocumentCompleted processes the resulting page.
    ''' </summary>
    Public Sub thumb_artwork(ByVal name As String)
        If stopworking = False Then
            Try
                lock = True
                Dim addon As String = ""
                holdarray.Clear()
                ' The checks run in order, so the last checked box wins: with all three checked,
                ' the suffix is " Album Cover".
                If Movieart.Checked = True Then
                    addon = " Movie Poster"
                End If
                If dvdart.Checked = True Then
                    addon = " DVD Cover"
                End If
                If Albumart.Checked = True Then
                    addon = " Album Cover"
                End If
                ' An empty name means the selected file: "Alien.mp4" with Movie checked gives
                ' "Alien Movie Poster". A file name with no dot makes Substring throw, and the
                ' catch skips the search.
                If name = "" Then
                    name = Path.GetFileName(selectname)
                    name = name.Substring(0, name.LastIndexOf(".")) & addon
                Else
                    name = name & addon
                End If
                ' The query text is URL-encoded, so spaces and symbols in file names survive in
                ' the q parameter.
                Dim sitetovisit As String = "http://www.google.com/search?hl=en&biw=1107&bih=796&gbv=2&tbm=isch&sa=1&q=" & System.Web.HttpUtility.UrlEncode(name) & "&aq=f&aqi=&aql=&oq="
                wb1.Navigate(sitetovisit)
                artwork.Controls.Clear()
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Only pages loaded while lock is True are scanned. lock is cleared at the end, so later
    ''' completion events for the same page add nothing.
    ''' </summary>
    Private Sub wb1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wb1.DocumentCompleted
        If lock = True Then
            Dim arraystring As String = String.Empty
            Dim originalstring As String = wb1.DocumentText
            Dim searchtext As String = """ou"":"""
            Dim ay() As String = Split(originalstring, searchtext)
            Dim z As Integer = 0
            For z = 0 To ay.Length - 1
                If ay(z).StartsWith("http") And ay(z).Contains(".jpg") Then
                    Dim underarray() As String = Split(ay(z), """")
                    holdarray.Add(underarray(0))
                End If
            Next
            ' With autocoverart, the links stay in holdarray without thumbnails. This returns
            ' before lock is cleared, so lock stays True.
            If autocoverart = True Then
                Exit Sub
            End If
            Try
                ' artcount counts thumbnails for the demo limit and is reset for each new batch.
                artcount = 0
                ' The worker gets a copy of the links, which a new search may clear meanwhile.
                BackgroundWorker4.RunWorkerAsync(holdarray.Clone())
            Catch
            End Try
        End If
        lock = False
    End Sub

    ''' <summary>
    ''' Builds one PictureBox per link, named with its URL so that a click can find the image again.
    ''' The boxes are added to artwork through Invoke, because controls must be added on the UI
    ''' thread.
    ''' </summary>
    Private Sub BackgroundWorker4_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker4.DoWork
        Try
            Dim links As ArrayList = e.Argument
            For t As Integer = 0 To links.Count - 1
                artcount = artcount + 1

                ' artcount reaches 11 on the eleventh link, so under nag at most 10 thumbnails are
                ' added. With 25 links, the loop stops at t = 10.
                If artcount = 11 And nag Then
                    artcount = 0
                    BackgroundWorker4.CancelAsync()
                    Exit Sub
                End If
                Dim path As String = links(t)
                Dim pic As New PictureBox
                Try
                    pic.ImageLocation = path
                    pic.SizeMode = PictureBoxSizeMode.Zoom
                    pic.Name = path
                    pic.Size = New System.Drawing.Size(150, 200)
                    pic.SizeMode = PictureBoxSizeMode.Zoom
                    thumb_tip.SetToolTip(pic, "-Click to select this Cover Art" & vbLf & vbLf & "-Double Click for Full Image")
                    AddHandler pic.DoubleClick, AddressOf Thumb_DoubleClick
                    AddHandler pic.Click, AddressOf Image_Thumb_Click
                    If artwork.InvokeRequired Then
                        Dim delegate_updatefirstpassImage = New UpdatePictureBoxInternet(AddressOf updateinternetpicture)
                        artwork.Invoke(delegate_updatefirstpassImage, New Object() {pic})
                    Else
                        artwork.Controls.Add(pic)
                    End If
                    ' Any failure for one link is skipped and the loop goes on with the next.
                    GC.Collect()
                Catch
                End Try
            Next
        Catch
            ' An exception outside the per-link handling empties holdarray.
            holdarray.Clear()
        End Try
    End Sub
    Private Sub BackgroundWorker4_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker4.RunWorkerCompleted
        ' Under nag, the register prompt appears after every batch, however many images were
        ' shown. Answering Yes opens buysite through the shell.
        If nag = True Then
            If MsgBox("10 images during FREE DEMO." & vbLf & vbLf & "To remove this limitation please register." & vbLf & vbLf & "Would you like to register now?", vbInformation + MsgBoxStyle.YesNo, "FREE DEMO - Register Product - ") = MsgBoxResult.Yes Then
                System.Diagnostics.Process.Start(buysite)
            End If
        End If
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Called through Invoke from BackgroundWorker4_DoWork, so this adds the box on the UI thread.
    ''' </summary>
    Public Sub updateinternetpicture(ByVal image As PictureBox)
        artwork.Controls.Add(image)
    End Sub

    Private Sub Image_Thumb_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If stopworking = False Then

            Try
                For t As Integer = 0 To thumb_pic.Controls.Count - 1
                    thumb_pic.Controls.RemoveAt(t)
                Next
            Catch
            End Try
            ' A non-empty directfile(0) takes priority over the clicked thumbnail and is cleared
            ' after use. If reading directfile throws, the thumbnail's Name is used instead.
            Dim selectedimage As String = ""
            Try
                If directfile(0) <> "" Then
                    selectedimage = directfile(0)
                End If
                directfile(0) = ""
            Catch
                selectedimage = CType(sender, PictureBox).Name
            End Try
            If selectedimage = "" Then
                selectedimage = CType(sender, PictureBox).Name
            End If
            thumb_pic.SizeMode = PictureBoxSizeMode.Zoom

            Try
                ' The image is downloaded as bytes rather than loaded by location. ImageLocation
                ' is set afterwards only so that add_webimage can pair the URL with the selected
                ' file.
                Dim Client As Net.WebClient = New Net.WebClient
                Dim imageinbytes() As Byte = Client.DownloadData(selectedimage)
                Dim ms As New IO.MemoryStream(imageinbytes)
                ' The image reads from the MemoryStream for its whole life, so the stream is left
                ' open here.
                thumb_pic.Image = System.Drawing.Image.FromStream(ms)
                thumb_pic.ImageLocation = selectedimage

                ' The save checkbox is added only when bulk is False. If the download fails, the
                ' catch skips it and thumb_pic keeps its earlier image.
                Dim checkbox = New CheckBox
                checkbox.Checked = False
                checkbox.Location = New Point(10, 5)
                checkbox.BackColor = Color.Transparent
                checkbox.Size = New Size(10, 10)
                thumb_tip.SetToolTip(checkbox, "Check to Save ")
                AddHandler checkbox.Click, AddressOf add_webimage
                If bulk = False Then
                    thumb_pic.Controls.Add(checkbox)
                End If

            Catch
            End Try
            ' For .mp3 or .m4a paths, AudioID is reset to False before the path is passed to
            ' AcoustID.
            If LCase(selectedimage).EndsWith(".mp3") Or LCase(selectedimage).EndsWith(".m4a") Then
                AudioID = False
                AcoustID(selectedimage)
            End If
        End If
    End Sub

    ''' <summary>
    ''' holdart holds "imageURL|mediafile" pairs, and addborder holds positions in FL whose tiles
    ''' get a red border. Unchecking removes the pair and the mark, and checking replaces the file's
    ''' pair.
    ''' </summary>
    Private Sub add_webimage(ByVal sender As Object, ByVal e As EventArgs)
        Dim mixmatch As Boolean = True
        If CType(sender, CheckBox).Checked = False Then
            ' The FL search sits inside this loop, so it runs once per holdart entry, and with an
            ' empty holdart the border is not touched.
            For z = holdart.Count - 1 To 0 Step -1
                If holdart(z) = thumb_pic.ImageLocation & "|" & selectname Then
                    holdart.RemoveAt(z)
                End If

                For t As Integer = FL.Controls.Count - 1 To 0 Step -1
                    If FL.Controls(t).Name = selectname Then
                        Try
                            ' Remove takes out the entry whose value is t, which is the position
                            ' recorded when the box was checked.
                            addborder.Remove(t)
                            Dim rect As Rectangle = CType(FL.Controls(t), PictureBox).ClientRectangle
                            rect.Inflate(0, 0)
                            Dim dc As Graphics = CType(FL.Controls(t), PictureBox).CreateGraphics
                            ControlPaint.DrawBorder(dc, rect, Color.White, ButtonBorderStyle.Solid)
                        Catch
                        End Try

                        Exit For
                    End If
                Next
            Next
        ElseIf CType(sender, CheckBox).Checked = mixmatch Then

            Try
                ' Removes every entry containing selectname as a substring, so each file keeps at
                ' most one chosen image.
                For z = holdart.Count - 1 To 0 Step -1
                    If InStr(holdart(z), selectname) > 0 Then
                        holdart.RemoveAt(z)
                    End If
                Next

            Catch
            End Try

            holdart.Add(thumb_pic.ImageLocation & "|" & selectname)
            ToolStripMenuItem2.Enabled = True

            For t As Integer = 0 To FL.Controls.Count - 1
                If FL.Controls(t).Name = selectname Then
                    Dim rect As Rectangle = CType(FL.Controls(t), PictureBox).ClientRectangle
                    rect.Inflate(0, 0)
                    Dim dc As Graphics = CType(FL.Controls(t), PictureBox).CreateGraphics
                    ' Drawing on CreateGraphics does not survive the next repaint. Recording t in
                    ' addborder lets Tborder draw the border again.
                    ControlPaint.DrawBorder(dc, rect, Color.Red, ButtonBorderStyle.Solid)

                    addborder.Add(t)

                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' On each tick, redraws the red border on every FL control whose position is in addborder. A
    ''' position that no longer exists throws, and that one is skipped.
    ''' </summary>
    Private Sub Tborder_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tborder.Tick
        For t As Integer = 0 To addborder.Count - 1
            Try
                Dim pic As PictureBox = FL.Controls.Item(addborder(t))
                Dim rect As Rectangle = pic.ClientRectangle
                rect.Inflate(0, 0)
                Using g As Graphics = pic.CreateGraphics
                    ControlPaint.DrawBorder(g, rect, Color.Red, ButtonBorderStyle.Solid)
                End Using
            Catch
            End Try
        Next
    End Sub

End Class
