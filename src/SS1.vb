Imports System.Management
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Shell.Interop
Imports Microsoft.Win32
Imports System.Web


''' <summary>
''' Splash form whose constructor loads and applies a skin before the form's controls are built, and
''' whose Timer2 later swaps it for Form1.
''' </summary>
Public NotInheritable Class SS1

    Public Skinob As New DMSoft.SkinCrafter
    ' Definitions
    Private appstart As String = Application.StartupPath

    ''' <summary>
    ''' Timer2 is switched off first so this handler runs only once; the splash is then hidden and
    ''' the default Form1 instance is shown.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        Me.Hide()
        Form1.Show()

    End Sub

    ''' <summary>
    ''' Skin setup runs before InitializeComponent, and a failure in the Try block falls back to
    ''' Default.skf.
    ''' </summary>
    Sub New()

        DMSoft.SkinCrafter.Init()

        ' SkinCrafter init

        Skinob = New DMSoft.SkinCrafter  ' SkinCrafter component initialization (non visual control)

        ' Initialize SkinCrafter (important)
        Skinob.InitLicenKeys("Licensed User", "", "licensee@mail.example", "YOUR_SKINCRAFTER_LICENSE_KEY")

        '' Enable form decoration support (need for title bar)
        Skinob.InitDecoration(True)

        Try

            Dim SkinName As String
            Dim regKey1 As RegistryKey
            SkinName = String.Empty

            ' If the key does not exist, OpenSubKey returns Nothing and GetValue throws, so
            ' control goes to the Catch and the registry is not written.
            regKey1 = Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", False)

            SkinName = regKey1.GetValue("SkinInfo")
            regKey1.Close()

            ' A missing value comes back as Nothing, and VB treats Nothing = "" as True, so a
            ' first run loads Default.skf and writes the starting values.
            If SkinName = "" Then
                Skinob.LoadSkinFromFile(appstart & "\Skin\Default.skf")
                Skinob.ApplySkin()

                Dim key As Microsoft.Win32.RegistryKey

                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\OWL2", True)

                key.SetValue("SkinInfo", "Default.skf")
                key.SetValue("Restart", "0")
                key.SetValue("Trial", "OFF")
                key.Close()

            Else

                Skinob.LoadSkinFromFile(appstart & "\Skin\" & SkinName)
                Skinob.ApplySkin()


            End If



        Catch
            ' Any failure above, including a stored skin file that cannot load, ends here; an
            ' exception from this fallback escapes the constructor.
            Skinob.LoadSkinFromFile(appstart & "\Skin\Default.skf")
            Skinob.ApplySkin()

        End Try

        InitializeComponent()


    End Sub

End Class
