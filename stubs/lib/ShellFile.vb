' Stand-in for the Windows API Code Pack's ShellFile, which hands out the Windows shell's thumbnails;
' that shell is a host these machines lack. A thumbnail here is the file's embedded picture, read
' with TagLibSharp and scaled to the shell's sizes, else a blank bitmap of that size.
Namespace Microsoft.WindowsAPICodePack.Shell

    Public Class ShellFile
        Implements IDisposable

        Private ReadOnly picture As Image

        Private Sub New(ByVal path As String)
            Try
                Using media As TagLib.File = TagLib.File.Create(path)
                    If media.Tag.Pictures.Length > 0 Then
                        picture = Image.FromStream(New MemoryStream(media.Tag.Pictures(0).Data.Data))
                    End If
                End Using
            Catch
                picture = Nothing
            End Try
        End Sub

        Public Shared Function FromFilePath(ByVal path As String) As ShellFile
            Return New ShellFile(path)
        End Function

        Public ReadOnly Property Thumbnail As ShellThumbnail
            Get
                Return New ShellThumbnail(picture)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If picture IsNot Nothing Then picture.Dispose()
        End Sub

    End Class

    Public Class ShellThumbnail

        Private ReadOnly picture As Image

        Friend Sub New(ByVal picture As Image)
            Me.picture = picture
        End Sub

        Public ReadOnly Property MediumBitmap As Bitmap
            Get
                Return Scaled(96)
            End Get
        End Property

        Public ReadOnly Property ExtraLargeBitmap As Bitmap
            Get
                Return Scaled(1024)
            End Get
        End Property

        ''' <summary>The picture fitted into a square of the given side, keeping its proportions.</summary>
        Private Function Scaled(ByVal side As Integer) As Bitmap
            If picture Is Nothing Then
                Dim blank As New Bitmap(side, side)
                Using g As Graphics = Graphics.FromImage(blank)
                    g.Clear(Color.LightGray)
                End Using
                Return blank
            End If
            Dim ratio As Double = Math.Min(side / picture.Width, side / picture.Height)
            Return New Bitmap(picture, Math.Max(1, CInt(picture.Width * ratio)), Math.Max(1, CInt(picture.Height * ratio)))
        End Function

    End Class

End Namespace
