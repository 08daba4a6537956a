' Builds query-string replies for a remote client from the iTunes COM library: track listings for
' an album, an artist, or an artist within a genre; genre and genre-artist lists; and saving a
' playlist from track ids. Each reply starts with "&sendstatus=success" and appends "&key=value"
' pairs whose values pass through misc.encode, with listings numbered from 1 and counted in
' "&num". The track functions search the library playlist and keep matches of the type chosen by
' getLibraryType. Each match is packed into one separator-joined string so that a single List(Of
' String) sort orders them, then split back apart for output. The list functions read module-level
' collections and report no data while the loading flag is set, and a trial licence caps track
' listings at two.
Imports System.Web


Partial Module itunes
    Partial Public Class playerfunctions


        ''' <summary>
        ''' Returns one album's tracks, or all of one artist's tracks, as numbered listings with id,
        ''' type and length, followed by an album image. The marker "!@#$%SHOWALL!@#$%" as album
        ''' selects every track by the artist. showall "true" matches on album artist. Otherwise a
        ''' track matches on album plus either its artist or its album artist.
        ''' </summary>
        Public Function getSongsForAlbum(ByVal artist As String, ByVal album As String, ByVal showall As String) As String
            ' With On Error Resume Next a failing statement is skipped and the next one runs, so
            ' the reply is still returned with whatever had been appended up to that point.
            On Error Resume Next
            Dim ret As String = ""
            ret &= "&sendstatus=success"
            Dim tlist As iTunesLib.IITTrackCollection
            Dim listcount As Integer
            Dim sortlist As New List(Of String)
            Dim trackcount As Integer = 0
            Dim trackartist As String = ""
            Dim talb As String = ""
            Dim thisname As String = ""
            Dim thisid As String = ""
            Dim tnum As Integer = 0
            Dim tlength As String = ""

            Dim alphasort As Boolean = False

            Dim libtype As String = getLibraryType()

            sortlist.Clear()

            ' In artist-wide mode entries are name, id and length with no track number, so the
            ' plain sort below orders them by name.
            If album = "!@#$%SHOWALL!@#$%" Then
                tlist = itapp.LibraryPlaylist.Search(misc.unCropName(artist), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldArtists)
                For i As Integer = 1 To tlist.Count
                    If isWantedType(tlist.Item(i).TrackDatabaseID, libtype) = True Then
                        Dim thistrack As iTunesLib.IITFileOrCDTrack = tlist.Item(i)
                        trackartist = thistrack.Artist
                        ' Search matches text within the artist field, so this whole-name,
                        ' case-insensitive comparison drops tracks whose artist only contains the
                        ' searched text.
                        If LCase(misc.addBackName(trackartist)) = LCase(misc.addBackName(artist)) Then
                            thisname = tlist.Item(i).Name
                            thisid = tlist.Item(i).TrackDatabaseID
                            tlength = tlist.Item(i).Duration
                            sortlist.Add(thisname & "!@#$%^&*()" & thisid & "!@#$%^&*()" & tlength)
                        End If
                    End If
                Next
            ElseIf showall = "true" Then
                ' alphasort marks entries that carry a leading track-number field; it selects both
                ' the comparer and the split offsets used further down.
                alphasort = True
                tlist = itapp.LibraryPlaylist.Search(misc.unCropName(album), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldAlbums)
                ' The first pass finds a track whose album and artist both match and takes its
                ' album artist. The second pass can then gather the album's tracks for every
                ' contributing artist.
                If tlist.Count > 0 Then
                    For i As Integer = 1 To tlist.Count
                        talb = tlist.Item(i).Album
                        trackartist = tlist.Item(i).Artist
                        If LCase(talb) = LCase(misc.addBackName(album)) Then
                            If LCase(trackartist) = LCase(misc.addBackName(artist)) Then
                                Dim thistrack As iTunesLib.IITFileOrCDTrack = tlist.Item(i)
                                ' Overwriting artist here also changes the name passed to
                                ' getAlbumImage at the end of the function.
                                artist = thistrack.AlbumArtist
                                Exit For
                            End If
                        End If
                    Next
                End If

                For i As Integer = 1 To tlist.Count
                    If isWantedType(tlist.Item(i).TrackDatabaseID, libtype) = True Then

                        talb = tlist.Item(i).Album
                        Dim thistrack As iTunesLib.IITFileOrCDTrack = tlist.Item(i)
                        ' This mode filters on AlbumArtist rather than Artist, using the value
                        ' found in the first pass.
                        trackartist = thistrack.AlbumArtist
                        If LCase(misc.addBackName(talb)) = LCase(misc.addBackName(album)) Then
                            If LCase(misc.addBackName(trackartist)) = LCase(misc.addBackName(artist)) Then
                                thisname = tlist.Item(i).Name
                                thisid = tlist.Item(i).TrackDatabaseID
                                tlength = tlist.Item(i).Duration
                                tnum = tlist.Item(i).TrackNumber
                                ' A track number of 0 is replaced by the key 9999, so under
                                ' numeric ordering such tracks follow numbered ones; tracks 2, 0
                                ' and 10 give keys 2, 9999 and 10.
                                If tnum > 0 Then
                                    sortlist.Add(CStr(tnum) & "!@#$%^&*()" & thisname & "!@#$%^&*()" & thisid & "!@#$%^&*()" & tlength)
                                Else
                                    sortlist.Add("9999!@#$%^&*()" & thisname & "!@#$%^&*()" & thisid & "!@#$%^&*()" & tlength)
                                End If

                            End If
                        End If
                    End If
                Next

            Else
                alphasort = True
                tlist = itapp.LibraryPlaylist.Search(misc.unCropName(album), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldAlbums)
                For i As Integer = 1 To tlist.Count
                    If isWantedType(tlist.Item(i).TrackDatabaseID, libtype) = True Then
                        Dim thistrack As iTunesLib.IITFileOrCDTrack = tlist.Item(i)
                        trackartist = thistrack.Artist
                        talb = tlist.Item(i).Album
                        ' Artist is compared first and album artist only when artist differs, so
                        ' each track is added at most once in this mode.
                        If LCase(misc.unCropName(trackartist)) = LCase(misc.unCropName(artist)) Then
                            If LCase(misc.unCropName(talb)) = LCase(misc.unCropName(album)) Then
                                thisname = tlist.Item(i).Name
                                thisid = tlist.Item(i).TrackDatabaseID
                                tlength = tlist.Item(i).Duration
                                tnum = tlist.Item(i).TrackNumber
                                If tnum > 0 Then
                                    sortlist.Add(CStr(tnum) & "!@#$%^&*()" & thisname & "!@#$%^&*()" & thisid & "!@#$%^&*()" & tlength)
                                Else
                                    sortlist.Add("9999!@#$%^&*()" & thisname & "!@#$%^&*()" & thisid & "!@#$%^&*()" & tlength)
                                End If
                            End If
                        Else
                            ' Falls back to the album artist for tracks whose own artist differs,
                            ' such as guest tracks on another artist's album.
                            trackartist = thistrack.AlbumArtist

                            If LCase(misc.unCropName(trackartist)) = LCase(misc.unCropName(artist)) Then
                                If LCase(misc.unCropName(talb)) = LCase(misc.unCropName(album)) Then
                                    thisname = tlist.Item(i).Name
                                    thisid = tlist.Item(i).TrackDatabaseID
                                    tlength = tlist.Item(i).Duration
                                    tnum = tlist.Item(i).TrackNumber
                                    If tnum > 0 Then
                                        sortlist.Add(CStr(tnum) & "!@#$%^&*()" & thisname & "!@#$%^&*()" & thisid & "!@#$%^&*()" & tlength)
                                    Else
                                        sortlist.Add("9999!@#$%^&*()" & thisname & "!@#$%^&*()" & thisid & "!@#$%^&*()" & tlength)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            If alphasort = True Then
                ' Entries here begin with a track number, so misc.NumberComparer is used instead
                ' of the default string sort, which would put "10..." before "2...".
                sortlist.Sort(0, sortlist.Count, New misc.NumberComparer())
            Else
                sortlist.Sort()
            End If

            listcount = 0
            ' Trial licences return at most two listings; "&num" reports the capped count, not the
            ' number of matches.
            If HSPI.mmslicense.IsTrial Then
                If sortlist.Count > 2 Then
                    listcount = 2
                Else
                    listcount = sortlist.Count
                End If
            Else
                listcount = sortlist.Count
            End If
            ret &= "&num=" & listcount

            Dim itemarr() As String
            For i = 0 To listcount - 1
                itemarr = Split(sortlist.Item(i), "!@#$%^&*()")
                ' Entries with a track-number prefix hold the name, id and length at indexes 1 to
                ' 3; the others hold them at 0 to 2.
                If alphasort = True Then
                    thisname = itemarr(1)
                    thisid = itemarr(2)
                    tlength = itemarr(3)
                Else
                    thisname = itemarr(0)
                    thisid = itemarr(1)
                    tlength = itemarr(2)
                End If
                ' Each listing emits four keys; the second entry gives listing2, listing2_id,
                ' listing2_type and listing2_length.
                ret &= "&listing" & (i + 1) & "=" & (misc.encode(thisname))
                ret &= "&listing" & (i + 1) & "_id=" & (misc.encode(thisid))
                ret &= "&listing" & (i + 1) & "_type=" & (misc.encode(getTrackType(thisid)))
                ret &= "&listing" & (i + 1) & "_length=" & (misc.encode(tlength))
            Next

            ' thisid still holds the id of the last listing written, so that track's artist is
            ' used for the image lookup; trackdb turns the database id into the key that
            ' Tracks.Item takes.
            If artist = "!@#$%SHOWALL!@#$%" Then
                Dim thistrack As iTunesLib.IITTrack = itapp.LibraryPlaylist.Tracks.Item(trackdb(thisid))

                ret &= "&albumimage=" & misc.encode(getAlbumImage(thistrack.Artist, album))
            Else
                ret &= "&albumimage=" & misc.encode(getAlbumImage(artist, album))
            End If


            Return ret
        End Function

        ''' <summary>
        ''' Returns every genre in genrelist as numbered listings.
        ''' </summary>
        Public Function getGenreList() As String
            On Error Resume Next
            Dim ret As String = ""
            Dim listcount As Integer = 0

            ret &= "&sendstatus=success"
            ' While the library is loading, the reply carries only the status and
            ' "&libraryloading=true", with no "&num".
            If loading = False Then
                ret &= "&libraryloading=false"
            Else
                ret &= "&libraryloading=true"
                Return ret
            End If

            ret &= "&num=" & genrelist.Count
            For i = 0 To genrelist.Count - 1
                ret &= "&listing" & (i + 1) & "=" & (misc.encode(genrelist.Item(i)))
            Next

            Return ret
        End Function
        ''' <summary>
        ''' Lists the artists recorded for a genre that are still present in artistlist, sorted,
        ''' each tagged with the listing type for the current library mode.
        ''' </summary>
        Public Function getArtistsByGenre(ByVal gn As String) As String
            On Error Resume Next
            Dim ret As String = ""
            Dim listcount As Integer = 0

            ' genreartists is keyed by lowercase genre, so gn is lowercased before the lookup.
            Dim sartists As List(Of String) = genreartists.Item(LCase(gn))
            Dim artistsort As New List(Of String)
            artistsort.Clear()

            For i = 0 To sartists.Count - 1
                If artistlist.Contains(sartists(i)) = True Then
                    artistsort.Add(sartists(i))
                End If
            Next
            artistsort.Sort()

            ' The loading check comes after the list is built, so that work is done even when the
            ' reply is only the loading flag.
            ret &= "&sendstatus=success"
            If loading = False Then
                ret &= "&libraryloading=false"
            Else
                ret &= "&libraryloading=true"
                Return ret
            End If

            ret &= "&num=" & artistsort.Count

            Dim libtype As String = getLibraryType()
            Dim artistlisting As String = getListingType(libtype)

            For i = 0 To artistsort.Count - 1
                ret &= "&listing" & (i + 1) & "=" & (misc.encode(artistsort.Item(i)))
                ret &= "&listing" & (i + 1) & "_type=" & (misc.encode(artistlisting))

                ' In movies mode each entry is searched as a song name, and the first movie track
                ' found supplies the id and image; entries with no such track get neither key.
                If libtype = "movies" Then
                    Dim imagefile As String = ""
                    Dim mtlist As iTunesLib.IITTrackCollection = itapp.LibraryPlaylist.Search(artistsort.Item(i), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
                    Dim seartrack As Integer = 0
                    For ii = 1 To mtlist.Count
                        If getTrackType(mtlist.Item(ii).TrackDatabaseID) = "movie" Then
                            ret &= "&listing" & (i + 1) & "_id=" & (misc.encode(mtlist.Item(ii).TrackDatabaseID))
                            ret &= "&listing" & (i + 1) & "_image=" & (misc.encode(getTrackImage(mtlist.Item(ii).TrackDatabaseID)))
                            Exit For
                        End If
                    Next

                End If
            Next

            Return ret
        End Function

        ''' <summary>
        ''' Lists the tracks of one artist within one genre; the marker "!@#$%SHOWALL!@#$%" as
        ''' artist lists every track of the genre.
        ''' </summary>
        Public Function getSongsForArtistByGenre(ByVal at, ByVal gnr) As String
            On Error Resume Next
            Dim ret As String = ""
            Dim searchlist As iTunesLib.IITTrackCollection
            Dim sortlist As New List(Of String)
            Dim listcount As Integer
            Dim trackcount As Integer = 0
            Dim trackartist As String = ""
            Dim tgen As String = ""
            Dim thisname As String = ""
            Dim thisid As String = ""

            Dim libtype As String = getLibraryType()

            ret &= "&sendstatus=success"
            If loading = False Then
                ret &= "&libraryloading=false"
            Else
                ret &= "&libraryloading=true"
                Return ret
            End If

            If at = "!@#$%SHOWALL!@#$%" Then
                ' The search covers all fields for the genre text; the exact genre comparison then
                ' keeps only tracks whose genre is that genre.
                searchlist = itapp.LibraryPlaylist.Search(gnr, iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldAll)
                For i As Integer = 1 To searchlist.Count
                    If isWantedType(searchlist.Item(i).TrackDatabaseID, libtype) = True Then
                        tgen = searchlist.Item(i).Genre
                        If LCase(tgen) = LCase(gnr) Then
                            thisname = searchlist.Item(i).Name
                            thisid = searchlist.Item(i).TrackDatabaseID
                            sortlist.Add(thisname & "!@#$%^&*()" & thisid)
                        End If
                    End If
                Next
            Else
                searchlist = itapp.LibraryPlaylist.Search(misc.unCropName(at), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldArtists)
                For i As Integer = 1 To searchlist.Count
                    If isWantedType(searchlist.Item(i).TrackDatabaseID, libtype) = True Then
                        Dim thistrack As iTunesLib.IITFileOrCDTrack = searchlist.Item(i)
                        trackartist = thistrack.Artist
                        ' Tracks with an empty artist are matched on their album artist instead.
                        If trackartist = "" Then
                            trackartist = thistrack.AlbumArtist
                        End If
                        tgen = searchlist.Item(i).Genre
                        If LCase(misc.unCropName(trackartist)) = LCase(misc.unCropName(at)) Then
                            If LCase(tgen) = LCase(gnr) Then
                                thisname = searchlist.Item(i).Name
                                thisid = searchlist.Item(i).TrackDatabaseID
                                sortlist.Add(thisname & "!@#$%^&*()" & thisid)
                            End If
                        End If
                    End If
                Next

                Dim libmode As String = getLibraryType()
                ' In "all" or "movies" mode, movies whose title equals at are also added, since a
                ' second search by song name treats at as a movie title.
                If libmode = "all" Or libmode = "movies" Then
                    searchlist = itapp.LibraryPlaylist.Search(misc.unCropName(at), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)

                    For i As Integer = 1 To searchlist.Count
                        If isWantedType(searchlist.Item(i).TrackDatabaseID, "movie") = True Then
                            trackartist = searchlist.Item(i).Name
                            tgen = searchlist.Item(i).Genre
                            If LCase(misc.unCropName(trackartist)) = LCase(misc.unCropName(at)) Then
                                If LCase(tgen) = LCase(gnr) Then
                                    thisname = searchlist.Item(i).Name
                                    thisid = searchlist.Item(i).TrackDatabaseID
                                    sortlist.Add(thisname & "!@#$%^&*()" & thisid)
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' Entries are name then id, so this sort orders by name; these listings carry name, id
            ' and type but no length.
            sortlist.Sort()

            listcount = 0
            ' Trial licences return at most two listings, as in getSongsForAlbum.
            If HSPI.mmslicense.IsTrial Then
                If sortlist.Count > 2 Then
                    listcount = 2
                Else
                    listcount = sortlist.Count
                End If
            Else
                listcount = sortlist.Count
            End If
            ret &= "&num=" & listcount
            Dim itemarr() As String
            For i = 0 To listcount - 1
                itemarr = Split(sortlist.Item(i), "!@#$%^&*()")
                thisname = itemarr(0)
                thisid = itemarr(1)
                ret &= "&listing" & (i + 1) & "=" & (misc.encode(thisname))
                ret &= "&listing" & (i + 1) & "_id=" & (misc.encode(thisid))
                ret &= "&listing" & (i + 1) & "_type=" & (misc.encode(getTrackType(thisid)))
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Adds the colon-separated track ids to the named user playlist, first replacing any
        ''' playlist of that name when delold is set. It then refreshes that playlist's cached
        ''' artwork and restores the current playlist's repeat and shuffle settings.
        ''' </summary>
        Public Function savePlaylist(ByVal nm As String, ByVal ids As String, ByVal delold As Boolean) As String
            On Error Resume Next
            Dim ret As String = ""

            ' The current playlist's shuffle and repeat are captured before any change and
            ' re-applied at the end.
            Dim shuffle As Boolean = itapp.CurrentPlaylist.Shuffle
            Dim repeat As iTunesLib.ITPlaylistRepeatMode = itapp.CurrentPlaylist.SongRepeat

            Dim userplaylist As iTunesLib.IITUserPlaylist
            If delold Then
                ' Three deletes by name remove up to three playlists of that name; where none
                ' remains, ItemByName yields Nothing, and the failing call is skipped under On
                ' Error Resume Next.
                itapp.LibrarySource.Playlists.ItemByName(nm).Delete()
                itapp.LibrarySource.Playlists.ItemByName(nm).Delete()
                itapp.LibrarySource.Playlists.ItemByName(nm).Delete()
                userplaylist = itapp.CreatePlaylist(nm)
            Else
                ' Without delold, tracks are appended to the existing playlist of that name, made
                ' new when there is none.
                userplaylist = itapp.LibrarySource.Playlists.ItemByName(nm)
                If userplaylist Is Nothing Then userplaylist = itapp.CreatePlaylist(nm)
            End If

            ' Comparing a String to Nothing with = treats Nothing as "", so an empty ids also
            ' returns here. The playlist is then left created but without added tracks, and
            ' without an artwork or event update.
            If ids = Nothing Then
                Return "&sendstatus=success"
            End If

            Dim vArr(1) As String
            vArr(0) = ""
            vArr(1) = ""
            Dim itemarr() As String = vArr

            If ids <> Nothing Then
                ' Ids are separated by colons; "12:34:56" yields three entries.
                itemarr = ids.Split(":"c)
            End If

            Dim trackcount As Integer = 0

            Dim repeatlist As String = ""

            Dim listcount As Integer = 0
            ' Trial licences add at most four tracks; seven ids add only the first four.
            If HSPI.mmslicense.IsTrial Then
                If itemarr.Length > 4 Then
                    listcount = 4
                Else
                    listcount = itemarr.Length
                End If
            Else
                listcount = itemarr.Length
            End If

            For i = 0 To listcount - 1
                ' Each id is looked up through trackdb in the library track collection and
                ' appended, keeping the order given in ids.
                Dim thtrack As iTunesLib.IITTrack = itapp.LibraryPlaylist.Tracks.Item(trackdb(itemarr(i)))
                userplaylist.AddTrack(thtrack)
            Next

            'update artwork
            If playlistart.Contains(nm) Then
                ' The artwork cache entry for this name is replaced or added before
                ' HSPI.createPlaylistEvents runs, so that call sees the current playlist set.
                playlistart.Item(nm) = getPlaylistArtwork(nm)
            Else
                playlistart.Add(nm, getPlaylistArtwork(nm))
            End If
            HSPI.createPlaylistEvents()

            ' Restores the repeat mode captured at entry.
            itapp.CurrentPlaylist.SongRepeat = repeat

            ' When shuffle was on, it is set on, off, then on again, ending on; otherwise it is
            ' set off.
            If shuffle = True Then
                itapp.CurrentPlaylist.Shuffle = True
                itapp.CurrentPlaylist.Shuffle = False
                itapp.CurrentPlaylist.Shuffle = True
            Else
                itapp.CurrentPlaylist.Shuffle = False
            End If

            ret &= "&sendstatus=success"
            Return ret
        End Function

    End Class

End Module
