Imports System.Threading
Imports UltraID3Lib
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.Management
Imports System.Net
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the detail fields from one search result and queues it as a mark. When covermetadata
    ''' is False, the clicked PictureBox's Name becomes TI. Otherwise the TI already set is used,
    ''' the fields are left alone, and the values go only into the queued entry. Any failure is
    ''' swallowed and nothing is queued.
    ''' </summary>
    Sub AutoListMetaData(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            clearfields()
            BTN_MARK1.Enabled = True

            If covermetadata = False Then
                TI = CType(sender, PictureBox).Name
            End If
            Dim contents As String() = Nothing
            ' Every entry of contentshold that contains TI is split on commas, and when several
            ' match, the last one wins. With no match, contents stays Nothing, and contents.Length
            ' below throws into the inner Catch, so no mark is added.
            For i As Integer = 0 To contentshold.Length - 1
                If InStr(contentshold(i), TI) > 0 Then
                    contents = Split(contentshold(i), ",")
                End If
            Next
            Dim Rating As String = String.Empty
            Dim metaTitle As String = String.Empty
            Dim metaArtist As String = String.Empty
            Dim metaYear As String = String.Empty
            Dim metaGenre As String = String.Empty
            Dim metaRating As String = String.Empty
            Dim metaComments As String = String.Empty
            Try

                ' The checks on each piece are separate Ifs on the same s, so the later checks see
                ' a piece that an earlier branch has already rewritten.
                For p As Integer = 0 To contents.Length - 1
                    Dim s As String = contents(p)


                    If s.Contains("trackName") Then

                        If covermetadata = True Then
                            ' Drops the first 14 characters and the last one. For a 20-character
                            ' piece, the result is the 5 characters at indexes 14 to 18. A piece
                            ' shorter than 15 characters throws, which ends the whole loop through
                            ' the inner Catch.
                            metaTitle = s.Substring(14, s.Length - 15)
                        Else
                            Me.M_Name.Text = s.Substring(14, s.Length - 15)
                            reviews.Enabled = True


                        End If
                    End If
                    If s.Contains("artistName") Then
                        ' Quotes and the key are removed, so "artistName":"Band" becomes Band.
                        s = Replace(s, ChrW(34), "")
                        s = Replace(s, "artistName:", "")
                        If covermetadata = True Then
                            metaArtist = s
                        Else
                            Me.M_Artist.Text = s

                        End If
                    End If
                    If s.Contains("releaseDate") Then
                        s = Replace(s, ChrW(34), "")
                        s = Replace(s, "releaseDate:", "")
                        Dim tokens As String()
                        ' Only the text before the first hyphen is kept, so a value that starts
                        ' with a year and a hyphen yields just that year.
                        tokens = Split(s, "-")
                        If covermetadata = True Then
                            metaYear = tokens(0)
                        Else
                            Me.M_Year.Text = tokens(0)
                        End If
                    End If



                    If s.Contains("primaryGenreName") Then
                        s = Replace(s, ChrW(34), "")
                        s = Replace(s, "primaryGenreName:", "")
                        If covermetadata = True Then
                            metaGenre = s
                        Else
                            Me.M_Genre.Text = s

                        End If
                    End If


                    If s.Contains("contentAdvisoryRating") Then
                        s = Replace(s, ChrW(34), "")
                        s = Replace(s, "contentAdvisoryRating:", "")
                        If covermetadata = True Then
                            metaRating = Trim(s)
                        Else
                            ' The rating is only held here. It reaches the comments when
                            ' longDescription is handled, so it appears only if its piece comes
                            ' before the description piece in contents.
                            Rating = Trim(s)

                        End If
                    End If

                    If covermetadata = False Then
                        If s.Contains("artworkUrl100") Then
                            s = Replace(s, ChrW(34), "")
                            s = Replace(s, "artworkUrl100:", "")
                        End If


                        If s.Contains("previewUrl") Then
                            s = Replace(s, ChrW(34), "")
                            s = Replace(s, "previewUrl:", "")
                            ' The link kept in previewlinkmedia is the one previewlink_trailer
                            ' later downloads. It is also placed on the clipboard.
                            previewlinkmedia = s
                            Clipboard.Clear()
                            Clipboard.SetText(s)
                        End If
                    End If
                    If s.Contains("longDescription") Then
                        Dim description As String = String.Empty
                        ' The comma split also cut the description wherever it had commas, so all
                        ' pieces from here to the end are joined back, without those commas. The
                        ' fields that follow it are trimmed off later at radioStationUrl.
                        For k = (p) To contents.Length - 1
                            description = description + contents(k)
                        Next
                        description = Replace(description, ChrW(34), "")
                        description = Replace(description, "longDescription:", "")
                        ' A space goes before each backslash so that every escape sequence starts
                        ' a token, and any token containing a backslash is then dropped. With the
                        ' text ab\ncd, the token \ncd is dropped and only " ab" remains, with a
                        ' leading space.
                        description = Replace(description, "\", " \")
                        Dim tokens As String()
                        tokens = Split(description, " ")
                        Dim unescaped As String = String.Empty
                        For b = 0 To tokens.Count - 1
                            If tokens(b).Contains("\") = False Then
                                unescaped += " " + tokens(b)
                            End If
                        Next


                        Dim printable As String = String.Empty
                        Dim Index As Integer
                        Index = InStr(unescaped, "radioStationUrl")
                        ' The text is cut at the first radioStationUrl, keeping that word's first
                        ' character; without one, the whole text is used. Only characters with
                        ' codes 32 to 127 survive.
                        If Index = 0 Then Index = Len(unescaped)
                        For i = 1 To Index

                            If Asc(Mid(unescaped, i, 1)) >= 32 And Asc(Mid(unescaped, i, 1)) <= 127 Then

                                printable = printable + Mid(unescaped, i, 1)
                            End If

                        Next i

                        If covermetadata = True Then

                            ' The regex removes everything between < and >, and the rating is put
                            ' before it in parentheses, as in "(PG)  " followed by the text.
                            metaComments = "(" + metaRating.Trim + ")  " + System.Text.RegularExpressions.Regex.Replace(printable, "<[^>]*>", "")
                        Else
                            Me.M_Comments.Text = "(" + Rating.Trim + ")  " + System.Text.RegularExpressions.Regex.Replace(printable, "<[^>]*>", "")

                        End If
                    End If

                Next
                ' In the cover path, only title, artist, year, comments and genre are filled. The
                ' runs of empty pipes keep them in the same 17-field slots that markmeta writes.
                If covermetadata = True Then
                    holdmeta.Add("MARK|" & selectname & "|" & metaTitle & "|" & metaArtist & "|" & metaYear & "||||||||" & metaComments & "|" & metaGenre & "|||||")
                Else
                    holdmeta.Add("MARK|" & selectname.ToString & "|" & Me.M_Name.Text & "|" & Me.M_Artist.Text & "|" & Me.M_Year.Text & "|" & Me.M_Album_Artist.Text & "|" & Me.M_Track1.Text & "|" & Me.M_Album.Text & "|" & Me.M_Disk1.Text & "|" & Me.M_Grouping.Text & "|" & Me.M_BPM.Text & "|" & Me.M_Composer.Text & "|" & Me.M_Comments.Text & "|" & Me.M_Genre.Text & "|" & Me.M_Show.Text & "|" & Me.M_SeasonNum.Text & "|" & Me.M_EpisodeID.Text & "|" & Me.M_EpisodeNum.Text & "|" & Me.M_Description.Text)


                End If
            Catch
            End Try
        Catch


        End Try

    End Sub
    ''' <summary>
    ''' Clicking a result thumbnail opens the trailer if a copy named after the title already
    ''' exists. Otherwise it starts a background download, unless the downloaded file already sits
    ''' at checkpath, in which case nothing happens.
    ''' </summary>
    Private Sub previewlink_trailer(ByVal sender As Object, ByVal e As System.EventArgs)
        TIprev = CType(sender, PictureBox).Name
        Dim checkpath As String = MovieTrailer + PreviewFileName(previewlinkmedia)
        Dim TrackName As String = M_Name.Text
        Dim nameconv As String = String.Empty
        ' Only characters with codes 65 to 122, other than 92, are kept: letters plus a few
        ' symbols, so "Up 2!" becomes Up. loadmedia builds the same name after downloading, which
        ' is how this check finds the renamed file.
        For i = 1 To TrackName.Length

            If Asc(Mid(TrackName, i, 1)) > 64 And Asc(Mid(TrackName, i, 1)) < 123 And Asc(Mid(TrackName, i, 1)) <> 92 Then

                nameconv = nameconv + Mid(TrackName, i, 1)
            End If
        Next
        If My.Computer.FileSystem.FileExists(MovieTrailer + nameconv + ".m4v") = True Then
            System.Diagnostics.Process.Start(MovieTrailer + nameconv + ".m4v")
        Else
            If My.Computer.FileSystem.FileExists(checkpath) = False Then


                Dim LabelDownload As New Label
                LabelDownload.Text = "Loading..."
                LabelDownload.BackColor = Color.Transparent
                LabelDownload.Location = New Point(29, 115)

                Dim myFont = New System.Drawing.Font("Sans Serif", 12, FontStyle.Italic)
                LabelDownload.Font = myFont
                LabelDownload.ForeColor = Color.Red
                ' The thumbnail whose Name equals TIprev gets the Loading label. Its index is kept
                ' in holdtrail for loadmedia and UpdateTrailerLabel, and a later click overwrites
                ' that field.
                For i = 0 To foundmov.Controls.Count - 1
                    If foundmov.Controls(i).Name = TIprev Then
                        foundmov.Controls(i).Controls.Add(LabelDownload)
                        holdtrail = i
                    End If

                Next

                Try
                    ' The worker gets the title and the link as they are now: it reads no control,
                    ' and a title clicked during the download changes neither.
                    Dim myState As String() = {TrackName, previewlinkmedia}

                    ' loadmedia runs on a pool thread. The array holds the title at index 0 and
                    ' the link at index 1.
                    ThreadPool.QueueUserWorkItem(AddressOf loadmedia, myState)
                    Thread.Sleep(50)
                Catch
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Downloads the preview into MovieTrailer under PreviewFileName of the link, the same path
    ''' previewlink_trailer checked, then renames it after the title and starts it. It runs on a
    ''' pool thread, so the final label reaches the form only through Invoke.
    ''' </summary>
    Public Sub loadmedia(ByVal myState As Object)
        Try

            Dim myWebClient As New WebClient


            Dim itunespathmedia As String = MovieTrailer + PreviewFileName(myState(1))
            myWebClient.DownloadFile(myState(1), itunespathmedia)
            myWebClient.Dispose()

            Dim TrackName As String = myState(0)
            Dim nameconv As String = String.Empty
            For i = 1 To TrackName.Length

                If Asc(Mid(TrackName, i, 1)) > 64 And Asc(Mid(TrackName, i, 1)) < 123 And Asc(Mid(TrackName, i, 1)) <> 92 Then

                    nameconv = nameconv + Mid(TrackName, i, 1)
                End If
            Next
            TrackName = nameconv
            Dim NewMediaExt As String
            Dim MediaFileName As String
            Dim MediaPath As String
            NewMediaExt = System.IO.Path.GetExtension(itunespathmedia)
            ' nameconv can hold no "/", so LastIndexOf gives -1 and the whole name is used. With
            ' the title Up and a downloaded .m4v, the new name is Up.m4v.
            MediaFileName = TrackName.Substring(TrackName.LastIndexOf("/") + 1, TrackName.Length - TrackName.LastIndexOf("/") - 1) & NewMediaExt

            MediaPath = System.IO.Path.GetDirectoryName(itunespathmedia)

            Try

                ' RenameFile takes only the new name, so the file stays in the same folder. If the
                ' rename fails, for example because that name exists or the title kept no letters,
                ' the Catch starts the file under its downloaded name instead.
                My.Computer.FileSystem.RenameFile(itunespathmedia, MediaFileName)
                GetPlayers(NewMediaExt)
                System.Diagnostics.Process.Start(MediaPath & "\" & MediaFileName)
            Catch
                GetPlayers(NewMediaExt)
                System.Diagnostics.Process.Start(itunespathmedia)

            End Try
        Catch

        End Try
        ' This runs after the outer Try whether or not the download and start succeeded.
        Dim LabelloadedAC As New Label
        LabelloadedAC.Text = "Loaded."
        LabelloadedAC.BackColor = Color.Transparent
        LabelloadedAC.Location = New Point(29, 125)

        Dim myFont = New System.Drawing.Font("Sans Serif", 12, FontStyle.Italic)
        LabelloadedAC.Font = myFont
        LabelloadedAC.ForeColor = Color.Green
        ' The label is created on the pool thread. UpdateTrailerLabel, run through Invoke on
        ' foundmov's thread, clears the thumbnail's controls, so Loaded replaces Loading.
        If foundmov.InvokeRequired = True Then
            Dim dUpdateTrailerLabel As New UpdateTrailerLabelDelegate(AddressOf UpdateTrailerLabel)


            foundmov.Invoke(dUpdateTrailerLabel, New Object() {LabelloadedAC})

        Else
            foundmov.Controls(holdtrail).Controls.Add(LabelloadedAC)

        End If
    End Sub
    Private Function PreviewFileName(ByVal link As String) As String
        Dim name As String = link.Substring(link.LastIndexOf("/") + 1)
        Dim cut As Integer = name.LastIndexOfAny(New Char() {"\"c, ":"c})
        If cut >= 0 Then name = name.Substring(cut + 1)
        ' A bare "." or ".." becomes empty, so the combined path is just the MovieTrailer folder.
        If name = "." OrElse name = ".." Then name = String.Empty
        Return name
    End Function
    Private Sub UpdateTrailerLabel(ByVal labelloaded As Label)
        foundmov.Controls(holdtrail).Controls.Clear()
        foundmov.Controls(holdtrail).Controls.Add(labelloaded)

    End Sub
    ''' <summary>
    ''' Fingerprints an audio file with fpcalc and looks up a title and artist name through the
    ''' AcoustID web service. It then passes them to xmlreadmore as a Last.fm track.getinfo query.
    ''' Every path returns Nothing, and any failure ends in the final Catch.
    ''' </summary>
    Function AcoustID(ByVal filepath)

        Try

            Dim proc As New Process
            With proc
                .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                .StartInfo.CreateNoWindow = True
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True

                .StartInfo.FileName = "fpcalc.exe"
                .StartInfo.Arguments = """" & filepath & """"
                .Start()
            End With
            ' Standard output is read to its end before WaitForExit, so the process cannot stall
            ' on a full output pipe while this waits.
            Dim result As String = proc.StandardOutput.ReadToEnd
            proc.WaitForExit()
            proc.Dispose()
            ' Output such as DURATION=215 followed by FINGERPRINT=abc splits, after Trim, into
            ' duration 215 and fingerprint abc. Without DURATION=, index 1 throws into the final
            ' Catch.
            Dim durationSplit As String() = Split(result, "DURATION=")

            Dim fingerprintSplit As String() = Split(durationSplit(1), "FINGERPRINT=")




            Dim request As WebRequest = WebRequest.Create("http://api.acoustid.org/v2/lookup?client=YOUR_ACOUSTID_CLIENT_KEY&meta=recordings+compress&format=xml&duration=" & fingerprintSplit(0).Trim & "&fingerprint=" & fingerprintSplit(1).Trim)
            Dim response As WebResponse = request.GetResponse()
            Dim dataStream As Stream = response.GetResponseStream()
            Dim encode As System.Text.Encoding = System.Text.Encoding.UTF8
            Dim reader As New StreamReader(dataStream, encode)
            Dim responseFromServer As String = reader.ReadToEnd()
            reader.Close()
            request.Abort()
            response.Close()

            ' Only the first title and name elements of the XML reply are read, by plain
            ' splitting. If a tag is missing, its end array stays Nothing, and using it later
            ' throws into the final Catch.
            Dim titleStart As String() = Split(responseFromServer, "<title>")
            Dim titleEnd As String()
            Try
                titleEnd = Split(titleStart(1), "</title>")
            Catch
            End Try
            Dim nameStart As String() = Split(responseFromServer, "<name>")
            Dim nameEnd As String()
            Try
                nameEnd = Split(nameStart(1), "</name>")
            Catch
            End Try

            ' With AutoAudio set, the match is stored, with quotes removed, in AA_AlbumArtist and
            ' AA_Name, and the form's fields are not touched.
            If AutoAudio = True And titleStart.Length > 1 Then
                Dim urlaudio1 As String = "http://ws.audioscrobbler.com/2.0/?method=track.getinfo&api_key=YOUR_LASTFM_API_KEY&artist=" & HttpUtility.UrlEncode(Replace(nameEnd(0), ChrW(34), "")) & "&track=" & HttpUtility.UrlEncode(Replace(titleEnd(0), ChrW(34), "")) & "&autocorrect=1"
                AA_AlbumArtist = Replace(nameEnd(0), ChrW(34), "")
                AA_Name = Replace(titleEnd(0), ChrW(34), "")
                xmlreadmore(urlaudio1)
                Return Nothing
            Else
                If titleStart.Length > 1 Then
                    ' When AudioID is False, the current results and fields are cleared and
                    ' refilled with the match, and thumb_artwork searches for "artist title.mp3".
                    If AudioID = False Then
                        foundmov.Controls.Clear()
                        clearfields()
                        M_Album_Artist.Text = nameEnd(0)
                        M_Name.Text = titleEnd(0)
                    End If
                    Dim urlaudio As String = "http://ws.audioscrobbler.com/2.0/?method=track.getinfo&api_key=YOUR_LASTFM_API_KEY&artist=" & HttpUtility.UrlEncode(Replace(nameEnd(0), ChrW(34), "")) & "&track=" & HttpUtility.UrlEncode(Replace(titleEnd(0), ChrW(34), "")) & "&autocorrect=1"
                    If AudioID = False Then
                        Dim searchname As String = nameEnd(0) + " " + titleEnd(0) + ".mp3"
                        thumb_artwork(searchname)
                    End If
                    xmlreadmore(urlaudio)

                End If
                Return Nothing
            End If


        Catch
            Return Nothing
        End Try
    End Function

End Class
