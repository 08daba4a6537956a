' Runs a grouped track search over the iTunes library and either reports the matches as a string
' of &name=value pairs or loads them into a fresh now-playing playlist and starts playback. The
' criteria come from groupSpotOptions as groups of ":::::"-separated strings. Criteria inside a
' group are intersected, and each group's result is appended to one combined list. Rating, genre,
' year and BPM criteria read the shared tables spot_rtng, spot_gnr, spot_yr and spot_bpm. Artist,
' album and track criteria call the iTunes library search. Every matched ID is turned back into a
' library track through trackdb before it is listed or queued.
Option Strict Off
Option Explicit On

Partial Module itunes

Partial Public Class playerfunctions


    ''' <summary>
    ''' spl is handed unchanged to groupSpotOptions. imgs adds an album image field to each listing,
    ''' and play picks playback over listing. The returned string always starts with the send status
    ''' and library loading flags. It carries counts and listings only when play is False.
    ''' </summary>
    Function runSpotlight(ByVal spl As String, ByVal imgs As Boolean, ByVal play As Boolean) As String
        ' Under this, any statement that raises, such as a failed cast, a missing key or a
        ' playlist that cannot be found, is skipped and execution goes on with the next line. The
        ' function therefore still returns whatever status string it has built so far.
        On Error Resume Next

        Dim statString As String = ""

        ' Holds the group index during the search and the listing index afterwards.
        Dim test As Integer = Nothing 'Spot Item Counter
        ' cycle1 also does a second job: after the search it counts the unique tracks reported as
        ' num.
        Dim cycle0 As Integer = 0 'Universal Loop Counters
        Dim cycle1 As Integer = 0
        Dim cycle2 As Integer = 0


        ' Holds one composite text key per unique track in the listing branch, used both to drop
        ' repeats and to sort.
        Dim trklst As New List(Of String)
        trklst.Clear()


        statString = statString & "&sendstatus=success"

        ' When loading is True the function stops here, so the result is only the two status
        ' fields, with no search, num or listings.
        If Not loading Then
            statString = statString & "&libraryloading=false"
        Else
            statString = statString & "&libraryloading=true"
            Return statString

        End If

        ' Each element of slts is one group of criterion strings. After the split below, crt(0)
        ' set to "3" negates the criterion. crt(1) picks the field: 1 rating, 2 genre, 3 year, 4
        ' BPM, 5 artist, 6 album, 7 track. crt(2) is the star level, the genre, or the comparison
        ' mode, and crt(3) is the operand.
        Dim slts As List(Of Object) = groupSpotOptions(spl)
        Dim g As String = ""
        Dim s As String = ""
        ' The IDs that still satisfy every criterion of the current group seen so far.
        Dim cats As New List(Of String)
        cats.Clear()
        ' A snapshot of cats taken before each narrowing step, so that cats can be rebuilt from
        ' the survivors.
        Dim empties As New List(Of String)
        empties.Clear()
        ' The combined result across groups. The same ID can appear more than once here if several
        ' groups match it.
        Dim resultplylst As List(Of String) = New List(Of String)
        resultplylst.Clear()

        For test = 0 To slts.Count - 1
            For cycle1 = 0 To slts(test).Count - 1

                ' slts holds its groups as Object, so the cast is needed to index into the List(Of
                ' String). A criterion without its operand reads it as empty.
                Dim crt() As String = Split(CType(slts(test), List(Of String))(cycle1) & ":::::", ":::::")

                ' The first criterion of a group seeds cats from the whole library tables. Each
                ' later criterion only narrows cats, even when it is empty, so the criteria inside
                ' a group are ANDed.
                If cycle1 = 0 Then

                    ' The star threshold n in crt(2) works the same way for each level. Without
                    ' negation a value of n or more is kept, and with negation a value below n or
                    ' an empty value is kept. For example, crt(2)="3" keeps ratings 3, 4 and 5,
                    ' and adding crt(0)="3" keeps 0, 1, 2 and empty instead. The comparisons mix
                    ' strings and numbers on Object values, which Option Strict Off allows as late
                    ' binding. Level "0" does not look at crt(0).
                    If crt(1) = "1" Then 'Rating
                        Dim mydic As DictionaryEntry
                        For Each mydic In spot_rtng
                            If crt(2) = "0" Then 'Not Rated
                                If mydic.Value = "" Or mydic.Value = 0 Then
                                    cats.Add(mydic.Key)
                                End If
                            ElseIf crt(2) = "1" Then '1 Stars
                                If crt(0) = "3" Then
                                    If mydic.Value = 0 Or mydic.Value = "" Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value >= 1 Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            ElseIf crt(2) = "2" Then '2 Stars
                                If crt(0) = "3" Then
                                    If mydic.Value < 2 Or mydic.Value = "" Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value >= 2 Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            ElseIf crt(2) = "3" Then '3 Stars
                                If crt(0) = "3" Then
                                    If mydic.Value < 3 Or mydic.Value = "" Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value >= 3 Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            ElseIf crt(2) = "4" Then  '4 Stars
                                If crt(0) = "3" Then
                                    If mydic.Value < 4 Or mydic.Value = "" Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value >= 4 Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            ElseIf crt(2) = "5" Then '5 Stars
                                If crt(0) = "3" Then
                                    If mydic.Value < 5 Or mydic.Value = "" Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value >= 5 Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "2" Then 'Genre
                        Dim mydic As DictionaryEntry
                        ' Only the criterion is lowercased, so a stored genre value containing
                        ' capitals never equals it. With negation, every entry whose genre differs
                        ' is kept, including entries with an empty genre.
                        For Each mydic In spot_gnr
                            If crt(0) = "3" Then
                                If mydic.Value <> crt(2).ToLower Then
                                    cats.Add(mydic.Key)
                                End If
                            Else
                                If mydic.Value = crt(2).ToLower Then
                                    cats.Add(mydic.Key)
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "3" Then 'Year
                        ' Int truncates the operand, so "1999.9" becomes "1999". It is stored back
                        ' as a string because crt is a String array (0 for an empty operand), and the
                        ' comparisons below are late-bound. The narrowing branch further down uses
                        ' crt(3) without this truncation, through Val.
                        crt(3) = Int(Val(crt(3)))
                        Dim mydic As DictionaryEntry
                        ' Mode "1" without negation keeps years at or below the operand, and any
                        ' other mode keeps years at or above it. Negation turns these into the
                        ' strict opposite. With operand 1999: mode "1" keeps 1999 and earlier, and
                        ' mode "1" with negation keeps only years above 1999.
                        For Each mydic In spot_yr
                            If crt(0) = "3" Then 'Not
                                If crt(2) = "1" Then
                                    If mydic.Value > crt(3) Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value < crt(3) Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            Else
                                If crt(2) = "1" Then 'Is after or equal to...
                                    If mydic.Value <= crt(3) Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value >= crt(3) Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "4" Then  'BPM
                        ' Mode "1" without negation keeps BPM above the operand, and any other
                        ' mode keeps BPM below it. With negation these swap: mode "1" keeps below
                        ' and the other mode keeps above. All four tests are strict, so with
                        ' operand 120 a track at exactly 120 is kept by none of them.
                        crt(3) = Int(Val(crt(3)))
                        Dim mydic As DictionaryEntry
                        For Each mydic In spot_bpm
                            If crt(0) = "3" Then 'Not
                                If crt(2) = "1" Then
                                    If mydic.Value < crt(3) Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value > crt(3) Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            Else
                                If crt(2) = "1" Then 'Less Than
                                    If mydic.Value > crt(3) Then
                                        cats.Add(mydic.Key)
                                    End If
                                Else
                                    If mydic.Value < crt(3) Then
                                        cats.Add(mydic.Key)
                                    End If
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "5" Then 'Artist
                        ' The library search only narrows the candidates. The Contains or Exactly
                        ' test below decides which hits are kept, case-insensitively through
                        ' LCase. A mode other than "1" or "2" keeps nothing, and the negation flag
                        ' in crt(0) plays no part in the artist, album or track branches.
                        Dim mpl As iTunesLib.IITTrackCollection = itapp.LibraryPlaylist.Search(crt(3), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldArtists)
                        Dim artist As String
                        Dim track As iTunesLib.IITFileOrCDTrack
                        ' The track collection is indexed from 1, unlike the lists in this
                        ' function.
                        For cycle2 = 1 To mpl.Count
                            artist = ""
                            track = mpl.Item(cycle2)
                            artist = track.Artist
                            ' A track with no artist is matched on its album artist instead.
                            If artist = "" Then
                                artist = track.AlbumArtist
                            End If

                            If crt(2) = "1" Then 'Contains
                                If LCase(artist).Contains(LCase(crt(3))) Then
                                    ' TrackDatabaseID is stored into a List(Of String), which
                                    ' Option Strict Off converts to text without an explicit cast.
                                    cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                End If
                            ElseIf crt(2) = "2" Then 'Exactly
                                If LCase(artist) = LCase(crt(3)) Then
                                    cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "6" Then 'Album
                        ' Same Contains or Exactly filtering as the artist branch, applied to the
                        ' album title of each search hit.
                        Dim mpl As iTunesLib.IITTrackCollection = itapp.LibraryPlaylist.Search(crt(3), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldAlbums)
                        For cycle2 = 1 To mpl.Count
                            If crt(2) = "1" Then 'Contains
                                If LCase(mpl.Item(cycle2).Album).Contains(LCase(crt(3))) Then
                                    cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                End If
                            ElseIf crt(2) = "2" Then
                                If LCase(mpl.Item(cycle2).Album) = LCase(crt(3)) Then
                                    cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "7" Then 'Track
                        ' Same filtering again, this time applied to the track name of each search
                        ' hit.
                        Dim mpl As iTunesLib.IITTrackCollection = itapp.LibraryPlaylist.Search(crt(3), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
                        For cycle2 = 1 To mpl.Count
                            If crt(2) = "1" Then 'Contains
                                If LCase(mpl.Item(cycle2).Name).Contains(LCase(crt(3))) Then
                                    cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                End If
                            ElseIf crt(2) = "2" Then
                                If LCase(mpl.Item(cycle2).Name) = LCase(crt(3)) Then
                                    cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                End If
                            End If
                        Next
                    End If
                Else
                    ' Copies the current survivors aside and empties cats, so only entries that
                    ' also pass this criterion come back. Once cats is empty, every later
                    ' criterion in the group also finds nothing, and the group adds nothing to the
                    ' result.
                    empties.Clear()
                    For cycle2 = 0 To cats.Count - 1
                        empties.Add(cats(cycle2))
                    Next
                    cats.Clear()
                    If crt(1) = "1" Then 'Rating
                        For cycle2 = 0 To empties.Count - 1
                            If crt(2) = "0" Then 'Not Rated
                                ' Each survivor is looked up by key in the rating table, using the
                                ' same thresholds as in the seeding branch.
                                If spot_rtng(empties(cycle2)) = "" Or spot_rtng(empties(cycle2)) = 0 Then
                                    cats.Add(empties(cycle2))
                                End If
                            ElseIf crt(2) = "1" Then '1 Stars
                                If crt(0) = "3" Then
                                    If spot_rtng(empties(cycle2)) = 0 Or spot_rtng(empties(cycle2)) = "" Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_rtng(empties(cycle2)) >= 1 Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            ElseIf crt(2) = "2" Then '2 Stars
                                If crt(0) = "3" Then
                                    If spot_rtng(empties(cycle2)) < 2 Or spot_rtng(empties(cycle2)) = "" Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_rtng(empties(cycle2)) >= 2 Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            ElseIf crt(2) = "3" Then '3 Stars
                                If crt(0) = "3" Then
                                    If spot_rtng(empties(cycle2)) < 3 Or spot_rtng(empties(cycle2)) = "" Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_rtng(empties(cycle2)) >= 3 Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            ElseIf crt(2) = "4" Then  '4 Stars
                                If crt(0) = "3" Then
                                    If spot_rtng(empties(cycle2)) < 4 Or spot_rtng(empties(cycle2)) = "" Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_rtng(empties(cycle2)) >= 4 Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            ElseIf crt(2) = "5" Then '5 Stars
                                If crt(0) = "3" Then
                                    If spot_rtng(empties(cycle2)) < 5 Or spot_rtng(empties(cycle2)) = "" Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_rtng(empties(cycle2)) >= 5 Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "2" Then 'Genre
                        ' The same one-sided lowercasing applies here as in the seeding genre
                        ' branch.
                        For cycle2 = 0 To empties.Count - 1
                            If crt(0) = "3" Then
                                If spot_gnr(empties(cycle2)) <> crt(2).ToLower Then
                                    cats.Add(empties(cycle2))
                                End If
                            Else
                                If spot_gnr(empties(cycle2)) = crt(2).ToLower Then
                                    cats.Add(empties(cycle2))
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "3" Then 'Year
                        ' The operand here is Val(crt(3)) without Int. With operand "1999.9", a
                        ' year of 1999 passes the at-or-above test when this is the first
                        ' criterion, because the operand becomes 1999 there, but fails it here.
                        For cycle2 = 0 To empties.Count - 1
                            If crt(0) = "3" Then 'Not
                                If crt(2) = "1" Then
                                    If spot_yr(empties(cycle2)) > Val(crt(3)) Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_yr(empties(cycle2)) < Val(crt(3)) Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            Else
                                If crt(2) = "1" Then 'Is after or equal to...
                                    If spot_yr(empties(cycle2)) <= Val(crt(3)) Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_yr(empties(cycle2)) >= Val(crt(3)) Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "4" Then  'BPM
                        ' Uses the same strict tests as the seeding BPM branch, with the operand
                        ' read through Val and not truncated.
                        For cycle2 = 0 To empties.Count - 1
                            If crt(0) = "3" Then 'Not
                                If crt(2) = "1" Then
                                    If spot_bpm(empties(cycle2)) < Val(crt(3)) Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_bpm(empties(cycle2)) > Val(crt(3)) Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            Else
                                If crt(2) = "1" Then 'Less Than
                                    If spot_bpm(empties(cycle2)) > Val(crt(3)) Then
                                        cats.Add(empties(cycle2))
                                    End If
                                Else
                                    If spot_bpm(empties(cycle2)) < Val(crt(3)) Then
                                        cats.Add(empties(cycle2))
                                    End If
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "5" Then 'Artist
                        ' The search is run again and each kept hit is checked against the
                        ' survivors. Because of this, cats ends up in search-result order rather
                        ' than in the order the survivors had before.
                        Dim mpl As iTunesLib.IITTrackCollection = itapp.LibraryPlaylist.Search(crt(3), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldArtists)
                        Dim artist As String
                        Dim track As iTunesLib.IITFileOrCDTrack
                        For cycle2 = 1 To mpl.Count
                            artist = ""
                            track = mpl.Item(cycle2)
                            artist = track.Artist
                            If artist = "" Then
                                artist = track.AlbumArtist
                            End If

                            If crt(2) = "1" Then 'Contains
                                If LCase(artist).Contains(LCase(crt(3))) Then
                                    ' Each kept hit is checked against every survivor. The check
                                    ' compares a string with an Integer ID through implicit
                                    ' conversion. An ID held twice in empties is added twice.
                                    For cycle0 = 0 To empties.Count - 1
                                        If empties(cycle0) = mpl.Item(cycle2).TrackDatabaseID Then
                                            cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                        End If
                                    Next

                                End If
                            ElseIf crt(2) = "2" Then 'Exactly
                                If LCase(artist) = LCase(crt(3)) Then
                                    For cycle0 = 0 To empties.Count - 1
                                        If empties(cycle0) = mpl.Item(cycle2).TrackDatabaseID Then
                                            cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "6" Then 'Album
                        Dim mpl As iTunesLib.IITTrackCollection = itapp.LibraryPlaylist.Search(crt(3), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldAlbums)
                        ' Album narrowing follows the same pattern: search again, keep each hit
                        ' that is both a match and a survivor.
                        For cycle2 = 1 To mpl.Count
                            If crt(2) = "1" Then 'Contains
                                If LCase(mpl.Item(cycle2).Album).Contains(LCase(crt(3))) Then
                                    For cycle0 = 0 To empties.Count - 1
                                        If empties(cycle0) = mpl.Item(cycle2).TrackDatabaseID Then
                                            cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                        End If
                                    Next
                                End If
                            ElseIf crt(2) = "2" Then
                                If LCase(mpl.Item(cycle2).Album) = LCase(crt(3)) Then
                                    For cycle0 = 0 To empties.Count - 1
                                        If empties(cycle0) = mpl.Item(cycle2).TrackDatabaseID Then
                                            cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    ElseIf crt(1) = "7" Then 'Track
                        Dim mpl As iTunesLib.IITTrackCollection = itapp.LibraryPlaylist.Search(crt(3), iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
                        ' Track name narrowing follows the same pattern.
                        For cycle2 = 1 To mpl.Count
                            If crt(2) = "1" Then 'Contains
                                If LCase(mpl.Item(cycle2).Name).Contains(LCase(crt(3))) Then
                                    For cycle0 = 0 To empties.Count - 1
                                        If empties(cycle0) = mpl.Item(cycle2).TrackDatabaseID Then
                                            cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                        End If
                                    Next
                                End If
                            ElseIf crt(2) = "2" Then
                                If LCase(mpl.Item(cycle2).Name) = LCase(crt(3)) Then
                                    For cycle0 = 0 To empties.Count - 1
                                        If empties(cycle0) = mpl.Item(cycle2).TrackDatabaseID Then
                                            cats.Add(mpl.Item(cycle2).TrackDatabaseID)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next


            ' Groups are joined by appending, so a track matched by any group is in the result. A
            ' track matched by two groups appears twice.
            For cycle1 = 0 To cats.Count - 1
                resultplylst.Add(cats(cycle1))
            Next

            ' Both lists are cleared so that the next group starts again from the full tables at
            ' its first criterion.
            cats.Clear()
            empties.Clear()
        Next

        ' cycle1 restarts at zero here because it now counts unique tracks for the num field.
        test = 0
        cycle1 = 0

        If play = False Then

            For test = 0 To resultplylst.Count - 1

                ' Empty IDs are skipped in both branches.
                If resultplylst(test) <> "" Then

                    Dim track As String = ""


                    ' trackdb maps the stored ID to the item index that is used to fetch the track
                    ' from the library playlist.
                    Dim ply As iTunesLib.IITTrack = itapp.LibraryPlaylist.Tracks.Item(trackdb(resultplylst(test)))
                    ' The artist and album artist fields are read through the file-track
                    ' interface, and the conversion is done implicitly by late binding.
                    Dim trkx As iTunesLib.IITFileOrCDTrack = ply

                    track = trkx.Artist
                    If track = "" Then
                        track = trkx.AlbumArtist
                    End If


                    ' The key joins name, artist, album and ID with "!@#$%". Including the ID
                    ' keeps different tracks with the same name apart, while the same track
                    ' matched by two groups is listed and counted only once. For example, ID 42
                    ' found by groups 1 and 2 adds a single entry and raises num by 1.
                    If Not trklst.Contains(ply.Name & "!@#$%" & track & "!@#$%" & ply.Album & "!@#$%" & ply.TrackDatabaseID) Then
                        trklst.Add(ply.Name & "!@#$%" & track & "!@#$%" & ply.Album & "!@#$%" & ply.TrackDatabaseID)
                        cycle1 = cycle1 + 1
                    End If

                End If
            Next

            ' num is the count of unique tracks before any trial cap, so it can be larger than the
            ' number of listings that follow.
            statString = statString & "&num=" & cycle1

            ' The track name comes first in each key, so this orders the listings by name, then
            ' artist, album and ID.
            trklst.Sort()

            Dim smallc As Integer = 0


            ' A trial license caps the listings at four. With 10 unique tracks it sends num=10 but
            ' only listing1 to listing4.
            If HSPI.mmslicense.IsTrial = True Then
                If trklst.Count > 4 Then
                    smallc = 4
                Else
                    smallc = trklst.Count
                End If
            Else
                smallc = trklst.Count
            End If

            For test = 0 To smallc - 1

                ' Splits the key back into azz(0) name, azz(1) artist, azz(2) album and azz(3) ID.
                Dim azz = Split(trklst(test), "!@#$%")
                ' Listings are numbered from 1, and each value passes through encode before it is
                ' added to the string.
                statString = statString & "&listing" & test + 1 & "=" & encode(azz(0))
                statString = statString & "&listing" & test + 1 & "_id=" & encode(azz(3))
                ' The image is looked up by artist and album, not by track ID.
                If imgs = True Then statString = statString & "&listing" & test + 1 & "_image=" & encode(getAlbumImage(azz(1), azz(2)))
            Next

        Else

            ' Each call removes one playlist with the now-playing name, so up to three of them are
            ' cleared. Once none remains, the failing call is skipped under On Error Resume Next.
            itapp.LibrarySource.Playlists.ItemByName(HSPI.nowplaying_playlist_name).Delete()
            itapp.LibrarySource.Playlists.ItemByName(HSPI.nowplaying_playlist_name).Delete()
            itapp.LibrarySource.Playlists.ItemByName(HSPI.nowplaying_playlist_name).Delete()


            ' A new empty playlist is created under the same name to receive the results.
            Dim plst As iTunesLib.IITUserPlaylist = itapp.CreatePlaylist(HSPI.nowplaying_playlist_name)

            ' The tracks are queued unsorted, in group order and then match order, with no
            ' duplicate check. A track matched by two groups is therefore added twice.
            For test = 0 To resultplylst.Count - 1
                If resultplylst(test) <> "" Then
                    plst.AddTrack(itapp.LibraryPlaylist.Tracks.Item(trackdb(resultplylst(test))))
                End If
            Next
            ' Playback starts at the first queued track, which makes this playlist the current
            ' one.
            plst.PlayFirstTrack()


        End If

        ' Runs in both branches. In the listing branch it changes the repeat and shuffle settings
        ' of whatever playlist is current at that time.
        itapp.CurrentPlaylist.SongRepeat = iTunesLib.ITPlaylistRepeatMode.ITPlaylistRepeatModeAll
        itapp.CurrentPlaylist.Shuffle = False

        ' In the play branch the returned string holds only the two status fields.
        Return statString
    End Function

End Class

End Module
