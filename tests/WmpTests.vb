''' <summary>
''' The same commands with the Windows Media Player player, through HSPI.processRequest, on the
''' library file of MediaLibrary. Its ids are the media's TrackingIDs.
''' </summary>
Public Class WmpTests
    ''' <summary>
    ''' Runs before each test, as xUnit builds a new instance per test, so each test starts from the
    ''' wmplayer library as Load leaves it.
    ''' </summary>
    Public Sub New()
        Load("wmplayer")
    End Sub

    ''' <summary>
    ''' A movie row that some tests append; it becomes the seventh media, hence WmpId(7) in the
    ''' title lookup.
    ''' </summary>
    Private Shared ReadOnly Bananas As String = Track("Bananas", "Woody Allen", "Help Movie", "Comedy", "1971", "1", "0", "5000", "movie", "0", "", "")

    ''' <summary>
    ''' Joins the player ids with ":"; Ids(1, 2) gives WmpId(1) &amp; ":" &amp; WmpId(2).
    ''' </summary>
    Private Shared Function Ids(ByVal ParamArray n() As Integer) As String
        Return String.Join(":", n.Select(Function(i) WmpId(i)))
    End Function

    <Fact>
    Public Sub TheLibraryListsWhatTheFileHoldsWithVideosAsMovies()
        ' The first media of each kind is listed too; videos are listed under their names.
        Assert.Contains("&num=4&listing1=2pac&listing1_type=all&listing2=abba&listing2_type=all&listing3=beatles&listing3_type=all&listing4=clip", Ask("viewlibrary", "artists", "all"))
        ' "#" selects the artists that do not start with a letter, here only 2pac.
        Assert.EndsWith("&num=1&listing1=2pac&listing1_type=all", Ask("viewlibrary", "artists", "#"))
        ' The cover is deleted first, so finding it afterwards shows that the albums request wrote
        ' it out again.
        File.Delete(Path.Combine(MusicFolder, "_albumimages", "abbagold.jpg"))
        Assert.Contains("&num=1&listing1=Gold&listing1_image=%2fhomeface%2fmodules%2fmusic%2f_albumimages%2fabbagold.jpg", Ask("viewlibrary", "albums", "Abba", "", "", "true"))
        Assert.True(File.Exists(Path.Combine(MusicFolder, "_albumimages", "abbagold.jpg")))
        Assert.Contains("&num=4&listing1=clips&listing1_artist=clip", Ask("viewlibrary", "albumlist", "", "all", "", "false"))
        Assert.Contains("&num=3&listing1=pop&listing2=rap&listing3=rock", Ask("viewlibrary", "genrelist"))
        ' Ids in replies are encoded with misc.encode; within the rock genre, track 6 is typed
        ' musicvideo and track 4 music.
        Assert.Contains("&listing1_id=" & misc.encode(WmpId(6)) & "&listing1_type=musicvideo&listing2=Delta&listing2_id=" & misc.encode(WmpId(4)) & "&listing2_type=music", Ask("lookupsongs", "genre", "", "", "rock"))
        Assert.Contains("&num=2&listing1=Alpha+Song", Ask("lookupsongs", "artist", "Abba"))
        Assert.Contains("&artst=no&albm=no&trck=yes", Ask("getsearchtypes", "Del"))
        Assert.Contains("&listing6=Delta&listing6_artist=Beatles", Ask("searchlibrary", "all", "a", "false"))
        ' Although track 6 is typed musicvideo above, the library reports movies and no music
        ' videos.
        Assert.Equal("&libraryloading=false&hasmusic=true&hasmusicvideos=false&hasmovies=true&hastv=false&sendstatus=success", Ask("getlibrarytypes"))
        ' setlibrary narrows later listings: movies leaves only clip, typed movie, and music
        ' leaves the three music artists, each typed music instead of all.
        Ask("setlibrary", "movies")
        Assert.EndsWith("&num=1&listing1=clip&listing1_type=movie", Ask("viewlibrary", "artists", "all"))
        Assert.EndsWith("&listing1=clips&listing1_artist=clip&listing1_type=movie", Ask("viewlibrary", "albumlist", "", "all", "", "false"))
        Ask("setlibrary", "music")
        Assert.EndsWith("&num=3&listing1=2pac&listing1_type=music&listing2=abba&listing2_type=music&listing3=beatles&listing3_type=music", Ask("viewlibrary", "artists", "all"))
    End Sub

    <Fact>
    Public Sub LettersAreListedOnceAmongAllLetters()
        ' The movie's title and album begin with letters music has already.
        File.AppendAllLines(LibraryFile, {Bananas})
        Ask("refreshlibrary")
        ' Trace for artists: a, b, 2, c, in that order, with the encoded separator before each
        ' letter after the first.
        Assert.EndsWith("&foundletters=a" & misc.encode("!@#$%b") & misc.encode("!@#$%2") & misc.encode("!@#$%c"), Ask("getlibraryinfo", "artist"))
        Assert.EndsWith("&foundletters=g" & misc.encode("!@#$%h") & misc.encode("!@#$%m") & misc.encode("!@#$%c"), Ask("getlibraryinfo", "album"))
    End Sub

    <Fact>
    Public Sub AMovieOpensByItsTitle()
        File.AppendAllLines(LibraryFile, {Bananas})
        Ask("refreshlibrary")
        ' The movie is found by its title written in lower case, and listed with the
        ' "#####SONG#####:" prefix and its own id.
        Assert.Contains("&num=1&listing1=#####SONG#####:Bananas&listing1_id=" & misc.encode(WmpId(7)), Ask("viewlibrary", "albums", "bananas", "", "", "false"))
    End Sub

    <Fact>
    Public Sub PlaylistsAreSavedListedAndDeleted()
        Assert.Equal("&sendstatus=success", Ask("saveplaylist", "Mine", Ids(1, 2, 3, 4, 5), "true"))
        Assert.Contains("&playlist1=Mine&num=1", Ask("getplaylists", "user"))
        ' A trial keeps and lists four tracks.
        Dim tracks As String = Ask("getplaylisttracks", "Mine")
        ' In this reply the id is not passed through misc.encode.
        Assert.Contains("&track4=Delta&track4_id=" & WmpId(4), tracks)
        Assert.Contains("&num=4&", tracks)
        ' A track the library does not hold leaves the playlist as it was.
        Assert.Equal("&sendstatus=failure", Ask("updateplaylist", "Mine", Ids(5, 99), "1"))
        Assert.Contains("&num=4&", Ask("getplaylisttracks", "Mine"))
        ' With "0" the playlist ends up holding the two given tracks, track 5 first, as the start
        ' at 0 and the length of 2 below show.
        Ask("updateplaylist", "Mine", Ids(5, 4), "0")
        ' The playlist's image is the cover of Delta's album, Help by Beatles.
        Assert.Contains("&list1=Mine&list1_image1=%2fhomeface%2fmodules%2fmusic%2f_albumimages%2fbeatleshelp.jpg", Ask("getplaylistimages", "Mine"))
        Ask("startplaylist", "Mine", "0")
        Assert.Contains("&currenttrack=Epsilon", Ask("getcurrenttrack"))
        Ask("deleteplaylist", "Mine")
        Assert.Contains("&num=0", Ask("getplaylists", "user"))
        ' Deleting a saved playlist leaves the playing list, with its name and its two tracks, in
        ' place.
        Assert.Contains("&currentplaylist=Mine&currentplaylistlength=2", Ask("getcurrentinfo"))
        ' A playlist of the same name can be saved again right after.
        Ask("saveplaylist", "Mine", Ids(2), "true")
        Assert.Contains("&playlist1=Mine&num=1", Ask("getplaylists", "user"))
        Ask("deleteplaylist", "Mine")
    End Sub

    <Fact>
    Public Sub PlaybackIsDrivenAndReported()
        ' The images are deleted first, so the check after playtracks shows it wrote all three.
        For Each image As String In {"currimage.jpg", "nextimage.jpg", "previmage.jpg"}
            File.Delete(Path.Combine(MusicFolder, "_images", image))
        Next
        ' Play starts at WmpId(2) within 1, 2, 4. Trace: next moves on to Delta, then last twice
        ' goes back to Beta and then Alpha.
        Ask("playtracks", Ids(1, 2, 4), WmpId(2))
        Dim info As String = Ask("getcurrentinfo")
        Assert.Contains("&song=Beta+Song&songid=" & misc.encode(WmpId(2)), info)
        Assert.Contains("&songid=" & misc.encode(WmpId(2)) & "&volumenumber=", info)
        For Each image As String In {"currimage.jpg", "nextimage.jpg", "previmage.jpg"}
            Assert.True(File.Exists(Path.Combine(MusicFolder, "_images", image)), image)
        Next
        Assert.Contains("&currentmode=playing", info)
        Ask("setvolume", "40")
        Ask("setplaymode", "next")
        info = Ask("getcurrentinfo")
        Assert.Contains("&song=Delta", info)
        Assert.Contains("&volumenumber=40", info)
        Ask("setplaymode", "last")
        Ask("setplaymode", "last")
        Ask("setplayerposition", "30")
        Ask("setplaymode", "pause")
        info = Ask("getcurrentinfo")
        Assert.Contains("&song=Alpha+Song", info)
        Assert.Contains("&elapsedtime=30", info)
        Assert.Contains("&currentmode=paused", info)
        ' Lyrics are encoded: spaces become + and the line break %0a.
        Assert.Contains("&songname=Alpha+Song&songartist=Abba&lyrics=la+la%0ala", Ask("getlyrics"))
        Ask("setshufflemode", "on")
        Assert.Contains("&shuffle=on", Ask("getcurrentinfo"))
        Ask("setplaymode", "stop")
        Assert.Contains("&currentmode=stopped", Ask("getcurrentinfo"))
        Assert.Equal("&running=1", Ask("detectstatus"))
    End Sub

    <Fact>
    Public Sub TheNextSongIsEncoded()
        ' The title's ampersand must come back as %26 so it does not split the &-separated reply.
        File.AppendAllLines(LibraryFile, {Track("Rock & Roll", "Zappa", "Hot", "Jazz", "1970", "1", "0", "100", "music", "0", "", "")})
        ' The next song is worked out when the playing song changes.
        Ask("playtracks", Ids(7), "")
        Ask("getcurrentinfo")
        Ask("playtracks", Ids(1, 7), "")
        Assert.Contains("&nextsong=Rock+%26+Roll&nextartist=Zappa", Ask("getcurrentinfo"))
    End Sub

    <Fact>
    Public Sub TrackInfoIsReadChangedAndCached()
        Ask("setrating", WmpId(4), "2")
        Assert.Contains("&songname=Delta&songartist=Beatles&songalbum=Help", Ask("gettrackinfo", WmpId(4)))
        Assert.Contains("&songrating=2", Ask("gettrackinfo", WmpId(4)))
        Assert.Contains("&sendstatus=success", Ask("settrackinfo", WmpId(4), "genre", "Disco"))
        Assert.Contains("&songgenre=Disco", Ask("gettrackinfo", WmpId(4)))
        ' An unknown id answers with empty fields rather than a failure.
        Assert.Contains("&songname=&songartist=&", Ask("gettrackinfo", WmpId(99)))
        ' MEDIA_LIBRARY now names a file the test never creates, and start runs again; beatles and
        ' the Disco genre are still listed, so they come from the saved cache.
        Environment.SetEnvironmentVariable("MEDIA_LIBRARY", Path.Combine(Folder, "none.txt"))
        HSPI.start()
        Assert.Contains("&listing3=beatles", Ask("viewlibrary", "artists", "all"))
        Assert.Contains("&listing4=disco", Ask("viewlibrary", "genrelist").ToLower())
    End Sub

    <Fact>
    Public Sub SpotlightsListAndPlayMatchingTracks()
        ' Rated one star or more; a trial lists four.
        Dim reply As String = Ask("runspotlight", "1:::::1:::::1", "false")
        Assert.Contains("&num=5&listing1=Alpha+Song", reply)
        Assert.Contains("&listing4=", reply)
        Assert.DoesNotContain("&listing5=", reply)
        ' Unrated, after the rebuild.
        Assert.EndsWith("&num=1&listing1=Clip&listing1_id=" & misc.encode(WmpId(6)), Ask("runspotlight", "1:::::1:::::0", "false"))
        ' A track is playing first, so playspotlight has to replace it; the unrated spotlight's
        ' only match, Clip, becomes current.
        Ask("playtracks", Ids(1), "")
        Ask("playspotlight", "1:::::1:::::0")
        Assert.Contains("&currenttrack=Clip", Ask("getcurrenttrack"))
        Ask("playspotlight", "1:::::5:::::2:::::2pac")
        Assert.Contains("&currenttrack=Epsilon", Ask("getcurrenttrack"))
        ' Jazz and a title with an "a": no track is both. Then pop, or else rock.

        Assert.Contains("&num=0", Ask("runspotlight", "1:::::2:::::jazz$$$$$1:::::7:::::1:::::a", "false"))
        Assert.Contains("&num=5&", Ask("runspotlight", "1:::::2:::::pop$$$$$2:::::2:::::rock", "false"))
        ' A year before no year given matches nothing; a blank rating is no star.
        Assert.Contains("&num=0", Ask("runspotlight", "1:::::3:::::1", "false"))
        ' Clearing track 5's rating drops it from the one-star matches, from five to four.
        Ask("setrating", WmpId(5), "")
        Assert.Contains("&num=4&", Ask("runspotlight", "1:::::1:::::1", "false"))
        ' Tracks the cache holds and the player no longer has are not listed.
        Environment.SetEnvironmentVariable("MEDIA_LIBRARY", Path.Combine(Folder, "none.txt"))
        HSPI.start()
        ' With MEDIA_LIBRARY naming a file that is not there, no cached track is listed.
        Assert.EndsWith("&num=0", Ask("runspotlight", "1:::::1:::::1", "false"))
    End Sub

    <Fact>
    Public Sub AnArtistNamedWithTheIsFoundInItsGenre()
        File.AppendAllLines(LibraryFile, {Track("Substitute", "The Who", "Singles", "Rock", "1966", "1", "0", "230", "music", "0", "", "")})
        Ask("refreshlibrary")
        ' The artist is asked for in the "who, the" form, and the song is still found under rock.
        Assert.Contains("&listing1=Substitute", Ask("viewlibrary", "songsbygenre", "who, the", "", "rock"))
    End Sub

    <Fact>
    Public Sub TheCacheComesBackAndUpdatesAddNewTracks()
        AppendZappa()
        ' After the restart the library comes from the cache, which lacks the appended track until
        ' updatelibrary runs.
        HSPI.start()
        Assert.Equal("&libraryloading=false&hasmusic=true&hasmusicvideos=false&hasmovies=true&hastv=false&sendstatus=success", Ask("getlibrarytypes"))
        Assert.DoesNotContain("zappa", Ask("viewlibrary", "artists", "all"))
        Ask("updatelibrary")
        Assert.Contains("&listing5=zappa", Ask("viewlibrary", "artists", "all"))
        ' The counts saved with it keep a second update from adding the track again.
        Ask("updatelibrary")
        ' Still five artists after the second update, so zappa is listed once.
        Assert.Contains("&num=5&", Ask("viewlibrary", "artists", "all"))
    End Sub

    <Fact>
    Public Sub SetPlayerSwitchesWhoAnswers()
        Assert.Equal("&sendstatus=success&player=wmplayer", Ask("getplayer"))
        Ask("setplayer", "itunes")
        Assert.Equal("&sendstatus=success&player=itunes", Ask("getplayer"))
        Ask("refreshlibrary")
        ' Under itunes the ids are plain numbers such as 4; after switching back they are encoded
        ' WmpIds again, and the player choice is kept in settings.
        Assert.Contains("&listing1_id=4&", Ask("lookupsongs", "album", "Beatles", "Help"))
        Ask("setplayer", "wmplayer")
        Ask("refreshlibrary")
        Assert.Contains("&listing1_id=" & misc.encode(WmpId(4)), Ask("lookupsongs", "album", "Beatles", "Help"))
        Assert.Equal("wmplayer", Maestro_Media_Server.My.MySettings.Default.player)
    End Sub
End Class
