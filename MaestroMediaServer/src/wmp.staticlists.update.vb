' Brings the player's cached library lists up to date with Windows Media Player's media collection
' and writes them to disk. addNewToStaticLists reads the item counts that tracknumb kept from the
' previous run. It walks only the audio items and then the video items at or past those counts.
' Each new artist, album, genre and first letter goes into the shared all, music and movies lists,
' and each item gets entries in the per-track rating, genre, year and bpm tables. It then stores
' the new counts back in tracknumb, sorts the name lists and calls saveStaticLists. That method
' turns every list, table, flag and the count string into name/value lines and hands them to
' staticinfo.writeFile.
Imports System.IO
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Security.Cryptography


Partial Module wmp
    Partial Class playerfunctions


        '/////////////////////////////////////////////////////////////////////////////////////////
        ' Adds New Tracks to Static Lists
        '/////////////////////////////////////////////////////////////////////////////////////////
        Sub addNewToStaticLists()
            ' With On Error Resume Next, a failing statement is skipped and the run goes on. A bad
            ' tag or a failed table insert therefore loses only that one statement, not the whole
            ' update.
            On Error Resume Next
            Dim trackcount As Integer = 0
            Dim vidcount As Integer = 0
            ' tracknumb holds both counts from the last run, written below as the music count, a
            ' colon, then the video count; element 0 is the music count and element 1 the video
            ' count (0 when only a total was stored).
            Dim currentstart As String() = (tracknumb & ":0").Split(":"c)
            ' CType parses the stored text: for "57:3" trackcount becomes 57 and vidcount 3, so
            ' the music loop below starts at index 57.
            trackcount = CType(currentstart(0), Integer)
            vidcount = CType(currentstart(1), Integer)
            Dim i As Integer = 0
            Dim artistname As String = ""
            Dim albumartistname As String = ""
            Dim artfirstletter As String = ""
            Dim albfirstletter As String = ""
            Dim albumname As String = ""
            Dim genrename As String = ""
            Dim lastartist As Object = ""
            Dim lastalbum As Object = ""
            Dim filesource As String = ""
            Dim wmp_rating As Integer = 0
            Dim interpolated_rating As Integer = 0
            Dim wmp_bpm As Integer = 0
            Dim currentPlaylist As WMPLib.IWMPPlaylist
            ' getByAttribute returns a playlist of the audio items in the library. Its count is
            ' compared with the stored music count to find items added since the last run.
            currentPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")


            '****** ADD NEW MUSIC TRACKS

            If trackcount < currentPlaylist.count Then
                ' hasmusic is set only when new audio items appear. It is saved by saveStaticLists
                ' and is not cleared anywhere in this method.
                hasmusic = True

                HSPI.hs.writelog("MAESTRO INFO", "Adding Tracks To Music Library, This May Take A Moment")


                ' The trackers are reset before the loop, as they are before the video pass, so
                ' the first item of a pass is compared against empty values rather than a name
                ' left over from elsewhere.
                i = 0
                artistname = ""
                artfirstletter = ""
                albfirstletter = ""
                albumname = ""
                genrename = ""
                lastartist = ""
                lastalbum = ""

                ' Indices below trackcount were handled on earlier runs and are not read again.
                ' With a stored 57 and a collection of 60, only items 57, 58 and 59 are processed.
                For i = trackcount To currentPlaylist.count - 1

                    ' Each new item adds one entry, keyed by its TrackingID, to spot_rtng,
                    ' spot_gnr, spot_yr and spot_bpm. If the year tag is not numeric, Int raises
                    ' an error, that whole Add is skipped, and the item has no year entry.
                    wmp_rating = 0
                    ' UserRating is bucketed into stars below. For example, 50 falls in 38 to 62
                    ' and gives 3 stars, 99 gives 5, and values outside the listed ranges give 0.
                    wmp_rating = currentPlaylist.item(i).getItemInfo("UserRating")
                    interpolated_rating = 0
                    'convert to 1 to 5 stars - some people are using the slide rule to change there rating - this code deals with it
                    If wmp_rating = 0 Then
                        interpolated_rating = 0
                    ElseIf wmp_rating >= 1 And wmp_rating <= 12 Then
                        interpolated_rating = 1
                    ElseIf wmp_rating >= 13 And wmp_rating <= 37 Then
                        interpolated_rating = 2
                    ElseIf wmp_rating >= 38 And wmp_rating <= 62 Then
                        interpolated_rating = 3
                    ElseIf wmp_rating >= 63 And wmp_rating <= 86 Then
                        interpolated_rating = 4
                    ElseIf wmp_rating >= 87 And wmp_rating <= 99 Then
                        interpolated_rating = 5
                    Else
                        interpolated_rating = 0
                    End If

                    'rating for playlists, nowplaying and shared tracks
                    spot_rtng.Add(CStr(currentPlaylist.item(i).getItemInfo("TrackingID").ToString), interpolated_rating.ToString)

                    'genre for playlists, nowplaying and shared tracks
                    spot_gnr.Add(CStr(currentPlaylist.item(i).getItemInfo("TrackingID").ToString), currentPlaylist.item(i).getItemInfo("Genre").ToLower)

                    'year for playlists, nowplaying and shared tracks
                    spot_yr.Add(CStr(currentPlaylist.item(i).getItemInfo("TrackingID").ToString), Int(currentPlaylist.item(i).getItemInfo("WM/Year")))

                    filesource = ""
                    filesource = currentPlaylist.item(i).getItemInfo("sourceURL")
                    wmp_bpm = 0
                    'bpm for playlists, nowplaying and shared tracks
                    spot_bpm.Add(CStr(currentPlaylist.item(i).getItemInfo("TrackingID").ToString), wmp_bpm)


                    'generate loaded media data
                    artistname = LCase(cropName(currentPlaylist.item(i).getItemInfo("Artist")))
                    ' Names are passed through cropName and lower-cased so that list membership
                    ' and the later Sort work on one normalized form. The album artist is kept
                    ' separately for the album key.
                    albumartistname = LCase(cropName(currentPlaylist.item(i).getItemInfo("WM/AlbumArtist")))
                    albumname = LCase(cropName(currentPlaylist.item(i).getItemInfo("Album")))
                    genrename = LCase(currentPlaylist.item(i).getItemInfo("Genre"))
                    ' First letters are taken after cropName and LCase, so the letter index
                    ' follows the same normalized names that the lists hold.
                    artfirstletter = LCase(Left(artistname, 1))
                    albfirstletter = LCase(Left(albumname, 1))

                    ' setTrackType receives the raw WMP item together with the tracktypes table,
                    ' which saveStaticLists later serializes.
                    setTrackType(currentPlaylist.item(i), tracktypes)


                    'add new music track
                    If artistname <> lastartist Then
                        ' lastartist only skips repeat work for runs of consecutive tracks by the
                        ' same artist. The Contains checks below still keep each list free of
                        ' duplicates when an artist reappears later in the collection.
                        lastartist = artistname
                        ' An accepted artist goes into both the combined _all lists and the
                        ' music-only lists. The _all lists therefore end up holding names from
                        ' both the music and the video passes.
                        If isValidLibraryName(artistname) Then
                            If artistlist_all.Contains(artistname) = False Then
                                artistlist_all.Add(artistname)
                            End If
                            If artistLetterlist_all.Contains(artfirstletter) = False Then
                                artistLetterlist_all.Add(artfirstletter)
                            End If

                            If artistlist_music.Contains(artistname) = False Then
                                artistlist_music.Add(artistname)
                            End If
                            If artistLetterlist_music.Contains(artfirstletter) = False Then
                                artistLetterlist_music.Add(artfirstletter)
                            End If
                        End If
                    End If

                    If isValidLibraryName(genrename) Then
                        ' genreartists_all maps a lower-cased genre to a list of artist names. A
                        ' genre seen for the first time is also appended to genrelist_all, so that
                        ' list and the table's keys grow together.
                        If genreartists_all.Contains(LCase(genrename)) Then
                            If genreartists_all(LCase(genrename)).Contains(artistname) = False Then
                                genreartists_all(LCase(genrename)).Add(artistname)
                            End If
                        Else
                            ' The new genre's list gets this track's artist at once, so a genre is
                            ' never stored with an empty artist list.
                            genrelist_all.Add(LCase(genrename))
                            genreartists_all.Add(LCase(genrename), New List(Of String))
                            genreartists_all(LCase(genrename)).clear()
                            genreartists_all(LCase(genrename)).Add(artistname)
                        End If

                        ' The music-only genre table and genrelist_music are kept the same way,
                        ' independently of the combined ones.
                        If genreartists_music.Contains(LCase(genrename)) Then
                            If genreartists_music(LCase(genrename)).Contains(artistname) = False Then
                                genreartists_music(LCase(genrename)).Add(artistname)
                            End If
                        Else
                            genrelist_music.Add(LCase(genrename))
                            genreartists_music.Add(LCase(genrename), New List(Of String))
                            genreartists_music(LCase(genrename)).clear()
                            genreartists_music(LCase(genrename)).Add(artistname)
                        End If
                    End If


                    ' The album key joins the album name and the album artist with a fixed
                    ' separator. Two albums both titled "greatest hits" by different album artists
                    ' therefore stay separate entries. albfirstletter was taken before this join,
                    ' so it still reflects the album name alone.
                    albumname = albumname & "!@#$%^&*()" & albumartistname
                    'add new music track
                    If albumname <> lastalbum Then
                        ' lastalbum compares the joined key, so the consecutive tracks of one
                        ' album are checked against the lists only once.
                        lastalbum = albumname
                        If isValidLibraryName(albumname) Then

                            If albumLetterlist_all.Contains(albfirstletter) = False Then
                                albumLetterlist_all.Add(albfirstletter)
                            End If
                            If albumlist_all.Contains(albumname) = False Then
                                albumlist_all.Add(albumname)
                            End If
                            If albumLetterlist_music.Contains(albfirstletter) = False Then
                                albumLetterlist_music.Add(albfirstletter)
                            End If
                            If albumlist_music.Contains(albumname) = False Then
                                albumlist_music.Add(albumname)
                            End If

                        End If
                    End If
                Next
                ' trackcount becomes the full audio count, so the next run starts after the last
                ' item seen here.
                trackcount = currentPlaylist.count
            End If

            '****** ADD NEW MOVIES TRACKS

            currentPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "video")
            ' Videos use their own stored count, separate from the music count. With a stored
            ' "57:3" and 5 videos, only items 3 and 4 are read.
            If vidcount < currentPlaylist.count Then
                hasmovies = True

                On Error Resume Next
                HSPI.hs.writelog("MAESTRO INFO", "Adding Tracks To Music Library, This May Take A Moment")


                i = 0
                artistname = ""
                albumartistname = ""
                artfirstletter = ""
                albfirstletter = ""
                albumname = ""
                genrename = ""
                lastartist = ""
                lastalbum = ""

                For i = vidcount To currentPlaylist.count - 1
                    wmp_rating = 0
                    wmp_rating = currentPlaylist.item(i).getItemInfo("UserRating")
                    interpolated_rating = 0
                    'convert to 1 to 5 stars - some people are using the slide rule to change there rating - this code deals with it
                    If wmp_rating = 0 Then
                        interpolated_rating = 0
                    ElseIf wmp_rating >= 1 And wmp_rating <= 12 Then
                        interpolated_rating = 1
                    ElseIf wmp_rating >= 13 And wmp_rating <= 37 Then
                        interpolated_rating = 2
                    ElseIf wmp_rating >= 38 And wmp_rating <= 62 Then
                        interpolated_rating = 3
                    ElseIf wmp_rating >= 63 And wmp_rating <= 86 Then
                        interpolated_rating = 4
                    ElseIf wmp_rating >= 87 And wmp_rating <= 99 Then
                        interpolated_rating = 5
                    Else
                        interpolated_rating = 0
                    End If

                    'rating for playlists, nowplaying and shared tracks
                    spot_rtng.Add(CStr(currentPlaylist.item(i).getItemInfo("TrackingID").ToString), interpolated_rating.ToString)

                    'genre for playlists, nowplaying and shared tracks
                    spot_gnr.Add(CStr(currentPlaylist.item(i).getItemInfo("TrackingID").ToString), currentPlaylist.item(i).getItemInfo("Genre").ToLower)

                    'year for playlists, nowplaying and shared tracks
                    spot_yr.Add(CStr(currentPlaylist.item(i).getItemInfo("TrackingID").ToString), Int(currentPlaylist.item(i).getItemInfo("WM/Year")))

                    filesource = ""
                    filesource = currentPlaylist.item(i).getItemInfo("sourceURL")
                    wmp_bpm = 0
                    'bpm for playlists, nowplaying and shared tracks
                    spot_bpm.Add(CStr(currentPlaylist.item(i).getItemInfo("TrackingID").ToString), wmp_bpm)


                    'generate loaded media data
                    artistname = LCase(cropName(currentPlaylist.item(i).name))
                    ' artistname was filled from the item's name rather than an Artist tag. Each
                    ' video title is therefore listed as an artist and grouped under its genre.
                    albumname = LCase(cropName(currentPlaylist.item(i).getItemInfo("Album")))
                    genrename = LCase(currentPlaylist.item(i).getItemInfo("Genre"))
                    artfirstletter = LCase(Left(artistname, 1))
                    albfirstletter = LCase(Left(albumname, 1))

                    setTrackType(currentPlaylist.item(i), tracktypes)

                    'add new movie track
                    If artistname <> lastartist Then
                        lastartist = artistname
                        If isValidLibraryName(artistname) Then
                            ' Video titles go into the combined lists and the movie-only lists, in
                            ' the same way as the music pass.
                            If artistlist_all.Contains(artistname) = False Then
                                artistlist_all.Add(artistname)
                            End If
                            If artistLetterlist_all.Contains(artfirstletter) = False Then
                                artistLetterlist_all.Add(artfirstletter)
                            End If

                            If artistlist_movies.Contains(artistname) = False Then
                                artistlist_movies.Add(artistname)
                            End If
                            If artistLetterlist_movies.Contains(artfirstletter) = False Then
                                artistLetterlist_movies.Add(artfirstletter)
                            End If
                        End If
                    End If

                    If isValidLibraryName(genrename) Then
                        If genreartists_all.Contains(LCase(genrename)) Then
                            If genreartists_all(LCase(genrename)).Contains(artistname) = False Then
                                genreartists_all(LCase(genrename)).Add(artistname)
                            End If
                        Else
                            genrelist_all.Add(LCase(genrename))
                            genreartists_all.Add(LCase(genrename), New List(Of String))
                            genreartists_all(LCase(genrename)).clear()
                            genreartists_all(LCase(genrename)).Add(artistname)
                        End If

                        If genreartists_movies.Contains(LCase(genrename)) Then
                            If genreartists_movies(LCase(genrename)).Contains(artistname) = False Then
                                genreartists_movies(LCase(genrename)).Add(artistname)
                            End If
                        Else
                            genrelist_movies.Add(LCase(genrename))
                            genreartists_movies.Add(LCase(genrename), New List(Of String))
                            genreartists_movies(LCase(genrename)).clear()
                            genreartists_movies(LCase(genrename)).Add(artistname)
                        End If
                    End If

                    ' Movie albums are keyed by the album name plus the title held in artistname.
                    ' Each differently titled video therefore gives its own album entry, even when
                    ' the videos share an Album tag; albumartistname is not read in this pass.
                    albumname = albumname & "!@#$%^&*()" & artistname
                    'add new movie track
                    If albumname <> lastalbum Then
                        lastalbum = albumname
                        If isValidLibraryName(albumname) Then

                            If albumLetterlist_all.Contains(albfirstletter) = False Then
                                albumLetterlist_all.Add(albfirstletter)
                            End If
                            If albumlist_all.Contains(albumname) = False Then
                                albumlist_all.Add(albumname)
                            End If
                            If albumLetterlist_movies.Contains(albfirstletter) = False Then
                                albumLetterlist_movies.Add(albfirstletter)
                            End If
                            If albumlist_movies.Contains(albumname) = False Then
                                albumlist_movies.Add(albumname)
                            End If

                        End If
                    End If
                Next
                ' vidcount is advanced to the full video count, so only items added later are read
                ' next time.
                vidcount = currentPlaylist.count
            End If

            ' Both counts are packed into one value for the next run, e.g. 57 music items and 3
            ' videos give "57:3".
            tracknumb = trackcount & ":" & vidcount


            'sort loaded media data
            artistlist_all.Sort()
            ' Only the name lists are sorted. The letter lists and the per-genre artist lists keep
            ' the order in which items were met.
            albumlist_all.Sort()
            genrelist_all.Sort()

            artistlist_music.Sort()
            albumlist_music.Sort()
            genrelist_music.Sort()

            artistlist_movies.Sort()
            albumlist_movies.Sort()
            genrelist_movies.Sort()

            ' Saving happens after tracknumb is updated, so the count written to the file matches
            ' the lists written with it.
            saveStaticLists()

            HSPI.hs.writelog("MAESTRO INFO", "Done Adding Tracks")
        End Sub

        ''' <summary>
        ''' Writes every cached list, table and count to static.out under the names
        ''' readSettingsFromFile reads back.
        ''' </summary>
        Sub saveStaticLists()
            ' Errors are skipped here too. A failing serializer call drops that whole assignment,
            ' so only its one line is left out of the text.
            On Error Resume Next
            HSPI.hs.writelog("INFO", "Saving Settings To Database")

            ' The config/maestromusic folder under the application path is created if it is
            ' absent, before anything is written.
            If Directory.Exists(HSPI.hs.getAppPath & "/config/maestromusic") = False Then
                Directory.CreateDirectory(HSPI.hs.getAppPath & "/config/maestromusic")
            End If

            ' Each entry is one line made of the field name, a ten-pipe separator, the serialized
            ' value and CRLF. For example, a true music flag becomes "hasmusic||||||||||True".
            Dim staticinfostring = ""
            staticinfostring = staticinfostring & "artistlist_all" & "||||||||||" & staticinfo.SerializeList(artistlist_all) & vbCrLf
            staticinfostring = staticinfostring & "artistLetterlist_all" & "||||||||||" & staticinfo.SerializeList(artistLetterlist_all) & vbCrLf
            staticinfostring = staticinfostring & "albumLetterlist_all" & "||||||||||" & staticinfo.SerializeList(albumLetterlist_all) & vbCrLf
            staticinfostring = staticinfostring & "albumlist_all" & "||||||||||" & staticinfo.SerializeList(albumlist_all) & vbCrLf
            staticinfostring = staticinfostring & "genrelist_all" & "||||||||||" & staticinfo.SerializeList(genrelist_all) & vbCrLf
            ' The genre tables go through SerializeHash because each value is a list of artists,
            ' while the flat name and letter lists use SerializeList.
            staticinfostring = staticinfostring & "genreartists_all" & "||||||||||" & staticinfo.SerializeHash(genreartists_all) & vbCrLf

            staticinfostring = staticinfostring & "artistlist_music" & "||||||||||" & staticinfo.SerializeList(artistlist_music) & vbCrLf
            staticinfostring = staticinfostring & "artistLetterlist_music" & "||||||||||" & staticinfo.SerializeList(artistLetterlist_music) & vbCrLf
            staticinfostring = staticinfostring & "albumLetterlist_music" & "||||||||||" & staticinfo.SerializeList(albumLetterlist_music) & vbCrLf
            staticinfostring = staticinfostring & "albumlist_music" & "||||||||||" & staticinfo.SerializeList(albumlist_music) & vbCrLf
            staticinfostring = staticinfostring & "genrelist_music" & "||||||||||" & staticinfo.SerializeList(genrelist_music) & vbCrLf
            staticinfostring = staticinfostring & "genreartists_music" & "||||||||||" & staticinfo.SerializeHash(genreartists_music) & vbCrLf


            staticinfostring = staticinfostring & "artistlist_movies" & "||||||||||" & staticinfo.SerializeList(artistlist_movies) & vbCrLf
            staticinfostring = staticinfostring & "artistLetterlist_movies" & "||||||||||" & staticinfo.SerializeList(artistLetterlist_movies) & vbCrLf
            staticinfostring = staticinfostring & "albumLetterlist_movies" & "||||||||||" & staticinfo.SerializeList(albumLetterlist_movies) & vbCrLf
            staticinfostring = staticinfostring & "albumlist_movies" & "||||||||||" & staticinfo.SerializeList(albumlist_movies) & vbCrLf
            staticinfostring = staticinfostring & "genrelist_movies" & "||||||||||" & staticinfo.SerializeList(genrelist_movies) & vbCrLf
            staticinfostring = staticinfostring & "genreartists_movies" & "||||||||||" & staticinfo.SerializeHash(genreartists_movies) & vbCrLf


            ' librarytype and the four flags are written as plain text, the flags via Boolean
            ' ToString as True or False.
            staticinfostring = staticinfostring & "librarytype" & "||||||||||" & librarytype & vbCrLf

            staticinfostring = staticinfostring & "hasmusic" & "||||||||||" & hasmusic.ToString & vbCrLf
            staticinfostring = staticinfostring & "hasmusicvids" & "||||||||||" & hasmusicvids.ToString & vbCrLf
            staticinfostring = staticinfostring & "hasmovies" & "||||||||||" & hasmovies.ToString & vbCrLf
            staticinfostring = staticinfostring & "hastv" & "||||||||||" & hastv.ToString & vbCrLf

            ' The per-track tables, the art and track tables all go through SerializeArtHash.
            staticinfostring = staticinfostring & "tracktypes" & "||||||||||" & staticinfo.SerializeArtHash(tracktypes) & vbCrLf
            staticinfostring = staticinfostring & "playlistart" & "||||||||||" & staticinfo.SerializeArtHash(playlistart) & vbCrLf
            staticinfostring = staticinfostring & "trackdb" & "||||||||||" & staticinfo.SerializeArtHash(trackdb) & vbCrLf

            staticinfostring = staticinfostring & "spot_rtng" & "||||||||||" & staticinfo.SerializeArtHash(spot_rtng) & vbCrLf
            staticinfostring = staticinfostring & "spot_gnr" & "||||||||||" & staticinfo.SerializeArtHash(spot_gnr) & vbCrLf
            staticinfostring = staticinfostring & "spot_yr" & "||||||||||" & staticinfo.SerializeArtHash(spot_yr) & vbCrLf
            staticinfostring = staticinfostring & "spot_bpm" & "||||||||||" & staticinfo.SerializeArtHash(spot_bpm) & vbCrLf

            ' tracknumb is written in its packed music:video form, so the next addNewToStaticLists
            ' can split it again.
            staticinfostring = staticinfostring & "tracknumb" & "||||||||||" & tracknumb & vbCrLf


            ' The whole text is handed to staticinfo.writeFile in one call, after all the lines
            ' have been built.
            staticinfo.writeFile(staticinfostring)
        End Sub

    End Class


End Module
