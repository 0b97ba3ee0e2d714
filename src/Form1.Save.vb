' Saves cover art and tag edits for a batch of music files, then starts a background worker. SAVE
' first walks holdart, whose entries pair a picture source with a music path. For each it fetches
' or finds the picture; MP3 files get their ID3v2.3 picture and any matching holdmeta tags
' rewritten on a temp copy, which then replaces the original, and other types get a command line
' of artwork and tag options queued in processarray. Each holdmeta entry used there is removed, so
' the second pass over holdmeta handles only files that got tag edits without new art, in the same
' two ways. killjob can stop either pass; if it stays clear, BackgroundWorker1 is started at the
' end, otherwise killjob is reset.
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Net
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports edtftpnet
Imports Microsoft.WindowsAPICodePack.Shell
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Web
Imports skincrafter_.net2._0_vs2008
Imports HundredMilesSoftware.UltraID3Lib
Imports System.Collections.Generic
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entries are split on "|" and read by fixed index: holdart as picture then music path,
    ''' holdmeta with the path at index 1 after "MARK". The non-MP3 branches read up to index 18
    ''' outside any Try, so a shorter holdmeta entry throws out of SAVE.
    ''' </summary>
    Sub SAVE()
        ' Counts holdart items from 1 for the display; after the increment it is also the 0-based
        ' index of the next item.
        Dim xout As Integer
        ' Cleared first so only this run's command lines are queued.
        processarray.Clear()
        stopworking = True
        Dim writing As String = String.Empty
        For Each item In holdart
            resetstats()
            xout = xout + 1
            Dim hold() As String = Split(CStr(item), "|")
            Dim webClient As New System.Net.WebClient
            tempimageloc = temploc & hold(0).Substring(hold(0).LastIndexOf("/") + 1, hold(0).Length - hold(0).LastIndexOf("/") - 1)

            Try
                ' Any failure, whether a bad address, a network error or a bad target path, falls
                ' back to hold(0) as a local file, and to blank.jpg in appstart if that file does
                ' not exist.
                webClient.DownloadFile(Trim(hold(0)), tempimageloc)
                webClient.Dispose()

            Catch ex As Exception
                webClient.Dispose()
                tempimageloc = hold(0)
                If FileIO.FileSystem.FileExists(hold(0)) = False Then
                    tempimageloc = IO.Path.Combine(appstart, "blank.jpg")
                End If

            End Try

            ' LastIndexOf is 0-based and Mid is 1-based, so +2 lands on the first character after
            ' the last dot. "song.mp3" and "song.MP3" give "mp3".
            Select Case Mid(hold(1), hold(1).LastIndexOf(".") + 2, 3).ToLower
                Case "mp3"
                    If livestatus.Visible = False Then livestatus.Visible = True

                    ShowCurrentPicture(tempimageloc)
                    currentpic.ImageLocation = tempimageloc
                    ' The file name is the text after the last backslash, or the whole path if
                    ' there is none.
                    mfilename.Text = hold(1).Substring(hold(1).LastIndexOf("\") + 1, hold(1).Length - hold(1).LastIndexOf("\") - 1)
                    ' A single item shows "1 of 1"; otherwise xout, already incremented and so
                    ' 1-based, is shown against the total.
                    If holdart.Count - 1 = 0 Then
                        countdown.Text = "1 of 1"
                    Else
                        countdown.Text = xout & " of " & holdart.Count
                    End If

                    wmetadata.Text = ""
                    wartwork.Text = "Yes"
                    Try

                        ' Indexing with xout gives the next item; past the end Item throws and the
                        ' Catch shows "Last Item.".
                        upnext.Text = holdart.Item(xout).Substring(holdart.Item(xout).LastIndexOf("\") + 1, holdart.Item(xout).Length - holdart.Item(xout).LastIndexOf("\") - 1)
                    Catch
                        upnext.Text = "Last Item."
                    End Try

                    Try
                        ' Tags are edited on a copy in temploc, so the original is untouched until
                        ' the swap below. If the copy or read fails, the message is shown and the
                        ' steps below still run on whatever Musicinfo holds.
                        FileIO.FileSystem.CopyFile(hold(1), temploc & FileIO.FileSystem.GetName(hold(1)), True)
                        Musicinfo.Read(temploc & FileIO.FileSystem.GetName(hold(1)))

                    Catch ex As Exception
                        MsgBox("Following Error for file : " & hold(1) & " IS " & ex.Message & ", please correct.  Continuing", vbExclamation, "Read Error")
                    End Try

                    ' Backward, so that removing a frame skips none.
                    For i = Musicinfo.ID3v23Tag.Frames.Count - 1 To 0 Step -1
                        Try
                            ' A frame that fails to be checked or removed is skipped silently.
                            If Musicinfo.ID3v23Tag.Frames.Item(i).FrameType = FrameTypes.PictureFrame Then Musicinfo.ID3v23Tag.Frames.RemoveAt(i)
                        Catch

                        End Try
                    Next
                    Dim pictureFrame23 As ID3PictureFrame

                    pictureFrame23 = New ID3PictureFrame

                    Dim theimage As Image

                    ' Image.FromFile keeps the file open until theimage is disposed after the
                    ' write below.
                    theimage = Image.FromFile(tempimageloc)

                    With pictureFrame23
                        .Picture = theimage
                        .Type = 0
                        .Description = "http://www.tagvendor.example"
                        .TextEncodingType = TextEncodingTypes.UTF16
                    End With

                    Musicinfo.ID3v23Tag.Frames.Add(pictureFrame23)
                    ' The picture frames now in the tag are gathered and set back as its whole
                    ' picture-frame set.
                    m_PictureFrames = Musicinfo.ID3v23Tag.Frames.GetFrames(MultipleInstanceFrameTypes.PictureFrame)
                    Musicinfo.ID3v23Tag.Frames.ReplaceFrames(m_PictureFrames, FrameTypes.PictureFrame)
                    Dim Writemeta As Integer = 0

                    For meta = 0 To holdmeta.Count - 1
                        ' Only the first holdmeta entry containing "MARK|" followed by this path
                        ' is applied.
                        If holdmeta.item(meta).contains("MARK|" & hold(1)) Then
                            wmetadata.Text = "Yes"
                            Dim metahold() As String = Split(holdmeta(meta), "|")

                            With Musicinfo.ID3v23Tag
                                .WriteFlag = True
                                ' Album text goes through GetCustomEncodedText with code pages
                                ' 1257 and 28591; the other fields are set as plain trimmed
                                ' strings.
                                .Album = UltraID3.GetCustomEncodedText(metahold(7).Trim, System.Text.Encoding.GetEncoding(1257), System.Text.Encoding.GetEncoding(28591))
                                .Artist() = metahold(3).Trim
                                .Comments() = metahold(12).Trim
                                .Genre() = metahold(13).Trim
                                .Title() = metahold(2).Trim
                                Try
                                    If metahold(6) <> "" Then
                                        ' "3 of 12" splits on "of" into "3 " and " 12", which
                                        ' convert to TrackNum 3 and TrackCount 12. Text that does
                                        ' not convert throws into the empty Catch, keeping any
                                        ' value already set.
                                        If InStr(metahold(6), "of") > 0 Then
                                            Dim trackinfo() As String = Split(metahold(6), "of")
                                            .TrackNum() = trackinfo(0)
                                            .TrackCount() = trackinfo(1)
                                        Else
                                            .TrackNum = CShort(metahold(6))
                                        End If
                                    End If
                                Catch

                                End Try


                                Try
                                    If metahold(4) <> "" Then
                                        .Year() = metahold(4)
                                    End If
                                Catch

                                End Try
                            End With
                            ' Removing the entry keeps the second pass from editing this file
                            ' again. Exit For must follow, since the loop bound was fixed at the
                            ' start and the removal shifts later entries down.
                            holdmeta.RemoveAt(meta)
                            Try
                                ' Writes the temp copy read above, not the original.
                                Musicinfo.Write()
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.Critical, "Write Error")
                            End Try
                            Writemeta = 1
                            Exit For
                        End If
                    Next

                    Try
                        ' Writemeta is 1 only when the metadata branch already wrote, so the tag
                        ' is written once either way.
                        If Writemeta = 0 Then
                            Musicinfo.Write()
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "Write Error")
                    End Try
                    ' The picture is written, so its file is let go.
                    theimage.Dispose()

                    Dim guidname As String = Guid.NewGuid.ToString

                    ' RenameFile takes only a new name, so the GUID file's full path is rebuilt in
                    ' hold(1)'s folder for the delete and the rollback.
                    Dim renamed As String = IO.Path.Combine(IO.Path.GetDirectoryName(hold(1)), guidname + ".mp3")
                    Try

                        ' The original is renamed to a GUID name before the edited copy takes its
                        ' path. If the copy back fails, the Catch gives the original its name back.
                        FileIO.FileSystem.RenameFile(hold(1), guidname + ".mp3")

                        FileIO.FileSystem.CopyFile(temploc & FileIO.FileSystem.GetName(hold(1)), hold(1), True)

                        ' The renamed original, in the folder of hold(1), is deleted.
                        FileIO.FileSystem.DeleteFile(renamed, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    Catch ex As Exception
                        ' Rolls back only when the original path is empty and the GUID file still
                        ' exists, as when the rename worked but the copy failed. If only the
                        ' delete failed, hold(1) exists and the GUID file is left in place.
                        If FileIO.FileSystem.FileExists(hold(1)) = False And FileIO.FileSystem.FileExists(renamed) Then
                            FileIO.FileSystem.RenameFile(renamed, FileIO.FileSystem.GetName(hold(1)))
                        End If
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "Write Error")
                    End Try

                Case Else

                    ' A non-MP3 file gets a command line that starts with its quoted path.
                    writing = QuoteArg(hold(1))

                    ' REMOVE_ALL comes before the new --artwork, so existing art is cleared and
                    ' the downloaded or fallback picture added.
                    writing = writing & " --artwork REMOVE_ALL"
                    writing = writing & " --artwork " & QuoteArg(tempimageloc)

                    For meta = 0 To holdmeta.Count - 1
                        If holdmeta.item(meta).contains("MARK|" & hold(1)) Then
                            Dim metahold() As String = Split(holdmeta(meta), "|")

                            If metahold(2) <> "" Then
                                writing = writing & " --title " & QuoteArg(metahold(2).Trim)
                            End If

                            If metahold(3) <> "" Then
                                writing = writing & " --artist " & QuoteArg(metahold(3).Trim)

                            End If
                            If metahold(4) <> "" Then
                                writing = writing & " --year " & QuoteArg(metahold(4).Trim)

                            End If
                            If metahold(5) <> "" Then
                                writing = writing & " --albumArtist " & QuoteArg(metahold(5).Trim)

                            End If
                            If metahold(6) <> "" Then
                                Try
                                    If (InStr(metahold(6), "of")) > 0 Then
                                        Dim cut() As String = Split(metahold(6), "of")
                                        ' "1 of 2" becomes "1/2"; a value without "of" is passed
                                        ' trimmed as it is.
                                        writing = writing & " --tracknum " & QuoteArg(cut(0).Trim & "/" & cut(1).Trim)


                                    Else
                                        writing = writing & " --tracknum " & QuoteArg(metahold(6).Trim)
                                    End If
                                Catch

                                End Try
                            End If
                            If metahold(7) <> "" Then
                                writing = writing & " --album " & QuoteArg(metahold(7).Trim)

                            End If
                            If metahold(8) <> "" Then
                                Try
                                    If (InStr(metahold(8), "of")) > 0 Then
                                        Dim cut() As String = Split(metahold(8), "of")
                                        writing = writing & " --disk " & QuoteArg(cut(0).Trim & "/" & cut(1).Trim)

                                    Else
                                        writing = writing & " --disk " & QuoteArg(metahold(8).Trim)
                                    End If
                                Catch

                                End Try
                            End If
                            If metahold(9) <> "" Then
                                ' Fields 9 to 18 are passed untrimmed, unlike fields 2 to 8.
                                writing = writing & " --grouping " & QuoteArg(metahold(9))

                            End If
                            If metahold(10) <> "" Then
                                writing = writing & " --bpm " & QuoteArg(metahold(10))

                            End If
                            If metahold(11) <> "" Then
                                writing = writing & " --composer " & QuoteArg(metahold(11))

                            End If
                            If metahold(12) <> "" Then
                                writing = writing & " --comment " & QuoteArg(metahold(12))

                            End If
                            If metahold(13) <> "" Then
                                writing = writing & " --genre " & QuoteArg(metahold(13))

                            End If
                            If metahold(14) <> "" Then
                                writing = writing & " --TVShowName " & QuoteArg(metahold(14))

                            End If
                            If metahold(15) <> "" Then
                                writing = writing & " --TVSeasonNum " & QuoteArg(metahold(15))

                            End If
                            If metahold(16) <> "" Then
                                writing = writing & " --TVEpisode " & QuoteArg(metahold(16))

                            End If
                            If metahold(17) <> "" Then
                                writing = writing & " --TVEpisodeNum " & QuoteArg(metahold(17))

                            End If
                            If metahold(18) <> "" Then
                                writing = writing & " --description " & QuoteArg(metahold(18))

                            End If
                            ' Same as the MP3 branch: the entry is removed and the loop left at
                            ' once because its indexes are now stale.
                            holdmeta.RemoveAt(meta)
                            Exit For
                        End If
                    Next

                    ' --overWrite ends every command line.
                    writing = writing & " --overWrite"

                    ' Only queued here; nothing is run in SAVE.
                    processarray.Add(writing)

            End Select
            writing = ""
            ' killjob is checked after each item, so the current file is finished before the pass
            ' stops.
            If killjob = True Then Exit For
        Next

        'end of artwork part

        If holdmeta.Count > 0 'trimmed list now process metadata
            ' By now holdmeta holds only entries that no holdart item matched.
            For meta = 0 To holdmeta.Count - 1
                resetstats()

                ' Entries without "MARK|" are skipped without a status update.
                If holdmeta.item(meta).contains("MARK|") Then
                    If livestatus.Visible = False Then livestatus.Visible = True
                    ' Checked before each marked entry, so a stop leaves the rest unprocessed and
                    ' no worker is started.
                    If killjob = True Then Exit For
                    'Write as normal first, plus other changes
                    Dim hold() As String = Split(holdmeta(meta), "|")
                    Dim filecase As String = Mid(hold(1), hold(1).LastIndexOf(".") + 2, 3).ToLower

                    Select Case filecase
                        Case "mp3"
                            ' No picture is shown, since this pass changes tags only.
                            currentpic.ImageLocation = ""
                            mfilename.Text = hold(1).Substring(hold(1).LastIndexOf("\") + 1, hold(1).Length - hold(1).LastIndexOf("\") - 1)
                            ' meta is 0-based, so the display count is meta + 1.
                            If holdmeta.Count - 1 = 0 Then
                                countdown.Text = meta + 1 & " of 1"
                            Else
                                countdown.Text = meta + 1 & " of " & holdmeta.Count
                            End If


                            wmetadata.Text = "Yes"
                            wartwork.Text = "No"
                            Try

                                ' meta + 1 is the next entry; past the end Item throws and "Last
                                ' Item." is shown. The text shown is everything after the last
                                ' backslash in the whole entry.
                                upnext.Text = holdmeta.Item(meta + 1).Substring(holdmeta.Item(meta + 1).LastIndexOf("\") + 1, holdmeta.Item(meta + 1).Length - holdmeta.Item(meta + 1).LastIndexOf("\") - 1)
                            Catch
                                upnext.Text = "Last Item."
                            End Try

                            ' This pass reads and writes the original file in place, with no temp
                            ' copy or swap. A Read failure here is not caught and leaves SAVE.
                            Musicinfo.Read(hold(1))
                            With Musicinfo.ID3v23Tag
                                .WriteFlag = True
                                .Album = UltraID3.GetCustomEncodedText(hold(7).Trim, System.Text.Encoding.GetEncoding(1257), System.Text.Encoding.GetEncoding(28591))
                                .Artist() = hold(3).Trim
                                .Comments() = hold(12).Trim
                                .Genre() = hold(13).Trim
                                .Title() = hold(2).Trim
                                Try
                                    If hold(6) <> "" Then
                                        If InStr(hold(6), "of") > 0 Then
                                            Dim trackinfo() As String = Split(hold(6), "of")
                                            .TrackNum() = trackinfo(0)
                                            .TrackCount() = trackinfo(1)
                                        Else
                                            .TrackNum = CShort(hold(6))
                                        End If
                                    End If
                                Catch

                                End Try

                                Try
                                    If hold(4) <> "" Then
                                        ' Year is converted with CShort here, while the first pass
                                        ' assigns the string; text that does not convert throws
                                        ' into the empty Catch.
                                        .Year = CShort(hold(4))
                                    End If
                                Catch

                                End Try
                            End With

                            Try
                                Musicinfo.Write()
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.Critical, "Write Error")
                            End Try


                        Case Else


                            ' Same field layout as hold; the command line is built as in the first
                            ' pass, minus the artwork options.
                            Dim hold2() As String = Split(holdmeta(meta), "|")
                            writing = QuoteArg(hold2(1))
                            If hold2(2) <> "" Then
                                writing = writing & " --title " & QuoteArg(hold2(2).Trim)
                            End If

                            If hold2(3) <> "" Then
                                writing = writing & " --artist " & QuoteArg(hold2(3).Trim)

                            End If
                            If hold2(4) <> "" Then
                                writing = writing & " --year " & QuoteArg(hold2(4).Trim)

                            End If
                            If hold2(5) <> "" Then
                                writing = writing & " --albumArtist " & QuoteArg(hold2(5).Trim)

                            End If
                            If hold2(6) <> "" Then
                                Try
                                    If (InStr(hold2(6), "of")) > 0 Then
                                        Dim cut() As String = Split(hold2(6), "of")
                                        writing = writing & " --tracknum " & QuoteArg(cut(0).Trim & "/" & cut(1).Trim)


                                    Else
                                        writing = writing & " --tracknum " & QuoteArg(hold2(6).Trim)
                                    End If
                                Catch

                                End Try
                            End If
                            If hold2(7) <> "" Then
                                writing = writing & " --album " & QuoteArg(hold2(7).Trim)

                            End If
                            If hold2(8) <> "" Then

                                Try
                                    If (InStr(hold2(8), "of")) > 0 Then
                                        Dim cut() As String = Split(hold2(8), "of")
                                        writing = writing & " --disk " & QuoteArg(cut(0).Trim & "/" & cut(1).Trim)


                                    Else
                                        writing = writing & " --disk " & QuoteArg(hold2(8).Trim)
                                    End If
                                Catch

                                End Try
                            End If
                            If hold2(9) <> "" Then
                                writing = writing & " --grouping " & QuoteArg(hold2(9))

                            End If
                            If hold2(10) <> "" Then
                                writing = writing & " --bpm " & QuoteArg(hold2(10))

                            End If
                            If hold2(11) <> "" Then
                                writing = writing & " --composer " & QuoteArg(hold2(11))

                            End If
                            If hold2(12) <> "" Then
                                writing = writing & " --comment " & QuoteArg(hold2(12))

                            End If
                            If hold2(13) <> "" Then
                                writing = writing & " --genre " & QuoteArg(hold2(13))

                            End If
                            If hold2(14) <> "" Then
                                writing = writing & " --TVShowName " & QuoteArg(hold2(14))

                            End If
                            If hold2(15) <> "" Then
                                writing = writing & " --TVSeasonNum " & QuoteArg(hold2(15))

                            End If
                            If hold2(16) <> "" Then
                                writing = writing & " --TVEpisode " & QuoteArg(hold2(16))

                            End If
                            If hold2(17) <> "" Then
                                writing = writing & " --TVEpisodeNum " & QuoteArg(hold2(17))

                            End If
                            If hold2(18) <> "" Then
                                writing = writing & " --description " & QuoteArg(hold2(18))

                            End If
                            writing = writing & " --overWrite"
                            ' Queued like the first pass's lines, to be run after SAVE.
                            processarray.Add(writing)

                    End Select
                    writing = ""
                    ' Hidden after each entry; the next marked entry shows it again.
                    livestatus.Visible = False
                End If

            Next meta
        End If
        ' The worker starts only when no stop was requested during either pass.
        If killjob = False Then
            Label21.Visible = False
            livestatus.Visible = True
            ProgressBar.Maximum = 0
            PTimer.Enabled = True
            ' RunWorkerAsync throws InvalidOperationException if BackgroundWorker1 is still busy.
            BackgroundWorker1.RunWorkerAsync()

        Else
            ' Cleared so the next SAVE is not stopped at once.
            killjob = False
        End If

    End Sub

    ''' <summary>
    ''' Shows a picture file in the progress panel. It is read from the file's bytes, so the file is
    ''' not held open, and the picture it replaces is released (but not the box's shared loading or
    ''' error picture).
    ''' </summary>
    Private Sub ShowCurrentPicture(ByVal picturefile As String)
        ' Only a picture this method created is disposed; the box's InitialImage and ErrorImage
        ' stay valid for later loads.
        If currentpic.Image IsNot Nothing AndAlso currentpic.Image IsNot currentpic.InitialImage AndAlso currentpic.Image IsNot currentpic.ErrorImage Then currentpic.Image.Dispose()
        ' A Bitmap needs its stream open for its whole life, so the MemoryStream is left
        ' undisposed here, and the file itself is closed once its bytes are read.
        currentpic.Image = New Bitmap(New MemoryStream(File.ReadAllBytes(picturefile)))
    End Sub

    ''' <summary>
    ''' Quotes one value as a single Windows command-line argument. Backslashes stay literal unless
    ''' they come before a quote: before an inner quote n backslashes become 2n+1, and before the
    ''' closing quote they are doubled. Examples: say "hi" becomes "say \"hi\"", C:\dir\ becomes
    ''' "C:\dir\\", and an empty value becomes "".
    ''' </summary>
    Private Shared Function QuoteArg(ByVal value As String) As String
        Dim sb As New StringBuilder()
        Dim backslashes As Integer = 0
        sb.Append(Chr(34))
        For Each c As Char In value
            If c = "\"c Then
                ' Backslashes are held back until the next character shows whether they must be
                ' doubled.
                backslashes += 1
            ElseIf c = Chr(34) Then
                ' For a\"b the one pending backslash is written as three, followed by the quote,
                ' so the parser reads a literal backslash and a literal quote.
                sb.Append("\"c, backslashes * 2 + 1)
                sb.Append(c)
                backslashes = 0
            Else
                ' Before any other character the held backslashes are written unchanged, so C:\dir
                ' keeps its single backslash.
                sb.Append("\"c, backslashes)
                sb.Append(c)
                backslashes = 0
            End If
        Next
        ' Trailing backslashes are doubled so the closing quote is not read as an escaped quote.
        sb.Append("\"c, backslashes * 2)
        sb.Append(Chr(34))
        Return sb.ToString()
    End Function

End Class
