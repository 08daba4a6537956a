' Builds two strings from the Windows Media Player library: a four-cell artwork list for a named
' playlist, and a set of flags saying which library fields match a search term. Both functions
' walk WMPLib playlist items by index, reading the artist through getArtist and the album through
' getItemInfo("Album"). The artwork path asks getAlbumImage for each new artist and album pair,
' then pads the result to four cells. The search path checks the loading flag first, then appends
' name=value pairs in a fixed order.
Imports System.Windows.Forms
Imports DeployLX.Licensing.v3
Imports WMPLib
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32

Partial Module wmp
    Partial Public Class playerfunctions

        ''' <summary>
        ''' Returns four image paths joined by ":::::". They come from the first distinct artist and
        ''' album pairs, in playlist order, that have an image; any cell still empty is written as
        ''' "nothing".
        ''' </summary>
        Public Function getPlaylistArtwork(ByVal pname As String) As String
            ' A runtime error moves execution to the next statement instead of leaving the
            ' function, so a failing COM call still ends with a returned string.
            On Error Resume Next

            Dim plist As WMPLib.IWMPPlaylist = getPlaylist(pname)
            Dim numtracks As Integer = 0

            Dim shortar1 As String = ""
            Dim shortar2 As String = ""
            Dim shortar3 As String = ""
            Dim shortar4 As String = ""

            Dim shortal1 As String = ""
            Dim shortal2 As String = ""
            Dim shortal3 As String = ""
            Dim shortal4 As String = ""

            Dim art4 As String = ""

            Dim artworks As String = ""

            Dim aunblock As String = ""

            Dim alb As String = ""

            For i As Integer = 0 To (plist.count - 1)

                art4 = ""
                alb = ""
                art4 = getArtist(plist.Item(i))
                alb = plist.Item(i).getItemInfo("Album")

                If alb <> "" And art4 <> "" Then

                    ' Joining artist and album into one key lets tracks from the same album
                    ' compare equal, so each album is counted once.
                    aunblock = art4 & "!@#$%" & alb

                    ' Slots are tried strictly in order: a slot is tried only once every earlier
                    ' slot holds a key. A pair with no image leaves its slot empty for the next
                    ' track, so found images always sit in the leading slots.
                    If shortar1 = "" Then
                        Dim tempfile = getAlbumImage(art4, alb)
                        If tempfile <> "" Then
                            shortar1 = aunblock
                            shortal1 = tempfile
                        End If
                    ElseIf shortar2 = "" Then
                        ' Each later slot compares the key with every filled slot, so another
                        ' track from an album already used asks for no image.
                        If aunblock <> shortar1 Then
                            Dim tempfile = getAlbumImage(art4, alb)
                            If tempfile <> "" Then
                                shortar2 = aunblock
                                shortal2 = tempfile
                            End If
                        End If
                    ElseIf shortar3 = "" Then
                        If (aunblock <> shortar2 And aunblock <> shortar1) Then
                            Dim tempfile = getAlbumImage(art4, alb)
                            If tempfile <> "" Then
                                shortar3 = aunblock
                                shortal3 = tempfile
                            End If
                        End If
                    ElseIf shortar4 = "" Then
                        If (aunblock <> shortar3 And aunblock <> shortar2 And aunblock <> shortar1) Then
                            Dim tempfile = getAlbumImage(art4, alb)
                            If tempfile <> "" Then
                                shortar4 = aunblock
                                shortal4 = tempfile
                                ' Four distinct images is the most the result can hold, so the
                                ' scan stops at the fourth.
                                Exit For
                            End If
                        End If
                    Else
                        Exit For
                    End If
                End If
            Next

            ' Missing cells are filled by repeating the found images in order. With images A and B
            ' the cells become A,B,A,B; with A, B and C they become A,B,C,A; with only A, all four
            ' cells are A.
            If shortal1 <> "" And shortal2 <> "" And shortal3 <> "" And shortal4 <> "" Then
            ElseIf shortal2 <> "" And shortal3 <> "" And shortal4 <> "" Then
                shortal1 = shortal2
                shortal2 = shortal3
                shortal3 = shortal4
                shortal4 = shortal1
            ElseIf shortal1 <> "" And shortal3 <> "" And shortal4 <> "" Then
                shortal2 = shortal3
                shortal3 = shortal4
                shortal4 = shortal1
            ElseIf shortal1 <> "" And shortal2 <> "" And shortal4 <> "" Then
                shortal3 = shortal4
                shortal4 = shortal1
            ElseIf shortal1 <> "" And shortal2 <> "" And shortal3 <> "" Then
                shortal4 = shortal1
            ElseIf shortal1 <> "" And shortal2 <> "" Then
                shortal3 = shortal1
                shortal4 = shortal2
            ElseIf shortal1 <> "" And shortal3 <> "" Then
                shortal2 = shortal3
                shortal3 = shortal1

                shortal4 = shortal2
            ElseIf shortal1 <> "" And shortal4 <> "" Then
                shortal2 = shortal4
                shortal3 = shortal1
                shortal4 = shortal2

            ElseIf shortal2 <> "" And shortal3 <> "" Then
                shortal1 = shortal2
                shortal2 = shortal3
                shortal3 = shortal1

                shortal4 = shortal2
            ElseIf shortal2 <> "" And shortal4 <> "" Then
                shortal1 = shortal2
                shortal2 = shortal4
                shortal3 = shortal1
                shortal4 = shortal2
            ElseIf shortal3 <> "" And shortal4 <> "" Then
                shortal1 = shortal3
                shortal2 = shortal4
                shortal3 = shortal1
                shortal4 = shortal2
            ElseIf shortal1 <> "" Then
                shortal2 = shortal1
                shortal3 = shortal1
                shortal4 = shortal1
            ElseIf shortal2 <> "" Then
                shortal1 = shortal2
                shortal3 = shortal2
                shortal4 = shortal2
            ElseIf shortal3 <> "" Then
                shortal1 = shortal3
                shortal2 = shortal3
                shortal4 = shortal3
            ElseIf shortal4 <> "" Then
                shortal1 = shortal4
                shortal2 = shortal4
                shortal3 = shortal4
            Else
                shortal1 = ""
                shortal2 = shortal1
                shortal3 = shortal1
                shortal4 = shortal1
            End If

            ' An empty cell becomes "nothing", so the joined string always has four non-empty
            ' fields.
            If shortal1 = "" Then shortal1 = "nothing"
            If shortal2 = "" Then shortal2 = "nothing"
            If shortal3 = "" Then shortal3 = "nothing"
            If shortal4 = "" Then shortal4 = "nothing"

            ' With two images a.jpg and b.jpg the result is "a.jpg:::::b.jpg:::::a.jpg:::::b.jpg".
            artworks = shortal1 & ":::::" & shortal2 & ":::::" & shortal3 & ":::::" & shortal4

            Return artworks

        End Function

        ''' <summary>
        ''' Returns a query-string fragment for the term tm. The libraryloading flag comes first,
        ''' then artst, albm and trck. Each of the last three is yes when at least one audio item's
        ''' artist, album or track name contains tm, ignoring case.
        ''' </summary>
        Public Function getSearchTypes(ByVal tm As String) As String

            Dim toreturn As String = ""
            Dim playlist As WMPLib.IWMPPlaylist
            ' Only items whose MediaType is audio take part in the three scans.
            playlist = itapp.mediaCollection.getByAttribute("MediaType", "audio")
            Dim returnlist As New List(Of String)
            Dim vari As Integer = 0

            Try
                ' While the library is loading, the answer is just "&libraryloading=true" and no
                ' scan runs. An error while reading the flag is treated as not loading.
                If loading = True Then
                    toreturn &= "&libraryloading=true"
                    getSearchTypes = toreturn
                    Exit Function
                Else
                    toreturn &= "&libraryloading=false"
                End If

            Catch

                toreturn &= "&libraryloading=false"

            End Try

            Try
                Dim theartist As String = ""
                ' Only the count of returnlist matters. Each scan stops at its first hit, so the
                ' list holds at most one entry.
                returnlist.Clear()
                For vari = 0 To (playlist.count - 1)
                    theartist = ""
                    theartist = getArtist(playlist.Item(vari))
                    ' Matching is a case-insensitive substring test: tm "bea" matches the artist
                    ' "The Beatles" and gives "&artst=yes". An empty tm is contained in any
                    ' string, so the first item already matches.
                    If LCase(theartist).Contains(LCase(tm)) Then
                        returnlist.Add(theartist)
                        Exit For
                    End If
                Next
                If returnlist.Count > 0 Then
                    toreturn &= "&artst=yes"
                Else
                    toreturn &= "&artst=no"
                End If
            Catch
                ' An exception inside a scan, such as a failed item read, reports that field as no
                ' instead of failing the whole call.
                toreturn &= "&artst=no"
            End Try

            Try
                returnlist.Clear()
                For vari = 0 To (playlist.count - 1)
                    If LCase(playlist.Item(vari).getItemInfo("Album")).Contains(LCase(tm)) Then
                        returnlist.Add(playlist.Item(vari).getItemInfo("Album"))
                        Exit For
                    End If
                Next
                If returnlist.Count > 0 Then
                    toreturn &= "&albm=yes"
                Else
                    toreturn &= "&albm=no"
                End If
            Catch
                toreturn &= "&albm=no"
            End Try

            Try
                returnlist.Clear()
                For vari = 0 To (playlist.count - 1)
                    If LCase(playlist.Item(vari).name).Contains(LCase(tm)) Then
                        returnlist.Add(playlist.Item(vari).name)
                        Exit For
                    End If
                Next
                If returnlist.Count > 0 Then
                    toreturn &= "&trck=yes"
                Else
                    toreturn &= "&trck=no"
                End If
            Catch
                toreturn &= "&trck=no"
            End Try

            ' If the library is not loading and only an album matches, the answer is
            ' "&libraryloading=false&artst=no&albm=yes&trck=no".
            getSearchTypes = toreturn
        End Function

    End Class
End Module
