' Runs queued tagging jobs through an external command-line tagger on a background worker, and
' looks up movie titles through a web search to show cover thumbnails. BackgroundWorker1_DoWork
' walks processarray, where each entry is one argument string whose "--" pieces it inspects. It
' sends status as ControlWithText, ControlWithDisplay, ControlWithValue or ControlWithTimer
' objects, which BackgroundWorker1_ProgressChanged applies on the UI thread. While the tagger
' runs, PTimer_Tick compares the size of the tagger's temp file with currentfilesize to drive the
' progress bar, and cleanslate resets shared lists and flags once the worker completes.
' GetAppleJSON, queued from namelookup_Click, splits the search reply by hand and adds one
' reflected poster per result to foundmov.
Imports UltraID3Lib
Imports System.Management
Imports System.IO
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'used for tooltip thumbnail preview support
    'used to abort process

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The worker is taken from sender so every report goes through the object that raised
        ' DoWork.
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        ' Each entry's first "--" piece is the quoted path of the file to tag.
        For x As Integer = 0 To processarray.Count - 1
            ' Any failure within one entry is swallowed here, so for example a missing registry
            ' key skips that entry and the loop moves on to the next.
            Try
                'clean up old status
                Dim mycount As Integer
                Dim tagsplit() As String

                Dim registrycheck As RegistryKey
                Dim output As String

                Dim tagInfo As FileInfo
                'debug time and day count
                mycount = 0
                ' The counter is read through a read-only key, raised by one, and written back
                ' through a second, writable open, so it grows by one for every entry reached.
                registrycheck = Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False)
                mycount = CInt(registrycheck.GetValue("DayCount"))
                mycount = mycount + 1
                registrycheck.Close()
                registrycheck = Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", True)
                registrycheck.SetValue("DayCount", mycount)
                registrycheck.Close()

                ' Once the counter passes maxdaycount while nag is set, the whole job stops before
                ' this entry is tagged.
                If mycount > maxdaycount And nag = True Then
                    worker.ReportProgress(70, New ControlWithText(upnext, "DEMO LIMIT REACHED ABORTING JOB..."))
                    Exit For
                End If
                ' Status labels are blanked first, so values from the previous entry don't linger
                ' while this one is prepared.
                worker.ReportProgress(10, New ControlWithText(countdown, ""))
                worker.ReportProgress(20, New ControlWithText(mfilename, ""))
                worker.ReportProgress(30, New ControlWithText(wmetadata, ""))
                worker.ReportProgress(50, New ControlWithText(wartwork, ""))
                ' Controls are changed on the UI thread, which owns them.
                Invoke(New MethodInvoker(Sub() currentpic.ImageLocation = ""))
                ' A single entry shows "1 of 1"; otherwise, for example, the third of five entries
                ' shows "3 of 5".
                If (processarray.Count - 1 = 0) Then
                    worker.ReportProgress(10, New ControlWithText(countdown, CStr(x + 1) & " of 1"))
                Else
                    worker.ReportProgress(10, New ControlWithText(countdown, CStr(x + 1) & " of " & CStr(processarray.Count)))
                End If

                tagsplit = Split(processarray(x), "--")
                output = String.Empty
                ' Shows only the text after the last backslash, with quotes removed:
                ' "C:\Movies\film.mp4" shows film.mp4.
                worker.ReportProgress(20, New ControlWithText(mfilename, Replace(tagsplit(0).Substring(tagsplit(0).LastIndexOf("\") + 1, (tagsplit(0).Length) - tagsplit(0).LastIndexOf("\") - 1), """", "")))
                ' Exactly four pieces shows "No", more than four shows "Yes", and fewer than four
                ' leaves the label blank.
                If tagsplit.Length = 4 Then
                    worker.ReportProgress(30, New ControlWithText(wmetadata, "No"))
                End If
                If tagsplit.Length > 4 Then
                    worker.ReportProgress(40, New ControlWithText(wmetadata, "Yes"))
                End If
                If InStr(processarray(x), "--artwork") > 0 Then
                    ' The artwork path is read from the third piece after dropping its first 8
                    ' characters and any quotes and outer spaces.
                    output = Replace(tagsplit(2).Substring(8, tagsplit(2).Length - 8), """", "").Trim
                    ' ShowCurrentPicture goes through Invoke because it sets a control owned by
                    ' the UI thread.
                    Invoke(New MethodInvoker(Sub() ShowCurrentPicture(output)))
                    worker.ReportProgress(50, New ControlWithText(wartwork, "Yes"))
                Else
                    worker.ReportProgress(50, New ControlWithText(wartwork, "No"))
                End If
                ' Looks ahead for the "up next" label; on the last entry processarray(x + 1) is
                ' out of range and the Catch shows "Last Item." instead.
                Try
                    Dim comin() As String
                    comin = Split(processarray(x + 1), "--")
                    worker.ReportProgress(60, New ControlWithText(upnext, Replace(comin(0).Substring(comin(0).LastIndexOf("\") + 1, (comin(0).Length) - comin(0).LastIndexOf("\") - 1), """", "")))
                Catch ex As Exception
                    worker.ReportProgress(60, New ControlWithText(upnext, "Last Item."))
                End Try

                ' killjob is set by btncancel_Click and checked once per entry before the tagger
                ' starts, so an item already being tagged finishes first; the flag is reset so the
                ' next job isn't cancelled.
                If killjob = True Then
                    worker.ReportProgress(70, New ControlWithText(upnext, "Aborting job..."))
                    killjob = False
                    Exit For
                End If
                ' currentfilesize and progressfile are shared with PTimer_Tick, which measures the
                ' temp file against them.
                tagInfo = New FileInfo(Replace(tagsplit(0), """", "").Trim)
                currentfilesize = CULng(tagInfo.Length)
                progressfile = Replace(tagsplit(0), """", "").Trim
                ' Files above 2,000,000,000 bytes get a bar maximum of 100 and the wait notice,
                ' which keeps Maximum inside Integer range; smaller files use their byte count as
                ' the maximum.
                If Val(currentfilesize) > 2000000000 Then
                    worker.ReportProgress(80, New ControlWithDisplay(plswait, True))
                    worker.ReportProgress(25, New ControlWithValue(ProgressBar, CULng(100)))
                Else
                    worker.ReportProgress(80, New ControlWithDisplay(plswait, False))
                    worker.ReportProgress(25, New ControlWithValue(ProgressBar, CULng(currentfilesize)))
                End If
                Try

                    ' The tagger runs hidden; all of its standard output is read before
                    ' WaitForExit, so the child can't stall on a full output pipe.
                    Dim atomicparslyprocess As New Process
                    With atomicparslyprocess
                        .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        .StartInfo.CreateNoWindow = True
                        .StartInfo.UseShellExecute = False
                        .StartInfo.RedirectStandardOutput = True
                        .StartInfo.FileName = "atomicparsley.exe"
                        .StartInfo.Arguments = processarray(x)
                        .Start()
                    End With
                    output = atomicparslyprocess.StandardOutput.ReadToEnd
                    atomicparslyprocess.WaitForExit()
                    atomicparslyprocess.Dispose()

                    If InStr(output, "100%") > 0 Then
                    End If

                Catch
                End Try
            Catch : End Try


        Next
        ' Reached however the loop ends; livestatus is hidden and PTimer stopped through progress
        ' reports, so both changes happen on the UI thread.
        worker.ReportProgress(80, New ControlWithDisplay(livestatus, False))
        'make sure timer is shut down
        worker.ReportProgress(90, New ControlWithTimer(PTimer, False))
        Try
            BackgroundWorker1.CancelAsync()
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread; the type of UserState decides which control changes, and the
    ''' percentage argument is never read. ControlWithValue sets the bar's Maximum only, while
    ''' PTimer_Tick sets its Value.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        If TypeOf e.UserState Is ControlWithText Then
            Dim textupdate As ControlWithText = CType(e.UserState, ControlWithText)
            textupdate.Target.Text = textupdate.Text
        End If
        If TypeOf e.UserState Is ControlWithDisplay Then
            Dim displayupdate As ControlWithDisplay = CType(e.UserState, ControlWithDisplay)
            displayupdate.Target.Visible = displayupdate.onoff
        End If
        If TypeOf e.UserState Is ControlWithTimer Then
            Dim timerupdate As ControlWithTimer = CType(e.UserState, ControlWithTimer)
            timerupdate.runtimer.Enabled = timerupdate.enabled
        End If
        If TypeOf e.UserState Is ControlWithValue Then
            Dim valueupdate As ControlWithValue = CType(e.UserState, ControlWithValue)
            valueupdate.Target.Maximum = valueupdate.intval
        End If
    End Sub
    ''' <summary>
    ''' Fires after DoWork returns, whether the job finished, was cancelled or hit the limit.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        cleanslate()
    End Sub
    ''' <summary>
    ''' Re-enables the menu item when BackgroundWorker3 has finished.
    ''' </summary>
    Private Sub BackgroundWorker3_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker3.RunWorkerCompleted
        ToolStripMenuItem2.Enabled = True
    End Sub
    ''' <summary>
    ''' Clears the art, metadata and job lists and the stopworking flag so a new job starts empty,
    ''' stops the timer, then reloads thumbnails.
    ''' </summary>
    Sub cleanslate()
        BTN_MARK1.Enabled = True
        ToolStripMenuItem2.Enabled = True
        plswait.Visible = False
        holdart.Clear()
        holdmeta.Clear()
        processarray.Clear()
        stopworking = False
        Try
            thumb_pic.Controls.Clear()
        Catch : End Try
        Try
            PTimer.Enabled = False
            BackgroundWorker1.CancelAsync()
        Catch : End Try
        ' Draws a white border over each thumbnail in FL, last child first; a failure on one
        ' control is skipped, and addborder is cleared afterwards anyway.
        For x = FL.Controls.Count - 1 To 0 Step -1
            Try
                addborder.Remove(x)
                Dim r As Rectangle
                r = CType(FL.Controls.Item(x), PictureBox).ClientRectangle
                r.Inflate(0, 0)
                Using g As Graphics = CType(FL.Controls.Item(x), PictureBox).CreateGraphics()
                    ControlPaint.DrawBorder(g, r, Color.White, ButtonBorderStyle.Solid)
                End Using
            Catch : End Try
        Next
        addborder.Clear()
        ' A bulk job reloads with "BULK" and 5 and clears BulkTempHold; otherwise coverover picks
        ' 4, leaving the menu item disabled, or 1 for selectedpath.
        If bulk = False Then
            'load cover art into program
            If coverover = True Then
                thumb_load(selectedpath, "M", 4)
                ToolStripMenuItem2.Enabled = False
                coverover = False

            Else
                'first time process new cover
                thumb_load(selectedpath, "M", 1)
            End If
        Else
            bulk = False
            thumb_load("BULK", "M", 5)
            BulkTempHold.Clear()
            ToolStripMenuItem2.Enabled = False
            coverover = False
        End If
    End Sub
    'used to update the progress bar on main form
    Private Sub PTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PTimer.Tick
        ' Looks in progressfile's folder for any file whose name contains the base name plus
        ' "-temp-": "film.mp4" gives the marker "film-temp-".
        Dim tempmarker As String = String.Empty
        Dim folderfiles As ArrayList
        Dim basename As String = String.Empty
        Dim folder As String
        ' If the base name can't be cut at a dot, the timer is switched off, though this tick
        ' still carries on with the full file name.
        Try
            basename = System.IO.Path.GetFileName(progressfile)
            basename = basename.Substring(0, basename.LastIndexOf("."))
        Catch
            PTimer.Enabled = False
        End Try
        tempmarker = basename & "-temp-"
        folder = FileIO.FileSystem.GetParentPath(progressfile)
        folderfiles = New ArrayList(Directory.GetFiles(folder))
        folderfiles.Sort()
        For Each element As Object In folderfiles
            If InStr(element, tempmarker) > 0 Then
                Dim tagInfo As FileInfo
                tagInfo = New FileInfo(element)
                Try
                    ' Percent is temp size over original size. Example: 500,000,000 written of
                    ' 1,000,000,000 shows 50%. The bar shows the same share of its maximum, and is
                    ' full once the temp file is as large as the original.
                    Me.ProgressBar.Value = CInt(Math.Min(tagInfo.Length / currentfilesize, 1) * Me.ProgressBar.Maximum)
                    If Val(currentfilesize) > 2000000000 Then
                        ' Percent is temp length over original length times 100: 250,000,000 of
                        ' 1,000,000,000 shows 25%.
                        Dim percent As ULong = CULng(((tagInfo.Length / currentfilesize) * 100))
                        lblpercent.Text = CStr(percent) & "%"
                    Else
                        Dim percent As ULong = CULng(((tagInfo.Length / currentfilesize) * 100))
                        lblpercent.Text = CStr(percent) & "%"
                    End If
                    ' While a temp file exists, the status panel stays in front and the menu item
                    ' stays disabled.
                    livestatus.BringToFront()
                    ToolStripMenuItem2.Enabled = False
                Catch : End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only raises flags; the worker acts on killjob before it starts the next entry.
    ''' </summary>
    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        Label21.Visible = True
        killjob = True
    End Sub
    ''' <summary>
    ''' Clears old results and stores the title in LookupName, which GetAppleJSON reads on a
    ''' thread-pool thread so the form stays responsive.
    ''' </summary>
    Private Sub namelookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles namelookup.Click
        foundmov.Controls.Clear()
        BTN_MARK1.Enabled = True

        LookupName = M_Name.Text

        clearfields()
        Try
            System.Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf GetAppleJSON), "Archivist")
            System.Threading.Thread.Sleep(50)
        Catch : End Try
    End Sub
    Private Sub M_Name_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Name.TextChanged
        BTN_MARK1.Enabled = True
        If M_Name.Text <> "" Then
            reviews.Enabled = True
        Else
            reviews.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Treats each piece between "}" characters as one result and each comma-separated piece as one
    ''' field; a field whose text holds a comma is cut at it.
    ''' </summary>
    Sub GetAppleJSON()
        previewlinkmedia = ""
        contents.Clear()
        Dim theload As Label
        Dim strURL As String = String.Empty
        ' The title is URL-encoded, so spaces become "+" and "&", "#" or "+" stay part of the term.
        strURL = "https://itunes.apple.com/search?term=" & System.Web.HttpUtility.UrlEncode(LookupName) & "&entity=movie"
        Dim html As String = String.Empty
        Try

            Dim objWebRequest As Net.WebRequest
            Dim objWebResponse As Net.WebResponse
            Dim objStream As IO.Stream
            Dim objStreamReader As IO.StreamReader
            Dim encode As System.Text.Encoding

            objWebRequest = Net.WebRequest.Create(strURL)
            objWebResponse = objWebRequest.GetResponse
            objStream = objWebResponse.GetResponseStream
            ' The search answers in UTF-8.
            encode = System.Text.Encoding.UTF8
            objStreamReader = New IO.StreamReader(objStream, encode)
            html = objStreamReader.ReadToEnd
            objStreamReader.Close()
            objWebRequest.Abort()
            objWebResponse.Close()
        Catch ex As Exception
            ' On failure the message is shown and html stays empty, so the loop below adds
            ' nothing.
            MsgBox(ex.Message)
        End Try

        contentshold = Split(html, "}")
        theload = New Label()
        Dim font2 As New System.Drawing.Font("Sans Serif", 8, FontStyle.Bold)
        theload.Font = font2
        theload.ForeColor = Color.Black
        For Each result As String In contentshold
            Dim mycontents() As String = Split(result, ",")
            Dim trackname As String = String.Empty
            Dim releasedate As String = String.Empty
            Dim genre As String = String.Empty
            Dim artworkurl As String = String.Empty
            Dim rating As String = String.Empty

            For Each value As String In mycontents
                If value.Contains("trackId") Then
                    ' TI keeps the latest trackId and is paired with the next trackName, so a name
                    ' is stored with the id seen before it.
                    TI = value.Substring(11, value.Length - 11)
                End If
                If value.Contains("trackName") Then
                    ' Drops the first 14 characters and the final one to leave the bare title.
                    trackname = value.Substring(14, value.Length - 15)
                    contents.Add(trackname & "|" & TI)
                End If
                If value.Contains("releaseDate") Then
                    value = Replace(value, """", "")
                    value = Replace(value, "releaseDate:", "")
                    ' Only the year is kept: "2010-07-16T07:00:00Z" gives 2010.
                    Dim tok() As String = Split(value, "-")
                    releasedate = tok(0)
                End If
                If value.Contains("primaryGenreName") Then
                    value = Replace(value, """", "")
                    value = Replace(value, "primaryGenreName:", "")
                    genre = value
                End If
                If value.Contains("contentAdvisoryRating") Then
                    value = Replace(value, """", "")
                    value = Replace(value, "contentAdvisoryRating:", "")
                    rating = Trim(value)
                End If
                If value.Contains("artworkUrl100") Then
                    value = Replace(value, """", "")
                    value = Replace(value, "artworkUrl100:", "")
                    artworkurl = Trim(value)
                End If
            Next
            ' With covermetadata set, AutoListMetaData runs after the first result and the loop
            ' exits without adding thumbnails.
            If covermetadata = True Then
                Call AutoListMetaData(Nothing, Nothing)
            End If
            If covermetadata = False Then
                Try
                    Dim picturetry As New PictureBox
                    ' Downloads the artwork, adds a reflection and names the box after TI so its
                    ' click handlers can tell which title was picked; a result without a usable
                    ' URL is skipped silently.
                    picturetry.Image = DrawReflection(New Bitmap(New System.IO.MemoryStream(New System.Net.WebClient().DownloadData(artworkurl))), Color.Black)

                    picturetry.Name = TI
                    picturetry.SizeMode = PictureBoxSizeMode.Zoom
                    picturetry.Size = New Size(150, 200)
                    thumb_tip.SetToolTip(picturetry, "Title : " & trackname & " - " & rating & vbLf & "Released : " & releasedate & vbLf & "Genre : " & genre & vbLf & vbLf & "-Click for MetaData Info" & vbLf & vbLf & "-Double Click for Trailer" & vbLf & vbLf & "-Right Click for Trailer Players")
                    AddHandler picturetry.Click, AddressOf AutoListMetaData
                    AddHandler picturetry.DoubleClick, AddressOf previewlink_trailer
                    ' Running on a pool thread, InvokeRequired is true, so the box is added
                    ' through updateinternetmetadata on the UI thread.
                    If foundmov.InvokeRequired Then
                        Dim d2 As New UpdatePictureBoxMetaData(AddressOf updateinternetmetadata)
                        foundmov.Invoke(d2, New Object() {picturetry})
                    Else
                        foundmov.Controls.Add(picturetry)
                    End If
                Catch : End Try
            End If
            If covermetadata = True Then
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Target of the marshalled delegate, so it always runs on the thread that owns foundmov.
    ''' </summary>
    Public Sub updateinternetmetadata(ByVal image As PictureBox)
        foundmov.Controls.Add(image)
    End Sub
    ''' <summary>
    ''' Opens the review site's search for the raw title in the default browser; an empty title only
    ''' disables the button.
    ''' </summary>
    Private Sub reviews_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reviews.Click
        If M_Name.Text <> "" Then
            Process.Start(" http://www.rottentomatoes.com/search/?search=" & M_Name.Text)
        Else
            reviews.Enabled = False
        End If
    End Sub

End Class
