' Provides pixel filters for images, two byte-count formatters, small structures and delegate
' types that pair controls with values, and the background job that finds cover art for
' thumbnails. The two cover menu items start BackgroundWorker3, and the metadata item also sets
' covermetadata first. DoWork walks the tiles in FL and handles them in one of two ways. Audio
' files go through AcoustID and the shared fields it leaves behind. Other files go through a chain
' of three IMDb page requests that ends at an image source. Each hit is queued in holdart as
' "source|path", its tile index is added to addborder, and the tile gets a red outline drawn on
' the UI thread.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Threading
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function SetGrayscale(ByVal _currentBitmap As Image) As Image
        ' The input must really be a Bitmap, or CType throws InvalidCastException. All edits go to
        ' a clone, so the caller's image is left unchanged.
        Dim _workingBitmap As Bitmap = CType(_currentBitmap, Bitmap)
        Dim _bmp As Bitmap = CType(_workingBitmap.Clone, Bitmap)
        Dim pixelColor As Color

        ' GetPixel and SetPixel cost one call per pixel, so the time grows with width times
        ' height.
        For i As Integer = 0 To _bmp.Width - 1
            For j As Integer = 0 To _bmp.Height - 1
                pixelColor = _bmp.GetPixel(i, j)
                'Formula for calculation: 0.299 * red + 0.587 * Green + 0.114 * blue
                Dim _grayScale As Byte = CType((0.299 * pixelColor.R) + (0.587 * pixelColor.G) + (0.114 * pixelColor.B), Byte)
                ' Color.FromArgb with three arguments makes the pixel fully opaque, so any source
                ' alpha is lost.
                _bmp.SetPixel(i, j, Color.FromArgb(_grayScale, _grayScale, _grayScale))
            Next
        Next

        ' The returned image is a further clone, which lets the working copy be disposed on the
        ' next line.
        _currentBitmap = CType(_bmp.Clone, Bitmap)
        _bmp.Dispose()

        Return _currentBitmap

    End Function

    Public Function SetBrightness(ByVal _currentBitmap As Image, ByVal brightness As Integer) As Image
        Dim _workingBitmap As Bitmap = CType(_currentBitmap, Bitmap)
        Dim _bmp As Bitmap = CType(_workingBitmap.Clone, Bitmap)
        Dim pixelColor As Color

        ' The offset is clamped to -255..255. Outside that range every channel would end up at 0
        ' or 255 anyway.
        If (brightness < -255) Then brightness = -255
        If (brightness > 255) Then brightness = 255

        For x As Integer = 0 To _bmp.Width - 1
            For y As Integer = 0 To _bmp.Height - 1
                pixelColor = _bmp.GetPixel(x, y)
                ' Sums go into Integer so they can leave 0..255 before being clamped. With an
                ' offset of 40, the pixel (230,10,100) becomes (255,50,140).
                Dim _red As Integer = (pixelColor.R + brightness)
                Dim _green As Integer = (pixelColor.G + brightness)
                Dim _blue As Integer = (pixelColor.B + brightness)
                If (_red < 0) Then _red = 0
                If (_red > 255) Then _red = 255
                If (_green < 0) Then _green = 0
                If (_green > 255) Then _green = 255
                If (_blue < 0) Then _blue = 0
                If (_blue > 255) Then _blue = 255
                ' As in SetGrayscale, the three-argument FromArgb makes every output pixel opaque.
                _bmp.SetPixel(x, y, Color.FromArgb(_red, _green, _blue))
            Next y
        Next x

        _currentBitmap = CType(_bmp.Clone, Bitmap)
        _bmp.Dispose()

        Return _currentBitmap

    End Function

    Function formatsize(ByVal size As Double)
        ' The case is picked by the digit count of the number's string form, and Left keeps only
        ' the leading digits, with no rounding. For example, 12345 has 5 characters and gives "12
        ' KB", and 1500000 gives "1 MB". Lengths outside 1 to 12 match no case and return an empty
        ' string.
        Dim sizetext As String = size
        Dim formatted As String = ""
        Select Case sizetext.Length
            Case 1 To 3
                formatted = size & " B"
            Case 4
                formatted = Microsoft.VisualBasic.Left(size, 1) & " KB"
            Case 5
                formatted = Microsoft.VisualBasic.Left(size, 2) & " KB"
            Case 6
                formatted = Microsoft.VisualBasic.Left(size, 3) & " KB"
            Case 7
                formatted = Microsoft.VisualBasic.Left(size, 1) & " MB"
            Case 8
                formatted = Microsoft.VisualBasic.Left(size, 2) & " MB"
            Case 9
                formatted = Microsoft.VisualBasic.Left(size, 3) & " MB"
            Case 10
                formatted = Microsoft.VisualBasic.Left(size, 1) & " GB"
            Case 11
                formatted = Microsoft.VisualBasic.Left(size, 2) & " GB"
            Case 12
                formatted = Microsoft.VisualBasic.Left(size, 3) & " GB"
        End Select
        Return formatted
    End Function

    Shared Function FormatFileSize(ByVal FileSizeBytes As Long) As String
        Dim Suffixes() As String = {"B", "KB", "MB", "GB"}
        Dim FileSize As Decimal = FileSizeBytes
        Dim Suffix As Integer = 0

        ' The loop divides by 1024 and rounds to two decimals at each step. For example, 1536000
        ' becomes 1500 (KB), then 1.46 (MB). A value of exactly 1024 fails the strict > test and
        ' stays "1024 B".
        While FileSize > 1024
            FileSize = Decimal.Round(FileSize / 1024, 2)
            Suffix += 1

            ' The loop stops once Suffix reaches the last index, so anything bigger is shown in
            ' GB, for example "2048 GB".
            If Suffix >= Suffixes.Length - 1 Then Exit While
        End While

        Return FileSize.ToString & " " & Suffixes(Suffix)
    End Function

    ''' <summary>
    ''' Pairs a control with the text meant for it, so both can travel as one value.
    ''' </summary>
    Public Structure ControlWithText
        Public Target As System.Windows.Forms.Control
        Public Text As String

        Public Sub New(ByVal ctrl As System.Windows.Forms.Control, ByVal text As String)
            Target = ctrl
            Me.Text = text
        End Sub
    End Structure

    ''' <summary>
    ''' These delegate types take a single control or value, matching the signatures of methods that
    ''' could be marshalled to the UI thread with Invoke.
    ''' </summary>
    Private Delegate Sub UpdateProgressBarVAL(ByVal newnum As Integer)
    Private Delegate Sub UpdateProgressBarMAX(ByVal newnum As Integer)
    Public Structure ControlWithValue
        Public Target As System.Windows.Forms.ProgressBar
        Public intval As UInt64

        ''' <summary>
        ''' ctrl must be a ProgressBar. Any other control fails the narrowing assignment to
        ''' Target.
        ''' </summary>
        Public Sub New(ByVal ctrl As System.Windows.Forms.Control, ByVal intval As UInt64)
            Target = ctrl
            Me.intval = intval
        End Sub
    End Structure

    Private Delegate Sub UpdatePictureBoxDelegate(ByVal image As PictureBox)
    Private Delegate Sub UpdatePictureBoxInternet(ByVal image As PictureBox)
    Private Delegate Sub UpdatePictureBoxMetaData(ByVal image As PictureBox)
    Private Delegate Sub UpdateLabelDelegate(ByVal labelv As Label)
    Private Delegate Sub UpdateTrailerLabelDelegate(ByVal labelv As Label)
    Private Delegate Sub UpdateDBLabel1(ByVal labelv As Label)
    Private Delegate Sub UpdateItemsDelegate(ByVal item1 As ListViewItem)

    ''' <summary>
    ''' Pairs a control with an on/off flag.
    ''' </summary>
    Public Structure ControlWithDisplay
        Public Target As System.Windows.Forms.Control
        Public onoff As Boolean

        Public Sub New(ByVal display As System.Windows.Forms.Control, ByVal onoff As Boolean)
            Target = display
            Me.onoff = onoff
        End Sub
    End Structure

    ''' <summary>
    ''' Pairs a Windows Forms timer with the enabled state meant for it.
    ''' </summary>
    Public Structure ControlWithTimer
        Public runtimer As System.Windows.Forms.Timer
        Public enabled As Boolean

        Public Sub New(ByVal timer As System.Windows.Forms.Timer, ByVal onoff As Boolean)
            runtimer = timer
            Me.enabled = onoff
        End Sub
    End Structure

    Private Sub CoverOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoverOnlyToolStripMenuItem.Click
        TabControler.SelectTab(0)
        ' While stopworking is set, the menu item only switches tabs. covermetadata is left as it
        ' is here, so this run skips the metadata lookup.
        If Not stopworking Then
            ToolStripMenuItem2.Enabled = False
            ' RunWorkerAsync throws InvalidOperationException if the worker is already busy.
            BackgroundWorker3.RunWorkerAsync()
        End If
    End Sub

    Private Sub CoverAndMetadataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoverAndMetadataToolStripMenuItem.Click
        TabControler.SelectTab(0)
        ' Set only when a run starts, and cleared at the end of DoWork.
        If Not stopworking Then
            covermetadata = True
            ToolStripMenuItem2.Enabled = False
            BackgroundWorker3.RunWorkerAsync()
        End If
    End Sub
    
    Private Sub BackgroundWorker3_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker3.DoWork

        For count = 0 To FL.Controls.Count - 1 Step 1

            ' Pause is checked once per tile, so a tile already being fetched finishes first.
            ' Clearing the flag lets the next run start without stopping at once.
            If pause = True Then
                pause = False
                Exit For
            End If

            ' InStr returns 0 when there is no "-", so only tiles whose text has no hyphen are
            ' looked up.
            If InStr(FL.Controls.Item(count).Text, "-") = 0 Then

                Dim thumbnail As Control = FL.Controls.Item(count)
                selectname = thumbnail.Name


                ' The extension decides, in any case: ".MP3" is audio too.
                If LCase(selectname).EndsWith(".mp3") Or LCase(selectname).EndsWith(".m4a") Then
                    AutoAudio = True
                    AcoustID(selectname)
                    ' AcoustID reports its result through these shared fields. If any of them is
                    ' non-empty the tile counts as a hit, even when AutoAudioImage itself is
                    ' empty.
                    If Not AutoAudioImage = "" Or Not AA_Name = "" Or Not AA_AlbumArtist = "" Then
                        holdart.Add(AutoAudioImage & "|" & selectname)
                        Dim rectangle As System.Drawing.Rectangle = CType(FL.Controls.Item(count), PictureBox).ClientRectangle
                        rectangle.Inflate(0, 0)
                        DrawRedBorder(FL.Controls.Item(count), rectangle)
                        addborder.Add(count)
                    End If
                    ' The shared fields are reset after each audio tile, so one file's result
                    ' cannot carry over to the next.
                    AutoAudio = False
                    AutoAudioImage = ""
                    AA_Name = ""
                    AA_AlbumArtist = ""
                Else

                    ' The form's Name property carries the bare title through the steps below and
                    ' into LookupName.
                    Me.Name = selectname
                    Me.Name = System.IO.Path.GetFileName(Me.Name)
                    ' For example, "C:\Movies\The Matrix.avi" becomes "The Matrix". A name without
                    ' a dot makes LastIndexOf return -1 and Substring throw; that, like a failed
                    ' request below, lands in the Catch, which skips the file without queuing it.
                    Try
                        Me.Name = Me.Name.ToString.Substring(0, Me.Name.ToString.LastIndexOf("."))

                        ' The name is URL-encoded: spaces become "+", so "The Matrix" is sent as
                        ' "The+Matrix", and "&" or "#" stay part of the name.
                        Dim WebPageAddress As String = "http://www.imdb.com/find?ref_=nv_sr_fn&q=" & System.Web.HttpUtility.UrlEncode(Me.Name) & "&s=all"
                        'here, the request is created
                        Dim Req As WebRequest = WebRequest.Create(WebPageAddress)

                        'the response is retrieved
                        Dim Resp As WebResponse = Req.GetResponse()
                        'a reader is assigned (and UTF-8 is set as default)
                        Dim Stream As Stream = Resp.GetResponseStream()
                        Dim Encode As Encoding = Encoding.GetEncoding("utf-8")
                        Dim Read As New StreamReader(Stream, Encode)
                        'string that will hold the source code
                        Dim Text As String
                        'set the text to the stream and close the stream
                        Text = Read.ReadToEnd()
                        Read.Close()

                        Req.Abort()
                        Resp.Close()

                        ' Each Split takes element 1, the text after the first marker. When a
                        ' marker is missing, the array has one element and indexing throws
                        ' IndexOutOfRangeException, which the Catch below swallows.
                        Dim TitlesSplit As String() = Split(Text, "</a>Titles</h3>", , CompareMethod.Binary)
                        Dim TitleHrefSplit As String() = Split(TitlesSplit(1), "a href=", , CompareMethod.Binary)
                        Dim TitleLinkSplit As String() = Split(TitleHrefSplit(1), "><img", , CompareMethod.Binary)
                        Dim WebPageAddress1 As String = "http://www.imdb.com" & Trim(Replace(TitleLinkSplit(0), """", "", 1, -1, CompareMethod.Binary))
                        'here, the request is created
                        Dim Req1 As WebRequest = WebRequest.Create(WebPageAddress1)

                        'the response is retrieved
                        Dim Resp1 As WebResponse = Req1.GetResponse()
                        'a reader is assigned (and UTF-8 is set as default)
                        Dim Stream1 As Stream = Resp1.GetResponseStream()
                        Dim Encode1 As Encoding = Encoding.GetEncoding("utf-8")
                        Dim Read1 As New StreamReader(Stream1, Encode1)
                        'string that will hold the source code
                        Dim Text1 As String
                        'set the text to the stream And close the stream
                        Text1 = Read1.ReadToEnd()
                        Read1.Close()

                        Req1.Abort()
                        Resp1.Close()

                        ' The title page is parsed the same way to find the link inside the poster
                        ' block, which gives the third page to load.
                        Dim PosterSplit As String() = Split(Text1, "div class=""poster""", , CompareMethod.Binary)
                        Dim PosterHrefSplit As String() = Split(PosterSplit(1), "a href=", , CompareMethod.Binary)
                        Dim PosterLinkSplit As String() = Split(PosterHrefSplit(1), "> <img alt", , CompareMethod.Binary)
                        Dim WebPageAddress4 As String = "http://www.imdb.com" & Trim(Replace(PosterLinkSplit(0), """", "", 1, -1, CompareMethod.Binary))
                        'here, the request is created
                        Dim Req4 As WebRequest = WebRequest.Create(WebPageAddress4)

                        'the response is retrieved
                        Dim Resp4 As WebResponse = Req4.GetResponse()
                        'a reader is assigned (and UTF-8 is set as default)
                        Dim Stream4 As Stream = Resp4.GetResponseStream()
                        Dim Encode4 As Encoding = Encoding.GetEncoding("utf-8")
                        Dim Read4 As New StreamReader(Stream4, Encode4)
                        'string that will hold the source code
                        Dim Text4 As String
                        'set the text to the stream and close the stream
                        Text4 = Read4.ReadToEnd()
                        Read4.Close()

                        Req4.Abort()
                        Resp4.Close()

                        ' The src after the "cursor-default" marker is the image used as the
                        ' cover.
                        Dim ImageSplit As String() = Split(Text4, "class=""cursor-default""", , CompareMethod.Binary)
                        Dim ImageSrcSplit As String() = Split(ImageSplit(1), "src=", , CompareMethod.Binary)
                        ' Only sources containing "http:" are queued. Any other page leaves the
                        ' tile without a border.
                        If ImageSrcSplit(1).Contains("http:") Then
                            ' The image URL is the text up to "/>", with quotes and spaces
                            ' removed.
                            Dim ImageSrcEnd As String() = Split(ImageSrcSplit(1), "/>", , CompareMethod.Binary)
                            holdart.Add(Trim(Replace(ImageSrcEnd(0), """", "", 1, -1, CompareMethod.Binary)) & "|" & selectname)
                            If covermetadata = True Then
                                ' GetAppleJSON receives the title through the shared LookupName
                                ' field, so that field is set right before the call.
                                LookupName = Me.Name
                                GetAppleJSON()
                            End If
                            Dim rectangle As System.Drawing.Rectangle = CType(FL.Controls.Item(count), PictureBox).ClientRectangle
                            rectangle.Inflate(0, 0)
                            DrawRedBorder(FL.Controls.Item(count), rectangle)
                            addborder.Add(count)
                        End If
                    Catch
                    End Try
                End If
            End If
        Next
        ' Runs whether the loop finished or was paused, so a cover-only run that starts later does
        ' not inherit the metadata setting.
        covermetadata = False
    End Sub

    ''' <summary>Draws a red border on a thumbnail, on the UI thread that owns it.</summary>
    Private Sub DrawRedBorder(ByVal tile As Control, ByVal rect As Rectangle)
        ' Invoke blocks the worker thread until the border has been drawn on the thread that owns
        ' the tile.
        Invoke(New MethodInvoker(Sub()
                                     ' CreateGraphics draws straight onto the control's surface
                                     ' rather than in its Paint handler, so any later repaint of
                                     ' the tile erases the border.
                                     Using g As Graphics = tile.CreateGraphics
                                         ControlPaint.DrawBorder(g, rect, Color.Red, ButtonBorderStyle.Solid)
                                     End Using
                                 End Sub))
    End Sub
    

End Class

''' <summary>
''' Holds two shared string values, reachable as info.phrase and info.lock without creating an
''' instance.
''' </summary>
Public Class info
    Public Shared phrase As String = "|GOD LOVES YOU JOHN316 ISAISH4110"
    Public Shared lock As String = "LOCK_KEY_PLACEHOLDER"
End Class
