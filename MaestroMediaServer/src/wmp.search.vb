' Runs text searches over the Windows Media Player audio collection and reports the playing track
' and single-track details, each as a string of "&key=value" pairs built from values passed
' through encode. Every function starts with "&sendstatus=success" and the library loading flag.
' While `loading` is true it returns only those two keys. searchLibrary matches the term
' case-insensitively against artist, album title or track name, drops duplicates, sorts and
' numbers listings from 1. getTrackInfo looks a track up by its TrackingID and turns its
' UserRating into a 0–5 value.
Imports DeployLX.Licensing.v3
Imports MRG.Controls.UI
Imports WMPLib
Partial Module wmp
    Partial Public Class playerfunctions
        
        ''' <summary>
        ''' typ picks "artists", "albums", "tracks" or "all"; tm is the search term; imgs adds an
        ''' "_image" key per listing. Any other typ gives only the status keys plus "&amp;num=0".
        ''' </summary>
        Public Function searchLibrary(ByVal typ As String, ByVal tm As String, ByVal imgs As Boolean) As String
            Dim result As String = ""
            ' The query runs before the loading check, so it runs even when the function then
            ' returns early.
            Dim lsitms As WMPLib.IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim lst As New List(Of String)
            ' If reading the loading flag throws, the catch reports libraryloading=false and the
            ' search still runs.
            Try
                result &= "&sendstatus=success"
                If (loading = False) Then
                    result &= "&libraryloading=false"
                Else
                    result &= "&libraryloading=true"
                    ' An early return carries no "num" key, so callers must check libraryloading
                    ' before reading results.
                    Return result
                End If
                lst.Clear()
            Catch
                result &= "&libraryloading=false"
            End Try
            If (typ = "artists") Then
                Try
                    For i = 0 To lsitms.count - 1
                        Dim artist As String = ""
                        artist = getArtist(lsitms.Item(i))
                        ' Lower-casing both sides makes the match case-insensitive, and an empty
                        ' tm matches every artist. The duplicate check is exact, so "Abba" and
                        ' "ABBA" both appear.
                        If (LCase(artist).Contains(LCase(tm)) AndAlso Not lst.Contains(artist)) Then
                            lst.Add(artist)
                            j += 1
                        End If
                    Next
                    ' "num" is written before the listings and equals lst.Count, because j counts
                    ' only names that were added.
                    result &= "&num=" & j
                    ' Listings are numbered in sorted order, not in library order.
                    lst.Sort()
                    For i = 0 To lst.Count - 1
                        result &= "&listing" & i + 1 & "=" & encode(lst(i))
                    Next
                Catch
                    ' An exception appends num=0 after any keys already written, so a partial
                    ' result can hold two num keys.
                    result &= "&num=0"
                End Try
            ElseIf (typ = "albums") Then
                Try
                    ' albumchk holds album titles already taken from items whose WM/PartOfSet is
                    ' 1. Such an album is listed once, under the first artist met. For example,
                    ' disc 1 of "Hits" tagged with artist A and then B gives only "Hits" by A.
                    ' Items with another or no PartOfSet value are kept once per album-and-artist
                    ' pair, so A and B would both appear.
                    Dim albumchk As New List(Of String)
                    For i = 0 To lsitms.count - 1
                        If (LCase(lsitms.item(i).getItemInfo("Album")).Contains(LCase(tm))) Then
                            Dim aar As String = ""
                            aar = getArtist(lsitms.item(i))
                            Dim partofset As Object = lsitms.item(i).getItemInfo("WM/PartOfSet")
                            ' partofset is tested for emptiness and for being numeric before CInt,
                            ' so a non-numeric tag falls through to the pair-based branch.
                            If (partofset <> "" AndAlso IsNumeric(partofset) AndAlso CInt(partofset) = 1) Then
                                If (albumchk.Contains(lsitms.item(i).getItemInfo("Album")) = False) Then
                                    albumchk.Add(lsitms.item(i).getItemInfo("Album"))
                                    ' Joining album and artist with "!@#$%" lets one string list
                                    ' dedupe and sort the pair, album first. The split at output
                                    ' depends on that marker never occurring in the tag values.
                                    If (lst.Contains(lsitms.item(i).getItemInfo("Album") & "!@#$%" & aar) = False) Then
                                        lst.Add(lsitms.item(i).getItemInfo("Album") & "!@#$%" & aar)
                                        j += 1
                                    End If
                                End If
                            Else
                                If (lst.Contains(lsitms.item(i).getItemInfo("Album") & "!@#$%" & aar) = False) Then
                                    lst.Add(lsitms.item(i).getItemInfo("Album") & "!@#$%" & aar)
                                    j += 1
                                End If
                            End If
                        End If
                    Next
                    result &= "&num=" & j
                    lst.Sort()
                    For i = 0 To lst.Count - 1
                        ' After the split, element 0 is the album and element 1 is the artist.
                        Dim listng As Object = Split(lst(i), "!@#$%")
                        result &= "&listing" & i + 1 & "=" & encode(listng(0))
                        result &= "&listing" & i + 1 & "_artist=" & encode(listng(1))
                        If (imgs = True) Then
                            ' getAlbumImage takes the artist first and the album second.
                            result &= "&listing" & i + 1 & "_image=" & encode(getAlbumImage(listng(1), listng(0)))
                        End If
                    Next
                Catch
                    result &= "&num=0"
                End Try
            ElseIf (typ = "tracks") Then
                Try
                    For i = 0 To lsitms.count - 1
                        If (LCase(lsitms.item(i).name).Contains(LCase(tm))) Then
                            Dim aar As String = ""
                            aar = getArtist(lsitms.item(i))
                            ' The key joins name, artist, album, TrackingID and duration. Two
                            ' copies of a track therefore survive only if one of these differs,
                            ' and sorting groups the results by track name.
                            If (lst.Contains(lsitms.item(i).name & "!@#$%" & aar & "!@#$%" & lsitms.item(i).getItemInfo("Album") & "!@#$%" & lsitms.item(i).getItemInfo("TrackingID") & "!@#$%" & lsitms.item(i).duration) = False) Then
                                lst.Add(lsitms.item(i).name & "!@#$%" & aar & "!@#$%" & lsitms.item(i).getItemInfo("Album") & "!@#$%" & lsitms.item(i).getItemInfo("TrackingID") & "!@#$%" & lsitms.item(i).duration)
                                j += 1
                            End If
                        End If
                    Next
                    result &= "&num=" & j
                    lst.Sort()
                    For i = 0 To lst.Count - 1
                        Dim listng As Object = Split(lst(i), "!@#$%")
                        result &= "&listing" & i + 1 & "=" & encode(listng(0))
                        result &= "&listing" & i + 1 & "_artist=" & encode(listng(1))
                        result &= "&listing" & i + 1 & "_album=" & encode(listng(2))
                        result &= "&listing" & i + 1 & "_id=" & encode(listng(3))
                        ' length is the media duration, which Windows Media Player gives in
                        ' seconds, as text.
                        result &= "&listing" & i + 1 & "_length=" & encode(listng(4))
                        If (imgs = True) Then
                            result &= "&listing" & i + 1 & "_image=" & encode(getAlbumImage(listng(1), listng(2)))
                        End If
                    Next
                Catch
                    result &= "&num=0"
                End Try
            ElseIf (typ = "all") Then
                ' "all" runs the artist, album and track searches in turn, each in its own Try, so
                ' a failure drops that section silently. j keeps counting across sections. For
                ' example, 2 artists, 3 albums and 1 song give listings 1–2, 3–5 and 6, and num=6.
                ' Each section is sorted on its own.
                Try
                    For i = 0 To lsitms.count - 1
                        Dim artist As String = ""
                        artist = getArtist(lsitms.Item(i))
                        If (LCase(artist).Contains(LCase(tm)) AndAlso Not lst.Contains(artist)) Then
                            lst.Add(artist)
                        End If
                    Next
                    lst.Sort()
                    For i = 0 To lst.Count - 1
                        j += 1
                        result &= "&listing" & j & "=" & encode(lst(i))
                        result &= "&listing" & j & "_type=artist"
                    Next
                Catch
                End Try
                Try
                    ' A fresh list keeps the artist names from taking part in the album duplicate
                    ' check.
                    lst = New List(Of String)
                    Dim albumchk As New List(Of String)
                    For i = 0 To lsitms.count - 1
                        If (LCase(lsitms.item(i).getItemInfo("Album")).Contains(LCase(tm))) Then
                            Dim aar As String = ""
                            aar = getArtist(lsitms.item(i))
                            Dim partofset As Object = lsitms.item(i).getItemInfo("WM/PartOfSet")
                            If (partofset <> "" AndAlso IsNumeric(partofset) AndAlso CInt(partofset) = 1) Then
                                If (albumchk.Contains(lsitms.item(i).getItemInfo("Album")) = False) Then
                                    albumchk.Add(lsitms.item(i).getItemInfo("Album"))
                                    If (lst.Contains(lsitms.item(i).getItemInfo("Album") & "!@#$%" & aar) = False) Then
                                        lst.Add(lsitms.item(i).getItemInfo("Album") & "!@#$%" & aar)
                                    End If
                                End If
                            Else
                                If (lst.Contains(lsitms.item(i).getItemInfo("Album") & "!@#$%" & aar) = False) Then
                                    lst.Add(lsitms.item(i).getItemInfo("Album") & "!@#$%" & aar)
                                End If
                            End If
                        End If
                    Next
                    lst.Sort()
                    For i = 0 To lst.Count - 1
                        j += 1
                        Dim listng As Object = Split(lst(i), "!@#$%")
                        result &= "&listing" & j & "=" & encode(listng(0))
                        result &= "&listing" & j & "_artist=" & encode(listng(1))
                        If (imgs = True) Then
                            result &= "&listing" & j & "_image=" & encode(getAlbumImage(listng(1), listng(0)))
                        End If
                        ' Unlike the "albums" case, each listing here also carries a _type key so
                        ' the client can tell mixed results apart.
                        result &= "&listing" & j & "_type=album"
                    Next
                Catch
                End Try
                Try
                    lst = New List(Of String)
                    For i = 0 To lsitms.count - 1
                        If (LCase(lsitms.item(i).name).Contains(LCase(tm))) Then
                            Dim aar As String = ""
                            aar = getArtist(lsitms.item(i))
                            If (lst.Contains(lsitms.item(i).name & "!@#$%" & aar & "!@#$%" & lsitms.item(i).getItemInfo("Album") & "!@#$%" & lsitms.item(i).getItemInfo("TrackingID") & "!@#$%" & lsitms.item(i).duration) = False) Then
                                lst.Add(lsitms.item(i).name & "!@#$%" & aar & "!@#$%" & lsitms.item(i).getItemInfo("Album") & "!@#$%" & lsitms.item(i).getItemInfo("TrackingID") & "!@#$%" & lsitms.item(i).duration)
                            End If
                        End If
                    Next
                    lst.Sort()
                    For i = 0 To lst.Count - 1
                        j += 1
                        Dim listng As Object = Split(lst(i), "!@#$%")
                        result &= "&listing" & j & "=" & encode(listng(0))
                        result &= "&listing" & j & "_artist=" & encode(listng(1))
                        result &= "&listing" & j & "_album=" & encode(listng(2))
                        result &= "&listing" & j & "_id=" & encode(listng(3))
                        result &= "&listing" & j & "_length=" & encode(listng(4))
                        If (imgs = True) Then
                            result &= "&listing" & j & "_image=" & encode(getAlbumImage(listng(1), listng(2)))
                        End If
                        ' Songs are tagged "song", not "track", in the _type key.
                        result &= "&listing" & j & "_type=song"
                    Next
                Catch
                End Try
                ' In "all" mode, num comes after the listings and counts every section.
                result &= "&num=" & j
            Else
                result &= "&num=0"
            End If
            Return result
        End Function
        
        Public Function getCurrentTrack() As String
            ' With On Error Resume Next, a statement that throws is skipped. If nothing is
            ' playing, the currenttrack and currenttrackid keys can be left out rather than sent
            ' empty.
            On Error Resume Next
            Dim result As String = ""
            result &= "&sendstatus=success"
            If (loading = False) Then
                result &= "&libraryloading=false"
            Else
                result &= "&libraryloading=true"
                Return result
            End If
            ' The track name is encoded, but the TrackingID on the next line is appended as it is.
            result &= "&currenttrack=" & encode(itapp.currentMedia.name)
            result &= "&currenttrackid=" & itapp.currentMedia.getItemInfo("TrackingID")
            Return result
        End Function
        
        Public Function getTrackInfo(ByVal id As String) As String
            On Error Resume Next
            Dim result As String = ""
            result &= "&sendstatus=success"
            If (loading = False) Then
                result &= "&libraryloading=false"
            Else
                result &= "&libraryloading=true"
                Return result
            End If
            Dim song As WMPLib.IWMPMedia = getSongById(id)
            ' An id that matches no track gets the branch of empty fields.
            If song IsNot Nothing Then
                result &= "&songname=" & encode(song.name)
                Dim art As String = ""
                art = getArtist(song)
                result &= "&songartist=" & encode(art)
                result &= "&songalbum=" & encode(song.getItemInfo("Album"))
                ' The image is looked up by id, not by artist and album as in searchLibrary.
                result &= "&songalbumimage=" & encode(getInfoImage(id))
                result &= "&songtracknumber=" & encode(song.getItemInfo("WM/TrackNumber"))
                ' Math.Round rounds halves to even by default, so 215.5 becomes 216 and 214.5
                ' becomes 214.
                result &= "&songplaytime=" & encode(CStr(Math.Round(song.duration)))
                result &= "&songyear=" & encode(song.getItemInfo("WM/Year"))
                result &= "&songgenre=" & encode(song.getItemInfo("Genre"))
                ' If UserRating is empty or not numeric, CInt throws, the line is skipped and
                ' rating keeps its default of 0, which reports 0.
                Dim rating As Integer = CInt(song.getItemInfo("UserRating"))
                Dim rating_out As Integer = 0
                ' The 0–99 scale maps to bands: 1–12 gives 1, 13–37 gives 2, 38–62 gives 3, 63–86
                ' gives 4 and 87–99 gives 5. For example, 50 gives 3 and 75 gives 4. Values
                ' outside 0–99 give 0.
                If (rating = 0) Then
                    rating_out = 0
                ElseIf (rating >= 1 And rating <= 12) Then
                    rating_out = 1
                ElseIf (rating >= 13 And rating <= 37) Then
                    rating_out = 2
                ElseIf (rating >= 38 And rating <= 62) Then
                    rating_out = 3
                ElseIf (rating >= 63 And rating <= 86) Then
                    rating_out = 4
                ElseIf (rating >= 87 And rating <= 99) Then
                    rating_out = 5
                Else
                    rating_out = 0
                End If
                result &= "&songrating=" & encode(CStr(rating_out))
            Else
                ' The same keys are sent empty, so the client receives the same key set whether or
                ' not the id matched.
                result &= "&songname="
                result &= "&songartist="
                result &= "&songalbum="
                result &= "&songalbumimage="
                result &= "&songtracknumber="
                result &= "&songplaytime="
                result &= "&songyear="
                result &= "&songgenre="
                result &= "&songrating="
            End If
            Return result
        End Function
    End Class
End Module
