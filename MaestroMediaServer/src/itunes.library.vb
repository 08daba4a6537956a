' Builds the reply strings for a media-library browser: letter indexes, artists filtered by first
' character, albums filtered by first character, and the albums and loose tracks belonging to one
' artist. Each function appends "&key=value" pairs to one string, starting with
' "&sendstatus=success" and a "libraryloading" flag, and returns early with only those two pairs
' while the shared loading flag is set. The prebuilt shared lists (artistlist, albumlist and their
' letter lists) supply the names, while the iTunes COM application object `itapp` is searched live
' for track ids, types and images. Every listed value passes through encode before it is appended.
Imports System.Web
Imports DeployLX.Licensing.v3
Imports System.Math
Imports System.Security.Cryptography
Imports iTunesLib
Imports WindowsMediaPlayer

Module itunes

    Partial Public Class playerfunctions

        ''' <summary>
        ''' Returns the letters that have entries for the "artist" or "album" index; any other
        ''' grabtype leaves "foundletters" empty.
        ''' </summary>
        Public Function getLibraryInfo(ByVal grabtype As String) As String

            ' Any runtime error skips the failing statement and carries on, so the function still
            ' returns whatever has been built so far.
            On Error Resume Next

            Dim thelist As String = ""
            Dim x As Integer
            x = 0
            thelist += "&sendstatus=success"
            If loading = False Then
                thelist += "&libraryloading=false"
            Else
                thelist += "&libraryloading=true"
                Return thelist
            End If

            thelist += "&foundletters="

            If grabtype = "artist" Then
                For x = 0 To artistLetterlist.Count - 1
                    ' The first letter is written bare and each later one is prefixed with "!@#$%"
                    ' before encoding, so letters A, B, C give encode("A") & encode("!@#$%B") &
                    ' encode("!@#$%C").
                    If x = 0 Then
                        thelist += encode(artistLetterlist.Item(x))
                    Else
                        thelist += encode("!@#$%" & artistLetterlist.Item(x))
                    End If
                Next
            ElseIf grabtype = "album" Then
                For x = 0 To albumLetterlist.Count - 1
                    If x = 0 Then
                        thelist += encode(albumLetterlist.Item(x))
                    Else
                        thelist += encode("!@#$%" & albumLetterlist.Item(x))
                    End If
                Next
            End If

            Return thelist
        End Function


        ''' <summary>
        ''' Filters the shared artist list by first character ("all", "#" for digits, or one letter)
        ''' and writes a numbered listing with a type; in movie libraries it also attaches a
        ''' matching movie's id and image.
        ''' </summary>
        Public Function getArtists(ByVal letter As String) As String

            On Error Resume Next

            Dim artist As String
            Dim thelist As String = ""
            Dim x As Integer
            Dim d As Integer
            Dim listtype As String

            x = 0
            d = 0
            artist = ""

            Dim listtoreturn As New List(Of String)
            Dim searchartist As String
            Dim libtype As String

            thelist += "&sendstatus=success"
            If loading = False Then
                thelist += "&libraryloading=false"
            Else
                thelist += "&libraryloading=true"
                Return thelist
            End If

            listtoreturn.Clear()
            Dim itsearch As IITTrackCollection
            libtype = getLibraryType()
            ' "all" is matched case-insensitively and keeps every non-empty artist in list order.
            If LCase(letter) = "all" Then
                For x = 0 To artistlist.Count - 1
                    If artistlist.Item(x) <> "" Then
                        listtoreturn.Add(artistlist.Item(x))
                    End If
                Next
            ElseIf letter = "#" Then
                ' The outer loop over digits groups results by leading digit, so ["3 Doors",
                ' "10cc", "Abba"] yields "10cc" then "3 Doors".
                For x = 0 To 9
                    For d = 0 To artistlist.Count - 1
                        artist = artistlist.Item(d)
                        If artist.Substring(0, 1) = x.ToString Then
                            If artist <> "" Then
                                listtoreturn.Add(artist)
                            End If
                        End If
                    Next
                Next
            Else
                For x = 0 To artistlist.Count - 1
                    artist = artistlist.Item(x)
                    ' Only the first character is compared, case-insensitively, so "a" and "A"
                    ' select the same artists.
                    If LCase(artist.Substring(0, 1)) = LCase(letter) Then
                        If artist <> "" Then
                            listtoreturn.Add(artist)
                        End If
                    End If
                Next
            End If
            listtype = getListingType(libtype)
            If listtoreturn.Count > 0 Then
                ' Listing keys are numbered from 1 and match "num", so a client can read listing1
                ' through listingN.
                thelist += "&num=" & listtoreturn.Count
                For x = 0 To listtoreturn.Count - 1
                    thelist += "&listing" & x + 1 & "=" & encode(listtoreturn.Item(x))
                    thelist += "&listing" & x + 1 & "_type=" & encode(listtype)
                    If libtype = "movies" Then
                        searchartist = ""
                        ' The listing name is searched as a song title, and the first hit whose
                        ' type is "movie" supplies the id and image; Exit For stops at that hit,
                        ' and with no movie hit the listing gets no _id or _image keys.
                        itsearch = itapp.LibraryPlaylist.Search(listtoreturn.Item(x), ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
                        For d = 1 To itsearch.Count
                            If getTrackType(itsearch.Item(d).TrackDatabaseID) = "movie" Then
                                thelist += "&listing" & x + 1 & "_id=" & encode(itsearch.Item(d).TrackDatabaseID)
                                thelist += "&listing" & x + 1 & "_image=" & encode(getTrackImage(itsearch.Item(d).TrackDatabaseID))
                                Exit For
                            End If
                        Next
                    End If
                Next
            Else
                thelist += "&num=0"
            End If

            Return thelist

        End Function

        ''' <summary>
        ''' Same letter filtering as getArtists but over albumlist, whose entries hold two parts
        ''' joined by "!@#$%^&amp;*()"; images are looked up only when showimgs is True.
        ''' </summary>
        Public Function getAlbums(ByVal letter As String, ByVal showimgs As Boolean) As String

            On Error Resume Next

            Dim album() As String
            Dim artist As String
            Dim searchartist As String
            Dim thelist As String = ""
            Dim x As Integer
            Dim d As Integer

            x = 0
            d = 0
            searchartist = ""
            artist = ""
            album = Nothing

            Dim listtoreturn As New List(Of String)
            Dim retalbumlist As New List(Of String)
            Dim libtype As String
            Dim listtype As String

            thelist += "&sendstatus=success"
            If loading = False Then
                thelist += "&libraryloading=false"
            Else
                thelist += "&libraryloading=true"
                Return thelist
            End If

            listtoreturn.Clear()
            retalbumlist.Clear()
            If LCase(letter) = "all" Then
                For x = 0 To albumlist.Count - 1
                    If albumlist.Item(x) <> "" Then
                        ' In the "all" case an entry is kept only when its second part is
                        ' non-empty.
                        album = Split(albumlist.Item(x), "!@#$%^&*()")
                        Dim currentAlbum As String = ""
                        currentAlbum = album(1)
                        If currentAlbum <> "" Then
                            listtoreturn.Add(albumlist.Item(x))
                        End If
                    End If
                Next
            ElseIf letter = "#" Then
                For x = 0 To 9
                    For d = 0 To albumlist.Count - 1
                        artist = albumlist.Item(d)
                        If LCase(artist.Substring(0, 1)) = LCase(x.ToString) Then
                            If artist <> "" Then
                                listtoreturn.Add(artist)
                            End If
                        End If
                    Next
                Next
            Else
                For x = 0 To albumlist.Count - 1
                    artist = albumlist.Item(x)
                    If LCase(artist.Substring(0, 1)) = LCase(letter) Then
                        If artist <> "" Then
                            listtoreturn.Add(artist)
                        End If
                    End If
                Next
            End If

            ' The type string comes from the shared librarytype value, and the same string is
            ' written for every listing.
            listtype = getListingType(librarytype)

            If listtoreturn.Count > 0 Then
                thelist += "&num=" & listtoreturn.Count
                For x = 0 To listtoreturn.Count - 1
                    ' The first part becomes the listing text and the second part becomes
                    ' "_artist"; the image lookup receives them in the opposite order, second part
                    ' first.
                    album = Split(listtoreturn.Item(x), "!@#$%^&*()")
                    artist = album(0)
                    searchartist = album(1)
                    thelist += "&listing" & x + 1 & "=" & encode(artist)
                    thelist += "&listing" & x + 1 & "_artist=" & encode(searchartist)
                    thelist += "&listing" & x + 1 & "_type=" & encode(listtype)
                    If showimgs = True Then
                        thelist += "&listing" & x + 1 & "_image=" & encode(getAlbumImage(searchartist, artist))
                    End If
                Next
            Else
                thelist += "&num=0"
            End If

            Return thelist

        End Function

        ''' <summary>
        ''' Collects the distinct albums of one artist from a live artist-field search, turns tracks
        ''' without an album into song entries, adds movies whose title equals the artist text, and
        ''' returns albums sorted before songs.
        ''' </summary>
        Public Function getAlbumsForArtist(ByVal artist As String, ByVal showimgs As Boolean) As String

            On Error Resume Next

            Dim thelist As String = ""
            thelist += "&sendstatus=success"
            Dim albumlist As New List(Of String)
            Dim track As String = ""
            Dim x As Integer = 0
            Dim s As Integer = 0
            Dim album As String = ""
            Dim itsearch As IITTrackCollection
            Dim found As Boolean = False
            albumlist.Clear()
            ' unCropName is applied to the search text here and again to both sides of the
            ' comparison below, so a search hit counts only if its own name also matches.
            itsearch = itapp.LibraryPlaylist.Search(unCropName(artist), ITPlaylistSearchField.ITPlaylistSearchFieldArtists)
            Dim libtype As String = getLibraryType()
            Dim listtype As String = getListingType(libtype)
            For x = 1 To itsearch.Count
                If isWantedType(itsearch.Item(x).TrackDatabaseID, listtype) Then
                    Dim tm As IITFileOrCDTrack = CType(itsearch.Item(x), IITFileOrCDTrack)
                    ' When a track has no Artist, its AlbumArtist is compared instead.
                    track = tm.Artist
                    If track = "" Then
                        track = tm.AlbumArtist
                    End If
                    If LCase(unCropName(track)) = LCase(unCropName(artist)) Then
                        album = itsearch.Item(x).Album
                        found = False
                        ' A linear, case-insensitive scan keeps albums unique, so "Abbey Road" and
                        ' "abbey road" produce a single entry.
                        For s = 0 To albumlist.Count - 1
                            If LCase(albumlist.Item(s)) = LCase(album) Then
                                found = True
                            End If
                        Next
                        If found = False Then
                            If album <> "" Then
                                albumlist.Add(album)
                            Else
                                ' Each track with an empty album becomes its own entry: the
                                ' 15-character marker, the track name, "!@#$%", then its database
                                ' id.
                                albumlist.Add("#####SONG#####:" & itsearch.Item(x).Name & "!@#$%" & itsearch.Item(x).TrackDatabaseID)
                            End If
                        End If
                    End If
                End If
            Next
            ' Only for "all" or "movies" libraries, tracks whose song name equals the artist text
            ' and whose type is "movie" are added as song entries too.
            If libtype = "all" Or libtype = "movies" Then
                itsearch = itapp.LibraryPlaylist.Search(unCropName(artist), ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
                For x = 1 To itsearch.Count
                    If isWantedType(itsearch.Item(x).TrackDatabaseID, "movie") Then
                        track = itsearch.Item(x).Name
                        If LCase(unCropName(track)) = LCase(unCropName(artist)) Then
                            albumlist.Add("#####SONG#####:" & itsearch.Item(x).Name & "!@#$%" & itsearch.Item(x).TrackDatabaseID)
                        End If
                    End If
                Next
            End If
            ' After sorting, entries are split into albums and marker entries and rejoined with
            ' the songs last, so ["Zed", "#####SONG#####:X...", "Abc"] becomes "Abc", "Zed", then
            ' the song.
            albumlist.Sort()
            Dim newlist As New List(Of String)
            Dim sklastlist As New List(Of String)
            newlist.Clear()
            sklastlist.Clear()
            For x = 0 To albumlist.Count - 1
                If albumlist.Item(x).Substring(0, 15) <> "#####SONG#####:" Then
                    newlist.Add(albumlist.Item(x))
                Else
                    sklastlist.Add(albumlist.Item(x))
                End If
            Next
            albumlist = newlist
            For x = 0 To sklastlist.Count - 1
                albumlist.Add(sklastlist.Item(x))
            Next
            thelist += "&num=" & albumlist.Count
            Dim listtype2 As String = getListingType(librarytype)
            For x = 0 To albumlist.Count - 1
                ' The length check keeps Substring(0, 15) from running on album names shorter than
                ' the marker.
                If albumlist.Item(x).Length >= 15 Then
                    If albumlist.Item(x).Substring(0, 15) = "#####SONG#####:" Then
                        ' The text after the marker splits on "!@#$%" into the track name and its
                        ' database id, and the id drives the type and image fields.
                        Dim info As Object = Split(albumlist.Item(x).Substring(15), "!@#$%")
                        thelist += "&listing" & x + 1 & "=#####SONG#####:" & encode(info(0))
                        thelist += "&listing" & x + 1 & "_id=" & encode(info(1))
                        thelist += "&listing" & x + 1 & "_type=" & encode(getTrackType(info(1)))
                        thelist += "&listing" & x + 1 & "_image=" & encode(getTrackImage(info(1)))
                    Else
                        thelist += "&listing" & x + 1 & "=" & encode(albumlist.Item(x))
                        If showimgs = True Then
                            thelist += "&listing" & x + 1 & "_image=" & encode(getAlbumImage(artist, albumlist.Item(x)))
                        End If
                        ' Album entries take their type from the shared librarytype value, whereas
                        ' song entries take theirs from the individual track.
                        thelist += "&listing" & x + 1 & "_type=" & encode(listtype2)
                    End If
                Else
                    thelist += "&listing" & x + 1 & "=" & encode(albumlist.Item(x))
                    If showimgs = True Then
                        thelist += "&listing" & x + 1 & "_image=" & encode(getAlbumImage(artist, albumlist.Item(x)))
                    End If
                    thelist += "&listing" & x + 1 & "_type=" & encode(listtype2)
                End If
            Next
            Return thelist
        End Function

    End Class

End Module
