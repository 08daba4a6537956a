' Classifies iTunes tracks as "music", "musicvideo", "movie", "tv" or "other", keyed by the track
' database ID as a string, and tests whether an ID belongs to a requested type. setTrackType fills
' a caller's Hashtable, getTrackType reads the shared tracktypes collection, and isWantedType
' turns plural library names into singular type names before comparing. setLibraryType points the
' shared artist, album and genre list variables at one library's set and records its name in
' librarytype; getLibraryType reads that name back and falls back to "all". getLibraryTypes
' reports the loading state, and which libraries have content, as a query-string fragment.
Imports System.Web
Imports iTunesLib
Imports WMPLib
Partial Module itunes
#Region "itunes player shared functions"
    Partial Public Class playerfunctions

        ''' <summary>
        ''' A failed lookup or an empty result comes back as "other", so callers always get a type
        ''' name. In VB string comparison, Nothing counts as empty.
        ''' </summary>
        Private Function getTrackType(ByVal id As String) As String
            Try
                Dim typ As String = ""
                typ = tracktypes.Item(id)
                If typ = "" Then
                    typ = "other"
                End If

                Return typ
            Catch ex As Exception
                Return "other"
            End Try
        End Function
        ''' <summary>
        ''' Only file tracks are classified. Other kinds, and tracks whose Kind can't be read, keep
        ''' "other" but are still stored under their ID.
        ''' </summary>
        Private Sub setTrackType(ByVal ct As iTunesLib.IITTrack, ByVal track As iTunesLib.IITFileOrCDTrack, ByRef ttdb As Collections.Hashtable)
            Try
                Dim type As String = "other"
                Dim mediatype As Integer = 0
                mediatype = track.TrackDatabaseID
                Try
                    If ct.Kind = ITTrackKind.ITTrackKindFile Then
                        Dim istrack As Object = False
                        ' A track whose VideoKind can't be read is counted as music rather than
                        ' left as "other".
                        Try
                            If track.VideoKind = ITVideoKind.ITVideoKindNone Then
                                type = "music"
                                istrack = True
                            End If
                        Catch ex As Exception
                            type = "music"
                            istrack = True
                        End Try
                        ' Reached only for file tracks that have a video kind; any kind other than
                        ' the three tested here stays "other".
                        If istrack = False Then
                            If track.VideoKind = ITVideoKind.ITVideoKindMusicVideo Then
                                type = "musicvideo"
                            ElseIf track.VideoKind = ITVideoKind.ITVideoKindMovie Then
                                type = "movie"
                            ElseIf track.VideoKind = ITVideoKind.ITVideoKindTVShow Then
                                type = "tv"
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                ' Hashtable.Add throws on a duplicate key and the outer Catch swallows it. An ID
                ' seen twice therefore keeps the type from its first call.
                ttdb.Add(CStr(mediatype), type)
            Catch exout As Exception
                'do nothing
            End Try
        End Sub
        ''' <summary>
        ''' "all" matches every type; otherwise the comparison ignores case. A Nothing argument
        ''' throws inside the Try and gives False.
        ''' </summary>
        Private Function _isCorrectTrackType(ByVal typ As String, ByVal wanted As String) As Boolean
            Dim iswanted As Boolean = False
            Try
                If wanted.ToLower = "all" Then
                    iswanted = True
                    Exit Try
                End If
                If typ.ToLower = wanted.ToLower Then
                    iswanted = True
                End If
            Catch ex As Exception
                iswanted = False
            End Try
            Return iswanted
        End Function
        ''' <summary>
        ''' Library names are plural for two types but stored types are singular, so "movies"
        ''' becomes "movie" before the compare. "music", "tv" and "all" pass through unchanged.
        ''' </summary>
        Private Function isWantedType(ByVal id As String, ByVal wanted As String) As Boolean
            If wanted = "musicvideos" Then
                wanted = "musicvideo"
            ElseIf wanted = "movies" Then
                wanted = "movie"
            End If
            Dim typ As String = ""
            Try
                ' An empty ID is treated as "other", so it matches only a request for "all" or
                ' "other".
                If id <> "" Then
                    typ = getTrackType(id)
                Else
                    typ = "other"
                End If
                Dim wtd As Boolean = False
                Try
                    wtd = _isCorrectTrackType(typ, wanted)
                Catch ex As Exception
                    wtd = False
                End Try
                Return wtd
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Any name other than the four tested, including "all", selects the _all lists, yet
        ''' librarytype keeps typ exactly as passed. Under On Error Resume Next, a failing
        ''' assignment is skipped and the rest still run.
        ''' </summary>
        Public Sub setLibraryType(ByVal typ As String)
            On Error Resume Next
            If typ = "music" Then
                artistlist = artistlist_music
                artistLetterlist = artistLetterlist_music
                albumLetterlist = albumLetterlist_music
                albumlist = albumlist_music
                genrelist = genrelist_music
                genreartists = genreartists_music
            ElseIf typ = "musicvideos" Then
                artistlist = artistlist_musicvids
                artistLetterlist = artistLetterlist_musicvids
                albumLetterlist = albumLetterlist_musicvids
                albumlist = albumlist_musicvids
                genrelist = genrelist_musicvids
                genreartists = genreartists_musicvids
            ElseIf typ = "movies" Then
                artistlist = artistlist_movies
                artistLetterlist = artistLetterlist_movies
                albumLetterlist = albumLetterlist_movies
                albumlist = albumlist_movies
                genrelist = genrelist_movies
                genreartists = genreartists_movies
            ElseIf typ = "tv" Then
                artistlist = artistlist_tv
                artistLetterlist = artistLetterlist_tv
                albumLetterlist = albumLetterlist_tv
                albumlist = albumlist_tv
                genrelist = genrelist_tv
                genreartists = genreartists_tv
            Else
                artistlist = artistlist_all
                artistLetterlist = artistLetterlist_all
                albumLetterlist = albumLetterlist_all
                albumlist = albumlist_all
                genrelist = genrelist_all
                genreartists = genreartists_all
            End If
            librarytype = typ
        End Sub
        Public Function getLibraryType() As String
            Try
                Dim libtype As String = ""
                ' When no library has been chosen yet, this selects the "all" lists so the shared
                ' list variables are set before use.
                If librarytype = "" Then
                    libtype = "all"
                    Try
                        setLibraryType("all")
                    Catch ex As Exception

                    End Try
                Else
                    libtype = librarytype
                End If
                Return libtype
            Catch ex As Exception
                Return "all"
            End Try
        End Function
        ''' <summary>
        ''' Gives the singular track type that isWantedType compares against. Unknown names give
        ''' "all", which matches every track.
        ''' </summary>
        Public Function getListingType(ByVal libtype As String) As String
            On Error Resume Next
            Dim listtype As String
            If libtype = "music" Then
                listtype = "music"
            ElseIf libtype = "musicvideos" Then
                listtype = "musicvideo"
            ElseIf libtype = "movies" Then
                listtype = "movie"
            ElseIf libtype = "tv" Then
                listtype = "tv"
            Else
                listtype = "all"
            End If
            Return listtype
        End Function
        ''' <summary>
        ''' While loading, only "&amp;libraryloading=true" is returned. With music and TV present,
        ''' the result is
        ''' "&amp;libraryloading=false&amp;hasmusic=true&amp;hasmusicvideos=false&amp;hasmovies=false&amp;hastv=true&amp;sendstatus=success".
        ''' </summary>
        Public Function getLibraryTypes() As String
            On Error Resume Next
            Dim str As String = ""
            If Not loading Then
                str = str & "&libraryloading=false"
            Else

                str = str & "&libraryloading=true"
                Return str
            End If

            If hasmusic Then
                str = str & "&hasmusic=true"
            Else
                str = str & "&hasmusic=false"
            End If

            If hasmusicvids Then
                str = str & "&hasmusicvideos=true"
            Else
                str = str & "&hasmusicvideos=false"
            End If

            If hasmovies Then
                str = str & "&hasmovies=true"
            Else
                str = str & "&hasmovies=false"
            End If

            If hastv Then
                str = str & "&hastv=true"
            Else
                str = str & "&hastv=false"
            End If

            str = str & "&sendstatus=success"

            Return str
        End Function

    End Class

#End Region
End Module
