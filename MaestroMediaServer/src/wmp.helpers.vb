Partial Module wmp
#Region "wmp player shared functions"
    Partial Public Class playerfunctions

        ' Held by runSpotlight while it rebuilds the now-playing playlist.
        Private thelock As New Object
        ' The play mode runSpotlight restores once a spotlight is queued: sequential and by
        ' playlist order, as the playlist was built.
        Private seqmode As String = "sequential"
        Private orderby As String = "playlist"

        ''' <summary>
        ''' The media with this TrackingID, or Nothing when the collection has none.
        ''' </summary>
        Private Function getSongById(ByVal id As String) As WMPLib.IWMPMedia
            Try
                Dim found As WMPLib.IWMPPlaylist = itapp.mediaCollection.getByAttribute("TrackingID", id)
                If found.count > 0 Then Return found.Item(0)
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' The artist the lists are built from; Author stands in where Artist is empty.
        ''' </summary>
        Private Function getArtist(ByVal media As WMPLib.IWMPMedia) As String
            Try
                Dim artist As String = media.getItemInfo("Artist")
                If artist = "" Then artist = media.getItemInfo("Author")
                Return artist
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' The user playlist with this name, made new when there is none, so it also works right
        ''' after removePlaylist of the same name.
        ''' </summary>
        Private Function getPlaylist(ByVal nm As String) As WMPLib.IWMPPlaylist
            Dim found As WMPLib.IWMPPlaylistArray = itapp.playlistCollection.getByName(nm)
            If found.count > 0 Then Return found.Item(0)
            Return itapp.playlistCollection.newPlaylist(nm)
        End Function

        ''' <summary>
        ''' Removes every user playlist with this name; a name with none removes nothing.
        ''' </summary>
        Private Sub removePlaylist(ByVal nm As String)
            Dim found As WMPLib.IWMPPlaylistArray = itapp.playlistCollection.getByName(nm)
            For i As Integer = found.count - 1 To 0 Step -1
                itapp.playlistCollection.remove(found.Item(i))
            Next
        End Sub

        Private Function getCurrentMedia() As WMPLib.IWMPMedia
            Return itapp.currentMedia
        End Function

        Private Function mediaLoaded() As Boolean
            Try
                Return Not itapp.currentMedia Is Nothing
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The current media's place in the current playlist, counting from 0; -1 when it is not
        ''' in it.
        ''' </summary>
        Private Function getCurrentIndex() As Integer
            Try
                Dim id As String = itapp.currentMedia.getItemInfo("TrackingID")
                For i As Integer = 0 To itapp.currentPlaylist.count - 1
                    If itapp.currentPlaylist.Item(i).getItemInfo("TrackingID") = id Then Return i
                Next
            Catch
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' The album art of the current playlist's item at this place, "" when it has none.
        ''' </summary>
        Private Function getImagePath(ByVal index As Integer) As String
            Try
                Return getImagePathFromMedia(itapp.currentPlaylist.Item(index))
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Windows Media Player keeps album art beside the media: Folder.jpg or AlbumArtSmall.jpg,
        ''' else the first jpg of that folder. "" when there is none.
        ''' </summary>
        Private Function getImagePathFromMedia(ByVal media As WMPLib.IWMPMedia) As String
            Try
                Dim folder As String = IO.Path.GetDirectoryName(media.getItemInfo("sourceURL"))
                For Each nm As String In New String() {"Folder.jpg", "AlbumArtSmall.jpg"}
                    If IO.File.Exists(IO.Path.Combine(folder, nm)) Then Return IO.Path.Combine(folder, nm)
                Next
                Dim jpgs() As String = IO.Directory.GetFiles(folder, "*.jpg")
                If jpgs.Length > 0 Then Return jpgs(0)
            Catch
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' A missing ID gives "other", as in the iTunes player.
        ''' </summary>
        Private Function getTrackType(ByVal id As String) As String
            Try
                Dim typ As String = tracktypes.Item(id)
                If typ = "" Then typ = "other"
                Return typ
            Catch
                Return "other"
            End Try
        End Function

        ''' <summary>
        ''' Records the media's kind under its TrackingID: audio is "music"; video is
        ''' "musicvideo", "movie" or "tv" by its secondary media class, else "other". The first
        ''' kind recorded for an ID is kept.
        ''' </summary>
        Private Sub setTrackType(ByVal media As WMPLib.IWMPMedia, ByRef ttdb As Collections.Hashtable)
            Try
                Dim type As String = "other"
                If media.getItemInfo("MediaType") = "audio" Then
                    type = "music"
                ElseIf media.getItemInfo("MediaType") = "video" Then
                    Select Case media.getItemInfo("WM/MediaClassSecondaryID")
                        Case "{E3E689E2-BA8C-4330-96DF-A0EEEFFA6876}"
                            type = "musicvideo"
                        Case "{A9B87FC9-BD47-4BF0-AC4F-655B89F7D868}"
                            type = "movie"
                        Case "{BA7F258A-62F7-47A9-B21F-4651C42A000E}"
                            type = "tv"
                    End Select
                End If
                ttdb.Add(media.getItemInfo("TrackingID"), type)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' True when the kind recorded for the id is the one wanted.
        ''' </summary>
        Private Function isWantedType(ByVal id As String, ByVal wanted As String) As Boolean
            Return getTrackType(id) = wanted
        End Function

        ''' <summary>
        ''' Points the active lists at one library's set; any other name selects the _all set.
        ''' </summary>
        Public Sub setLibraryType(ByVal typ As String)
            On Error Resume Next
            Select Case typ
                Case "music"
                    artistlist = artistlist_music : artistLetterlist = artistLetterlist_music : albumLetterlist = albumLetterlist_music
                    albumlist = albumlist_music : genrelist = genrelist_music : genreartists = genreartists_music
                Case "musicvideos"
                    artistlist = artistlist_musicvids : artistLetterlist = artistLetterlist_musicvids : albumLetterlist = albumLetterlist_musicvids
                    albumlist = albumlist_musicvids : genrelist = genrelist_musicvids : genreartists = genreartists_musicvids
                Case "movies"
                    artistlist = artistlist_movies : artistLetterlist = artistLetterlist_movies : albumLetterlist = albumLetterlist_movies
                    albumlist = albumlist_movies : genrelist = genrelist_movies : genreartists = genreartists_movies
                Case "tv"
                    artistlist = artistlist_tv : artistLetterlist = artistLetterlist_tv : albumLetterlist = albumLetterlist_tv
                    albumlist = albumlist_tv : genrelist = genrelist_tv : genreartists = genreartists_tv
                Case Else
                    artistlist = artistlist_all : artistLetterlist = artistLetterlist_all : albumLetterlist = albumLetterlist_all
                    albumlist = albumlist_all : genrelist = genrelist_all : genreartists = genreartists_all
            End Select
            librarytype = typ
        End Sub

        ''' <summary>
        ''' An empty librarytype is reported as "all" and selects the _all set.
        ''' </summary>
        Public Function getLibraryType() As String
            If librarytype = "" Then
                setLibraryType("all")
                Return "all"
            End If
            Return librarytype
        End Function

        ''' <summary>
        ''' The kind stored in tracktypes for a library name; anything unrecognised is "all".
        ''' </summary>
        Public Function getListingType(ByVal libtype As String) As String
            Select Case libtype
                Case "music", "tv"
                    Return libtype
                Case "musicvideos"
                    Return "musicvideo"
                Case "movies"
                    Return "movie"
                Case Else
                    Return "all"
            End Select
        End Function

        ''' <summary>
        ''' While loading only "&amp;libraryloading=true"; else the kinds the library holds.
        ''' </summary>
        Public Function getLibraryTypes() As String
            If loading Then Return "&libraryloading=true"
            Return "&libraryloading=false&hasmusic=" & LCase(CStr(hasmusic)) & "&hasmusicvideos=" & LCase(CStr(hasmusicvids)) & _
                "&hasmovies=" & LCase(CStr(hasmovies)) & "&hastv=" & LCase(CStr(hastv)) & "&sendstatus=success"
        End Function

        ''' <summary>
        ''' Brings the player's window to the front when it is running.
        ''' </summary>
        Private Sub FindWindow()
            For Each p As Process In Process.GetProcessesByName("Wmplayer")
                AppActivate(p.Id)
            Next
        End Sub

        ''' <summary>
        ''' "sequential" turns shuffle off, "shuffle" on.
        ''' </summary>
        Private Sub setSequenceMode(ByVal mode As String)
            itapp.settings.setMode("shuffle", mode = "shuffle")
        End Sub

        ''' <summary>
        ''' The only order asked for is "playlist", the playlist's own order, which is kept as it is.
        ''' </summary>
        Private Sub setOrderMode(ByVal attr As String)
        End Sub

    End Class
#End Region
End Module
