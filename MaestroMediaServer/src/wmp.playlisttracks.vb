' Serves playlist requests against a Windows Media Player library and returns each result as an
' ampersand-joined key=value string ending in sendstatus. updatePlaylist rebuilds a named playlist
' through a buffer playlist; when the edited list is the one playing, it then restores the current
' track and its position. playTracks replaces the now-playing list and starts it. The listing
' functions read playlists and the playlistart cache, which updatePlaylist and playTracks refresh.
' Album art is kept as JPEG files under the web folder's _albumimages directory, named by a code
' of artist and album, so getAlbumImage and getTrackImage only resize source art when that file is
' missing.
Imports System.Collections.Generic
Imports System.Math
Imports System.IO
Imports System.Web
Imports WMPLib
Imports System.Drawing.Imaging
Partial Module wmp
    Partial Public Class playerfunctions



        ''' <summary>
        ''' The new contents are built in plbuffer and then put under the name nm; trial licenses
        ''' keep at most four ids. Example: an existing list A,B,C,D with spos=3 and ids "x:y"
        ''' becomes A,B,x,y, because only the first spos-1 old items are copied before the new ids
        ''' and nothing after them is kept. With spos=1 the result is just x,y.
        ''' </summary>
        Function updatePlaylist(ByVal nm As String, ByVal ids As String, ByVal spos As Integer) As String
            'nm = Name of playlist to update to
            'ids = From 1 to 4 ids of songs to add, seperated by :
            'spos = Position to start inserting tracks
            On Error Resume Next
            Dim ret As String = ""
            Dim playidx As Integer
            Dim nowplaying_id As String
            Dim vol As Integer

            Dim crossing_pos As Integer

            ' Shuffle and loop are captured here and written back near the end, after the playlist
            ' swap and any playItem calls.
            Dim shuffle_is_on As Boolean = itapp.settings.getMode("shuffle")
            Dim loop_is_on As Boolean = itapp.settings.getMode("loop")
            Dim nonexist As Boolean = False
            Dim pl As IWMPPlaylist
            Dim plbuffer As IWMPPlaylist
            ' pl becomes the first playlist with this name that has tracks, and empty ones are
            ' passed over. When no playlist has the name at all, found is still set, so the '__'
            ' buffer path is taken with pl left unset.
            Dim plarray As IWMPPlaylistArray = itapp.playlistCollection.getByName(nm)
            Dim found As Boolean = False
            If plarray.count > 0 Then
                For c As Integer = 0 To plarray.count - 1
                    If plarray.Item(c).count > 0 Then
                        found = True
                        pl = plarray.Item(c)
                        Exit For
                    End If
                Next
            Else
                found = True
            End If
            ' found is False only when the name exists but every match is empty. The buffer then
            ' takes the name nm itself and needs no copy later, which nonexist records. Otherwise
            ' a '__'-prefixed buffer is built and later copied over nm.
            If Not found Then
                'new playlist is being created
                nonexist = True
                plbuffer = itapp.playlistCollection.newPlaylist(nm)
            Else
                'new playlist will be added to existing playlist
                plbuffer = itapp.playlistCollection.newPlaylist("__" & nm)
            End If

            ' Ids are separated by colons; an empty ids string yields a single empty id.
            Dim tids() As String = ids.Split(":")
            If HSPI.mmslicense.IsTrial Then
                If tids.Length > 4 Then
                    Array.Resize(tids, 4)
                End If
            End If
            'trial end
            Dim np As Boolean = isPlaying()
            playidx = 0
            vol = itapp.settings.volume
            crossing_pos = 0
            ' The playback state is saved only when this very playlist is playing and one of the
            ' added ids is the current track. In every other case np is cleared, so nothing is
            ' resumed or restarted later.
            If np Then


                found = False
                If itapp.currentPlaylist.name = nm Then
                    For f As Integer = 0 To tids.Length - 1
                        If tids(f) = getCurrentMedia().getItemInfo("TrackingID") Then
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found Then
                    'This playlist contains the current track
                    'pause player
                    setPlayMode("pause")

                    nowplaying_id = getCurrentMedia().getItemInfo("TrackingID")
                    ' playidx holds the playback position inside the current track, not a list
                    ' index; it is reapplied after the track is replayed.
                    playidx = itapp.controls.currentPosition

                    ' crossing_pos is the index of the first entry whose author, album and name
                    ' equal the current media's. It is the fallback start point if the track's
                    ' TrackingID is absent after the rebuild, and it stays 0 if nothing matches.
                    For x As Integer = 0 To itapp.currentPlaylist.count - 1
                        Dim mnew As IWMPMedia = itapp.currentPlaylist.Item(x)
                        Dim mold As IWMPMedia = getCurrentMedia()
                        If mnew.getItemInfo("Author") = mold.getItemInfo("Author") And mnew.getItemInfo("Album") = mold.getItemInfo("Album") And mnew.name = mold.name Then

                            crossing_pos = x
                            Exit For
                        End If
                    Next

                Else
                    np = False
                End If


            End If

            ' Errors from the lookups above are cleared so that the check after appending sees
            ' only failures while filling the buffer, such as an id getSongById cannot resolve or
            ' a failed read of pl.
            Err.Clear()
            'Append songs to end of new playlist
            If spos = 1 Then
                For c As Integer = 0 To tids.Length - 1
                    plbuffer.appendItem(getSongById(tids(c)))
                Next
            Else

                ' Copies old items 0 to spos-2, which is spos-1 items, so the new ids start at
                ' list position spos counted from 1.
                For c As Integer = 0 To spos - 2
                    plbuffer.appendItem(pl.Item(c))
                Next
                For c As Integer = 0 To tids.Length - 1
                    plbuffer.appendItem(getSongById(tids(c)))
                Next
            End If
            ' A track that can't be had leaves the playlist as it was.
            If Err.Number <> 0 Then
                itapp.playlistCollection.remove(plbuffer)
                ' Playback was paused above, so it is resumed before the failure is returned.
                If np Then itapp.controls.play()
                Return "&sendstatus=failure"
            End If

            ' nm is replaced by removing it, creating an empty playlist under the same name and
            ' inserting the buffer's items in order, then dropping the '__' buffer.
            If nonexist = False Then
                removePlaylist(nm)
                Dim newpl As IWMPPlaylist
                newpl = itapp.playlistCollection.newPlaylist(nm)
                For c As Integer = 0 To plbuffer.count - 1
                    newpl.insertItem(c, plbuffer.Item(c))
                Next
                removePlaylist(plbuffer.name)
                If np Then


                    ' The rebuilt list must become current before its items can be played from it.
                    itapp.currentPlaylist = newpl
                    found = False
                    For csong As Integer = 0 To itapp.currentPlaylist.count - 1
                        If itapp.currentPlaylist.Item(csong).getItemInfo("TrackingID") = nowplaying_id Then
                            'This playlist contains the current track
                            itapp.settings.volume = 0
                            ' Volume was set to 0 just before this call, so the start of the track
                            ' is silent until the seek to playidx; the saved volume is restored
                            ' afterwards.
                            itapp.controls.playItem(itapp.currentPlaylist.Item(csong))
                            itapp.controls.currentPosition = playidx
                            itapp.settings.volume = vol
                            found = True
                            Exit For
                        End If
                    Next

                    ' If the resumed track is missing from the new list, playback restarts at the
                    ' matched index instead, or at the first track when the new list is shorter.
                    If found = False Then

                        If crossing_pos <= itapp.currentPlaylist.count - 1 Then
                            itapp.controls.playItem(itapp.currentPlaylist.Item(crossing_pos))
                        Else
                            itapp.controls.playItem(itapp.currentPlaylist.Item(0))
                        End If


                    End If

                End If
            End If


            ' Re-applies the loop and shuffle modes captured on entry.
            itapp.settings.setMode("loop", loop_is_on)
            itapp.settings.setMode("shuffle", shuffle_is_on)
            ' playlistart holds artwork per playlist name. The entry is refreshed or added so that
            ' getPlaylistImages reflects the new contents.
            If playlistart.Contains(nm) Then
                playlistart(nm) = getPlaylistArtwork(nm)
            Else
                playlistart.Add(nm, getPlaylistArtwork(nm))
            End If
            ' Once the new copy is built, success is reported.
            ret = ret & "&sendstatus=success"
            Return ret

        End Function

        ''' <summary>
        ''' Errors are resumed, so success is returned whether or not the removal worked;
        ''' HSPI.createPlaylistEvents runs after the removal.
        ''' </summary>
        Function deletePlaylist(ByVal nm As String) As String
            On Error Resume Next
            Dim ret As String = ""
            removePlaylist(nm)
            HSPI.createPlaylistEvents()

            ret = ret & "&sendstatus=success"
            Return ret
        End Function

        ''' <summary>
        ''' The now-playing playlist is removed, fetched again by name and cleared, so it starts
        ''' empty before the given colon-separated ids are appended in order. An ids of Nothing or
        ''' an empty string compares equal to Nothing here and returns success with the list left
        ''' empty.
        ''' </summary>
        Function playTracks(ByVal ids As String, ByVal ssong As String) As String
            On Error Resume Next
            Dim ret As String = ""
            removePlaylist(HSPI.nowplaying_playlist_name)
            Dim newPlaylist As IWMPPlaylist = getPlaylist(HSPI.nowplaying_playlist_name)
            Dim nowplaying_id As String
            Dim shuffle_is_on As Boolean = itapp.settings.getMode("shuffle")
            newPlaylist.clear()

            If ids = Nothing Then
                Return "&sendstatus=success"
            End If
            Dim media As IWMPMedia
            Dim tids() As String = {"", ""}
            If ids <> Nothing Then
                tids = ids.Split(":")
            End If

            Dim gx As Integer = 0
            nowplaying_id = ""
            For gx = 0 To tids.Length - 1
                media = getSongById(tids(gx))
                newPlaylist.appendItem(media)
            Next
            itapp.currentPlaylist = newPlaylist
            ' With ssong set, the first track with that TrackingID is played; if none matches, no
            ' play call is made at all. Without ssong, play() is called on the new list.
            If ssong <> "" Then


                For found As Integer = 0 To itapp.currentPlaylist.count - 1
                    If itapp.currentPlaylist.Item(found).getItemInfo("TrackingID") = ssong Then
                        itapp.controls.playItem(itapp.currentPlaylist.Item(found))
                        Exit For
                    End If
                Next
            Else
                itapp.controls.play()
            End If
            ' The now-playing artwork entry is refreshed through the Item setter. Loop is then
            ' forced on, while shuffle keeps the value it had on entry.
            playlistart.Item(HSPI.nowplaying_playlist_name) = getPlaylistArtwork(HSPI.nowplaying_playlist_name)
            itapp.settings.setMode("loop", True)
            itapp.settings.setMode("shuffle", shuffle_is_on)
            ret = ret & "&sendstatus=success"
            Return ret
        End Function

        ''' <summary>
        ''' Lists a playlist's tracks as numbered fields, for example
        ''' &amp;track1=...&amp;track1_id=...&amp;track1_artist=...&amp;track1_album=...&amp;track1_time=...,
        ''' followed by &amp;num and the current track. Trial licenses list at most four tracks.
        ''' </summary>
        Function getPlaylistTracks(ByVal plist As String) As String
            Dim ret As String = ""
            Dim ix As Integer = 0
            Dim tnum As Integer = 0
            Dim indx As Integer = 0
            Dim crs_trackfound As Boolean = False
            Dim crs_trackname As String = ""
            Dim crs_trackid As String = ""
            Dim crs_currenttrack As String = ""
            ' The fallback album is a lone quote character rather than empty. If reading the
            ' current media fails, a track with an empty name and album is therefore not taken as
            ' current.
            Dim crs_currentalbum As String = "" & """"
            Try
                crs_currenttrack = itapp.currentMedia.name
                crs_currentalbum = itapp.currentMedia.getItemInfo("Album")
            Catch

            End Try
            Dim aplaylist As IWMPPlaylist = getPlaylist(plist)
            Try

                Dim pcount = 0
                If HSPI.mmslicense.IsTrial Then
                    If aplaylist.count > 4 Then pcount = 4 Else pcount = aplaylist.count
                Else
                    pcount = aplaylist.count
                End If
                'trial end
                For ix = 0 To pcount - 1
                    Try
                        Dim np_nm As String = aplaylist.Item(ix).name
                        Dim np_id = aplaylist.Item(ix).getItemInfo("TrackingID")
                        Dim np_al As String = aplaylist.Item(ix).getItemInfo("Album")
                        Dim np_ar As String = getArtist(aplaylist.Item(ix))
                        Dim np_len As String = Round(aplaylist.Item(ix).duration)
                        ' tnum advances only after name, id, album, artist and duration are read,
                        ' so a track that fails before this point is skipped without a gap in the
                        ' numbering. np_len is the duration rounded, e.g. 215.6 becomes 216.
                        tnum = tnum + 1
                        ret = ret & "&track" & tnum & "=" & encode(np_nm)
                        ret = ret & "&track" & tnum & "_id" & "=" & np_id
                        ret = ret & "&track" & tnum & "_artist" & "=" & encode(np_ar)
                        ret = ret & "&track" & tnum & "_album" & "=" & encode(np_al)
                        ret = ret & "&track" & tnum & "_time" & "=" & encode(np_len)
                        ' The current track is matched by name and album, not by id; with no Exit
                        ' For, the last matching entry is the one reported.
                        If crs_currenttrack = np_nm And crs_currentalbum = np_al Then
                            crs_trackfound = True
                            crs_trackname = np_nm
                            crs_trackid = np_id
                        End If
                    Catch

                    End Try
                Next
            Catch
                ' The num below then counts the tracks listed before the failure.
            End Try
            ret = ret & "&num=" & tnum
            If crs_trackfound Then
                ret = ret & "&currenttrack=" & encode(crs_trackname)
                ret = ret & "&currenttrackid=" & crs_trackid
            Else
                ret = ret & "&currenttrack="
                ret = ret & "&currenttrackid="
            End If
            ret = ret & "&sendstatus=success"
            Return ret

        End Function

        ''' <summary>
        ''' Takes playlist names joined by the delimiter "!@#$%" and returns up to four cached
        ''' artwork paths for each name from playlistart. A cached value is four paths joined by
        ''' ':::::', where 'nothing' marks an empty slot.
        ''' </summary>
        Function getPlaylistImages(ByVal pls As String) As String

            Dim tnum As Integer = 0

            Dim im1 As String = ""
            Dim im2 As String = ""
            Dim im3 As String = ""
            Dim im4 As String = ""
            Dim pls_imgs As String = ""
            Dim unsplit() As String
            Try
                Dim pls_arr() As String
                Try
                    pls_arr = Split(pls, "!@#$%")
                Catch
                    getPlaylistImages = "&num=0" & "&sendstatus=success"
                    Exit Function
                End Try

                'Now we have an array with playlist names
                'Get all artwork for each playlist
                Dim ix As Integer = 0
                ' num is the number of split names and is set before the loop; an empty pls still
                ' splits into one empty name and so gives one entry.
                getPlaylistImages = "&num=" & pls_arr.Length

                For ix = 0 To pls_arr.Length - 1
                    tnum = tnum + 1

                    Try
                        ' A missing or failing lookup leaves pls_imgs empty, and the next step
                        ' expands that to four 'nothing' slots.
                        pls_imgs = playlistart(pls_arr(ix))
                    Catch
                        pls_imgs = ""
                    End Try
                    If pls_imgs = "" Then
                        pls_imgs = "nothing" & ":::::" & "nothing" & ":::::" & "nothing" & ":::::" & "nothing"
                    End If

                    ' A cached value with fewer than four parts makes the unsplit(3) access throw.
                    ' The outer Catch then appends &num=0 after whatever entries were already
                    ' built.
                    unsplit = Split(pls_imgs, ":::::")

                    If unsplit(0) = "nothing" Then unsplit(0) = ""
                    If unsplit(1) = "nothing" Then unsplit(1) = ""

                    If unsplit(2) = "nothing" Then unsplit(2) = ""
                    If unsplit(3) = "nothing" Then unsplit(3) = ""

                    getPlaylistImages = getPlaylistImages & "&list" & tnum & "=" & encode(pls_arr(ix))
                    getPlaylistImages = getPlaylistImages & "&list" & tnum & "_image1" & "=" & encode(unsplit(0))
                    getPlaylistImages = getPlaylistImages & "&list" & tnum & "_image2" & "=" & encode(unsplit(1))
                    getPlaylistImages = getPlaylistImages & "&list" & tnum & "_image3" & "=" & encode(unsplit(2))
                    getPlaylistImages = getPlaylistImages & "&list" & tnum & "_image4" & "=" & encode(unsplit(3))

                Next

                getPlaylistImages = getPlaylistImages & "&sendstatus=success"
            Catch
                getPlaylistImages = getPlaylistImages & "&num=" & "0"

                getPlaylistImages = getPlaylistImages & "&sendstatus=success"
            End Try
        End Function

        ''' <summary>
        ''' Returns the album-art web path for each track of a playlist, numbered from track1.
        ''' Numbering follows the list index, so a track whose lookup throws leaves a gap, and num
        ''' is the playlist's full count either way. If getPlaylist fails, only sendstatus is
        ''' returned.
        ''' </summary>
        Function getImagesForPlaylist(ByVal plist As String) As String
            Dim ret As String = ""
            Dim ix As Integer = 0

            Try
                Dim aplaylist As IWMPPlaylist = getPlaylist(plist)

                For ix = 0 To aplaylist.count - 1
                    Try

                        Dim np_al As String = aplaylist.Item(ix).getItemInfo("Album")
                        Dim np_ar As String = ""
                        np_ar = getArtist(aplaylist.Item(ix))
                        Dim np_im As String = ""
                        np_im = getAlbumImage(np_ar, np_al)

                        ret = ret & "&track" & ix + 1 & "=" & encode(np_im)
                    Catch
                    End Try
                Next
                ret = ret & "&num=" & aplaylist.count

            Catch
            End Try
            ret = ret & "&sendstatus=success"
            Return ret
        End Function


        ''' <summary>
        ''' Returns the web path of a cached album-art JPEG for an artist and album. When the file
        ''' is missing, it is created from a matching library track, and an empty string is returned
        ''' if no track yields art. The file name is filecode of the lowercased unCropName forms of
        ''' artist and album joined together.
        ''' </summary>
        Function getAlbumImage(ByVal art As String, ByVal alb As String) As String
            On Error Resume Next
            Dim retfile As String = ""
            Dim webfile As String
            Dim img As String = filecode(LCase(unCropName(art) & unCropName(alb)))
            Dim fn As String = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/" & img & ".jpg"
            webfile = "/homeface/modules/music/_albumimages/" & img & ".jpg"
            If File.Exists(fn) Then
                retfile = webfile
            Else
                Dim imgCnt As Integer = 0
                Dim tix As Integer = 0
                Dim al2 As String = ""
                Dim ar2 As String = ""
                Dim filename2 As String = ""
                Dim pl As IWMPPlaylist = itapp.mediaCollection.getByAttribute("Album", unCropName(alb))
                ' If the uncropped album finds no media, the addBackName form of the album is
                ' tried instead.
                If pl.count < 1 Then pl = itapp.mediaCollection.getByAttribute("Album", addBackName(alb))
                ' A track matches when its Artist equals art ignoring case, or else when its
                ' WM/AlbumArtist does, and in both cases the album must match too. The first match
                ' with an image path is resized into the file and ends the search. A match without
                ' a path sets retfile to empty and the search goes on.
                For tix = 0 To pl.count - 1

                    ar2 = unCropName(pl.Item(tix).getItemInfo("Artist"))
                    al2 = unCropName(pl.Item(tix).getItemInfo("Album"))

                    If LCase(ar2) = LCase(unCropName(art)) Then
                        If LCase(al2) = LCase(unCropName(alb)) Then
                            filename2 = ""
                            filename2 = getImagePathFromMedia(pl.Item(tix))
                            If filename2 <> "" And Not filename2 Is Nothing Then
                                ' The loaded image is disposed once resizeNextImage has written
                                ' fn, which releases the source file.
                                Dim m As System.Drawing.Image = System.Drawing.Image.FromFile(filename2)
                                resizeNextImage(m, fn)
                                m.Dispose()
                                retfile = webfile
                                Exit For
                            Else
                                retfile = ""
                            End If
                        End If
                    Else
                        ar2 = unCropName(pl.Item(tix).getItemInfo("WM/AlbumArtist"))
                        If LCase(ar2) = LCase(unCropName(art)) Then
                            If LCase(al2) = LCase(unCropName(alb)) Then


                                filename2 = ""
                                filename2 = getImagePathFromMedia(pl.Item(tix))
                                If filename2 <> "" And Not filename2 Is Nothing Then
                                    Dim m As System.Drawing.Image = System.Drawing.Image.FromFile(filename2)
                                    resizeNextImage(m, fn)
                                    m.Dispose()
                                    retfile = webfile
                                    Exit For
                                Else
                                    retfile = ""
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            Return retfile
        End Function
        ''' <summary>
        ''' Finds the media with the given TrackingID by searching audio items first and video items
        ''' only if none matched. It returns the album-art path built the same way as getAlbumImage
        ''' and resizes the track's own art into that file when it is missing. Unknown ids and
        ''' tracks without art give an empty string.
        ''' </summary>
        Function getTrackImage(ByVal id As String) As String
            On Error Resume Next
            Dim retfile As String = ""
            Dim ix As Integer = 0
            Dim img As System.Drawing.Image

            Dim trackIsFound As Boolean = False
            Dim np As IWMPMedia
            Dim rfilename As String = ""
            ix = 0
            rfilename = ""
            trackIsFound = False
            Dim aplaylist As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
            For ix = 0 To aplaylist.count - 1
                If aplaylist.Item(ix).getItemInfo("TrackingID") = id Then
                    np = aplaylist.Item(ix)
                    trackIsFound = True
                    Exit For
                End If
            Next
            If trackIsFound = False Then
                aplaylist = itapp.mediaCollection.getByAttribute("MediaType", "video")
                For ix = 0 To aplaylist.count - 1
                    If aplaylist.Item(ix).getItemInfo("TrackingID") = id Then
                        np = aplaylist.Item(ix)
                        trackIsFound = True
                        Exit For
                    End If
                Next
            End If

            If trackIsFound Then
                Dim np_art, np_alb As String
                Dim filename As String
                Dim webfile As String

                np_art = unCropName(getArtist(np))
                np_alb = unCropName(np.getItemInfo("Album"))
                Dim img2 As String = filecode(LCase(unCropName(np_art) & unCropName(np_alb)))
                filename = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/" & img2 & ".jpg"
                webfile = "/homeface/modules/music/_albumimages/" & img2 & ".jpg"
                ' An existing file is returned as it is, so art that changes later is not picked
                ' up while the file remains.
                If File.Exists(filename) Then
                    retfile = webfile
                Else
                    rfilename = getImagePathFromMedia(np)
                    If rfilename <> "" And Not rfilename Is Nothing Then
                        img = System.Drawing.Image.FromFile(rfilename)

                        resizeNextImage(img, filename)
                        img.Dispose()
                        retfile = webfile
                    Else
                        retfile = ""
                    End If
                End If
            Else
                retfile = ""
            End If

            Return retfile
        End Function

        ''' <summary>
        ''' Finds the track the same way as getTrackImage, but always renders its art with
        ''' resizeCenterscreenImage into the single file infoview.jpg. Nothing is checked first, so
        ''' the file is overwritten on every call and the returned path shows whichever track was
        ''' requested last.
        ''' </summary>
        Function getInfoImage(ByVal id As String) As String
            On Error Resume Next
            Dim retfile As String = ""
            Dim ix As Integer = 0
            Dim img As System.Drawing.Image

            Dim trackIsFound As Boolean = False
            Dim np As IWMPMedia
            Dim rfilename As String = ""
            Dim filename As String = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/" & "infoview.jpg"
            Dim webfile As String = "/homeface/modules/music/_albumimages/" & "infoview.jpg"

            ix = 0
            rfilename = ""
            trackIsFound = False
            Dim aplaylist As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
            For ix = 0 To aplaylist.count - 1
                If aplaylist.Item(ix).getItemInfo("TrackingID") = id Then
                    np = aplaylist.Item(ix)
                    trackIsFound = True
                    Exit For
                End If
            Next
            If trackIsFound = False Then
                aplaylist = itapp.mediaCollection.getByAttribute("MediaType", "video")
                For ix = 0 To aplaylist.count - 1
                    If aplaylist.Item(ix).getItemInfo("TrackingID") = id Then
                        np = aplaylist.Item(ix)
                        trackIsFound = True
                        Exit For
                    End If
                Next
            End If

            If trackIsFound Then
                Dim np_nm As String = ""

                np_nm = np.name
                rfilename = getImagePathFromMedia(np)
                If rfilename <> "" And Not rfilename Is Nothing Then
                    img = System.Drawing.Image.FromFile(rfilename)
                    resizeCenterscreenImage(img, filename)
                    img.Dispose()

                    retfile = webfile
                Else
                    retfile = ""
                End If
            Else
                retfile = ""
            End If

            Return retfile
        End Function


    End Class
End Module
