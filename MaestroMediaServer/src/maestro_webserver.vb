''' <summary>
''' Runs an embedded HTTP and HTTPS server control that serves pages from the application's html
''' folder and answers command requests from browser clients. ws_start creates the hidden control,
''' sets it up and starts it, ws_restart stops it and starts it again, and ws_end stops it and sets
''' MMS.doneclosing. GET requests are routed by path to a ping reply, system commands, player
''' commands, a device-specific start page or a file. POST requests always go to the player command
''' dispatcher. Most handlers answer with an empty 200 response when something throws, so clients
''' rarely see an error status.
''' </summary>
Public Class maestro_webserver

    ''' <summary>
    ''' Declared WithEvents so that serv_GET and serv_POST are attached through their Handles
    ''' clauses; ws_start replaces it with a new instance on each start.
    ''' </summary>
    Friend WithEvents serv As AxTormeTor.AxWebServer
    ''' <summary>
    ''' Stays True until ws_start gets past its outer Try, and ws_restart reads it to decide whether
    ''' a previous instance needs stopping.
    ''' </summary>
    Dim nostart As Boolean = True

    ''' <summary>
    ''' Errors in the outer block are rethrown to the caller and leave nostart unchanged. A failure
    ''' inside serv.Start is only shown in a message box, so nostart still becomes False.
    ''' </summary>
    Public Sub ws_start()
        Try
            Dim privateKeyFalse As String = "YOUR-WEBSERVER-LICENSE-KEY"
            serv = New AxTormeTor.AxWebServer

            ' The field is looked up on AxHost itself rather than on the derived control, because
            ' it is declared there as a non-public instance field.
            Dim aBindingFlags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic
            Dim aFieldInfo As System.Reflection.FieldInfo = GetType(AxHost).GetField("licenseKey", aBindingFlags)

            ' The component's own key; a host whose AxHost has no such field needs none.
            If Not aFieldInfo Is Nothing Then aFieldInfo.SetValue(serv, privateKeyFalse)

            ' The key is written before this call, so it is already in place when the underlying
            ' control is created; the control has no visible UI, so it is hidden right away.
            serv.CreateControl()
            serv.Hide()

            ' returnFile and returnXmlResponse build the same html path themselves and do not read
            ' RootDirectory.
            serv.RootDirectory = HSPI.hs.getAppPath & "\html"
            serv.LogDirectory = HSPI.hs.getAppPath & "\weblogs"
            serv.MaxIdleTime = 1
            serv.ClientAuthentication = False
            serv.Protocol = TormeTor.ProtocolConstants.HttpAndHttps
            serv.Certificate = Nothing
            ' A value that converts to zero or less is replaced, so "0" becomes "8080". A
            ' non-numeric value makes CInt throw, and the outer Catch rethrows that to the caller.
            If CInt(My.Settings.ipaddy) <= 0 Then My.Settings.ipaddy = "8080"

            ' The text of this address and the loopback address are passed to Start along with the
            ' value from settings.
            Dim ip As Net.IPAddress = MMS.getIP()
            Try
                serv.Start(My.Settings.ipaddy, -1, ip.ToString, "127.0.0.1")
            Catch ex As Exception

                MsgBox("Error: " & ex.Message & " <> " & ex.StackTrace, MsgBoxStyle.Critical)
            End Try

        Catch ex As Exception
            Throw ex
        End Try
        nostart = False
    End Sub

    ''' <summary>
    ''' Always returns True. Errors from Stop are ignored, for example when serv is Nothing because
    ''' ws_start never ran.
    ''' </summary>
    Public Function ws_end() As Boolean
        ws_end = True
        Try
            serv.Stop()
        Catch
        End Try
        Try
            serv = Nothing
        Catch

        End Try
        MMS.doneclosing = True
    End Function

    ''' <summary>
    ''' Stop is skipped when nostart is True. nostart is set to True before starting, so if ws_start
    ''' throws, the next restart also skips Stop.
    ''' </summary>
    Public Sub ws_restart()
        If nostart = False Then
            Try
                serv.Stop()
            Catch ex As Exception
            End Try
        End If
        nostart = True
        Try
            ws_start()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Collects the request variables into a table and checks the path against each route in turn.
    ''' The first route that matches sends its reply and jumps to the end.
    ''' </summary>
    Private Sub serv_GET(ByVal sender As Object, ByVal e As AxTormeTor._IWebServerEvents_GetEvent) Handles serv.Get
        Dim sResp As TormeTor.Response = Nothing
        Try
            ' Exiting here sends no response and also skips the idle-time reset at the end of the
            ' handler.
            If MMS.novalidation = True Then Exit Sub
            Dim v As TormeTor.HttpVariable
            Dim r As TormeTor.Request
            Dim s As String = ""
            r = e.request
            sResp = e.response
            sResp.Delay = False
            Dim fs As TormeTor.HttpVariables = r.Variables
            ' When a name repeats, the later value overwrites the earlier one. A lookup for a
            ' missing name gives Nothing, which VB string comparisons treat as equal to "".
            Dim sVals As New Hashtable
            sVals.Clear()
            For Each v In fs
                sVals(v.Name) = misc.decode(v.Value)
            Next
            If r.FileName = "/ping" Then
                s = "here"
                Call returnResponse(s, sResp)
                GoTo jump
            End If
            If r.FileName = "/systempoll" Then
                Dim command As String = sVals("command")
                ' Lists the subfolder names under skins\core. With folders A and B the reply is
                ' "&skinpacks=" plus the encoded "A|||B", followed by the fixed modules text.
                If command = "getquicklaunchlists" Then
                    Dim nums As Object = 0
                    Dim m As Object = CreateObject("Scripting.FileSystemObject")
                    Dim s2 As String = HSPI.hs.getAppPath() & "\html\homeface\skins\core"
                    Dim folder As Object = m.GetFolder(s2)
                    Dim i As Object, skins() As String
                    For Each i In folder.SubFolders
                        ' The array grows by one slot per folder; nums is an Object, so the
                        ' increment is late-bound.
                        ReDim Preserve skins(nums)
                        skins(nums) = i.name
                        nums = nums + 1
                    Next

                    s &= "&skinpacks=" & misc.encode(Join(skins, "|||"))

                    s &= "&modules=music^^^registered"

                ElseIf command = "setmoduleproperty" Then
                    ' A missing or empty property name skips the call, but success is reported
                    ' either way.
                    If sVals("property") <> "" Then
                        Call HSPI.setModuleProperty(sVals("property"), sVals("value"))
                    End If
                    s = "&status=success"
                Else
                    s = "&command=nothing"
                End If

                Call returnResponse(s, sResp)
                GoTo jump
            End If
            ' Contains matches any path with "/poll" in it, such as "/homeface/poll", and sends it
            ' to the same dispatcher that POST uses.
            If r.FileName.Contains("/poll") Then
                Call evalVals(sVals, sResp)
                GoTo jump
            End If
            ' When the selection cookies are absent or invalid, the user agent decides the page. A
            ' PSP gets the mini/6 cookies and the flash6 page. Windows CE with PPC gets the f6wm5
            ' page without cookies. Any other client gets the selection page.
            If r.FileName = "/" Then
                Dim madeIT As Boolean = selectionMade(e)
                If madeIT = False Then
                    Dim uagent As String = r.Header.Find(TormeTor.HttpLabelConstants.httpUserAgent)
                    If uagent.Contains("PSP") Then
                        Call setSelections("mini", "6", e)
                        Dim f As String = "/"
                        f = getSelectedPage("mini", "6")
                        Call returnFile(f, sResp)
                        GoTo jump
                    Else
                        If uagent.Contains("Windows CE") And uagent.Contains("PPC") Then
                            Dim f As String = "/"
                            f = getSelectedPage("mini", "f6wm5")
                            Call returnFile(f, sResp)
                        Else
                            Call returnFile("/selection", sResp)
                        End If
                        GoTo jump
                    End If

                End If
                'look for cookie and find out what device is selected
                Dim selectedDevice As String = getSelectionDevice(e)
                Dim selectedFlash As String = getSelectionFlash(e)
                Dim file As String = "/"
                ' For example, a device cookie of lsx gives "/", which returnFile turns into
                ' index.html at the html root.
                file = getSelectedPage(selectedDevice, selectedFlash)
                Call returnFile(file, sResp)
                GoTo jump
            End If
            ' Stores the show and flash values as cookies and serves the page they select; for
            ' example, ?show=mini&flash=8 serves index_flash8.html.
            If r.FileName = "/config" Then
                Call setSelections(sVals("show"), sVals("flash"), e)
                Dim f As String = "/"
                f = getSelectedPage(sVals("show"), sVals("flash"))
                Call returnFile(f, sResp)
                GoTo jump
            End If

            ' Paths containing .swf fall through this branch with nothing sent by this handler.
            ' Paths containing .xml are sent as they are, without editHTML substitution.
            If r.FileName.Contains(".swf") Then
            ElseIf r.FileName.Contains(".xml") Then
                Call returnXmlResponse(r.FileName, sResp)
            Else
                Dim f As String = r.FileName
                ' Directory requests ending in "selection/" get index2.html instead of the
                ' index.html that returnFile would choose.
                If f.EndsWith("selection/") Then f = "selection/index2.html"
                Call returnFile(f, sResp)

            End If
' Every route that matched jumps here, so they all reach the idle-time reset below.
jump:
        Catch ex As Exception
            ' sResp is still Nothing if the exception came before it was assigned; the inner Catch
            ' swallows the resulting error.
            Try
                sResp.Status = 200
                sResp.Body = ""
                sResp.Send()
            Catch
            End Try


        End Try
        ' Runs after every handled request, including failed ones, but not after the novalidation
        ' exit.
        e.session.IdleTime = 0
    End Sub
    ''' <summary>
    ''' Parses the variables the same way as serv_GET but ignores the path, so every POST goes to
    ''' evalVals.
    ''' </summary>
    Private Sub serv_POST(ByVal sender As Object, ByVal e As AxTormeTor._IWebServerEvents_PostEvent) Handles serv.Post
        Dim sResp As TormeTor.Response = Nothing
        Try
            Dim v As TormeTor.HttpVariable
            If MMS.novalidation = True Then Exit Sub
            Dim r As TormeTor.Request
            Dim s As String = ""
            r = e.request
            sResp = e.response
            sResp.Delay = False
            Dim fs As TormeTor.HttpVariables = r.Variables
            Dim sVals As New Hashtable
            sVals.Clear()
            For Each v In fs
                sVals(v.Name) = misc.decode(v.Value)
            Next

            Call evalVals(sVals, sResp)

        Catch ex As Exception
            Try
                sResp.Status = 200
                sResp.Body = ""
                sResp.Send()
            Catch

            End Try
        End Try
        e.session.IdleTime = 0
    End Sub

#Region "cookie editors"
    ''' <summary>
    ''' result becomes True only for a device cookie of lsx or mini. An empty flash cookie then
    ''' clears it. If reading a cookie throws, the value reached so far is returned, so a valid
    ''' device with an unreadable flash cookie still returns True.
    ''' </summary>
    Private Function selectionMade(ByRef e As AxTormeTor._IWebServerEvents_GetEvent) As Boolean
        Dim result As Boolean = False
        Try
            Dim i As Integer = 0
            Dim cook1 As String = e.request.Cookies.Item("MMS_SELECTION_DEVICE").Value
            If cook1 = "lsx" Or cook1 = "mini" Then result = True
            If result = True Then
                Dim cook2 As String = e.request.Cookies.Item("MMS_SELECTION_FLASH").Value
                If cook2 = "" Or cook2 = Nothing Then result = False
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns "" when the cookie cannot be read.
    ''' </summary>
    Private Function getSelectionDevice(ByRef e As AxTormeTor._IWebServerEvents_GetEvent) As String
        Dim result As String = ""
        Try
            result = e.request.Cookies.Item("MMS_SELECTION_DEVICE").Value

        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns "" when the cookie cannot be read.
    ''' </summary>
    Private Function getSelectionFlash(ByRef e As AxTormeTor._IWebServerEvents_GetEvent) As String
        Dim result As String = ""
        Try
            result = e.request.Cookies.Item("MMS_SELECTION_FLASH").Value

        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Looks only at cookies already on the response. It overwrites any that match by name and adds
    ''' any that are missing, with an expiry in the year 3000 so the browser keeps them. The True
    ''' result is not used by callers.
    ''' </summary>
    Private Function setSelections(ByVal dv As String, ByVal fl As String, ByRef ea As AxTormeTor._IWebServerEvents_GetEvent) As Boolean
        Try
            Dim foundit As Boolean = False
            Dim gotflash As Boolean = False
            Dim i As Integer = 0
            For i = 0 To ea.response.Cookies.count - 1
                If ea.response.Cookies.Item(i).Name = "MMS_SELECTION_DEVICE" Then
                    ea.response.Cookies.Item(i).Value = dv
                    foundit = True
                End If
                If ea.response.Cookies.Item(i).Name = "MMS_SELECTION_FLASH" Then
                    ea.response.Cookies.Item(i).Value = fl
                    gotflash = True
                End If
            Next
            If foundit = False Then
                Dim cookie As New TormeTor.CookieClass
                cookie.Name = "MMS_SELECTION_DEVICE"
                cookie.Value = dv
                cookie.Expires = New Date(3000, 1, 1)
                ea.response.Cookies.Add(cookie)
            End If
            If gotflash = False Then
                Dim cookie As New TormeTor.CookieClass
                cookie.Name = "MMS_SELECTION_FLASH"
                cookie.Value = fl
                cookie.Expires = New Date(3000, 1, 1)
                ea.response.Cookies.Add(cookie)
            End If

        Catch ex As Exception
        End Try
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Only the mini device maps to a specific page. lsx, unknown devices and empty input all give
    ''' "/". A mini device with an unknown flash code falls back to the flash7 page, so ("mini","9")
    ''' gives index_flash7.html.
    ''' </summary>
    Private Function getSelectedPage(ByVal dv As String, ByVal fl As String) As String
        Dim result As String = "/"
        Try
            If dv = "lsx" Then
                result = "/"
            ElseIf dv = "mini" Then
                If fl = "l2" Then result = "/homeface/mini/index_flashl2.html"
                If fl = "6" Then result = "/homeface/mini/index_flash6.html"
                If fl = "7" Then result = "/homeface/mini/index_flash7.html"
                If fl = "8" Then result = "/homeface/mini/index_flash8.html"
                If fl = "f6wm5" Then result = "/homeface/mini/index_flash6wm5.html"
                If result = "/" Then result = "/homeface/mini/index_flash7.html"
            Else
                result = "/"
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Chooses a reply by the command variable, and the reply text becomes the response body. Most
    ''' commands pass their name to HSPI.processRequest, with up to six request values in fixed
    ''' positions and "" in the unused ones. A missing or unknown command gives
    ''' "&amp;sendstatus=failure".
    ''' </summary>
    Private Sub evalVals(ByVal sVals As Hashtable, ByVal rs As TormeTor.Response)
        Try
            Dim s As String = ""
            Dim action As String = sVals("command")
            If action = "getservername" Then
                ' Unlike the other replies, this one is the bare name with no leading "&".
                If My.Settings.servername <> "" Then
                    s = My.Settings.servername
                Else
                    s = "Maestro Media Server"
                End If
            ElseIf action = "setservervalue" Then
                ' Success is reported even when setServerValue ignores the name.
                setServerValue(sVals("name"), sVals("value"))
                s = "&sendstatus=success"

            ElseIf action = "detectstatus" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "getplayer" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "setplayer" Then
                s = HSPI.processRequest(action, sVals("player"), "", "", "", "", "", "", "", "")

            ElseIf action = "setlibrary" Then
                s = HSPI.processRequest(action, sVals("librarytype"), "", "", "", "", "", "", "", "")

            ElseIf action = "getlibrarytypes" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "setvolume" Then
                s = HSPI.processRequest(action, sVals("volume"), "", "", "", "", "", "", "", "")

            ElseIf action = "setplaymode" Then
                s = HSPI.processRequest(action, sVals("mode"), "", "", "", "", "", "", "", "")

            ElseIf action = "setshufflemode" Then
                s = HSPI.processRequest(action, sVals("mode"), "", "", "", "", "", "", "", "")

            ElseIf action = "setrepeatmode" Then
                s = HSPI.processRequest(action, sVals("mode"), "", "", "", "", "", "", "", "")

            ElseIf action = "getplaylists" Then
                s = HSPI.processRequest(action, sVals("ptype"), "", "", "", "", "", "", "", "")

            ElseIf action = "getcurrentinfo" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "startplaylist" Then
                s = HSPI.processRequest(action, sVals("playlist"), sVals("startsong"), "", "", "", "", "", "", "")

            ElseIf action = "setrating" Then
                s = HSPI.processRequest(action, sVals("songid"), sVals("rating"), "", "", "", "", "", "", "")

            ElseIf action = "setplayerposition" Then
                s = HSPI.processRequest(action, sVals("position"), "", "", "", "", "", "", "", "")

            ElseIf action = "viewlibrary" Then
                s = HSPI.processRequest(action, sVals("viewby"), sVals("artist"), sVals("album"), sVals("genre"), sVals("fetchimages"), sVals("showall"), "", "", "")

            ElseIf action = "getlibraryinfo" Then
                s = HSPI.processRequest(action, sVals("type"), "", "", "", "", "", "", "", "")

            ElseIf action = "saveplaylist" Then
                s = HSPI.processRequest(action, sVals("playlist"), sVals("songids"), sVals("deleteold"), "", "", "", "", "", "")

            ElseIf action = "updateplaylist" Then
                s = HSPI.processRequest(action, sVals("playlist"), sVals("songids"), sVals("startnumb"), "", "", "", "", "", "")

            ElseIf action = "deleteplaylist" Then
                s = HSPI.processRequest(action, sVals("playlist"), "", "", "", "", "", "", "", "")

            ElseIf action = "playtracks" Then
                s = HSPI.processRequest(action, sVals("songids"), sVals("startsong"), "", "", "", "", "", "", "")

            ElseIf action = "getplaylisttracks" Then
                s = HSPI.processRequest(action, sVals("playlist"), "", "", "", "", "", "", "", "")

            ElseIf action = "getplaylistimages" Then
                s = HSPI.processRequest(action, sVals("playlists"), "", "", "", "", "", "", "", "")

            ElseIf action = "getimagesforplaylist" Then
                s = HSPI.processRequest(action, sVals("playlist"), "", "", "", "", "", "", "", "")

            ElseIf action = "lookupsongs" Then
                s = HSPI.processRequest(action, sVals("lookby"), sVals("artist"), sVals("album"), sVals("genre"), "", "", "", "", "")

            ElseIf action = "getsearchtypes" Then
                s = HSPI.processRequest(action, sVals("searchtext"), "", "", "", "", "", "", "", "")

            ElseIf action = "searchlibrary" Then
                s = HSPI.processRequest(action, sVals("searchby"), sVals("searchtext"), sVals("fetchimages"), "", "", "", "", "", "")

            ElseIf action = "getcurrenttrack" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "gettrackinfo" Then
                s = HSPI.processRequest(action, sVals("trackid"), "", "", "", "", "", "", "", "")

            ElseIf action = "settrackinfo" Then
                s = HSPI.processRequest(action, sVals("trackid"), sVals("setting"), sVals("settingvalue"), "", "", "", "", "", "")

            ElseIf action = "refreshlibrary" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "updatelibrary" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "getrefreshtime" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "setrefreshtime" Then
                s = HSPI.processRequest(action, sVals("refreshdays"), sVals("refreshtime"), "", "", "", "", "", "", "")

            ElseIf action = "getlyrics" Then
                s = HSPI.processRequest(action, "", "", "", "", "", "", "", "", "")

            ElseIf action = "runspotlight" Then
                s = HSPI.processRequest(action, sVals("spotlight"), sVals("fetchimages"), "", "", "", "", "", "", "")

            ElseIf action = "playspotlight" Then
                s = HSPI.processRequest(action, sVals("spotlight"), "", "", "", "", "", "", "", "")

            ElseIf action = "addserver" Then
                ' The server-list commands call their own HSPI functions, not processRequest.
                s = HSPI.addServer(sVals("name"), sVals("ip"), sVals("port"), sVals("visible"))

            ElseIf action = "editserver" Then
                s = HSPI.editServer(sVals("oldip"), sVals("oldport"), sVals("name"), sVals("ip"), sVals("port"), sVals("visible"))

            ElseIf action = "getservers" Then
                ' CStr turns the HSPI result into the reply text.
                s = CStr(HSPI.getServers)
            ElseIf action = "removeserver" Then
                s = HSPI.removeServer(sVals("ip"), sVals("port"))

            ElseIf action = "getversion" Then
                s = "&version=" & MMS.getVersion() & "&sendstatus=success"
            Else
                s = "&sendstatus=failure"
            End If
            Call returnResponse(s, rs)
        Catch ex As Exception
            Try
                rs.Status = 200
                rs.Body = ""
                rs.Send()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Wraps the text in a stream and always sends status 200. If sending fails, it retries once
    ''' with an empty body.
    ''' </summary>
    Private Sub returnResponse(ByVal data As String, ByVal rs As TormeTor.Response)
        Try
            Dim stream As New TormeTor.DartStream
            stream.Write(data)
            rs.Status = 200
            rs.Body = stream
            rs.Send()

        Catch ex As Exception
            Try
                rs.Status = 200
                rs.Body = ""
                rs.Send()
            Catch
            End Try
        End Try
    End Sub
    Private Sub returnXmlResponse(ByVal fl As String, ByVal rs As TormeTor.Response)
        Try
            Dim stream As New TormeTor.DartStream
            ' fl usually begins with "/", giving a mixed path such as "...\html\/a.xml";
            ' Path.GetFullPath in isInsideHtmlRoot normalizes it before the check.
            Dim fle As String = HSPI.hs.getAppPath() & "\html\" & fl
            Dim fd As String = ""
            If isInsideHtmlRoot(fle) AndAlso System.IO.File.Exists(fle) = True Then
                fd = System.IO.File.ReadAllText(fle)
                stream.Write(fd)
                rs.Status = 200
                rs.Header.Add(TormeTor.HttpLabelConstants.httpContentType, "text/*")
                rs.Body = stream
                rs.Send()
            Else
                stream.Write("404 Not Found")
                rs.Status = 404
                rs.Body = stream
                rs.Send()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & "<>" & ex.StackTrace, MsgBoxStyle.Critical)
            Try
                rs.Status = 200
                rs.Body = ""
                rs.Send()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Turns the request path into a file under html. Paths that look like directories get
    ''' index.html added. .html content goes through editHTML, .jpg, .gif and .png are not sent
    ''' here, and any other file is read and sent as text.
    ''' </summary>
    Private Sub returnFile(ByVal fl As String, ByVal rs As TormeTor.Response)
        Try
            Dim stream As New TormeTor.DartStream
            Dim fld As String = HSPI.hs.getAppPath() & "\html\" & fl
            Dim fd As String = ""
            ' For example, "/" becomes "...\html\/index.html".
            If fld.EndsWith("/") Then fld = fld & "index.html"
            ' Only the part after the application path is checked for a dot, so a dot in the
            ' install folder does not count. For example, "/selection" becomes
            ' "...\html\/selection/index.html".
            If fld.Substring(HSPI.hs.getAppPath().Length).Contains(".") = False And fld.EndsWith("/") = False Then fld = fld & "/index.html"

            ' A path outside html, or a file that does not exist, gets no response from this
            ' method.
            If isInsideHtmlRoot(fld) AndAlso System.IO.File.Exists(fld) = True Then
                If fld.EndsWith(".html") Then
                    fd = editHTML(System.IO.File.ReadAllText(fld))
                    stream.Write(fd)
                    rs.Status = 200
                    rs.Body = stream
                Else
                    If fld.EndsWith(".jpg") Then
                    ElseIf fld.EndsWith(".gif") Then
                    ElseIf fld.EndsWith(".png") Then
                    Else
                        fd = System.IO.File.ReadAllText(fld)
                        stream.Write(fd)
                        rs.Status = 200
                        rs.Body = stream
                        rs.Send()
                    End If
                End If

            End If
        Catch ex As Exception
            Try
                rs.Status = 200
                rs.Body = ""
                rs.Send()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Both paths are made absolute first, so ".." segments are resolved before the check; for
    ''' example, "...\html\/../x.txt" becomes "...\x.txt" and fails. The trailing separator on root
    ''' stops a sibling folder such as html2 from matching. Any path that GetFullPath rejects
    ''' returns False.
    ''' </summary>
    Private Function isInsideHtmlRoot(ByVal fullName As String) As Boolean
        Try
            Dim root As String = System.IO.Path.GetFullPath(HSPI.hs.getAppPath() & "\html\")
            If Not root.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then root &= System.IO.Path.DirectorySeparatorChar
            Dim target As String = System.IO.Path.GetFullPath(fullName)
            Return target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills the {###port###} token from MMS.sPort.Text and the {###minicolor###} token from
    ''' settings. If a replacement throws, the text as it stood before that step is returned.
    ''' </summary>
    Private Function editHTML(ByVal ct As String) As String
        Dim result As String = ""
        Try
            result = ct
            result = result.Replace("{###port###}", MMS.sPort.Text)
            result = result.Replace("{###minicolor###}", getServerValue("minicolor"))

        Catch ex As Exception

        End Try

        Return result
    End Function

    ' A client may set only the values its pages read; the other settings stay the server's own.
    Private Sub setServerValue(ByVal nm As String, ByVal vl As String)
        Try
            ' Any name other than minicolor is ignored silently.
            If nm = "minicolor" Then My.Settings(nm) = vl
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns "" when the setting does not exist or cannot be converted to text.
    ''' </summary>
    Private Function getServerValue(ByVal nm As String) As String
        Dim result As String
        Try
            result = CStr(My.Settings(nm))
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function
End Class
