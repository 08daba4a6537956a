' Builds the ampersand-joined key=value responses a client receives for track listings, the genre
' list and the artists in a genre, and saves a colon-separated list of track ids as a Windows
' Media Player playlist. Each listing function queries itapp.mediaCollection and packs the fields
' of each match into one string, joined by the "!@#$%^&*()" separator. It sorts that list, splits
' each entry again and emits numbered "&listingN=" pairs whose values go through misc.encode. The
' genre functions read genrelist and genreartists, which this code never fills, and return early
' while loading is True. Trial licenses cap track listings at two entries and saved playlists at
' four items, and every function runs under On Error Resume Next, so a failing call moves on to
' the next statement instead of ending the response.
Partial Module wmp
    Partial Class playerfunctions
        ''' <summary>
        ''' Genre names that getGenreList sends in their stored order, without sorting them; the
        ''' list must be filled before loading becomes False.
        ''' </summary>
        Public genrelist As List(Of String)
        ''' <summary>
        ''' Maps a lowercased genre name to a List(Of String) of artist names; getArtistsByGenre
        ''' sorts the stored list in place, so the order kept here changes after the first request.
        ''' </summary>
        Public genreartists As Hashtable
        ''' <summary>
        ''' Maps a playlist name to the result of getPlaylistArtwork; savePlaylist adds or refreshes
        ''' the entry after every save that has ids.
        ''' </summary>
        Public playlistart As Hashtable

        ''' <summary>
        ''' Chooses one of three modes. When album is the SHOWALL marker, it lists every track by
        ''' the artist, sorted by name. When showall is "true", it first resolves the album artist,
        ''' then lists the album tracks under that album artist. Otherwise it lists album tracks
        ''' whose Artist, or failing that WM/AlbumArtist, matches. All comparisons ignore case and
        ''' accept either the raw name or its misc.addBackName form.
        ''' </summary>
        Function getSongsForAlbum(ByVal artist As String, ByVal album As String, ByVal showall As String) As String
            On Error Resume Next
            Dim s As String = ""
            s &= "&sendstatus=success"
            Dim itpl As WMPLib.IWMPPlaylist
            Dim sortedlist As New List(Of String)
            Dim t As Integer = 0
            Dim onlyartist, onlyalbum, onlyname, onlytrackid, onlylength As String
            Dim onlytracknum As Integer
            Dim num As Integer
            onlyartist = ""
            onlyalbum = ""
            onlyname = ""
            onlytrackid = ""
            onlytracknum = 0
            onlylength = ""
            Dim blnSort As Boolean = False
            'Responding with all immediate albums for artist
            sortedlist.Clear()
            'This will only find albums for one artist. Misses artists listed with multiple artists.
            If album = "!@#$%SHOWALL!@#$%" Then
                ' Tries the unCropName, addBackName and raw forms in that order, and moves on only
                ' while the previous lookup returned no items; the loop below keeps only tracks
                ' whose Artist equals the addBackName or raw form.
                itpl = itapp.mediaCollection.getByAttribute("Artist", misc.unCropName(artist))
                If itpl.count < 1 Then itpl = itapp.mediaCollection.getByAttribute("Artist", misc.addBackName(artist))
                If itpl.count < 1 Then itpl = itapp.mediaCollection.getByAttribute("Artist", artist)
                For t = 0 To itpl.count - 1
                    onlyartist = itpl.Item(t).getItemInfo("Artist")
                    If LCase(onlyartist) = LCase(misc.addBackName(artist)) Then
                        onlyname = itpl.Item(t).name
                        onlytrackid = itpl.Item(t).getItemInfo("TrackingID")
                        onlylength = itpl.Item(t).duration
                        ' Entries here carry no track number, so blnSort stays False; the plain
                        ' string sort then orders them by track name, and the output reads the
                        ' fields at indexes 0 to 2.
                        sortedlist.Add(onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                    ElseIf LCase(onlyartist) = LCase(artist) Then
                        onlyname = itpl.Item(t).name
                        onlytrackid = itpl.Item(t).getItemInfo("TrackingID")
                        onlylength = itpl.Item(t).duration
                        sortedlist.Add(onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                    End If
                Next
            ElseIf showall = "true" Then
                ' A True blnSort means each entry starts with a track number, which switches both
                ' the comparer and the field indexes used when the response is written.
                blnSort = True
                itpl = itapp.mediaCollection.getByAlbum(misc.unCropName(album))
                If itpl.count < 1 Then itpl = itapp.mediaCollection.getByAlbum(misc.addBackName(album))
                ' First pass: it finds the first album track whose Artist matches and replaces
                ' artist with that track's WM/AlbumArtist, so the second pass can match tracks by
                ' album artist. If no track matches, artist keeps its passed value, and either
                ' value later feeds getAlbumImage.
                If itpl.count > 0 Then
                    For t = 0 To itpl.count - 1
                        onlyalbum = itpl.Item(t).getItemInfo("Album")
                        onlyartist = itpl.Item(t).getItemInfo("Artist")
                        If LCase(onlyalbum) = LCase(misc.addBackName(album)) Then
                            If LCase(onlyartist) = LCase(misc.addBackName(artist)) Then
                                artist = itpl.Item(t).getItemInfo("WM/AlbumArtist")
                                Exit For
                            ElseIf LCase(onlyartist) = LCase(artist) Then
                                artist = itpl.Item(t).getItemInfo("WM/AlbumArtist")
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' Second pass: it compares WM/AlbumArtist, not Artist, against the artist resolved
                ' above, and still requires the album to equal the addBackName form.
                For t = 0 To itpl.count - 1
                    onlyalbum = itpl.Item(t).getItemInfo("Album")
                    onlyartist = itpl.Item(t).getItemInfo("WM/AlbumArtist")
                    If LCase(onlyalbum) = LCase(misc.addBackName(album)) Then
                        If LCase(onlyartist) = LCase(misc.addBackName(artist)) Then
                            onlyname = itpl.Item(t).name
                            onlytrackid = itpl.Item(t).getItemInfo("TrackingID")
                            onlytracknum = Val(itpl.Item(t).getItemInfo("WM/TrackNumber"))
                            onlylength = itpl.Item(t).duration
                            ' Val returns 0 for a missing or non-numeric track number; such tracks
                            ' get the prefix 9999, so under the number comparer a track "3" sorts
                            ' before them.
                            If onlytracknum > 0 Then
                                sortedlist.Add(onlytracknum & "!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                            Else
                                sortedlist.Add("9999!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                            End If
                        ElseIf LCase(onlyartist) = LCase(artist) Then
                            onlyname = itpl.Item(t).name
                            onlytrackid = itpl.Item(t).getItemInfo("TrackingID")
                            onlytracknum = Val(itpl.Item(t).getItemInfo("WM/TrackNumber"))
                            onlylength = itpl.Item(t).duration
                            If onlytracknum > 0 Then
                                sortedlist.Add(onlytracknum & "!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                            Else
                                sortedlist.Add("9999!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                            End If
                        End If
                    End If
                Next
            Else
                ' Default mode: it looks up the album by the unCropName form, then by the
                ' addBackName form if the first lookup found nothing, and filters by artist per
                ' track.
                blnSort = True
                itpl = itapp.mediaCollection.getByAlbum(misc.unCropName(album))
                If itpl.count < 1 Then itpl = itapp.mediaCollection.getByAlbum(misc.addBackName(album))
                ' Each track is matched on Artist first and falls back to WM/AlbumArtist only when
                ' Artist equals neither form; every branch also requires the album to equal the
                ' addBackName form.
                For t = 0 To itpl.count - 1
                    onlyartist = itpl.Item(t).getItemInfo("Artist")
                    onlyalbum = itpl.Item(t).getItemInfo("Album")
                    If LCase(onlyartist) = LCase(misc.addBackName(artist)) Then
                        If LCase(onlyalbum) = LCase(misc.addBackName(album)) Then
                            onlyname = itpl.Item(t).name
                            onlytrackid = itpl.Item(t).getItemInfo("TrackingID")
                            onlytracknum = Val(itpl.Item(t).getItemInfo("WM/TrackNumber"))
                            onlylength = itpl.Item(t).duration
                            If onlytracknum > 0 Then
                                sortedlist.Add(onlytracknum & "!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                            Else
                                sortedlist.Add("9999!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                            End If
                        End If
                    ElseIf LCase(onlyartist) = LCase(artist) Then
                        If LCase(onlyalbum) = LCase(misc.addBackName(album)) Then
                            onlyname = itpl.Item(t).name
                            onlytrackid = itpl.Item(t).getItemInfo("TrackingID")
                            onlytracknum = Val(itpl.Item(t).getItemInfo("WM/TrackNumber"))
                            onlylength = itpl.Item(t).duration
                            If onlytracknum > 0 Then
                                sortedlist.Add(onlytracknum & "!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                            Else
                                sortedlist.Add("9999!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                            End If
                        End If
                    Else
                        ' Reuses onlyartist for the album artist, so the branches below compare
                        ' WM/AlbumArtist against the same two artist forms.
                        onlyartist = itpl.Item(t).getItemInfo("WM/AlbumArtist")
                        If LCase(onlyartist) = LCase(misc.addBackName(artist)) Then
                            If LCase(onlyalbum) = LCase(misc.addBackName(album)) Then
                                onlyname = itpl.Item(t).name
                                onlytrackid = itpl.Item(t).getItemInfo("TrackingID")
                                onlytracknum = Val(itpl.Item(t).getItemInfo("WM/TrackNumber"))
                                onlylength = itpl.Item(t).duration
                                If onlytracknum > 0 Then
                                    sortedlist.Add(onlytracknum & "!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                                Else
                                    sortedlist.Add("9999!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                                End If
                            End If
                        ElseIf LCase(onlyartist) = LCase(artist) Then
                            If LCase(onlyalbum) = LCase(misc.addBackName(album)) Then
                                onlyname = itpl.Item(t).name
                                onlytrackid = itpl.Item(t).getItemInfo("TrackingID")
                                onlytracknum = Val(itpl.Item(t).getItemInfo("WM/TrackNumber"))
                                onlylength = itpl.Item(t).duration
                                If onlytracknum > 0 Then
                                    sortedlist.Add(onlytracknum & "!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                                Else
                                    sortedlist.Add("9999!@#$%^&*()" & onlyname & "!@#$%^&*()" & onlytrackid & "!@#$%^&*()" & onlylength)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' misc.NumberComparer is applied over the whole list when entries lead with a track
            ' number; otherwise the default string sort orders them by name.
            If blnSort Then
                sortedlist.Sort(0, sortedlist.Count, New misc.NumberComparer)
            Else
                sortedlist.Sort()
            End If
            Dim numresults As Integer = 0
            ' On a trial license at most the first two sorted entries are sent, and num reports
            ' that count rather than how many tracks matched.
            If HSPI.mmslicense.IsTrial Then
                If sortedlist.Count > 2 Then
                    numresults = 2
                Else
                    numresults = sortedlist.Count
                End If
            Else
                numresults = sortedlist.Count
            End If
            s &= "&num=" & numresults
            For num = 0 To numresults - 1
                ' Entry fields shift by one when blnSort is True, because index 0 then holds the
                ' track number.
                Dim words() As String = Split(sortedlist.Item(num), "!@#$%^&*()")
                If blnSort Then
                    onlyname = words(1)
                    onlytrackid = words(2)
                    onlylength = words(3)
                Else
                    onlyname = words(0)
                    onlytrackid = words(1)
                    onlylength = words(2)
                End If
                ' Listing keys are numbered from 1, so the entry at index 0 becomes listing1.
                s &= "&listing" & num + 1 & "=" & misc.encode(onlyname)
                s &= "&listing" & num + 1 & "_id=" & misc.encode(onlytrackid)
                s &= "&listing" & num + 1 & "_type=" & misc.encode(getTrackType(onlytrackid))
                s &= "&listing" & num + 1 & "_length=" & misc.encode(onlylength)
            Next
            ' With the marker as the artist, the image lookup takes its artist from the track id
            ' last assigned to onlytrackid.
            If artist = "!@#$%SHOWALL!@#$%" Then
                Dim tempsong As WMPLib.IWMPMedia = getSongById(onlytrackid)
                onlyartist = getArtist(tempsong)
                s &= "&albumimage=" & misc.encode(getAlbumImage(onlyartist, album))
            Else
                ' In the showall mode, artist may already hold the album artist found in the first
                ' pass.
                s &= "&albumimage=" & misc.encode(getAlbumImage(artist, album))
            End If
            Return s
        End Function

        ''' <summary>
        ''' While loading is True, the response holds only the status and libraryloading=true, with
        ''' no num; otherwise it reports every genre in genrelist, numbered from 1.
        ''' </summary>
        Function getGenreList() As String
            On Error Resume Next
            Dim tmp As String = ""
            Dim num As Integer = 0
            tmp &= "&sendstatus=success"
            If loading = False Then
                tmp &= "&libraryloading=false"
            Else
                tmp &= "&libraryloading=true"
                Return tmp
            End If
            tmp &= "&num=" & (genrelist.Count)
            For num = 0 To genrelist.Count - 1
                tmp &= "&listing" & num + 1 & "=" & misc.encode(genrelist(num))
            Next
            Return tmp
        End Function

        ''' <summary>
        ''' Looks up the artist list with the lowercased genre, sorts it and sends each name with
        ''' the same listing type. For a movie library, it also searches items by name and takes the
        ''' id and image from the first item whose track type is "movie". A name with no such item
        ''' gets no _id or _image key.
        ''' </summary>
        Function getArtistsByGenre(ByVal gn As String) As String
            On Error Resume Next
            Dim tmp As String = ""
            Dim num As Integer = 0
            Dim x As Integer
            Dim nt As WMPLib.IWMPPlaylist
            Dim sd As List(Of String) = genreartists(LCase(gn))
            Dim lt, tt As String
            sd.Sort()
            tmp &= "&sendstatus=success"
            If loading = False Then
                tmp &= "&libraryloading=false"
            Else
                tmp &= "&libraryloading=true"
                Return tmp
            End If
            ' Both values are computed once and reused for every listing; lt also decides whether
            ' the movie lookup runs.
            lt = getLibraryType()
            tt = getListingType(lt)
            tmp &= "&num=" & sd.Count
            x = 0
            For num = 0 To sd.Count - 1
                tmp &= "&listing" & num + 1 & "=" & misc.encode(sd(num))
                tmp &= "&listing" & num + 1 & "_type=" & misc.encode(tt)
                If lt = "movies" Then
                    Dim tmpimg As String = ""
                    ' In movie mode, each artist-list entry is looked up as an item name, not as
                    ' an artist.
                    nt = itapp.mediaCollection.getByName(sd(num))
                    For x = 0 To nt.count - 1
                        If getTrackType(nt.Item(x).getItemInfo("TrackingID")) = "movie" Then
                            tmp &= "&listing" & num + 1 & "_id=" & misc.encode(nt.Item(x).getItemInfo("TrackingID"))
                            tmp &= "&listing" & num + 1 & "_image=" & misc.encode(getTrackImage(nt.Item(x).getItemInfo("TrackingID")))
                            Exit For
                        End If
                    Next
                End If
            Next
            Return tmp
        End Function

        ''' <summary>
        ''' With the SHOWALL marker as the artist, it lists every item that the Genre lookup
        ''' returns, with no further filter. Otherwise it finds tracks by artist, trying the same
        ''' three name forms as getSongsForAlbum, then keeps those whose Artist equals any form and
        ''' whose Genre equals gnr, ignoring case. Entries carry only name and id, so no _length key
        ''' is sent.
        ''' </summary>
        Function getSongsForArtistByGenre(ByVal at, ByVal gnr) As String
            On Error Resume Next
            Dim tg, ta, tn, ti As String
            Dim itpl As WMPLib.IWMPPlaylist
            Dim sglb As New List(Of String)
            Dim p As Integer = 0
            ta = ""
            tg = ""
            tn = ""
            ti = ""
            Dim s As String = ""
            s &= "&sendstatus=success"
            If loading = False Then
                s &= "&libraryloading=false"
            Else
                s &= "&libraryloading=true"
                Return s
            End If
            If at = "!@#$%SHOWALL!@#$%" Then
                itpl = itapp.mediaCollection.getByAttribute("Genre", gnr)
                For p = 0 To itpl.count - 1
                    tn = itpl.Item(p).name
                    ti = itpl.Item(p).getItemInfo("TrackingID")
                    sglb.Add(tn & "!@#$%^&*()" & ti)
                Next
            Else
                ' Each later lookup runs only when the previous one returned no items, so an
                ' artist is found under whichever form the library uses.
                itpl = itapp.mediaCollection.getByAttribute("Artist", misc.unCropName(at))
                If itpl.count < 1 Then itpl = itapp.mediaCollection.getByAttribute("Artist", misc.addBackName(at))
                If itpl.count < 1 Then itpl = itapp.mediaCollection.getByAttribute("Artist", at)
                For p = 0 To itpl.count - 1
                    ta = itpl.Item(p).getItemInfo("Artist")
                    tg = itpl.Item(p).getItemInfo("Genre")
                    ' Any of the three forms the lookups above try is the artist.
                    If LCase(ta) = LCase(misc.unCropName(at)) Or LCase(ta) = LCase(misc.addBackName(at)) Or LCase(ta) = LCase(at) Then
                        If LCase(tg) = LCase(gnr) Then
                            tn = itpl.Item(p).name
                            ti = itpl.Item(p).getItemInfo("TrackingID")
                            sglb.Add(tn & "!@#$%^&*()" & ti)
                        End If
                    End If
                Next
            End If
            ' Entries start with the track name, so the sort orders by name, and tracks with equal
            ' names are ordered by the id text after the separator.
            sglb.Sort()
            Dim numresults As Integer = 0
            ' As in getSongsForAlbum, a trial license sends at most two tracks, and num reflects
            ' the capped count.
            If HSPI.mmslicense.IsTrial Then
                If sglb.Count > 2 Then
                    numresults = 2
                Else
                    numresults = sglb.Count
                End If
            Else
                numresults = sglb.Count
            End If
            s &= "&num=" & numresults
            For p = 0 To numresults - 1
                Dim words() As String = Split(sglb.Item(p), "!@#$%^&*()")
                tn = words(0)
                ti = words(1)
                s &= "&listing" & p + 1 & "=" & misc.encode(tn)
                s &= "&listing" & p + 1 & "_id=" & misc.encode(ti)
                s &= "&listing" & p + 1 & "_type=" & misc.encode(getTrackType(ti))
            Next
            Return s
        End Function

        ''' <summary>
        ''' ids is a colon-separated list of track ids. With delold set, any playlist named nm is
        ''' removed and a new empty one is created; otherwise the ids are appended to the one
        ''' getPlaylist returns. The shuffle and loop modes are read first and written back at the
        ''' end.
        ''' </summary>
        Function savePlaylist(ByVal nm As String, ByVal ids As String, ByVal delold As Boolean) As String
            Dim tmp As String = ""
            On Error Resume Next

            Dim shuffle As Boolean = itapp.settings.getMode("shuffle")
            Dim repeat As Boolean = itapp.settings.getMode("loop")
            Dim i As Integer = 0
            Dim s As Integer = 0
            Dim vals() As String
            Dim itpl As WMPLib.IWMPPlaylist
            If delold Then
                removePlaylist(nm)
                itpl = itapp.playlistCollection.newPlaylist(nm)
            Else
                itpl = getPlaylist(nm)
            End If
            ' In Visual Basic an empty string also equals Nothing, so empty ids return success
            ' here. This skips the artwork cache and playlist events, and with delold set, an
            ' empty playlist has already been created.
            If ids = Nothing Then
                Return "&sendstatus=success"
            End If
            ' Placeholder of two empty strings; the Split below always replaces it, because an
            ' empty ids value has already returned.
            ReDim vals(1)
            vals(0) = ""
            vals(1) = ""
            If ids <> Nothing Then vals = ids.Split(":"c)
            Dim maxnum As Integer = 0
            ' On a trial license only the first four ids are added; for example, "a:b:c:d:e:f"
            ' gives six values, and maxnum 4 appends a through d.
            If HSPI.mmslicense.IsTrial Then
                If vals.Length > 4 Then
                    maxnum = 4
                Else
                    maxnum = vals.Length
                End If
            Else
                maxnum = vals.Length
            End If
            For i = 0 To maxnum - 1
                ' Each id is resolved through getSongById and appended in the order given.
                itpl.appendItem(getSongById(vals(i)))
            Next
            ' Refreshes the cached artwork for this playlist name after the items change, or adds
            ' the entry on the first save.
            If playlistart.Contains(nm) Then
                playlistart(nm) = getPlaylistArtwork(nm)
            Else
                playlistart.Add(nm, getPlaylistArtwork(nm))
            End If
            ' Rebuilds the playlist events after every save that reaches this point.
            HSPI.createPlaylistEvents()
            ' Writes back the loop and shuffle modes read at the start, so they end as they were
            ' before the save.
            itapp.settings.setMode("loop", repeat)
            itapp.settings.setMode("shuffle", shuffle)
            tmp &= "&sendstatus=success"
            Return tmp
        End Function
    End Class
End Module
