' Rebuilds the library's browse lists from the Windows Media Player media collection in two
' passes: audio items feed the music and combined lists, then video items feed the movie and
' combined lists. Each pass also fills tables keyed by TrackingID with star rating, genre, year
' and bpm, and hands each item to setTrackType. After both passes it gathers playlist artwork,
' sorts the name lists and builds one text block of "name||||||||||value" lines for
' staticinfo.writeFile. Only after that are the module-level lists and tables pointed at the new
' ones, so most readers keep seeing the previous set until the end. indexrun and the library type
' are set last.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.IO.Directory
Imports Microsoft.Win32

Partial Module wmp
    Partial Public Class playerfunctions

        Public Sub createStaticLists()
            ' With On Error Resume Next, a failing statement is skipped and the run goes on. This
            ' covers a missing metadata field, an item that can't be read, and a duplicate key in
            ' a Hashtable.Add. A partly read item can therefore still reach some lists.
            On Error Resume Next
            HSPI.hs.writelog("MAESTRO INFO", "Loading Music Library, This May Take A Moment")
            Dim track As Integer
            Dim Artist, ArtistL, AlbumArtist, Album, AlbumL, genre, tmp_tack_id As String
            ' These are untyped Object variables, which Option Strict Off allows; they are
            ' compared as strings below.
            Dim prevArtistName, prevAlbumName
            Dim tmp_track_id As Integer

            ' static lists

            Dim mycoll As WMPLib.IWMPPlaylist
            Dim coll As WMPLib.IWMPPlaylist

            ' Every list and table is local until the end of the method, when the shared fields
            ' are pointed at it. A run that stops early leaves the shared lists as they were.
            Dim artistsAll As New List(Of String) 'artistlist all
            Dim artistLettersAll As New List(Of String) 'artistLetterlist all
            Dim albumLettersAll As New List(Of String) 'albumLetterlist all
            Dim albumsAll As New List(Of String) 'albumlist all
            Dim genresAll As New List(Of String) 'genrelist all
            Dim genreArtistsAll As New Hashtable 'genreartists all
            Dim artistsMusic As New List(Of String) 'artistlist music
            Dim artistLettersMusic As New List(Of String) 'artistLetterlist music
            Dim albumLettersMusic As New List(Of String) 'albumLetterlist music
            Dim albumsMusic As New List(Of String) 'albumlist music
            Dim genresMusic As New List(Of String) 'genrelist music
            Dim genreArtistsMusic As New Hashtable 'genreartists music
            Dim artistsMovies As New List(Of String) 'artistlist movies
            Dim artistLettersMovies As New List(Of String) 'artistLetterlist movies
            Dim albumLettersMovies As New List(Of String) 'albumLetterlist movies
            Dim albumsMovies As New List(Of String) 'albumlist movies
            Dim genresMovies As New List(Of String) 'genrelist movies
            Dim genreArtistsMovies As New Hashtable 'genreartists movies
            ' setTrackType fills this table for each item, and at the end it replaces the shared
            ' tracktypes.
            Dim tmp_tracktypes As New Hashtable 'track types
            ' These four tables are keyed by the TrackingID string. The first Add for an id wins,
            ' because a second Add with the same key fails and is skipped.
            Dim tmp_spot_rtng As New Hashtable 'user rating from 1-5
            Dim tmp_spot_gnr As New Hashtable 'genre for this id
            Dim tmp_spot_yr As New Hashtable 'year for this id
            Dim tmp_spot_bpm As New Hashtable 'bpm for ID
            Dim ind As Integer
            ind = 0

            Artist = ""
            ArtistL = ""
            AlbumArtist = ""
            Album = ""
            AlbumL = ""
            genre = ""
            tmp_tack_id = ""
            tmp_track_id = 0
            track = 0
            prevArtistName = ""
            prevAlbumName = ""

            artistsAll.Clear()
            artistLettersAll.Clear()
            albumLettersAll.Clear()
            albumsAll.Clear()
            genresAll.Clear()
            artistsMusic.Clear()
            artistLettersMusic.Clear()
            albumLettersMusic.Clear()
            albumsMusic.Clear()
            genresMusic.Clear()
            artistsMovies.Clear()
            artistLettersMovies.Clear()
            albumLettersMovies.Clear()
            albumsMovies.Clear()
            genresMovies.Clear()
            ' Unlike the other shared data, tracktypes and the has* flags are reset right away.
            ' Between here and the end of the method, other code sees them empty or False.
            tracktypes = New Hashtable
            hasmusic = False
            hasmusicvids = False
            hasmovies = False
            hastv = False
            ' prevArtistName and prevAlbumName only skip repeated adjacent work; they are reset
            ' before the video loop, so its first item is never taken for the last audio one.
            coll = itapp.mediaCollection.getByAttribute("MediaType", "audio")
            ' The audio count is kept in track because coll is reassigned to the video collection,
            ' and tracknumb needs both counts.
            track = coll.count
            For ind = 0 To coll.count - 1
                Dim tmp_rtng, tmp_mtdt_rtng As Integer
                Dim tmp_srcurl As String
                Dim tmp_bpm As Integer
                hasmusic = True
                ' Names are cropped and lowercased, so the Contains checks and the genre keys
                ' below treat names that differ only in case as the same entry.
                Artist = LCase(misc.cropName(coll.Item(ind).getItemInfo("Artist")))
                AlbumArtist = LCase(misc.cropName(coll.Item(ind).getItemInfo("WM/AlbumArtist")))
                ' ArtistL is the first character of the lowercased name, or an empty string when
                ' the name is empty.
                ArtistL = LCase(Strings.Left(Artist, 1))
                Album = LCase(misc.cropName(coll.Item(ind).getItemInfo("Album")))
                genre = LCase(coll.Item(ind).getItemInfo("Genre"))
                AlbumL = LCase(Strings.Left(Album, 1))
                tmp_tack_id = coll.Item(ind).getItemInfo("TrackingID")
                tmp_track_id = coll.Item(ind).getItemInfo("TrackingID")
                setTrackType(coll.Item(ind), tmp_tracktypes)

                'add ratings to hashtable
                tmp_rtng = 0
                tmp_rtng = coll.Item(ind).getItemInfo("UserRating")
                tmp_mtdt_rtng = 0
                ' This maps the 0–99 UserRating scale onto 0–5 stars. For example, 50 falls in
                ' 38–62 and gives 3, 10 gives 1, and 99 gives 5. Any value above 99 or below 0
                ' falls to Case Else and gives 0.
                Select Case tmp_rtng
                    Case 0
                        tmp_mtdt_rtng = 0
                    Case 1 To 12
                        tmp_mtdt_rtng = 1
                    Case 13 To 37
                        tmp_mtdt_rtng = 2
                    Case 38 To 62
                        tmp_mtdt_rtng = 3
                    Case 63 To 86
                        tmp_mtdt_rtng = 4
                    Case 87 To 99
                        tmp_mtdt_rtng = 5
                    Case Else
                        tmp_mtdt_rtng = 0
                End Select
                ' The star count is stored as a string, while the year table below stores numbers.
                tmp_spot_rtng.Add(coll.Item(ind).getItemInfo("TrackingID").ToString, tmp_mtdt_rtng.ToString)

                'add genres to hashtable
                tmp_spot_gnr.Add(coll.Item(ind).getItemInfo("TrackingID").ToString, coll.Item(ind).getItemInfo("Genre").ToLower)

                'add years to hashtable
                tmp_spot_yr.Add(coll.Item(ind).getItemInfo("TrackingID").ToString, Int(coll.Item(ind).getItemInfo("WM/Year")))

                'add urls
                tmp_srcurl = ""
                tmp_srcurl = coll.Item(ind).getItemInfo("sourceURL")

                ' add bpm
                tmp_bpm = 0
                ' No bpm metadata is read, so every item gets 0 here.
                tmp_spot_bpm.Add(coll.Item(ind).getItemInfo("TrackingID").ToString, tmp_bpm)

                ' artist name
                If Not (Artist = prevArtistName) Then
                    prevArtistName = Artist
                    If misc.isValidLibraryName(Artist) = True Then
                        ' artistsAll gains the name only when it is new to artistsMusic. In the
                        ' audio pass this keeps artistsAll free of repeats.
                        If Not artistsMusic.Contains(Artist) Then
                            artistsMusic.Add(Artist)
                            artistsAll.Add(Artist)
                        End If
                        ' A letter is recorded only for an artist name that passes
                        ' isValidLibraryName.
                        If Not artistLettersMusic.Contains(ArtistL) Then
                            artistLettersMusic.Add(ArtistL)
                            artistLettersAll.Add(ArtistL)
                        End If
                    End If
                End If

                ' genres
                If (misc.isValidLibraryName(genre)) = True Then
                    ' Each Hashtable value is a List(Of String) of artists, reached by late
                    ' binding under Option Strict Off.
                    If genreArtistsAll.Contains(LCase(genre)) Then
                        If genreArtistsAll.Item(LCase(genre)).Contains(Artist) = False Then genreArtistsAll.Item(LCase(genre)).Add(Artist)
                    Else
                        ' A genre enters genresAll only at the moment its key is first added to
                        ' genreArtistsAll, so genresAll holds each genre once.
                        genresAll.Add(LCase(genre))
                        genreArtistsAll.Add(LCase(genre), New List(Of String))
                        genreArtistsAll.Item(LCase(genre)).clear()
                        genreArtistsAll.Item(LCase(genre)).Add(Artist)
                    End If
                    If genreArtistsMusic.Contains(LCase(genre)) Then
                        If genreArtistsMusic.Item(LCase(genre)).Contains(Artist) = False Then
                            genreArtistsMusic.Item(LCase(genre)).Add(Artist)
                        End If
                    Else
                        genresMusic.Add(LCase(genre))
                        genreArtistsMusic.Add(LCase(genre), New List(Of String))
                        genreArtistsMusic.Item(LCase(genre)).clear()
                        genreArtistsMusic.Item(LCase(genre)).Add(Artist)
                    End If
                End If

                'albums
                Album = Album & "!@#$%^&*()" & AlbumArtist
                ' As with the artist name, only a change from the previous item's album key leads
                ' to the checks below.
                If Not (Album = prevAlbumName) Then
                    prevAlbumName = Album
                    If misc.isValidLibraryName(Album) = True Then
                        If Not albumLettersMusic.Contains(AlbumL) Then
                            albumLettersMusic.Add(AlbumL)
                            albumLettersAll.Add(AlbumL)
                        End If
                        If Not albumsMusic.Contains(Album) Then
                            albumsMusic.Add(Album)
                            albumsAll.Add(Album)
                        End If
                    End If
                End If

            Next

            ' This second pass walks the video items and fills the movie lists. It shares the
            ' combined lists, the genre tables and the TrackingID tables with the audio pass.
            coll = itapp.mediaCollection.getByAttribute("MediaType", "video")
            prevArtistName = ""
            prevAlbumName = ""

            For ind = 0 To coll.count - 1
                Dim tmp_rtng, tmp_mtdt_rtng As Integer
                Dim tmp_srcurl As String
                Dim tmp_bpm As Integer
                hasmovies = True

                Album = LCase(misc.cropName(coll.Item(ind).getItemInfo("Album")))
                genre = LCase(coll.Item(ind).getItemInfo("Genre"))
                ' For video items, the "artist" is the item's own name (its title), not an Artist
                ' attribute. The movie artist lists and letters are therefore built from titles.
                Artist = LCase(misc.cropName(coll.Item(ind).name))
                ArtistL = LCase(Strings.Left(Artist, 1))
                AlbumL = LCase(Strings.Left(Album, 1))
                tmp_tack_id = coll.Item(ind).getItemInfo("TrackingID")
                tmp_track_id = coll.Item(ind).getItemInfo("TrackingID")
                setTrackType(coll.Item(ind), tmp_tracktypes)

                'add ratings to hashtable
                tmp_rtng = 0
                tmp_rtng = coll.Item(ind).getItemInfo("UserRating")
                tmp_mtdt_rtng = 0
                Select Case tmp_rtng
                    Case 0
                        tmp_mtdt_rtng = 0
                    Case 1 To 12
                        tmp_mtdt_rtng = 1
                    Case 13 To 37
                        tmp_mtdt_rtng = 2
                    Case 38 To 62
                        tmp_mtdt_rtng = 3
                    Case 63 To 86
                        tmp_mtdt_rtng = 4
                    Case 87 To 99
                        tmp_mtdt_rtng = 5
                    Case Else
                        tmp_mtdt_rtng = 0
                End Select
                tmp_spot_rtng.Add(coll.Item(ind).getItemInfo("TrackingID").ToString, tmp_mtdt_rtng.ToString)

                'add genres to hashtable
                tmp_spot_gnr.Add(coll.Item(ind).getItemInfo("TrackingID").ToString, coll.Item(ind).getItemInfo("Genre").ToLower)

                'add years to hashtable
                tmp_spot_yr.Add(coll.Item(ind).getItemInfo("TrackingID").ToString, Int(coll.Item(ind).getItemInfo("WM/Year")))

                'add urls
                tmp_srcurl = ""
                tmp_srcurl = coll.Item(ind).getItemInfo("sourceURL")

                ' add bpm
                tmp_bpm = 0
                tmp_spot_bpm.Add(coll.Item(ind).getItemInfo("TrackingID").ToString, tmp_bpm)

                'movies
                If Not (Artist = prevArtistName) Then
                    prevArtistName = Artist
                    If misc.isValidLibraryName(Artist) = True Then
                        If Not artistsMovies.Contains(Artist) Then
                            artistsMovies.Add(Artist)
                            artistsAll.Add(Artist)
                        End If
                        If Not artistLettersMovies.Contains(ArtistL) Then
                            artistLettersMovies.Add(ArtistL)
                            ' The audio pass may already have added this letter, so it is checked
                            ' before being added to the combined list.
                            If Not artistLettersAll.Contains(ArtistL) Then artistLettersAll.Add(ArtistL)
                        End If
                    End If
                End If

                ' genres
                If (misc.isValidLibraryName(genre)) = True Then
                    If genreArtistsAll.Contains(LCase(genre)) = True Then
                        If genreArtistsAll.Item(LCase(genre)).Contains(Artist) = False Then genreArtistsAll.Item(LCase(genre)).Add(Artist)
                    Else
                        genresAll.Add(LCase(genre))
                        genreArtistsAll.Add(LCase(genre), New List(Of String))
                        genreArtistsAll.Item(LCase(genre)).clear()
                        genreArtistsAll.Item(LCase(genre)).Add(Artist)
                    End If

                    If genreArtistsMovies.Contains(LCase(genre)) = True Then
                        If genreArtistsMovies.Item(LCase(genre)).Contains(Artist) = False Then genreArtistsMovies.Item(LCase(genre)).Add(Artist)
                    Else
                        genresMovies.Add(LCase(genre))
                        genreArtistsMovies.Add(LCase(genre), New List(Of String))
                        genreArtistsMovies.Item(LCase(genre)).clear()
                        genreArtistsMovies.Item(LCase(genre)).Add(Artist)
                    End If
                End If

                'albums
                Album = Album & "!@#$%^&*()" & Artist
                If Not (Album = prevAlbumName) Then
                    prevAlbumName = Album
                    If misc.isValidLibraryName(Album) = True Then
                        If Not albumLettersMovies.Contains(AlbumL) Then
                            albumLettersMovies.Add(AlbumL)
                            ' As with artist letters, the combined album letter list may already
                            ' hold this letter from the audio pass.
                            If Not albumLettersAll.Contains(AlbumL) Then albumLettersAll.Add(AlbumL)
                        End If
                        If Not albumsMovies.Contains(Album) Then
                            albumsMovies.Add(Album)
                            albumsAll.Add(Album)
                        End If
                    End If
                End If
            Next

            ' coll is now the video collection, so this gives the audio count, a colon, then the
            ' video count.
            tracknumb = track & ":" & coll.count
            ' playlistart is replaced at once, so readers see an empty table until the loop below
            ' refills it.
            playlistart = New Hashtable
            playlistart.Clear()
            mycoll = itapp.mediaCollection.getByAttribute("MediaType", "playlist")
            If mycoll.count > 0 Then
                For ind = 0 To mycoll.count - 1
                    ' Artwork is keyed by playlist name. For two playlists with the same name, the
                    ' second Add fails and is skipped, so the first one's artwork stays.
                    playlistart.Add(mycoll.Item(ind).name, getPlaylistArtwork(mycoll.Item(ind).name))
                Next
            End If

            ' sort lists
            artistsAll.Sort()
            ' The letter lists are not sorted and keep their order of first appearance. The artist
            ' lists inside the genre tables keep insertion order too.
            albumsAll.Sort()
            genresAll.Sort()
            artistsMusic.Sort()
            albumsMusic.Sort()
            genresMusic.Sort()
            artistsMovies.Sort()
            albumsMovies.Sort()
            genresMovies.Sort()

            ' stage static info without over taxing the server too much
            HSPI.hs.writelog("INFO", "Saving Settings To Database")
            ' The config/maestromusic folder under the application path is created if absent,
            ' before staticinfo.writeFile is called.
            If Not Directory.Exists(HSPI.hs.getAppPath & "/config/maestromusic") Then
                Directory.CreateDirectory(HSPI.hs.getAppPath & "/config/maestromusic")
            End If
            Dim infstr
            infstr = ""


            ' Each line is a key, ten pipe characters, the serialized value and a CRLF. The keys
            ' match the shared field names set after the write.
            infstr = infstr & "artistlist_all" & "||||||||||" & staticinfo.SerializeList(artistsAll) & vbCrLf
            infstr = infstr & "artistLetterlist_all" & "||||||||||" & staticinfo.SerializeList(artistLettersAll) & vbCrLf
            infstr = infstr & "albumLetterlist_all" & "||||||||||" & staticinfo.SerializeList(albumLettersAll) & vbCrLf
            infstr = infstr & "albumlist_all" & "||||||||||" & staticinfo.SerializeList(albumsAll) & vbCrLf
            infstr = infstr & "genrelist_all" & "||||||||||" & staticinfo.SerializeList(genresAll) & vbCrLf
            infstr = infstr & "genreartists_all" & "||||||||||" & staticinfo.SerializeHash(genreArtistsAll) & vbCrLf

            infstr = infstr & "artistlist_music" & "||||||||||" & staticinfo.SerializeList(artistsMusic) & vbCrLf
            infstr = infstr & "artistLetterlist_music" & "||||||||||" & staticinfo.SerializeList(artistLettersMusic) & vbCrLf
            infstr = infstr & "albumLetterlist_music" & "||||||||||" & staticinfo.SerializeList(albumLettersMusic) & vbCrLf
            infstr = infstr & "albumlist_music" & "||||||||||" & staticinfo.SerializeList(albumsMusic) & vbCrLf
            infstr = infstr & "genrelist_music" & "||||||||||" & staticinfo.SerializeList(genresMusic) & vbCrLf
            infstr = infstr & "genreartists_music" & "||||||||||" & staticinfo.SerializeHash(genreArtistsMusic) & vbCrLf

            infstr = infstr & "artistlist_movies" & "||||||||||" & staticinfo.SerializeList(artistsMovies) & vbCrLf
            infstr = infstr & "artistLetterlist_movies" & "||||||||||" & staticinfo.SerializeList(artistLettersMovies) & vbCrLf
            infstr = infstr & "albumLetterlist_movies" & "||||||||||" & staticinfo.SerializeList(albumLettersMovies) & vbCrLf
            infstr = infstr & "albumlist_movies" & "||||||||||" & staticinfo.SerializeList(albumsMovies) & vbCrLf
            infstr = infstr & "genrelist_movies" & "||||||||||" & staticinfo.SerializeList(genresMovies) & vbCrLf
            infstr = infstr & "genreartists_movies" & "||||||||||" & staticinfo.SerializeHash(genreArtistsMovies) & vbCrLf

            ' librarytype is written as it stands now, before setLibraryType runs at the end of
            ' the method.
            infstr = infstr & "librarytype" & "||||||||||" & librarytype & vbCrLf
            infstr = infstr & "hasmusic" & "||||||||||" & hasmusic.ToString & vbCrLf
            infstr = infstr & "hasmusicvids" & "||||||||||" & hasmusicvids.ToString & vbCrLf
            infstr = infstr & "hasmovies" & "||||||||||" & hasmovies.ToString & vbCrLf
            infstr = infstr & "hastv" & "||||||||||" & hastv.ToString & vbCrLf


            ' Tables keyed by id or name use SerializeArtHash. The genre-artist tables, whose
            ' values are lists, go through SerializeHash instead.
            infstr = infstr & "tracktypes" & "||||||||||" & staticinfo.SerializeArtHash(tmp_tracktypes) & vbCrLf
            infstr = infstr & "playlistart" & "||||||||||" & staticinfo.SerializeArtHash(playlistart) & vbCrLf


            ' new static info
            infstr = infstr & "trackdb" & "||||||||||" & vbCrLf
            infstr = infstr & "spot_rtng" & "||||||||||" & staticinfo.SerializeArtHash(tmp_spot_rtng) & vbCrLf
            infstr = infstr & "spot_gnr" & "||||||||||" & staticinfo.SerializeArtHash(tmp_spot_gnr) & vbCrLf
            infstr = infstr & "spot_yr" & "||||||||||" & staticinfo.SerializeArtHash(tmp_spot_yr) & vbCrLf
            infstr = infstr & "spot_bpm" & "||||||||||" & staticinfo.SerializeArtHash(tmp_spot_bpm) & vbCrLf
            ' tracknumb holds both counts, for example 1200 audio and 30 video items give
            ' "1200:30" after the separator.
            infstr = infstr & "tracknumb" & "||||||||||" & tracknumb & vbCrLf

            ' The whole block is handed over in one call. This happens before the shared fields
            ' are updated, so the saved data and the live lists come from the same run.
            Call staticinfo.writeFile(infstr)

            ' These assignments point the shared fields at the lists just built, so no later copy
            ' is made. Code holding the old list objects keeps the old contents.
            artistlist_all = artistsAll
            artistLetterlist_all = artistLettersAll
            albumLetterlist_all = albumLettersAll
            albumlist_all = albumsAll
            genrelist_all = genresAll
            genreartists_all = genreArtistsAll
            artistlist_music = artistsMusic
            artistLetterlist_music = artistLettersMusic
            albumLetterlist_music = albumLettersMusic
            albumlist_music = albumsMusic
            genrelist_music = genresMusic
            genreartists_music = genreArtistsMusic
            artistlist_movies = artistsMovies
            artistLetterlist_movies = artistLettersMovies
            albumLetterlist_movies = albumLettersMovies
            albumlist_movies = albumsMovies
            genrelist_movies = genresMovies
            genreartists_movies = genreArtistsMovies

            ' These tables are published after the name lists. A reader between these steps can
            ' see new name lists alongside the old rating, genre, year and bpm tables.
            spot_rtng = tmp_spot_rtng
            spot_gnr = tmp_spot_gnr
            spot_yr = tmp_spot_yr
            spot_bpm = tmp_spot_bpm
            tracktypes = tmp_tracktypes

            ' indexrun is cleared only after all shared data has been replaced. The library type
            ' is then reapplied through setLibraryType(getLibraryType).
            indexrun = False
            setLibraryType(getLibraryType)

            HSPI.hs.writelog("MAESTRO INFO", "Loading Done")
        End Sub

    End Class

End Module
