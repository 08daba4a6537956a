' Builds the library-browsing replies that a client reads as ampersand-separated key=value
' strings, from letter lists and name lists held on playerfunctions and from Windows Media Player
' media-collection lookups through itapp. Every reply starts with sendstatus=success and then
' libraryloading; when loading is True the method returns at that point with no listing data.
' Listing replies give a count in num and then numbered keys listing1, listing2, … with suffixed
' keys such as _type, _id, _image and _artist for the same entry. Each method runs under On Error
' Resume Next, so a failing statement is skipped and the method still returns whatever text it has
' built.
Partial Module wmp

    Partial Public Class playerfunctions

        ''' <summary>
        ''' First-letter index for artists; getLibraryInfo sends it when grabtype is "artist".
        ''' </summary>
        Public artistLetterlist As List(Of String)

        ''' <summary>
        ''' First-letter index for albums; getLibraryInfo sends it when grabtype is "album".
        ''' </summary>
        Public albumLetterlist As List(Of String)
        ''' <summary>
        ''' Each entry holds an album name and an artist name joined by "!@#$%^&amp;*()", and
        ''' getAlbums splits it on that marker.
        ''' </summary>
        Public albumlist As List(Of String)

        ''' <summary>
        ''' Returns the letter index for grabtype as one foundletters value. Items are joined by
        ''' "!@#$%", which goes through misc.encode together with the item it comes before, so
        ''' ["A","B"] becomes encode("A") &amp; encode("!@#$%B"). Any other grabtype gives an empty
        ''' foundletters.
        ''' </summary>
        Public Function getLibraryInfo(ByVal grabtype As String) As String

            On Error Resume Next

            Dim temp As String = ""
            Dim x As Integer = 0

            temp &= "&sendstatus=success"

            ' A False loading value is reported as libraryloading=false and lets the reply
            ' continue; True ends the reply at this point.
            If (loading = False) Then
                temp &= "&libraryloading=false"
            Else
                temp &= "&libraryloading=true"
                Return temp
            End If

            temp &= "&foundletters="

            If (grabtype = "artist") Then
                For x = 0 To artistLetterlist.Count - 1
                    If (x = 0) Then
                        temp &= misc.encode(artistLetterlist.Item(x))
                    Else
                        temp &= misc.encode("!@#$%" & artistLetterlist.Item(x))
                    End If
                Next
            ElseIf (grabtype = "album") Then
                For x = 0 To albumLetterlist.Count - 1
                    If (x = 0) Then
                        temp &= misc.encode(albumLetterlist.Item(x))
                    Else
                        temp &= misc.encode("!@#$%" & albumLetterlist.Item(x))
                    End If
                Next
            End If

            Return temp

        End Function

        ''' <summary>
        ''' Lists artist names from artistlist that match letter: "all" (any case) takes every
        ''' non-empty name, "#" takes names that start with a digit, and any other value compares
        ''' the first character without regard to case.
        ''' </summary>
        Public Function getArtists(ByVal letter As String) As String

            On Error Resume Next

            Dim temp As String = ""
            Dim x As Integer = 0
            Dim j As Integer = 0

            temp &= "&sendstatus=success"

            Dim tempartist As String = ""

            Dim templist As New List(Of String)

            If (loading = False) Then
                temp &= "&libraryloading=false"
            Else
                temp &= "&libraryloading=true"
                Return temp
            End If

            templist.Clear()

            Dim currentlibtype As String = getLibraryType()

            If (LCase(letter) = "all") Then
                For x = 0 To artistlist.Count - 1
                    If (artistlist.Item(x) <> "") Then templist.Add(artistlist.Item(x))
                Next
            Else
                If (letter = "#") Then
                    ' The outer loop over the digits 0 to 9 groups the "#" results by leading
                    ' digit, so "9 Lives" comes after "1 Giant Leap" whatever their order in
                    ' artistlist.
                    For x = 0 To 9
                        For j = 0 To artistlist.Count - 1
                            tempartist = artistlist.Item(j)
                            If (tempartist.Substring(0, 1) = x.ToString()) Then
                                If (tempartist <> "") Then templist.Add(tempartist)
                            End If
                        Next

                    Next
                Else
                    For x = 0 To artistlist.Count - 1

                        tempartist = artistlist.Item(x)
                        If (LCase(tempartist.Substring(0, 1)) = LCase(letter)) Then
                            If (tempartist <> "") Then templist.Add(tempartist)
                        End If
                    Next
                End If
            End If

            ' Every entry gets the same _type, derived from the library type read once above.
            Dim listingtype As String = getListingType(currentlibtype)

            If (templist.Count > 0) Then

                temp &= "&num=" & templist.Count

                For x = 0 To templist.Count - 1
                    temp &= "&listing" & x + 1 & "=" & misc.encode(templist.Item(x))
                    temp &= "&listing" & x + 1 & "_type=" & misc.encode(listingtype)

                    ' In a movies library, the media items named after each entry are searched,
                    ' and the first one whose track type is "movie" supplies that entry's _id and
                    ' _image. When no item matches, the entry has neither key.
                    If (currentlibtype = "movies") Then
                        Dim temptrack2 As String = ""
                        Dim templist2 As WMPLib.IWMPPlaylist = itapp.mediaCollection.getByName(templist.Item(x))
                        For j = 0 To templist2.count - 1
                            If (getTrackType(templist2.Item(j).getItemInfo("TrackingID")) = "movie") Then
                                temp &= "&listing" & x + 1 & "_id=" & misc.encode(templist2.Item(j).getItemInfo("TrackingID"))
                                temp &= "&listing" & x + 1 & "_image=" & misc.encode(getTrackImage(templist2.Item(j).getItemInfo("TrackingID")))

                                Exit For
                            End If
                        Next
                    End If
                Next
            Else
                temp &= "&num=0"
            End If

            Return temp

        End Function

        ''' <summary>
        ''' Same letter filtering as getArtists but over albumlist, with each reply entry split into
        ''' album and artist, and album art added only when showimgs is True.
        ''' </summary>
        Public Function getAlbums(ByVal letter As String, ByVal showimgs As Boolean) As String

            On Error Resume Next

            Dim temp As String = ""
            Dim x As Integer = 0
            Dim j As Integer = 0

            Dim tempartist As String = ""
            Dim tempalbum As String = ""

            temp &= "&sendstatus=success"
            Dim templist As New List(Of String)

            If (loading = False) Then
                temp &= "&libraryloading=false"
            Else
                temp &= "&libraryloading=true"
                Return temp
            End If

            templist.Clear()

            If (LCase(letter) = "all") Then

                For x = 0 To albumlist.Count - 1
                    If (albumlist.Item(x) <> "") Then
                        templist.Add(albumlist.Item(x))
                    End If
                Next
            Else
                If (letter = "#") Then
                    For x = 0 To 9
                        For j = 0 To albumlist.Count - 1
                            tempalbum = albumlist.Item(j)
                            If (LCase(tempalbum.Substring(0, 1)) = LCase(x.ToString())) Then
                                If (tempalbum <> "") Then
                                    templist.Add(tempalbum)
                                End If
                            End If
                        Next

                    Next
                Else
                    For x = 0 To albumlist.Count - 1

                        tempalbum = albumlist.Item(x)
                        If (LCase(tempalbum.Substring(0, 1)) = LCase(letter)) Then
                            If (tempalbum <> "") Then
                                templist.Add(tempalbum)
                            End If
                        End If
                    Next
                End If
            End If

            If (templist.Count > 0) Then

                temp &= "&num=" & templist.Count

                Dim templine() As String

                For x = 0 To templist.Count - 1
                    ' Index 0 is the album and index 1 is the artist, following the albumlist
                    ' entry format.
                    templine = Split(templist.Item(x), "!@#$%^&*()")

                    tempalbum = templine(0)
                    tempartist = templine(1)

                    temp &= "&listing" & x + 1 & "=" & misc.encode(tempalbum)
                    temp &= "&listing" & x + 1 & "_artist=" & misc.encode(tempartist)
                    ' The type comes from the librarytype member because this method declares no
                    ' local copy of it.
                    temp &= "&listing" & x + 1 & "_type=" & misc.encode(getListingType(librarytype))

                    If (showimgs = True) Then
                        temp &= "&listing" & x + 1 & "_image=" & misc.encode(getAlbumImage(tempartist, tempalbum))
                    End If

                Next
            Else
                temp &= "&num=0"
            End If

            Return temp

        End Function

        ''' <summary>
        ''' Collects the distinct albums for one artist, plus single tracks that have no album and,
        ''' in an "all" or "movies" library, movies whose title matches the artist. Tracks and
        ''' movies are carried as "#####SONG#####:" &amp; name &amp; "!@#$%" &amp; TrackingID so
        ''' that they can be told apart from album names later.
        ''' </summary>
        Public Function getAlbumsForArtist(ByVal artist As String, ByVal showimgs As Boolean) As String

            On Error Resume Next

            Dim temp As String = ""

            temp &= "&sendstatus=success"

            Dim templist As New List(Of String)

            Dim x As Integer = 0
            Dim j As Integer = 0

            Dim tempalbum As String = ""

            Dim librarytype As String = getLibraryType()

            Dim foundit As Boolean = False

            templist.Clear()

            ' Six lookups are tried in turn, and the first one that finds any item is used: Artist
            ' then WM/AlbumArtist with misc.unCropName, the same two with misc.addBackName, and
            ' then both with the artist text exactly as passed in.
            Dim authtracks As WMPLib.IWMPPlaylist = itapp.mediaCollection.getByAttribute("Artist", misc.unCropName(artist))
            If (authtracks.count < 1) Then authtracks = itapp.mediaCollection.getByAttribute("Artist", misc.addBackName(artist))
            If (authtracks.count < 1) Then authtracks = itapp.mediaCollection.getByAttribute("WM/AlbumArtist", misc.unCropName(artist))
            If (authtracks.count < 1) Then authtracks = itapp.mediaCollection.getByAttribute("WM/AlbumArtist", misc.addBackName(artist))
            If (authtracks.count < 1) Then authtracks = itapp.mediaCollection.getByAttribute("Artist", artist)
            If (authtracks.count < 1) Then authtracks = itapp.mediaCollection.getByAttribute("WM/AlbumArtist", artist)

            For x = 0 To authtracks.count - 1
                tempalbum = authtracks.Item(x).getItemInfo("Album")
                foundit = False
                ' Album names are compared without regard to case, so "Abbey Road" and "abbey
                ' road" give a single entry. A track with no album never matches an existing
                ' entry, so each such track is added on its own.
                For j = 0 To templist.Count - 1
                    If (LCase(templist.Item(j)) = LCase(tempalbum)) Then foundit = True
                Next
                If (foundit = False) Then
                    If (tempalbum <> "") Then
                        templist.Add(tempalbum)
                    Else
                        templist.Add("#####SONG#####:" & authtracks.Item(x).name & "!@#$%" & authtracks.Item(x).getItemInfo("TrackingID"))
                    End If
                End If
            Next

            If (librarytype = "all") Or (librarytype = "movies") Then
                ' Looks for items whose name is the artist text. An item is kept only if it is a
                ' movie and its name, passed through misc.unCropName, matches the artist without
                ' regard to case.
                authtracks = itapp.mediaCollection.getByName(misc.unCropName(artist))
                If (authtracks.count < 1) Then authtracks = itapp.mediaCollection.getByName(misc.addBackName(artist))
                For x = 0 To authtracks.count - 1
                    If (isWantedType(authtracks.Item(x).getItemInfo("TrackingID"), "movie") = True) Then
                        tempalbum = authtracks.Item(x).name
                        If (LCase(misc.unCropName(tempalbum)) = LCase(misc.unCropName(artist))) Then
                            templist.Add("#####SONG#####:" & authtracks.Item(x).name & "!@#$%" & authtracks.Item(x).getItemInfo("TrackingID"))
                        End If
                    End If
                Next
            End If

            ' After sorting, the list is split into two groups that each keep the sorted order:
            ' albums first, then the "#####SONG#####:" entries. For example
            ' ["#####SONG#####:Intro!@#$%7", "Blue"] ends up as ["Blue",
            ' "#####SONG#####:Intro!@#$%7"].
            templist.Sort()

            Dim templist2 As New List(Of String)
            Dim templist3 As New List(Of String)

            templist2.Clear()
            templist3.Clear()

            For x = 0 To templist.Count - 1
                If (templist.Item(x).Substring(0, 15) <> "#####SONG#####:") Then
                    templist2.Add(templist.Item(x))
                Else
                    templist3.Add(templist.Item(x))
                End If
            Next
            templist = templist2

            For x = 0 To templist3.Count - 1
                templist.Add(templist3.Item(x))
            Next

            temp &= "&num=" & templist.Count
            ' Uses the librarytype member rather than the local variable filled by getLibraryType,
            ' so album entries take the member's listing type.
            Dim listingtype As String = getListingType(Me.librarytype)

            For x = 0 To templist.Count - 1

                ' The length check keeps Substring(0, 15) in range for album names shorter than
                ' the 15-character marker. Those short names take the plain album branch below.
                If (templist.Item(x).Length >= 15) Then
                    If (templist.Item(x).Substring(0, 15) = "#####SONG#####:") Then
                        ' After the marker is removed, index 0 is the track or movie name and
                        ' index 1 is its TrackingID.
                        Dim templine = Split(templist.Item(x).Substring(15), "!@#$%")

                        ' The "#####SONG#####:" marker is written outside misc.encode so the
                        ' client can see it. Only the name after it is encoded.
                        temp &= "&listing" & x + 1 & "=#####SONG#####:" & misc.encode(CStr(templine(0)))
                        temp &= "&listing" & x + 1 & "_id=" & misc.encode(CStr(templine(1)))
                        temp &= "&listing" & x + 1 & "_type=" & misc.encode(getTrackType(CStr(templine(1))))
                        ' Only tracks that are not music get an image. Music tracks still get an
                        ' empty _image key, so every song entry has the same set of keys.
                        If (getTrackType(CStr(templine(1))) <> "music") Then temp &= "&listing" & x + 1 & "_image=" & misc.encode(getTrackImage(CStr(templine(1)))) Else temp &= "&listing" & x + 1 & "_image="
                    Else
                        temp &= "&listing" & x + 1 & "=" & misc.encode(templist.Item(x))
                        If (showimgs = True) Then
                            temp &= "&listing" & x + 1 & "_image=" & misc.encode(getAlbumImage(artist, templist.Item(x)))
                        End If
                        temp &= "&listing" & x + 1 & "_type=" & misc.encode(listingtype)
                    End If
                Else

                    temp &= "&listing" & x + 1 & "=" & misc.encode(templist.Item(x))
                    If (showimgs = True) Then
                        temp &= "&listing" & x + 1 & "_image=" & misc.encode(getAlbumImage(artist, templist.Item(x)))
                    End If
                    temp &= "&listing" & x + 1 & "_type=" & misc.encode(listingtype)
                End If

            Next

            Return temp

        End Function

    End Class

End Module
