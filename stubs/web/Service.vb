' Stand-in for the web services that Smart Cover Art asks and these machines can't reach: the iTunes
' movie search (https), AcoustID's lookup, last.fm's track.getinfo, the three IMDb pages that AutoCover
' reads, the two licence checks (which always refuse), and the posters, covers and trailer previews
' that its answers link to. It is an HTTP proxy on 127.0.0.1: the program reaches it through the
' http_proxy setting, and each request is answered by its Host from catalogue.json beside it. https
' comes as CONNECT and is answered with a certificate for its host from a CA of the service's own
' (ca.crt beside the service, also served at http://127.0.0.1:<port>/ca.crt, which the start command
' makes Mono trust).
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Text.Json
Imports System.Web

Public Module Service

    Public Class Movie
        Public Property TrackId As Integer
        Public Property Imdb As String
        Public Property Title As String
        Public Property Released As String
        Public Property Genre As String
        Public Property Rating As String
        Public Property Director As String
        Public Property Description As String
        Public Property Color As String
        Public Property Preview As String
    End Class

    Public Class Track
        Public Property Id As Integer
        Public Property Artist As String
        Public Property Title As String
        Public Property Album As String
        Public Property Position As Integer
        Public Property Tag As String
        Public Property Published As String
        Public Property Summary As String
        Public Property Color As String
    End Class

    Public Class Recording
        Public Property Id As String
        Public Property Duration As Integer
        Public Property Title As String
        Public Property Artist As String
        Public Property Fingerprint As String
    End Class

    Public Class Catalogue
        Public Property Movies As List(Of Movie)
        Public Property Tracks As List(Of Track)
        Public Property Recordings As List(Of Recording)
    End Class

    Private known As Catalogue
    Private authority As X509Certificate2
    Private ReadOnly sites As New Dictionary(Of String, X509Certificate2)

    ''' <summary>Listens on 127.0.0.1 at the port given (8642 by default).</summary>
    Public Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8642)
        Dim text As String = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "catalogue.json"))
        known = JsonSerializer.Deserialize(Of Catalogue)(text, New JsonSerializerOptions With {.PropertyNameCaseInsensitive = True})
        authority = LoadAuthority(AppContext.BaseDirectory)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("web stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Task.Run(Sub() Serve(client))
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As Stream = client.GetStream()
                Dim head As List(Of String) = ReadHead(stream)
                If head Is Nothing Then Return
                Dim request() As String = head(0).Split(" "c)
                Dim target As Uri
                If request(0) = "CONNECT" Then
                    Dim host As String = request(1).Split(":"c)(0)
                    Dim established() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                    stream.Write(established, 0, established.Length)
                    Dim tls As New SslStream(stream)
                    tls.AuthenticateAsServer(SiteCertificate(host))
                    stream = tls
                    head = ReadHead(stream)
                    If head Is Nothing Then Return
                    target = New Uri("https://" & host & head(0).Split(" "c)(1))
                ElseIf request(1).StartsWith("/") Then
                    Dim host As String = head.First(Function(h) h.StartsWith("Host:", StringComparison.OrdinalIgnoreCase)).Substring(5).Trim()
                    target = New Uri("http://" & host & request(1))
                Else
                    target = New Uri(request(1))
                End If
                Dim answer As Answer = Route(target)
                Console.WriteLine(answer.Status & " " & target.ToString())
                Dim reply() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & answer.Status & vbCrLf & "Content-Type: " & answer.Type & vbCrLf &
                                                              "Content-Length: " & answer.Body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(reply, 0, reply.Length)
                stream.Write(answer.Body, 0, answer.Body.Length)
                stream.Flush()
            End Using
        Catch ex As Exception
            Console.WriteLine("error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>The request line and headers, up to the blank line.</summary>
    Private Function ReadHead(ByVal stream As Stream) As List(Of String)
        Dim bytes As New List(Of Byte)
        Do
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Return Nothing
            bytes.Add(CByte(b))
        Loop Until bytes.Count >= 4 AndAlso bytes(bytes.Count - 1) = 10 AndAlso bytes(bytes.Count - 3) = 10
        Return Encoding.ASCII.GetString(bytes.ToArray()).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
    End Function

    Private Class Answer
        Public Status As String = "200 OK"
        Public Type As String
        Public Body() As Byte

        Public Sub New(ByVal type As String, ByVal body() As Byte)
            Me.Type = type
            Me.Body = body
        End Sub

        Public Sub New(ByVal type As String, ByVal text As String)
            Me.New(type, Encoding.UTF8.GetBytes(text))
        End Sub
    End Class

    Private Function Route(ByVal target As Uri) As Answer
        Dim query = HttpUtility.ParseQueryString(target.Query)
        Dim segments() As String = target.AbsolutePath.Trim("/"c).Split("/"c)
        Select Case target.Host.ToLowerInvariant()
            Case "itunes.apple.com"
                If segments(0) = "search" Then Return New Answer("text/javascript; charset=utf-8", ITunesSearch(query("term")))
                If segments(0) = "artwork" Then Return Picture(known.Movies.FirstOrDefault(Function(m) m.TrackId & ".png" = segments(1))?.Color, 100, 100)
                If segments(0) = "previews" Then
                    Dim movie As Movie = known.Movies.FirstOrDefault(Function(m) m.TrackId & ".m4v" = segments(1))
                    If movie IsNot Nothing Then Return New Answer("video/x-m4v", File.ReadAllBytes(Path.Combine(AppContext.BaseDirectory, movie.Preview)))
                End If
            Case "api.acoustid.org"
                If target.AbsolutePath = "/v2/lookup" Then Return New Answer("text/xml; charset=utf-8", AcoustIdLookup(query("fingerprint")))
            Case "ws.audioscrobbler.com"
                If segments(0) = "2.0" AndAlso query("method") = "track.getinfo" Then Return New Answer("text/xml; charset=utf-8", TrackInfo(query("artist"), query("track")))
                If segments(0) = "covers" Then Return Picture(known.Tracks.FirstOrDefault(Function(t) t.Id & ".png" = segments(1))?.Color, 300, 300)
            Case "www.imdb.com"
                If segments(0) = "find" Then Return New Answer("text/html; charset=utf-8", ImdbFind(query("q")))
                ' A title is found here only when its id is in the catalogue. Any other title id,
                ' or any page other than find, title, mediaviewer and images, falls through to the
                ' 404 at the end, unlike the real site.
                Dim movie As Movie = known.Movies.FirstOrDefault(Function(m) segments.Length > 1 AndAlso segments(1).StartsWith(m.Imdb))
                If movie IsNot Nothing AndAlso segments(0) = "title" AndAlso segments.Length = 2 Then
                    Return New Answer("text/html; charset=utf-8", "<html><body><h1>" & movie.Title & "</h1><div class=""poster""><a href=""/title/" & movie.Imdb &
                                      "/mediaviewer/rm" & movie.TrackId & """> <img alt=""" & movie.Title & " Poster"" src=""http://www.imdb.com/images/" & movie.Imdb & "-small.png"" /></a></div></body></html>")
                End If
                If movie IsNot Nothing AndAlso segments(0) = "title" AndAlso segments.Length = 4 AndAlso segments(2) = "mediaviewer" Then
                    Return New Answer("text/html; charset=utf-8", "<html><body><img class=""cursor-default"" src=""http://www.imdb.com/images/" & movie.Imdb & ".png"" /></body></html>")
                End If
                If movie IsNot Nothing AndAlso segments(0) = "images" Then Return Picture(movie.Color, If(segments(1).Contains("-small"), 67, 200), If(segments(1).Contains("-small"), 98, 300))
            Case "127.0.0.1"
                ' The CA that signs this service's https answers, for the start command to trust.
                If target.AbsolutePath = "/ca.crt" Then Return New Answer("application/x-pem-file", authority.ExportCertificatePem())
            Case "www.licensing.example", "www.vendor.example"
                ' The licence server's stand-in refuses every key: neither --REGISTERED-- nor --KEYTAKEN--.
                If target.AbsolutePath = "/smartcoverart/authen/default.aspx" Then Return New Answer("text/html", "--NOTISSUED--")
        End Select
        ' Any host or path not routed above gets this 404, including the routed hosts' other
        ' endpoints, which the real services would answer.
        Return New Answer("text/plain", "not found") With {.Status = "404 Not Found"}
    End Function

    ''' <summary>Movies whose title holds every word of the term.</summary>
    Private Function Matches(ByVal term As String) As List(Of Movie)
        Dim words() As String = If(term, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        If words.Length = 0 Then Return New List(Of Movie)
        Return known.Movies.Where(Function(m) words.All(Function(w) m.Title.IndexOf(w, StringComparison.OrdinalIgnoreCase) >= 0)).ToList()
    End Function

    Private Function ITunesSearch(ByVal term As String) As String
        Dim results As New List(Of String)
        For Each m As Movie In Matches(term)
            results.Add("{""wrapperType"":""track"", ""kind"":""feature-movie"", ""trackId"":" & m.TrackId & ", ""artistName"":" & Json(m.Director) &
                        ", ""trackName"":" & Json(m.Title) & ", ""previewUrl"":""http://itunes.apple.com/previews/" & m.TrackId & ".m4v""" &
                        ", ""artworkUrl100"":""http://itunes.apple.com/artwork/" & m.TrackId & ".png"", ""releaseDate"":""" & m.Released & "T07:00:00Z""" &
                        ", ""primaryGenreName"":" & Json(m.Genre) & ", ""contentAdvisoryRating"":" & Json(m.Rating) & ", ""longDescription"":" & Json(m.Description) & "}")
        Next
        Return "{" & vbLf & " ""resultCount"":" & results.Count & "," & vbLf & " ""results"": [" & vbLf & String.Join(", " & vbLf, results) & "]" & vbLf & "}" & vbLf
    End Function

    Private Function Json(ByVal value As String) As String
        Return JsonSerializer.Serialize(value)
    End Function

    ''' <summary>The reference recording whose fingerprint is the one that arrives.</summary>
    Private Function AcoustIdLookup(ByVal fingerprint As String) As String
        Dim found As Recording = known.Recordings.FirstOrDefault(Function(r) r.Fingerprint = If(fingerprint, "").Trim())
        Dim results As String = ""
        If found IsNot Nothing Then
            results = "<result><id>" & found.Id & "</id><score>0.98</score><recordings><recording><id>" & found.Id & "</id><duration>" & found.Duration &
                      "</duration><title>" & Xml(found.Title) & "</title><artists><artist><id>" & found.Id & "</id><name>" & Xml(found.Artist) &
                      "</name></artist></artists></recording></recordings></result>"
        End If
        Return "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<response><status>ok</status><results>" & results & "</results></response>" & vbLf
    End Function

    Private Function Xml(ByVal value As String) As String
        Return System.Security.SecurityElement.Escape(value)
    End Function

    Private Function TrackInfo(ByVal artist As String, ByVal title As String) As String
        Dim t As Track = known.Tracks.FirstOrDefault(Function(x) String.Equals(x.Artist, Trim(artist), StringComparison.OrdinalIgnoreCase) AndAlso
                                                            String.Equals(x.Title, Trim(title), StringComparison.OrdinalIgnoreCase))
        If t Is Nothing Then
            Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<lfm status=""failed""><error code=""6"">Track not found</error></lfm>" & vbLf
        End If
        Dim cover As String = "http://ws.audioscrobbler.com/covers/" & t.Id & ".png"
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<lfm status=""ok"">" & vbLf & "<track>" & vbLf &
               "  <name>" & Xml(t.Title) & "</name>" & vbLf &
               "  <artist>" & vbLf & "    <name>" & Xml(t.Artist) & "</name>" & vbLf & "  </artist>" & vbLf &
               "  <album position=""" & t.Position & """>" & vbLf & "    <artist>" & Xml(t.Artist) & "</artist>" & vbLf & "    <title>" & Xml(t.Album) & "</title>" & vbLf &
               "    <image size=""medium"">" & cover & "</image>" & vbLf & "    <image size=""extralarge"">" & cover & "</image>" & vbLf & "  </album>" & vbLf &
               "  <toptags>" & vbLf & "    <tag>" & vbLf & "      <name>" & Xml(t.Tag) & "</name>" & vbLf & "    </tag>" & vbLf & "  </toptags>" & vbLf &
               "  <wiki>" & vbLf & "    <published>" & t.Published & "</published>" & vbLf & "    <summary><![CDATA[" & t.Summary & "]]></summary>" & vbLf & "  </wiki>" & vbLf &
               "</track>" & vbLf & "</lfm>" & vbLf
    End Function

    Private Function ImdbFind(ByVal q As String) As String
        Dim found As List(Of Movie) = Matches(q)
        Dim page As New StringBuilder("<html><body><h1>Search results</h1>")
        If found.Count > 0 Then
            page.Append("<div class=""findSection""><h3 class=""findSectionHeader""><a name=""tt""></a>Titles</h3><table class=""findList"">")
            For Each m As Movie In found
                page.Append("<tr class=""findResult""><td class=""primary_photo""><a href=""/title/" & m.Imdb & "/"" ><img src=""http://www.imdb.com/images/" & m.Imdb &
                            "-small.png"" /></a></td><td class=""result_text""><a href=""/title/" & m.Imdb & "/"">" & m.Title & "</a> (" & m.Released.Substring(0, 4) & ")</td></tr>")
            Next
            page.Append("</table></div>")
        Else
            page.Append("<p>No results found.</p>")
        End If
        Return page.Append("</body></html>").ToString()
    End Function

    ''' <summary>A poster or cover drawn in the entry's colour, with a darker band, as PNG.</summary>
    Private Function Picture(ByVal color As String, ByVal width As Integer, ByVal height As Integer) As Answer
        If color Is Nothing Then Return New Answer("text/plain", "not found") With {.Status = "404 Not Found"}
        Dim rgb() As Byte = Convert.FromHexString(color)
        Dim raw As New MemoryStream
        For y As Integer = 0 To height - 1
            raw.WriteByte(0)
            Dim shade As Integer = If(y > height * 2 \ 3, 2, 1)
            For x As Integer = 0 To width - 1
                For Each c As Byte In rgb
                    raw.WriteByte(CByte(c \ shade))
                Next
            Next
        Next
        Dim png As New MemoryStream
        png.Write({137, 80, 78, 71, 13, 10, 26, 10}, 0, 8)
        Dim header As New MemoryStream
        header.Write(BigEndian(width), 0, 4)
        header.Write(BigEndian(height), 0, 4)
        header.Write({8, 2, 0, 0, 0}, 0, 5)
        Chunk(png, "IHDR", header.ToArray())
        Dim packed As New MemoryStream
        Using z As New ZLibStream(packed, CompressionLevel.Optimal, True)
            z.Write(raw.ToArray(), 0, CInt(raw.Length))
        End Using
        Chunk(png, "IDAT", packed.ToArray())
        Chunk(png, "IEND", New Byte() {})
        Return New Answer("image/png", png.ToArray())
    End Function

    Private Sub Chunk(ByVal png As Stream, ByVal kind As String, ByVal data() As Byte)
        Dim typed() As Byte = Encoding.ASCII.GetBytes(kind).Concat(data).ToArray()
        png.Write(BigEndian(data.Length), 0, 4)
        png.Write(typed, 0, typed.Length)
        png.Write(BigEndian(Crc32(typed)), 0, 4)
    End Sub

    Private Function BigEndian(ByVal value As Long) As Byte()
        Return {CByte((value >> 24) And &HFF), CByte((value >> 16) And &HFF), CByte((value >> 8) And &HFF), CByte(value And &HFF)}
    End Function

    Private Function Crc32(ByVal data() As Byte) As UInteger
        Dim crc As UInteger = &HFFFFFFFFUI
        For Each b As Byte In data
            crc = crc Xor b
            For k As Integer = 1 To 8
                crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1)
            Next
        Next
        Return crc Xor &HFFFFFFFFUI
    End Function

    ''' <summary>The service's own CA, made on the first start and kept in the folder given.</summary>
    Private Function LoadAuthority(ByVal folder As String) As X509Certificate2
        Dim pfx As String = Path.Combine(folder, "ca.pfx")
        If Not File.Exists(pfx) Then
            Using key As RSA = RSA.Create(2048)
                ' A name of its own for each CA made, so that Mono's trust store (kept by name) adds it.
                Dim request As New CertificateRequest("CN=Smart Cover Art web stand-in CA " & DateTime.UtcNow.Ticks, key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
                request.CertificateExtensions.Add(New X509BasicConstraintsExtension(True, False, 0, True))
                request.CertificateExtensions.Add(New X509KeyUsageExtension(X509KeyUsageFlags.KeyCertSign Or X509KeyUsageFlags.CrlSign, True))
                Using made As X509Certificate2 = request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(10))
                    File.WriteAllBytes(pfx, made.Export(X509ContentType.Pfx))
                    File.WriteAllText(Path.Combine(folder, "ca.crt"), made.ExportCertificatePem())
                End Using
            End Using
        End If
        Return X509CertificateLoader.LoadPkcs12FromFile(pfx, Nothing)
    End Function

    ''' <summary>A certificate for the host, signed by the service's CA.</summary>
    Private Function SiteCertificate(ByVal host As String) As X509Certificate2
        SyncLock sites
            If Not sites.ContainsKey(host) Then
                Using key As RSA = RSA.Create(2048)
                    Dim request As New CertificateRequest("CN=" & host, key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
                    Dim names As New SubjectAlternativeNameBuilder()
                    names.AddDnsName(host)
                    request.CertificateExtensions.Add(names.Build())
                    request.CertificateExtensions.Add(New X509EnhancedKeyUsageExtension(New OidCollection From {New Oid("1.3.6.1.5.5.7.3.1")}, False))
                    Using made As X509Certificate2 = request.Create(authority, DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1), RandomNumberGenerator.GetBytes(8))
                        Using withKey As X509Certificate2 = made.CopyWithPrivateKey(key)
                            sites(host) = X509CertificateLoader.LoadPkcs12(withKey.Export(X509ContentType.Pfx), Nothing)
                        End Using
                    End Using
                End Using
            End If
            Return sites(host)
        End SyncLock
    End Function

End Module
