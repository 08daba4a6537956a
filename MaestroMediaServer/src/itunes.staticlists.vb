' Rebuilds the in-memory browse indexes for the iTunes library. For every track in the library
' playlist it finds the track's kind and collects deduplicated artist, album and genre lists,
' first-letter lists and genre-to-artist maps. It collects these across all kinds and separately
' for music, music videos, movies and TV. It also records per-track lookups: database ID to index,
' ID to kind, and, for music tracks only, rating, genre, year and BPM. It also maps artwork to
' each library playlist name. All of this is built in local temporaries, sorted, written as
' key/value lines to a cache, and only then assigned to the shared fields, before the library type
' is set from getLibraryType.
Imports System.IO
Imports iTunesLib
Partial Module itunes

    Partial Public Class playerfunctions

        ''' <summary>
        ''' Takes no arguments and returns nothing; its results land in the shared module fields
        ''' assigned near the end and in the text handed to staticinfo.writeFile.
        ''' </summary>
        Sub createStaticLists()
            ' Any failing statement is skipped and the next one runs, so a track whose property
            ' throws, or a Hashtable.Add with a key already present, does not stop the rebuild; a
            ' variable whose assignment failed keeps the value it held for the previous track.
            On Error Resume Next

            HSPI.hs.writelog("MAESTRO INFO", "Loading Music Library, This May Take A Moment")

            ' Create Static Lists
            Dim tmp_artistlist_all As New List(Of String)
            ' Each kind gets the same six collections: artists, artist first letters, album first
            ' letters, album keys, genres and a genre-to-artist-list Hashtable; the _all set also
            ' takes tracks whose kind is none of the four named ones.
            Dim tmp_artistLetterlist_all As New List(Of String)
            Dim tmp_albumLetterlist_all As New List(Of String)
            Dim tmp_albumlist_all As New List(Of String)
            Dim tmp_genrelist_all As New List(Of String)
            Dim tmp_genreartists_all As New Hashtable

            Dim tmp_artistlist_music As New List(Of String)
            Dim tmp_artistLetterlist_music As New List(Of String)
            Dim tmp_albumLetterlist_music As New List(Of String)
            Dim tmp_albumlist_music As New List(Of String)
            Dim tmp_genrelist_music As New List(Of String)
            Dim tmp_genreartists_music As New Hashtable

            Dim tmp_artistlist_musicvids As New List(Of String)
            Dim tmp_artistLetterlist_musicvids As New List(Of String)
            Dim tmp_albumLetterlist_musicvids As New List(Of String)
            Dim tmp_albumlist_musicvids As New List(Of String)
            Dim tmp_genrelist_musicvids As New List(Of String)
            Dim tmp_genreartists_musicvids As New Hashtable

            Dim tmp_artistlist_movies As New List(Of String)
            Dim tmp_artistLetterlist_movies As New List(Of String)
            Dim tmp_albumLetterlist_movies As New List(Of String)
            Dim tmp_albumlist_movies As New List(Of String)
            Dim tmp_genrelist_movies As New List(Of String)
            Dim tmp_genreartists_movies As New Hashtable

            Dim tmp_artistlist_tv As New List(Of String)
            Dim tmp_artistLetterlist_tv As New List(Of String)
            Dim tmp_albumLetterlist_tv As New List(Of String)
            Dim tmp_albumlist_tv As New List(Of String)
            Dim tmp_genrelist_tv As New List(Of String)
            Dim tmp_genreartists_tv As New Hashtable

            ' The spot_ tables are filled for music tracks only; these tables, trackdb and
            ' tracktypes are all keyed by the track database ID in string form, so one key finds a
            ' track in each of them.
            Dim tmp_spot_gnr As New Hashtable
            Dim tmp_spot_bpm As New Hashtable
            Dim tmp_spot_rtng As New Hashtable
            Dim tmp_spot_yr As New Hashtable
            Dim tmp_trackdb As New Hashtable
            Dim tmp_tracktypes As New Hashtable

            Dim loopy As Integer = 0
            Dim artist As String = ""
            Dim albumartist As String = ""
            Dim artLetter As String = ""
            Dim album As String = ""
            Dim genre As String = ""
            Dim albLetter As String = ""
            Dim trackdbid As Integer
            Dim trackidd As String = ""
            Dim trackindx As Integer = 0
            Dim ttype As String = ""
            ' These hold the previous track's composite keys; both composites always contain a
            ' separator, so neither can equal the starting empty string and the first track is
            ' always processed.
            Dim lastalbum As Object = ""
            Dim lastartist As Object = ""

            ' Reset Final Lists
            tmp_artistlist_all.Clear()
            tmp_artistLetterlist_all.Clear()
            tmp_albumLetterlist_all.Clear()
            tmp_albumlist_all.Clear()
            tmp_genrelist_all.Clear()

            tmp_artistlist_music.Clear()
            tmp_artistLetterlist_music.Clear()
            tmp_albumLetterlist_music.Clear()
            tmp_albumlist_music.Clear()
            tmp_genrelist_music.Clear()

            tmp_artistlist_musicvids.Clear()
            tmp_artistLetterlist_musicvids.Clear()
            tmp_albumLetterlist_musicvids.Clear()
            tmp_albumlist_musicvids.Clear()
            tmp_genrelist_musicvids.Clear()

            tmp_artistlist_movies.Clear()
            tmp_artistLetterlist_movies.Clear()
            tmp_albumLetterlist_movies.Clear()
            tmp_albumlist_movies.Clear()
            tmp_genrelist_movies.Clear()

            tmp_artistlist_tv.Clear()
            tmp_artistLetterlist_tv.Clear()
            tmp_albumLetterlist_tv.Clear()
            tmp_albumlist_tv.Clear()
            tmp_genrelist_tv.Clear()

            ' LibraryPlaylist.Tracks covers the whole library; the collection is indexed from 1,
            ' which is why the loop below runs 1 To Count.
            Dim trackcol As IITTrackCollection = itapp.LibraryPlaylist.Tracks
            tracknumb = trackcol.Count

            ' Each flag stays False unless this pass meets a track of that kind whose artist
            ' passes the checks below.
            hasmusic = False
            hasmusicvids = False
            hasmovies = False
            hastv = False

            ' Populating Lists
            For loopy = 1 To trackcol.Count
                ' tracky is the same item typed as a file or CD track and supplies Name, Artist
                ' and AlbumArtist; every other property is read through a fresh
                ' trackcol.Item(loopy) call.
                Dim tracky As IITFileOrCDTrack = trackcol.Item(loopy)
                ' albLetter is taken from the cropped, lowercased title before the album artist is
                ' appended at the end of the loop, so it is the title's first letter; for example
                ' a title that crops to "Abbey Road" gives "abbey road" and "a", and an empty
                ' title gives "".
                album = LCase(misc.cropName(trackcol.Item(loopy).Album))
                ' Genre is lowercased here, so the LCase(genre) calls below return the same text,
                ' and "Rock" and "rock" land under one key.
                genre = LCase(trackcol.Item(loopy).Genre)
                albLetter = LCase(Left(album, 1))

                trackdbid = trackcol.Item(loopy).TrackDatabaseID
                trackidd = trackdbid.ToString()
                trackindx = trackcol.Item(loopy).Index
                ' A second track with the same database ID makes this Add throw; the error is
                ' skipped and the first index stays.
                tmp_trackdb.Add(trackidd, trackindx)
                ' setTrackType must run before the lookup on the next line, which reads the kind
                ' it stores under trackidd; if nothing was stored the lookup yields Nothing, no
                ' kind branch matches, and the track feeds only the _all collections.
                setTrackType(trackcol.Item(loopy), tracky, tmp_tracktypes)

                ttype = tmp_tracktypes(trackidd)
                ' For movies the track name stands in as the artist and as the album artist.
                If ttype = "movie" Then
                    ' For movies the artist letter therefore comes from the movie's title.
                    artist = LCase(misc.cropName(tracky.Name))
                    albumartist = artist
                Else
                    artist = LCase(misc.cropName(tracky.Artist))
                    albumartist = LCase(misc.cropName(tracky.AlbumArtist))
                End If
                ' An empty artist gives an empty letter.
                artLetter = LCase(Left(artist, 1))

                ' stats gathering
                If ttype = "music" Then
                    ' Rating is divided by 20 and floored: 100 gives 5, 70 gives Floor(3.5) = 3, 0
                    ' gives 0.
                    tmp_spot_rtng.Add(trackidd, Math.Floor(trackcol.Item(loopy).Rating / 20))
                    tmp_spot_gnr.Add(trackidd, trackcol.Item(loopy).Genre.ToLower())
                    tmp_spot_yr.Add(trackidd, trackcol.Item(loopy).Year)
                    tmp_spot_bpm.Add(trackidd, trackcol.Item(loopy).BPM())
                End If

                ' This only skips repeats of the same artist and kind on consecutive tracks.
                ' Artists that reappear later are still caught by the Contains checks below.
                ' lastartist is updated even when the name fails the validity check.
                If artist & ":" & ttype <> lastartist Then
                    ' Kind is part of the key, so "abba:music" followed by "abba:musicvideo" is
                    ' treated as a change and both kind lists get the artist.
                    lastartist = artist & ":" & ttype
                    'clean artist here
                    If misc.isValidLibraryName(artist) Then
                        ' main list 
                        If Not tmp_artistlist_all.Contains(artist) Then
                            ' These _all adds run for every kind, including kinds outside the four
                            ' branches below; List.Contains scans the list, so each name is stored
                            ' once.
                            tmp_artistlist_all.Add(artist)
                        End If
                        If Not tmp_artistLetterlist_all.Contains(artLetter) Then
                            tmp_artistLetterlist_all.Add(artLetter)
                        End If

                        ' audio types  
                        If ttype = "music" Then
                            ' The has-flags are set only here, inside the artist-change and
                            ' validity checks.
                            hasmusic = True
                            If Not tmp_artistlist_music.Contains(artist) Then
                                tmp_artistlist_music.Add(artist)
                            End If
                            If Not tmp_artistLetterlist_music.Contains(artLetter) Then
                                tmp_artistLetterlist_music.Add(artLetter)
                            End If
                        ElseIf ttype = "movie" Then
                            hasmovies = True
                            If Not tmp_artistlist_movies.Contains(artist) Then
                                tmp_artistlist_movies.Add(artist)
                            End If
                            If Not tmp_artistLetterlist_movies.Contains(artLetter) Then
                                tmp_artistLetterlist_movies.Add(artLetter)
                            End If
                        ElseIf ttype = "musicvideo" Then
                            hasmusicvids = True
                            If Not tmp_artistlist_musicvids.Contains(artist) Then
                                tmp_artistlist_musicvids.Add(artist)
                            End If
                            If Not tmp_artistLetterlist_musicvids.Contains(artLetter) Then
                                tmp_artistLetterlist_musicvids.Add(artLetter)
                            End If
                        ElseIf ttype = "tv" Then
                            hastv = True
                            If Not tmp_artistlist_tv.Contains(artist) Then
                                tmp_artistlist_tv.Add(artist)
                            End If
                            If Not tmp_artistLetterlist_tv.Contains(artLetter) Then
                                tmp_artistLetterlist_tv.Add(artLetter)
                            End If
                        End If
                    End If
                End If

                'genre lists
                If misc.isValidLibraryName(genre) Then
                    ' genre global artists list stuff
                    If tmp_genreartists_all.Contains(LCase(genre)) Then
                        ' The genre block is not gated by the artist checks: it runs for every
                        ' track whose genre passes isValidLibraryName, and it records the artist
                        ' even when that artist failed its own check, so genre maps can hold names
                        ' absent from the artist lists.
                        If tmp_genreartists_all(LCase(genre)).Contains(artist) = False Then
                            tmp_genreartists_all(LCase(genre)).Add(artist)
                        End If
                    Else
                        ' The first track of a new genre appends the genre to the list and creates
                        ' its artist list, so each genre appears once in the list and once as a
                        ' key, in first-seen order until the sort below.
                        tmp_genrelist_all.Add(LCase(genre))
                        tmp_genreartists_all.Add(LCase(genre), New List(Of String))
                        tmp_genreartists_all(LCase(genre)).clear()
                        tmp_genreartists_all(LCase(genre)).Add(artist)
                    End If

                    ' genre artists list stuff
                    If ttype = "music" Then
                        ' Per-kind genre lists only get genres seen on tracks of that kind; a
                        ' genre used by music and movies appears in both, each with its own artist
                        ' list.
                        If tmp_genreartists_music.Contains(LCase(genre)) Then
                            If tmp_genreartists_music(LCase(genre)).Contains(artist) = False Then
                                tmp_genreartists_music(LCase(genre)).Add(artist)
                            End If
                        Else
                            tmp_genrelist_music.Add(LCase(genre))
                            tmp_genreartists_music.Add(LCase(genre), New List(Of String))
                            tmp_genreartists_music(LCase(genre)).clear()
                            tmp_genreartists_music(LCase(genre)).Add(artist)
                        End If
                    ElseIf ttype = "movie" Then
                        If tmp_genreartists_movies.Contains(LCase(genre)) Then
                            If tmp_genreartists_movies(LCase(genre)).Contains(artist) = False Then
                                tmp_genreartists_movies(LCase(genre)).Add(artist)
                            End If
                        Else
                            tmp_genrelist_movies.Add(LCase(genre))
                            tmp_genreartists_movies.Add(LCase(genre), New List(Of String))
                            tmp_genreartists_movies(LCase(genre)).clear()
                            tmp_genreartists_movies(LCase(genre)).Add(artist)
                        End If
                    ElseIf ttype = "musicvideo" Then
                        If tmp_genreartists_musicvids.Contains(LCase(genre)) Then
                            If tmp_genreartists_musicvids(LCase(genre)).Contains(artist) = False Then
                                tmp_genreartists_musicvids(LCase(genre)).Add(artist)
                            End If
                        Else
                            tmp_genrelist_musicvids.Add(LCase(genre))
                            tmp_genreartists_musicvids.Add(LCase(genre), New List(Of String))
                            tmp_genreartists_musicvids(LCase(genre)).clear()
                            tmp_genreartists_musicvids(LCase(genre)).Add(artist)
                        End If
                    ElseIf ttype = "tv" Then
                        If tmp_genreartists_tv.Contains(LCase(genre)) Then
                            If tmp_genreartists_tv(LCase(genre)).Contains(artist) = False Then
                                tmp_genreartists_tv(LCase(genre)).Add(artist)
                            End If
                        Else
                            tmp_genrelist_tv.Add(LCase(genre))
                            tmp_genreartists_tv.Add(LCase(genre), New List(Of String))
                            tmp_genreartists_tv(LCase(genre)).clear()
                            tmp_genreartists_tv(LCase(genre)).Add(artist)
                        End If
                    End If
                End If
                ' The album key is title, the literal separator text, then album artist, for
                ' example "abbey road!@#$%^&*()the beatles"; the same title under two album
                ' artists becomes two entries, and the separator text stays in every stored entry.
                album = album & "!@#$%^&*()" & albumartist

                ' The album key holds no kind, so a track whose title and album artist match the
                ' previous track's is skipped here even when its kind differs; isValidLibraryName
                ' judges the whole composite, not the bare title.
                If album <> lastalbum Then
                    lastalbum = album
                    'clean album here
                    If misc.isValidLibraryName(album) Then

                        ' add to main list
                        If Not tmp_albumLetterlist_all.Contains(albLetter) Then
                            ' Album letters are added only for albums whose composite key passes
                            ' the check, using the bare-title letter from the top of the loop.
                            tmp_albumLetterlist_all.Add(albLetter)
                        End If
                        If Not tmp_albumlist_all.Contains(album) Then
                            tmp_albumlist_all.Add(album)
                        End If

                        'audio types
                        If ttype = "music" Then
                            If Not tmp_albumLetterlist_music.Contains(albLetter) Then
                                tmp_albumLetterlist_music.Add(albLetter)
                            End If
                            If Not tmp_albumlist_music.Contains(album) Then
                                tmp_albumlist_music.Add(album)
                            End If
                        ElseIf ttype = "movie" Then
                            If Not tmp_albumLetterlist_movies.Contains(albLetter) Then
                                tmp_albumLetterlist_movies.Add(albLetter)
                            End If
                            If Not tmp_albumlist_movies.Contains(album) Then
                                tmp_albumlist_movies.Add(album)
                            End If
                        ElseIf ttype = "musicvideo" Then
                            If Not tmp_albumLetterlist_musicvids.Contains(albLetter) Then
                                tmp_albumLetterlist_musicvids.Add(albLetter)
                            End If
                            If Not tmp_albumlist_musicvids.Contains(album) Then
                                tmp_albumlist_musicvids.Add(album)
                            End If
                        ElseIf ttype = "tv" Then
                            If Not tmp_albumLetterlist_tv.Contains(albLetter) Then
                                tmp_albumLetterlist_tv.Add(albLetter)
                            End If
                            If Not tmp_albumlist_tv.Contains(album) Then
                                tmp_albumlist_tv.Add(album)
                            End If
                        End If
                    End If
                End If

            Next

            ' playlistart is the shared field itself, not a temporary, so it is replaced here
            ' while the other shared lists still hold their previous contents.
            playlistart = New Hashtable
            playlistart.Clear()

            For loopy = 1 To itapp.LibrarySource.Playlists.Count
                ' Keys are playlist names; a second playlist with the same name makes Add throw,
                ' the error is skipped, and the first playlist's artwork is kept.
                playlistart.Add(itapp.LibrarySource.Playlists.Item(loopy).Name, getPlaylistArtwork(itapp.LibrarySource.Playlists.Item(loopy).Name))
            Next

            ' sort
            tmp_artistlist_all.Sort()
            ' Only artist, album and genre lists are sorted; letter lists and the per-genre artist
            ' lists keep first-seen order, and album keys sort by title first because the title
            ' leads the composite.
            tmp_albumlist_all.Sort()
            tmp_genrelist_all.Sort()
            tmp_artistlist_music.Sort()
            tmp_albumlist_music.Sort()
            tmp_genrelist_music.Sort()
            tmp_artistlist_musicvids.Sort()
            tmp_albumlist_musicvids.Sort()
            tmp_genrelist_musicvids.Sort()
            tmp_artistlist_movies.Sort()
            tmp_albumlist_movies.Sort()
            tmp_genrelist_movies.Sort()
            tmp_artistlist_tv.Sort()
            tmp_albumlist_tv.Sort()
            tmp_genrelist_tv.Sort()

            HSPI.hs.writelog("INFO", "Saving Settings To Database")

            ' Save to cache file
            If Not Directory.Exists(HSPI.hs.getAppPath & "/config/maestromusic") Then
                Directory.CreateDirectory(HSPI.hs.getAppPath & "/config/maestromusic")
            End If
            ' The cache is one string of lines shaped "name||||||||||value", each ended by
            ' vbNewLine; lists use SerializeList, genre maps SerializeHash, and the flat per-track
            ' tables and playlistart SerializeArtHash.
            Dim persistcache As Object
            persistcache = ""
            persistcache = persistcache & "artistlist_all" & "||||||||||" & staticinfo.SerializeList(tmp_artistlist_all) & vbNewLine
            persistcache = persistcache & "artistLetterlist_all" & "||||||||||" & staticinfo.SerializeList(tmp_artistLetterlist_all) & vbNewLine
            persistcache = persistcache & "albumLetterlist_all" & "||||||||||" & staticinfo.SerializeList(tmp_albumLetterlist_all) & vbNewLine
            persistcache = persistcache & "albumlist_all" & "||||||||||" & staticinfo.SerializeList(tmp_albumlist_all) & vbNewLine
            persistcache = persistcache & "genrelist_all" & "||||||||||" & staticinfo.SerializeList(tmp_genrelist_all) & vbNewLine
            persistcache = persistcache & "genreartists_all" & "||||||||||" & staticinfo.SerializeHash(tmp_genreartists_all) & vbNewLine

            persistcache = persistcache & "artistlist_music" & "||||||||||" & staticinfo.SerializeList(tmp_artistlist_music) & vbNewLine
            persistcache = persistcache & "artistLetterlist_music" & "||||||||||" & staticinfo.SerializeList(tmp_artistLetterlist_music) & vbNewLine
            persistcache = persistcache & "albumLetterlist_music" & "||||||||||" & staticinfo.SerializeList(tmp_albumLetterlist_music) & vbNewLine
            persistcache = persistcache & "albumlist_music" & "||||||||||" & staticinfo.SerializeList(tmp_albumlist_music) & vbNewLine
            persistcache = persistcache & "genrelist_music" & "||||||||||" & staticinfo.SerializeList(tmp_genrelist_music) & vbNewLine
            persistcache = persistcache & "genreartists_music" & "||||||||||" & staticinfo.SerializeHash(tmp_genreartists_music) & vbNewLine

            ' The names written for music videos end in "musicvideos" while the fields and
            ' temporaries use "musicvids"; the file only ever holds the written names.
            persistcache = persistcache & "artistlist_musicvideos" & "||||||||||" & staticinfo.SerializeList(tmp_artistlist_musicvids) & vbNewLine
            persistcache = persistcache & "artistLetterlist_musicvideos" & "||||||||||" & staticinfo.SerializeList(tmp_artistLetterlist_musicvids) & vbNewLine
            persistcache = persistcache & "albumLetterlist_musicvideos" & "||||||||||" & staticinfo.SerializeList(tmp_albumLetterlist_musicvids) & vbNewLine
            persistcache = persistcache & "albumlist_musicvideos" & "||||||||||" & staticinfo.SerializeList(tmp_albumlist_musicvids) & vbNewLine
            persistcache = persistcache & "genrelist_musicvideos" & "||||||||||" & staticinfo.SerializeList(tmp_genrelist_musicvids) & vbNewLine
            persistcache = persistcache & "genreartists_musicvideos" & "||||||||||" & staticinfo.SerializeHash(tmp_genreartists_musicvids) & vbNewLine

            persistcache = persistcache & "artistlist_movies" & "||||||||||" & staticinfo.SerializeList(tmp_artistlist_movies) & vbNewLine
            persistcache = persistcache & "artistLetterlist_movies" & "||||||||||" & staticinfo.SerializeList(tmp_artistLetterlist_movies) & vbNewLine
            persistcache = persistcache & "albumLetterlist_movies" & "||||||||||" & staticinfo.SerializeList(tmp_albumLetterlist_movies) & vbNewLine
            persistcache = persistcache & "albumlist_movies" & "||||||||||" & staticinfo.SerializeList(tmp_albumlist_movies) & vbNewLine
            persistcache = persistcache & "genrelist_movies" & "||||||||||" & staticinfo.SerializeList(tmp_genrelist_movies) & vbNewLine
            persistcache = persistcache & "genreartists_movies" & "||||||||||" & staticinfo.SerializeHash(tmp_genreartists_movies) & vbNewLine

            persistcache = persistcache & "artistlist_tv" & "||||||||||" & staticinfo.SerializeList(tmp_artistlist_tv) & vbNewLine
            persistcache = persistcache & "artistLetterlist_tv" & "||||||||||" & staticinfo.SerializeList(tmp_artistLetterlist_tv) & vbNewLine
            persistcache = persistcache & "albumLetterlist_tv" & "||||||||||" & staticinfo.SerializeList(tmp_albumLetterlist_tv) & vbNewLine
            persistcache = persistcache & "albumlist_tv" & "||||||||||" & staticinfo.SerializeList(tmp_albumlist_tv) & vbNewLine
            persistcache = persistcache & "genrelist_tv" & "||||||||||" & staticinfo.SerializeList(tmp_genrelist_tv) & vbNewLine
            persistcache = persistcache & "genreartists_tv" & "||||||||||" & staticinfo.SerializeHash(tmp_genreartists_tv) & vbNewLine

            ' librarytype here is the value held before setLibraryType runs at the end of this
            ' method, not the one computed in this pass.
            persistcache = persistcache & "librarytype" & "||||||||||" & librarytype & vbNewLine
            ' Booleans are written through ToString, giving "True" or "False".
            persistcache = persistcache & "hasmusic" & "||||||||||" & hasmusic.ToString & vbNewLine
            persistcache = persistcache & "hasmusicvids" & "||||||||||" & hasmusicvids.ToString & vbNewLine
            persistcache = persistcache & "hasmovies" & "||||||||||" & hasmovies.ToString & vbNewLine
            persistcache = persistcache & "hastv" & "||||||||||" & hastv.ToString & vbNewLine
            persistcache = persistcache & "tracktypes" & "||||||||||" & staticinfo.SerializeArtHash(tmp_tracktypes) & vbNewLine
            persistcache = persistcache & "playlistart" & "||||||||||" & staticinfo.SerializeArtHash(playlistart) & vbNewLine
            persistcache = persistcache & "trackdb" & "||||||||||" & staticinfo.SerializeArtHash(tmp_trackdb) & vbNewLine
            persistcache = persistcache & "spot_rtng" & "||||||||||" & staticinfo.SerializeArtHash(tmp_spot_rtng) & vbNewLine
            persistcache = persistcache & "spot_gnr" & "||||||||||" & staticinfo.SerializeArtHash(tmp_spot_gnr) & vbNewLine
            persistcache = persistcache & "spot_yr" & "||||||||||" & staticinfo.SerializeArtHash(tmp_spot_yr) & vbNewLine
            persistcache = persistcache & "spot_bpm" & "||||||||||" & staticinfo.SerializeArtHash(tmp_spot_bpm) & vbNewLine
            ' tracknumb is the track count read before the loop, including tracks whose processing
            ' failed.
            persistcache = persistcache & "tracknumb" & "||||||||||" & tracknumb & vbNewLine
            ' The cache is written before any shared list is replaced; if writing fails the error
            ' is skipped and the assignments below still run.
            staticinfo.writeFile(persistcache)

            ' The temporaries are handed over by reference one field at a time with no lock here,
            ' so between these lines some shared fields hold the new lists while others still hold
            ' the previous ones.
            artistlist_all = tmp_artistlist_all
            artistLetterlist_all = tmp_artistLetterlist_all
            albumLetterlist_all = tmp_albumLetterlist_all
            albumlist_all = tmp_albumlist_all
            genrelist_all = tmp_genrelist_all
            genreartists_all = tmp_genreartists_all

            artistlist_music = tmp_artistlist_music
            artistLetterlist_music = tmp_artistLetterlist_music
            albumLetterlist_music = tmp_albumLetterlist_music
            albumlist_music = tmp_albumlist_music
            genrelist_music = tmp_genrelist_music
            genreartists_music = tmp_genreartists_music

            artistlist_musicvids = tmp_artistlist_musicvids
            artistLetterlist_musicvids = tmp_artistLetterlist_musicvids
            albumLetterlist_musicvids = tmp_albumLetterlist_musicvids
            albumlist_musicvids = tmp_albumlist_musicvids
            genrelist_musicvids = tmp_genrelist_musicvids
            genreartists_musicvids = tmp_genreartists_musicvids

            artistlist_movies = tmp_artistlist_movies
            artistLetterlist_movies = tmp_artistLetterlist_movies
            albumLetterlist_movies = tmp_albumLetterlist_movies
            albumlist_movies = tmp_albumlist_movies
            genrelist_movies = tmp_genrelist_movies
            genreartists_movies = tmp_genreartists_movies

            artistlist_tv = tmp_artistlist_tv
            artistLetterlist_tv = tmp_artistLetterlist_tv
            albumLetterlist_tv = tmp_albumLetterlist_tv
            albumlist_tv = tmp_albumlist_tv
            genrelist_tv = tmp_genrelist_tv
            genreartists_tv = tmp_genreartists_tv

            ' Per-track lookups are published last of the collections; they are keyed by the same
            ' string database IDs used throughout the loop.
            trackdb = tmp_trackdb
            tracktypes = tmp_tracktypes
            spot_rtng = tmp_spot_rtng
            spot_gnr = tmp_spot_gnr
            spot_yr = tmp_spot_yr
            spot_bpm = tmp_spot_bpm

            ' Runs after every shared list and flag has been assigned its new value.
            setLibraryType(getLibraryType())


            ' Because errors are skipped, this message is logged even when some statements above
            ' failed, so it does not show that every track was indexed.
            HSPI.hs.writelog("MAESTRO INFO", "Loading Done")

        End Sub

    End Class

End Module
