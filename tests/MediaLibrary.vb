''' <summary>
''' A library file for the player stand-ins (MEDIA_LIBRARY) and the commands the web server hands
''' to HSPI.processRequest.
''' </summary>
Public Module MediaLibrary
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "mms-library")
    ' A new file for each load: the stand-ins keep the tracks of a file they have read.
    Public LibraryFile As String
    Public ReadOnly MusicFolder As String = Path.Combine(Application.StartupPath, "html", "homeface", "modules", "music")
    Public ReadOnly CacheFile As String = Path.Combine(Application.StartupPath, "config", "maestromusic", "static.out")

    ''' <summary>name, artist, album, genre, year, track, rating, seconds, kind, BPM, lyrics, artwork.</summary>
    Public Function Track(ByVal ParamArray f() As String) As String
        Dim art As String = If(f(11) = "", "", Path.Combine(Folder, f(11)))
        Return String.Join(vbTab, {f(0), f(1), f(1), f(2), f(3), f(4), f(5), f(6), f(7), f(8), "false", f(9), f(10), art})
    End Function

    ''' <summary>Writes the library file, starts the module with the player and rebuilds the library.</summary>
    Public Sub Load(ByVal player As String)
        Directory.CreateDirectory(Folder)
        Using b As New System.Drawing.Bitmap(300, 200)
            b.Save(Path.Combine(Folder, "gold.jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
            b.Save(Path.Combine(Folder, "help.png"), System.Drawing.Imaging.ImageFormat.Png)
        End Using
        LibraryFile = Path.Combine(Folder, Guid.NewGuid().ToString() & ".txt")
        File.WriteAllLines(LibraryFile, {
            Track("Alpha Song", "Abba", "Gold", "Pop", "1992", "1", "80", "200", "music", "120", "la la\nla", "gold.jpg"),
            Track("Beta Song", "Abba", "Gold", "Pop", "1992", "2", "60", "180", "music", "100", "", "gold.jpg"),
            Track("Gamma Song", "Abba", "Gold", "Pop", "1992", "3", "40", "170", "music", "100", "", ""),
            Track("Delta", "Beatles", "Help", "Rock", "1965", "1", "100", "150", "music", "130", "", "help.png"),
            Track("Epsilon", "2Pac", "Me", "Rap", "1996", "1", "20", "250", "music", "90", "", ""),
            Track("Clip", "Beatles", "Clips", "Rock", "1966", "1", "0", "240", "music video", "0", "", "")})
        Environment.SetEnvironmentVariable("MEDIA_LIBRARY", LibraryFile)
        File.Delete(CacheFile)
        ' Behind the licence check: the state a passed check leaves.
        HSPI.mmslicense = New DeployLX.Licensing.v3.SecureLicense()
        Maestro_Media_Server.My.MySettings.Default.player = player
        HSPI.start()
        Assert.Equal("&sendstatus=success", Ask("refreshlibrary"))
    End Sub

    ''' <summary>Adds a track by an artist the library did not have to the end of the file.</summary>
    Public Sub AppendZappa()
        File.AppendAllLines(LibraryFile, {Track("Zeta", "Zappa", "Hot", "Jazz", "1970", "1", "0", "100", "music", "0", "", "")})
    End Sub

    ''' <summary>The id the Windows Media Player stand-in gives the n-th track of the file.</summary>
    Public Function WmpId(ByVal n As Integer) As String
        Return "{" & n.ToString("D8") & "-0000-0000-0000-000000000000}"
    End Function

    ''' <summary>A command as maestro_webserver hands it on: the name, then its values in order.</summary>
    Public Function Ask(ByVal ParamArray v() As String) As String
        Dim a(9) As String
        For i As Integer = 0 To 9
            a(i) = If(i < v.Length, v(i), "")
        Next
        Return HSPI.processRequest(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9))
    End Function
End Module
