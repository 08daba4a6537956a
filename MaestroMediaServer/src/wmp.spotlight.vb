' Runs a saved search over the media library and either returns a URL-style reply that lists the
' matching tracks, or replaces the now-playing playlist with them and starts playback.
' groupSpotOptions splits the search text into groups of condition lines. Within a group, each
' condition narrows the result of the one before it. The results of all groups are then joined one
' after another. Rating, genre, year and tempo conditions read the id-keyed tables spot_rtng,
' spot_gnr, spot_yr and spot_bpm, while artist, album and title conditions scan the player's audio
' collection. The matching ids are resolved back to media items with getSongById, and the whole
' run holds thelock before it resets the player's loop, shuffle, sequence and order modes.
Imports DeployLX.Licensing.v3
Imports WMPLib
Imports System.Security.Cryptography

Partial Module wmp
    Partial Class playerfunctions
        ''' <summary>
        ''' Builds its reply as a chain of "&amp;name=value" pairs. spl is the search text, imgs
        ''' adds an album image to each listing, and play switches from listing to playback. In play
        ''' mode the reply carries only the status flags.
        ''' </summary>
        Public Function runSpotlight(ByVal spl As String, ByVal imgs As Boolean, ByVal play As Boolean) As String
            ' A failing statement is not raised: inside the SyncLock it ends the search there, and
            ' the reply built so far is returned.
            On Error Resume Next
            ' Process the result and return the results here . . .

            Dim buffer As String = ""
            ' These counters are shared across the loops below. i walks groups and then result
            ' ids, j walks tables and collections, x walks conditions, then the group result, then
            ' counts resolved items, and n walks the ids of a narrowing step.
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim x As Integer = 0
            Dim n As Integer = 0

            ' Holding thelock means only one run at a time reads the shared tables and rebuilds
            ' the player's playlist. The early Return below still releases the lock, because
            ' SyncLock exits on any path.
            SyncLock thelock
                Dim lst3 As List(Of String) = New List(Of String)
                lst3.Clear()
                ' Success is reported whether or not anything matches, so a search with no hits
                ' still replies with sendstatus=success.
                buffer = buffer & "&sendstatus=success"
                If loading = False Then
                    buffer = buffer & "&libraryloading=false"
                Else
                    buffer = buffer & "&libraryloading=true"
                    ' While loading is True the reply stops here: no search runs, no listings are
                    ' sent and the player modes are left as they were.
                    Return buffer
                End If

                ' Each item is one group of condition lines, and the cast a few lines down
                ' requires each group to be a List(Of String).
                Dim lst As List(Of Object) = groupSpotOptions(spl)
                Dim msg As String = ""
                Dim fndmed As String = ""

                ' Collects the ids from every group in order. An id matched by two groups appears
                ' twice, so it is listed twice and queued twice.
                Dim secondpass As New List(Of String)
                secondpass.Clear()
                ' ds holds the running result of the group being evaluated and is rebuilt by each
                ' condition in turn.
                Dim ds As New List(Of String)
                ds.Clear()
                ' ids is a snapshot of ds taken before a narrowing condition runs, so that
                ' condition can read the old result while writing the new one.
                Dim ids As New List(Of String)
                ids.Clear()

                'PASS ONE
                For i = 0 To lst.Count - 1
                    ' Within a group, conditions act as AND. Across groups the results are
                    ' appended, which works as OR with duplicates kept.
                    For x = 0 To lst.Item(i).Count - 1
                        Dim templst As List(Of String) = lst.Item(i)
                        Dim tmpline As String = templst.Item(x)
                        ' Fields are: 0 = "3" for a negated condition, 1 = field code (1 rating, 2
                        ' genre, 3 year, 4 tempo, 5 artist, 6 album, 7 title), 2 = operator or
                        ' value, 3 = operand.
                        ' A line without its operand reads it as empty.
                        Dim splitd() As String = Split(tmpline & ":::::", ":::::")

                        ' The first condition of a group is applied to the whole library; each
                        ' later one narrows what is left, even when nothing is left.
                        If x = 0 Then

                            'rating, genre, year, cplaycount
                            If splitd(1) = "1" Then
                                'RATING
                                Dim objStream As Object
                                ' Each entry pairs an id (Key) with its rating (Value). On this
                                ' first pass, ids are added in the order the table enumerates
                                ' them.
                                For Each objStream In spot_rtng
                                    Dim udtStream As DictionaryEntry = objStream
                                    ' Option "0" selects unrated entries, those with an empty or
                                    ' zero rating, and it ignores the negation flag.
                                    If splitd(2) = "0" Then
                                        If udtStream.Value = "" Or udtStream.Value = 0 Then
                                            ds.Add(udtStream.Key)
                                        End If
                                    ElseIf splitd(2) = "1" Then
                                        If splitd(0) = "3" Then
                                            If udtStream.Value = 0 Or udtStream.Value = "" Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else
                                            ' Val turns an empty or non-numeric rating into 0, so
                                            ' unrated entries never pass an "at least" test. For
                                            ' example, a rating of "4" passes option "3" because 4
                                            ' >= 3.
                                            If Val(udtStream.Value) >= 1 Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If

                                    ElseIf splitd(2) = "2" Then
                                        If splitd(0) = "3" Then
                                            ' The negated test is the complement of "at least N":
                                            ' below N or empty. With N = 2, ratings of 1 and
                                            ' unrated entries match, and 2 does not.
                                            If udtStream.Value < 2 Or udtStream.Value = "" Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else
                                            If Val(udtStream.Value) >= 2 Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If
                                    ElseIf splitd(2) = "3" Then
                                        If splitd(0) = "3" Then
                                            If udtStream.Value < 3 Or udtStream.Value = "" Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else
                                            If Val(udtStream.Value) >= 3 Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If
                                    ElseIf splitd(2) = "4" Then
                                        If splitd(0) = "3" Then
                                            If udtStream.Value < 4 Or udtStream.Value = "" Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else
                                            If Val(udtStream.Value) >= 4 Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If
                                    ElseIf splitd(2) = "5" Then
                                        ' Option "5" keeps only top-rated entries. Negated, it
                                        ' keeps every lower rating, unrated ones included.
                                        If splitd(0) = "3" Then
                                            If udtStream.Value < 5 Or udtStream.Value = "" Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else
                                            If Val(udtStream.Value) >= 5 Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "2" Then
                                'GENRE
                                Dim objStream As Object
                                For Each objStream In spot_gnr
                                    Dim udtStream As DictionaryEntry = objStream
                                    ' For genre the wanted value comes from field 2, not field 3.
                                    ' It is matched by whole-value equality against its lowercased
                                    ' form, so a stored genre matches only when held in that form.
                                    If splitd(0) = "3" Then 'NOT TO EQUAL
                                        If udtStream.Value <> splitd(2).ToLower Then
                                            ds.Add(udtStream.Key)
                                        End If
                                    Else
                                        If udtStream.Value = splitd(2).ToLower Then
                                            ds.Add(udtStream.Key)
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "3" Then
                                'YEAR
                                splitd(3) = Int(Val(splitd(3))) 'just in case
                                ' The Int above drops any fraction from the bound, so "1999.9"
                                ' becomes 1999. The comparisons below are late bound between the
                                ' stored value and that number (0 for an empty bound).
                                Dim objStream As Object
                                For Each objStream In spot_yr
                                    Dim udtStream As DictionaryEntry = objStream
                                    If splitd(0) = "3" Then 'not 
                                        If splitd(2) = "1" Then 'before
                                            'before means after it is notted
                                            If udtStream.Value > splitd(3) Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else
                                            ' A negated "after" keeps years strictly below the
                                            ' bound. With a bound of 2000, 1999 matches and 2000
                                            ' does not.
                                            If udtStream.Value < splitd(3) Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If
                                    Else
                                        If splitd(2) = "1" Then 'before
                                            If udtStream.Value <= splitd(3) Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else 'after
                                            If udtStream.Value >= splitd(3) Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "4" Then
                                'BPM
                                splitd(3) = Int(Val(splitd(3))) 'just in case
                                Dim objStream As Object
                                ' Both tempo tests are strict. Option "1" keeps tempos above the
                                ' bound and any other option keeps tempos below it. With a bound
                                ' of 120, a tempo of exactly 120 matches neither the plain test
                                ' nor the negated one.
                                For Each objStream In spot_bpm
                                    Dim udtStream As DictionaryEntry = objStream
                                    ' Negation swaps the direction: negated option "1" keeps
                                    ' tempos below the bound, and negated other options keep
                                    ' tempos above it.
                                    If splitd(0) = "3" Then 'not 
                                        If splitd(2) = "1" Then 'before
                                            'before means after it is notted
                                            If udtStream.Value < splitd(3) Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else
                                            If udtStream.Value > splitd(3) Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If
                                    Else
                                        If splitd(2) = "1" Then 'before
                                            If udtStream.Value > splitd(3) Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        Else 'after
                                            If udtStream.Value < splitd(3) Then
                                                ds.Add(udtStream.Key)
                                            End If
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "5" Then
                                'ARTIST
                                Dim mpl As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
                                For j = 0 To mpl.count - 1
                                    Dim srts As String = ""
                                    srts = getArtist(mpl.Item(j))
                                    ' Option "1" is substring match and "2" is whole match, both
                                    ' case-folded through LCase. An empty operand with "1" matches
                                    ' every item, because every string contains the empty string.
                                    ' Any other option adds nothing.
                                    If splitd(2) = "1" Then 'contains
                                        If LCase(srts).Contains(LCase(splitd(3))) Then
                                            ' The stored id is the item's TrackingID. Later
                                            ' conditions look the same ids up in the spot_ tables
                                            ' and getSongById resolves them, so ids from both
                                            ' sources are used interchangeably.
                                            ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                        End If
                                    ElseIf splitd(2) = "2" Then 'equals
                                        If LCase(srts) = LCase(splitd(3)) Then
                                            ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "6" Then
                                'ALBUM
                                Dim mpl As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
                                For j = 0 To mpl.count - 1
                                    Dim sbm As String = ""
                                    ' Album text comes from the item's "Album" attribute.
                                    sbm = mpl.Item(j).getItemInfo("Album")
                                    If splitd(2) = "1" Then 'contains
                                        If LCase(sbm).Contains(LCase(splitd(3))) Then
                                            ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                        End If
                                    ElseIf splitd(2) = "2" Then
                                        If LCase(sbm) = LCase(splitd(3)) Then
                                            ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "7" Then
                                'TITLE
                                Dim mpl As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
                                For j = 0 To mpl.count - 1
                                    Dim stl As String = ""
                                    ' Title text is the media item's name.
                                    stl = mpl.Item(j).name
                                    If splitd(2) = "1" Then 'contains
                                        If LCase(stl).Contains(LCase(splitd(3))) Then
                                            ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                        End If
                                    ElseIf splitd(2) = "2" Then
                                        If LCase(stl) = LCase(splitd(3)) Then
                                            ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            ' Copying ds into ids and then clearing ds lets this condition rebuild
                            ' ds from the previous result. Because ds starts empty, an empty
                            ' previous result stays empty.
                            ids.Clear()
                            For j = 0 To ds.Count - 1
                                ids.Add(ds.Item(j))
                            Next
                            ds.Clear()

                            If splitd(1) = "1" Then
                                'RATING
                                For j = 0 To ids.Count - 1
                                    If splitd(2) = "0" Then
                                        ' Narrowing steps look each surviving id up in the rating
                                        ' table directly instead of scanning it. The tests are the
                                        ' same as on the first pass, and ids keep the order they
                                        ' had.
                                        If spot_rtng.Item(ids.Item(j)) = "" Or spot_rtng.Item(ids.Item(j)) = 0 Then
                                            ds.Add(ids.Item(j))
                                        End If
                                    ElseIf splitd(2) = "1" Then
                                        If splitd(0) = "3" Then
                                            If spot_rtng.Item(ids.Item(j)) = 0 Or spot_rtng.Item(ids.Item(j)) = "" Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else
                                            If Val(spot_rtng.Item(ids.Item(j))) >= 1 Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    ElseIf splitd(2) = "2" Then
                                        If splitd(0) = "3" Then
                                            If spot_rtng.Item(ids.Item(j)) < 2 Or spot_rtng.Item(ids.Item(j)) = "" Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else
                                            If Val(spot_rtng.Item(ids.Item(j))) >= 2 Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    ElseIf splitd(2) = "3" Then
                                        If splitd(0) = "3" Then
                                            If spot_rtng.Item(ids.Item(j)) < 3 Or spot_rtng.Item(ids.Item(j)) = "" Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else
                                            If Val(spot_rtng.Item(ids.Item(j))) >= 3 Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    ElseIf splitd(2) = "4" Then
                                        If splitd(0) = "3" Then
                                            If spot_rtng.Item(ids.Item(j)) < 4 Or spot_rtng.Item(ids.Item(j)) = "" Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else
                                            If Val(spot_rtng.Item(ids.Item(j))) >= 4 Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    ElseIf splitd(2) = "5" Then
                                        If splitd(0) = "3" Then
                                            If spot_rtng.Item(ids.Item(j)) < 5 Or spot_rtng.Item(ids.Item(j)) = "" Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else
                                            If Val(spot_rtng.Item(ids.Item(j))) >= 5 Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "2" Then
                                'GENRE
                                For j = 0 To ids.Count - 1
                                    If splitd(0) = "3" Then 'not to equal
                                        ' Same lowercase, whole-value genre test as the first
                                        ' pass, applied only to surviving ids.
                                        If spot_gnr.Item(ids.Item(j)) <> splitd(2).ToLower Then
                                            ds.Add(ids.Item(j))
                                        End If
                                    Else
                                        If spot_gnr.Item(ids.Item(j)) = splitd(2).ToLower Then
                                            ds.Add(ids.Item(j))
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "3" Then
                                'YEAR
                                For j = 0 To ids.Count - 1
                                    If splitd(0) = "3" Then 'not
                                        If splitd(2) = "1" Then 'before
                                            ' Here the bound goes through Val without Int, so a
                                            ' fraction is kept. As a group's first condition,
                                            ' "after 1999.5" keeps 1999 (bound cut to 1999), but
                                            ' as a later condition it drops 1999, because 1999 >=
                                            ' 1999.5 is false.
                                            If spot_yr.Item(ids.Item(j)) > Val(splitd(3)) Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else
                                            If spot_yr.Item(ids.Item(j)) < Val(splitd(3)) Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    Else
                                        If splitd(2) = "1" Then 'before
                                            If spot_yr.Item(ids.Item(j)) <= Val(splitd(3)) Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else 'after
                                            If spot_yr.Item(ids.Item(j)) >= Val(splitd(3)) Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "4" Then
                                'BPM
                                For j = 0 To ids.Count - 1
                                    If splitd(0) = "3" Then 'not
                                        If splitd(2) = "1" Then 'before
                                            ' Same strict, reversed-direction tempo tests as the
                                            ' first pass, with Val keeping any fraction of the
                                            ' bound.
                                            If spot_bpm.Item(ids.Item(j)) < Val(splitd(3)) Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else
                                            If spot_bpm.Item(ids.Item(j)) > Val(splitd(3)) Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    Else
                                        If splitd(2) = "1" Then 'before
                                            If spot_bpm.Item(ids.Item(j)) > Val(splitd(3)) Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        Else 'after
                                            If spot_bpm.Item(ids.Item(j)) < Val(splitd(3)) Then
                                                ds.Add(ids.Item(j))
                                            End If
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "5" Then
                                'ARTIST
                                Dim mpl As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
                                ' A narrowing artist step scans the whole collection and keeps a
                                ' matching item only if its id is among ids. The result follows
                                ' collection order, and an id listed twice in ids is added twice.
                                ' The work grows as items times ids.
                                For j = 0 To mpl.count - 1
                                    Dim srts As String = ""
                                    srts = getArtist(mpl.Item(j))
                                    If splitd(2) = "1" Then 'contains
                                        If LCase(srts).Contains(LCase(splitd(3))) Then
                                            For n = 0 To ids.Count - 1
                                                If ids.Item(n) = mpl.Item(j).getItemInfo("TrackingID") Then
                                                    ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                                End If
                                            Next
                                        End If
                                    ElseIf splitd(2) = "2" Then 'equals
                                        If LCase(srts) = LCase(splitd(3)) Then
                                            For n = 0 To ids.Count - 1
                                                If ids.Item(n) = mpl.Item(j).getItemInfo("TrackingID") Then
                                                    ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "6" Then
                                'ALBUM
                                Dim mpl As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
                                For j = 0 To mpl.count - 1
                                    Dim sbm As String = ""
                                    sbm = mpl.Item(j).getItemInfo("Album")
                                    If splitd(2) = "1" Then 'contains
                                        ' Same substring test as the first album pass, restricted
                                        ' to ids already in the result.
                                        If LCase(sbm).Contains(LCase(splitd(3))) Then
                                            For n = 0 To ids.Count - 1
                                                If ids.Item(n) = mpl.Item(j).getItemInfo("TrackingID") Then
                                                    ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                                End If
                                            Next
                                        End If
                                    ElseIf splitd(2) = "2" Then
                                        If LCase(sbm) = LCase(splitd(3)) Then
                                            For n = 0 To ids.Count - 1
                                                If ids.Item(n) = mpl.Item(j).getItemInfo("TrackingID") Then
                                                    ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            ElseIf splitd(1) = "7" Then
                                'TITLE
                                Dim mpl As IWMPPlaylist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
                                For j = 0 To mpl.count - 1
                                    Dim stl As String = ""
                                    stl = mpl.Item(j).name
                                    If splitd(2) = "1" Then 'contains
                                        ' Same substring test as the first title pass, restricted
                                        ' to ids already in the result.
                                        If LCase(stl).Contains(LCase(splitd(3))) Then
                                            For n = 0 To ids.Count - 1
                                                If ids.Item(n) = mpl.Item(j).getItemInfo("TrackingID") Then
                                                    ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                                End If
                                            Next
                                        End If
                                    ElseIf splitd(2) = "2" Then
                                        If LCase(stl) = LCase(splitd(3)) Then
                                            For n = 0 To ids.Count - 1
                                                If ids.Item(n) = mpl.Item(j).getItemInfo("TrackingID") Then
                                                    ds.Add(mpl.Item(j).getItemInfo("TrackingID"))
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' ds is emptied after each group, so the next group starts from the library.
                    For x = 0 To ds.Count - 1
                        ' The group's final result is appended after those of earlier groups, so
                        ' groups are never merged or de-duplicated.
                        secondpass.Add(ds.Item(x))
                    Next
                    ' Clearing here is what makes the next group start from the whole library.
                    ds.Clear()
                Next

                ' From here x counts the items that resolve to media.
                i = 0
                x = 0
                If play = False Then
                    For i = 0 To secondpass.Count - 1
                        ' Empty ids are skipped without counting.
                        If secondpass.Item(i) <> "" Then
                            Dim anitem As IWMPMedia = Nothing
                            Dim artist As String = ""
                            Dim album As String = ""
                            ' Ids for which getSongById returns Nothing are dropped, so num can be
                            ' smaller than the number of matched ids.
                            anitem = getSongById(secondpass.Item(i))
                            If anitem IsNot Nothing Then
                                artist = getArtist(anitem)
                                album = anitem.getItemInfo("Album")
                                ' Fields are joined with "!@#$%" so they can be split apart again
                                ' after sorting. Title goes first, so the sort orders by title,
                                ' then artist, album and id.
                                lst3.Add(anitem.name & "!@#$%" & artist & "!@#$%" & album & "!@#$%" & secondpass.Item(i))
                                x = x + 1
                            End If
                        End If
                    Next
                    ' num counts every resolved match before any trial cap. In trial mode ten
                    ' matches give num=10 but only listings 1 to 4.
                    buffer = buffer & "&num=" & x

                    lst3.Sort()
                    Dim maxlen As Integer = 0
                    ' When the license reports a trial, at most four sorted entries go into the
                    ' reply.
                    If HSPI.mmslicense.IsTrial = True Then
                        'limit list to only 4 items in trial mode
                        If lst3.Count > 4 Then
                            maxlen = 4
                        Else
                            maxlen = lst3.Count
                        End If
                    Else
                        maxlen = lst3.Count
                    End If

                    ' Listings are numbered from 1. Field 0 is sent as the title and field 3 as
                    ' the id, while fields 1 and 2 (artist, album) are used only to look up the
                    ' image when imgs is True.
                    For i = 0 To maxlen - 1
                        Dim la As Object = Split(lst3.Item(i), "!@#$%")
                        buffer = buffer & "&listing" & i + 1 & "=" & encode(la(0))
                        buffer = buffer & "&listing" & i + 1 & "_id=" & encode(la(3))
                        If imgs = True Then
                            buffer = buffer & "&listing" & i + 1 & "_image=" & encode(getAlbumImage(la(1), la(2)))
                        End If
                    Next
                Else
                    ' The now-playing playlist is removed and then fetched again by name and
                    ' cleared. The third fetch, mypl3, is the one that is filled and made current.
                    ' No trial cap applies here, so every resolved match is queued.
                    removePlaylist(HSPI.nowplaying_playlist_name)
                    Dim mypl2 As IWMPPlaylist = getPlaylist(HSPI.nowplaying_playlist_name)
                    mypl2.clear()
                    Dim mypl3 As IWMPPlaylist = getPlaylist(HSPI.nowplaying_playlist_name)
                    For i = 0 To secondpass.Count - 1
                        If secondpass.Item(i) <> "" Then
                            ' Ids that no longer resolve are skipped, as in the listing.
                            Dim anitem As IWMPMedia = getSongById(secondpass.Item(i))
                            ' Items join in secondpass order, which is group order and not the
                            ' sorted order used for listings.
                            If anitem IsNot Nothing Then mypl3.appendItem(anitem)
                        End If
                    Next
                    ' Playback starts on the newly built playlist, replacing whatever was current.
                    itapp.currentPlaylist = mypl3
                    itapp.controls.play()
                End If

                ' These settings run after both branches, but not after the loading return. Loop
                ' is turned on and shuffle off first, then setSequenceMode and setOrderMode apply
                ' seqmode and orderby, so those two calls have the final say.
                itapp.settings.setMode("loop", True)
                itapp.settings.setMode("shuffle", False)
                setSequenceMode(seqmode)
                setOrderMode(orderby)
            End SyncLock
            ' In list mode the reply holds the status flags, num and the listings. In play mode it
            ' holds only the status flags.
            Return buffer
        End Function

    End Class
End Module
