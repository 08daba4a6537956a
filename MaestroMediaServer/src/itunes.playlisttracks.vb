' Exposes iTunes playlist editing, playback and album-art lookup through the iTunes COM library.
' The listing and editing methods return strings of &key=value fragments ending in a sendstatus
' field, while the image methods return a web URL or an empty string. Track ids from callers are
' keys into trackdb, whose values are indexes into the library playlist's tracks; updatePlaylist,
' playTracks, getTrackImage and getInfoImage all resolve tracks this way. The playlistart cache
' maps playlist names to artwork strings: updatePlaylist and playTracks refresh it, and
' getPlaylistImages reads it. Album images are jpg files under the server's html path, and
' getBaseImage decides whether a track's own artwork or an album search is tried first.
Imports System.IO
Imports System.Net.Sockets
Imports System.Xml.XPath
Imports System.Web


Partial Module itunes

    Partial Public Class playerfunctions


        ''' <summary>
        ''' Writes ids, a list of trackdb keys joined by colons, into the playlist named nm starting
        ''' at 1-based position spos. Tracks before spos are kept, the new ids follow, and
        ''' everything the playlist held from spos on is dropped. Example: old tracks A,B,C,D with
        ''' spos 3 and ids "x:y" give A,B,x,y. The list is built in a separate copy whose name has a
        ''' "__" prefix; a playlist that does not exist yet is created directly under nm.
        ''' </summary>
        Public Function updatePlaylist(ByVal nm As String, ByVal ids As String, ByVal spos As Integer) As String
            ' Any failing COM call is skipped and execution continues with the next line. A track
            ' that can't be added to the new copy ends it with "&sendstatus=failure" before the old
            ' playlist is touched.
            On Error Resume Next
            Dim oldplaylist As iTunesLib.IITUserPlaylist
            Dim tempplaylist As iTunesLib.IITUserPlaylist
            Dim playing As Boolean
            Dim ctrack As String
            Dim ctime As Integer
            Dim cvol As Integer
            Dim songpos As Integer

            Dim t As String = ""
            ' Shuffle and repeat are read before anything changes and written back at the end,
            ' because playback may be restarted on the rebuilt playlist.
            Dim shuffle As Boolean = itapp.CurrentPlaylist.Shuffle
            Dim repeat As iTunesLib.ITPlaylistRepeatMode
            repeat = itapp.CurrentPlaylist.SongRepeat

            Dim nopl As Boolean = False
            ' nopl marks a new playlist: tempplaylist is then the final playlist, and no old one
            ' is deleted or renamed over.
            If itapp.LibrarySource.Playlists.ItemByName(nm) Is Nothing Then
                nopl = True
                tempplaylist = itapp.CreatePlaylist(nm)
            Else
                oldplaylist = CType(itapp.LibrarySource.Playlists.ItemByName(nm), iTunesLib.IITUserPlaylist)
                tempplaylist = itapp.CreatePlaylist("__" & nm)
            End If

            Dim a As Integer
            a = 0

            Dim arr() As String = ids.Split(":")

            ' Trial licences keep at most the first four ids; ReDim Preserve arr(3) keeps indexes
            ' 0 to 3.
            If HSPI.mmslicense.IsTrial Then
                If arr.Length > 4 Then
                    ReDim Preserve arr(3)
                End If
            End If
            playing = isPlaying()
            ctrack = ""
            ctime = 0
            cvol = itapp.SoundVolume
            songpos = 0

            Dim setback As Boolean = False
            ' Playback state is captured only when the playing list is the one being rewritten;
            ' otherwise playing is cleared so nothing is resumed later. The current track is keyed
            ' as artist:album:name, and songpos holds its 1-based index, staying 0 if no row
            ' matches.
            If playing Then
                If itapp.CurrentPlaylist.Name = nm Then
                    setback = True

                End If
                If setback Then

                    setPlayMode("pause")
                    ctrack = itapp.CurrentTrack.Artist & ":" & itapp.CurrentTrack.Album & ":" & itapp.CurrentTrack.Name
                    ctime = itapp.PlayerPosition
                    For a = 1 To itapp.CurrentPlaylist.Tracks.Count
                        Dim trackx As iTunesLib.IITTrack = itapp.CurrentPlaylist.Tracks(a)
                        Dim trackx2 As iTunesLib.IITTrack = itapp.CurrentTrack
                        If trackx.Artist = trackx2.Artist And trackx.Album = trackx2.Album And trackx.Name = trackx2.Name Then
                            songpos = a
                            Exit For
                        End If
                    Next
                Else
                    playing = False
                End If

            End If
            ' Clearing here means the check after the adding loops reacts only to errors raised
            ' while building the new list, not to errors from the earlier reads.
            Err.Clear()
            ' An spos of 1 means the ids replace the whole playlist, so no old tracks are copied.
            If spos = 1 Then
                For a = 0 To arr.Length - 1
                    tempplaylist.AddTrack(itapp.LibraryPlaylist.Tracks(CType(trackdb(arr(a)), Integer)))

                Next
            Else
                ' A new playlist has no old tracks to keep, so only the ids are added, whatever
                ' spos is.
                If nopl Then

                Else
                    For a = 1 To spos - 1
                        tempplaylist.AddTrack(oldplaylist.Tracks(a))
                    Next
                End If

                For a = 0 To arr.Length - 1
                    tempplaylist.AddTrack(itapp.LibraryPlaylist.Tracks(CType(trackdb(arr(a)), Integer)))

                Next
            End If
            ' The partial copy is deleted, and playback paused above is resumed with itapp.Play,
            ' so the user stays where they were.
            If Err.Number <> 0 Then
                tempplaylist.Delete()
                If playing Then itapp.Play()
                Return "&sendstatus=failure"
            End If
            ' Each Delete removes one playlist called nm, so up to three same-named lists are
            ' cleared; calls made after none remain fail and are skipped. Only then does the copy
            ' take the name nm.
            If nopl = False Then
                itapp.LibrarySource.Playlists.ItemByName(nm).Delete()
                itapp.LibrarySource.Playlists.ItemByName(nm).Delete()
                itapp.LibrarySource.Playlists.ItemByName(nm).Delete()


                tempplaylist.Name = nm
                ' Playback resumes on the same track when its artist:album:name key is found.
                ' Volume is muted while the track starts and seeks to ctime, so the jump is
                ' silent, and then the volume is restored.
                If playing Then
                    setback = False
                    For a = 1 To tempplaylist.Tracks.Count
                        Dim temptrackkey As String = tempplaylist.Tracks(a).Artist & ":" & _
tempplaylist.Tracks(a).Album & ":" & _
tempplaylist.Tracks(a).Name
                        If temptrackkey = ctrack Then
                            itapp.SoundVolume = 0
                            tempplaylist.Tracks(a).Play()
                            itapp.PlayerPosition = ctime
                            itapp.SoundVolume = cvol
                            setback = True
                            Exit For
                        End If
                    Next
                    ' If the playing track was not kept, play continues at its old index when that
                    ' index is still inside the list, and otherwise from the first track. Example:
                    ' the 6th track was playing and the new list has 4 tracks, so track 1 plays.
                    If setback = False Then
                        If songpos <= tempplaylist.Tracks.Count Then
                            tempplaylist.Tracks(songpos).Play()
                        Else
                            tempplaylist.PlayFirstTrack()
                        End If

                    End If

                End If
            End If

            itapp.CurrentPlaylist.SongRepeat = repeat
            ' Writing True, False, True makes the final write turn shuffle on from off, rather
            ' than repeating a value it may already hold.
            If shuffle Then
                itapp.CurrentPlaylist.Shuffle = True
                itapp.CurrentPlaylist.Shuffle = False
                itapp.CurrentPlaylist.Shuffle = True
            Else
                itapp.CurrentPlaylist.Shuffle = False

            End If

            ' The artwork entry for nm is replaced or added, so getPlaylistImages reflects the new
            ' contents.
            If playlistart.Contains(nm) Then
                playlistart.Item(nm) = getPlaylistArtwork(nm)
            Else
                playlistart.Add(nm, getPlaylistArtwork(nm))
            End If

            t = t & "&sendstatus=success"
            Return t
        End Function
        ''' <summary>
        ''' Removes up to three playlists named nm and then calls HSPI.createPlaylistEvents.
        ''' Failures are skipped, so success is reported even when no such playlist existed.
        ''' </summary>
        Public Function deletePlaylist(ByVal nm As String) As String
            On Error Resume Next

            Dim t As String = ""

            itapp.LibrarySource.Playlists.ItemByName(nm).Delete()
            itapp.LibrarySource.Playlists.ItemByName(nm).Delete()
            itapp.LibrarySource.Playlists.ItemByName(nm).Delete()


            HSPI.createPlaylistEvents()

            t = t & "&sendstatus=success"

            Return t

        End Function

        ''' <summary>
        ''' Replaces the now-playing playlist with the tracks for ids, a list of trackdb keys joined
        ''' by colons. Playback starts at the track whose TrackDatabaseID equals ssong, or at the
        ''' first track when ssong is empty or not in the list.
        ''' </summary>
        Public Function playTracks(ByVal ids As String, ByVal ssong As String) As String
            On Error Resume Next

            Dim t As String = ""
            Dim songpos As Integer
            Dim tempplaylist As iTunesLib.IITUserPlaylist
            Dim id As String
            ' Shuffle is read before the old now-playing list is deleted, since the current
            ' playlist may be that list.
            Dim shuffle As Boolean = itapp.CurrentPlaylist.Shuffle
            itapp.LibrarySource.Playlists.ItemByName(HSPI.nowplaying_playlist_name).Delete()
            itapp.LibrarySource.Playlists.ItemByName(HSPI.nowplaying_playlist_name).Delete()
            itapp.LibrarySource.Playlists.ItemByName(HSPI.nowplaying_playlist_name).Delete()

            tempplaylist = itapp.CreatePlaylist(HSPI.nowplaying_playlist_name)

            ' In Visual Basic a string compares equal to Nothing when it is empty. An empty or
            ' missing ids therefore leaves a fresh, empty now-playing list and starts nothing.
            If ids = Nothing Then
                t = t & "&sendstatus=success"
                Return t
            End If
            Dim allids As String() = {"", ""}
            If ids <> Nothing Then allids = ids.Split(":")

            songpos = 0
            id = ""

            For songpos = 0 To allids.Length - 1
                tempplaylist.AddTrack(itapp.LibraryPlaylist.Tracks.Item(CType(trackdb.Item(allids(songpos)), Integer)))
            Next

            If ssong <> "" Then
                Dim found As Boolean = False
                ' ssong is compared with TrackDatabaseID in its decimal string form; when there
                ' are duplicates, the first match plays.
                For songpos = 1 To tempplaylist.Tracks.Count
                    Dim idx As Integer = tempplaylist.Tracks(songpos).TrackDatabaseID
                    If idx.ToString = ssong Then
                        tempplaylist.Tracks(songpos).Play()
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then tempplaylist.PlayFirstTrack()
            Else
                tempplaylist.PlayFirstTrack()
            End If


            playlistart(HSPI.nowplaying_playlist_name) = getPlaylistArtwork(HSPI.nowplaying_playlist_name)

            ' These settings are applied to itapp.CurrentPlaylist after playback was started
            ' above, with repeat forced to all and shuffle restored to its earlier value.
            itapp.CurrentPlaylist.SongRepeat = iTunesLib.ITPlaylistRepeatMode.ITPlaylistRepeatModeAll

            itapp.CurrentPlaylist.Shuffle = shuffle


            t = t & "&sendstatus=success"
            Return t
        End Function
        ''' <summary>
        ''' Lists the tracks of playlist plist as numbered fields (name, id, artist, album, time,
        ''' type), followed by &amp;num and the current track's name and id. Trial licences list at
        ''' most four tracks. Example: a three-track list whose second row is playing yields the
        ''' track1 to track3 fields, &amp;num=3, and &amp;currenttrackid set to that row's id.
        ''' </summary>
        Public Function getPlaylistTracks(ByVal plist As String) As String
            On Error Resume Next
            Dim t As String = ""

            Dim i As Integer
            Dim id As String
            Dim num As Integer
            Dim reg As Integer
            Dim clid As String
            Dim clname As String
            Dim name As String
            Dim artist As String
            Dim album As String
            Dim duration As String
            Dim cltrack As String
            Dim clflag As Boolean
            Dim maxnum As Integer
            Dim pl As iTunesLib.IITPlaylist
            i = 0
            num = 0
            reg = 0
            clflag = False
            clid = ""
            clname = ""
            ' The playing track is matched by name and album only, both read once before the loop.
            cltrack = itapp.CurrentTrack.Name
            name = ""
            artist = ""
            duration = ""
            id = ""
            album = ""
            Dim clalbum As String = itapp.CurrentTrack.Album
            pl = itapp.LibrarySource.Playlists.ItemByName(plist)
            maxnum = 0
            If HSPI.mmslicense.IsTrial Then
                If pl.Tracks.Count > 4 Then
                    maxnum = 4
                Else
                    maxnum = pl.Tracks.Count()
                End If
            Else
                maxnum = pl.Tracks.Count()
            End If
            For i = 1 To maxnum
                name = pl.Tracks(i).Name
                artist = pl.Tracks(i).Artist
                ' An empty artist falls back to AlbumArtist, read late-bound through CObj.
                If artist = "" Then artist = CObj(pl.Tracks(i)).AlbumArtist
                album = pl.Tracks(i).Album
                duration = pl.Tracks(i).Duration
                id = pl.Tracks(i).TrackDatabaseID
                num = num + 1
                t = t & "&track" & num & "=" & misc.encode(name)
                t = t & "&track" & num & "_id=" & id
                t = t & "&track" & num & "_artist=" & misc.encode(artist)
                t = t & "&track" & num & "_album=" & misc.encode(album)
                t = t & "&track" & num & "_time=" & misc.encode(duration)
                ' getTrackType receives the TrackDatabaseID, the same id sent in the _id field.
                t = t & "&track" & num & "_type=" & misc.encode(getTrackType(id))


                ' When several rows share the same name and album, the last matching row wins,
                ' because the loop keeps going after a match.
                If cltrack = name And clalbum = album Then
                    'current track
                    clflag = True
                    clname = name
                    clid = id

                End If


            Next

            t = t & "&num=" & num

            ' Empty currenttrack fields are still sent when no row matched, so the keys are always
            ' present.
            If clflag = True Then
                t = t & "&currenttrack=" & misc.encode(clname)
                t = t & "&currenttrackid=" & clid
            Else
                t = t & "&currenttrack="
                t = t & "&currenttrackid="

            End If

            t = t & "&sendstatus=success"
            Return t

        End Function

        ''' <summary>
        ''' Reports cached artwork for several playlists. pls holds names separated by "!@#$%", and
        ''' each name's playlistart entry is split on ":::::" into four image fields, where
        ''' "nothing" means no image. Any exception in the outer block appends &amp;num=0 with a
        ''' success status.
        ''' </summary>
        Public Function getPlaylistImages(ByVal pls As String) As String
            Dim t As String = ""
            Try
                Dim i As Integer
                Dim disp As Integer
                Dim im1 As String
                Dim im2 As String
                Dim im3 As String
                Dim im4 As String
                Dim arts As String
                Dim sts As String

                i = 0
                im1 = ""
                im2 = ""
                im3 = ""
                im4 = ""
                sts = ""
                arts = ""
                Dim list As String()

                Try
                    list = Split(pls, "!@#$%")
                Catch
                    t = t & "&num=0"
                    t = t & "&sendstatus=success"
                    Return t
                End Try

                disp = 0
                ' &num is the count of names after splitting, and the list fields are numbered
                ' from 1 through disp.
                t = t & "&num=" & list.Length()
                For i = 0 To list.Length() - 1

                    disp = disp + 1
                    ' A name with no cache entry, whether the lookup throws or yields an empty
                    ' value, is sent with all four images empty.
                    Try
                        sts = playlistart.Item(list(i))
                    Catch
                        sts = ""
                    End Try

                    If sts = "" Then sts = "nothing" & ":::::nothing" & ":::::nothing" & ":::::nothing"

                    Dim st() As String = Split(sts, ":::::")

                    If st(0) = "nothing" Then st(0) = ""
                    If st(1) = "nothing" Then st(1) = ""
                    If st(2) = "nothing" Then st(2) = ""
                    If st(3) = "nothing" Then st(3) = ""


                    t = t & "&list" & disp & "=" & misc.encode(list(i))
                    t = t & "&list" & disp & "_image1=" & misc.encode(st(0))
                    t = t & "&list" & disp & "_image2=" & misc.encode(st(1))
                    t = t & "&list" & disp & "_image3=" & misc.encode(st(2))
                    t = t & "&list" & disp & "_image4=" & misc.encode(st(3))

                Next

                t = t & "&sendstatus=success"
                Return t
            Catch
                t = t & "&num=0"
                t = t & "&sendstatus=success"
                Return t
            End Try

        End Function
        ''' <summary>
        ''' Sends one image URL per track of plist, numbered from 1 and built through getTrackImage,
        ''' followed by the track count.
        ''' </summary>
        Public Function getImagesForPlaylist(ByVal plist As String) As String

            On Error Resume Next
            Dim t As String = ""

            Dim i As Integer
            Dim id As String
            Dim name As String
            Dim pl As iTunesLib.IITPlaylist
            i = 0
            pl = itapp.LibrarySource.Playlists.ItemByName(plist)
            For i = 1 To pl.Tracks.Count
                name = pl.Tracks(i).Name
                id = pl.Tracks(i).TrackDatabaseID.ToString
                t = t & "&track" & i & "=" & misc.encode(getTrackImage(id))
            Next
            t = t & "&num=" & pl.Tracks.Count
            t = t & "&sendstatus=success"
            Return t

        End Function
        ''' <summary>
        ''' Returns the web URL of the album image for artist art and album alb, generating the file
        ''' only when the jpg is missing. The file name comes from misc.filecode of the lowercased
        ''' artist plus album, the same scheme getTrackImage uses, so both share files. With no
        ''' track id, only the album search can produce an image, and an empty result means none was
        ''' found.
        ''' </summary>
        Public Function getAlbumImage(ByVal art As String, ByVal alb As String) As String
            On Error Resume Next
            Dim t As String = ""
            Dim imagepath As String
            Dim imageurl As String
            Dim uniquename As String = misc.filecode(LCase(art & alb))
            Dim temppath As String = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/_temp/"
            imagepath = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/" & uniquename & ".jpg"
            imageurl = "/homeface/modules/music/_albumimages/" & uniquename & ".jpg"

            If File.Exists(imagepath) Then
                t = imageurl
            Else
                t = getBaseImage(art, alb, "", "next", imagepath, imageurl, False)
            End If

            Return t


        End Function
        ''' <summary>
        ''' Resolves trackid through trackdb to a library track and returns its album image URL,
        ''' building the file when it is absent. An empty artist falls back to AlbumArtist and an
        ''' empty album to the track name, so tracks without an album still get their own file name
        ''' and search term. Generation tries the track's own artwork first, then the album search.
        ''' </summary>
        Public Function getTrackImage(ByVal trackid As String) As String
            On Error Resume Next

            Dim t As String = ""
            Dim art As String
            Dim alb As String

            Dim track As iTunesLib.IITTrack = itapp.LibraryPlaylist.Tracks.Item(CType(trackdb.Item(trackid), Integer))
            ' Assigning to the file-track interface gives access to AlbumArtist.
            Dim filetrack As iTunesLib.IITFileOrCDTrack = track
            art = filetrack.Artist
            If art = "" Then art = filetrack.AlbumArtist
            alb = track.Album
            If alb = "" Then
                alb = track.Name
            End If

            Dim imagepath As String
            Dim imageurl As String
            Dim uniquename As String = misc.filecode(LCase(art & alb))
            Dim temppath As String = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/_temp/"
            imagepath = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/" & uniquename & ".jpg"
            imageurl = "/homeface/modules/music/_albumimages/" & uniquename & ".jpg"

            If File.Exists(imagepath) Then



                t = imageurl

            Else

                t = getBaseImage(art, alb, trackid, "next", imagepath, imageurl, True)

            End If


            Return t
        End Function

        ''' <summary>
        ''' Writes the track's artwork to the single fixed file infoview.jpg with center-screen
        ''' sizing and returns its URL. There is no existence check, so each call regenerates the
        ''' file and overwrites the previous image. Unlike getTrackImage, an empty album is not
        ''' replaced by the track name, so the album-search fallback is skipped.
        ''' </summary>
        Public Function getInfoImage(ByVal trackid As String) As String
            On Error Resume Next
            Dim t As String = ""
            Dim art As String
            Dim alb As String
            Dim temppath As String = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/_temp/"
            Dim imagepath As String = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/infoview.jpg"
            Dim imageurl As String = "/homeface/modules/music/_albumimages/infoview.jpg"

            Dim looptime As Integer = 0

            Dim track As iTunesLib.IITTrack = itapp.LibraryPlaylist.Tracks.Item(CType(trackdb.Item(trackid), Integer))
            Dim filetrack As iTunesLib.IITFileOrCDTrack = track
            art = filetrack.Artist
            If art = "" Then art = filetrack.AlbumArtist
            alb = track.Album

            t = getBaseImage(art, alb, trackid, "center", imagepath, imageurl, True)

            Return t


        End Function
        ''' <summary>
        ''' Chooses the order of the two image sources. With switch False the album search runs
        ''' first, and the id lookup is the fallback only when id is non-empty; with switch True the
        ''' id lookup runs first, and the album search is the fallback only when alb is non-empty.
        ''' An empty string comes back when neither source yields a result.
        ''' </summary>
        Public Function getBaseImage(ByVal art As String, ByVal alb As String, ByVal id As String, ByVal typ As String, ByVal saveto As String, ByVal sendback As String, ByVal switch As Boolean) As String
            Dim bmp As String = ""
            Dim bmp2 As String = ""
            If switch = False Then
                bmp2 = getBaseImageByAlbum(art, alb, id, typ, saveto, sendback)
                If bmp2 <> "" Then
                    bmp = bmp2
                Else
                    If id <> "" Then
                        bmp = getBaseImageById(art, alb, id, typ, saveto, sendback)
                    End If
                End If

            Else ' trackid

                bmp2 = getBaseImageById(art, alb, id, typ, saveto, sendback)
                If bmp2 <> "" Then
                    bmp = bmp2
                Else
                    If alb <> "" Then
                        bmp = getBaseImageByAlbum(art, alb, id, typ, saveto, sendback)
                    End If

                End If

            End If
            Return bmp
        End Function

        ''' <summary>
        ''' Searches the library by album and checks each hit whose artist (or, failing that, album
        ''' artist) and album match art and alb, ignoring case after misc.addBackName. The first
        ''' artwork of such a hit is saved to a temporary file and resized into saveto, and sendback
        ''' is returned. Later matching tracks write saveto again; an empty string means no match
        ''' had artwork.
        ''' </summary>
        Public Function getBaseImageByAlbum(ByVal art As String, ByVal alb As String, ByVal id As String, ByVal typ As String, ByVal saveto As String, ByVal sendback As String)
            Dim t As String = ""
            Dim temppath As String = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/_temp/"

            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim trackart As String = ""
            Dim trackalb As String = ""


            Dim trackcol As iTunesLib.IITTrackCollection
            trackcol = itapp.LibraryPlaylist.Search((misc.addBackName(alb)), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldAlbums)
            If trackcol.Count > 0 Then
                For i = 1 To trackcol.Count
                    Dim ti As iTunesLib.IITFileOrCDTrack = trackcol.Item(i)
                    trackart = misc.addBackName(ti.Artist)
                    trackalb = misc.addBackName(trackcol.Item(i).Album)
                    ' The artist test first uses the track's Artist; only when that differs does
                    ' the Else branch retry with AlbumArtist.
                    If LCase(trackart) = LCase(misc.addBackName(art)) Then
                        If LCase(trackalb) = LCase(misc.addBackName(alb)) Then
                            Dim trac As iTunesLib.IITTrack = trackcol.Item(i)
                            If trac.Artwork.Count > 0 Then

                                For j = 1 To trac.Artwork.Count
                                    Dim format As Object = CType(trac.Artwork.Item(j), iTunesLib.IITArtwork).Format
                                    Dim exten As String = ""
                                    ' Artwork format 1, 2 or 3 picks a jpg, png or bmp extension,
                                    ' and a random number gives each temporary file its own name.
                                    If format > 0 Then
                                        If format = 1 Then
                                            exten = misc.RandomNumber & ".jpg"
                                        ElseIf format = 2 Then
                                            exten = misc.RandomNumber & ".png"
                                        ElseIf format = 3 Then
                                            exten = misc.RandomNumber & ".bmp"
                                        End If
                                    End If

                                    trac.Artwork.Item(j).SaveArtworkToFile(temppath & exten)
                                    Dim bmp2 As Image = Image.FromFile(temppath & exten)
                                    ' A typ of "center" uses the center-screen size; "next" and
                                    ' any other value use the next-track size.
                                    If typ = "next" Then
                                        misc.resizeNextImage(bmp2, saveto)
                                    ElseIf typ = "center" Then
                                        misc.resizeCenterscreenImage(bmp2, saveto)
                                    Else
                                        misc.resizeNextImage(bmp2, saveto)
                                    End If
                                    ' The image is disposed before deletion because Image.FromFile
                                    ' keeps the file locked while the Image is alive.
                                    bmp2.Dispose()
                                    File.Delete(temppath & exten)
                                    t = sendback
                                    ' Only the first artwork of each matching track is used.
                                    Exit For
                                Next
                            End If

                        End If


                    Else

                        ' Same save-and-resize steps as above, reached only when the track's
                        ' Artist did not match art.
                        trackart = misc.addBackName(ti.AlbumArtist)

                        If LCase(trackart) = LCase(misc.addBackName(art)) Then
                            If LCase(trackalb) = LCase(misc.addBackName(alb)) Then
                                Dim trac As iTunesLib.IITTrack = trackcol.Item(i)
                                If trac.Artwork.Count > 0 Then

                                    For j = 1 To trac.Artwork.Count
                                        Dim format As Object = CType(trac.Artwork.Item(j), iTunesLib.IITArtwork).Format
                                        Dim exten As String = ""
                                        If format > 0 Then
                                            If format = 1 Then
                                                exten = misc.RandomNumber & ".jpg"
                                            ElseIf format = 2 Then
                                                exten = misc.RandomNumber & ".png"
                                            ElseIf format = 3 Then
                                                exten = misc.RandomNumber & ".bmp"
                                            End If
                                        End If

                                        trac.Artwork.Item(j).SaveArtworkToFile(temppath & exten)
                                        Dim bmp2 As Image = Image.FromFile(temppath & exten)
                                        If typ = "next" Then
                                            misc.resizeNextImage(bmp2, saveto)
                                        ElseIf typ = "center" Then
                                            misc.resizeCenterscreenImage(bmp2, saveto)
                                        Else
                                            misc.resizeNextImage(bmp2, saveto)
                                        End If
                                        bmp2.Dispose()
                                        File.Delete(temppath & exten)
                                        t = sendback
                                        Exit For
                                    Next
                                End If
                            End If
                        End If
                    End If

                Next
            End If


            Return t
        End Function

    End Class

End Module
