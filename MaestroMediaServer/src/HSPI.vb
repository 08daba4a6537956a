' Runs a media-server plugin that sends text commands to one of two player-specific library
' objects, "itunes" or "wmplayer", held in the late-bound shared field mlibrary. start prepares
' the module ini, creates the player object, loads the cached library snapshot and arms a
' once-a-minute rebuild timer. processRequest then sends each command to mlibrary and returns an
' ampersand-delimited status string. The shared flag initial_reload links the steps: a failed
' snapshot read or a player change raises it, and the next ordinary request rebuilds the library
' before it is served. Module settings live in a key|||||value ini file, and remote servers are
' kept in application settings as ip:port:name strings.
Imports System.Web
Imports System.Threading

Public Class HSPI
    ''' <summary>
    ''' The library object for the active player, declared without a type so every call on it is
    ''' late-bound and resolved at run time. Each method called on it here, such as loadLibrary,
    ''' setLibraryType or getArtists, must therefore exist on both player classes. setPlayer
    ''' discards and replaces it, and readSettingsFromFile fills its list and hash fields from the
    ''' snapshot file.
    ''' </summary>
    Public Shared mlibrary
    Public Shared mmslicense As DeployLX.Licensing.v3.SecureLicense
    Public Shared LOGGING_ENABLED As Boolean
    ''' <summary>
    ''' When this is False, appdebug writes nothing at all, and that includes every hs.writelog
    ''' message, because writelog only forwards to appdebug.
    ''' </summary>
    Public Shared DEBUG = True  'Set Debug True to Write to debug.log
    ''' <summary>
    ''' Stays empty until start builds the real path. appdebug calls made before then try to write
    ''' to an empty path, and On Error Resume Next swallows the resulting error, so those entries
    ''' are lost.
    ''' </summary>
    Public Shared DEBUG_FILE = ""
    ''' <summary>
    ''' getPlayer reports any value other than the two known names as an empty string, and setPlayer
    ''' only ever stores one of the two names.
    ''' </summary>
    Public Shared playerselection As String = ""    'The Player Handler Name (itunes|wmplayer)
    Public Shared lastTuneName, lastTunePath, lastTuneLargePath, lastTuneCenterscreenPath, lastTuneScreensaverPath, nextTuneSsaverPath, prevTuneSsaverPath, nextTuneName, nextTunePath, nextTuneArtist, prevTuneName, prevTunePath, prevTuneArtist As String
    ''' <summary>
    ''' Stays False until the first setPlayer call. From then on, each setPlayer call kills the
    ''' previous library object before it creates a new one.
    ''' </summary>
    Public Shared module_started As Boolean = False 'When Using Both Library Types The Plugin Needs To Know If The Library Was Changed
    ''' <summary>
    ''' Keeping the timer in a shared field keeps a reference to it, so the garbage collector does
    ''' not reclaim it and stop the minute ticks.
    ''' </summary>
    Public Shared rtimer As Threading.Timer
    Public Shared rcallback As New System.Threading.TimerCallback(AddressOf Maestro_Media_Server.HSPI.musicTimerFired)
    ''' <summary>
    ''' A string of day flags where positions 1 to 7 map to Sunday to Saturday and a "1" selects
    ''' that day. For example, "0100010" selects Monday and Friday. An empty string means no day is
    ''' selected.
    ''' </summary>
    Public Shared REFRESH_DAYS As String = ""
    ''' <summary>
    ''' Holds the hour and minute joined by "^^^^^". For example, "3^^^^^15" means 03:15.
    ''' musicTimerFired ignores any value that does not split into exactly two parts.
    ''' </summary>
    Public Shared REFRESH_TIME As String = ""
    ''' <summary>
    ''' Raised when the snapshot could not be loaded or the player was changed. processRequest then
    ''' rebuilds the library before serving the next command, and refreshLibrary lowers the flag
    ''' again.
    ''' </summary>
    Public Shared initial_reload As Boolean = False 'Has the library been rebuilt on startup
    Public Shared nowplaying_playlist_name As String = "_MaestroPlayNow_"   'This playlist is always not visible
    Private Const CA_MUSIC = 32
    Private Const FOR_READING = 1, FOR_WRITING = 2, FOR_APPENDING = 8
    Private Const EV_TYPE_AUDIO As Short = 8
    ''' <summary>
    ''' Path of the library snapshot file that readSettingsFromFile loads through staticinfo. start
    ''' must set it before readSettingsFromFile runs, or the existence check fails and a rebuild is
    ''' flagged.
    ''' </summary>
    Public Shared varoutfile = ""

    ''' <summary>
    ''' Appends one line to the debug log. Once the file grows past 100000 bytes, the next call
    ''' deletes it and starts a fresh file that holds only the new entry, so the log stays near that
    ''' size.
    ''' </summary>
    Public Shared Sub appdebug(ByVal txt As String)
        ' Any file error is dropped here, so logging can never raise an exception into its
        ' callers, including the timer thread and the request handler.
        On Error Resume Next
        'Writes Supplied String To The Debug Log File
        If DEBUG = True Then
            If IO.File.Exists(DEBUG_FILE) Then
                Dim finfo1 As IO.FileInfo
                finfo1 = New IO.FileInfo(DEBUG_FILE)
                ' This is a size check in bytes. Plain-ASCII entries are written, so the count is
                ' close to the number of characters.
                If finfo1.Length > 100000 Then
                    IO.File.Delete(DEBUG_FILE)
                    IO.File.WriteAllBytes(DEBUG_FILE, System.Text.Encoding.ASCII.GetBytes(txt))
                Else
                    IO.File.AppendAllText(DEBUG_FILE, txt & vbCrLf)
                End If
            Else
                ' The first entry of a new file is written as raw ASCII bytes, with no line break
                ' appended.
                IO.File.WriteAllBytes(DEBUG_FILE, System.Text.Encoding.ASCII.GetBytes(txt))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings the plugin up, and the order of its steps matters. The ini rename and merge come
    ''' first, because the later settings reads use moduleinfo.ini. The paths are set before
    ''' readSettingsFromFile, which needs varoutfile. setPlayer runs before the snapshot load so
    ''' that mlibrary exists to receive the cached lists. Each step has its own Try, so one failure
    ''' does not skip the steps after it. The function always returns an empty string.
    ''' </summary>
    Public Shared Function start() As String
        'Brings Plugin Out Of Idle State
        Try
            Dim modfolder1 As String = HSPI.hs.getAppPath & "\html\homeface\modules\music\"
            ' On a first install only the shipped template exists, so it simply becomes the live
            ' file. upgradeINI then finds no template to merge.
            If Not IO.File.Exists(modfolder1 & "moduleinfo.ini") Then
                If IO.File.Exists(modfolder1 & "_moduleinfo.ini") Then
                    IO.File.Move(modfolder1 & "_moduleinfo.ini", modfolder1 & "moduleinfo.ini")
                End If
            End If
        Catch
        End Try
        Try
            ' Merges a newly shipped template into the live ini. It must run before any
            ' getModuleProperty call so that the values read afterwards come from the merged file.
            Call Maestro_Media_Server.HSPI.upgradeINI()
        Catch
        End Try
        Try
            varoutfile = HSPI.hs.getAppPath & "\config\maestromusic\static.out"
            ' From this point on, appdebug and hs.writelog write to html\debug.log under the
            ' application folder.
            DEBUG_FILE = HSPI.hs.getAppPath & "\html\debug.log"
            playerselection = My.Settings.player
            ' Restores the player saved in application settings. This creates mlibrary, and an
            ' unrecognised or empty value falls back to "itunes".
            setPlayer(playerselection)
        Catch x As Exception
            Err.Clear()
        End Try
        Try
            ' Fills mlibrary from the snapshot file. On failure it raises initial_reload, so the
            ' first request rebuilds the library instead.
            Call readSettingsFromFile()
        Catch
            Err.Clear()
        End Try
        ' The first timer delay is ((90 - second) Mod 60) seconds. Started at second 10, it waits
        ' 20 s; at second 40, it waits 50 s; at second 30, it fires at once. Each tick therefore
        ' lands near second 30, and the 60000 ms period keeps it there.
        Try
            ' These values are loaded into the shared fields that musicTimerFired reads.
            ' setRefreshTime updates the same fields at run time.
            REFRESH_DAYS = getModuleProperty("library_rebuild_days")
            REFRESH_TIME = getModuleProperty("library_rebuild_time")
            ' Ticks come once a minute, half-way through it, so musicTimerFired sees every hour
            ' and minute and acts when they equal the configured ones.
            rtimer = New Threading.Timer(rcallback, New Object, ((90 - DateTime.Now.Second) Mod 60) * 1000, 60000)   'Timer Set To Fire Every Minute
        Catch x As Exception
            Err.Clear()
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Merges the shipped template _moduleinfo.ini into the live moduleinfo.ini. It keeps the
    ''' template's lines and layout but carries over the live values for keys that follow the marker
    ''' line. It backs up the template to backupini.ini first, restores that copy if the merge
    ''' fails, and finally deletes both the template and the backup.
    ''' </summary>
    Public Shared Sub upgradeINI()
        Dim fname2, fname1, fname3 As String
        fname1 = ""
        fname2 = ""
        fname3 = ""
        ' Builds the three paths. If the application path cannot be read, it logs the error and
        ' leaves every file untouched.
        Try
            fname2 = HSPI.hs.getAppPath & "\html\homeface\modules\music\_moduleinfo.ini"
            fname1 = HSPI.hs.getAppPath & "\html\homeface\modules\music\moduleinfo.ini"
            fname3 = HSPI.hs.getAppPath & "\html\homeface\modules\music\backupini.ini"
        Catch x As Exception
            HSPI.hs.writelog("ERROR", "Error upgrading module ini: " & x.Message)
            Err.Clear()
            Exit Sub
        End Try
        Try
            ' File.Copy without the overwrite flag throws if backupini.ini already exists. In that
            ' case the sub exits before the merge, and the template remains in place for the next
            ' start.
            If IO.File.Exists(fname2) Then
                IO.File.Copy(fname2, fname3)
            End If
        Catch xx As Exception
            HSPI.hs.writelog("ERROR", "Error backing up module ini before upgrade: " & xx.Message)
            Err.Clear()
            Exit Sub
        End Try
        Try
            Dim dat1 As String = ""
            Dim dat2 As String = ""
            Dim outdat As String = ""
            ' Maps a key to its live value. Only keys met after the marker line with a non-empty
            ' value are collected.
            Dim desclist As New Collections.Hashtable
            ' Once a line starting with "'@@@" is seen, this stays True for the rest of the live
            ' file. Keys above the first marker are therefore never carried into the merged file.
            Dim has_desc As Boolean = False
            Dim curval, curdat, chkval As String
            curval = ""
            curdat = ""
            outdat = ""
            chkval = ""
            desclist.Clear()
            If IO.File.Exists(fname2) Then
                If IO.File.Exists(fname1) Then
                    Dim ar1() As String = IO.File.ReadAllLines(fname1)
                    For Each itm As String In ar1
                        dat1 = itm
                        curdat = dat1
                        Try
                            chkval = ""
                            ' A line shorter than four characters throws here, and the outer Catch
                            ' skips it. Blank lines are skipped the same way.
                            chkval = curdat.Substring(0, 4)
                            If chkval = "'@@@" Then
                                has_desc = True
                            End If
                            ' Skips lines that start with ' (comments) or | . Only key|||||value
                            ' lines take part in the merge.
                            If curdat <> "" And curdat.Substring(0, 1) <> "'" And curdat.Substring(0, 1) <> "|" Then
                                If curdat.Contains("|||||") Then
                                    Dim tkey, tval As String
                                    tkey = ""
                                    tval = ""
                                    Try
                                        ' Splits at the first delimiter. For example,
                                        ' "library_rebuild_days|||||0100010" gives the key
                                        ' "library_rebuild_days" and the value "0100010".
                                        tkey = curdat.Substring(0, curdat.IndexOf("|||||"))
                                        tval = curdat.Substring(curdat.IndexOf("|||||") + 5)
                                        If tkey <> "" And tval <> "" Then
                                            If has_desc = True Then
                                                ' Hashtable.Add throws on a duplicate key, and the
                                                ' Catch swallows it. If a key appears twice, the
                                                ' first value after the marker is kept.
                                                desclist.Add(tkey, tval)
                                            End If
                                        End If
                                    Catch
                                        Err.Clear()
                                    End Try
                                End If
                            End If
                        Catch xyz As Exception
                            Err.Clear()
                        End Try
                    Next
                    ' Second pass, over the template. Every template line is copied in order, and
                    ' only a matching key line has its value replaced by the live one.
                    ar1 = IO.File.ReadAllLines(fname2)
                    For Each itm2 As String In ar1
                        dat1 = itm2
                        curdat = dat1
                        Try
                            If curdat <> "" And curdat.Substring(0, 1) <> "'" And curdat.Substring(0, 1) <> "|" Then
                                If curdat.Contains("|||||") Then
                                    Dim tkey As String = ""
                                    Try
                                        tkey = curdat.Substring(0, curdat.IndexOf("|||||"))
                                        If tkey <> "" Then
                                            If desclist.ContainsKey(tkey) Then
                                                ' An empty live value is never stored, so this check
                                                ' only guards the lookup. When no live value exists,
                                                ' the template default stays.
                                                If desclist(tkey) <> "" Then
                                                    ' For example, a template line
                                                    ' "library_rebuild_days|||||" with a live value
                                                    ' "0100010" becomes
                                                    ' "library_rebuild_days|||||0100010".
                                                    curdat = tkey & "|||||" & desclist(tkey)
                                                End If
                                            End If
                                        End If
                                    Catch
                                        Err.Clear()
                                    End Try
                                End If
                            End If
                        Catch xyz As Exception
                            Err.Clear()
                        End Try
                        ' Each line, including comments and blank lines from the template, is
                        ' written with a CrLf ending, so the output always ends with a line break.
                        outdat = outdat & curdat & vbCrLf
                    Next
                    ' Overwrites the live file with the merged text in one write.
                    IO.File.WriteAllText(fname1, outdat)
                Else
                    ' With no live file there is nothing to merge, so the template itself becomes
                    ' the live file.
                    IO.File.Move(fname2, fname1)
                End If
            End If
        Catch xd As Exception
            ' On any failure of the merge, the live file is rebuilt from the backup copy of the
            ' template.
            Err.Clear()
            Try
                If IO.File.Exists(fname3) Then
                    IO.File.Copy(fname3, fname1)
                End If
            Catch zxz As Exception
                Err.Clear()
            End Try
        End Try
        Try
            ' File.Delete does not throw when the file is already absent. This cleanup runs after
            ' a merge, a move and a restore alike.
            IO.File.Delete(fname2)
            IO.File.Delete(fname3)
        Catch xyz As Exception
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches one client command. val1 names the command, and val2 to val10 are positional
    ''' arguments whose meaning depends on the command. The parameters are untyped, so the
    ''' comparisons and calls below are late-bound. The result is an ampersand-delimited string such
    ''' as "&amp;sendstatus=success", or whatever string mlibrary returns for the command.
    ''' </summary>
    Public Shared Function processRequest(ByVal val1, ByVal val2, ByVal val3, ByVal val4, ByVal val5, ByVal val6, ByVal val7, ByVal val8, ByVal val9, ByVal val10) As String
        'Process The Data Based On The Following Data Variables - $data, $data2, $data3, $data4, $data5, $data6, $data7, $data8, $data9, $data10  
        Dim retval As String = "&sendstatus=success"

        Try
            ' An empty command never reaches the library and yields failure.
            If val1 <> "" Then
                ' A raised initial_reload rebuilds the library once, before the command is served.
                If initial_reload = True And val1 <> "refreshlibrary" And val1 <> "setplayer" Then refreshLibrary()
                If val1 = "detectstatus" Then
                    ' Returns mlibrary's answer as it stands, without wrapping it in a status
                    ' field.
                    retval = mlibrary.isRunning
                ElseIf val1 = "isregistered" Then
                    retval = "&regstatus=succcess"
                ElseIf val1 = "setplayer" Then
                    Call setPlayer(val2)
                    ' Raising the flag makes the next command other than setplayer or
                    ' refreshlibrary rebuild the newly created player's library before it is
                    ' served.
                    initial_reload = True
                    retval = "&sendstatus=success"
                ElseIf val1 = "getplayer" Then
                    retval = "&sendstatus=success&player=" & getPlayer()
                ElseIf val1 = "setlibrary" Then
                    ' The success string is returned without checking what setLibraryType does.
                    mlibrary.setLibraryType(val2)
                    retval = "&sendstatus=success"
                ElseIf val1 = "getlibrarytypes" Then
                    retval = mlibrary.getLibraryTypes
                ElseIf val1 = "setvolume" Then
                    retval = mlibrary.setVolume(val2)
                ElseIf val1 = "setplaymode" Then
                    retval = mlibrary.setPlayMode(val2)
                ElseIf val1 = "setshufflemode" Then
                    retval = mlibrary.turnShuffle(val2)
                ElseIf val1 = "setrepeatmode" Then
                    retval = mlibrary.turnRepeat(val2)
                ElseIf val1 = "getplaylists" Then
                    retval = mlibrary.getPlaylists(val2)
                ElseIf val1 = "getcurrentinfo" Then
                    retval = mlibrary.getCurrentInfo
                ElseIf val1 = "startplaylist" Then
                    retval = mlibrary.startPlaylist(val2, val3)
                ElseIf val1 = "setrating" Then
                    retval = mlibrary.setRating(val2, val3)
                ElseIf val1 = "setplayerposition" Then
                    retval = mlibrary.setPlayerPosition(val2)
                ElseIf val1 = "viewlibrary" Then
                    ' Each view reads different argument positions. Artists use val3, albums use
                    ' val3 and val6, songs use val3, val4 and val7, the album list uses val4 and
                    ' val6, and genre views use val5, with val3 as the artist when one is needed.
                    If val2 = "artists" Then
                        retval = mlibrary.getArtists(val3)
                    ElseIf val2 = "albums" Then
                        retval = mlibrary.getAlbumsForArtist(val3, val6)
                    ElseIf val2 = "songs" Then
                        retval = mlibrary.getSongsForAlbum(val3, val4, val7)
                    ElseIf val2 = "albumlist" Then
                        retval = mlibrary.getAlbums(val4, val6)
                    ElseIf val2 = "genrelist" Then
                        ' Only the genre list is prefixed with the active player name. The rest of
                        ' the string comes from mlibrary.
                        retval = "&player=" & getPlayer() & mlibrary.getGenreList
                    ElseIf val2 = "artistbygenre" Then
                        retval = mlibrary.getArtistsByGenre(val5)
                    ElseIf val2 = "songsbygenre" Then
                        retval = mlibrary.getSongsForArtistByGenre(val3, val5)
                    Else
                        ' An unknown view type falls back to all artists.
                        retval = mlibrary.getArtists("all")
                    End If
                ElseIf val1 = "getlibraryinfo" Then
                    retval = mlibrary.getLibraryInfo(val2)
                ElseIf val1 = "saveplaylist" Then
                    retval = mlibrary.savePlaylist(val2, val3, val4)
                ElseIf val1 = "updateplaylist" Then
                    retval = mlibrary.updatePlaylist(val2, val3, val4)
                ElseIf val1 = "deleteplaylist" Then
                    retval = mlibrary.deletePlaylist(val2)
                ElseIf val1 = "playtracks" Then
                    retval = mlibrary.playTracks(val2, val3)
                ElseIf val1 = "getplaylisttracks" Then
                    retval = mlibrary.getPlaylistTracks(val2)
                ElseIf val1 = "getplaylistimages" Then
                    retval = mlibrary.getPlaylistImages(val2)
                ElseIf val1 = "getimagesforplaylist" Then
                    retval = mlibrary.getImagesForPlaylist(val2)
                ElseIf val1 = "lookupsongs" Then
                    If val2 = "artist" Then
                        ' The same sentinel string is passed as the album here and as the artist
                        ' in the genre case. Artist-only and genre-only lookups therefore reuse
                        ' the album and artist-by-genre queries.
                        retval = mlibrary.getSongsForAlbum(val3, "!@#$%SHOWALL!@#$%", "")
                    ElseIf val2 = "album" Then
                        retval = mlibrary.getSongsForAlbum(val3, val4, "")
                    ElseIf val2 = "genre" Then
                        retval = mlibrary.getSongsForArtistByGenre("!@#$%SHOWALL!@#$%", val5)
                    ElseIf val2 = "artistbygenre" Then
                        retval = mlibrary.getSongsForArtistByGenre(val3, val5)
                    Else
                        retval = "&sendstatus=failure"
                    End If
                ElseIf val1 = "getsearchtypes" Then
                    retval = mlibrary.getSearchTypes(val2)
                ElseIf val1 = "searchlibrary" Then
                    retval = mlibrary.searchLibrary(val2, val3, val4)
                ElseIf val1 = "getcurrenttrack" Then
                    retval = mlibrary.getCurrentTrack
                ElseIf val1 = "gettrackinfo" Then
                    retval = mlibrary.getTrackInfo(val2)
                ElseIf val1 = "settrackinfo" Then
                    retval = mlibrary.setTrackInfo(val2, val3, val4)
                ElseIf val1 = "refreshlibrary" Then
                    ' This command and setplayer are left out of the rebuild check above, so an
                    ' explicit refresh does not load the library twice.
                    retval = refreshLibrary()
                ElseIf val1 = "updatelibrary" Then
                    retval = updateLibrary()
                ElseIf val1 = "getrefreshtime" Then
                    retval = getRefreshTime()
                ElseIf val1 = "setrefreshtime" Then
                    retval = setRefreshTime(val2, val3)
                ElseIf val1 = "getlyrics" Then
                    retval = mlibrary.getLyrics()   'Get Lyrics For Current Track
                ElseIf val1 = "runspotlight" Then
                    retval = mlibrary.runSpotlight(val2, val3, False)
                ElseIf val1 = "playspotlight" Then
                    retval = mlibrary.playSpotlight(val2)
                Else
                    retval = "&sendstatus=failure"
                End If
            Else
                retval = "&sendstatus=failure"
            End If
            ' A late-bound call can hand back the text "undefined". That result is reported to the
            ' client as a failure.
            If retval = "undefined" Then
                retval = "&sendstatus=failure"
            End If
        Catch y As Exception
            ' Any exception becomes a text reply that starts with the player name in upper case,
            ' so the client always gets a string back.
            retval = UCase(playerselection) & " Experienced Error: (" & Err.Description & ") On Line Number: " & Err.Erl()
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Rebuilds the whole library while the loading warning is shown, and clears initial_reload
    ''' first. On Error Resume Next means the warning is always stopped and success is always
    ''' returned, even if loadLibrary fails.
    ''' </summary>
    Public Shared Function refreshLibrary() As String
        On Error Resume Next
        Dim retval As String = ""
        MMS.showLoadingWarning()
        initial_reload = False
        mlibrary.loadLibrary()
        MMS.stopLoadingWarning()
        retval = "&sendstatus=success"
        Return retval
    End Function

    ''' <summary>
    ''' The same rebuild as refreshLibrary, but without showing or stopping the loading warning.
    ''' </summary>
    Public Shared Function refreshLibraryWithoutWarning() As String
        On Error Resume Next
        Dim retval As String = ""
        initial_reload = False
        mlibrary.loadLibrary()
        retval = "&sendstatus=success"
        Return retval
    End Function

    ''' <summary>
    ''' Asks mlibrary to add new items without a full rebuild. It does not clear initial_reload, so
    ''' a pending full rebuild still happens on the next request.
    ''' </summary>
    Public Shared Function updateLibrary() As String
        On Error Resume Next
        Dim retval As String = ""
        MMS.showLoadingWarning()
        mlibrary.addNewToLibrary()
        MMS.stopLoadingWarning()
        retval = "&sendstatus=success"
        Return retval
    End Function

    ''' <summary>
    ''' Reads from the ini file rather than from the shared fields, so it reports what is stored on
    ''' disk. For example:
    ''' "&amp;refreshdays=0100010&amp;refreshtime=3^^^^^15&amp;sendstatus=success".
    ''' </summary>
    Public Shared Function getRefreshTime() As String
        On Error Resume Next
        Dim retval As String = ""
        retval = "&refreshdays=" & getModuleProperty("library_rebuild_days")
        retval = retval & "&refreshtime=" & getModuleProperty("library_rebuild_time")
        retval = retval & "&sendstatus=success"
        Return retval
    End Function

    ''' <summary>
    ''' Stores the schedule in both the ini and the shared fields, and the timer uses the new values
    ''' on its next tick. setModuleProperty only replaces keys that already exist, so if a key is
    ''' missing from the ini the change lasts only until the next start.
    ''' </summary>
    Public Shared Function setRefreshTime(ByVal dow As String, ByVal time As String) As String
        On Error Resume Next
        Dim retval As String = ""
        setModuleProperty("library_rebuild_days", dow)
        setModuleProperty("library_rebuild_time", time)
        REFRESH_DAYS = dow
        REFRESH_TIME = time
        retval = retval & "&sendstatus=success"
        Return retval
    End Function

    ''' <summary>
    ''' Loads the cached library snapshot into mlibrary's fields. It tries the same set of reads up
    ''' to three times, then selects the active library type from the cached lists. If the file is
    ''' missing or empty, or all three attempts fail, it raises initial_reload so that the library
    ''' is rebuilt on the next request.
    ''' </summary>
    Public Shared Sub readSettingsFromFile()
        Try
            ' start normally sets the player first. This default only makes sure mlibrary exists
            ' before any of its fields are assigned.
            If getPlayer() = "" Then
                Call setPlayer("itunes")
            End If
            If IO.File.Exists(varoutfile) Then
                ' readFile reports whether the snapshot could be read. The readVar calls below
                ' return the values it loaded, one key per field.
                Dim success As Boolean = staticinfo.readFile()
                If success = True Then
                    Try
                        ' Each library type has the same six values: an artist list, artist
                        ' letters, album letters, an album list, a genre list and a
                        ' genre-to-artist hash. Music videos are stored under keys ending in
                        ' "_musicvideos".
                        mlibrary.artistlist_all = staticinfo.DeserializeList(staticinfo.readVar("artistlist_all"))
                        mlibrary.artistLetterlist_all = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_all"))
                        mlibrary.albumLetterlist_all = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_all"))
                        mlibrary.albumlist_all = staticinfo.DeserializeList(staticinfo.readVar("albumlist_all"))
                        mlibrary.genrelist_all = staticinfo.DeserializeList(staticinfo.readVar("genrelist_all"))
                        mlibrary.genreartists_all = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_all"))

                        mlibrary.artistlist_music = staticinfo.DeserializeList(staticinfo.readVar("artistlist_music"))
                        mlibrary.artistLetterlist_music = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_music"))
                        mlibrary.albumLetterlist_music = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_music"))
                        mlibrary.albumlist_music = staticinfo.DeserializeList(staticinfo.readVar("albumlist_music"))
                        mlibrary.genrelist_music = staticinfo.DeserializeList(staticinfo.readVar("genrelist_music"))
                        mlibrary.genreartists_music = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_music"))

                        mlibrary.artistlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("artistlist_musicvideos"))
                        mlibrary.artistLetterlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_musicvideos"))
                        mlibrary.albumLetterlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_musicvideos"))
                        mlibrary.albumlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("albumlist_musicvideos"))
                        mlibrary.genrelist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("genrelist_musicvideos"))
                        mlibrary.genreartists_musicvids = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_musicvideos"))

                        mlibrary.artistlist_movies = staticinfo.DeserializeList(staticinfo.readVar("artistlist_movies"))
                        mlibrary.artistLetterlist_movies = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_movies"))
                        mlibrary.albumLetterlist_movies = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_movies"))
                        mlibrary.albumlist_movies = staticinfo.DeserializeList(staticinfo.readVar("albumlist_movies"))
                        mlibrary.genrelist_movies = staticinfo.DeserializeList(staticinfo.readVar("genrelist_movies"))
                        mlibrary.genreartists_movies = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_movies"))

                        mlibrary.artistlist_tv = staticinfo.DeserializeList(staticinfo.readVar("artistlist_tv"))
                        mlibrary.artistLetterlist_tv = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_tv"))
                        mlibrary.albumLetterlist_tv = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_tv"))
                        mlibrary.albumlist_tv = staticinfo.DeserializeList(staticinfo.readVar("albumlist_tv"))
                        mlibrary.genrelist_tv = staticinfo.DeserializeList(staticinfo.readVar("genrelist_tv"))
                        mlibrary.genreartists_tv = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_tv"))

                        mlibrary.librarytype = staticinfo.readVar("librarytype")
                        ' CBool throws on text that is not a boolean, and the whole attempt then
                        ' falls through to the next one. Fields already assigned by the failed
                        ' attempt keep their values.
                        mlibrary.hasmusic = CBool(staticinfo.readVar("hasmusic"))
                        mlibrary.hasmusicvids = CBool(staticinfo.readVar("hasmusicvids"))
                        mlibrary.hasmovies = CBool(staticinfo.readVar("hasmovies"))
                        mlibrary.hastv = CBool(staticinfo.readVar("hastv"))
                        mlibrary.tracktypes = staticinfo.DeserializeArtHash(staticinfo.readVar("tracktypes"))
                        mlibrary.playlistart = staticinfo.DeserializeArtHash(staticinfo.readVar("playlistart"))

                        mlibrary.trackdb = staticinfo.DeserializeArtHash(staticinfo.readVar("trackdb"))
                        mlibrary.spot_rtng = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_rtng"))
                        mlibrary.spot_gnr = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_gnr"))
                        mlibrary.spot_yr = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_yr"))
                        mlibrary.spot_bpm = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_bpm"))

                        ' The value is stored exactly as read, with no conversion.
                        mlibrary.tracknumb = staticinfo.readVar("tracknumb")

                        HSPI.hs.writelog("MAESTRO INFO", "Music Database Found, Read Was Success")
                    Catch
                        ' Second attempt. It repeats the same reads from the data staticinfo
                        ' already loaded, and the log line tells which attempt succeeded.
                        Try
                            mlibrary.artistlist_all = staticinfo.DeserializeList(staticinfo.readVar("artistlist_all"))
                            mlibrary.artistLetterlist_all = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_all"))
                            mlibrary.albumLetterlist_all = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_all"))
                            mlibrary.albumlist_all = staticinfo.DeserializeList(staticinfo.readVar("albumlist_all"))
                            mlibrary.genrelist_all = staticinfo.DeserializeList(staticinfo.readVar("genrelist_all"))
                            mlibrary.genreartists_all = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_all"))

                            mlibrary.artistlist_music = staticinfo.DeserializeList(staticinfo.readVar("artistlist_music"))
                            mlibrary.artistLetterlist_music = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_music"))
                            mlibrary.albumLetterlist_music = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_music"))
                            mlibrary.albumlist_music = staticinfo.DeserializeList(staticinfo.readVar("albumlist_music"))
                            mlibrary.genrelist_music = staticinfo.DeserializeList(staticinfo.readVar("genrelist_music"))
                            mlibrary.genreartists_music = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_music"))

                            mlibrary.artistlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("artistlist_musicvideos"))
                            mlibrary.artistLetterlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_musicvideos"))
                            mlibrary.albumLetterlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_musicvideos"))
                            mlibrary.albumlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("albumlist_musicvideos"))
                            mlibrary.genrelist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("genrelist_musicvideos"))
                            mlibrary.genreartists_musicvids = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_musicvideos"))

                            mlibrary.artistlist_movies = staticinfo.DeserializeList(staticinfo.readVar("artistlist_movies"))
                            mlibrary.artistLetterlist_movies = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_movies"))
                            mlibrary.albumLetterlist_movies = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_movies"))
                            mlibrary.albumlist_movies = staticinfo.DeserializeList(staticinfo.readVar("albumlist_movies"))
                            mlibrary.genrelist_movies = staticinfo.DeserializeList(staticinfo.readVar("genrelist_movies"))
                            mlibrary.genreartists_movies = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_movies"))

                            mlibrary.artistlist_tv = staticinfo.DeserializeList(staticinfo.readVar("artistlist_tv"))
                            mlibrary.artistLetterlist_tv = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_tv"))
                            mlibrary.albumLetterlist_tv = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_tv"))
                            mlibrary.albumlist_tv = staticinfo.DeserializeList(staticinfo.readVar("albumlist_tv"))
                            mlibrary.genrelist_tv = staticinfo.DeserializeList(staticinfo.readVar("genrelist_tv"))
                            mlibrary.genreartists_tv = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_tv"))

                            mlibrary.librarytype = staticinfo.readVar("librarytype")
                            mlibrary.hasmusic = CBool(staticinfo.readVar("hasmusic"))
                            mlibrary.hasmusicvids = CBool(staticinfo.readVar("hasmusicvids"))
                            mlibrary.hasmovies = CBool(staticinfo.readVar("hasmovies"))
                            mlibrary.hastv = CBool(staticinfo.readVar("hastv"))
                            mlibrary.tracktypes = staticinfo.DeserializeArtHash(staticinfo.readVar("tracktypes"))
                            mlibrary.playlistart = staticinfo.DeserializeArtHash(staticinfo.readVar("playlistart"))

                            mlibrary.trackdb = staticinfo.DeserializeArtHash(staticinfo.readVar("trackdb"))
                            mlibrary.spot_rtng = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_rtng"))
                            mlibrary.spot_gnr = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_gnr"))
                            mlibrary.spot_yr = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_yr"))
                            mlibrary.spot_bpm = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_bpm"))

                            mlibrary.tracknumb = staticinfo.readVar("tracknumb")

                            HSPI.hs.writelog("MAESTRO INFO", "2nd Try, Music Database Found, Read Was Success")
                        Catch y As Exception
                            ' Third and last attempt. If this one fails too, the code logs the
                            ' error and raises the rebuild flag instead of raising an exception.
                            Try
                                mlibrary.artistlist_all = staticinfo.DeserializeList(staticinfo.readVar("artistlist_all"))
                                mlibrary.artistLetterlist_all = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_all"))
                                mlibrary.albumLetterlist_all = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_all"))
                                mlibrary.albumlist_all = staticinfo.DeserializeList(staticinfo.readVar("albumlist_all"))
                                mlibrary.genrelist_all = staticinfo.DeserializeList(staticinfo.readVar("genrelist_all"))
                                mlibrary.genreartists_all = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_all"))

                                mlibrary.artistlist_music = staticinfo.DeserializeList(staticinfo.readVar("artistlist_music"))
                                mlibrary.artistLetterlist_music = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_music"))
                                mlibrary.albumLetterlist_music = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_music"))
                                mlibrary.albumlist_music = staticinfo.DeserializeList(staticinfo.readVar("albumlist_music"))
                                mlibrary.genrelist_music = staticinfo.DeserializeList(staticinfo.readVar("genrelist_music"))
                                mlibrary.genreartists_music = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_music"))

                                mlibrary.artistlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("artistlist_musicvideos"))
                                mlibrary.artistLetterlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_musicvideos"))
                                mlibrary.albumLetterlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_musicvideos"))
                                mlibrary.albumlist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("albumlist_musicvideos"))
                                mlibrary.genrelist_musicvids = staticinfo.DeserializeList(staticinfo.readVar("genrelist_musicvideos"))
                                mlibrary.genreartists_musicvids = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_musicvideos"))

                                mlibrary.artistlist_movies = staticinfo.DeserializeList(staticinfo.readVar("artistlist_movies"))
                                mlibrary.artistLetterlist_movies = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_movies"))
                                mlibrary.albumLetterlist_movies = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_movies"))
                                mlibrary.albumlist_movies = staticinfo.DeserializeList(staticinfo.readVar("albumlist_movies"))
                                mlibrary.genrelist_movies = staticinfo.DeserializeList(staticinfo.readVar("genrelist_movies"))
                                mlibrary.genreartists_movies = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_movies"))

                                mlibrary.artistlist_tv = staticinfo.DeserializeList(staticinfo.readVar("artistlist_tv"))
                                mlibrary.artistLetterlist_tv = staticinfo.DeserializeList(staticinfo.readVar("artistLetterlist_tv"))
                                mlibrary.albumLetterlist_tv = staticinfo.DeserializeList(staticinfo.readVar("albumLetterlist_tv"))
                                mlibrary.albumlist_tv = staticinfo.DeserializeList(staticinfo.readVar("albumlist_tv"))
                                mlibrary.genrelist_tv = staticinfo.DeserializeList(staticinfo.readVar("genrelist_tv"))
                                mlibrary.genreartists_tv = staticinfo.DeserializeHash(staticinfo.readVar("genreartists_tv"))

                                mlibrary.librarytype = staticinfo.readVar("librarytype")
                                mlibrary.hasmusic = CBool(staticinfo.readVar("hasmusic"))
                                mlibrary.hasmusicvids = CBool(staticinfo.readVar("hasmusicvids"))
                                mlibrary.hasmovies = CBool(staticinfo.readVar("hasmovies"))
                                mlibrary.hastv = CBool(staticinfo.readVar("hastv"))
                                mlibrary.tracktypes = staticinfo.DeserializeArtHash(staticinfo.readVar("tracktypes"))
                                mlibrary.playlistart = staticinfo.DeserializeArtHash(staticinfo.readVar("playlistart"))

                                mlibrary.trackdb = staticinfo.DeserializeArtHash(staticinfo.readVar("trackdb"))
                                mlibrary.spot_rtng = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_rtng"))
                                mlibrary.spot_gnr = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_gnr"))
                                mlibrary.spot_yr = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_yr"))
                                mlibrary.spot_bpm = staticinfo.DeserializeArtHash(staticinfo.readVar("spot_bpm"))

                                mlibrary.tracknumb = staticinfo.readVar("tracknumb")

                                HSPI.hs.writelog("MAESTRO INFO", "3rd Try, Music Database Found, Read Was Success")
                            Catch i As Exception
                                HSPI.hs.writelog("MAESTRO ERROR", "Error Importing Information From Music Database, Reloading Library On Next Access")
                                initial_reload = True   'Needed To Check If The Library Was Rebuilt During Start
                                Err.Clear()
                            End Try
                        End Try
                    End Try
                    ' The lists the commands read are chosen from the cached ones, as after a rebuild.
                    mlibrary.setLibraryType(mlibrary.librarytype)
                Else
                    ' readFile reported failure even though the file exists. No field is assigned,
                    ' and the library is rebuilt on the next request.
                    HSPI.hs.writelog("MAESTRO ERROR", "Music Database Read Failure, File Is Empty, Reloading Library")
                    initial_reload = True   'Needed To Check If The Library Was Rebuilt During Start
                    Err.Clear()
                End If
            Else
                ' No snapshot exists yet, for example before the first rebuild, so a rebuild is
                ' flagged.
                HSPI.hs.writelog("MAESTRO ERROR", "Music Database Read Failure, File Not Found, Reloading Library On Next Access")
                initial_reload = True   'Needed To Check If The Library Was Rebuilt During Start
                Err.Clear()
            End If
        Catch x As Exception
            ' Reached if setPlayer, readFile or the final setLibraryType call throws.
            HSPI.hs.writelog("MAESTRO ERROR", "Error Importing Information From Music Database, Reloading Library On Next Access")
            initial_reload = True   'Needed To Check If The Library Was Rebuilt During Start
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Maps the shared selection to one of the two known names, or to an empty string for anything
    ''' else.
    ''' </summary>
    Public Shared Function getPlayer() As String
        'Return The Music Player Being Used
        On Error Resume Next
        Dim retval As String = ""
        If playerselection = "itunes" Then
            retval = "itunes"
        ElseIf playerselection = "wmplayer" Then
            retval = "wmplayer"
        Else
            retval = ""
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Replaces the library object with a new one for the chosen player and saves the choice to
    ''' application settings, where start reads it on the next run. Any name other than "wmplayer"
    ''' selects "itunes". The new object is initialised but not loaded: start loads it from the
    ''' snapshot, and a setplayer request flags a rebuild.
    ''' </summary>
    Public Shared Sub setPlayer(ByVal pl As String)
        On Error Resume Next
        'Set The Active Music Player Profile
        If module_started = True Then
            ' The old object is killed before the field is cleared, so it can release its player
            ' connection before the new one is created.
            mlibrary.kill()
        Else
            module_started = True
        End If
        ' If kill failed, On Error Resume Next lets the code continue, and the old object is
        ' dropped here anyway.
        mlibrary = Nothing
        If pl = "itunes" Then
            playerselection = "itunes"
            My.Settings.player = "itunes"
            mlibrary = New itunes.playerfunctions()
        ElseIf pl = "wmplayer" Then
            playerselection = "wmplayer"
            My.Settings.player = "wmplayer"
            mlibrary = New wmp.playerfunctions()
        Else
            'Default
            playerselection = "itunes"
            My.Settings.player = "itunes"
            mlibrary = New itunes.playerfunctions()
        End If
        ' initialize is called once per new object. The cached lists are assigned only after this,
        ' by readSettingsFromFile.
        mlibrary.initialize()
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread once a minute; a tick that is still rebuilding does not
    ''' stop the next tick from starting. Which of REFRESH_DAYS and REFRESH_TIME are empty selects
    ''' the mode: neither set means off, time only means daily, days only means 03:01 on those days,
    ''' and both set means those days at that time.
    ''' </summary>
    Public Shared Sub musicTimerFired(ByVal state As Object)
        ' The hour and minute are captured once at the start of the tick and compared with the
        ' configured time below. With one tick per minute, a matching minute triggers at most one
        ' rebuild.
        Dim thour As Integer = DateTime.Now.Hour()
        Dim tmin As Integer = DateTime.Now.Minute()
        Try
            ' Both fields empty is the default state when the ini holds no schedule.
            If REFRESH_DAYS = "" And REFRESH_TIME = "" Then
                'Library Refresh Not Enabled (No Timer | off by default)
                Exit Sub
            ElseIf REFRESH_DAYS = "" And REFRESH_TIME <> "" Then
                'Library Refresh enabled to rebuild every day of the week at the selected time
                Dim pts() As String = Split(REFRESH_TIME, "^^^^^")
                ' Requires exactly two parts. "3^^^^^15" gives pts(0)="3" and pts(1)="15", so the
                ' rebuild runs daily at 03:15. A non-numeric part makes CType throw, and the outer
                ' Catch ends the tick.
                If UBound(pts) = 1 Then
                    If thour = CType(pts(0), Integer) And tmin = CType(pts(1), Integer) Then
                        ' A rebuild runs only when a player has been selected.
                        If playerselection <> "" Then
                            appdebug("Re-building Library For Maestro Media Server")
                            Try
                                ' Runs on the timer's thread-pool thread. On failure it logs and
                                ' stops this tick only, and the next tick still runs.
                                mlibrary.loadLibrary()
                            Catch
                                appdebug("Error Re-building Library For Maestro Media Server")
                                Exit Sub
                            End Try
                            appdebug("Finished Re-building Library For Maestro Media Server")
                        End If
                    End If
                Else
                    'BAD DATA
                End If
            ElseIf REFRESH_DAYS <> "" And REFRESH_TIME = "" Then
                'Library Refresh enabled to rebuild on the specified day(s) of the week at 3AM (a time with low user load)
                Dim dow As System.DayOfWeek
                dow = DateTime.Now.DayOfWeek
                Dim rebuildday As Boolean = False
                ' Mid returns "" past the end of the string, so a flag string shorter than seven
                ' characters simply leaves the later days unselected. For "0100010" on a Monday,
                ' position 2 is "1", so the day matches.
                If Mid(REFRESH_DAYS, 1, 1) = "1" And dow = System.DayOfWeek.Sunday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 2, 1) = "1" And dow = System.DayOfWeek.Monday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 3, 1) = "1" And dow = System.DayOfWeek.Tuesday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 4, 1) = "1" And dow = System.DayOfWeek.Wednesday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 5, 1) = "1" And dow = System.DayOfWeek.Thursday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 6, 1) = "1" And dow = System.DayOfWeek.Friday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 7, 1) = "1" And dow = System.DayOfWeek.Saturday Then
                    rebuildday = True
                Else
                    'Do Nothing
                End If
                If rebuildday = True Then
                    ' This mode uses the fixed time 03:01. The tick near second 30 of that minute
                    ' triggers it.
                    If DateTime.Now.Hour() = 3 And DateTime.Now.Minute() = 1 Then
                        If playerselection <> "" Then
                            appdebug("Re-building Library For Maestro Media Server")
                            Try
                                mlibrary.loadLibrary()
                            Catch
                                appdebug("Error Re-building Library For Maestro Media Server")
                                Exit Sub
                            End Try
                            appdebug("Finished Re-building Library For Maestro Media Server")
                        End If
                    End If
                End If
            Else
                'Library Refresh enabled to rebuild on the specified day(s) of the week at the selected time
                Dim dow As System.DayOfWeek
                dow = DateTime.Now.DayOfWeek
                Dim rebuildday As Boolean = False
                ' The same Sunday-to-Saturday position mapping as the days-only mode, followed by
                ' the configured time check below.
                If Mid(REFRESH_DAYS, 1, 1) = "1" And dow = System.DayOfWeek.Sunday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 2, 1) = "1" And dow = System.DayOfWeek.Monday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 3, 1) = "1" And dow = System.DayOfWeek.Tuesday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 4, 1) = "1" And dow = System.DayOfWeek.Wednesday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 5, 1) = "1" And dow = System.DayOfWeek.Thursday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 6, 1) = "1" And dow = System.DayOfWeek.Friday Then
                    rebuildday = True
                ElseIf Mid(REFRESH_DAYS, 7, 1) = "1" And dow = System.DayOfWeek.Saturday Then
                    rebuildday = True
                Else
                    'Do Nothing
                End If
                If rebuildday = True Then
                    Dim pts() As String = Split(REFRESH_TIME, "^^^^^")
                    ' A REFRESH_TIME value that does not split into exactly two parts means no
                    ' rebuild, even on a selected day.
                    If UBound(pts) = 1 Then
                        If thour = CType(pts(0), Integer) And tmin = CType(pts(1), Integer) Then
                            If playerselection <> "" Then
                                appdebug("Re-building Library For Maestro Media Server")
                                Try
                                    mlibrary.loadLibrary()
                                Catch
                                    appdebug("Error Re-building Library For Maestro Media Server")
                                    Exit Sub
                                End Try
                                appdebug("Finished Re-building Library For Maestro Media Server")
                            End If
                        End If
                    Else
                        'BAD DATA
                    End If
                End If
            End If
        Catch
            ' Any error, such as a non-numeric time, is dropped so that the timer thread keeps
            ' ticking.
            Err.Clear()
        End Try
    End Sub

    Public Shared Sub createPlaylistEvents()
    End Sub

    ''' <summary>
    ''' Rewrites moduleinfo.ini, replacing the value of every line whose key equals ky. A key that
    ''' is not already in the file is never added. Other lines are copied verbatim, all lines end in
    ''' CrLf after the rewrite, and nothing happens if the file is missing.
    ''' </summary>
    Public Shared Sub setModuleProperty(ByVal ky As String, ByVal vl As String)
        Try
            Dim ky1, val1 As String
            ky1 = "" : val1 = "" : Dim FileName1, dat1, dat2, valout As String
            FileName1 = HSPI.hs.getAppPath & "\html\homeface\modules\music\moduleinfo.ini" : dat1 = "" : dat2 = "" : valout = ""
            If IO.File.Exists(FileName1) Then
                Dim ar1() As String = IO.File.ReadAllLines(FileName1)
                For Each itm As String In ar1
                    ' Blank lines, comment lines starting with ' and lines starting with | are
                    ' copied unchanged.
                    dat1 = itm : val1 = dat1 : If val1 <> "" Then
                        If val1.Length > 0 Then
                            If val1.Substring(0, 1) <> "'" And val1.Substring(0, 1) <> "|" Then
                                If val1.Contains("|||||") Then
                                    Dim tkey, tval As String : tkey = "" : tval = ""
                                    Try
                                        ' The key is the text before the first delimiter. For
                                        ' "library_rebuild_time|||||2^^^^^0" with ky
                                        ' "library_rebuild_time" and vl "3^^^^^15", the line
                                        ' becomes "library_rebuild_time|||||3^^^^^15".
                                        tkey = val1.Substring(0, val1.IndexOf("|||||"))
                                        If tkey <> "" Then
                                            If tkey = ky Then
                                                val1 = ky & "|||||" & vl
                                            End If
                                        End If
                                    Catch
                                        Err.Clear()
                                    End Try
                                End If
                            End If
                        End If
                    End If
                    valout = valout & val1 & vbCrLf
                Next
                ' A file with no lines is not rewritten, because there is nothing to keep.
                If valout <> "" Then IO.File.WriteAllText(FileName1, valout)
            End If
        Catch x As Exception
            ' The error text goes only to the debug log. The caller gets no error.
            appdebug(Err.Description)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text after the first delimiter on the first line whose key equals ky, or "" when
    ''' the file, the key or the value is missing. On Error Resume Next turns any read error into
    ''' that same empty result.
    ''' </summary>
    Public Shared Function getModuleProperty(ByVal ky As Object) As String
        On Error Resume Next : Dim ky1, val1, FileName1, dat1, dat2, valout As String : valout = "" : dat1 = "" : dat2 = "" : val1 = "" : FileName1 = "" : FileName1 = HSPI.hs.getAppPath & "\html\homeface\modules\music\moduleinfo.ini"
        If IO.File.Exists(FileName1) Then
            Dim ar1() As String = IO.File.ReadAllLines(FileName1)
            For Each itm As String In ar1
                ' Blank lines and lines starting with ' are skipped. A line starting with "|||||"
                ' has an empty key and never matches.
                dat1 = itm : val1 = dat1 : If val1 <> "" And val1.Substring(0, 1) <> "'" Then
                    If val1.Contains("|||||") = True Then
                        Dim tkey, tval As String : tkey = "" : tval = "" : tkey = val1.Substring(0, val1.IndexOf("|||||")) : tval = val1.Substring(val1.IndexOf("|||||") + 5)
                        If tkey <> "" Then
                            ' The first match wins. setModuleProperty, in contrast, rewrites every
                            ' matching line.
                            If tkey = ky Then : valout = tval : Exit For : End If
                        End If
                    End If
                End If
            Next
        End If : Err.Clear() : Return valout
    End Function

    ''' <summary>
    ''' Builds a numbered list of servers in the form
    ''' "&amp;server1_ip=...&amp;server1_port=...&amp;server1_name=...&amp;server1_visible=true...&amp;num=N".
    ''' Servers found by the broadcast listener come first, then saved servers not already listed,
    ''' then this machine's own address if it is absent. ip:port is the identity used to skip
    ''' duplicates.
    ''' </summary>
    Public Shared Function getServers() As Object
        On Error Resume Next
        'Return A List Of Existing Remote Servers (Located In The Settings)
        'Used As A Backup In Case A Server Does Not Broadcast Existence
        Dim datout As String = "" 'Serverlist
        Dim scount As Integer = 0
        Dim sitem As String = ""  'Server Address Line Data (String)
        Dim sitem2() As String  'Server Address Line Data Parsed (Array)
        Dim servstr As New List(Of String)
        servstr.Clear()

        ' Each entry is expected in the form ip:port:name.
        For Each sitem In broadcastlistener.servers
            ' Entries are split on their first two colons as ip:port:name, so a name keeps its own
            ' colons.
            sitem2 = Split(sitem, ":", 3)
            ' The counter is shared by all three sources, so the numbers run on without gaps and
            ' the final value becomes &num.
            scount = scount + 1
            datout = datout & "&server" & CStr(scount) & "_ip=" & misc.encode(sitem2(0))
            datout = datout & "&server" & CStr(scount) & "_port=" & misc.encode(sitem2(1))
            If sitem2(2) <> "" Or sitem2(2) <> " " Then
                datout = datout & "&server" & CStr(scount) & "_name=" & misc.encode(sitem2(2))
            Else
                datout = datout & "&server" & CStr(scount) & "_name=" & misc.encode(" ")
            End If
            ' A stored value of 1 for ip:port marks the server as hidden. Any other value,
            ' including one that was never set, shows it.
            If My.Settings.hservs(sitem2(0) & ":" & sitem2(1)) = 1 Then
                datout = datout & "&server" & CStr(scount) & "_visible=false"
            Else
                datout = datout & "&server" & CStr(scount) & "_visible=true"
            End If
            ' Records ip:port so that the two later sources do not list this server a second time.
            servstr.Add(sitem2(0) & ":" & sitem2(1))
        Next

        ' Saved servers are added only if the broadcast listener did not already report the same
        ' ip:port.
        For Each sitem In My.Settings.servers
            sitem2 = Split(sitem, ":", 3)
            If servstr.Contains(sitem2(0) & ":" & sitem2(1)) = False Then
                servstr.Add(sitem2(0) & ":" & sitem2(1))
                scount = scount + 1
                datout = datout & "&server" & CStr(scount) & "_ip=" & misc.encode(sitem2(0))
                datout = datout & "&server" & CStr(scount) & "_port=" & misc.encode(sitem2(1))
                If sitem2(2) <> "" Or sitem2(2) <> " " Then
                    datout = datout & "&server" & CStr(scount) & "_name=" & misc.encode(sitem2(2))
                Else
                    datout = datout & "&server" & CStr(scount) & "_name=" & misc.encode(" ")
                End If
                If My.Settings.hservs(sitem2(0) & ":" & sitem2(1)) = 1 Then
                    datout = datout & "&server" & CStr(scount) & "_visible=false"
                Else
                    datout = datout & "&server" & CStr(scount) & "_visible=true"
                End If
            End If
        Next

        ' This machine's own server, built from the ipaddress and ipaddy settings, is listed last
        ' unless one of the earlier sources already included it.
        If servstr.Contains(My.Settings.ipaddress & ":" & My.Settings.ipaddy) = False Then
            scount = scount + 1
            datout = datout & "&server" & CStr(scount) & "_ip=" & misc.encode(My.Settings.ipaddress)
            datout = datout & "&server" & CStr(scount) & "_port=" & misc.encode(My.Settings.ipaddy)
            If My.Settings.servername <> "" Or My.Settings.servername <> " " Then
                datout = datout & "&server" & CStr(scount) & "_name=" & misc.encode(My.Settings.servername)
            Else
                datout = datout & "&server" & CStr(scount) & "_name=" & misc.encode(" ")
            End If
            If My.Settings.hservs(My.Settings.ipaddress & ":" & My.Settings.ipaddy) = 1 Then
                datout = datout & "&server" & CStr(scount) & "_visible=false"
            Else
                datout = datout & "&server" & CStr(scount) & "_visible=true"
            End If
        End If
        ' num equals the highest index used. For example, two discovered servers plus the local
        ' one give "&num=3".
        datout = datout & "&num=" & CStr(scount)
        Return datout
    End Function

    ''' <summary>
    ''' Appends a saved server as ip:port:name and records its visibility under ip:port. Existing
    ''' entries are not checked, so the same server can be saved twice. Only vis equal to "false"
    ''' hides the server.
    ''' </summary>
    Public Shared Function addServer(ByVal nm As String, ByVal ip As String, ByVal prt As String, ByVal vis As String) As Object
        On Error Resume Next
        Dim retval As String = ""
        'Return SUCCESS Or FAILURE As A String
        If Len(ip) > 0 And Len(prt) > 0 Then
            ' A blank name becomes a single space, so the stored entry always has a third field
            ' after splitting.
            If nm = "" Then : nm = " " : End If
            My.Settings.servers.Add(ip & ":" & prt & ":" & nm)
            If vis = "false" Then
                My.Settings.hservs(ip & ":" & prt) = 1
            Else
                My.Settings.hservs(ip & ":" & prt) = 0
            End If
            retval = "&sendstatus=success"
        Else
            retval = "&sendstatus=failure"
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Replaces the saved entry whose first two fields equal oldip and oldprt with the new
    ''' ip:port:name, and records visibility under the new ip:port. The entry moves to the end of
    ''' the list, and the visibility stored under the old ip:port is left as it was.
    ''' </summary>
    Public Shared Function editServer(ByVal oldip As String, ByVal oldprt As String, ByVal nm As String, ByVal ip As String, ByVal prt As String, ByVal vis As String) As Object
        Dim retval As String = ""
        'Return SUCCESS Or FAILURE As A String
        Try
            If oldip.Length > 0 And oldprt.Length > 0 Then
                If ip.Length > 0 And prt.Length > 0 Then
                    If nm = "" Then : nm = " " : End If
                    Dim newpt As String = ip & ":" & prt & ":" & nm
                    Dim pt As String = ""
                    Dim updt As Boolean = False
                    Dim spt As String = ""
                    For Each itm As String In My.Settings.servers()
                        pt = itm
                        Try
                            ' An entry with fewer than two fields throws on the index, and the
                            ' empty Catch skips it. When several entries match, the last one is
                            ' the one replaced.
                            Dim temp() As String = Split(pt, ":")
                            If temp(0) = oldip And temp(1) = oldprt Then
                                updt = True
                                spt = pt
                            End If
                        Catch
                        End Try
                    Next
                    If updt = True Then
                        Try
                            ' The entry is removed and then added, so the edited server appears
                            ' last in the saved list.
                            My.Settings.servers.Remove(spt)
                            My.Settings.servers.Add(newpt)
                            If vis = "false" Then
                                My.Settings.hservs(ip & ":" & prt) = 1
                            Else
                                My.Settings.hservs(ip & ":" & prt) = 0
                            End If
                            retval = "&sendstatus=success"
                        Catch
                            retval = "&sendstatus=failure"
                        End Try
                    Else
                        retval = "&sendstatus=failure"
                    End If
                Else
                    retval = "&sendstatus=failure"
                End If
            Else
                retval = "&sendstatus=failure"
            End If
        Catch
            retval = "&sendstatus=failure"
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Removes one saved entry, the last one whose text begins with "ip:prt". The visibility
    ''' setting for that address is not touched.
    ''' </summary>
    Public Shared Function removeServer(ByVal ip As String, ByVal prt As String) As Object
        On Error Resume Next
        'Return SUCCESS Or FAILURE As A String
        Dim retval As String = ""
        Dim pt As String = ""
        Dim spt As String = ""  'String To Remove

        If Len(ip) > 0 And Len(prt) > 0 Then
            For Each itm As String In My.Settings.servers()
                pt = itm
                If pt.StartsWith(ip & ":" & prt) Then
                    spt = pt
                End If
            Next
            ' If no entry matched, the list is unchanged and failure is returned.
            If spt <> "" Then
                My.Settings.servers.Remove(spt)
                retval = "&sendstatus=success"
            Else
                retval = "&sendstatus=failure"
            End If
        Else
            retval = "&sendstatus=failure"
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Supplies logging and the application path to the rest of this file. writelog only forwards
    ''' to appdebug, so logging follows the DEBUG switch and the size cap.
    ''' </summary>
    Public Class hs
        Public Shared Sub writelog(ByVal category As String, ByVal message As String)
            On Error Resume Next
            ' Joins the category and the message with " , " so that both appear on one log line.
            appdebug(category & " , " & message)   'Adds To The Debug Log
        End Sub

        ''' <summary>
        ''' Returns the folder of the running executable. The ini, snapshot and debug log paths used
        ''' above are all built on this value.
        ''' </summary>
        Public Shared Function getAppPath()
            On Error Resume Next
            Return Application.StartupPath
        End Function
    End Class
End Class
