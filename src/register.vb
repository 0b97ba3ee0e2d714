Imports Microsoft.Win32

Public Class register

    ''' <summary>
    ''' On load, shows the registered or unregistered panel depending on whether a BuyCode value is
    ''' stored, and prefills the text boxes when it is.
    ''' </summary>
    Private Sub register_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            '' Check if Software is Registered

            Dim organization As String
            Dim userName As String

            organization = String.Empty
            userName = String.Empty

            Dim regKey As RegistryKey
            ' If the key is absent, regKey is Nothing and the next line throws, which is reported
            ' by the Catch below.
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False)

            organization = regKey.GetValue("BuyCode")
            userName = regKey.GetValue("BuyInfo")

            regKey.Close()

            ' Both Nothing and an empty string compare equal to Nothing here, so either one counts
            ' as unregistered.
            If Not organization = Nothing Then
                REGYES.Visible = True
                REGNO.Visible = False
                TextBox1.Text = organization
                TextBox2.Text = userName
                getkey.Visible = False
            Else
                REGNO.Visible = True
                REGYES.Visible = False
            End If

        Catch ex As Exception
            MsgBox("The following error occured - " & ex.Message, MsgBoxStyle.Exclamation, "E r r o r ")
        End Try


    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Try
            ' Requires the second box to contain both "@" and "."; InStr returns 0 when a
            ' character is absent, so "user@host" alone is rejected.
            If InStr(TextBox2.Text, "@") = 0 Or InStr(TextBox2.Text, ".") = 0 Then
                MsgBox("We need your email to properly register the product.  Your email will not be used for any other purpose other than to resend you your key should you lose it.  This should be an email you remember!", MsgBoxStyle.Information, "Need Email")
                Exit Sub
            End If

            Dim LicenceKey As String = String.Empty
            ' The key, the email and the machine name are appended as query parameters exactly as
            ' typed.
            LicenceKey = "http://www.licensing.example/smartcoverart/authen/default.aspx?key=" & TextBox1.Text & "&email=" & TextBox2.Text & "&cpuinfo=" & Environment.MachineName

            'Fetch Mother Page
            Dim resStr As String = String.Empty

            ' A network or HTTP failure is only reported here, which leaves resStr empty, so the
            ' code below shows the "Key Not Issued" message.
            Try
                ' Create a new WebRequest object to the mentioned URL.
                Dim wrWebRequestObject As System.Net.WebRequest
                ' Create the request.
                wrWebRequestObject = System.Net.WebRequest.Create(LicenceKey)
                ' Get the response.
                Dim wrResponseObject As System.Net.WebResponse
                wrResponseObject = wrWebRequestObject.GetResponse()
                ' Read response stream.
                Dim s As System.IO.Stream
                s = wrResponseObject.GetResponseStream()
                ' Get an encoding.
                Dim encode As System.Text.Encoding
                ' Code page 0 yields the system's default encoding for decoding the reply.
                encode = System.Text.Encoding.GetEncoding(0)
                Dim readStream As System.IO.StreamReader
                readStream = New System.IO.StreamReader(s, encode)
                resStr = readStream.ReadToEnd()
                ' Close streams.
                readStream.Close()
                wrWebRequestObject.Abort()
                wrResponseObject.Close()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' The reply is searched for marker substrings, and the registered marker is checked
            ' first.
            If InStr(resStr, "--REGISTERED--") > 0 Then

                '' Register Software

                Dim regKey As RegistryKey
                ' The key is opened writable and must already exist; otherwise the outer Catch
                ' reports the error.
                regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", True)

                regKey.SetValue("BuyCode", Trim(TextBox1.Text))
                regKey.SetValue("BuyInfo", Trim(TextBox2.Text))
                ' The purchase date is stored as text such as 03-07-2024, with the month first.
                regKey.SetValue("BuyDate", Format(Now(), "MM-dd-yyyy"))
                regKey.SetValue("Trial", "OFF")

                regKey.Close()

                MsgBox("Registered Successfully!" & vbLf & "Thank you for your purchase!" & vbLf & vbLf & "You must restart the  application.", MsgBoxStyle.Exclamation, "Registered Successfully!")
                ' The process is killed at once after the message, so no further code or form
                ' cleanup runs, and the new values are read on the next start.
                System.Diagnostics.Process.GetCurrentProcess.Kill()


            ElseIf InStr(resStr, "--KEYTAKEN--") > 0 Then

                ' Key Already Used
                MsgBox("Key entered has already been issued to you.  Please purchase another key or contact support.", MsgBoxStyle.Exclamation, "Key Already Issued")

            Else

                '  Key Not Issued
                MsgBox("Key entered has not been issued to you.  Please purchase another key or contact support.", MsgBoxStyle.Exclamation, "Key Not Issued")

            End If

        Catch ex As Exception
            MsgBox("The following error occured - " & ex.Message, MsgBoxStyle.Exclamation, "E r r o r")
        End Try

    End Sub

    ''' <summary>
    ''' Opens the licensing site in the default browser.
    ''' </summary>
    Private Sub getkey_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles getkey.LinkClicked
        Process.Start("http://www.licensing.example")
    End Sub

End Class
