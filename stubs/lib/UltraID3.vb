' Stand-in for HundredMilesSoftware's UltraID3Lib: an ID3v2.3 reader and writer for .mp3 files that
' hands the file work on to TagLibSharp. Only the members that the program calls are here.
Imports System.Drawing.Imaging
Imports TagLib

Namespace HundredMilesSoftware.UltraID3Lib

    Public Enum FrameTypes
        PictureFrame = 6
    End Enum

    Public Enum MultipleInstanceFrameTypes
        PictureFrame = 6
    End Enum

    Public Enum TextEncodingTypes
        UTF16 = 1
    End Enum

    Public Class UltraID3

        Private fileRead As String
        Private tag As New ID3v23Tag

        ''' <summary>Reads the file's ID3v2 tag: its text fields and its picture frames.</summary>
        Public Sub Read(ByVal path As String)
            tag = New ID3v23Tag
            fileRead = path
            Using media As TagLib.File = TagLib.File.Create(path)
                Dim id3 As TagLib.Id3v2.Tag = CType(media.GetTag(TagTypes.Id3v2, False), TagLib.Id3v2.Tag)
                If id3 Is Nothing Then Return
                tag.Title = If(id3.Title, "")
                tag.Artist = If(id3.JoinedPerformers, "")
                tag.Album = If(id3.Album, "")
                tag.Genre = If(id3.JoinedGenres, "")
                tag.Comments = If(id3.Comment, "")
                If id3.Year > 0 Then tag.Year = CShort(id3.Year)
                If id3.Track > 0 Then tag.TrackNum = CShort(id3.Track)
                If id3.TrackCount > 0 Then tag.TrackCount = CShort(id3.TrackCount)
                For Each frame As TagLib.Id3v2.AttachmentFrame In id3.GetFrames(Of TagLib.Id3v2.AttachmentFrame)()
                    tag.Frames.Add(New ID3PictureFrame(frame))
                Next
            End Using
        End Sub

        ''' <summary>Writes ID3v23Tag's fields and its picture frames into the file last read.</summary>
        Public Sub Write()
            Using media As TagLib.File = TagLib.File.Create(fileRead)
                Dim id3 As TagLib.Id3v2.Tag = CType(media.GetTag(TagTypes.Id3v2, True), TagLib.Id3v2.Tag)
                id3.Version = 3
                id3.Title = tag.Title
                id3.Performers = Listed(tag.Artist)
                id3.Album = tag.Album
                id3.Genres = Listed(tag.Genre)
                id3.Comment = tag.Comments
                id3.Year = If(tag.Year.HasValue, CUInt(tag.Year.Value), 0UI)
                id3.Track = If(tag.TrackNum.HasValue, CUInt(tag.TrackNum.Value), 0UI)
                id3.TrackCount = If(tag.TrackCount.HasValue, CUInt(tag.TrackCount.Value), 0UI)
                id3.RemoveFrames("APIC")
                For Each picture As ID3PictureFrame In tag.Frames.GetFrames(MultipleInstanceFrameTypes.PictureFrame)
                    id3.AddFrame(picture.ToAttachment())
                Next
                media.Save()
            End Using
        End Sub

        Private Shared Function Listed(ByVal value As String) As String()
            If String.IsNullOrEmpty(value) Then Return New String() {}
            Return New String() {value}
        End Function

        ''' <summary>Re-encodes text: its bytes in the first encoding read in the second.</summary>
        Public Shared Function GetCustomEncodedText(ByVal text As String, ByVal fromEncoding As System.Text.Encoding, ByVal toEncoding As System.Text.Encoding) As String
            Return toEncoding.GetString(fromEncoding.GetBytes(text))
        End Function

        Public ReadOnly Property ID3v23Tag As ID3v23Tag
            Get
                Return tag
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return tag.Title
            End Get
        End Property

        Public ReadOnly Property Artist As String
            Get
                Return tag.Artist
            End Get
        End Property

        Public ReadOnly Property Album As String
            Get
                Return tag.Album
            End Get
        End Property

        Public ReadOnly Property Genre As String
            Get
                Return tag.Genre
            End Get
        End Property

        Public ReadOnly Property Comments As String
            Get
                Return tag.Comments
            End Get
        End Property

        Public ReadOnly Property Year As Short?
            Get
                Return tag.Year
            End Get
        End Property

        Public ReadOnly Property TrackNum As Short?
            Get
                Return tag.TrackNum
            End Get
        End Property

        Public ReadOnly Property TrackCount As Short?
            Get
                Return tag.TrackCount
            End Get
        End Property

    End Class

    Public Class ID3v23Tag
        Public Property WriteFlag As Boolean
        Public Property Title As String = ""
        Public Property Artist As String = ""
        Public Property Album As String = ""
        Public Property Genre As String = ""
        Public Property Comments As String = ""
        Public Property Year As Short?
        Public Property TrackNum As Short?
        Public Property TrackCount As Short?
        Public ReadOnly Property Frames As New ID3FrameCollection
    End Class

    Public MustInherit Class ID3Frame
        Public MustOverride ReadOnly Property FrameType As FrameTypes
    End Class

    Public Class ID3FrameCollection
        Inherits ObjectModel.Collection(Of ID3Frame)

        Public Function GetFrames(ByVal frameType As MultipleInstanceFrameTypes) As ID3FrameCollection
            Dim found As New ID3FrameCollection
            For Each frame As ID3Frame In Me
                If CInt(frame.FrameType) = CInt(frameType) Then found.Add(frame)
            Next
            Return found
        End Function

        ''' <summary>Puts the given frames in place of every frame of that type.</summary>
        Public Sub ReplaceFrames(ByVal frames As ID3FrameCollection, ByVal frameType As FrameTypes)
            Dim keep As New List(Of ID3Frame)(frames)
            For i As Integer = Count - 1 To 0 Step -1
                If Item(i).FrameType = frameType Then RemoveAt(i)
            Next
            For Each frame As ID3Frame In keep
                Add(frame)
            Next
        End Sub
    End Class

    Public Class ID3PictureFrame
        Inherits ID3Frame

        Public Property Picture As System.Drawing.Image
        Public Property [Type] As Integer
        Public Property Description As String = ""
        Public Property TextEncodingType As TextEncodingTypes
        Private ReadOnly stored As TagLib.Id3v2.AttachmentFrame

        Public Sub New()
        End Sub

        Friend Sub New(ByVal frame As TagLib.Id3v2.AttachmentFrame)
            stored = frame
            Type = CInt(frame.Type)
            Description = frame.Description
            Try
                Picture = System.Drawing.Image.FromStream(New MemoryStream(frame.Data.Data))
            Catch
            End Try
        End Sub

        Public Overrides ReadOnly Property FrameType As FrameTypes
            Get
                Return FrameTypes.PictureFrame
            End Get
        End Property

        Friend Function ToAttachment() As TagLib.Id3v2.AttachmentFrame
            If stored IsNot Nothing Then Return stored
            Dim jpeg As New MemoryStream
            Picture.Save(jpeg, ImageFormat.Jpeg)
            Dim frame As New TagLib.Id3v2.AttachmentFrame(New TagLib.Picture(New ByteVector(jpeg.ToArray())))
            frame.MimeType = "image/jpeg"
            frame.Type = CType(Type, PictureType)
            frame.Description = Description
            frame.TextEncoding = If(TextEncodingType = TextEncodingTypes.UTF16, StringType.UTF16, StringType.Latin1)
            Return frame
        End Function
    End Class

End Namespace
