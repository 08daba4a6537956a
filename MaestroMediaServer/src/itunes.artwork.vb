' Pulls album art from the iTunes COM library and answers search-category queries for a web front
' end. getBaseImageById resolves a track through trackdb, saves its first artwork to a temp file,
' resizes it through misc helpers, then deletes the file. getPlaylistArtwork scans a playlist for
' up to four distinct artist/album images from getAlbumImage and repeats found images to fill any
' gaps. getSearchTypes builds an ampersand-separated key=value string saying whether the library
' is loading and whether artists, albums or song names match a term. Option Strict Off lets the
' Object comparisons below, such as fmat > 0 and tmpa <> "", compile through late binding.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.ServiceProcess
Imports System.Math
Imports Microsoft.Win32
Partial Module itunes
    Partial Public Class playerfunctions

        ''' <summary>
        ''' The art and alb parameters are not read; the track comes only from id via trackdb.
        ''' Returns sendback once an image is written to saveto, or an empty string when the track
        ''' has no artwork.
        ''' </summary>
        Function getBaseImageById(ByVal art As String, ByVal alb As String, ByVal id As String, ByVal typ As String, ByVal saveto As String, ByVal sendback As String)
            Dim tr As iTunesLib.IITTrack
            Dim ptrCmd As String
            Dim myImage As Image
            Dim i As Integer
            Dim filename As String
            filename = HSPI.hs.getAppPath & "/html/homeface/modules/music/_albumimages/_temp/"
            i = 0
            ptrCmd = ""
            Dim j As Integer
            j = 0
            ' trackdb maps the caller's id to a position in the library playlist's track
            ' collection, converted to Integer for the COM indexer.
            tr = itapp.LibraryPlaylist.Tracks.item(CInt(trackdb(id)))
            Dim artcount As Integer
            artcount = tr.Artwork.Count
            ' With zero artwork the loop never runs. Otherwise the Exit For at the end means only
            ' the first artwork item is processed.
            For j = 1 To artcount

                Dim fmat As Object
                fmat = tr.Artwork.Item(j).Format
                Dim ext As String = ""
                ' Formats 1, 2 and 3 give a random file name with a .jpg, .png or .bmp extension.
                ' Any other value leaves ext empty.
                If fmat > 0 Then
                    If fmat = 1 Then ext = misc.RandomNumber() & ".jpg"
                    If fmat = 2 Then ext = misc.RandomNumber() & ".png"
                    If fmat = 3 Then ext = misc.RandomNumber() & ".bmp"
                End If
                tr.Artwork.Item(j).SaveArtworkToFile(filename & ext)
                myImage = Image.FromFile(filename & ext)

                ' Only "center" selects the centre-screen resize; "next" and every other typ value
                ' use the next-image resize.
                If typ = "next" Then
                    misc.resizeNextImage(myImage, saveto)
                ElseIf typ = "center" Then
                    misc.resizeCenterscreenImage(myImage, saveto)
                Else
                    misc.resizeNextImage(myImage, saveto)
                End If
                ' Image.FromFile keeps the file locked until the image is disposed, so Dispose
                ' must come before File.Delete.
                myImage.Dispose()
                File.Delete(filename & ext)
                ptrCmd = sendback
                Exit For
            Next
            getBaseImageById = ptrCmd
        End Function
        Function getPlaylistArtwork(ByVal pname As String) As String
            ' Errors from the COM lookups resume at the next statement instead of propagating to
            ' the caller.
            On Error Resume Next
            Dim pl As iTunesLib.IITPlaylist
            pl = itapp.LibrarySource.Playlists.ItemByName(pname)
            Dim track As iTunesLib.IITFileOrCDTrack
            Dim i As Integer
            i = 0
            ' Four slots: each prevart holds the artist/album key whose image went into the
            ' matching a variable.
            Dim prevart, prevart1, prevart2, prevart3 As String
            prevart = ""
            prevart1 = ""
            prevart2 = ""
            prevart3 = ""
            Dim a, a1, a2, a3 As String
            a = ""
            a1 = ""
            a2 = ""
            a3 = ""
            Dim tst, alb, artst As String
            tst = ""
            alb = ""
            artst = ""
            ' A slot is tried only after every earlier slot is filled, and its key must differ
            ' from the filled keys, so each image comes from a distinct album. If getAlbumImage
            ' returns empty, that slot is retried on later tracks. Filling the fourth slot ends
            ' the scan.
            For i = 1 To pl.Tracks.Count
                track = pl.Tracks.Item(i)
                artst = misc.cropName(track.Artist)
                ' Falls back to AlbumArtist when the cropped Artist is empty. Tracks that still
                ' lack an artist or album are skipped.
                If artst = "" Then
                    artst = misc.cropName(track.AlbumArtist)
                End If

                alb = misc.cropName(pl.Tracks.Item(i).Album)
                If alb <> "" And artst <> "" Then
                    ' Key combining artist and album with a fixed separator, used to tell albums
                    ' apart.
                    tst = artst & "!@#$%" & alb
                    If prevart = "" Then
                        Dim tmpa As Object
                        tmpa = getAlbumImage(artst, alb)
                        If tmpa <> "" Then
                            prevart = tst
                            a = tmpa
                        End If

                    ElseIf prevart1 = "" Then

                        If tst <> prevart Then
                            Dim tmpa As Object
                            tmpa = getAlbumImage(artst, alb)
                            If tmpa <> "" Then
                                prevart1 = tst
                                a1 = tmpa
                            End If
                        End If

                    ElseIf prevart2 = "" Then

                        If tst <> prevart1 And tst <> prevart Then
                            Dim tmpa As Object
                            tmpa = getAlbumImage(artst, alb)
                            If tmpa <> "" Then
                                prevart2 = tst
                                a2 = tmpa
                            End If
                        End If

                    ElseIf prevart3 = "" Then

                        If tst <> prevart2 And tst <> prevart1 And tst <> prevart Then
                            Dim tmpa As Object
                            tmpa = getAlbumImage(artst, alb)
                            If tmpa <> "" Then
                                prevart3 = tst
                                a3 = tmpa
                                Exit For
                            End If
                        End If

                    Else
                        Exit For
                    End If
                End If
            Next
            ' Because slots fill in order, usually only leading slots are set, but every pattern
            ' is handled by repeating images. Example: with a and a1 found, a2=a and a3=a1 give
            ' A,B,A,B. With a, a1 and a2 found, a3=a gives A,B,C,A. With only a found, all four
            ' are A.
            If a <> "" And a1 <> "" And a2 <> "" And a3 <> "" Then ''4 images found
            ElseIf a1 <> "" And a2 <> "" And a3 <> "" Then  ''one blank space preceding
                a = a1
                a1 = a2
                a2 = a3
                a3 = a
            ElseIf a <> "" And a2 <> "" And a3 <> "" Then ''only need one image
                a1 = a2
                a2 = a3
                a3 = a
            ElseIf a <> "" And a1 <> "" And a3 <> "" Then
                a2 = a3
                a3 = a
            ElseIf a <> "" And a1 <> "" And a2 <> "" Then
                a3 = a
            ElseIf a <> "" And a1 <> "" Then ''only need two images
                a2 = a
                a3 = a1
            ElseIf a <> "" And a2 <> "" Then
                a1 = a2
                a2 = a
                a3 = a1
            ElseIf a <> "" And a3 <> "" Then
                a1 = a3
                a2 = a
                a3 = a1
            ElseIf a1 <> "" And a2 <> "" Then
                a = a1
                a1 = a2
                a2 = a
                a3 = a1
            ElseIf a1 <> "" And a3 <> "" Then
                a = a1
                a1 = a3
                a2 = a
                a3 = a1
            ElseIf a2 <> "" And a3 <> "" Then
                a = a2
                a1 = a3
                a2 = a
                a3 = a1
            ElseIf a <> "" Then ''only needs one image
                a1 = a
                a2 = a
                a3 = a
            ElseIf a1 <> "" Then
                a = a1
                a2 = a1
                a3 = a1
            ElseIf a2 <> "" Then
                a = a2
                a1 = a2
                a3 = a2
            ElseIf a3 <> "" Then
                a = a3
                a1 = a3
                a2 = a3
            Else ''no pics found
                a = ""
                a1 = a
                a2 = a
                a3 = a
            End If
            ' Empty slots, only possible when no image was found, become the literal "nothing" so
            ' the caller always receives four fields.
            If a = "" Then a = "nothing"
            If a1 = "" Then a1 = "nothing"
            If a2 = "" Then a2 = "nothing"
            If a3 = "" Then a3 = "nothing"
            ' The result is four image values joined by ":::::", for example
            ' "A:::::B:::::A:::::B".
            getPlaylistArtwork = a & ":::::" & a1 & ":::::" & a2 & ":::::" & a3
        End Function
        ''' <summary>
        ''' Each part is appended as &amp;key=value. While loading is True, the method returns after
        ''' the status and loading flags without searching.
        ''' </summary>
        Function getSearchTypes(ByVal tm As String) As String

            Dim stitem As iTunesLib.IITTrackCollection
            Dim returnstr As String = ""
            Try
                returnstr &= "&sendstatus=success"
                If loading = False Then
                    returnstr &= "&libraryloading=false"
                Else
                    returnstr &= "&libraryloading=true"
                    Return returnstr
                End If
            Catch exx As Exception
                returnstr &= "&libraryloading=false"
            End Try
            ' Each search has its own Try, so a failure reports "no" for that category alone and
            ' the remaining searches still run. Count > 0 means at least one track matched in that
            ' field.
            Try
                stitem = itapp.LibraryPlaylist.Search(tm, iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldArtists)
                If stitem.Count > 0 Then
                    returnstr &= "&artst=yes"
                Else
                    returnstr &= "&artst=no"
                End If
            Catch ex As Exception
                returnstr &= "&artst=no"
            End Try

            Try
                stitem = itapp.LibraryPlaylist.Search(tm, iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldAlbums)
                If stitem.Count > 0 Then
                    returnstr &= "&albm=yes"
                Else
                    returnstr &= "&albm=no"
                End If
            Catch ex As Exception
                returnstr &= "&albm=no"
            End Try
            Try
                stitem = itapp.LibraryPlaylist.Search(tm, iTunesLib.ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
                If stitem.Count > 0 Then
                    returnstr &= "&trck=yes"
                Else
                    returnstr &= "&trck=no"
                End If
            Catch ex As Exception
                returnstr &= "&trck=no"
            End Try
            Return returnstr
        End Function
    End Class
End Module
