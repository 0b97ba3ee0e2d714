' Builds a list of media files from a folder tree, a stored file list or the bulk-hold collection,
' chosen by listmediatype, and sorts it by file name. For each file with a listed extension,
' Lthumb adds an initial-letter header and a reflected shell thumbnail to FL, going through Invoke
' when called off the UI thread. Thumb_Click shows the chosen file's large image in thumb_pic,
' taken either from the shell or by downloading a cover recorded in holdart as "link|path". It
' then refills the fields and, for non-audio files, queues GetAppleJSON with the name minus its
' extension. A menu item sets pause, which Lthumb checks after each thumbnail; double-click opens
' the file and another item saves thumb_pic as a JPEG.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Net.Sockets
Imports System.Collections
Imports System.EventArgs
Imports System.Drawing
Imports System.Web.UI.Page
Imports System.Web.HttpUtility
Imports System.Text.RegularExpressions
Imports UltraID3Lib
Imports System.Threading
Imports Microsoft.WindowsAPICodePack
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.Net

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    'Capture Thumbnails from the Movies
    Public Sub Lthumb()

        ' Any failure outside the per-file handler, such as a missing dirthm folder or a
        ' non-string entry met by Cast, ends the whole pass silently.
        Try

            Dim mediaFiles As New ArrayList


            'Adds Folder or Single Files depending on menu selection main Form
            Dim ln As String
            ' Takes the files directly in dirthm plus those one level down, because GetFiles
            ' without a search option lists only the top level. For example dirthm\a.mp4 and
            ' dirthm\Sub\b.mp4 are taken, but dirthm\Sub\Deep\c.mp4 is not.
            If listmediatype = 1 Then
                mediaFiles.AddRange(Directory.GetFiles(dirthm))
                For Each ln In Directory.GetDirectories(dirthm)

                    mediaFiles.AddRange(Directory.GetFiles(ln))

                Next


            End If

            ' AddRange copies directfileFL in one call, so it has to be a collection.
            If listmediatype = 2 Then
                mediaFiles.AddRange(directfileFL)

            End If

            'Files collected for bulk processing
            If listmediatype = 5 Then
                ' Bulk entries are copied one at a time.
                For x As Integer = 0 To BulkTempHold.Count - 1
                    mediaFiles.Add(BulkTempHold(x))
                Next

            End If

            'Sort the list by file name, the name the letter headers below are taken from
            mediaFiles = New ArrayList(mediaFiles.Cast(Of String).OrderBy(Function(f) Path.GetFileName(f)).ToArray())

            Dim ic As Integer = 0
            ' Starts empty so the first file always gets a header.
            Dim lastletter As String = String.Empty

            'Update UI about Thumbnail generation
            For Each F In mediaFiles
                ' A failure on one file skips only that file, and the loop carries on.
                Try

                    ' Lowercased so ".MP4" matches the list below.
                    Dim ext As String = FileIO.FileSystem.GetFileInfo(F).Extension.ToLower

                    If ext = ".mp4" Or ext = ".m4v" Or ext = ".mp3" Or ext = ".m4a" Or ext = ".m4b" Or ext = ".m4p" Or _
                  ext = ".mpg" Or ext = ".mpeg" Or ext = ".mp1" Or ext = ".mp2" Or ext = ".m1v" Or ext = ".m1a" Or ext = ".m2a" Or ext = ".mpa" Or _
                  ext = ".mpv" Or ext = ".m4p" Then
                        Dim pic As New PictureBox
                        Dim lab As New Label
                        Dim fn As Font
                        fn = New Font("Sans Serif", 16, FontStyle.Italic)
                        lab.Font = fn
                        lab.AutoSize = True
                        lab.ForeColor = Color.Black

                        'Name and Sort Movies
                        Dim letter As String

                        ' Sorting by file name puts files with the same first letter next to each
                        ' other, so each letter gets one header. For "alpha.mp4", "Beta.mp4",
                        ' "bravo.mp4" this gives "- A -" then "- B -", because the first character
                        ' is uppercased before the compare.
                        letter = System.IO.Path.GetFileName(F)
                        letter = letter.Substring(0, 1).ToUpper


                        If lastletter <> letter Then
                            lab.Text = "- " & letter & " -"

                            ' Controls can only be added on the UI thread, so off-thread calls
                            ' hand the label to Updatelabel.
                            If FL.InvokeRequired Then
                                Dim mydele As New UpdateLabelDelegate(AddressOf Updatelabel)
                                FL.Invoke(mydele, New Object() {lab})

                            Else

                                FL.Controls.Add(lab)

                            End If

                            lastletter = letter

                        End If

                        ' The Using block disposes the ShellFile once the bitmap has been drawn.
                        Dim filePath As ShellFile = ShellFile.FromFilePath(F)

                        Using (filePath)

                            Dim ShortName As String = Path.GetFileName(F)

                            pic.SizeMode = PictureBoxSizeMode.AutoSize

                            'Draw Reflection of image 
                            pic.Image = DrawReflection(filePath.Thumbnail.MediumBitmap, Color.White)

                            ' The full path is kept in Name, and Thumb_DoubleClick and Thumb_Click
                            ' read it back from the sender.
                            pic.Name = F
                            ' GetMediaInfo is called twice per file while the tooltip is built,
                            ' once for each labelled value.
                            thumb_tip.SetToolTip(pic, ShortName & vbLf & "Size: " & GetMediaInfo(CType(F, String), 1) & _
                                                 vbLf & "Duration: " & GetMediaInfo(CType(F, String), 27) & vbLf & vbLf & _
                                                 "-Double Click to Play" & vbLf & vbLf & "-Right Click for More...")

                            AddHandler pic.DoubleClick, AddressOf Thumb_DoubleClick
                            AddHandler pic.Click, AddressOf Thumb_Click

                            ic = ic + 1

                            ' In normal mode a disabled, checked radio button marks only the files
                            ' that already have a holdart entry. In bulk mode every thumbnail gets
                            ' a checkbox, pre-checked when sizethm is "MB".
                            If bulk = False Then

                                'Add a Rad button to the cover to select
                                Dim rd As New RadioButton

                                'Sets Cover that was selected earlier
                                For Each near As Object In holdart
                                    Dim namelook() As String
                                    ' Entries are split on "|" and the path is at index 1. An
                                    ' entry with no "|" throws here and drops this file's
                                    ' thumbnail through the per-file Catch.
                                    namelook = Split(CType(near, String), "|")

                                    If namelook(1) = F Then

                                        rd.Checked = True
                                        rd.Enabled = False
                                        rd.BackColor = Color.Transparent
                                        rd.Location = New Point(5, 0)
                                        pic.Controls.Add(rd)

                                    End If

                                Next
                            Else
                                Dim cb As New CheckBox
                                If sizethm = "MB" Then
                                    cb.Checked = True
                                End If
                                cb.BackColor = Color.Transparent
                                cb.Location = New Point(5, 0)
                                cb.Size = New System.Drawing.Size(15, 15)
                                pic.Controls.Add(cb)

                            End If

                            'Cross thread Thumbnails back to the Form
                            If FL.InvokeRequired Then
                                ' Invoke blocks until the UI thread has added pic, so thumbnails
                                ' appear in list order.
                                Dim myDelegate As New UpdatePictureBoxDelegate(AddressOf UpdatePictureBox)
                                FL.Invoke(myDelegate, New Object() {pic})

                            Else

                                FL.Controls.Add(pic)

                            End If

                        End Using

                        ' Checked only after a thumbnail is added. It is reset so the next run
                        ' starts fresh, and the remaining files are skipped.
                        If pause = True Then
                            pause = False

                            Return
                        End If

                    Else
                        ' Files with other extensions get no thumbnail; only this flag records
                        ' them.
                        convertad = True
                    End If

                Catch
                End Try

            Next

        Catch

        End Try

    End Sub

    'Pause the Generation of Movies on the Panel
    Private Sub StopLoadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopLoadToolStripMenuItem.Click
        ' Takes effect only when Lthumb finishes its current file.
        pause = True
    End Sub

    Private Sub Thumb_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' While stopworking is set, double-clicks do nothing.
        If stopworking = False Then
            Try

                ' Opens the path stored in Name with its associated program; any failure is
                ' swallowed.
                Process.Start(CType(sender, PictureBox).Name)

            Catch
            End Try

        End If

    End Sub

    Private Sub SaveImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveImageToolStripMenuItem.Click

        Dim FD As New SaveFileDialog
        FD.Filter = "JPG files (*.jpg)|*.jpg"

        ' Closing the dialog with Cancel writes nothing.
        If FD.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            Try

                ' Written as a JPEG, as the filter offers. With no image loaded, the error is
                ' swallowed.
                thumb_pic.Image.Save(FD.FileName, ImageFormat.Jpeg)

            Catch
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Shows the clicked thumbnail's file in thumb_pic. A saved cover is downloaded from the link
    ''' in holdart; otherwise the shell's extra-large thumbnail is used. Fields are then refilled
    ''' through populatedata, and a name lookup is queued for non-audio files.
    ''' </summary>
    Private Sub Thumb_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If stopworking = False Then
            ' Results and fields from the previous selection are cleared first.
            foundmov.Controls.Clear()
            clearfields()
            namelookup.Enabled = True

            ' selectname holds the clicked file's path and is used for every step below.
            selectname = CType(sender, PictureBox).Name
            Dim found As Boolean = False
            Dim tlink As String = ""
            Dim c As Integer = 0

            ' The first holdart entry whose path matches wins, and its link (index 0) goes into
            ' tlink.
            For c = 0 To holdart.Count - 1 'found the artwork from a past selection?

                Dim splitImage() As String = Split(holdart(c), "|")

                If splitImage(1) = selectname Then

                    found = True
                    tlink = splitImage(0)
                    Exit For

                End If

            Next

            If found = False Then 'no artwork assigned

                Try
                    'Gets the Thumbnail Picture for the Thumb_pic from a Movie File 
                    Dim filePath As ShellFile = ShellFile.FromFilePath(selectname)
                    Using (filePath)

                        thumb_tip.SetToolTip(thumb_pic, selectname)

                        thumb_pic.Image = filePath.Thumbnail.ExtraLargeBitmap
                        thumb_pic.SizeMode = PictureBoxSizeMode.Zoom


                        ' The extension decides, in any case. Audio files get no name lookup, only
                        ' a reflected copy in foundmov that opens the suggestions.
                        If LCase(selectname).EndsWith(".mp3") Or LCase(selectname).EndsWith(".m4a") Then
                            'If image was a mp3 reset back to an image
                            namelookup.Enabled = False
                            'Add it back
                            Dim pic1 As New PictureBox
                            ' Audio files also get a reflected copy in foundmov, wired to
                            ' Image_Thumb_Click instead of a web lookup.
                            pic1.Image = DrawReflection(filePath.Thumbnail.ExtraLargeBitmap, Color.Black)
                            pic1.Name = selectname
                            pic1.SizeMode = PictureBoxSizeMode.Zoom
                            pic1.Size = New System.Drawing.Size(150, 200)
                            thumb_tip.SetToolTip(pic1, "Click to get Suggested Image and Metadata")

                            'Pointer to associate the name with the click
                            AddHandler pic1.Click, AddressOf Image_Thumb_Click
                            If foundmov.InvokeRequired Then
                                Dim my2Delegate As New UpdatePictureBoxMetaData(AddressOf updateinternetmetadata)
                                foundmov.Invoke(my2Delegate, New Object() {pic1})
                            Else

                                foundmov.Controls.Add(pic1)

                            End If 'Updates the GUI after returning the value



                        End If

                        ' Removes any checkbox a previous selection left on thumb_pic.
                        Try
                            thumb_pic.Controls.Clear()
                        Catch
                        End Try

                    End Using

                Catch
                End Try

                ' Called after the image is set, on both the audio and the video path.
                thumb_artwork("")


            Else 'if found is True - selected cover image

                ' A saved cover exists for an audio file, so it is downloaded, shown in thumb_pic
                ' and added to foundmov.
                If LCase(selectname).EndsWith(".mp3") Or LCase(selectname).EndsWith(".m4a") Then

                    Try

                        namelookup.Enabled = False

                        Dim inetpic As New PictureBox

                        Dim wc1 As New WebClient
                        ' DownloadData fetches the whole image from tlink synchronously before
                        ' anything is drawn.
                        Dim bytes1() As Byte = wc1.DownloadData(tlink)
                        wc1.Dispose()
                        ' The streams stay open because a Bitmap built from a stream needs it for
                        ' as long as the Bitmap lives; each Bitmap reads a stream of its own.
                        Dim ms1 As New MemoryStream(bytes1)
                        ' This and the thumb_pic bitmap are each built from their own stream over
                        ' the same bytes.
                        inetpic.Image = DrawReflection(New Bitmap(ms1), Color.Black)
                        inetpic.Name = selectname
                        inetpic.SizeMode = PictureBoxSizeMode.Zoom
                        inetpic.Size = New System.Drawing.Size(150, 200)

                        thumb_tip.SetToolTip(inetpic, "Click to Select this or Other Images and Metadata")
                        thumb_pic.Image = New Bitmap(New MemoryStream(bytes1))
                        thumb_pic.SizeMode = PictureBoxSizeMode.Zoom

                        ' The checked box shows that the saved cover is in use; clicking it calls
                        ' add_webimage.
                        Dim cb As New CheckBox
                        cb.Checked = True
                        cb.BackColor = Color.Transparent
                        cb.Location = New Point(10, 5)
                        cb.Size = New System.Drawing.Size(15, 15)
                        thumb_pic.Controls.Add(cb)

                        AddHandler cb.Click, AddressOf add_webimage
                        AddHandler inetpic.Click, AddressOf Image_Thumb_Click

                        If foundmov.InvokeRequired Then
                            Dim my2Delegate As New UpdatePictureBoxMetaData(AddressOf updateinternetmetadata)
                            foundmov.Invoke(my2Delegate, New Object() {inetpic})
                        Else

                            foundmov.Controls.Add(inetpic)

                        End If 'Updates the GUI after returning the value

                        thumb_artwork("")

                    Catch

                        ' If mp3 has a large image some times won't come back, so load the orginal
                        thumb_pic.Controls.Clear()
                        ' Falls back to the shell thumbnail when the download or decode fails,
                        ' after removing partly added controls.
                        foundmov.Controls.Clear()
                        clearfields()

                        Dim filePath As ShellFile = ShellFile.FromFilePath(selectname)
                        Using (filePath)

                            thumb_tip.SetToolTip(thumb_pic, selectname)
                            thumb_pic.Image = filePath.Thumbnail.ExtraLargeBitmap
                            thumb_pic.SizeMode = PictureBoxSizeMode.Zoom

                        End Using

                    End Try

                Else ' cover image not mp3 format

                    ' A saved cover for a video file is shown only in thumb_pic, with a checkbox,
                    ' and no foundmov entry.
                    Try

                        thumb_pic.Controls.Clear()
                        namelookup.Enabled = True
                        thumb_tip.SetToolTip(thumb_pic, "-Right Click to Save this image to file.")

                        Dim wc As New WebClient
                        Dim bytes() As Byte = wc.DownloadData(tlink)
                        wc.Dispose()
                        Dim ms As New MemoryStream(bytes)

                        thumb_pic.Image = New Bitmap(ms)
                        thumb_pic.SizeMode = PictureBoxSizeMode.Zoom

                        Dim cb As New CheckBox
                        cb.Checked = True
                        cb.BackColor = Color.Transparent
                        cb.Location = New Point(10, 5)
                        cb.Size = New System.Drawing.Size(15, 15)
                        thumb_pic.Controls.Add(cb)

                        AddHandler cb.Click, AddressOf add_webimage

                        'Trying to add the metadata tags to the existing Web suggested image
                        thumb_artwork("")

                    Catch
                    End Try

                End If

            End If

            ' Runs after every branch, so the fields always reflect selectname.
            clearfields()
            populatedata(selectname)

            ' Audio files end here; only videos get a web name lookup.
            If LCase(selectname).EndsWith(".mp3") Or LCase(selectname).EndsWith(".m4a") Then
                Return
            End If

            'Set the Name to be used when performing a Web Lookup 
            LookupName = System.IO.Path.GetFileName(selectname)
            ' Cuts at the last dot, so "C:\m\The.Movie.mp4" gives "The.Movie". Thumb_Click is
            ' wired only to thumbnails of files with a listed extension, so a dot is always there.
            LookupName = LookupName.Substring(0, LookupName.LastIndexOf("."))

            ' Clears foundmov before the lookup is queued.
            foundmov.Controls.Clear()

            ' GetAppleJSON runs on a thread-pool thread with "Archivist" as its state, so the
            ' click handler returns without waiting for it.
            Try

                'queue work item - execute with the web lookup procedure
                System.Threading.ThreadPool.QueueUserWorkItem(AddressOf GetAppleJSON, "Archivist")
                System.Threading.Thread.Sleep(50)

            Catch
            End Try

        End If  'End for stop working

    End Sub

End Class
