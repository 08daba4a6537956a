' Handles player requests that edit a track's tags, read the current track's lyrics and start a
' spotlight, each returning a string of &key=value pairs. Edits and spotlight playback are refused
' with libraryloading=true while the shared loading flag is set. Genre and year edits also update
' the shared genre lists and the spot_gnr and spot_yr maps keyed by TrackingID, which
' saveStaticLists then persists.
Imports System.Web
Imports System.IO

Partial Module wmp

    Partial Public Class playerfunctions

        Public artistlist As List(Of String)

        Public Function setTrackInfo(ByVal id As String, ByVal nm As String, ByVal vl As String) As String

            ' On Error Resume Next skips any failing step, so if the lookup throws, song stays
            ' Nothing and the reply reports failure; an unrecognised nm changes nothing but still
            ' reports success.
            On Error Resume Next
            Dim msg As String = ""
            Dim song As WMPLib.IWMPMedia

            If loading = True Then
                msg &= "&libraryloading=true"
                Return msg
            Else
                msg &= "&libraryloading=false"
            End If

            song = getSongById(id)

            If song IsNot Nothing Then

                If nm = "name" Then
                    song.name = vl
                ElseIf nm = "artist" Then
                    song.setItemInfo("Artist", vl)
                ElseIf nm = "album" Then
                    song.setItemInfo("Album", vl)
                ElseIf nm = "tracknumber" Then
                    song.setItemInfo("WM/TrackNumber", vl)
                ElseIf nm = "year" Then
                    song.setItemInfo("WM/Year", vl)
                    ' Year is stored in spot_yr as given, while genre below is stored lowercased
                    ' in spot_gnr.
                    spot_yr(song.getItemInfo("TrackingID")) = vl

                ElseIf nm = "genre" Then
                    song.setItemInfo("Genre", vl)
                    ' genrelist keeps the given casing, but genreartists is keyed by the
                    ' lowercased genre, so "Rock" and "rock" become two genrelist entries that
                    ' share one artist list.
                    If Not genrelist.Contains(vl) Then
                        genrelist.Add(vl)
                    End If
                    If genreartists.Contains(LCase(vl)) Then
                        Dim lt As List(Of String) = genreartists.Item(LCase(vl))
                        Dim art As String = ""
                        art = getArtist(song)
                        If Not lt.Contains(art) Then
                            lt.Add(art)
                            genreartists(LCase(vl)) = lt
                        End If
                    Else
                        Dim lt As New List(Of String)
                        lt.Clear()
                        Dim art As String = ""
                        art = getArtist(song)
                        lt.Add(art)
                        genreartists(LCase(vl)) = lt
                    End If

                    spot_gnr(song.getItemInfo("TrackingID")) = LCase(vl)

                End If

                msg &= "&sendstatus=success"

            Else
                msg &= "&sendstatus=failure"
            End If

            ' Runs after both success and failure, but not on the early loading return.
            saveStaticLists()

            Return msg

        End Function

        Public Function getLyrics() As String

            On Error Resume Next

            Dim msg As String = ""
            Dim song As WMPLib.IWMPMedia
            Dim sn As String = ""
            Dim sa As String = ""
            Dim sl As String = ""

            ' Without loaded media the fields stay empty and the reply still says success.
            If mediaLoaded() = True Then
                song = getCurrentMedia()
                sn = song.name
                sa = song.getItemInfo("Author")
                sl = song.getItemInfo("WM/Lyrics")
            End If

            msg &= "&sendstatus=success"
            msg &= "&songname=" & misc.encode(sn)
            msg &= "&songartist=" & misc.encode(sa)
            msg &= "&lyrics=" + misc.encode(sl)

            Return msg

        End Function

        Public Function playSpotlight(ByVal spl As String) As String

            On Error Resume Next

            Dim msg As String = ""

            ' This is appended before the loading check, so a refused request still carries
            ' sendstatus=success.
            msg &= "&sendstatus=success"

            If loading = True Then
                msg &= "&libraryloading=true"
                Return msg
            Else
                msg &= "&libraryloading=false"
            End If

            runSpotlight(spl, False, True)

            Return msg

        End Function

    End Class

End Module
