' Answers a remote player's requests against the iTunes COM application object itapp by listing
' playlists, starting a playlist at a chosen track, setting a track rating and seeking. Each
' method returns an ampersand-joined key=value string whose sendstatus field reports success or
' failure. On Error Resume Next runs in every method, so a failing COM call is skipped and the
' method goes on. setRating also reads trackdb and writes spot_rtng, which are shared with other
' code.
Imports System.Web
Imports iTunesLib
Imports System


Partial Module itunes
    Partial Public Class playerfunctions
#Region "Release 1.0.6.5 Routines"
        ''' <summary>
        ''' While loading is true, the reply carries only sendstatus and libraryloading=true, with
        ''' no num or currentplaylist fields. Otherwise each kept name is added as playlist1,
        ''' playlist2 and so on, and num gives their count. With ptyp "user", only user playlists of
        ''' special kind none or purchased music are kept, apart from ones named "Music Videos" or
        ''' "Library". Any other ptyp keeps every playlist.
        ''' </summary>
        Public Function getPlaylists(ByVal ptyp As String) As String
            On Error Resume Next
            Dim ik As Boolean
            Dim iz As Integer = 0
            Dim cl As Integer = 0
            ik = False
            Dim addplaylist As String = ""
            Dim playlist_array As List(Of String)
            playlist_array = New List(Of String)
            playlist_array.Clear()
            Dim retstring As String = "&sendstatus=success"
            If loading = False Then
                retstring = retstring & "&libraryloading=false"
            Else
                retstring = retstring & "&libraryloading=true"
                getPlaylists = retstring
                Exit Function
            End If
            iz = 0
            If itapp.LibrarySource.Playlists.Count > 0 Then
                For iz = 1 To itapp.LibrarySource.Playlists.Count
                    ik = False
                    addplaylist = itapp.LibrarySource.Playlists.Item(iz).Name
                    ' Names equal to or containing the now-playing playlist name are dropped for
                    ' every ptyp, because ik stays False.
                    If Not addplaylist = HSPI.nowplaying_playlist_name And Not addplaylist.Contains(HSPI.nowplaying_playlist_name) Then
                        If ptyp = "user" Then
                            If itapp.LibrarySource.Playlists.Item(iz).Kind = ITPlaylistKind.ITPlaylistKindUser Then
                                ' CObj makes SpecialKind a late-bound read, because the general
                                ' playlist item does not expose it directly.
                                If CObj(itapp.LibrarySource.Playlists.Item(iz)).SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindPurchasedMusic Then
                                    ik = True
                                ElseIf CObj(itapp.LibrarySource.Playlists.Item(iz)).SpecialKind = ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindNone Then
                                    ik = True
                                End If
                            End If
                            If addplaylist = "Music Videos" Then
                                ik = False
                            ElseIf addplaylist = "Library" Then
                                ik = False
                            End If
                        Else
                            ik = True
                        End If
                    End If
                    If ik = True Then
                        playlist_array.Add(addplaylist)
                    End If
                Next
                ' Sorting comes before numbering, so playlist names "B" and "A" are sent as
                ' playlist1=A and playlist2=B.
                playlist_array.Sort()
                For iz = 0 To playlist_array.Count - 1
                    addplaylist = playlist_array(iz)
                    ' cl starts at 0 and rises once per kept name, so num equals the number of
                    ' playlists sent.
                    cl = cl + 1
                    retstring = retstring & "&playlist" & cl & "=" & misc.encode(addplaylist)
                Next
                retstring = retstring & "&num=" & cl
            Else
                retstring = retstring & "&num=0"
            End If
            ' When the current playlist has no name, currentplaylist is still sent, just empty.
            If itapp.CurrentPlaylist.Name = "" Then
                retstring = retstring & "&currentplaylist="
            Else
                retstring = retstring & "&currentplaylist=" & misc.encode(itapp.CurrentPlaylist.Name)
            End If
            getPlaylists = retstring
            Exit Function
        End Function
        ''' <summary>
        ''' An unknown playlist name returns failure. Otherwise ssong is matched as text against
        ''' each track's database id. The first match plays, and if there is no match, or ssong is
        ''' empty or "undefined", the first track plays. The repeat and shuffle values read before
        ''' the switch are written onto the new current playlist afterwards, so they carry over.
        ''' </summary>
        Public Function startPlaylist(ByVal pl As String, ByVal ssong As String) As String
            On Error Resume Next
            Dim cur_repeat As ITPlaylistRepeatMode
            Dim cur_shuffle As Boolean = itapp.CurrentPlaylist.Shuffle
            cur_repeat = itapp.CurrentPlaylist.SongRepeat
            If itapp.LibrarySource.Playlists.ItemByName(pl) Is Nothing Then Return "&sendstatus=failure"
            If ssong <> "" And ssong <> "undefined" Then
                Dim itp As IITPlaylist
                itp = itapp.LibrarySource.Playlists.ItemByName(pl)
                Dim kh As Integer = 0
                Dim fnd As Boolean = False
                ' Track items are indexed from 1 up to Count here.
                For kh = 1 To itp.Tracks.Count
                    Dim dbid As Integer = itp.Tracks.Item(kh).TrackDatabaseID
                    If dbid.ToString = ssong Then
                        itp.Tracks.Item(kh).Play()
                        fnd = True
                        Exit For
                    End If
                Next
                If fnd = False Then
                    itapp.LibrarySource.Playlists.ItemByName(pl).PlayFirstTrack()
                End If
            Else
                itapp.LibrarySource.Playlists.ItemByName(pl).PlayFirstTrack()
            End If
            itapp.CurrentPlaylist.SongRepeat = cur_repeat
            itapp.CurrentPlaylist.Shuffle = cur_shuffle
            startPlaylist = "&sendstatus=success"
        End Function
        Public Function setRating(ByVal sngid As String, ByVal rt As String) As String
            On Error Resume Next
            ' Ratings arrive on a 1 to 5 scale and are stored on the 0 to 100 track scale, so 4
            ' becomes 80; trackdb maps the song id to the track's index in the library playlist.
            ' The spotlight cache keeps stars, as the rebuild stores them.
            If Not trackdb.Contains(sngid) Or Not IsNumeric(rt) Then Return "&sendstatus=failure"
            ' CInt rounds a fractional rating, so "4.6" becomes 5 and is stored as 100.
            itapp.LibraryPlaylist.Tracks.Item(CInt(trackdb(sngid))).Rating = CInt(rt) * 20
            spot_rtng(sngid.ToString) = CInt(rt)
            setRating = "&sendstatus=success"
        End Function
        Public Function setPlayerPosition(ByVal ps As String) As String
            On Error Resume Next
            If Not IsNumeric(ps) Then Return "&sendstatus=failure"
            ' Playback is resumed after the position is set, so a seek also unpauses the player.
            itapp.PlayerPosition = CInt(ps)
            itapp.Play()
            setPlayerPosition = "&sendstatus=success"
        End Function
        ''' <summary>
        ''' Always returns an empty string, with no sendstatus field.
        ''' </summary>
        Public Function isRunning() As String
            On Error Resume Next
            isRunning = ""
        End Function
#End Region
    End Class
End Module
