''' <summary>
''' The library, playlist and playback commands with the iTunes player, through
''' HSPI.processRequest as the web server calls it, on the library file of MediaLibrary.
''' </summary>
Public Class ITunesTests
    ''' <summary>
    ''' Every test starts from Load("itunes"), because xUnit builds a new instance for each test.
    ''' </summary>
    Public Sub New()
        Load("itunes")
    End Sub

    <Fact>
    Public Sub TheLibraryListsWhatTheFileHolds()
        ' Replies are ampersand-joined pairs: num gives the count, and listingN gives each entry,
        ' in lowercase and in order, with 2pac before abba.
        Assert.Contains("&num=3&listing1=2pac&listing1_type=all&listing2=abba&listing2_type=all&listing3=beatles", Ask("viewlibrary", "artists", "all"))
        ' The letter # selects names that start with a digit, here only 2pac. A letter selects
        ' names starting with it whatever the case, so B gives beatles.
        Assert.EndsWith("&num=1&listing1=2pac&listing1_type=all", Ask("viewlibrary", "artists", "#"))
        Assert.EndsWith("&num=1&listing1=beatles&listing1_type=all", Ask("viewlibrary", "artists", "B"))
        ' An unknown view still lists the artists.
        Assert.Contains("&listing3=beatles", Ask("viewlibrary", "nosuchview"))
        ' With the last argument true, the album image is written under _albumimages and its web
        ' path comes back URL-encoded.
        Assert.Contains("&num=1&listing1=Gold&listing1_image=%2fhomeface%2fmodules%2fmusic%2f_albumimages%2fabbagold.jpg", Ask("viewlibrary", "albums", "Abba", "", "", "true"))
        Assert.True(File.Exists(Path.Combine(MusicFolder, "_albumimages", "abbagold.jpg")))
        ' The albumlist with all gives four albums sorted by name, each with its artist.
        Assert.Contains("&num=4&listing1=clips&listing1_artist=beatles&listing1_type=all&listing2=gold&listing2_artist=abba", Ask("viewlibrary", "albumlist", "", "all", "", "false"))
        Assert.Contains("&num=3&listing1=pop&listing2=rap&listing3=rock", Ask("viewlibrary", "genrelist"))
        Assert.EndsWith("&num=1&listing1=abba&listing1_type=all", Ask("viewlibrary", "artistbygenre", "", "", "pop"))
        Assert.Contains("&foundletters=", Ask("getlibraryinfo", "artist"))
        ' For Del only a track matches, Delta, so artst and albm are no.
        Assert.Contains("&artst=no&albm=no&trck=yes", Ask("getsearchtypes", "Del"))
        Assert.Contains("&listing7=Delta&listing7_artist=Beatles&listing7_album=Help&listing7_id=4", Ask("searchlibrary", "all", "a", "false"))
    End Sub

    <Fact>
    Public Sub SongsAreLookedUpByArtistAlbumAndGenreWithinTheTrialLimit()
        ' The SHOWALL marker stands for every album of the artist; a trial lists two songs.
        Assert.Contains("&num=2&listing1=Alpha+Song&listing1_id=1&listing1_type=music&listing1_length=200&listing2=Beta+Song", Ask("lookupsongs", "artist", "Abba"))
        Assert.Contains("&num=2&listing1=Alpha+Song", Ask("lookupsongs", "album", "Abba", "Gold"))
        Assert.Contains("&num=2&listing1=Clip&listing1_id=6&listing1_type=musicvideo&listing2=Delta", Ask("lookupsongs", "genre", "", "", "rock"))
        Assert.Contains("&num=2&listing1=Alpha+Song", Ask("viewlibrary", "songsbygenre", "Abba", "", "pop"))
        ' An unknown way of looking up songs replies with failure and nothing else.
        Assert.Equal("&sendstatus=failure", Ask("lookupsongs", "nosuchway"))
    End Sub

    <Fact>
    Public Sub TheLibraryTypeChoosesWhatIsListed()
        ' The library holds music and music videos, but no movies or TV.
        Assert.Equal("&libraryloading=false&hasmusic=true&hasmusicvideos=true&hasmovies=false&hastv=false&sendstatus=success", Ask("getlibrarytypes"))
        ' setlibrary stays in force for later listings. With musicvideos, only beatles is listed
        ' and each entry carries that type.
        Ask("setlibrary", "musicvideos")
        Assert.EndsWith("&num=1&listing1=beatles&listing1_type=musicvideo", Ask("viewlibrary", "artists", "all"))
        Assert.EndsWith("&listing1=clips&listing1_artist=beatles&listing1_type=musicvideo", Ask("viewlibrary", "albumlist", "", "all", "", "false"))
        Ask("setlibrary", "music")
        ' Back on music, the type field reads music instead of all.
        Assert.Contains("&num=3&listing1=2pac&listing1_type=music", Ask("viewlibrary", "artists", "all"))
    End Sub

    <Fact>
    Public Sub AMusicVideoAfterTheSameArtistsMusicIsAMusicVideo()
        AppendZappa()
        ' The file's Zappa music comes before this music-video line, yet Zappa is still listed
        ' under music videos.
        File.AppendAllLines(LibraryFile, {Track("Zeta Live", "Zappa", "Live", "Jazz", "1971", "1", "0", "300", "music video", "0", "", "")})
        ' refreshlibrary rereads the file, picking up the appended lines.
        Ask("refreshlibrary")
        Ask("setlibrary", "musicvideos")
        Assert.Contains("&listing2=zappa&listing2_type=musicvideo", Ask("viewlibrary", "artists", "all"))
        Ask("setlibrary", "music")
    End Sub

    <Fact>
    Public Sub AMoviesAlbumCarriesItsOwnName()
        File.AppendAllLines(LibraryFile, {Track("Metropolis", "Fritz Lang", "Metropolis", "Drama", "1927", "1", "0", "9000", "movie", "0", "", "")})
        Ask("refreshlibrary")
        ' The movie is listed as the album metropolis with metropolis as its artist too, not Fritz
        ' Lang.
        Assert.Contains("&listing5=metropolis&listing5_artist=metropolis&", Ask("viewlibrary", "albumlist", "", "all", "", "false"))
    End Sub

    <Fact>
    Public Sub PlaylistsAreSavedListedChangedAndDeleted()
        ' A trial keeps four tracks of a saved playlist.
        Assert.Equal("&sendstatus=success", Ask("saveplaylist", "Mine", "1:2:3:4:5", "true"))
        Assert.Contains("&playlist1=Mine&num=1", Ask("getplaylists", "user"))
        Dim tracks As String = Ask("getplaylisttracks", "Mine")
        Assert.Contains("&track4=Delta&track4_id=4", tracks)
        Assert.Contains("&num=4&", tracks)
        ' A track the library does not hold leaves the playlist as it was.
        Assert.Equal("&sendstatus=failure", Ask("updateplaylist", "Mine", "5:99", "1"))
        Assert.Contains("&num=4&", Ask("getplaylisttracks", "Mine"))
        ' After updateplaylist with 5:4 and 0, the playlist reads Epsilon and then Delta.
        Ask("updateplaylist", "Mine", "5:4", "0")
        Assert.Contains("&track1=Epsilon&track1_id=5&track1_artist=2Pac&track1_album=Me&track1_time=250&track1_type=music&track2=Delta", Ask("getplaylisttracks", "Mine"))
        ' Playlist images come from the tracks' albums, so Delta's album Help gives
        ' beatleshelp.jpg.
        Assert.Contains("&list1=Mine&list1_image1=%2fhomeface%2fmodules%2fmusic%2f_albumimages%2fbeatleshelp.jpg", Ask("getplaylistimages", "Mine"))
        Assert.Contains("&track2=%2fhomeface%2fmodules%2fmusic%2f_albumimages%2fbeatleshelp.jpg&num=2", Ask("getimagesforplaylist", "Mine"))
        ' Starting at index 0 makes Epsilon, the first track, the current one.
        Ask("startplaylist", "Mine", "0")
        Assert.Contains("&currenttrack=Epsilon&currenttrackid=5", Ask("getcurrenttrack"))
        Ask("deleteplaylist", "Mine")
        Assert.Contains("&num=0", Ask("getplaylists", "user"))
        ' Nothing is playing now.
        Assert.Contains("&song=&songid=&artst=", Ask("getcurrentinfo"))
        ' Tracks added to a name not saved before make a playlist of it.
        Ask("saveplaylist", "R&B", "1:2", "false")
        ' The & in R&B is passed as it stands here, and the playlist listing returns it as R%26B.
        Assert.Contains("&num=2&", Ask("getplaylisttracks", "R&B"))
        Ask("startplaylist", "R&B", "0")
        Assert.Contains("&currentplaylist=R%26B", Ask("getplaylists", "user"))
        Ask("deleteplaylist", "R&B")
    End Sub

    <Fact>
    Public Sub PlaybackIsDrivenAndReported()
        ' Tracks 1, 2 and 4 play from id 2, so Beta Song is current, with Alpha Song before it and
        ' Delta after it.
        Ask("playtracks", "1:2:4", "2")
        Dim info As String = Ask("getcurrentinfo")
        Assert.Contains("&song=Beta+Song&songid=2", info)
        Assert.Contains("&nextsong=Delta&nextartist=Beatles", info)
        Assert.Contains("&prevsong=Alpha+Song", info)
        Assert.Contains("&currentmode=playing", info)
        ' Images for the current, next and previous tracks exist under _images once getcurrentinfo
        ' has run.
        For Each image As String In {"currentimage.jpg", "nextimage.jpg", "previmage.jpg"}
            Assert.True(File.Exists(Path.Combine(MusicFolder, "_images", image)), image)
        Next
        Ask("setvolume", "40")
        Ask("setshufflemode", "on")
        Ask("setrepeatmode", "song")
        Ask("setplaymode", "next")
        info = Ask("getcurrentinfo")
        Assert.Contains("&song=Delta", info)
        Assert.Contains("&volumenumber=40", info)
        Assert.Contains("&shuffle=on&repeat=", info)
        ' Next moved from Beta Song to Delta, so two steps back land on Alpha Song.
        Ask("setplaymode", "last")
        Ask("setplaymode", "last")
        Ask("setplayerposition", "30")
        Ask("setplaymode", "pause")
        info = Ask("getcurrentinfo")
        Assert.Contains("&song=Alpha+Song", info)
        ' Position 30 is reported back as elapsedtime=30 while playback is paused.
        Assert.Contains("&elapsedtime=30", info)
        Assert.Contains("&currentmode=paused", info)
        ' The lyrics come back URL-encoded, with the newline as %0a.
        Assert.Equal("&sendstatus=success&songname=Alpha+Song&songartist=Abba&lyrics=la+la%0ala", Ask("getlyrics"))
        Ask("setplaymode", "stop")
        Assert.Contains("&currentmode=stopped", Ask("getcurrentinfo"))
    End Sub

    <Fact>
    Public Sub TrackInfoIsReadChangedAndCached()
        ' setrating takes the id and then the rating: track 4 gets two stars.
        Ask("setrating", "4", "2")
        Assert.Contains("&songname=Delta&songartist=Beatles&songalbum=Help", Ask("gettrackinfo", "4"))
        Assert.Contains("&songrating=2", Ask("gettrackinfo", "4"))
        ' The new genre is used by later listings, so artistbygenre disco finds Beatles below.
        Assert.Contains("&sendstatus=success", Ask("settrackinfo", "4", "genre", "Disco"))
        Assert.Contains("&songgenre=Disco", Ask("gettrackinfo", "4"))
        ' An id the library does not hold.
        Assert.Contains("&songname=&songartist=&", Ask("gettrackinfo", "99"))
        Assert.Contains("&sendstatus=failure", Ask("settrackinfo", "99", "genre", "Disco"))
        Assert.EndsWith("&num=1&listing1=beatles&listing1_type=all", Ask("viewlibrary", "artistbygenre", "", "", "disco"))
        ' The rewritten cache still holds the whole library for the next start.
        Environment.SetEnvironmentVariable("MEDIA_LIBRARY", Path.Combine(Folder, "none.txt"))
        HSPI.start()
        Assert.Contains("&listing3=beatles", Ask("viewlibrary", "artists", "all"))
        Assert.Contains("&num=4&listing1=pop&listing2=rap&listing3=rock&listing4=Disco", Ask("viewlibrary", "genrelist"))
    End Sub

    <Fact>
    Public Sub SpotlightsListAndPlayMatchingTracks()
        ' Genre pop; a trial lists four.
        Dim reply As String = Ask("runspotlight", "1:::::2:::::pop", "false")
        Assert.Contains("&num=3&listing1=Alpha+Song&listing1_id=1", reply)
        Assert.DoesNotContain("Delta", reply)
        reply = Ask("runspotlight", "1:::::3:::::1960", "false")
        ' num counts five matches while the listings stop at four, the trial limit.
        Assert.Contains("&num=5&listing1=Alpha+Song", reply)
        Assert.Contains("&listing4=", reply)
        Assert.DoesNotContain("&listing5=", reply)
        ' Titled "Nothing" and pop: no track is both.
        Assert.Contains("&num=0", Ask("runspotlight", "1:::::7:::::2:::::Nothing$$$$$1:::::2:::::pop", "false"))
        ' Three stars or more, after Delta is rated two.
        Ask("setrating", "4", "2")
        Assert.Contains("&num=2&", Ask("runspotlight", "1:::::1:::::3", "false"))
        Ask("playtracks", "1", "")
        ' playspotlight plays the matches of its rule in place of track 1, so Epsilon by 2Pac
        ' becomes current.
        Ask("playspotlight", "1:::::5:::::2:::::2pac")
        Assert.Contains("&currenttrack=Epsilon", Ask("getcurrenttrack"))
    End Sub

    <Fact>
    Public Sub AOneLineCacheIsRead()
        ' A cache holding a single name||||||||||value pair is still read back.
        staticinfo.writeFile("librarytype||||||||||music")
        Assert.True(staticinfo.readFile())
        Assert.Equal("music", staticinfo.readVar("librarytype"))
    End Sub

    <Fact>
    Public Sub ATallOrWidePictureStillGetsItsThumbnails()
        ' Both shapes are tried, 100 by 900 and 900 by 100, and both resizes must write their
        ' files.
        For Each size As System.Drawing.Size In {New System.Drawing.Size(100, 900), New System.Drawing.Size(900, 100)}
            Dim made As String = Path.Combine(Folder, "thumb.jpg")
            Dim large As String = Path.Combine(Folder, "large.jpg")
            File.Delete(made)
            File.Delete(large)
            Using b As New System.Drawing.Bitmap(size.Width, size.Height)
                misc.resizeCurrentImage(b, made)
                misc.resizeLargeImage(b, large)
            End Using
            Assert.True(File.Exists(made), size.ToString())
            Assert.True(File.Exists(large), size.ToString())
        Next
    End Sub

    <Fact>
    Public Sub TheCacheComesBackAtTheNextStartAndUpdatesAddNewTracks()
        ' Load leaves a cache holding artistlist_all. The next start reads that cache rather than
        ' the appended tracks, so Zappa is missing until updatelibrary runs.
        Assert.Contains("artistlist_all||||||||||", File.ReadAllText(CacheFile))
        AppendZappa()
        HSPI.start()
        Assert.Equal("&libraryloading=false&hasmusic=true&hasmusicvideos=true&hasmovies=false&hastv=false&sendstatus=success", Ask("getlibrarytypes"))
        Assert.DoesNotContain("zappa", Ask("viewlibrary", "artists", "all"))
        Assert.Equal("&sendstatus=success", Ask("updatelibrary"))
        Assert.Contains("&listing4=zappa", Ask("viewlibrary", "artists", "all"))
        ' The appended track takes id 7, after the ids up to 6 used by the file's own tracks.
        Assert.Contains("&songname=Zeta&songartist=Zappa", Ask("gettrackinfo", "7"))
    End Sub

    <Fact>
    Public Sub WithoutACacheOrAfterAPlayerChangeTheNextAccessRebuilds()
        ' With the cache deleted, start leaves the library to be rebuilt on the next request.
        File.Delete(CacheFile)
        HSPI.start()
        Assert.Contains("&listing2=abba", Ask("viewlibrary", "artists", "all"))
        Ask("setplayer", "wmplayer")
        ' After the player changes, ids come in that player's own form, encoded, as WmpId gives
        ' for track 4.
        Assert.Contains("&listing1_id=" & misc.encode(WmpId(4)), Ask("lookupsongs", "album", "Beatles", "Help"))
    End Sub

    <Fact>
    Public Sub TheScheduleIsKeptAndRebuildsAtItsDayAndTime()
        ' The tick must see the same minute as the schedule.
        If DateTime.Now.Second >= 57 Then Thread.Sleep(4000)
        Dim now As DateTime = DateTime.Now
        ' The day string has one digit per day from Sunday: zeros up to today, then 1. On a
        ' Tuesday, DayOfWeek is 2, which gives "001".
        Dim today As String = StrDup(CInt(now.DayOfWeek), "0") & "1"
        ' Hour and minute are joined by ^^^^^. With the time an hour ahead and no days set, the
        ' tick rebuilds nothing.
        Ask("setrefreshtime", "", (now.Hour + 1) Mod 24 & "^^^^^" & now.Minute)
        Assert.Equal("&refreshdays=&refreshtime=" & (now.Hour + 1) Mod 24 & "^^^^^" & now.Minute & "&sendstatus=success", Ask("getrefreshtime"))
        AppendZappa()
        HSPI.musicTimerFired(Nothing)
        Assert.DoesNotContain("zappa", Ask("viewlibrary", "artists", "all"))
        ' Today's digit is 0 here, so today is left out and there is still no rebuild.
        Ask("setrefreshtime", StrDup(CInt(now.DayOfWeek), "0") & "0", now.Hour & "^^^^^" & now.Minute)
        HSPI.musicTimerFired(Nothing)
        Assert.DoesNotContain("zappa", Ask("viewlibrary", "artists", "all"))
        ' With today's digit set to 1 and the current minute, the tick rebuilds the library, Zappa
        ' appears, and the days are saved to moduleinfo.ini.
        Ask("setrefreshtime", today, now.Hour & "^^^^^" & now.Minute)
        HSPI.musicTimerFired(Nothing)
        Assert.Contains("zappa", Ask("viewlibrary", "artists", "all"))
        Assert.Contains("library_rebuild_days|||||" & today, File.ReadAllText(Path.Combine(MusicFolder, "moduleinfo.ini")))
        ' The schedule is cleared again before the test ends.
        Ask("setrefreshtime", "", "")
    End Sub

    <Fact>
    Public Sub TheWebServerHandsPollCommandsOn()
        Dim server As New ServerThread()
        Try
            Dim url As String = "http://127.0.0.1:" & server.port & "/poll"
            ' A GET request carries the command and its arguments in the query string.
            Assert.Contains("&listing2=abba", ServerThread.Ask(url & "?command=viewlibrary&viewby=artists&artist=all"))
            ' The second argument is sent as a form body, where %3A is the colon between the two
            ' ids.
            ServerThread.Ask(url, "command=playtracks&songids=4%3A5&startsong=5")
            Assert.Contains("&currenttrack=Epsilon", ServerThread.Ask(url & "?command=getcurrenttrack"))
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AValueThatCannotBeConvertedGivesTheErrorReply()
        ' An empty volume cannot be converted, so the reply is the error text. A number sent
        ' afterwards still succeeds.
        Assert.StartsWith("ITUNES Experienced Error: (", Ask("setvolume", ""))
        Assert.Equal("&sendstatus=success", Ask("setvolume", "10"))
    End Sub
End Class
