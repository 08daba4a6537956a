' Incrementally updates the cached browse lists of the iTunes library and saves them to disk.
' addNewToStaticLists scans tracks from the stored position tracknumb up to the current track
' count. It fills shared module-level tables: per-track lookups keyed by database ID, artist,
' letter, album and genre lists for all tracks and for each of music, movie, music video and TV,
' and one has-content flag per kind. It then sorts the name lists, moves tracknumb to the new
' count and calls saveStaticLists, which writes each table as one named text line. A list added
' here also needs a line in saveStaticLists, or it will not survive a restart.
Imports System.IO

Partial Module itunes
Partial Public Class playerfunctions

    ''' <summary>
    ''' Does nothing unless the library has grown past tracknumb, so calling it repeatedly with no
    ''' new tracks costs one Count read. When it does run, it appends to the existing lists rather
    ''' than rebuilding them, and ends by saving.
    ''' </summary>
    Public Sub addNewToStaticLists()
        ' Any statement that raises is skipped and execution continues with the next one, so a
        ' failing track read or a rejected Add does not abort the scan; the affected entry is
        ' simply missing or stale.
        On Error Resume Next

        ' All reads below go through this collection, indexed by position from tracknumb to Count.
        Dim a As iTunesLib.IITTrackCollection = itapp.LibraryPlaylist.Tracks

        ' Example: tracknumb 100 and Count 105 runs the loop over positions 100 to 105. Equal
        ' counts, or a library that shrank below tracknumb, skip the whole update including the
        ' save.
        If tracknumb < a.Count Then
            HSPI.hs.writelog("MAESTRO INFO", "Adding Tracks To Music Library, This May Take A Moment")
            Dim cnt As Integer = 0
            Dim artist As String = ""
            Dim artistLetter As String = ""
            Dim album As String = ""
            Dim albumLetter As String = ""
            Dim genre As String = ""
            Dim trackid As String = ""
            Dim tmptracktype As String = ""
            Dim tempAlbumArtist As Object = "", tempAlbum As Object = ""
            ' Both bounds are inclusive, so the position stored as tracknumb by the previous run
            ' is visited again here.
            For cnt = tracknumb To a.Count
                Dim cur As iTunesLib.IITFileOrCDTrack = a.Item(cnt)
                artist = LCase(cropName(cur.Artist))
                ' Tracks with no artist fall back to the album artist, so compilations still group
                ' under a name; if both are empty the artist stays "".
                If artist = "" Then artist = LCase(cropName(cur.AlbumArtist))
                album = LCase(cropName(a.Item(cnt).Album))
                ' Unlike artist and album, the genre is only lowercased and not passed through
                ' cropName.
                genre = LCase(a.Item(cnt).Genre)
                ' Left of an empty string gives "", so a track with no artist or album yields an
                ' empty letter.
                artistLetter = LCase(Left(artist, 1))
                albumLetter = LCase(Left(album, 1))

                ' The database ID, as a string, is the key shared by trackdb, tracktypes and the
                ' four spot_ tables.
                trackid = a.Item(cnt).TrackDatabaseID.ToString

                ' trackdb holds the track's library index, as the rebuild stores it. Star ratings
                ' are kept in spot_rtng.
                trackdb.Add(trackid, a.Item(cnt).Index)
                ' setTrackType is given tracktypes, and the next line reads this track's kind back
                ' from it by trackid, so the kind must be stored under that same key.
                setTrackType(a.Item(cnt), cur, tracktypes)
                tmptracktype = tracktypes(trackid)
                If tmptracktype = "music" Then
                    ' Only tracks of kind "music" get rating, genre, year and BPM entries. Rating
                    ' is divided by 20 and floored, so 70 gives 3 and 100 gives 5.
                    spot_rtng.Add(trackid, Math.Floor(a.Item(cnt).Rating / 20))
                    spot_gnr.Add(trackid, a.Item(cnt).Genre.ToLower)
                    spot_yr.Add(trackid, a.Item(cnt).Year)
                    spot_bpm.Add(trackid, a.Item(cnt).BPM)
                End If
                ' Artist lists are only touched when the artist or the kind differs from the
                ' previous track's. A run of tracks by one artist of one kind is handled once.
                If artist & ":" & tmptracktype <> tempAlbumArtist Then
                    ' The remembered key joins artist and kind, so the same artist switching from
                    ' music to movie counts as a change and reaches the movie lists.
                    tempAlbumArtist = artist & ":" & tmptracktype
                    ' Names failing isValidLibraryName still update the remembered key but never
                    ' enter any artist or letter list.
                    If isValidLibraryName(artist) Then
                        If Not artistlist_all.Contains(artist) Then artistlist_all.Add(artist)
                        If Not artistLetterlist_all.Contains(artistLetter) Then artistLetterlist_all.Add(artistLetter)

                        ' A kind other than these four reaches only the _all lists and sets no
                        ' has-content flag.
                        If tmptracktype = "music" Then
                            hasmusic = True
                            If Not artistlist_music.Contains(artist) Then artistlist_music.Add(artist)
                            If Not artistLetterlist_music.Contains(artistLetter) Then artistLetterlist_music.Add(artistLetter)
                        ElseIf tmptracktype = "movie" Then
                            hasmovies = True
                            If Not artistlist_movies.Contains(artist) Then artistlist_movies.Add(artist)
                            If Not artistLetterlist_movies.Contains(artistLetter) Then artistLetterlist_movies.Add(artistLetter)
                        ElseIf tmptracktype = "musicvideo" Then
                            hasmusicvids = True
                            If Not artistlist_musicvids.Contains(artist) Then artistlist_musicvids.Add(artist)
                            If Not artistLetterlist_musicvids.Contains(artistLetter) Then artistLetterlist_musicvids.Add(artistLetter)
                        ElseIf tmptracktype = "tv" Then
                            hastv = True
                            If Not artistlist_tv.Contains(artist) Then artistlist_tv.Add(artist)
                            If Not artistLetterlist_tv.Contains(artistLetter) Then artistLetterlist_tv.Add(artistLetter)
                        End If
                    End If
                End If

                ' Unlike the artist and album blocks, this runs for every track, so each track's
                ' artist is added to its genre even inside a run of one artist.
                If isValidLibraryName(genre) Then
                    If genreartists_all.Contains(LCase(genre)) Then
                        ' The artist is added to the genre's list here without the
                        ' isValidLibraryName check used for the artist lists.
                        If genreartists_all(LCase(genre)).Contains(artist) = False Then
                            genreartists_all(LCase(genre)).Add(artist)
                        End If
                    Else
                        ' A genre seen for the first time gets a name entry in genrelist_all and a
                        ' fresh artist list holding this artist.
                        genrelist_all.Add(LCase(genre))
                        genreartists_all.Add(LCase(genre), New List(Of String))
                        genreartists_all(LCase(genre)).clear()
                        genreartists_all(LCase(genre)).Add(artist)
                    End If
                    ' The per-kind genre tables mirror the _all table and use the same kind tests
                    ' as the artist lists.
                    If tmptracktype = "music" Then
                        If genreartists_music.Contains(LCase(genre)) Then
                            If genreartists_music(LCase(genre)).Contains(artist) = False Then
                                genreartists_music(LCase(genre)).Add(artist)
                            End If
                        Else
                            genrelist_music.Add(LCase(genre))
                            genreartists_music.Add(LCase(genre), New List(Of String))
                            genreartists_music(LCase(genre)).clear()
                            genreartists_music(LCase(genre)).Add(artist)
                        End If
                    ElseIf tmptracktype = "movie" Then
                        If genreartists_movies.Contains(LCase(genre)) Then
                            If genreartists_movies(LCase(genre)).Contains(artist) = False Then
                                genreartists_movies(LCase(genre)).Add(artist)
                            End If
                        Else
                            genrelist_movies.Add(LCase(genre))
                            genreartists_movies.Add(LCase(genre), New List(Of String))
                            genreartists_movies(LCase(genre)).clear()
                            genreartists_movies(LCase(genre)).Add(artist)
                        End If
                    ElseIf tmptracktype = "musicvideo" Then
                        If genreartists_musicvids.Contains(LCase(genre)) Then
                            If genreartists_musicvids(LCase(genre)).Contains(artist) = False Then
                                genreartists_musicvids(LCase(genre)).Add(artist)
                            End If
                        Else
                            genrelist_musicvids.Add(LCase(genre))
                            genreartists_musicvids.Add(LCase(genre), New List(Of String))
                            genreartists_musicvids(LCase(genre)).clear()
                            genreartists_musicvids(LCase(genre)).Add(artist)
                        End If
                    ElseIf tmptracktype = "tv" Then
                        If genreartists_tv.Contains(LCase(genre)) Then
                            If genreartists_tv(LCase(genre)).Contains(artist) = False Then
                                genreartists_tv(LCase(genre)).Add(artist)
                            End If
                        Else
                            genrelist_tv.Add(LCase(genre))
                            genreartists_tv.Add(LCase(genre), New List(Of String))
                            genreartists_tv(LCase(genre)).clear()
                            genreartists_tv(LCase(genre)).Add(artist)
                        End If
                    End If
                End If

                ' Only a change in the bare album title starts this block; the artist plays no
                ' part in the comparison.
                If album <> tempAlbum Then
                    ' Stored before album is rewritten below, so the next track is compared
                    ' against the bare title, not the joined form.
                    tempAlbum = album
                    If isValidLibraryName(album) Then
                        If Not albumLetterlist_all.Contains(albumLetter) Then albumLetterlist_all.Add(albumLetter)
                        ' Album entries become title, separator, artist, so one title by two
                        ' artists stays as two entries. Example: "greatest hits" by "queen"
                        ' becomes "greatest hits!@#$%^&*()queen", and sorting keeps one artist's
                        ' same-titled albums next to each other.
                        album = album & "!@#$%^&*()" & artist
                        If Not albumlist_all.Contains(album) Then albumlist_all.Add(album)

                        ' The album letter is taken from the bare title computed before the join.
                        If tmptracktype = "music" Then
                            If Not albumLetterlist_music.Contains(albumLetter) Then albumLetterlist_music.Add(albumLetter)
                            If Not albumlist_music.Contains(album) Then albumlist_music.Add(album)
                        ElseIf tmptracktype = "movie" Then
                            If Not albumLetterlist_movies.Contains(albumLetter) Then albumLetterlist_movies.Add(albumLetter)
                            If Not albumlist_movies.Contains(album) Then albumlist_movies.Add(album)
                        ElseIf tmptracktype = "musicvideo" Then
                            If Not albumLetterlist_musicvids.Contains(albumLetter) Then albumLetterlist_musicvids.Add(albumLetter)
                            If Not albumlist_musicvids.Contains(album) Then albumlist_musicvids.Add(album)
                        ElseIf tmptracktype = "tv" Then
                            If Not albumLetterlist_tv.Contains(albumLetter) Then albumLetterlist_tv.Add(albumLetter)
                            If Not albumlist_tv.Contains(album) Then albumlist_tv.Add(album)
                        End If
                    End If
                End If
            Next
            ' Becomes the start position of the next run and is saved as the last line of the
            ' file.
            tracknumb = a.Count

            ' Only the artist, album and genre name lists are sorted; the letter lists keep the
            ' order in which letters were first seen.
            artistlist_all.Sort()
            albumlist_all.Sort()
            genrelist_all.Sort()
            artistlist_music.Sort()
            albumlist_music.Sort()
            genrelist_music.Sort()
            artistlist_movies.Sort()
            albumlist_movies.Sort()
            genrelist_movies.Sort()
            artistlist_musicvids.Sort()
            albumlist_musicvids.Sort()
            genrelist_musicvids.Sort()
            artistlist_tv.Sort()
            albumlist_tv.Sort()
            genrelist_tv.Sort()
            ' Saving happens only after the lists are sorted, so the file holds them in sorted
            ' order.
            saveStaticLists()
            HSPI.hs.writelog("MAESTRO INFO", "Done Adding Tracks")
        End If
    End Sub

    ''' <summary>
    ''' Writes every cached list, table and flag to static.out under the names readSettingsFromFile
    ''' reads back.
    ''' </summary>
    Public Sub saveStaticLists()
        ' A failed directory creation or serialization does not stop the remaining lines, and
        ' writeFile is still called.
        On Error Resume Next
        HSPI.hs.writelog("INFO", "Saving Settings To Database")
        ' The folder sits under the application path and is created on first save.
        If Not Directory.Exists(HSPI.hs.getAppPath & "/config/maestromusic") Then
            Directory.CreateDirectory(HSPI.hs.getAppPath & "/config/maestromusic")
        End If
        ' Each line is a name, ten pipe characters and the serialized value, ending in CRLF. The
        ' whole text is built in memory and written in one call at the end.
        Dim temp As Object = ""
        temp = ""
        ' Plain lists go through SerializeList, and the genre-to-artists tables go through
        ' SerializeHash.
        temp = temp & "artistlist_all" & "||||||||||" & SerializeList(artistlist_all) & vbCrLf
        temp = temp & "artistLetterlist_all" & "||||||||||" & SerializeList(artistLetterlist_all) & vbCrLf
        temp = temp & "albumLetterlist_all" & "||||||||||" & SerializeList(albumLetterlist_all) & vbCrLf
        temp = temp & "albumlist_all" & "||||||||||" & SerializeList(albumlist_all) & vbCrLf
        temp = temp & "genrelist_all" & "||||||||||" & SerializeList(genrelist_all) & vbCrLf
        temp = temp & "genreartists_all" & "||||||||||" & SerializeHash(genreartists_all) & vbCrLf

        temp = temp & "artistlist_music" & "||||||||||" & SerializeList(artistlist_music) & vbCrLf
        temp = temp & "artistLetterlist_music" & "||||||||||" & SerializeList(artistLetterlist_music) & vbCrLf
        temp = temp & "albumLetterlist_music" & "||||||||||" & SerializeList(albumLetterlist_music) & vbCrLf
        temp = temp & "albumlist_music" & "||||||||||" & SerializeList(albumlist_music) & vbCrLf
        temp = temp & "genrelist_music" & "||||||||||" & SerializeList(genrelist_music) & vbCrLf
        temp = temp & "genreartists_music" & "||||||||||" & SerializeHash(genreartists_music) & vbCrLf

        ' The music video lists are written under names ending in "musicvideos", not the field
        ' suffix "musicvids"; any reader must use these written names.
        temp = temp & "artistlist_musicvideos" & "||||||||||" & SerializeList(artistlist_musicvids) & vbCrLf
        temp = temp & "artistLetterlist_musicvideos" & "||||||||||" & SerializeList(artistLetterlist_musicvids) & vbCrLf
        temp = temp & "albumLetterlist_musicvideos" & "||||||||||" & SerializeList(albumLetterlist_musicvids) & vbCrLf
        temp = temp & "albumlist_musicvideos" & "||||||||||" & SerializeList(albumlist_musicvids) & vbCrLf
        temp = temp & "genrelist_musicvideos" & "||||||||||" & SerializeList(genrelist_musicvids) & vbCrLf
        temp = temp & "genreartists_musicvideos" & "||||||||||" & SerializeHash(genreartists_musicvids) & vbCrLf

        temp = temp & "artistlist_movies" & "||||||||||" & SerializeList(artistlist_movies) & vbCrLf
        temp = temp & "artistLetterlist_movies" & "||||||||||" & SerializeList(artistLetterlist_movies) & vbCrLf
        temp = temp & "albumLetterlist_movies" & "||||||||||" & SerializeList(albumLetterlist_movies) & vbCrLf
        temp = temp & "albumlist_movies" & "||||||||||" & SerializeList(albumlist_movies) & vbCrLf
        temp = temp & "genrelist_movies" & "||||||||||" & SerializeList(genrelist_movies) & vbCrLf
        temp = temp & "genreartists_movies" & "||||||||||" & SerializeHash(genreartists_movies) & vbCrLf

        temp = temp & "artistlist_tv" & "||||||||||" & SerializeList(artistlist_tv) & vbCrLf
        temp = temp & "artistLetterlist_tv" & "||||||||||" & SerializeList(artistLetterlist_tv) & vbCrLf
        temp = temp & "albumLetterlist_tv" & "||||||||||" & SerializeList(albumLetterlist_tv) & vbCrLf
        temp = temp & "albumlist_tv" & "||||||||||" & SerializeList(albumlist_tv) & vbCrLf
        temp = temp & "genrelist_tv" & "||||||||||" & SerializeList(genrelist_tv) & vbCrLf
        temp = temp & "genreartists_tv" & "||||||||||" & SerializeHash(genreartists_tv) & vbCrLf

        ' librarytype is saved here but not changed by addNewToStaticLists.
        temp = temp & "librarytype" & "||||||||||" & librarytype & vbCrLf

        ' The flags are written through ToString, so they appear as True or False.
        temp = temp & "hasmusic" & "||||||||||" & hasmusic.ToString & vbCrLf
        temp = temp & "hasmusicvids" & "||||||||||" & hasmusicvids.ToString & vbCrLf
        temp = temp & "hasmovies" & "||||||||||" & hasmovies.ToString & vbCrLf
        temp = temp & "hastv" & "||||||||||" & hastv.ToString & vbCrLf

        ' The tables keyed by track database ID, and playlistart, use SerializeArtHash.
        temp = temp & "tracktypes" & "||||||||||" & SerializeArtHash(tracktypes) & vbCrLf
        temp = temp & "playlistart" & "||||||||||" & SerializeArtHash(playlistart) & vbCrLf
        temp = temp & "trackdb" & "||||||||||" & SerializeArtHash(trackdb) & vbCrLf

        temp = temp & "spot_rtng" & "||||||||||" & SerializeArtHash(spot_rtng) & vbCrLf
        temp = temp & "spot_gnr" & "||||||||||" & SerializeArtHash(spot_gnr) & vbCrLf
        temp = temp & "spot_yr" & "||||||||||" & SerializeArtHash(spot_yr) & vbCrLf
        temp = temp & "spot_bpm" & "||||||||||" & SerializeArtHash(spot_bpm) & vbCrLf
        ' Written last. The next load restores the resume point that addNewToStaticLists
        ' compares against.
        temp = temp & "tracknumb" & "||||||||||" & tracknumb & vbCrLf
        ' The finished text is handed to writeFile in a single call.
        writeFile(temp)
    End Sub

End Class
End Module
