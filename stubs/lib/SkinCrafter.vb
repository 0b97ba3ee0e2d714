' Stand-in for the SkinCrafter skin engine (DMSoft.SkinCrafter). A skin engine is a renderer, and none
' runs here: these members let the program's calls run and draw nothing.
Namespace DMSoft

    Public Class SkinCrafter

        Public Shared Sub Init()
        End Sub

        Public Sub InitLicenKeys(ByVal userName As String, ByVal company As String, ByVal email As String, ByVal key As String)
        End Sub

        Public Sub InitDecoration(ByVal decorate As Boolean)
        End Sub

        Public Sub LoadSkinFromFile(ByVal skinFile As String)
        End Sub

        Public Sub ApplySkin()
        End Sub

        Public Sub ExcludeWnd(ByVal handle As Integer, ByVal exclude As Boolean)
        End Sub

    End Class

End Namespace
