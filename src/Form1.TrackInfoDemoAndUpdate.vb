Imports System.IO
Imports System.Text
Imports System.Net
Imports UltraID3Lib
Imports System.Drawing.Drawing2D
Imports Microsoft.WindowsAPICodePack.Shell
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Downloads the page at url as UTF-8 text and picks cover URL, album title, track position,
    ''' genre, year and description out of it by plain string splitting, not by an XML parser. Two
    ''' flags choose the target: with AudioID and AutoAudio both False the values go into the form's
    ''' boxes; with AutoAudio True they go into the Track locals and one holdmeta record. Each field
    ''' has its own Try, so a missing tag leaves just that field unset. The function always returns
    ''' Nothing.
    ''' </summary>
    Function xmlreadmore(ByVal url) 'get the object to load
        Dim request As WebRequest = WebRequest.Create(CType(url, String))
        Dim response As WebResponse = request.GetResponse()
        Dim dataStream As Stream = response.GetResponseStream()
        Dim enc As Encoding
        enc = System.Text.Encoding.GetEncoding("utf-8")
        Dim reader As New StreamReader(dataStream, enc)
        Dim xmlstring As String = reader.ReadToEnd()
        reader.Close()
        request.Abort()
        response.Close()

        Dim CoverStart As String()
        ' Everything between the extralarge image tag and the next closing image tag is taken as
        ' the cover URL. If the tag is absent, CoverStart has one element and index 1 throws into
        ' the Catch below.
        CoverStart = Split(xmlstring, "image size=""extralarge"">")
        Try
            Dim CoverSplit As String()
            CoverSplit = Split(CoverStart(1), "</image>")
            If AutoAudio = True Then
                AutoAudioImage = CoverSplit(0)
            End If
            Try
                ' Removing from the last index down keeps the remaining indexes valid while
                ' controls are taken out.
                For i As Integer = thumb_pic.Controls.Count - 1 To 0 Step -1
                    If AudioID = False Then
                        thumb_pic.Controls.RemoveAt(i)
                    End If
                Next
            Catch
            End Try
            ' Only when both flags are False is the cover downloaded and shown in foundmov,
            ' replacing whatever was there.
            If AudioID = False And AutoAudio = False Then
                foundmov.Controls.Clear()
                thumb_pic.Controls.Clear()
                Dim pictureBoxvar As New PictureBox
                ' The download runs synchronously on the calling thread, and a failed download
                ' ends up in the Catch below.
                pictureBoxvar.Image = DrawReflection(New Bitmap(New MemoryStream(New WebClient().DownloadData(CoverSplit(0)))), Color.Black)

                ' Name holds the cover URL, so the clicked control carries the address of its
                ' image.
                pictureBoxvar.Name = CoverSplit(0)
                pictureBoxvar.SizeMode = PictureBoxSizeMode.Zoom
                pictureBoxvar.Size = New Size(150, 200)
                thumb_tip.SetToolTip(pictureBoxvar, "Click to Select Reference Image")
                AddHandler pictureBoxvar.Click, AddressOf Image_Thumb_Click
                ' Controls are added through Invoke when required, as elsewhere on the form,
                ' because this function can run off the UI thread.
                If foundmov.InvokeRequired Then
                    Dim MD As New UpdatePictureBoxMetaData(AddressOf updateinternetmetadata)
                    foundmov.Invoke(MD, New Object() {pictureBoxvar})
                Else
                    foundmov.Controls.Add(pictureBoxvar)
                End If
            End If
        Catch
            ' In auto-audio mode a missing or failed cover clears AutoAudioImage, so an earlier
            ' value is not reused.
            If AutoAudio = True Then
                AutoAudioImage = ""
            End If
        End Try

        Dim TrackAlbum As String = String.Empty
        Try
            ' The first title element in the page is taken as the album name.
            Dim sStart As String() = Split(xmlstring, "<title>")
            Dim sEnd As String() = Split(sStart(1), "</title>")
            If AudioID = False And AutoAudio = False Then
                M_Album.Text = sEnd(0)
            ElseIf AutoAudio = True Then
                TrackAlbum = sEnd(0)
            End If
        Catch
        End Try
        Dim TrackPosition As String = String.Empty
        Try
            ' The position is the text between the first pair of quotes after the attribute, e.g.
            ' album position="3" splits to "", "3", ... and sEnd(1) is "3".
            Dim sStart As String() = Split(xmlstring, "album position=")
            Dim sEnd As String() = Split(sStart(1), """")
            ' A single digit is padded to two, so "3" becomes "03"; "12" stays as is.
            If Len(sEnd(1)) = 1 Then
                sEnd(1) = "0" + sEnd(1)
            End If
            If AudioID = False And AutoAudio = False Then
                M_Track1.Text = sEnd(1)
            ElseIf AutoAudio = True Then
                TrackPosition = sEnd(1)
            End If
        Catch
        End Try

        Dim TrackGenre As String = String.Empty
        Try
            ' The genre is the first name inside the first tag element, with the opening name tag
            ' removed and spaces trimmed.
            Dim sStart As String() = Split(xmlstring, "<tag>")
            Dim sEnd As String() = Split(sStart(1), "</name>")
            If AudioID = False And AutoAudio = False Then
                M_Genre.Text = Replace(sEnd(0), "<name>", "").Trim
            ElseIf AutoAudio = True Then
                TrackGenre = Replace(sEnd(0), "<name>", "").Trim
            End If
            ' keepgenre records whether a dash or space was seen; if neither was, the plain
            ' capitalisation below is applied instead.
            Dim keepgenre As Integer = 0
            ' Each part is capitalised on its own, e.g. "hip-hop" gives "Hip-Hop". With three or
            ' more parts neither branch runs and the genre keeps its text as read.
            If InStr(M_Genre.Text, "-") > 0 Or InStr(TrackGenre, "-") > 0 Then
                keepgenre = 1
                ' In auto-audio mode the genre found is in TrackGenre, not in the box.
                Dim dSplit() As String = Split(M_Genre.Text, "-")
                If AutoAudio = True Then
                    dSplit = Split(TrackGenre, "-")
                End If
                If dSplit.Length = 1 Then
                    If AudioID = False And AutoAudio = False Then
                        M_Genre.Text = Mid(M_Genre.Text, 1, 1).ToUpper() & Mid(M_Genre.Text, 2, Len(M_Genre.Text)).ToLower
                    ElseIf AutoAudio = True Then
                        TrackGenre = Mid(TrackGenre, 1, 1).ToUpper() & Mid(TrackGenre, 2, Len(TrackGenre)).ToLower
                    End If
                End If

                If dSplit.Length = 2 Then
                    If AudioID = False And AutoAudio = False Then
                        M_Genre.Text = Mid(dSplit(0), 1, 1).ToUpper() & Mid(dSplit(0), 2, Len(dSplit(0))).ToLower & "-" & Mid(dSplit(1), 1, 1).ToUpper() & Mid(dSplit(1), 2, Len(dSplit(1))).ToLower
                    ElseIf AutoAudio = True Then
                        TrackGenre = Mid(dSplit(0), 1, 1).ToUpper() & Mid(dSplit(0), 2, Len(dSplit(0))).ToLower & "-" & Mid(dSplit(1), 1, 1).ToUpper() & Mid(dSplit(1), 2, Len(dSplit(1))).ToLower
                    End If

                End If
            End If

            ' The same rule is applied to space-separated words, e.g. "classic rock" gives
            ' "Classic Rock". This runs after the dash step, so it sees that step's result.
            If InStr(M_Genre.Text, " ") > 0 Or InStr(TrackGenre, " ") > 0 Then
                keepgenre = 1
                Dim dSplit() As String = Split(M_Genre.Text, " ")
                If AutoAudio = True Then
                    dSplit = Split(TrackGenre, " ")
                End If
                If dSplit.Length = 1 Then
                    If AudioID = False And AutoAudio = False Then
                        M_Genre.Text = Mid(M_Genre.Text, 1, 1).ToUpper() & Mid(M_Genre.Text, 2, Len(M_Genre.Text)).ToLower
                    ElseIf AutoAudio = True Then
                        TrackGenre = Mid(TrackGenre, 1, 1).ToUpper() & Mid(TrackGenre, 2, Len(TrackGenre)).ToLower
                    End If

                End If

                If dSplit.Length = 2 Then
                    If AudioID = False And AutoAudio = False Then
                        M_Genre.Text = Mid(dSplit(0), 1, 1).ToUpper() & Mid(dSplit(0), 2, Len(dSplit(0))).ToLower & " " & Mid(dSplit(1), 1, 1).ToUpper() & Mid(dSplit(1), 2, Len(dSplit(1))).ToLower
                    ElseIf AutoAudio = True Then
                        TrackGenre = Mid(dSplit(0), 1, 1).ToUpper() & Mid(dSplit(0), 2, Len(dSplit(0))).ToLower & " " & Mid(dSplit(1), 1, 1).ToUpper() & Mid(dSplit(1), 2, Len(dSplit(1))).ToLower
                    End If

                End If
            End If


            ' One-word genres get only a leading capital, e.g. "ROCK" gives "Rock".
            If keepgenre = 0 Then
                If AudioID = False And AutoAudio = False Then
                    M_Genre.Text = Mid(M_Genre.Text, 1, 1).ToUpper() & Mid(M_Genre.Text, 2, Len(M_Genre.Text)).ToLower
                ElseIf AutoAudio = True Then
                    TrackGenre = Mid(TrackGenre, 1, 1).ToUpper() & Mid(TrackGenre, 2, Len(TrackGenre)).ToLower
                End If
            End If
            ' An empty genre becomes "Other"; so does any genre step that throws, through the
            ' Catch below.
            If AudioID = False And AutoAudio = False Then
                If M_Genre.Text = "" Then
                    M_Genre.Text = "Other"
                End If
            Else
                If TrackGenre = "" Then
                    TrackGenre = "Other"
                End If
            End If
        Catch
            If AudioID = False And AutoAudio = False Then
                M_Genre.Text = "Other"
            ElseIf AutoAudio = True Then
                TrackGenre = "Other"
            End If
        End Try

        Dim TrackYear As String = String.Empty
        Try
            Dim sStart As String() = Split(xmlstring, "<published>")
            Dim sEnd As String() = Split(sStart(1), "</published>")

            Try
                ' A single word is used whole. Otherwise the fourth space-separated word is taken,
                ' e.g. "a b c 2008" gives "2008". Fewer than four words throws, and the inner
                ' Catch leaves the year unchanged.
                Dim DateParts As String() = Split(sEnd(0).Trim, " ")
                If AudioID = False And AutoAudio = False Then
                    If DateParts.Length = 1 Then
                        M_Year.Text = DateParts(0)
                    Else
                        M_Year.Text = DateParts(3)
                    End If
                ElseIf AutoAudio = True Then
                    If DateParts.Length = 1 Then
                        TrackYear = DateParts(0)
                    Else
                        TrackYear = DateParts(3)
                    End If
                End If
            Catch
            End Try
        Catch
        End Try

        Dim TrackComments As String = String.Empty
        Try
            ' The description is the first CDATA block up to "]]". It is HTML-decoded first, and
            ' then any remaining tags are stripped with the regular expression.
            Dim DocStart As String() = Split(xmlstring, "<![CDATA[")
            Dim DocEnd As String() = Split(DocStart(1), "]]")

            Dim GoodStringDecode As String = System.Web.HttpUtility.HtmlDecode(DocEnd(0))
            If AudioID = False And AutoAudio = False Then
                M_Comments.Text = System.Text.RegularExpressions.Regex.Replace(GoodStringDecode, "<[^>]*>", "")
            ElseIf AutoAudio = True Then
                TrackComments = System.Text.RegularExpressions.Regex.Replace(GoodStringDecode, "<[^>]*>", "")
            End If
        Catch
            If AudioID = False And AutoAudio = False Then
                M_Comments.Text = ""
            ElseIf AutoAudio = True Then
                TrackComments = ""
            End If
        End Try



        If AutoAudio = True Then
            ' The record is pipe-separated and positional: MARK, file path, name, an empty field,
            ' year, album artist, position, album, four empty fields, comments, genre, then
            ' trailing empty fields. A value that itself contains "|" would shift every later
            ' field.
            holdmeta.Add("MARK|" & selectname.ToString & "|" & AA_Name & "||" & TrackYear & "|" & AA_AlbumArtist & "|" & TrackPosition & "|" & TrackAlbum & "|||||" & TrackComments & "|" & TrackGenre & "|||||")
        End If
        Return Nothing
    End Function

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Dim savecover As New SaveFileDialog
        savecover.Filter = "JPG files (*.jpg)|*.jpg"
    End Sub
    ''' <summary>
    ''' Runs only when checkregistered has set nag. Remaining uses are maxdaycount minus the stored
    ''' DayCount, e.g. 10 and 7 leave 3 cover saves.
    ''' </summary>
    Sub nagscreen()
        If nag = True Then
            ' The title shows only major and minor, e.g. version 2.1 with the demo marker.
            Me.Text = My.Application.Info.Title & "  v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " ** DEMO **"

            Dim myInt1 As Integer = 0
            ' The key is opened read-only under the current user; if it does not exist, myKey1 is
            ' Nothing and the next line throws.
            Dim myKey1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False)
            myInt1 = myKey1.GetValue("DayCount")
            myKey1.Close()
            ' At zero or below the demo ends: setting stopworking makes the thumbnail click
            ' handlers ignore clicks, and the purchase page opens in the default browser.
            If Int(maxdaycount - myInt1) <= 0 Then
                MsgBox("We hope you have enjoyed using this product." & vbLf & vbLf & _
                         "Unfortunately your FREE DEMO is over." & vbLf & vbLf & _
                         "If you would like to continue using this product, please register.", MsgBoxStyle.Exclamation, "FREE DEMO OVER - Please Register.")
                register.Show()
                stopworking = True
                badreg = True
                Process.Start(buysite) 'start buy window
            Else
                MsgBox("This is a limited use of the product." & vbLf & vbLf & _
                           "You have " & (maxdaycount - myInt1) & " COVER saves left to evaluate." & vbLf & vbLf & _
                           "To remove this limitation, please register.", MsgBoxStyle.Information, "DEMO - Register Product - DEMO")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Decides nag from the stored purchase code. With no code nag is True. With a code, the code
    ''' plus the machine name is sent to the vendor's authentication page. Only a reply containing
    ''' the KEYTAKEN marker clears nag.
    ''' </summary>
    Sub checkregistered()
        Dim bcode As String = String.Empty
        Dim binfo As String = String.Empty
        Dim myKey2 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False)
        bcode = myKey2.GetValue("BuyCode")
        binfo = myKey2.GetValue("BuyInfo") 'name|email|transaction|actualcode
        myKey2.Close()

        If bcode <> Nothing Then
            Dim strSource As String = String.Empty
            strSource = "http://www.vendor.example/smartcoverart/authen/default.aspx?key=" & bcode & System.Environment.MachineName
            Dim result As String = String.Empty
            Try
                Dim wrss As WebRequest = WebRequest.Create(strSource)
                Dim mresp As WebResponse = wrss.GetResponse()
                Dim mstream As Stream = mresp.GetResponseStream()
                Dim enc As Encoding
                ' Code page 0 selects the system's default ANSI encoding for reading the reply.
                enc = System.Text.Encoding.GetEncoding(0)
                Dim mdr As New StreamReader(mstream, enc)
                result = mdr.ReadToEnd()
                mdr.Close()
                wrss.Abort()
                mresp.Close()
            Catch ex As System.Exception
                MsgBox(ex.Message)
            End Try
            ' If the request failed, result is still empty, so a network error also leaves the
            ' program in demo mode.
            If InStr(result, "--KEYTAKEN--") > 0 Then
                nag = False
            Else
                nag = True
            End If

        Else
            nag = True
        End If

    End Sub
    Private Sub RegisterToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterToolStripMenuItem1.Click
        register.Show()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        About.Show()
    End Sub
    ''' <summary>
    ''' Looks on the vendor's FTP server for a version file newer than this build and offers to
    ''' download the updater.
    ''' </summary>
    Sub updatechk()
        Try
            ftp.RemoteHost = "ftp.vendor.example"
            ftp.Connect()
            ftp.Login("FTP_USER", "FTP_PASSWORD")
            ' Passive mode and binary transfer are set before the directory is changed and listed.
            ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.PASV
            ftp.TransferType = EnterpriseDT.Net.Ftp.FTPTransferType.BINARY
            ftp.ChDir("smartcoverart/update")
            Dim thisversion As String = Trim(My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)
            Dim directory() As String = ftp.Dir()
            Dim newversion As String = String.Empty

            Dim yesversion As Boolean
            ' Each .txt entry is compared with "major.minor.txt" for this build. A different name
            ' sets the flag and becomes newversion without its extension, e.g. "2.2.txt" gives
            ' "2.2". Later entries overwrite earlier ones, so the last .txt in the listing
            ' decides.
            For i = 0 To directory.Length - 1
                If directory(i).Contains(".txt") Then
                    If InStr(directory(i), thisversion + ".txt") > 0 Then
                        yesversion = 0
                    Else
                        newversion = Mid(directory(i).ToString, 1, Len(directory(i)) - 4)
                        yesversion = 1
                    End If
                End If
            Next

            ' The prompt appears only when update.exe is present as well.
            If ftp.Exists("update.exe") And yesversion = True Then
                If MsgBox("There is a new version of Smart Cover Art!" & vbLf & vbLf & "Your current version is " & thisversion & " the new version is " & newversion & vbLf & "Would you like to update?" & vbLf & vbLf & "Clicking Yes will close the application and start the update download via your browser." & vbLf & _
                vbLf & _
                          "Click Run from your browser to install.", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "New Version : " & thisversion & " --> " & newversion) = MsgBoxResult.Yes Then
                    Process.Start(buysite + "/update/update.exe") 'start buy site
                    ' The process is killed right away, without normal form shutdown, so the
                    ' updater can replace the program.
                    Process.GetCurrentProcess.Kill()
                End If
            End If

            ftp.Quit()

        Catch
            ' Any failure is swallowed, and a Quit is still tried so the connection is not left
            ' open.
            Try
                ftp.Quit()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Builds a context menu of the programs Windows lists under Open With for the given extension.
    ''' </summary>
    Sub GetPlayers(ByVal playerext)
        Dim players As New ArrayList
        Dim myKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Explorer\\FileExts\\" & playerext & "\\OpenWithList", False)

        ' The empty menu is attached to the form before the Try, so a missing registry key still
        ' leaves an empty menu, because the key is then Nothing and the loop throws.
        Dim MenuwithItems As New ContextMenu
        Me.ContextMenu = MenuwithItems
        Try
            For q = 0 To myKey.ValueCount - 1
                players.Add(myKey.GetValue(myKey.GetValueNames(q)))
            Next

            ' The names are sorted alphabetically. Only entries containing ".exe" become items,
            ' with that text removed, e.g. "player.exe" shows as "player".
            players.Sort()
            For q = 0 To players.Count - 1
                If InStr(players(q), ".exe") > 0 Then
                    Dim playeritem As New MenuItem
                    playeritem.Text = Replace(players(q), ".exe", "")
                    AddHandler playeritem.Click, AddressOf PlayerItem_Click
                    MenuwithItems.MenuItems.Add(playeritem)
                End If
            Next
            Me.foundmov.ContextMenu = MenuwithItems

            myKey.Close()

        Catch

        End Try
    End Sub
    Sub PlayerItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ContextItem As MenuItem = CType(sender, MenuItem)

        Try
            ' MovieTrailer is opened through its file association first, and the chosen program is
            ' then started by executable name, without arguments.
            Process.Start(MovieTrailer)
            Process.Start(ContextItem.Text & ".exe")
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Exception With Player - Pick Another")
        End Try
    End Sub

    ''' <summary>
    ''' Reads one Explorer detail column through the Shell.Application COM object, late bound. The
    ''' thumbnail tooltip passes 1 for size and 27 for duration. A missing file returns "".
    ''' </summary>
    Function GetMediaInfo(ByVal MovieFullPath As String, ByVal minfo As Integer) As String

        Dim item, objF, details As Object

        If IO.File.Exists(MovieFullPath) Then
            objF = CreateObject("Shell.Application")
            item = objF.Namespace(Path.GetDirectoryName(MovieFullPath))
            details = item.ParseName(Path.GetFileName(MovieFullPath))
            Return item.GetDetailsOf(details, minfo).ToString
        End If
        Return ""

    End Function
    ''' <summary>
    ''' Returns a new bitmap 1.5 times the image's height, with the image at the top and a fading
    ''' mirrored copy below it. The caller owns the result; img is not disposed.
    ''' </summary>
    Function DrawReflection(ByVal img As Image, ByVal Rcolor As Color)
        ' The height is a Double converted to Integer, e.g. 100 gives 150 and 101 gives 152 after
        ' rounding.
        Dim Combined As New Bitmap(img.Width, img.Height * 1.5, Imaging.PixelFormat.Format32bppPArgb)
        Dim Brush As Brush = New LinearGradientBrush(New Rectangle(0, 0, img.Width + 10, Me.Height), Color.Transparent, Rcolor, LinearGradientMode.Vertical)
        Dim GFX As Graphics = Graphics.FromImage(Combined)
        GFX.DrawImage(img, 0, 0, img.Width, img.Height)

        Dim Bitm As New Bitmap(img, img.Size)


        ' Rotate180FlipX amounts to a vertical flip, so row 0 of Bitm is the bottom row of the
        ' original.
        Bitm.RotateFlip(RotateFlipType.Rotate180FlipX)
        Dim ReflectImg As New Bitmap(Bitm.Width, Bitm.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim alpha As Integer
        Dim pixel As Color
        Dim pixelalpha As Integer

        ' Only the top half of the flipped copy is processed, which is all the extra half-height
        ' of the canvas can show.
        For i As Integer = 0 To Bitm.Height / 2
            ' Alpha falls linearly with the row and is then cut by 150. For height 100, row 0
            ' gives 105, row 40 about 3, and from row 42 on it is 0, so the fade ends well before
            ' the bottom.
            alpha = ((255 / Bitm.Height * (Bitm.Height - i)) - 150)
            If alpha < 0 Then alpha = 0
            If alpha > 255 Then alpha = 255
            For x As Integer = 0 To Bitm.Width - 1
                pixel = Bitm.GetPixel(x, i)
                ' Fully transparent pixels are skipped; the others keep their colour, and their
                ' alpha is scaled by the row's alpha.
                If pixel.A <> 0 Then
                    pixelalpha = ((alpha / 255) * pixel.A)
                    ReflectImg.SetPixel(x, i, Color.FromArgb(pixelalpha, pixel.R, pixel.G, pixel.B))
                End If
            Next
        Next
        ' The reflection is drawn directly under the original, starting at its height.
        GFX.DrawImage(ReflectImg, 0, img.Height)
        GFX.Dispose()
        Brush.Dispose()
        Bitm.Dispose()
        ReflectImg.Dispose()
        Return Combined
    End Function

End Class
