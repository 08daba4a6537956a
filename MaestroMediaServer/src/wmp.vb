' Wraps a Windows Media Player COM instance, itapp, to drive playback and to report player and
' library state as query-string fragments. The playback, status and playlist functions build
' replies from "&key=value" pairs starting with "&sendstatus=". getPlaylistsForEvents instead
' joins bare names, and kill and isPlaying return Booleans. loadLibrary and addNewToLibrary raise
' the shared loading flag, and while it is set getCurrentInfo and getPlaylists reply with only the
' loading status. getCurrentInfo notices a track change by comparing the current name with
' lastTuneName, and only then rewrites the artwork files and the next and previous details, which
' later calls resend. Most members use On Error Resume Next, so a failing COM call is skipped
' rather than raised.
Imports WMPLib
Imports System.Web

Partial Module wmp

    Partial Public Class playerfunctions

        ''' <summary>
        ''' Created when the class is built. initialize replaces it with a fresh instance and kill
        ''' sets it to Nothing, after which calls on it raise errors unless the calling method
        ''' catches or skips them.
        ''' </summary>
        Public itapp As WMPLib.WindowsMediaPlayer = New WMPLib.WindowsMediaPlayerClass
        ''' <summary>
        ''' One set of six collections per library type, named by suffix: all, music, music videos,
        ''' movies and TV. Each set holds artist, artist-letter, album-letter, album and genre lists
        ''' plus a genreartists Hashtable. They are declared without instances, so they stay Nothing
        ''' until assigned.
        ''' </summary>
        Public artistlist_all As System.Collections.Generic.List(Of String)
        Public artistLetterlist_all As System.Collections.Generic.List(Of String)
        Public albumLetterlist_all As System.Collections.Generic.List(Of String)
        Public albumlist_all As System.Collections.Generic.List(Of String)
        Public genrelist_all As System.Collections.Generic.List(Of String)
        Public genreartists_all As System.Collections.Hashtable
        Public artistlist_music As System.Collections.Generic.List(Of String)
        Public artistLetterlist_music As System.Collections.Generic.List(Of String)
        Public albumLetterlist_music As System.Collections.Generic.List(Of String)
        Public albumlist_music As System.Collections.Generic.List(Of String)
        Public genrelist_music As System.Collections.Generic.List(Of String)
        Public genreartists_music As System.Collections.Hashtable
        Public artistlist_musicvids As System.Collections.Generic.List(Of String)
        Public artistLetterlist_musicvids As System.Collections.Generic.List(Of String)
        Public albumLetterlist_musicvids As System.Collections.Generic.List(Of String)
        Public albumlist_musicvids As System.Collections.Generic.List(Of String)
        Public genrelist_musicvids As System.Collections.Generic.List(Of String)
        Public genreartists_musicvids As System.Collections.Hashtable
        Public artistlist_movies As System.Collections.Generic.List(Of String)
        Public artistLetterlist_movies As System.Collections.Generic.List(Of String)
        Public albumLetterlist_movies As System.Collections.Generic.List(Of String)
        Public albumlist_movies As System.Collections.Generic.List(Of String)
        Public genrelist_movies As System.Collections.Generic.List(Of String)
        Public genreartists_movies As System.Collections.Hashtable
        Public artistlist_tv As System.Collections.Generic.List(Of String)
        Public artistLetterlist_tv As System.Collections.Generic.List(Of String)
        Public albumLetterlist_tv As System.Collections.Generic.List(Of String)
        Public albumlist_tv As System.Collections.Generic.List(Of String)
        Public genrelist_tv As System.Collections.Generic.List(Of String)
        Public genreartists_tv As System.Collections.Hashtable

        ''' <summary>
        ''' Defaults to "all", the same word used as the suffix of the first collection set; the
        ''' four has flags all start False.
        ''' </summary>
        Public librarytype As String = "all"
        Public hasmusic As Boolean = False
        Public hasmusicvids As Boolean = False
        Public hasmovies As Boolean = False
        Public hastv As Boolean = False

        ''' <summary>
        ''' True only while loadLibrary or addNewToLibrary runs. Meanwhile getCurrentInfo and
        ''' getPlaylists answer with just the success status and libraryloading=true.
        ''' </summary>
        Public loading As Boolean = False
        Public trackdb As System.Collections.Hashtable = New System.Collections.Hashtable
        Public tracktypes As System.Collections.Hashtable = New System.Collections.Hashtable
        Public tracknumb As String = "0"
        Public spot_gnr As System.Collections.Hashtable
        Public spot_yr As System.Collections.Hashtable
        Public spot_bpm As System.Collections.Hashtable

        ''' <summary>
        ''' TrackingID of the track whose artwork and neighbours getCurrentInfo last built. It stays
        ''' "0" until the first track change and is sent at the end of every status reply, so with
        ''' no media loaded it still carries the last track's id.
        ''' </summary>
        Private currentid As String = "0"

        Private indexhash As System.Collections.Hashtable = New System.Collections.Hashtable
        Private indexrun As Boolean = False

        Public Sub initialize()

            ' Two attempts are made, each creating a new player and then calling
            ' HSPI.createPlaylistEvents. If the constructor itself throws, itapp keeps its earlier
            ' instance; if only the event setup throws, itapp already holds the new one.
            Try
                itapp = New WindowsMediaPlayerClass
                HSPI.createPlaylistEvents()
            Catch ex As Exception
                hs.writelog("ERROR", "WMP initialization 1 ended with error: " & ex.Message)
                If ex.InnerException IsNot Nothing Then hs.writelog("ERROR", "     -" & ex.InnerException.Message)
                'try another time or two
                Try
                    itapp = New WindowsMediaPlayerClass
                    HSPI.createPlaylistEvents()
                Catch exx As Exception
                    hs.writelog("ERROR", "WMP initialization 2 ended with error: " & exx.Message)
                    If exx.InnerException IsNot Nothing Then hs.writelog("ERROR", "     -" & exx.InnerException.Message)
                    hs.writelog("ERROR", "Windows Media Player Could Not Be Initialized")
                    playerselection = ""
                End Try

            End Try

        End Sub

        Public Sub loadLibrary()
            ' With On Error Resume Next, an error raised inside createStaticLists returns control
            ' here and execution carries on, so loading is reset to False even when building the
            ' lists fails.
            On Error Resume Next
            loading = True

            Call createStaticLists()

            loading = False
        End Sub

        Public Sub addNewToLibrary()
            ' Same guard as loadLibrary: loading is cleared even if addNewToStaticLists raises.
            On Error Resume Next
            loading = True

            addNewToStaticLists()

            loading = False

        End Sub

        Public Function kill() As Boolean
            On Error Resume Next
            ' out is never changed, so the result is always True whatever the shutdown calls do.
            ' Each of the four steps is skipped on error rather than stopping the rest.
            Dim out As Boolean = True
            Me.itapp.controls.stop()
            Me.itapp.enabled = False
            Me.itapp.close()
            Me.itapp = Nothing

            Return out
        End Function

        Public Function setVolume(ByVal nmb As Integer) As String
            On Error Resume Next
            Dim outurl As String = ""

            ' Clamps to 0–100 before writing the player volume: 150 becomes 100, -5 becomes 0 and
            ' 40 stays 40. Because outurl stays empty, the reply is just "&sendstatus=success".
            If IsNumeric(nmb) Then
                If nmb > 100 Then
                    itapp.settings.volume = 100
                ElseIf nmb < 0 Then
                    itapp.settings.volume = 0
                Else
                    itapp.settings.volume = nmb
                End If
                Return outurl & "&sendstatus=success"
            Else
                Return outurl & "&sendstatus=failure"
            End If

        End Function

        Public Function isPlaying() As Boolean
            On Error Resume Next
            Dim status As Boolean = False

            ' State 3 counts as playing; getCurrentInfo reports the same value as "playing".
            If itapp.playState = 3 Then
                status = True
            End If

            Return status
        End Function

        Public Function setPlayMode(ByVal cmd As String) As String
            On Error Resume Next

            Dim loop_var As Boolean
            Dim looping As Boolean

            ' Shuffle and loop are read on entry and written back after a next or last skip, so a
            ' skip leaves both modes as they were.
            loop_var = itapp.settings.getMode("shuffle")
            looping = itapp.settings.getMode("loop")

            ' An empty command gives failure. Any non-empty command gives success, including one
            ' that matches none of the branches and does nothing.
            If cmd <> "" Then
                If cmd = "next" Then
                    Dim playlist As IWMPPlaylist
                    playlist = itapp.currentPlaylist
                    ' With fewer than two items no skip happens. Volume is set to 0 for the move
                    ' and restored afterwards. At the last index, next wraps to item 0 instead of
                    ' calling controls.next, so with 5 items at index 4 the first item plays.
                    If playlist.count > 1 Then
                        Dim vol As Integer
                        vol = itapp.settings.volume
                        itapp.settings.volume = 0
                        If getCurrentIndex() <> playlist.count - 1 Then
                            itapp.controls.next()
                            itapp.controls.play()
                        Else
                            itapp.controls.currentItem = playlist.Item(0)
                            itapp.controls.play()
                        End If
                        itapp.settings.volume = vol
                    End If
                    itapp.settings.setMode("shuffle", loop_var)
                    itapp.settings.setMode("loop", looping)
                ElseIf cmd = "last" Then
                    Dim playlist As IWMPPlaylist
                    playlist = itapp.currentPlaylist
                    If playlist.count > 1 Then
                        Dim vol As Integer
                        vol = itapp.settings.volume
                        itapp.settings.volume = 0
                        ' At index 0 there is no previous item, so stop followed by play restarts
                        ' playback instead of moving back.
                        If getCurrentIndex() > 0 Then
                            itapp.controls.previous()
                            itapp.controls.play()
                        Else
                            itapp.controls.stop()
                            itapp.controls.play()
                        End If
                        itapp.settings.volume = vol
                    End If
                    itapp.settings.setMode("shuffle", loop_var)
                    itapp.settings.setMode("loop", looping)
                ElseIf cmd = "play" Then
                    ' play, pause and stop act directly and do not rewrite the shuffle or loop
                    ' modes.
                    itapp.controls.play()
                ElseIf cmd = "pause" Then
                    itapp.controls.pause()
                ElseIf cmd = "stop" Then
                    itapp.controls.stop()
                End If

                Return "&sendstatus=success"
            Else
                Return "&sendstatus=failure"
            End If

        End Function
        Public Function turnShuffle(ByVal state As String) As String
            On Error Resume Next
            ' Only the exact string "on" enables shuffle. Anything else, including an empty
            ' string, disables it, and the reply is always success.
            If state = "on" Then
                itapp.settings.setMode("shuffle", True)
            Else
                itapp.settings.setMode("shuffle", False)
            End If

            Return "&sendstatus=success"
        End Function
        Public Function turnRepeat(ByVal state As String) As String
            On Error Resume Next
            ' Same rule for loop: only "on" enables it, every other value disables it, and the
            ' reply is always success.
            If state = "on" Then
                itapp.settings.setMode("loop", True)
            Else
                itapp.settings.setMode("loop", False)
            End If

            Return "&sendstatus=success"
        End Function

        Public Function getCurrentInfo() As String

            On Error Resume Next

            Dim outurl As String = ""
            outurl &= "&sendstatus=success"

            ' While loading, the reply stops after libraryloading=true, so no track, volume or
            ' playlist fields are sent.
            If loading = False Then
                outurl &= "&libraryloading=false"
            Else
                outurl &= "&libraryloading=true"
                Return outurl
            End If

            Dim i As Integer = 0
            Dim getnew As Boolean = False

            If mediaLoaded() Then

                Dim cur As WMPLib.IWMPMedia
                cur = getCurrentMedia()

                Dim songname As String = ""
                songname = cur.name

                ' A change is detected by name alone, so two consecutive tracks with the same name
                ' count as one and their artwork and neighbours are not rebuilt. On a change every
                ' cached path, name and artist is cleared, so nothing from the previous track
                ' survives when the new one lacks artwork or neighbours.
                If songname <> lastTuneName Then
                    lastTuneName = songname
                    getnew = True
                    lastTunePath = ""
                    lastTuneLargePath = ""
                    lastTuneCenterscreenPath = ""
                    lastTuneScreensaverPath = ""
                    nextTuneName = ""
                    nextTuneArtist = ""
                    nextTunePath = ""
                    nextTuneSsaverPath = ""
                    prevTuneName = ""
                    prevTuneArtist = ""
                    prevTunePath = ""
                    prevTuneSsaverPath = ""
                End If

                outurl &= "&song=" & encode(songname)

                ' songid and song_id carry the same TrackingID; songid is appended again at the
                ' end from currentid.
                outurl &= "&songid=" & encode(cur.getItemInfo("TrackingID"))
                outurl &= "&song_id=" & encode(cur.getItemInfo("TrackingID"))
                outurl &= "&artst=" & encode(cur.getItemInfo("Author"))
                outurl &= "&albm=" & encode(cur.getItemInfo("Album"))
                ' Both times are rounded to whole units before encoding, so a duration of 215.6 is
                ' sent as 216.
                outurl &= "&playtime=" & encode(Math.Round(cur.duration))
                outurl &= "&elapsedtime=" & encode(Math.Round(itapp.controls.currentPosition))

                'RATING
                Dim getsong As WMPLib.IWMPMedia = getSongById(cur.getItemInfo("TrackingID"))
                ' The rating comes from the item looked up by TrackingID and is mapped to 0–5 by
                ' band. For example, a stored 50 falls in 38–62 and is sent as 3, and 90 is sent
                ' as 5; 0, negatives and anything above 99 are sent as 0.
                Dim trate As Integer = CInt(getsong.getItemInfo("UserRating"))
                Dim tr As Integer = 0
                If trate = 0 Then
                    tr = 0
                ElseIf trate >= 1 And trate <= 12 Then
                    tr = 1
                ElseIf trate >= 13 And trate <= 37 Then
                    tr = 2
                ElseIf trate >= 38 And trate <= 62 Then
                    tr = 3
                ElseIf trate >= 63 And trate <= 86 Then
                    tr = 4
                ElseIf trate >= 87 And trate <= 99 Then
                    tr = 5
                Else
                    tr = 0
                End If
                outurl &= "&rating=" & tr

                outurl &= "&gnre=" & encode(cur.getItemInfo("Genre"))

                ' Artwork and neighbour details are rebuilt only on a track change; other calls
                ' resend the values cached at the last change.
                If getnew Then

                    currentid = cur.getItemInfo("TrackingID")
                    removePastImages()

                    Dim filepath As String
                    Dim imagepath As String = ""
                    Dim imageurlpath As String = ""

                    ' imagepath is the folder on disk under the application path and imageurlpath
                    ' the matching web path. The files have fixed names, so each change overwrites
                    ' the previous track's images.
                    imagepath = hs.getAppPath() & "/html/homeface/modules/music/_images/"
                    imageurlpath = "/homeface/modules/music/_images/"
                    filepath = getImagePath(getCurrentIndex())

                    Dim img As System.Drawing.Image
                    ' One source image is written out in four sizes and disposed before the next
                    ' step. With no image path, the four current-image paths are cleared.
                    If filepath <> "" And Not IsDBNull(filepath) Then
                        img = System.Drawing.Image.FromFile(filepath)
                        resizeCurrentImage(img, imagepath & "currimage.jpg")
                        resizeMidImage(img, imagepath & "currlargeimage.jpg")
                        resizeCenterscreenImage(img, imagepath & "centerscreen.jpg")
                        resizeLargeImage(img, imagepath & "screensaver_current.jpg")
                        img.Dispose()
                        lastTunePath = imageurlpath & "currimage.jpg"
                        lastTuneLargePath = imageurlpath & "currlargeimage.jpg"
                        lastTuneCenterscreenPath = imageurlpath & "centerscreen.jpg"
                        lastTuneScreensaverPath = imageurlpath & "screensaver_current.jpg"
                    Else
                        lastTunePath = ""
                        lastTuneLargePath = ""
                        lastTuneCenterscreenPath = ""
                        lastTuneScreensaverPath = ""
                    End If

                    Dim currentlist As IWMPPlaylist
                    currentlist = itapp.currentPlaylist

                    Dim yes As Boolean = True
                    'WMP11 BUG workaround (not able to use setMode("loop") with TwonkyWM
                    If itapp.settings.getMode("loop") Then
                        If getCurrentIndex() <> currentlist.count - 1 Then
                            filepath = getImagePath(getCurrentIndex() + 1)
                            nextTuneName = currentlist.Item(getCurrentIndex() + 1).name
                            nextTuneArtist = currentlist.Item(getCurrentIndex() + 1).getItemInfo("Author")
                        Else
                            filepath = getImagePath(0)
                            nextTuneName = currentlist.Item(0).name
                            nextTuneArtist = currentlist.Item(0).getItemInfo("Author")
                        End If
                    Else
                        If getCurrentIndex() <> currentlist.count - 1 Then
                            filepath = getImagePath(getCurrentIndex() + 1)
                            nextTuneName = currentlist.Item(getCurrentIndex() + 1).name
                            nextTuneArtist = currentlist.Item(getCurrentIndex() + 1).getItemInfo("Author")
                        Else
                            filepath = ""
                            yes = False
                        End If
                    End If

                    If yes Then
                        ' The next track's name and artist are set even when it has no artwork;
                        ' only the two next image paths depend on an image path.
                        If filepath <> "" And Not IsDBNull(filepath) Then
                            img = System.Drawing.Image.FromFile(filepath)
                            resizeNextImage(img, imagepath & "nextimage.jpg")
                            resizeMidImage(img, imagepath & "nextlargeimage.jpg")

                            img.Dispose()

                            nextTunePath = imageurlpath & "nextimage.jpg"
                            nextTuneSsaverPath = imageurlpath & "nextlargeimage.jpg"

                        End If
                    End If


                    ' The previous track is filled only above index 0. Unlike next, it never wraps
                    ' to the last item, even with loop on.
                    If getCurrentIndex() > 0 Then

                        filepath = getImagePath(getCurrentIndex() - 1)

                        If filepath <> "" And Not IsDBNull(filepath) Then
                            img = System.Drawing.Image.FromFile(filepath)
                            resizeNextImage(img, imagepath & "previmage.jpg")
                            resizeMidImage(img, imagepath & "prevlargeimage.jpg")
                            img.Dispose()
                            prevTunePath = imageurlpath & "previmage.jpg"
                            prevTuneSsaverPath = imageurlpath & "prevlargeimage.jpg"
                        End If

                        prevTuneName = currentlist.Item(getCurrentIndex() - 1).name
                        prevTuneArtist = currentlist.Item(getCurrentIndex() - 1).getItemInfo("Author")

                    End If

                End If

                ' Sent on every call, whether or not this call rebuilt them.
                outurl &= "&currentimage=" & encode(lastTunePath)
                outurl &= "&currentlargeimage=" & encode(lastTuneLargePath)
                outurl &= "&centerscreenimage=" & encode(lastTuneCenterscreenPath)
                outurl &= "&currentssimage=" & encode(lastTuneScreensaverPath)

                outurl &= "&nextsong=" & encode(nextTuneName)
                outurl &= "&nextartist=" & encode(nextTuneArtist)
                outurl &= "&nextimage=" & encode(nextTunePath)
                outurl &= "&nextlargeimage=" & encode(nextTuneSsaverPath)
                outurl &= "&prevsong=" & encode(prevTuneName)
                outurl &= "&prevartist=" & encode(prevTuneArtist)
                outurl &= "&previmage=" & encode(prevTunePath)
                outurl &= "&prevlargeimage=" & encode(prevTuneSsaverPath)

            Else

                ' With no media loaded, every track field is sent with an empty value.
                outurl &= "&song=&artst=&playtime=&elapsedtime=&currentimage=&centerscreenimage=&nextsong=&nextimage="
                outurl &= "&currentlargeimage=&currentssimage=&prevsong=&prevartist=&previmage=&nextlargeimage=&prevlargeimage="

            End If

            outurl &= "&songid=" & encode(currentid) 'to avoid refresh before loaded. for extensibility

            outurl &= "&volumenumber=" & itapp.settings.volume

            ' Any state other than 1 to 5 is reported as stopped, the same as state 1.
            If itapp.playState = 3 Then
                outurl &= "&currentmode=playing"
            ElseIf itapp.playState = 1 Then
                outurl &= "&currentmode=stopped"
            ElseIf itapp.playState = 2 Then
                outurl &= "&currentmode=paused"
            ElseIf itapp.playState = 4 Then
                outurl &= "&currentmode=forwarding"
            ElseIf itapp.playState = 5 Then
                outurl &= "&currentmode=rewinding"
            Else
                outurl &= "&currentmode=stopped"
            End If

            If itapp.settings.getMode("shuffle") Then
                outurl &= "&shuffle=on"
            Else
                outurl &= "&shuffle=off"
            End If

            If itapp.settings.getMode("loop") Then
                outurl &= "&repeat=on"
            Else
                outurl &= "&repeat=off"
            End If

            'singlerepeat vs playlistrepeat
            outurl &= "&singlerepeat=yes"

            Dim forsearch As Boolean = False
            Dim forgetname As String = ""
            Dim forgetlength As String = ""
            forgetname = itapp.currentPlaylist.name
            ' The current playlist's count gives a fallback length. It is replaced by the playlist
            ' count when the current name matches a stored playlist that has items, or when it is
            ' the now-playing playlist.
            forgetlength = itapp.currentPlaylist.count

            Dim tmplist As IWMPPlaylistArray
            ' forsearch marks a stored playlist that has at least one item and the same name as
            ' the current one. Only without such a match is the now-playing name checked. The
            ' counter i is reused from earlier.
            tmplist = itapp.playlistCollection.getAll

            If tmplist.count > 0 Then
                For i = 0 To tmplist.count - 1
                    If tmplist.Item(i).count > 0 Then
                        If tmplist.Item(i).name = itapp.currentPlaylist.name Then
                            forsearch = True
                            forgetname = itapp.currentPlaylist.name
                            forgetlength = itapp.currentPlaylist.count
                            Exit For
                        End If
                    End If
                Next
            End If

            If forsearch = False Then
                If itapp.currentPlaylist.name = HSPI.nowplaying_playlist_name Then
                    forgetname = itapp.currentPlaylist.name
                    forgetlength = itapp.currentPlaylist.count
                End If
            End If

            outurl &= "&currentplaylist=" & encode(forgetname)
            outurl &= "&currentplaylistlength=" & forgetlength

            Return outurl

        End Function

        Public Function getPlaylists(ByVal typ As Object) As String

            Dim i As Integer = 0
            Dim c As Integer = 0
            Dim playlist_store As Generic.List(Of String) = New Generic.List(Of String)

            Dim outurl As String = ""
            outurl &= "&sendstatus=success"

            If loading = False Then
                outurl &= "&libraryloading=false"
            Else
                outurl &= "&libraryloading=true"
                Return outurl
            End If


            Try

                ' Every media item of type playlist is fetched. Names equal to or containing
                ' HSPI.nowplaying_playlist_name are always left out.
                Dim neworder As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "playlist")

                If neworder.count > 0 Then
                    For i = 0 To neworder.count - 1
                        If neworder.Item(i).name <> HSPI.nowplaying_playlist_name And Not neworder.Item(i).name.Contains(HSPI.nowplaying_playlist_name) Then
                            'make sure it is a user playlist or a 'all playlist'
                            If typ = "user" Then
                                '1F4F1464-C965-4CF5-95CB-A1337A2AC9F8,D0E20D5C-CAD6-4F66-9FA1-6018830F1DCC
                                If neworder.Item(i).getItemInfo("WM/MediaClassPrimaryID") = "{1F4F1464-C965-4CF5-95CB-A1337A2AC9F8}" Then
                                    ' When typ is "user", a playlist is kept only if both its
                                    ' primary and secondary class IDs equal the two values tested
                                    ' here. Any other typ keeps every remaining playlist.
                                    If neworder.Item(i).getItemInfo("WM/MediaClassSecondaryID") = "{D0E20D5C-CAD6-4F66-9FA1-6018830F1DCC}" Then
                                        Try
                                            playlist_store.Add(neworder.Item(i).name)
                                        Catch
                                            Err.Clear()
                                        End Try
                                    End If
                                End If
                            Else
                                Try
                                    playlist_store.Add(neworder.Item(i).name)
                                Catch
                                    Err.Clear()
                                End Try
                            End If
                        End If
                    Next
                    ' Names are sorted and numbered from 1, so "Rock" and "Jazz" give
                    ' &playlist1=Jazz&playlist2=Rock&num=2. An error while querying or filtering
                    ' happens before any entry is appended, and the Catch then adds only &num=0.
                    playlist_store.Sort()
                    For i = 0 To playlist_store.Count - 1
                        c = c + 1

                        outurl &= "&playlist" & c & "=" & encode(playlist_store.Item(i).ToString)

                    Next
                    outurl &= "&num=" & c
                Else
                    outurl &= "&num=0"
                End If

            Catch

                outurl &= "&num=0"

            End Try

            'CURRENT PLAYLIST
            'currentplaylist
            If itapp.currentPlaylist.name = "" Then
                ' An empty current name is reported as the now-playing playlist name.
                outurl &= "&currentplaylist=" & HSPI.nowplaying_playlist_name
            Else
                Dim playlistslist As IWMPPlaylist
                ' The current name is reported only if it matches a playlist with the same two
                ' class IDs as the user filter; otherwise currentplaylist is sent empty. This part
                ' has no error handler, so a failing COM call reaches the caller.
                playlistslist = itapp.mediaCollection.getByAttribute("MediaType", "playlist")

                Dim foundit As Boolean = False

                For i = 0 To playlistslist.count - 1

                    '1F4F1464-C965-4CF5-95CB-A1337A2AC9F8,D0E20D5C-CAD6-4F66-9FA1-6018830F1DCC
                    If playlistslist.Item(i).getItemInfo("WM/MediaClassPrimaryID") = "{1F4F1464-C965-4CF5-95CB-A1337A2AC9F8}" Then
                        If playlistslist.Item(i).getItemInfo("WM/MediaClassSecondaryID") = "{D0E20D5C-CAD6-4F66-9FA1-6018830F1DCC}" Then
                            'its a usable/handlable playlist
                            If playlistslist.Item(i).name = itapp.currentPlaylist.name Then
                                foundit = True
                            End If
                        End If
                    End If
                Next

                If foundit Then
                    outurl &= "&currentplaylist=" & encode(itapp.currentPlaylist.name)
                Else
                    outurl &= "&currentplaylist="
                End If

            End If

            Return outurl

        End Function
        ''' <summary>
        ''' Uses the same exclusion and class-ID filter as getPlaylists with typ "user", but keeps
        ''' the collection's order and joins names with "|||||", so "A" and "B" give "A|||||B". No
        ''' status prefix is added, and no matches or any error give an empty string.
        ''' </summary>
        Public Function getPlaylistsForEvents() As String

            Dim i As Integer = 0
            Dim c As Integer = 0
            Dim playlist_store As Generic.List(Of String) = New Generic.List(Of String)

            Dim outurl As String = ""
            Dim foundit As Boolean = False
            Dim tmp_list As String = ""
            Dim tmp_name As String = ""

            playlist_store.Clear()

            c = 0

            Try
                Dim neworder As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "playlist")

                If neworder.count > 0 Then
                    For i = 0 To neworder.count - 1
                        If neworder.Item(i).name <> HSPI.nowplaying_playlist_name And Not neworder.Item(i).name.Contains(HSPI.nowplaying_playlist_name) Then
                            If neworder.Item(i).getItemInfo("WM/MediaClassPrimaryID") = "{1F4F1464-C965-4CF5-95CB-A1337A2AC9F8}" Then
                                If neworder.Item(i).getItemInfo("WM/MediaClassSecondaryID") = "{D0E20D5C-CAD6-4F66-9FA1-6018830F1DCC}" Then
                                    Try
                                        playlist_store.Add(neworder.Item(i).name)
                                    Catch
                                        Err.Clear()
                                    End Try
                                End If
                            End If
                        End If
                    Next
                    If playlist_store.Count > 0 Then
                        For Each tmp_name In playlist_store
                            If outurl = "" Then
                                outurl = tmp_name
                            Else
                                outurl &= "|||||" & tmp_name
                            End If
                        Next
                    End If
                End If
            Catch
                outurl = ""
            End Try

            Return outurl

        End Function

        '****************************
        'playlist browser
        '****************************

        Public Function startPlaylist(ByVal pl As String, ByVal ssong As String) As String
            ' Errors are skipped, so an unknown playlist name still ends with a success reply.
            On Error Resume Next

            Dim S As Integer = 0

            ' The playlist is chosen by name from the media collection.
            itapp.currentPlaylist = itapp.mediaCollection.getByName(pl)

            'WMP11 BUG FIX
            Dim shuffle_tmp As Boolean
            Dim loop_tmp As Boolean
            ' Shuffle and loop are saved before playback starts and written back after it, so
            ' starting a playlist leaves both modes as they were.
            shuffle_tmp = itapp.settings.getMode("shuffle")
            loop_tmp = itapp.settings.getMode("loop")

            ' ssong is matched against each item's TrackingID, and "undefined" is treated like
            ' empty, which starts plain play. The loop does not stop at a match, so with duplicate
            ' ids each match is played in turn and the last one is left playing. With no match,
            ' nothing is started.
            If ssong <> "" And ssong <> "undefined" Then
                For S = 0 To itapp.currentPlaylist.count - 1
                    If itapp.currentPlaylist.Item(S).getItemInfo("TrackingID") = ssong Then
                        itapp.controls.playItem(itapp.currentPlaylist.Item(S))
                    End If
                Next
            Else
                itapp.controls.play()
            End If

            'WMP11 BUG FIX
            itapp.settings.setMode("loop", loop_tmp)
            itapp.settings.setMode("shuffle", shuffle_tmp)

            ' The reply is always success, whatever the lookup or playback did.
            Dim outurl As String = ""
            outurl &= "&sendstatus=success"

            Return outurl

        End Function

    End Class

End Module
