' Drives the iTunes application through its COM automation object and reports player state to a
' web front end as query-string fragments. The playerfunctions class holds one iTunesApp instance,
' created by initialize, and the command methods (volume, play mode, shuffle, repeat) act on its
' current playlist and return "&sendstatus=success" or "&sendstatus=failure". getCurrentInfo
' builds a status string; when the track name changes, it exports artwork for the current, next
' and previous tracks into an images folder, resizes it, and caches names and web paths in shared
' fields that later polls reuse. The loading flag, raised while library lists are built, makes
' getCurrentInfo return early. getPlaylistsForEvents returns the names of the user playlists,
' joined by "|||||".
Imports iTunesLib
Partial Module itunes

    Partial Public Class playerfunctions

        ''' <summary>
        ''' The one iTunes automation object that every method here uses. It is Nothing until
        ''' initialize runs, so earlier calls hit errors, and each method's On Error Resume Next
        ''' skips those errors instead of raising them.
        ''' </summary>
        Public itapp As iTunesLib.iTunesApp

        'Music Library
        Public artistlist As List(Of String)
        ''' <summary>
        ''' Artist, album, genre and first-letter lists come in parallel sets with the same shape:
        ''' one set unsuffixed and one per library kind (_all, _music, _musicvids, _movies, _tv).
        ''' None of the methods below reads them.
        ''' </summary>
        Public artistLetterlist As List(Of String)
        Public albumLetterlist As List(Of String)
        Public albumlist As List(Of String)
        Public genrelist As List(Of String)
        Public genreartists As Hashtable

        Public artistlist_all As List(Of String)
        Public artistLetterlist_all As List(Of String)
        Public albumLetterlist_all As List(Of String)
        Public albumlist_all As List(Of String)
        Public genrelist_all As List(Of String)
        Public genreartists_all As Hashtable

        'Music Library
        Public artistlist_music As List(Of String)
        Public artistLetterlist_music As List(Of String)
        Public albumLetterlist_music As List(Of String)
        Public albumlist_music As List(Of String)
        Public genrelist_music As List(Of String)
        Public genreartists_music As Hashtable

        Public artistlist_musicvids As List(Of String)
        Public artistLetterlist_musicvids As List(Of String)
        Public albumLetterlist_musicvids As List(Of String)
        Public albumlist_musicvids As List(Of String)
        Public genrelist_musicvids As List(Of String)
        Public genreartists_musicvids As Hashtable

        'Movie & TV Library
        Public artistlist_movies As List(Of String)
        Public artistLetterlist_movies As List(Of String)
        Public albumLetterlist_movies As List(Of String)
        Public albumlist_movies As List(Of String)
        Public genrelist_movies As List(Of String)
        Public genreartists_movies As Hashtable

        'Movie & TV Library
        Public artistlist_tv As List(Of String)
        Public artistLetterlist_tv As List(Of String)
        Public albumLetterlist_tv As List(Of String)
        Public albumlist_tv As List(Of String)
        Public genrelist_tv As List(Of String)
        Public genreartists_tv As Hashtable

        ''' <summary>
        ''' Starts as "all", which matches the _all suffix of one of the list sets.
        ''' </summary>
        Public librarytype As String = "all"

        ''' <summary>
        ''' Each per-kind flag starts False.
        ''' </summary>
        Public hasmusic As Boolean = False
        Public hasmusicvids As Boolean = False
        Public hasmovies As Boolean = False
        Public hastv As Boolean = False

        Public playlistart As Hashtable

        ''' <summary>
        ''' True only while loadLibrary or addNewToLibrary is running. getCurrentInfo checks it and
        ''' returns only the status and libraryloading=true while a load is under way.
        ''' </summary>
        Public loading As Boolean = False

        ''' <summary>
        ''' trackdb and tracktypes are created empty with the instance. The other Hashtables above
        ''' start as Nothing.
        ''' </summary>
        Public trackdb As New Hashtable
        Public tracktypes As New Hashtable
        Public tracknumb As Integer = 0

        Public spot_rtng As Hashtable
        Public spot_gnr As Hashtable
        Public spot_yr As Hashtable
        Public spot_bpm As Hashtable

        Sub convertFile()

        End Sub

        ''' <summary>
        ''' itapp must exist before createPlaylistEvents runs. If creating the COM object fails, On
        ''' Error Resume Next still goes on to createPlaylistEvents, with itapp left Nothing.
        ''' </summary>
        Sub initialize()
            On Error Resume Next

            itapp = New iTunesLib.iTunesApp
            createPlaylistEvents()
        End Sub

        ''' <summary>
        ''' Because errors are resumed, loading = False still runs after an error in
        ''' createStaticLists that the callee does not handle itself. This keeps the flag from
        ''' staying True and blocking status polls.
        ''' </summary>
        Sub loadLibrary()
            On Error Resume Next

            loading = True
            createStaticLists()
            loading = False
        End Sub

        ''' <summary>
        ''' Uses the same loading bracket as loadLibrary, around the incremental list update.
        ''' </summary>
        Sub addNewToLibrary()
            On Error Resume Next

            loading = True
            addNewToStaticLists()
            loading = False
        End Sub

        ''' <summary>
        ''' The result is set to True before Stop and Quit, so the caller gets True even if either
        ''' call fails.
        ''' </summary>
        Function kill() As Boolean
            On Error Resume Next

            kill = True
            itapp.Stop()
            itapp.Quit()
        End Function

        ''' <summary>
        ''' Clamps the requested level to 0..100 before assigning it. For example, 150 becomes 100,
        ''' -5 becomes 0, and 42 passes through unchanged.
        ''' </summary>
        Function setVolume(ByVal nmb As Integer) As String
            On Error Resume Next

            If IsNumeric(nmb) Then
                If nmb > 100 Then
                    itapp.SoundVolume = 100
                Else
                    If nmb < 0 Then
                        itapp.SoundVolume = 0
                    Else
                        itapp.SoundVolume = nmb
                    End If
                End If
                ' Success is reported even if the SoundVolume assignment failed, because errors
                ' are resumed past.
                setVolume = "&sendstatus=success"
            Else
                setVolume = "&sendstatus=failure"
            End If
        End Function

        ''' <summary>
        ''' The result stays False unless PlayerState is exactly Playing. Paused, fast-forwarding
        ''' and rewinding all give False.
        ''' </summary>
        Function isPlaying() As Boolean
            On Error Resume Next
            isPlaying = False
            If itapp.PlayerState = ITPlayerState.ITPlayerStatePlaying Then
                isPlaying = True
            End If
        End Function

        ''' <summary>
        ''' Empty cmd is the only input that returns failure. Any other string returns success,
        ''' including unknown commands, which do nothing.
        ''' </summary>
        Function setPlayMode(ByVal cmd As String) As String
            On Error Resume Next

            ' Shuffle and repeat are read before any track jump so they can be written back
            ' afterwards, and the playlist keeps the same modes after next or last.
            Dim shuffle As Boolean = itapp.CurrentPlaylist.Shuffle
            Dim repeat As ITPlaylistRepeatMode = itapp.CurrentPlaylist.SongRepeat

            If cmd <> "" Then
                If cmd = "next" Then
                    ' Jumps only when the playlist has two or more tracks. With 0 or 1 track,
                    ' nothing is played but success is still returned.
                    If itapp.CurrentPlaylist.Tracks.Count > 1 Then
                        Dim vol As Integer = itapp.SoundVolume
                        ' The volume is set to 0 around the jump and then restored, so the switch
                        ' to the new track happens with the output muted.
                        itapp.SoundVolume = 0
                        ' Moves forward in play order and wraps at the end. Index 3 of 5 plays 4,
                        ' and index 5 of 5 plays 1.
                        If itapp.CurrentTrack.PlayOrderIndex <> itapp.CurrentPlaylist.Tracks.Count Then
                            itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(itapp.CurrentTrack.PlayOrderIndex + 1).Play()
                        Else
                            itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(1).Play()
                        End If
                        itapp.SoundVolume = vol
                    End If
                    itapp.CurrentPlaylist.Shuffle = shuffle
                    itapp.CurrentPlaylist.SongRepeat = repeat
                ElseIf cmd = "last" Then
                    If itapp.CurrentPlaylist.Tracks.Count > 1 Then
                        Dim vol As Integer = itapp.SoundVolume
                        itapp.SoundVolume = 0
                        ' Moves back in play order and wraps at the start. Index 3 plays 2, and
                        ' index 1 of a 5-track playlist plays 5.
                        If itapp.CurrentTrack.PlayOrderIndex > 1 Then
                            itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(itapp.CurrentTrack.PlayOrderIndex - 1).Play()
                        Else
                            itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(itapp.CurrentPlaylist.Tracks.Count).Play()
                        End If
                        itapp.SoundVolume = vol
                    End If
                    itapp.CurrentPlaylist.Shuffle = shuffle
                    itapp.CurrentPlaylist.SongRepeat = repeat
                ElseIf cmd = "play" Then
                    ' Fast-forward or rewind is paused first. Then the current track is started
                    ' again by its own play-order index.
                    If itapp.PlayerState = ITPlayerState.ITPlayerStateFastForward Then
                        itapp.Pause()
                    ElseIf itapp.PlayerState = ITPlayerState.ITPlayerStateRewind Then
                        itapp.Pause()
                    End If
                    itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(itapp.CurrentTrack.PlayOrderIndex).Play()
                ElseIf cmd = "pause" Then
                    itapp.Pause()
                ElseIf cmd = "stop" Then
                    itapp.Stop()
                End If
                setPlayMode = "&sendstatus=success"
            Else
                setPlayMode = "&sendstatus=failure"
            End If
        End Function

        ''' <summary>
        ''' Any state other than "on", including empty, turns shuffle off. Failure is returned only
        ''' when there is no current playlist.
        ''' </summary>
        Function turnShuffle(ByVal state As String) As String
            On Error Resume Next

            If itapp.CurrentPlaylist IsNot Nothing Then
                If state = "on" Then
                    itapp.CurrentPlaylist.Shuffle = True
                Else
                    itapp.CurrentPlaylist.Shuffle = False
                End If
                turnShuffle = "&sendstatus=success"
            Else
                turnShuffle = "&sendstatus=failure"
            End If
        End Function

        ''' <summary>
        ''' "song" writes 1 and "all" writes 2; anything else writes 0. getCurrentInfo reads these
        ''' same numbers back as song, all and off.
        ''' </summary>
        Function turnRepeat(ByVal state As String) As String
            On Error Resume Next

            If itapp.CurrentPlaylist IsNot Nothing Then
                If state = "song" Then
                    itapp.CurrentPlaylist.SongRepeat = 1
                ElseIf state = "all" Then
                    itapp.CurrentPlaylist.SongRepeat = 2
                Else
                    itapp.CurrentPlaylist.SongRepeat = 0
                End If
                turnRepeat = "&sendstatus=success"
            Else
                turnRepeat = "&sendstatus=failure"
            End If
        End Function

        ''' <summary>
        ''' Builds one string of &amp;key=value pairs, starting
        ''' "&amp;sendstatus=success&amp;libraryloading=false". While the library is loading, it
        ''' returns only "&amp;sendstatus=success&amp;libraryloading=true", and no COM calls are
        ''' made.
        ''' </summary>
        Function getCurrentInfo() As String
            On Error Resume Next

            Dim info As String = ""
            info += "&sendstatus=success"

            If loading = False Then
                info += "&libraryloading=false"
            Else
                info += "&libraryloading=true"
                Return info
            End If

            Dim i As Integer = 0
            Dim nextSongFound As Boolean = False

            If itapp.CurrentTrack IsNot Nothing Then
                info += "&song="
                info += encode(itapp.CurrentTrack.Name)
                Dim thisSong As String = itapp.CurrentTrack.Name
                ' A track is treated as new only when its name differs from lastTuneName, so two
                ' consecutive tracks with the same name do not refresh the artwork. Every cached
                ' path and neighbour field is cleared first, so a track with no artwork, or with
                ' no next or previous track, reports empty values instead of those of the last
                ' track.
                If thisSong <> lastTuneName Then
                    nextSongFound = True
                    lastTuneName = thisSong
                    lastTunePath = ""
                    lastTuneLargePath = ""
                    lastTuneCenterscreenPath = ""
                    lastTuneScreensaverPath = ""
                    nextTuneName = ""
                    nextTuneArtist = ""
                    nextTunePath = ""
                    nextTuneSsaverPath = ""
                    prevTuneName = ""
                    prevTunePath = ""
                    prevTuneArtist = ""
                    prevTuneSsaverPath = ""
                End If
                ' songid and song_id both carry the same TrackDatabaseID.
                info += "&songid=" & encode(itapp.CurrentTrack.TrackDatabaseID)
                info += "&song_id=" & encode(itapp.CurrentTrack.TrackDatabaseID)
                info += "&songtype=" & encode(getTrackType(itapp.CurrentTrack.TrackDatabaseID))
                info += "&artst=" & encode(itapp.CurrentTrack.Artist)
                info += "&albm=" & encode(itapp.CurrentTrack.Album)
                info += "&playtime=" & encode(itapp.CurrentTrack.Duration)
                info += "&elapsedtime=" & encode(itapp.PlayerPosition)
                ' Turns the rating into whole stars by dividing by 20 and rounding down. For
                ' example, 80 gives 4, 50 gives 2 and 0 gives 0.
                info += "&rating=" & Math.Floor(itapp.CurrentTrack.Rating / 20)
                info += "&gnre=" & encode(itapp.CurrentTrack.Genre)

                If nextSongFound Then
                    ' Old images are removed before the new set is written.
                    removePastImages()
                    Dim imagepath As String = hs.getAppPath & "/html/homeface/modules/music/_images/"
                    Dim webpath As String = "/homeface/modules/music/_images/"
                    Dim track As iTunesLib.IITTrack
                    Dim n, foundart As Integer
                    track = itapp.CurrentTrack
                    ' Artwork items are 1-based. The first item whose Format is 1, 2 or 3 is saved
                    ' with a jpg, png or bmp extension respectively, and Exit For stops the
                    ' search. Items with any other format are skipped.
                    For n = 1 To track.Artwork.Count
                        foundart = track.Artwork.Item(n).Format
                        If foundart > 0 Then
                            If foundart = 1 Then
                                track.Artwork.Item(n).SaveArtworkToFile(imagepath & "currentimage_jpg.jpg")
                                Dim newimage As System.Drawing.Image
                                ' One source image is resized into four jpg outputs: current, mid,
                                ' centerscreen and screensaver. Dispose releases the file handle
                                ' that Image.FromFile holds, so the same source file can be
                                ' overwritten on the next track change.
                                newimage = System.Drawing.Image.FromFile(imagepath & "currentimage_jpg.jpg")
                                resizeCurrentImage(newimage, imagepath & "currentimage.jpg")
                                resizeMidImage(newimage, imagepath & "currentlargeimage.jpg")
                                resizeCenterscreenImage(newimage, imagepath & "centerscreen.jpg")
                                resizeLargeImage(newimage, imagepath & "screensaver_current.jpg")
                                newimage.Dispose()
                                ' Web paths are recorded only after the resizes, so they stay
                                ' empty when the track has no usable artwork.
                                lastTunePath = webpath & "currentimage.jpg"
                                lastTuneLargePath = webpath & "currentlargeimage.jpg"
                                lastTuneCenterscreenPath = webpath & "centerscreen.jpg"
                                lastTuneScreensaverPath = webpath & "screensaver_current.jpg"
                                Exit For
                            ElseIf foundart = 2 Then
                                track.Artwork.Item(n).SaveArtworkToFile(imagepath & "currentimage_png.png")
                                Dim newimage As System.Drawing.Image
                                newimage = System.Drawing.Image.FromFile(imagepath & "currentimage_png.png")
                                resizeCurrentImage(newimage, imagepath & "currentimage.jpg")
                                resizeMidImage(newimage, imagepath & "currentlargeimage.jpg")
                                resizeCenterscreenImage(newimage, imagepath & "centerscreen.jpg")
                                resizeLargeImage(newimage, imagepath & "screensaver_current.jpg")
                                newimage.Dispose()
                                lastTunePath = webpath & "currentimage.jpg"
                                lastTuneLargePath = webpath & "currentlargeimage.jpg"
                                lastTuneCenterscreenPath = webpath & "centerscreen.jpg"
                                lastTuneScreensaverPath = webpath & "screensaver_current.jpg"
                                Exit For
                            ElseIf foundart = 3 Then
                                track.Artwork.Item(n).SaveArtworkToFile(imagepath & "currentimage_bmp.bmp")
                                Dim newimage As System.Drawing.Image
                                newimage = System.Drawing.Image.FromFile(imagepath & "currentimage_bmp.bmp")
                                resizeCurrentImage(newimage, imagepath & "currentimage.jpg")
                                resizeMidImage(newimage, imagepath & "currentlargeimage.jpg")
                                resizeCenterscreenImage(newimage, imagepath & "centerscreen.jpg")
                                resizeLargeImage(newimage, imagepath & "screensaver_current.jpg")
                                newimage.Dispose()
                                lastTunePath = webpath & "currentimage.jpg"
                                lastTuneLargePath = webpath & "currentlargeimage.jpg"
                                lastTuneCenterscreenPath = webpath & "centerscreen.jpg"
                                lastTuneScreensaverPath = webpath & "screensaver_current.jpg"
                                Exit For
                            End If
                        End If
                    Next

                    ' Picks the "next" track by repeat mode. With repeat all (2), the last track
                    ' wraps to item 1, so index 5 of 5 gives 1. With repeat one (1), the current
                    ' track is shown as next. Otherwise, a next track exists only before the end;
                    ' at the end, nextfound is False and the next fields stay empty.
                    Dim nextfound As Boolean = True
                    If itapp.CurrentPlaylist.SongRepeat = 2 Then
                        If itapp.CurrentTrack.PlayOrderIndex < itapp.CurrentPlaylist.Tracks.Count Then
                            track = itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(itapp.CurrentTrack.PlayOrderIndex + 1)
                        Else
                            track = itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(1)
                        End If
                    ElseIf itapp.CurrentPlaylist.SongRepeat = 1 Then
                        track = itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(itapp.CurrentTrack.PlayOrderIndex)
                    Else
                        If itapp.CurrentTrack.PlayOrderIndex < itapp.CurrentPlaylist.Tracks.Count Then
                            track = itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(itapp.CurrentTrack.PlayOrderIndex + 1)
                        Else
                            track = ""
                            nextfound = False
                        End If
                    End If

                    If nextfound Then
                        nextTuneName = track.Name
                        nextTuneArtist = track.Artist
                        ' Next-track artwork uses the same format search, but produces only a
                        ' small image (resizeNextImage) and a mid-size image. nextTuneSsaverPath
                        ' points at the mid-size one.
                        For n = 1 To track.Artwork.Count
                            foundart = track.Artwork.Item(n).Format
                            If foundart > 0 Then
                                If foundart = 1 Then
                                    track.Artwork.Item(n).SaveArtworkToFile(imagepath & "nextimage_jpg.jpg")
                                    Dim newimage As System.Drawing.Image
                                    newimage = System.Drawing.Image.FromFile(imagepath & "nextimage_jpg.jpg")
                                    resizeNextImage(newimage, imagepath & "nextimage.jpg")
                                    resizeMidImage(newimage, imagepath & "nextlargeimage.jpg")
                                    newimage.Dispose()
                                    nextTunePath = webpath & "nextimage.jpg"
                                    nextTuneSsaverPath = webpath & "nextlargeimage.jpg"
                                    Exit For
                                ElseIf foundart = 2 Then
                                    track.Artwork.Item(n).SaveArtworkToFile(imagepath & "nextimage_png.png")
                                    Dim newimage As System.Drawing.Image
                                    newimage = System.Drawing.Image.FromFile(imagepath & "nextimage_png.png")
                                    resizeNextImage(newimage, imagepath & "nextimage.jpg")
                                    resizeMidImage(newimage, imagepath & "nextlargeimage.jpg")
                                    newimage.Dispose()
                                    nextTunePath = webpath & "nextimage.jpg"
                                    nextTuneSsaverPath = webpath & "nextlargeimage.jpg"
                                    Exit For
                                ElseIf foundart = 3 Then
                                    track.Artwork.Item(n).SaveArtworkToFile(imagepath & "nextimage_bmp.bmp")
                                    Dim newimage As System.Drawing.Image
                                    newimage = System.Drawing.Image.FromFile(imagepath & "nextimage_bmp.bmp")
                                    resizeNextImage(newimage, imagepath & "nextimage.jpg")
                                    resizeMidImage(newimage, imagepath & "nextlargeimage.jpg")
                                    newimage.Dispose()
                                    nextTunePath = webpath & "nextimage.jpg"
                                    nextTuneSsaverPath = webpath & "nextlargeimage.jpg"
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ' The previous track is looked up only when the index is above 1, whatever the
                    ' repeat mode, so the first track in play order always reports empty prev
                    ' fields. It is resized with resizeNextImage, so it matches the next image's
                    ' size.
                    If itapp.CurrentTrack.PlayOrderIndex > 1 Then
                        track = itapp.CurrentPlaylist.Tracks.ItemByPlayOrder(itapp.CurrentTrack.PlayOrderIndex - 1)
                        prevTuneName = track.Name
                        prevTuneArtist = track.Artist
                        For n = 1 To track.Artwork.Count
                            foundart = track.Artwork.Item(n).Format
                            If foundart > 0 Then
                                If foundart = 1 Then
                                    track.Artwork.Item(n).SaveArtworkToFile(imagepath & "previmage_jpg.jpg")
                                    Dim newimage As System.Drawing.Image
                                    newimage = System.Drawing.Image.FromFile(imagepath & "previmage_jpg.jpg")
                                    resizeNextImage(newimage, imagepath & "previmage.jpg")
                                    resizeMidImage(newimage, imagepath & "prevlargeimage.jpg")
                                    newimage.Dispose()
                                    prevTunePath = webpath & "previmage.jpg"
                                    prevTuneSsaverPath = webpath & "prevlargeimage.jpg"
                                    Exit For
                                ElseIf foundart = 2 Then
                                    track.Artwork.Item(n).SaveArtworkToFile(imagepath & "previmage_png.png")
                                    Dim newimage As System.Drawing.Image
                                    newimage = System.Drawing.Image.FromFile(imagepath & "previmage_png.png")
                                    resizeNextImage(newimage, imagepath & "previmage.jpg")
                                    resizeMidImage(newimage, imagepath & "prevlargeimage.jpg")
                                    newimage.Dispose()
                                    prevTunePath = webpath & "previmage.jpg"
                                    prevTuneSsaverPath = webpath & "prevlargeimage.jpg"
                                    Exit For
                                ElseIf foundart = 3 Then
                                    track.Artwork.Item(n).SaveArtworkToFile(imagepath & "previmage_bmp.bmp")
                                    Dim newimage As System.Drawing.Image
                                    newimage = System.Drawing.Image.FromFile(imagepath & "previmage_bmp.bmp")
                                    resizeNextImage(newimage, imagepath & "previmage.jpg")
                                    resizeMidImage(newimage, imagepath & "prevlargeimage.jpg")
                                    newimage.Dispose()
                                    prevTunePath = webpath & "previmage.jpg"
                                    prevTuneSsaverPath = webpath & "prevlargeimage.jpg"
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If

                ' The cached names and paths are sent on every poll, including polls where the
                ' track did not change and nothing was regenerated.
                info += "&currentimage=" & encode(lastTunePath)
                info += "&currentlargeimage=" & encode(lastTuneLargePath)
                info += "&centerscreenimage=" & encode(lastTuneCenterscreenPath)
                info += "&currentssimage=" & encode(lastTuneScreensaverPath)

                info += "&nextsong=" & encode(nextTuneName)
                info += "&nextartist=" & encode(nextTuneArtist)
                info += "&nextimage=" & encode(nextTunePath)
                info += "&nextlargeimage=" & encode(nextTuneSsaverPath)

                info += "&prevsong=" & encode(prevTuneName)
                info += "&prevartist=" & encode(prevTuneArtist)
                info += "&previmage=" & encode(prevTunePath)
                info += "&prevlargeimage=" & encode(prevTuneSsaverPath)
            Else
                ' With no current track, the listed keys are sent with empty values. song_id,
                ' songtype, albm, rating, gnre and nextartist are not sent in this case.
                info += "&song=&songid=&artst=&playtime=&elapsedtime=&currentimage=&centerscreenimage=&nextsong=&nextimage="
                info += "&currentlargeimage=&currentssimage=&prevsong=&prevartist=&previmage=&nextlargeimage=&prevlargeimage="
            End If

            ' The volume and mode fields are added whether or not a track is current.
            info += "&volumenumber=" & itapp.SoundVolume
            If itapp.PlayerState = ITPlayerState.ITPlayerStatePlaying Then
                info += "&currentmode=playing"
            ElseIf itapp.PlayerState = ITPlayerState.ITPlayerStateStopped Then
                If itapp.PlayerPosition > 1 Then
                    info += "&currentmode=paused"
                Else
                    info += "&currentmode=stopped"
                End If
            ElseIf itapp.PlayerState = ITPlayerState.ITPlayerStateFastForward Then
                info += "&currentmode=forwarding"
            ElseIf itapp.PlayerState = ITPlayerState.ITPlayerStateRewind Then
                info += "&currentmode=rewinding"
            Else
                info += "&currentmode=stopped"
            End If

            If itapp.CurrentPlaylist.Shuffle Then
                info += "&shuffle=on"
            Else
                info += "&shuffle=off"
            End If

            ' Uses the same numeric repeat codes that turnRepeat writes.
            If itapp.CurrentPlaylist.SongRepeat = 2 Then
                info += "&repeat=all"
            ElseIf itapp.CurrentPlaylist.SongRepeat = 1 Then
                info += "&repeat=song"
            Else
                info += "&repeat=off"
            End If
            ' singlerepeat is always reported as "no".
            info += "&singlerepeat=no"

            Dim plname As String = ""
            Dim pllength As String = ""

            plname = itapp.CurrentPlaylist.Name
            ' The track count is implicitly converted to a string for the playlist length field.
            pllength = itapp.CurrentPlaylist.Tracks.Count

            info += "&currentplaylist=" & encode(plname)
            info += "&currentplaylistlength=" & pllength

            Return info
        End Function

        ''' <summary>
        ''' Returns the names of the library's user playlists joined by "|||||", or an empty string
        ''' when none qualify. For example, "Party" and "Chill" give "Party|||||Chill".
        ''' </summary>
        Function getPlaylistsForEvents() As String
            On Error Resume Next

            Dim playlistcount As Integer = Nothing
            Dim playlistnm As String = Nothing
            Dim n As Integer = 0
            Dim playlists As String = ""
            Dim use_playlist As Boolean = False
            Dim thisplaylistname As String
            Dim playlistname As String

            Dim templist As New List(Of String)

            templist.Clear()

            playlistcount = 0
            If itapp.LibrarySource.Playlists.Count > 0 Then
                ' Library playlists are 1-based and are visited in library order, which becomes
                ' the order of the output.
                For playlistcount = 1 To itapp.LibrarySource.Playlists.Count
                    use_playlist = False
                    thisplaylistname = itapp.LibrarySource.Playlists.Item(playlistcount).Name
                    ' Skips any playlist whose name equals or contains nowplaying_playlist_name.
                    ' The Contains test alone already covers equality.
                    If Not thisplaylistname = nowplaying_playlist_name And Not thisplaylistname.Contains(nowplaying_playlist_name) Then
                        If itapp.LibrarySource.Playlists.Item(playlistcount).Kind = ITPlaylistKind.ITPlaylistKindUser Then
                            ' CObj late-binds the item so that SpecialKind, a property of user
                            ' playlists, can be read. Only user playlists whose special kind is
                            ' Purchases or None are kept, so other special kinds are left out.
                            If CObj(itapp.LibrarySource.Playlists.Item(playlistcount)).SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindPurchases Then
                                use_playlist = True
                            ElseIf CObj(itapp.LibrarySource.Playlists.Item(playlistcount)).SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindNone Then
                                use_playlist = True
                            End If
                        End If
                        ' Even if the kind check passed, playlists named exactly "Music Videos" or
                        ' "Library" are then removed by name.
                        If thisplaylistname = "Music Videos" Then
                            use_playlist = False
                        ElseIf thisplaylistname = "Library" Then
                            use_playlist = False
                        End If
                    End If
                    If use_playlist Then

                        templist.Add(thisplaylistname)
                    End If
                Next

                If templist.Count > 0 Then
                    ' Joins the names by adding the separator only before the second and later
                    ' names, so there is no leading or trailing "|||||".
                    For Each playlistname In templist
                        If playlists = "" Then
                            playlists = playlistname
                        Else
                            playlists += "|||||" & playlistname
                        End If
                    Next
                End If
            End If

            Return playlists
        End Function

    End Class


End Module
