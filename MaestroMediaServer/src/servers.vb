''' <summary>
''' Lists servers as "ip:port - name" items with check boxes, taking saved entries ("ip:port:name")
''' from My.Settings.servers and adding servers from broadcastlistener.servers whose ip and port are
''' not already saved. My.Settings.hservs, keyed by "ip:port", holds 1 for an unticked item and 0
''' for a ticked one. servers_Load builds the list, and item_check writes the ticks back into
''' hservs. removebut_Click either toggles a heard server or deletes a saved one. addName either
''' adds an entry or replaces the saved entry at oldip:oldport, then rebuilds the list through
''' servers_Load.
''' </summary>
Public Class servers
    ''' <summary>
    ''' Read only by addName: both fields empty selects adding, and both set selects replacing the
    ''' saved entry at that address.
    ''' </summary>
    Public oldip As String = ""
    Public oldport As String = ""
    ''' <summary>
    ''' True only while removebut_Click runs; item_check then does nothing, and servers_Load skips
    ''' heard servers.
    ''' </summary>
    Public removing As Boolean = False
    Private Sub servers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors do not stop the load; execution carries on with the next statement.
        On Error Resume Next
        Dim serv As String = ""
        Dim serv2 As String = ""
        If My.Settings.servers.Count > 0 Then
            Dim servenum As IEnumerator = My.Settings.servers.GetEnumerator
            While servenum.MoveNext
                serv = servenum.Current
                ' A name keeps any colons it holds.
                Dim servsplit() As String = Split(serv, ":", 3)
                Dim issel As Boolean = True
                If My.Settings.hservs(servsplit(0) & ":" & servsplit(1)) = 1 Then issel = False
                Dim realeditstring As String = servsplit(0) & ":" & servsplit(1) & " - " & servsplit(2)
                Me.serverlist.Items.Add(realeditstring, issel)
            End While
            If TypeOf servenum Is IDisposable Then TryCast(servenum, IDisposable).Dispose()
        End If

        ' A server that is both saved and heard is listed once, under its saved name.
        For Each broadcastserver In broadcastlistener.servers

            serv = broadcastserver
            Dim servsplit() As String = Split(serv, ":", 3)
            Dim inmyserver As Boolean = False
            If My.Settings.servers.Count > 0 Then
                Dim servenum As IEnumerator = My.Settings.servers.GetEnumerator
                While servenum.MoveNext
                    serv2 = servenum.Current
                    ' This split has no limit, so a name holding colons still leaves the ip and
                    ' port as the first two fields, and only those are compared.
                    Dim servsplit2() As String = Split(serv2, ":")
                    If (servsplit(0) = servsplit2(0)) And (servsplit(1) = servsplit2(1)) Then inmyserver = True
                End While
                If TypeOf servenum Is IDisposable Then TryCast(servenum, IDisposable).Dispose()
            End If
            If inmyserver = False And removing = False Then
                Dim issel As Boolean = True
                If My.Settings.hservs(servsplit(0) & ":" & servsplit(1)) = 1 Then issel = False
                Dim realeditstring As String = servsplit(0) & ":" & servsplit(1) & " - " & servsplit(2)
                Me.serverlist.Items.Add(realeditstring, issel)
            End If
        Next

        ' The image follows broadcast.ison and is loaded from a path relative to the working
        ' directory.
        If broadcast.ison = True Then
            Me.brdcastchk.Image = Image.FromFile("server_graphics/checkbox_on.png")
        Else
            Me.brdcastchk.Image = Image.FromFile("server_graphics/checkbox_off.png")
        End If


    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        Me.Close()
    End Sub

    Private Sub addbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addbut.Click
        ' The list is built again from settings by servers_Load the next time this form loads.
        addserver.Show()
        Me.Close()
    End Sub

    Private Sub editbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbut.Click
        ' editserver receives only "ip:port", taken from the item text by parseListName.
        If serverlist.SelectedIndex <> -1 Then
            Dim entry As String = serverlist.SelectedItem
            entry = parseListName(entry)
            editserver.Show()
            editserver.showOldItem(entry)
            Me.Close()
        End If
    End Sub

    Private Sub removebut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles removebut.Click
        On Error Resume Next
        removing = True
        Dim broadnme As String = ""
        Dim brknip As String = ""
        ' A heard server is found by rebuilding each broadcast entry's display text and comparing
        ' it with the selected item. For such a server, removal only flips its tick: a ticked item
        ' is unticked with hservs 1, and an unticked one is ticked with hservs 0.
        If serverlist.SelectedIndex <> -1 Then
            Dim entry As String = serverlist.SelectedItem
            Dim inbroadcast As Boolean = False
            For Each s In broadcastlistener.servers
                broadnme = s
                Dim brankhams() As String = Split(broadnme, ":", 3)
                Dim newname As String = brankhams(0) & ":" & brankhams(1) & " - " & brankhams(2)
                If newname = entry Then
                    inbroadcast = True
                    brknip = brankhams(0) & ":" & brankhams(1)
                End If
            Next
            If inbroadcast = True Then
                If Me.serverlist.CheckedItems.Contains(entry) Then
                    serverlist.SetItemChecked(serverlist.SelectedIndex, False)
                    My.Settings.hservs(brknip) = 1
                Else
                    serverlist.SetItemChecked(serverlist.SelectedIndex, True)
                    My.Settings.hservs(brknip) = 0

                End If
            Else
                serverlist.Items.RemoveAt(serverlist.SelectedIndex)
                Dim newip As String = parseListName(entry)
                Dim nipsplit() As String = Split(newip, ":")
                Dim srvname As String = Mid(entry, InStr(entry, " - ") + 3)
                My.Settings.servers.Remove(nipsplit(0) & ":" & nipsplit(1) & ":" & srvname)
                My.Settings.hservs(nipsplit(0) & ":" & nipsplit(1)) = 1
            End If
        End If
        ' Reset here so later selection changes update hservs again.
        removing = False

    End Sub
    Private Function parseListName(ByVal nm As String) As String
        On Error Resume Next
        parseListName = ""
        Dim srzfromspace() As String = Split(nm, " - ")
        Dim srsplith() As String = Split(srzfromspace(0), ":")
        Dim srzip As String = srsplith(0)
        Dim srzport As String = srsplith(1)
        parseListName = srzip & ":" & srzport
    End Function

    ''' <summary>
    ''' Switches broadcasting to the opposite of broadcast.ison and swaps the box image to match.
    ''' </summary>
    Private Sub brdcastchk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles brdcastchk.Click
        On Error Resume Next
        If broadcast.ison = True Then
            Me.brdcastchk.Image = Image.FromFile("server_graphics/checkbox_off.png")
            broadcast.turnoff()
        Else
            Me.brdcastchk.Image = Image.FromFile("server_graphics/checkbox_on.png")
            broadcast.turnon()
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the hservs flag of every listed item from the current check state, not only the
    ''' changed item; also as the dialog closes, for a box ticked on the item already selected.
    ''' </summary>
    Private Sub item_check(ByVal sender As Object, ByVal e As System.EventArgs) Handles serverlist.SelectedValueChanged, Me.FormClosing
        ' Skipped during removal, so the list changes made by removebut_Click do not rewrite the
        ' flags.
        On Error Resume Next
        If removing = False Then
            Dim alditem As String = ""
            Dim alditem2 As String = ""
            Dim selected2 As Boolean = False
            Dim alditenum As IEnumerator = serverlist.Items.GetEnumerator
            Dim selecteditems As IEnumerator

            While alditenum.MoveNext
                alditem = alditenum.Current
                Dim selected As Boolean = False
                ' For each item, CheckedItems is scanned again to decide 0 for ticked or 1 for
                ' unticked.
                selecteditems = serverlist.CheckedItems.GetEnumerator
                While selecteditems.MoveNext
                    alditem2 = selecteditems.Current
                    If alditem2 = alditem Then selected = True
                End While
                If TypeOf selecteditems Is IDisposable Then TryCast(selecteditems, IDisposable).Dispose()
                alditem = parseListName(alditem)
                Dim adsplit() As String = Split(alditem, ":")
                If selected = True Then
                    My.Settings.hservs(adsplit(0) & ":" & adsplit(1)) = 0
                Else
                    My.Settings.hservs(adsplit(0) & ":" & adsplit(1)) = 1
                End If
                ' The entry whose ip and port equal My.Settings.ipaddress and ipaddy is always set
                ' to 0, whatever its tick.
                If adsplit(0) = My.Settings.ipaddress And adsplit(1) = My.Settings.ipaddy Then
                    My.Settings.hservs(adsplit(0) & ":" & adsplit(1)) = 0
                End If
            End While
            If TypeOf alditenum Is IDisposable Then TryCast(alditenum, IDisposable).Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Empties the list and shows lcirc; addName hides lcirc again.
    ''' </summary>
    Public Sub waitOnName()
        serverlist.Items.Clear()
        lcirc.Active = True
        lcirc.BringToFront()
        lcirc.Show()
    End Sub
    Public Sub addName(ByVal ip As String, ByVal port As String, ByVal nm As String)
        ' servercheck answers from its worker and timer threads.
        If InvokeRequired Then
            Invoke(New Action(Of String, String, String)(AddressOf addName), ip, port, nm)
            Return
        End If
        ' An empty oldip selects adding a new entry.
        If oldip = "" Then
            Try
                Dim serv As String = ""
                'if ip not found in servers and not found in broadcast servers and name is not nothing or a space then add new name
                Dim exists As Boolean = False
                ' Duplicates are matched on ip and port alone, in both the saved and the heard
                ' lists. A duplicate leaves settings unchanged, but the list is still rebuilt.
                Dim servenum As IEnumerator = My.Settings.servers.GetEnumerator
                While servenum.MoveNext
                    serv = servenum.Current
                    Dim servsplit() As String = Split(serv, ":")
                    If servsplit(0) = ip And servsplit(1) = port Then exists = True
                End While
                Dim brdenum As IEnumerator = broadcastlistener.servers.GetEnumerator
                While brdenum.MoveNext
                    serv = brdenum.Current
                    Dim servsplit() As String = Split(serv, ":")
                    If servsplit(0) = ip And servsplit(1) = port Then exists = True
                End While
                If exists = False Then
                    If nm <> "" And nm <> " " Then
                        My.Settings.servers.Add(ip & ":" & port & ":" & nm)
                        My.Settings.hservs(ip & ":" & port) = 0
                    Else
                        My.Settings.servers.Add(ip & ":" & port & ": ")
                        My.Settings.hservs(ip & ":" & port) = 0
                    End If
                End If
                ' servers_Load only appends, so the list must be cleared first or every item would
                ' appear twice.
                serverlist.Items.Clear()
                lcirc.Hide()
                lcirc.SendToBack()
                servers_Load(New System.Object, New System.EventArgs)
            Catch
            End Try
        ElseIf oldip <> "" And oldport <> "" Then
            Dim serv As String = ""
            Dim exists As Boolean = False
            Dim taken As Boolean = False
            Dim oldserv As String = ""
            ' In the edit path, the saved entry at oldip:oldport is located, and any other saved
            ' entry that already holds the new ip and port is noted.
            Dim servenum As IEnumerator = My.Settings.servers.GetEnumerator
            While servenum.MoveNext
                serv = servenum.Current
                Dim servsplit() As String = Split(serv, ":")
                If servsplit(0) = oldip And servsplit(1) = oldport Then
                    exists = True
                    oldserv = serv
                ElseIf servsplit(0) = ip And servsplit(1) = port Then
                    ' Another saved entry already has the new ip and port.
                    taken = True
                End If
            End While
            ' The old entry is removed before the new one is added, so editing only the name or
            ' address replaces it rather than duplicating it. The new entry gets hservs 0, so it
            ' starts ticked.
            If exists And Not taken Then
                My.Settings.servers.Remove(oldserv)
                Try

                    If nm <> "" And nm <> " " Then
                        My.Settings.servers.Add(ip & ":" & port & ":" & nm)
                        My.Settings.hservs(ip & ":" & port) = 0
                    Else
                        My.Settings.servers.Add(ip & ":" & port & ": ")
                        My.Settings.hservs(ip & ":" & port) = 0
                    End If
                    serverlist.Items.Clear()
                    lcirc.Hide()
                    lcirc.SendToBack()
                    servers_Load(New System.Object, New System.EventArgs)
                Catch
                End Try
            Else
                ' A heard server has no saved entry to replace: the list comes back as it was.
                serverlist.Items.Clear()
                lcirc.Hide()
                lcirc.SendToBack()
                servers_Load(New System.Object, New System.EventArgs)
            End If
        Else
            ' Reached when oldip is set but oldport is empty: the list stays empty and only lcirc
            ' is hidden.
            serverlist.Items.Clear()
            lcirc.Hide()
            lcirc.SendToBack()
        End If
    End Sub

End Class
