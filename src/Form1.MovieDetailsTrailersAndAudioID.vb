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

    Sub AutoListMetaData(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            clearfields()
            BTN_MARK1.Enabled = True

            If covermetadata = False Then
                TI = CType(sender, PictureBox).Name
            End If
            Dim contents As String() = Nothing
            For i As Integer = 0 To contentshold.Length - 1
                If InStr(contentshold(i), TI) > 0 Then
                    contents = Split(contentshold(i), ",")
                End If
            Next
            Dim Rating As String = String.Empty
            Dim M_Album As String = String.Empty
            Dim M_Artist As String = String.Empty
            Dim M_Year As String = String.Empty
            Dim M_Genre As String = String.Empty
            Dim M_Rating As String = String.Empty
            Dim M_Comments As String = String.Empty
            Try

                For p As Integer = 0 To contents.Length - 1
                    Dim s As String = contents(p)


                    If s.Contains("trackName") Then

                        If covermetadata = True Then
                            M_Album = s.Substring(CInt(14), CInt(s.Length - 15))
                        Else
                            Me.M_Name.Text = s.Substring(CInt(14), CInt(s.Length - 15))
                            reviews.Enabled = True


                        End If
                    End If
                    If s.Contains("artistName") Then
                        s = Replace(s, ChrW(34), "")
                        s = Replace(s, "artistName:", "")
                        If covermetadata = True Then
                            M_Artist = s.ToString
                        Else
                            Me.M_Artist.Text = s.ToString

                        End If
                    End If
                    If s.Contains("releaseDate") Then
                        s = Replace(s, ChrW(34), "")
                        s = Replace(s, "releaseDate:", "")
                        Dim tokens As String()
                        tokens = Split(s, "-")
                        If covermetadata = True Then
                            M_Year = tokens(0).ToString
                        Else
                            Me.M_Year.Text = tokens(0).ToString
                        End If
                    End If



                    If s.Contains("primaryGenreName") Then
                        s = Replace(s, ChrW(34), "")
                        s = Replace(s, "primaryGenreName:", "")
                        If covermetadata = True Then
                            M_Genre = s.ToString
                        Else
                            Me.M_Genre.Text = s.ToString

                        End If
                    End If


                    If s.Contains("contentAdvisoryRating") Then
                        s = Replace(s, ChrW(34), "")
                        s = Replace(s, "contentAdvisoryRating:", "")
                        If covermetadata = True Then
                            M_Rating = Trim(s.ToString)
                        Else
                            Rating = Trim(s.ToString)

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
                            previewlinkmedia = s.ToString
                            Clipboard.Clear()
                            Clipboard.SetText(s.ToString)
                        End If
                    End If
                    If s.Contains("longDescription") Then
                        Dim StrXMl As String = String.Empty
                        For k = (p) To contents.Length - 1
                            StrXMl = StrXMl + contents(k)
                        Next
                        StrXMl = Replace(StrXMl, ChrW(34), "")
                        StrXMl = Replace(StrXMl, "longDescription:", "")
                        StrXMl = Replace(StrXMl, "\", " \")
                        Dim tokens As String()
                        tokens = Split(StrXMl, " ")
                        Dim StrXMl2 As String = String.Empty
                        For b = 0 To tokens.Count - 1
                            If tokens(b).Contains("\") = False Then
                                StrXMl2 += " " + tokens(b)
                            End If
                        Next


                        Dim StrXMl1 As String = String.Empty
                        Dim Index As Integer
                        Index = InStr(StrXMl2, "radioStationUrl")
                        If Index = 0 Then Index = Len(StrXMl2)
                        For i = 1 To Index

                            If Asc(Mid(StrXMl2, i, 1)) >= 32 And Asc(Mid(StrXMl2, i, 1)) <= 127 Then

                                StrXMl1 = StrXMl1 + Mid(StrXMl2, i, 1)
                            End If

                        Next i

                        If covermetadata = True Then

                            Dim M_Comments1 As String = "(" + CStr(M_Rating.Trim) + ")  " + System.Text.RegularExpressions.Regex.Replace(CStr(StrXMl1), "<[^>]*>", "")
                            M_Comments = M_Comments1
                        Else
                            Dim M_Comments1 As String = "(" + CStr(Rating.Trim) + ")  " + System.Text.RegularExpressions.Regex.Replace(CStr(StrXMl1), "<[^>]*>", "")
                            Me.M_Comments.Text = M_Comments1

                        End If
                    End If

                Next
                If covermetadata = True Then
                    holdmeta.Add("MARK|" & selectname.ToString & "|" & M_Album & "|" & M_Artist & "|" & M_Year & "||||||||" & M_Comments & "|" & M_Genre & "|||||")
                Else
                    holdmeta.Add("MARK|" & selectname.ToString & "|" & Me.M_Name.Text & "|" & Me.M_Artist.Text & "|" & Me.M_Year.Text & "|" & Me.M_Album_Artist.Text & "|" & Me.M_Track1.Text & "|" & Me.M_Album.Text & "|" & Me.M_Disk1.Text & "|" & Me.M_Grouping.Text & "|" & Me.M_BPM.Text & "|" & Me.M_Composer.Text & "|" & Me.M_Comments.Text & "|" & Me.M_Genre.Text & "|" & Me.M_Show.Text & "|" & Me.M_SeasonNum.Text & "|" & Me.M_EpisodeID.Text & "|" & Me.M_EpisodeNum.Text & "|" & Me.M_Description.Text)


                End If
            Catch
            End Try
        Catch


        End Try

    End Sub
    Private Sub previewlink_trailer(ByVal sender As Object, ByVal e As System.EventArgs)
        TIprev = CType(sender, PictureBox).Name
        Dim checkpath As String = MovieTrailer + PreviewFileName(previewlinkmedia)
        Dim TrackName As String = M_Name.Text
        Dim nameconv As String = String.Empty
        For i = 1 To CStr(TrackName).Length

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
                LabelDownload.Location = New Point(CType(29, Integer), CInt(115))

                Dim myFont = New System.Drawing.Font("Sans Serif", 12, FontStyle.Italic)
                LabelDownload.Font = myFont
                LabelDownload.ForeColor = Color.Red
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

                    ThreadPool.QueueUserWorkItem(AddressOf loadmedia, myState)
                    Thread.Sleep(50)
                Catch
                End Try
            End If
        End If

    End Sub
    Public Sub loadmedia(ByVal myState As Object)
        Try

            Dim myWebClient As New WebClient


            Dim itunespathmedia As String = MovieTrailer + PreviewFileName(myState(1))
            myWebClient.DownloadFile(myState(1), itunespathmedia)
            myWebClient.Dispose()

            Dim TrackName As String = myState(0)
            Dim nameconv As String = String.Empty
            For i = 1 To CStr(TrackName).Length

                If Asc(Mid(TrackName, i, 1)) > 64 And Asc(Mid(TrackName, i, 1)) < 123 And Asc(Mid(TrackName, i, 1)) <> 92 Then

                    nameconv = nameconv + Mid(TrackName, i, 1)
                End If
            Next
            TrackName = nameconv
            Dim NewMediaExt As String
            Dim MediaFileName As String
            Dim MediaPath As String
            NewMediaExt = System.IO.Path.GetExtension(itunespathmedia)
            MediaFileName = TrackName.Substring(CInt(TrackName.LastIndexOf("/") + 1), CInt(TrackName.Length - TrackName.LastIndexOf("/") - 1)) & NewMediaExt

            MediaPath = System.IO.Path.GetDirectoryName(itunespathmedia)

            Try

                My.Computer.FileSystem.RenameFile(itunespathmedia, MediaFileName)
                GetPlayers(NewMediaExt)
                System.Diagnostics.Process.Start(MediaPath & "\" & MediaFileName)
            Catch
                GetPlayers(NewMediaExt)
                System.Diagnostics.Process.Start(itunespathmedia)

            End Try
        Catch

        End Try
        Dim LabelloadedAC As New Label
        LabelloadedAC.Text = "Loaded."
        LabelloadedAC.BackColor = Color.Transparent
        LabelloadedAC.Location = New Point(CType(29, Integer), CInt(125))

        Dim myFont = New System.Drawing.Font("Sans Serif", 12, FontStyle.Italic)
        LabelloadedAC.Font = myFont
        LabelloadedAC.ForeColor = Color.Green
        If foundmov.InvokeRequired = True Then
            Dim dUpdateLabel2 As New UpdateLabelDelegate2(AddressOf Updatelabel2)


            foundmov.Invoke(dUpdateLabel2, New Object() {LabelloadedAC})

        Else
            foundmov.Controls(holdtrail).Controls.Add(LabelloadedAC)

        End If
    End Sub
    Private Function PreviewFileName(ByVal link As String) As String
        Dim name As String = link.Substring(link.LastIndexOf("/") + 1)
        Dim cut As Integer = name.LastIndexOfAny(New Char() {"\"c, ":"c})
        If cut >= 0 Then name = name.Substring(cut + 1)
        If name = "." OrElse name = ".." Then name = String.Empty
        Return name
    End Function
    Private Sub Updatelabel2(ByVal labelloaded As Label)
        foundmov.Controls(holdtrail).Controls.Clear()
        foundmov.Controls(holdtrail).Controls.Add(labelloaded)

    End Sub
    Function AcoustID(ByVal filepath)

        Try

            Dim cmd As String = "fpcalc.exe"
            Dim proc As New Process
            With proc
                .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                .StartInfo.CreateNoWindow = True
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True

                .StartInfo.FileName = cmd
                .StartInfo.Arguments = """" & filepath & """"
                .Start()
            End With
            Dim result As String = proc.StandardOutput.ReadToEnd
            proc.WaitForExit()
            proc.Dispose()
            Dim tokens1 As String() = Split(result, "DURATION=")

            Dim tokens As String() = Split(tokens1(1), "FINGERPRINT=")




            Dim request As WebRequest = WebRequest.Create("http://api.acoustid.org/v2/lookup?client=YOUR_ACOUSTID_CLIENT_KEY&meta=recordings+compress&format=xml&duration=" & tokens(0).Trim & "&fingerprint=" & tokens(1).Trim)
            Dim response As WebResponse = request.GetResponse()
            Dim dataStream As Stream = response.GetResponseStream()
            Dim encode As System.Text.Encoding = System.Text.Encoding.UTF8
            Dim reader As New StreamReader(dataStream, encode)
            Dim responseFromServer As String = reader.ReadToEnd()
            reader.Close()
            request.Abort()
            response.Close()

            Dim tokens2 As String() = Split(responseFromServer, "<title>")
            Dim tokens10 As String()
            Try
                tokens10 = Split(tokens2(1), "</title>")
            Catch
            End Try
            Dim tokens3 As String() = Split(responseFromServer, "<name>")
            Dim tokens20 As String()
            Try
                tokens20 = Split(tokens3(1), "</name>")
            Catch
            End Try

            If AutoAudio = True And tokens2.Length > 1 Then
                Dim urlaudio1 As String = "http://ws.audioscrobbler.com/2.0/?method=track.getinfo&api_key=YOUR_LASTFM_API_KEY&artist=" & HttpUtility.UrlEncode(Replace(tokens20(0), ChrW(34), "")) & "&track=" & HttpUtility.UrlEncode(Replace(tokens10(0), ChrW(34), "")) & "&autocorrect=1"
                AA_AlbumArtist = Replace(tokens20(0), ChrW(34), "")
                AA_Name = Replace(tokens10(0), ChrW(34), "")
                xmlreadmore(urlaudio1)
                Return Nothing
            Else
                If tokens2.Length > 1 Then
                    If AudioID = False Then
                        foundmov.Controls.Clear()
                        clearfields()
                        M_Album_Artist.Text = tokens20(0).ToString()
                        M_Name.Text = tokens10(0).ToString()
                    End If
                    Dim urlaudio As String = "http://ws.audioscrobbler.com/2.0/?method=track.getinfo&api_key=YOUR_LASTFM_API_KEY&artist=" & HttpUtility.UrlEncode(Replace(tokens20(0), ChrW(34), "")) & "&track=" & HttpUtility.UrlEncode(Replace(tokens10(0), ChrW(34), "")) & "&autocorrect=1"
                    If AudioID = False Then
                        Dim mes As String = tokens20(0) + " " + tokens10(0) + ".mp3"
                        thumb_artwork(mes)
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
