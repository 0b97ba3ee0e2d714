' Handles the search button, marking and unmarking the selected file's edited details, clearing
' the status labels, and the save menu item. Marking stores one pipe-delimited "MARK|" record in
' holdmeta for selectname, replacing an earlier entry that contains that name. Unmarking strips
' the prefix and re-adds the record. Saving first checks a registry day count against maxdaycount
' when nag is set. In bulk mode it confirms the checked thumbnails, rebuilds holdart and holdmeta
' for every checked file from the current image and fields, and then calls SAVE with
' ToolStripMenuItem2 disabled.
Option Explicit On
Imports System.Web
Imports System.IO
Imports System.Xml.XPath
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' When search2 is ticked, the box text is passed as the filter; otherwise an empty string
        ' is passed.
        If search2.Checked Then
            thumb_artwork(txtsearch.Text)
        Else
            thumb_artwork("")
        End If
    End Sub


    Private Sub txtsearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsearch.TextChanged
        ' Typing in the search box ticks search2, so the next button click filters by the typed
        ' text.
        search2.Checked = True
    End Sub

    Private Sub BTN_MARK1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_MARK1.Click, BTN_MARK2.Click
        markmeta()
    End Sub


    Public Sub markmeta()

        Try
            ToolStripMenuItem2.Enabled = True
            ' InStr finds the first entry that contains selectname anywhere in it. Exit For is
            ' needed because RemoveAt shifts later items while the loop bound stays at the old
            ' count.
            For j = 0 To holdmeta.Count - 1
                If InStr(holdmeta.Item(j), selectname) > 0 Then
                    holdmeta.RemoveAt(j)
                    Exit For
                End If
            Next

            ' The record has 19 fields: "MARK", the file name, then 17 field values in this fixed
            ' order. For example, "MARK|a.mp4|Title|Artist|..." ends with the description.
            holdmeta.Add("MARK|" & selectname.ToString & "|" & M_Name.Text & "|" & M_Artist.Text & "|" & M_Year.Text & "|" & M_Album_Artist.Text & "|" & M_Track1.Text & "|" & M_Album.Text & "|" & M_Disk1.Text & "|" & M_Grouping.Text & "|" & M_BPM.Text & "|" & M_Composer.Text & "|" & M_Comments.Text & "|" & M_Genre.Text & "|" & M_Show.Text & "|" & M_SeasonNum.Text & "|" & M_EpisodeID.Text & "|" & M_EpisodeNum.Text & "|" & M_Description.Text)
            markedon1.Visible = True
            markedon1.Enabled = True
            BTN_MARK1.Visible = False
            BTN_MARK2.Visible = False
            ' Disabling both groups freezes the marked values until unmarkmeta re-enables them.
            GBINFO.Enabled = False
            GBVIDEO.Enabled = False
        Catch
            MsgBox("Please select a file.", MsgBoxStyle.Exclamation, "No file selected")
        End Try

    End Sub

    Private Sub markedon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles markedon1.Click
        unmarkmeta()
    End Sub


    Public Sub unmarkmeta()

        Dim mystored As String = String.Empty


        '//////find it in the marked for metadata arraylist and pull it out
        For j = 0 To holdmeta.Count - 1
            If InStr(holdmeta.Item(j), selectname) > 0 Then
                '//////if found grab out original edited data

                mystored = Mid(holdmeta.Item(j), 6, Len(holdmeta.Item(j)))

                '///////remove this item from the arraylist
                holdmeta.RemoveAt(j)

                '//////buils out arraylist with original edited data
                holdmeta.Add(mystored)
                ' Stops after the first match, as removing and adding changes the indices still to
                ' be visited.
                Exit For
            End If
        Next

        markedon1.Visible = False
        markedon1.Enabled = False
        BTN_MARK1.Visible = True
        BTN_MARK2.Visible = True
        GBINFO.Enabled = True
        GBVIDEO.Enabled = True
    End Sub
    ''' <summary>
    ''' Clears the current picture and the five status labels.
    ''' </summary>
    Public Sub resetstats()
        currentpic.ImageLocation = ""
        mfilename.Text = ""
        countdown.Text = ""
        wmetadata.Text = ""
        wartwork.Text = ""
        upnext.Text = ""
    End Sub


    Private Sub ToolStripMenuItem2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim daycount As Integer = 0
        '///////ENFORCE DEMO LIMITS/ENDS
        Dim regKey As RegistryKey 'Declare registry key variable
        ' Opens the key read-only. A value missing from it makes CInt(Nothing) give 0, so the
        ' count passes.
        regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False) ' Open the registry key 
        daycount = CInt(regKey.GetValue("DayCount")) 'Retrieve the Open count Value
        regKey.Close()

        ' Blocks only when nag is True and the count is strictly greater, so with maxdaycount 10 a
        ' count of 11 stops and 10 continues. The three flags are set before leaving without
        ' saving.
        If daycount > maxdaycount And nag = True Then
            MsgBox("FREE DEMO save limit reached.  Please register to remove this limitation.", MsgBoxStyle.Exclamation, "FREE DEMO save limit reached")
            Me.killjob = True
            stopworking = True
            badreg = True 'force it again
            Exit Sub
        End If
        '//////ENFORCE DEMO LIMITS/ENDS

        If bulk = True Then
            Dim message As String = "BULK WARNING!  The following files will all have the same selected image and/or metadata encoded..." & vbLf & vbLf
            ' Only children whose first child control is a CheckBox count. The Try skips children
            ' that have no child controls. Path.GetFileName trims the control's Name to its file
            ' part for the message.
            For i = 0 To FL.Controls.Count - 1
                Try
                    If TypeOf FL.Controls.Item(i).Controls.Item(0) Is System.Windows.Forms.CheckBox Then
                        Dim thumbbox As CheckBox = FL.Controls.Item(i).Controls.Item(0)
                        If thumbbox.Checked = True Then
                            Dim filename As String = FL.Controls.Item(i).Name
                            filename = Path.GetFileName(filename)
                            message = message & filename & ", "
                        End If
                    End If
                Catch
                End Try
            Next
            message = message & vbLf & vbLf & "IS THIS OK?"

            ' Answering No leaves holdart and holdmeta unchanged.
            If MsgBox(message, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "ATTENTION") = MsgBoxResult.No Then
                Exit Sub
            End If


            ' A bulk save replaces every earlier single-file mark with one image and one set of
            ' details for the checked files. The earlier marks are kept aside in case no image is
            ' selected.
            Dim keptart As New ArrayList(holdart), keptmeta As New ArrayList(holdmeta)
            holdart.Clear()
            holdmeta.Clear()

            '////////////BUILD BULK DATA
            For i = 0 To FL.Controls.Count - 1
                Try
                    If TypeOf FL.Controls.Item(i).Controls.Item(0) Is System.Windows.Forms.CheckBox Then
                        Dim thumbbox As CheckBox = FL.Controls.Item(i).Controls.Item(0)
                        If thumbbox.Checked = True Then
                            '////FOR ARTWORK OK
                            '/////FOR METADATA OK
                            If thumb_pic.ImageLocation <> "" Then
                                ' Each art entry is "image path|file name", one per checked file,
                                ' all with the same image.
                                holdart.Add(thumb_pic.ImageLocation & "|" & FL.Controls.Item(i).Name) 'was checked add to "to do list"
                                holdmeta.Add("MARK|" & FL.Controls.Item(i).Name & "|" & M_Name.Text & "|" & M_Artist.Text & "|" & M_Year.Text & "|" & M_Album_Artist.Text & "|" & M_Track1.Text & "|" & M_Album.Text & "|" & M_Disk1.Text & "|" & M_Grouping.Text & "|" & M_BPM.Text & "|" & M_Composer.Text & "|" & M_Comments.Text & "|" & M_Genre.Text & "|" & M_Show.Text & "|" & M_SeasonNum.Text & "|" & M_EpisodeID.Text & "|" & M_EpisodeNum.Text & "|" & M_Description.Text)
                            Else
                                '/////NO ARTWORK SO EXIT THE SAVE BULK AND TELL THEM TO SELECT OR DROP AN IMAGE
                                holdart.AddRange(keptart)
                                ' Puts the kept earlier marks back and re-enables the menu, so the
                                ' user can pick an image and save again.
                                holdmeta.AddRange(keptmeta)
                                MsgBox("Please select a new poster image or drag and drop an image.", MsgBoxStyle.Exclamation, "No image selected")
                                Me.ToolStripMenuItem2.Enabled = True
                                Exit Sub
                            End If
                        End If
                    End If
                Catch
                End Try
            Next
            '////////////BUILD BULK DATA

            Me.ToolStripMenuItem2.Enabled = False
            ' The menu stays disabled while SAVE runs on the rebuilt lists.
            SAVE()
        Else
            '////////NOT BULK
            Me.ToolStripMenuItem2.Enabled = False
            ' Outside bulk mode, SAVE uses holdart and holdmeta exactly as they were built by
            ' earlier marks.
            SAVE()
        End If

    End Sub

End Class
