' Builds and applies query-string style replies for a remote player: each public method starts a
' string of "&key=value" pairs, adds fields read from or written to the iTunes library, and
' returns it. Track methods map the caller's id through trackdb to a library index before touching
' iTunes. All of them rely on On Error Resume Next, so a failing call skips that line rather than
' aborting the reply. getTrackInfo, setTrackInfo and playSpotlight return early with only the
' loading flag while the shared loading flag is set.
Imports iTunesLib
Imports System.Net.Mail
Imports System.Web
Imports System.IO
Imports System.IO.Ports
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Collections
Imports System.Timers

Partial Module itunes
    Partial Public Class playerfunctions

        ''' <summary>
        ''' Returns the track's display fields, each passed through encode; a reply that gets past
        ''' the loading check carries the same set of keys.
        ''' </summary>
        Public Function getTrackInfo(ByVal id As String) As String
            On Error Resume Next
            Dim tmpTrack As IITTrack
            Dim resp As String
            resp = ""

            resp = resp & "&sendstatus=success"
            If Not loading Then
                resp = resp & "&libraryloading=false"
            Else
                resp = resp & "&libraryloading=true"
                Return resp
            End If
            ' The caller's id is translated by trackdb into the value Tracks.Item expects, so ids
            ' never index the library directly.
            tmpTrack = itapp.LibraryPlaylist.Tracks.Item(trackdb(id))
            If tmpTrack IsNot Nothing Then
                resp = resp & "&songname=" & encode(tmpTrack.Name)
                Dim tartist As String
                tartist = ""
                ' If the track is not a file or CD track the cast fails and is skipped, so both
                ' artist reads fail and the artist is sent empty.
                Dim tmpFileTrack As IITFileOrCDTrack = tmpTrack
                tartist = tmpFileTrack.Artist
                ' Falls back to the album artist when the track has no artist of its own.
                If tartist = "" Then
                    tartist = tmpFileTrack.AlbumArtist
                End If
                resp = resp & "&songartist=" & encode(tartist)
                resp = resp & "&songalbum=" & encode(tmpTrack.Album)
                resp = resp & "&songalbumimage=" & encode(getInfoImage(id))
                resp = resp & "&songtracknumber=" & encode(tmpTrack.TrackNumber)
                resp = resp & "&songplaytime=" & encode(tmpTrack.Duration)
                resp = resp & "&songyear=" & encode(tmpTrack.Year)
                resp = resp & "&songgenre=" & encode(tmpTrack.Genre)
                ' Converts the 0 to 100 rating into whole stars: a rating of 80 gives 4, 70 gives
                ' 3.
                resp = resp & "&songrating=" & encode(Math.Floor(tmpTrack.Rating / 20))
            Else
                ' Sends every key with an empty value so the reply has the same shape when the
                ' track is not found.
                resp = resp & "&songname="
                resp = resp & "&songartist="
                resp = resp & "&songalbum="
                resp = resp & "&songalbumimage="
                resp = resp & "&songtracknumber="
                resp = resp & "&songplaytime="
                resp = resp & "&songyear="
                resp = resp & "&songgenre="
                resp = resp & "&songrating="
            End If
            Return resp
        End Function

        ''' <summary>
        ''' Writes one field, chosen by nm, to the track, keeping the side lists in step; an
        ''' unrecognised nm changes nothing but still reports success.
        ''' </summary>
        Public Function setTrackInfo(ByVal id As String, ByVal nm As String, ByVal vl As String) As String
            On Error Resume Next
            Dim resp As String
            Dim tmpTrack As IITTrack
            resp = ""
            If Not loading Then
                resp = resp & "&libraryloading=false"
            Else
                resp = resp & "&libraryloading=true"
                Return resp
            End If
            tmpTrack = itapp.LibraryPlaylist.Tracks.Item(trackdb(id))
            If tmpTrack IsNot Nothing Then
                If nm = "name" Then
                    tmpTrack.Name = vl
                ElseIf nm = "artist" Then
                    tmpTrack.Artist = vl
                ElseIf nm = "album" Then
                    Dim tmpFTrack As IITFileOrCDTrack
                    Dim tmpstr As String
                    tmpstr = ""
                    tmpTrack.Album = vl
                ElseIf nm = "tracknumber" Then
                    ' vl is converted implicitly; a non-numeric value raises an error that is
                    ' skipped, leaving the track number as it was.
                    tmpTrack.TrackNumber = vl
                ElseIf nm = "year" Then
                    tmpTrack.Year = vl
                    ' Mirrors the new year into spot_yr, keyed by the track's database ID as text.
                    spot_yr(tmpTrack.TrackDatabaseID.ToString) = vl
                ElseIf nm = "genre" Then
                    tmpTrack.Genre = vl
                    ' genrelist keeps the genre as typed, while genreartists and spot_gnr key it
                    ' in lower case.
                    If Not genrelist.Contains(vl) Then
                        genrelist.Add(vl)
                    End If
                    ' The artist is listed in the form every list holds it.
                    Dim listedArtist As String = LCase(cropName(tmpTrack.Artist))
                    ' Adds the track's artist to the genre's artist list, creating the list the
                    ' first time the genre is seen.
                    If genreartists.Contains(LCase(vl)) Then
                        Dim tmplst As List(Of String)
                        tmplst = genreartists(LCase(vl))
                        If Not tmplst.Contains(listedArtist) Then
                            tmplst.Add(listedArtist)
                            genreartists(LCase(vl)) = tmplst
                        End If
                    Else
                        Dim toadd As New List(Of String)
                        toadd.Clear()
                        toadd.Add(listedArtist)
                        genreartists(LCase(vl)) = toadd
                    End If
                    spot_gnr(tmpTrack.TrackDatabaseID.ToString) = LCase(vl)

                End If
                resp = resp & "&sendstatus=success"
            Else
                resp = resp & "&sendstatus=failure"
            End If
            ' Runs whether or not the track was found, so the lists are saved after every call
            ' that gets past the loading check.
            saveStaticLists()
            Return resp
        End Function

        ''' <summary>
        ''' Returns name, artist and lyrics of the currently playing track, looked up again through
        ''' trackdb by its database ID, without checking the loading flag.
        ''' </summary>
        Public Function getLyrics() As String
            On Error Resume Next
            Dim resp As String
            resp = ""
            Dim sname As String
            Dim sartist As String
            Dim lyrictext As String
            sname = ""
            sartist = ""
            lyrictext = ""
            Dim tracks As IITTrackCollection
            tracks = itapp.LibraryPlaylist.Search(itapp.CurrentTrack.Name, ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
            Dim count As Integer
            count = 0
            Dim curid As String
            curid = ""
            curid = itapp.CurrentTrack.TrackDatabaseID
            ' Only a positive database ID triggers the lookup; otherwise the three fields are sent
            ' empty.
            If curid > 0 Then
                Dim tmpTrack As IITTrack
                tmpTrack = itapp.LibraryPlaylist.Tracks.Item(trackdb(curid))
                sname = tmpTrack.Name
                sartist = tmpTrack.Artist
                lyrictext = tmpTrack.Lyrics
            End If
            resp = resp & "&sendstatus=success"
            resp = resp & "&songname=" & encode(sname)
            resp = resp & "&songartist=" & encode(sartist)
            resp = resp & "&lyrics=" & encode(lyrictext)
            Return resp
        End Function

        ''' <summary>
        ''' Starts the spotlight named by spl once the library has finished loading, replying
        ''' success without waiting on its outcome.
        ''' </summary>
        Public Function playSpotlight(ByVal spl As String) As String
            On Error Resume Next
            Dim resp As String
            resp = ""

            resp = resp & "&sendstatus=success"
            If Not loading Then
                resp = resp & "&libraryloading=false"
            Else
                resp = resp & "&libraryloading=true"
                Return resp
            End If
            runSpotlight(spl, False, True)
            Return resp
        End Function


    End Class
End Module
