' Stand-in for the Windows shell's automation object, Shell.Application, a host these machines lack;
' CreateObject("Shell.Application") makes this class. It answers the calls the program makes: a
' file's details in a folder (its size and its duration, read with TagLibSharp), and a .zip file
' opened as a folder whose items are copied out into another folder.
Imports System.IO.Compression
Imports System.Runtime.InteropServices

Namespace Shell32

    <ProgId("Shell.Application")>
    Public Class ShellApplication

        Public Function [NameSpace](ByVal folder As Object) As ShellFolder
            Return New ShellFolder(CStr(folder))
        End Function

    End Class

    ''' <summary>A folder, or a .zip file seen as a folder of its entries.</summary>
    Public Class ShellFolder

        Private ReadOnly location As String

        Friend Sub New(ByVal location As String)
            Me.location = location
        End Sub

        Public Function ParseName(ByVal name As String) As ShellFolderItem
            Return New ShellFolderItem(Path.Combine(location, name))
        End Function

        ''' <summary>Column 1: the size, as in "1.23 MB"; column 27: the duration, as in "00:03:25".</summary>
        Public Function GetDetailsOf(ByVal item As ShellFolderItem, ByVal column As Integer) As String
            Select Case column
                Case 1
                    Return SizeText(New FileInfo(item.Path).Length)
                Case 27
                    Try
                        Using media As TagLib.File = TagLib.File.Create(item.Path)
                            Return media.Properties.Duration.ToString("hh\:mm\:ss")
                        End Using
                    Catch
                        Return ""
                    End Try
            End Select
            Return ""
        End Function

        Private Shared Function SizeText(ByVal bytes As Long) As String
            If bytes < 1024 Then Return bytes & " bytes"
            Dim units() As String = {"KB", "MB", "GB", "TB"}
            Dim value As Double = bytes / 1024
            Dim unit As Integer = 0
            While value >= 1000 AndAlso unit < units.Length - 1
                value /= 1024
                unit += 1
            End While
            ' Three figures, cut rather than rounded: 1,535 bytes is "1.49 KB".
            Dim decimals As Integer = If(value < 10, 2, If(value < 100, 1, 0))
            value = Math.Floor(value * 10 ^ decimals) / 10 ^ decimals
            Return value.ToString("F" & decimals, Globalization.CultureInfo.InvariantCulture) & " " & units(unit)
        End Function

        ''' <summary>The entries of the .zip file that this folder is.</summary>
        Public ReadOnly Property Items As ShellFolderItems
            Get
                Return New ShellFolderItems(location)
            End Get
        End Property

        ''' <summary>Extracts the items of a .zip file into this folder, over files of the same name.</summary>
        Public Sub CopyHere(ByVal items As ShellFolderItems, Optional ByVal options As Object = Nothing)
            Using archive As ZipArchive = ZipFile.OpenRead(items.Archive)
                For Each entry As ZipArchiveEntry In archive.Entries
                    entry.ExtractToFile(Path.Combine(location, entry.FullName), True)
                Next
            End Using
        End Sub

    End Class

    Public Class ShellFolderItem

        Public ReadOnly Property Path As String

        Friend Sub New(ByVal path As String)
            Me.Path = path
        End Sub

    End Class

    Public Class ShellFolderItems

        Friend ReadOnly Archive As String

        Friend Sub New(ByVal archive As String)
            Me.Archive = archive
        End Sub

    End Class

End Namespace
