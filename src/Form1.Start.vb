' Sets up the form's skin, its per-user OWL2 registry values, startup and shutdown, skin
' switching, and the entry points that fill the media panel FL. The constructor reads SkinInfo
' from the registry and applies a skin before InitializeComponent. Load then writes first-run
' defaults, runs the registration and nag checks, builds the skin menu and prepares the temp
' folders. skinclick writes the chosen skin and Restart=1, then restarts; the next Load resets
' that flag and reports the change. Menu and drop handlers set shared fields such as selectedpath
' and bulk, then call thumb_load, which stores its arguments in fields and queues Lthumb on the
' thread pool.
Imports System.Management
Imports System.IO
Imports System.IO.Directory
Imports System.Web.HttpUtility
Imports HundredMilesSoftware.UltraID3Lib
Imports Microsoft.Win32
Imports Microsoft.Win32.RegistryKey
Imports Microsoft.Win32.Registry
Imports System.Threading
Imports System.Threading.ThreadPool
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports Microsoft.VisualBasic.FileIO


Imports DMSoft


Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Made a balloon tip in Load; it carries the hints for FL and thumb_pic, and FL_dragdrop
    ''' clears the FL hint once files are dropped.
    ''' </summary>
    Public thumb_tip As New ToolTip         ' add to this 
    ''' <summary>
    ''' Holds the folder picked in a dialog, or the marker "DROP" after files land on FL;
    ''' BulkToolStripMenuItem_Click treats an empty value as no folder chosen yet.
    ''' </summary>
    Dim selectedpath As String = String.Empty          ' path of video/audio folder
    Dim thumb_tip2 As New ToolTip           ' add to this 
    Dim folder As New FolderBrowserDialog
    Dim pause As Boolean = False
    Dim lock As Boolean = False
    Dim ftp As New EnterpriseDT.Net.Ftp.FTPClient
    Dim killjob As Boolean = False
    Dim selectname As String = String.Empty
    Dim holdart As New Collections.ArrayList
    Dim holdmeta As New Collections.ArrayList
    Dim processarray As New Collections.ArrayList
    Dim holdarray As New Collections.ArrayList
    Dim contents As New Collections.ArrayList
    Dim Musicinfo As New UltraID3
    ''' <summary>
    ''' Ends with a directory separator, so file names can be appended directly; Form1_Load empties
    ''' this folder on every start.
    ''' </summary>
    Dim temploc As String = IO.Path.Combine(Application.StartupPath, "temp_posters") & IO.Path.DirectorySeparatorChar
    Dim MovieTrailer As String = Application.StartupPath & "\Movie_Trailers\"
    Dim tempimageloc As String = String.Empty
    Dim appstart As String = Application.StartupPath
    ''' <summary>
    ''' True while in bulk mode; the Bulk menu sets it, the Start menu clears it, and thumb_load
    ''' clears it for "DROP".
    ''' </summary>
    Dim bulk As Boolean = False
    ''' <summary>
    ''' This and the next two fields hold the last thumb_load arguments, so the queued Lthumb can
    ''' read them after thumb_load returns.
    ''' </summary>
    Dim sizethm As String = String.Empty
    Dim dirthm As String = String.Empty
    Dim listmediatype As String = String.Empty
    Dim imagehold2 As New PictureBox
    Dim t1_id As Integer = 0
    Dim previewlinkmedia As String = String.Empty


    ''' <summary>
    ''' Read by GetSkin, which locks skins after the fourth, and on close, where it opens buysite.
    ''' </summary>
    Dim nag As Boolean = False
    Dim daystobuy As Boolean = True
    Dim buysite As String = "http://www.vendor.example/smartcoverart"
    Dim currentfilesize As ULong = 0
    Dim maxdaycount As Integer = 25
    Dim progressfile As String = String.Empty
    Dim convertad As Boolean = False
    ''' <summary>
    ''' While True, both the Start menu and thumb_load do nothing.
    ''' </summary>
    Dim stopworking As Boolean = False
    Dim addborder As New Collections.ArrayList
    Dim autocoverart As Boolean = False


    Dim LookupName As String = String.Empty


    Dim TI As String = String.Empty
    Dim TIprev As String = String.Empty
    Dim holdtrail As Integer = 0
    Dim filecount As Integer = 0
    ''' <summary>
    ''' Set by skinclick just before Application.Restart, so Form1_close neither opens buysite nor
    ''' kills the process.
    ''' </summary>
    Dim restartApp As Boolean = False
    Dim readpath As String = String.Empty

    Dim READconsoleApp As New Process
    Dim stopWatch As New Stopwatch
    Dim holdgb As New Collections.ArrayList

    Dim searchchkOnly As Boolean = False
    Dim searchchkALL As Boolean = False

    Dim fillarray As String = String.Empty
    Dim DB_filecont As New Collections.ArrayList
    Dim SQLBUILD As String = String.Empty
    ''' <summary>
    ''' Names of the controls in FL, captured when bulk mode starts with items already loaded.
    ''' </summary>
    Dim BulkTempHold As New Collections.ArrayList


    Dim badreg As Boolean = False
    Dim AudioID As Boolean = False
    Dim AutoAudio As Boolean = False
    Dim AutoAudioImage As String = String.Empty
    Dim AA_AlbumArtist As String = String.Empty
    Dim AA_Name As String = String.Empty


    Public Skinob As New DMSoft.SkinCrafter()





    Dim artcount As Integer = 0
    Dim coverover As Boolean = False
    Dim covermetadata As Boolean = False
    ''' <summary>
    ''' The skin library is initialised and a skin applied before InitializeComponent, so the
    ''' controls are created after the skin is in place.
    ''' </summary>
    Public Sub New()
        ' Initialize SkinCrafter.dll library 
        ' Normaly, it should be called once in application

        SkinCrafter.Init()
        Skinob = New SkinCrafter()
        ' Use SkinEngine licens activation keys
        Skinob.InitLicenKeys _
                       ("Jane Sample", "", "jane.sample@mail.example", "SKINCRAFTER_LICENSE_KEY")

        ' Initialize Decoration options
        Skinob.InitDecoration(True)

        ' If the OWL2 key is missing, reg is Nothing and GetValue throws; the Catch then loads
        ' Default.skf and writes nothing, because Form1_Load creates the key afterwards.
        Try
            Dim myskin As String = String.Empty
            Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False)
            myskin = reg.GetValue("SkinInfo")
            reg.Close()
            ' A missing SkinInfo value returns Nothing, which VB compares equal to "", so both
            ' cases load the default and store Default.skf, Restart "0" and Trial "OFF".
            If myskin = "" Then
                'Load Skin
                Skinob.LoadSkinFromFile(appstart & "\Skin\Default.skf")
                Skinob.ApplySkin()
                Dim reg2 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", True)

                reg2.SetValue("SkinInfo", "Default.skf")
                reg2.SetValue("Restart", "0")
                reg2.SetValue("Trial", "OFF")
                reg2.Close()
            Else
                'purchase skin

                Skinob.LoadSkinFromFile(appstart & "\Skin\" & myskin)
                Skinob.ApplySkin()

            End If
        Catch
            ' Also reached when the stored skin file fails to load, so the application falls back
            ' to the default skin.
            Skinob.LoadSkinFromFile(appstart & "\Skin\Default.skf")
            Skinob.ApplySkin()
        End Try


        InitializeComponent()


        Me.Text = My.Application.Info.Title & "    v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor

    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Keeps the skin engine from repainting the artwork control.
        Skinob.ExcludeWnd(artwork.Handle.ToInt32, True)     ' don't repaint artwork.handle
        Dim keyreg As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", True)
        ' First run only: StopDate is seven days after InstallDate, both as MM-dd-yyyy text, and
        ' the counters start at 0.
        If keyreg Is Nothing Then
            keyreg = Registry.CurrentUser.CreateSubKey("SOFTWARE\\OWL2")
            keyreg.SetValue("InstallDate", Format(Now, "MM-dd-yyyy"))
            keyreg.SetValue("StopDate", Format(Now.AddDays(7), "MM-dd-yyyy"))
            keyreg.SetValue("DayCount", 0)
            keyreg.SetValue("DayCountDate", Format(Now, "MM-dd-yyyy"))
            keyreg.SetValue("TotalCount", 0)
            keyreg.SetValue("BuyCode", "")
            keyreg.SetValue("BuyDate", "")
            keyreg.SetValue("BuyInfo", "")
            keyreg.SetValue("SkinInfo", "Default.skf")
            keyreg.SetValue("Restart", "0")
            keyreg.SetValue("Trial", "ON")
            ' The stored value begins with "|", so splitting it on "|" yields an empty first entry
            ' and then three -vf options, with Chr(34) supplying the quotes.
            keyreg.SetValue("Switches", "|-vf " & Chr(34) & "transpose=2,transpose=2" & Chr(34) & "|-vf " & Chr(34) & "transpose=1" & Chr(34) & "|-vf format=gray")
            keyreg.Close()
        End If

        ' GetSkin reads nag when it builds the skin menu, and it runs here after checkregistered
        ' and nagscreen.
        checkregistered()
        nagscreen()
        updatechk()
        GetPlayers(".m4v")
        GetSkin()

        Me.WindowState = FormWindowState.Maximized
        'allow drop of files for syncing to itunes
        FL.AllowDrop = True
        TabControler.AllowDrop = True

        'allow editing of images
        thumb_pic.AllowDrop = True

        'set balloon on tooltip
        thumb_tip.IsBalloon = True
        'set context menu to picture thumbnail
        thumb_pic.ContextMenuStrip = editmedia


        'Load Image Controls


        'clear current files from last run
        ' check for temp dir
        If Not FileIO.FileSystem.DirectoryExists(temploc) Then
            FileIO.FileSystem.CreateDirectory(temploc)
        Else

            'delete files
            Try
                ' One Try wraps the whole loop, so the first file that cannot be deleted silently
                ' leaves the rest in place.
                Dim removeTemp As New ArrayList(System.IO.Directory.GetFiles(temploc))

                For Each item In removeTemp
                    FileIO.FileSystem.DeleteFile(item, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                Next
            Catch
            End Try

        End If
        If Not FileIO.FileSystem.DirectoryExists(MovieTrailer) Then
            FileIO.FileSystem.CreateDirectory(MovieTrailer)
        End If
        Dim restartflag As String = String.Empty
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False)
        restartflag = reg.GetValue("Restart")
        reg.Close()
        ' skinclick sets Restart to "1" before restarting; resetting it here shows the message
        ' only once, on the first Load after the change.
        If restartflag = "1" Then
            Dim keyreg1 As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", True)
            keyreg1.SetValue("Restart", "0")
            keyreg1.Close()
            MsgBox("New application skin has been successfully applied.", MsgBoxStyle.Information, "In New Skin")

        End If

        thumb_tip.SetToolTip(FL, "Drag and Drop your mpeg media files here")
        thumb_tip.SetToolTip(thumb_pic, "Drag and Drop an image here .jpg OR .png")
    End Sub

    Private Sub Form1_close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosed
        checkregistered()
        nagscreen()


        ' When the application is restarting for a new skin, both the purchase page and the forced
        ' kill are skipped, and Application.Restart ends the process.
        If nag = True And restartApp = False Then
            Diagnostics.Process.Start(buysite)

        End If
        If restartApp = False Then
            ' Ends the process outright, so queued thread-pool work stops too.
            Process.GetCurrentProcess.Kill()
        End If
    End Sub
    Private Sub SupportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupportToolStripMenuItem.Click

        Diagnostics.Process.Start("http://vendor.example/smartcoverart/support")

    End Sub

    Private Sub tabcontrol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControler.Click
        ' Only selecting the first tab clears AudioID; other tabs leave it as it is.
        If TabControler.SelectedIndex = 0 Then
            AudioID = False
        End If
    End Sub
    ''' <summary>
    ''' Shared by thumb_pic and FL. A non-file drag keeps Effect at None, so the drop is refused and
    ''' the DragDrop handlers never run for it.
    ''' </summary>
    Private Sub Picture_dragenter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles thumb_pic.DragEnter, FL.DragEnter
        'to add pictures dragged onto Picturebox control over existing image
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Move
        Else
            Exit Sub

        End If
    End Sub
    Private Sub Picture_dragdrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles thumb_pic.DragDrop

        ' Stored in a form-level field and passed on through Image_Thumb_Click together with the
        ' drag arguments.
        directfile = CType(e.Data.GetData(DataFormats.FileDrop), String())

        ' Only the first dropped file is checked, by its extension in any case: ".Jpg" passes and
        ' "a.jpg.txt" is refused.
        If LCase(directfile(0)).EndsWith(".jpg") Or LCase(directfile(0)).EndsWith(".png") Or LCase(directfile(0)).EndsWith(".jpeg") Then
            Image_Thumb_Click(sender, e)
        Else

            MsgBox("Only .jpg or .png files allowed.", MsgBoxStyle.Exclamation, "Bad Image Type")
        End If
    End Sub
    Private Sub FL_dragdrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FL.DragDrop

        directfileFL = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' "DROP" makes thumb_load force list type 2 and clear bulk, whatever is passed in.
        selectedpath = "DROP"
        ToolStripMenuItem2.Enabled = False
        thumb_tip.SetToolTip(FL, "")

        thumb_load(selectedpath, "M", 2)

    End Sub
    ''' <summary>
    ''' Each file in Skin\SkinList becomes one menu entry named after its file name; an entry named
    ''' "Blue" matches a stored SkinInfo of "Blue.skf".
    ''' </summary>
    Public Sub GetSkin()


        Dim currentskin As String = String.Empty
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False)
        currentskin = reg.GetValue("SkinInfo")
        reg.Close()

        Dim counter As Integer = 0
        Dim skinmenuitem As ToolStripMenuItem

        For Each file In Directory.GetFiles(appstart & "\Skin\SkinList")
            skinmenuitem = New ToolStripMenuItem

            skinmenuitem.Text = FileIO.FileSystem.GetName(file)
            skinmenuitem.Name = FileIO.FileSystem.GetName(file)
            'mark skin selected
            If currentskin = skinmenuitem.Name & ".skf" Then
                skinmenuitem.Checked = True
                ' The current skin is checked and disabled, so it cannot be chosen again.
                skinmenuitem.Enabled = False

            End If
            counter = counter + 1
            ' counter reaches 5 on the fifth file, so in nag mode the fifth and every later entry
            ' is disabled and tagged.
            If nag = True And counter > 4 Then
                skinmenuitem.Text = skinmenuitem.Text & " - OFF DEMO"
                skinmenuitem.Enabled = False
            End If


            ' Entries are appended on each call; GetSkin is called only from Form1_Load here.
            AddHandler skinmenuitem.Click, AddressOf skinclick

            ToolStripMenuItem1.DropDownItems.Add(skinmenuitem)

        Next

    End Sub

    ''' <summary>
    ''' The menu item's Name is the skin name without ".skf". The method removes every .skf, unpacks
    ''' the archive, keeps only the chosen skin, then records it and restarts.
    ''' </summary>
    Public Sub skinclick(ByVal sender As Object, ByVal e As EventArgs)
        'change skin to this skin name
        Dim loadskin As String = DirectCast(sender, ToolStripMenuItem).Name
        If (MsgBox("Are you sure?  " & vbLf & vbLf & _
                            "This will change the skin (look and feel) of the application to " & loadskin & vbLf & vbLf & _
                            "Note: This action will restart the application! Complete any unfinished process before proceeding.", _
                                        MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _
                                        "Confirm New Skin") = MsgBoxResult.Yes) Then

            Dim sourceDirectory As String = appstart & "\Skin"
            Dim NewkeyReg As Microsoft.Win32.RegistryKey

            'delete all skins
            Try
                For Each skinfile As String In Directory.GetFiles(sourceDirectory, "*.skf")
                    File.Delete(skinfile)
                Next
            Catch
            End Try
            '***************************************************
            'unzip only skin wanted to appstart\skin file
            '***************************************************
            Dim shellApp As Object = CreateObject("Shell.Application")
            Dim skinfolder As Object = shellApp.NameSpace(appstart & "\Skin")
            ' The shell can open the archive as a folder only under a .zip name, and it is renamed
            ' back after the copy.
            Rename(appstart & "\av.dll", appstart & "\av.zip")

            Dim skinarchive As Object = shellApp.NameSpace(appstart & "\av.zip")


            ' Option 4 hides the shell's progress dialog. The shell copies on a thread of its own, so
            ' the archive keeps its .zip name until the chosen skin has arrived (at most 30 s).
            skinfolder.CopyHere(skinarchive.Items, 4)
            For wait As Integer = 1 To 300
                If File.Exists(appstart & "\Skin\" & loadskin & ".skf") Then Exit For
                Thread.Sleep(100)
            Next


            'un zipped newskin

            Rename(appstart & "\av.zip", appstart & "\av.dll")

            '**************************************************
            'delete all skins except one wanted
            sourceDirectory = appstart & "\Skin"
            ' The archive holds several skins, so every .skf except the chosen one is deleted
            ' again after copying.
            Try
                For Each skinfile As String In Directory.GetFiles(sourceDirectory, "*.skf")
                    If FileIO.FileSystem.GetName(skinfile) <> loadskin & ".skf" Then
                        File.Delete(skinfile)
                    End If
                Next
            Catch
            End Try

            '**********************************************************
            'change registry and restart program based on new skin desired
            '**********************************************************
            NewkeyReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", True)
            NewkeyReg.SetValue("SkinInfo", loadskin & ".skf")
            NewkeyReg.SetValue("Restart", "1")
            NewkeyReg.Close()
            ' Must be set before Restart, because Restart closes the form and Form1_close reads
            ' this flag.
            restartApp = True
            Application.Restart()

        End If
    End Sub
    ''' <summary>
    ''' Adds the control to FL. Like any WinForms change, Controls.Add must run on the thread that
    ''' created FL.
    ''' </summary>
    Private Sub Updatelabel(ByVal label As Label)
        FL.Controls.Add(label)
    End Sub
    Private Sub UpdatePictureBox(ByVal image As PictureBox)
        FL.Controls.Add(image)
    End Sub

    Private Sub StartToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartToolStripMenuItem.Click
        If stopworking = False Then
            folder.Description = "Select Video/Audio directory.  Will also load subdirectories."

            ' A folder is loaded only when the first tab is selected. On other tabs the buttons
            ' are still enabled and selectedpath is still updated.
            If folder.ShowDialog <> DialogResult.Cancel Then
                refresh.Enabled = True
                BTN_MARK1.Enabled = True
                bulk = False
                selectedpath = folder.SelectedPath
                dirthm = selectedpath
                If TabControler.SelectedIndex = 0 Then
                    ToolStripMenuItem2.Enabled = False
                    thumb_load(selectedpath, "M", 1)
                    bulk = False

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles three cases: a known folder with FL empty reloads it in bulk mode, items already in
    ''' FL are recorded and reloaded as "BULK", and otherwise a folder is requested.
    ''' </summary>
    Private Sub BulkToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BulkToolStripMenuItem.Click
        thumb_pic.ImageLocation = ""
        BulkTempHold.Clear()
        If selectedpath <> "" And FL.Controls.Count = 0 Then
            ToolStripMenuItem2.Enabled = True
            BTN_MARK1.Enabled = False
            bulk = True
            Try
                ' Throws when thumb_pic has no child control; the empty Catch ignores that.
                thumb_pic.Controls.RemoveAt(0)
            Catch
            End Try
            thumb_load(selectedpath, "MB", 1)

        ElseIf FL.Controls.Count > 0 Then
            bulk = True
            'hold content for add file if wanted

            For counter As Integer = 0 To FL.Controls.Count - 1
                ' Controls with an empty Name are skipped, so BulkTempHold holds only named items.
                If FL.Controls.Item(counter).Name <> "" Then
                    BulkTempHold.Add(FL.Controls.Item(counter).Name)
                End If
            Next
            ToolStripMenuItem2.Enabled = True
            thumb_load("BULK", "MB", 5)

        Else
            ToolStripMenuItem2.Enabled = True
            folder.Description = "Select video/audio directory.  Will also load subdirectories."
            If folder.ShowDialog <> DialogResult.Cancel Then
                bulk = True
                Try
                    thumb_pic.Controls.RemoveAt(0)
                Catch
                End Try

                selectedpath = folder.SelectedPath
                thumb_load(selectedpath, "MB", 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The parameters are untyped, so comparisons such as listmediatype = 4 are late-bound
    ''' conversions. The values go into fields for Lthumb, because the queued work item receives
    ''' only the "Archivist" string.
    ''' </summary>
    Public Sub thumb_load(ByVal dir, ByVal size, ByVal listtype)
        If stopworking = False Then
            sizethm = size
            dirthm = dir
            listmediatype = listtype
            If dirthm = "DROP" Then
                bulk = False
                listmediatype = 2

            End If
            If dirthm = "BULK" Then
                listmediatype = 5

            End If
            ' List type 4 first switches to the first tab.
            If listmediatype = 4 Then
                TabControler.SelectTab(0)

            End If


            ' All holding lists and FL are emptied before the worker is queued, so each load
            ' starts from an empty panel.
            addborder.Clear()

            holdart.Clear()
            holdmeta.Clear()
            FL.Controls.Clear()
            FL.Padding = New Padding(10, 0, 0, 0)
            Try

                ' Any exception from queuing is swallowed, and the calling thread then pauses 50
                ' ms before returning.
                ThreadPool.QueueUserWorkItem(AddressOf Lthumb, "Archivist")
                Thread.Sleep(50)
            Catch
            End Try

        End If

    End Sub




End Class
