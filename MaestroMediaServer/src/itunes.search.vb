' Answers remote-control requests by searching the iTunes library through the COM object itapp and
' returning the result as a string of &key=value pairs, with values passed through encode.
' searchLibrary runs an artist, album or visible-field search. It keeps only tracks whose
' getTrackType string contains "music", removes duplicates, sorts the entries and numbers them
' listing1, listing2 and so on. getCurrentTrack reports the playing track's name and database ID.
' Both methods first check the shared loading flag and return early with libraryloading=true while
' it is set, so a caller gets no data until loading is False.
Imports iTunesLib
Partial Module itunes
    Partial Public Class playerfunctions

        ''' <summary>
        ''' typ picks the mode ("artists", "albums", "tracks" or "all"), tm is the search text, and
        ''' imgs adds an _image key per album or track; any other typ yields only num=0.
        ''' </summary>
        Function searchLibrary(ByVal typ As String, ByVal tm As String, ByVal imgs As Boolean) As String
            Dim count As Integer = 0
            Dim num As Integer = 0
            Dim values As New List(Of String)
            Dim plist As iTunesLib.IITTrackCollection
            Dim output As String = ""
            ' If the status check throws, the Catch still reports libraryloading=false and the
            ' search goes ahead.
            Try
                output &= "&sendstatus=success"
                If loading = False Then
                    output &= "&libraryloading=false"
                Else
                    output &= "&libraryloading=true"
                    ' The early return carries no num key, so clients must test libraryloading
                    ' before reading num.
                    Return output
                End If
                values.Clear()
            Catch
                output &= "&libraryloading=false"
            End Try

            If typ = "artists" Then
                Try
                    ' Any exception in this branch, whether from the search itself or a track
                    ' inside the loop, jumps to the Catch, and the response then holds num=0 and
                    ' no listings.
                    plist = itapp.LibraryPlaylist.Search(tm, ITPlaylistSearchField.ITPlaylistSearchFieldArtists)
                    ' iTunes COM collections are 1-based, so the loop runs from 1 to Count
                    ' inclusive.
                    For count = 1 To plist.Count
                        If Me.getTrackType(plist.Item(count).TrackDatabaseID).Contains("music") = True Then
                            Dim val As String = ""
                            ' Each kept track is converted to IITFileOrCDTrack because that
                            ' interface exposes AlbumArtist and Compilation.
                            Dim ltrack As IITFileOrCDTrack = plist.Item(count)
                            val = ltrack.Artist
                            ' An empty Artist falls back to AlbumArtist, so a track with only an
                            ' album artist is still listed under that name.
                            If val = "" Then
                                val = ltrack.AlbumArtist
                            End If
                            If val <> "" Then
                                ' List.Contains compares strings exactly, so "Abba" and "ABBA"
                                ' become two separate listings.
                                If values.Contains(val) = False Then
                                    values.Add(val)
                                    num += 1
                                End If
                            End If
                        End If
                    Next
                    ' num is raised once per added entry, so it equals values.Count; it is written
                    ' before the listings that it counts.
                    output &= "&num=" & num
                    values.Sort()
                    For count = 0 To values.Count - 1
                        ' Listing keys are 1-based, so values(0) is sent as listing1.
                        output &= "&listing" & CStr(count + 1) & "=" & encode(values(count))
                    Next
                Catch
                    output &= "&num=0"
                End Try
            ElseIf typ = "albums" Then
                Try
                    ' albs records compilation album titles already taken, so a compilation is
                    ' listed once under the artist of its first matching track. For example,
                    ' "Hits" with tracks by A and B gives one entry, "Hits" by A. A regular album
                    ' is keyed by title plus artist, so the same title by two artists gives two
                    ' entries.
                    Dim albs As New List(Of String)
                    plist = itapp.LibraryPlaylist.Search(tm, ITPlaylistSearchField.ITPlaylistSearchFieldAlbums)
                    For count = 1 To plist.Count
                        If Me.getTrackType(plist.Item(count).TrackDatabaseID).Contains("music") = True Then
                            If plist.Item(count).Album <> "" Then
                                Dim val As String = ""
                                Dim ltrack As IITFileOrCDTrack = plist.Item(count)
                                val = ltrack.Artist
                                If val = "" Then
                                    val = ltrack.AlbumArtist
                                End If
                                If ltrack.Compilation = True Then
                                    If albs.Contains(plist.Item(count).Album) = False Then
                                        albs.Add(plist.Item(count).Album)
                                        ' Album and artist are packed into one string with the
                                        ' "!@#$%" separator so that one list can both deduplicate
                                        ' and sort the pair.
                                        If values.Contains(plist.Item(count).Album & "!@#$%" & val) = False Then
                                            values.Add(plist.Item(count).Album & "!@#$%" & val)
                                            num += 1
                                        End If
                                    End If
                                Else
                                    If values.Contains(plist.Item(count).Album & "!@#$%" & val) = False Then
                                        values.Add(plist.Item(count).Album & "!@#$%" & val)
                                        num += 1
                                    End If
                                End If
                            End If
                        End If
                    Next
                    output &= "&num=" & num
                    ' The album title leads the packed string, so sorting orders entries by album
                    ' first and by artist within the same album.
                    values.Sort()
                    For count = 0 To values.Count - 1
                        ' After the split, sval(0) is the album and sval(1) the artist.
                        Dim sval = Split(values(count), "!@#$%")
                        output &= "&listing" & CStr(count + 1) & "=" & encode(sval(0))
                        output &= "&listing" & CStr(count + 1) & "_artist=" & encode(sval(1))
                        If imgs = True Then
                            ' getAlbumImage takes the artist first and the album second, the
                            ' reverse of the packed order.
                            output &= "&listing" & CStr(count + 1) & "_image=" & encode(getAlbumImage(sval(1), sval(0)))
                        End If
                    Next
                Catch
                    output &= "&num=0"
                End Try
            ElseIf typ = "tracks" Then
                Try
                    ' The visible-field search matches tm against any visible field, so a track
                    ' can match on its name, artist or album.
                    plist = itapp.LibraryPlaylist.Search(tm, ITPlaylistSearchField.ITPlaylistSearchFieldVisible)
                    For count = 1 To plist.Count
                        If Me.getTrackType(plist.Item(count).TrackDatabaseID).Contains("music") = True Then
                            If plist.Item(count).Name <> "" Then
                                Dim val As String = ""
                                Dim ltrack As IITFileOrCDTrack = plist.Item(count)
                                val = ltrack.Artist
                                If val = "" Then
                                    val = ltrack.AlbumArtist
                                End If
                                ' The key includes TrackDatabaseID, so two tracks with the same
                                ' name, artist and album still stay separate; only the same track
                                ' appearing twice is merged. The name comes first, so the sort
                                ' orders tracks by title.
                                If values.Contains(plist.Item(count).Name & "!@#$%" & val & "!@#$%" & plist.Item(count).Album & "!@#$%" & plist.Item(count).TrackDatabaseID & "!@#$%" & plist.Item(count).Duration) = False Then
                                    values.Add(plist.Item(count).Name & "!@#$%" & val & "!@#$%" & plist.Item(count).Album & "!@#$%" & plist.Item(count).TrackDatabaseID & "!@#$%" & plist.Item(count).Duration)
                                    num += 1
                                End If
                            End If
                        End If
                    Next
                    output &= "&num=" & num
                    values.Sort()
                    For count = 0 To values.Count - 1
                        ' The five parts are name, artist, album, database ID and duration, in
                        ' that order.
                        Dim sval = Split(values(count), "!@#$%")
                        output &= "&listing" & CStr(count + 1) & "=" & encode(sval(0))
                        output &= "&listing" & CStr(count + 1) & "_artist=" & encode(sval(1))
                        output &= "&listing" & CStr(count + 1) & "_album=" & encode(sval(2))
                        output &= "&listing" & CStr(count + 1) & "_id=" & encode(sval(3))
                        output &= "&listing" & CStr(count + 1) & "_length=" & encode(sval(4))
                        If imgs = True Then
                            ' The image lookup uses the track's artist and album, so all tracks
                            ' from one album share an image.
                            output &= "&listing" & CStr(count + 1) & "_image=" & encode(getAlbumImage(sval(1), sval(2)))
                        End If
                    Next
                Catch
                    output &= "&num=0"
                End Try
            ElseIf typ = "all" Then
                ' The three passes (artists, then albums, then tracks) share num, so listing
                ' numbers run on across them. For example, 2 artists, 3 albums and 4 tracks give
                ' listing1–2, listing3–5 and listing6–9, with num=9.
                Try
                    plist = itapp.LibraryPlaylist.Search(tm, ITPlaylistSearchField.ITPlaylistSearchFieldArtists)
                    For count = 1 To plist.Count
                        If Me.getTrackType(plist.Item(count).TrackDatabaseID).Contains("music") = True Then
                            Dim val As String = ""
                            Dim ltrack As IITFileOrCDTrack = plist.Item(count)
                            val = ltrack.Artist
                            If val = "" Then
                                val = ltrack.AlbumArtist
                            End If
                            If val <> "" Then
                                If values.Contains(val) = False Then
                                    values.Add(val)
                                End If
                            End If
                        End If
                    Next
                    values.Sort()
                    For count = 0 To values.Count - 1
                        num += 1
                        output &= "&listing" & CStr(num) & "=" & encode(values(count))
                        output &= "&listing" & CStr(num) & "_type=artist"
                    Next
                Catch
                End Try
                Try
                    ' A fresh list keeps artist names from the first pass out of the album keys.
                    values = New List(Of String)
                    Dim albs As New List(Of String)
                    plist = itapp.LibraryPlaylist.Search(tm, ITPlaylistSearchField.ITPlaylistSearchFieldAlbums)
                    For count = 1 To plist.Count
                        If Me.getTrackType(plist.Item(count).TrackDatabaseID).Contains("music") = True Then
                            If plist.Item(count).Album <> "" Then
                                Dim val As String = ""
                                Dim ltrack As IITFileOrCDTrack = plist.Item(count)
                                val = ltrack.Artist
                                If val = "" Then
                                    val = ltrack.AlbumArtist
                                End If
                                If ltrack.Compilation = True Then
                                    If albs.Contains(plist.Item(count).Album) = False Then
                                        albs.Add(plist.Item(count).Album)
                                        If values.Contains(plist.Item(count).Album & "!@#$%" & val) = False Then
                                            values.Add(plist.Item(count).Album & "!@#$%" & val)
                                        End If
                                    End If
                                Else
                                    If values.Contains(plist.Item(count).Album & "!@#$%" & val) = False Then
                                        values.Add(plist.Item(count).Album & "!@#$%" & val)
                                    End If
                                End If
                            End If
                        End If
                    Next
                    values.Sort()
                    ' Each entry is tagged with _type so the client can tell the three kinds apart
                    ' in one numbered sequence.
                    For count = 0 To values.Count - 1
                        num += 1
                        Dim sval = Split(values(count), "!@#$%")
                        output &= "&listing" & CStr(num) & "=" & encode(sval(0))
                        output &= "&listing" & CStr(num) & "_artist=" & encode(sval(1))
                        If imgs = True Then
                            output &= "&listing" & CStr(num) & "_image=" & encode(getAlbumImage(sval(1), sval(0)))
                        End If
                        output &= "&listing" & CStr(num) & "_type=album"
                    Next
                Catch
                End Try
                Try
                    values = New List(Of String)
                    plist = itapp.LibraryPlaylist.Search(tm, ITPlaylistSearchField.ITPlaylistSearchFieldVisible)
                    For count = 1 To plist.Count
                        If Me.getTrackType(plist.Item(count).TrackDatabaseID).Contains("music") = True Then
                            If plist.Item(count).Name <> "" Then
                                Dim val As String = ""
                                Dim ltrack As IITFileOrCDTrack = plist.Item(count)
                                val = ltrack.Artist
                                If val = "" Then
                                    val = ltrack.AlbumArtist
                                End If
                                If values.Contains(plist.Item(count).Name & "!@#$%" & val & "!@#$%" & plist.Item(count).Album & "!@#$%" & plist.Item(count).TrackDatabaseID & "!@#$%" & plist.Item(count).Duration) = False Then
                                    values.Add(plist.Item(count).Name & "!@#$%" & val & "!@#$%" & plist.Item(count).Album & "!@#$%" & plist.Item(count).TrackDatabaseID & "!@#$%" & plist.Item(count).Duration)
                                End If
                            End If
                        End If
                    Next
                    values.Sort()
                    For count = 0 To values.Count - 1
                        num += 1
                        Dim sval = Split(values(count), "!@#$%")
                        output &= "&listing" & CStr(num) & "=" & encode(sval(0))
                        output &= "&listing" & CStr(num) & "_artist=" & encode(sval(1))
                        output &= "&listing" & CStr(num) & "_album=" & encode(sval(2))
                        output &= "&listing" & CStr(num) & "_id=" & encode(sval(3))
                        output &= "&listing" & CStr(num) & "_length=" & encode(sval(4))
                        If imgs = True Then
                            output &= "&listing" & CStr(num) & "_image=" & encode(getAlbumImage(sval(1), sval(2)))
                        End If
                        ' Unlike the albums and artists passes, tracks carry whatever getTrackType
                        ' returns for their database ID instead of a fixed type.
                        output &= "&listing" & CStr(num) & "_type=" & encode(getTrackType(sval(3)))
                    Next
                Catch
                End Try
                ' In "all" mode num is appended after every listing, not before them as in the
                ' single-type modes.
                output &= "&num=" & num
            Else
                ' An unrecognised typ still returns the status keys plus num=0.
                output &= "&num=0"
            End If
            Return output
        End Function
        ''' <summary>
        ''' Returns the name and database ID of the track iTunes reports as current.
        ''' </summary>
        Function getCurrentTrack() As String
            ' With On Error Resume Next, a failing statement is skipped. If there is no current
            ' track, tname and tid stay "" and the response still carries empty currenttrack and
            ' currenttrackid keys.
            On Error Resume Next
            Dim output As String = ""

            output &= "&sendstatus=success"
            If loading = False Then
                output &= "&libraryloading=false"
            Else
                ' While loading, the response stops here without any track keys, matching
                ' searchLibrary.
                output &= "&libraryloading=true"
                Return output
            End If
            Dim tname As String = ""
            Dim tid As String = ""
            Dim x As Integer = 0

            tname = itapp.CurrentTrack.Name
            tid = itapp.CurrentTrack.TrackDatabaseID
            output &= "&currenttrack=" & encode(tname)
            ' The ID is appended without encode, unlike the name.
            output &= "&currenttrackid=" & tid
            Return output
        End Function
    End Class
End Module
