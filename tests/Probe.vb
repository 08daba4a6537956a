Public Class Probe
    <Fact>
    Public Sub Run()
        Load("wmplayer")
        Dim o As New System.Text.StringBuilder
        Dim cmds As String() = {
            "refreshlibrary",
            "getlibraryinfo|artist",
            "getlibrarytypes",
            "viewlibrary|artists|all",
            "viewlibrary|artists|#",
            "viewlibrary|artists|b",
            "viewlibrary|albums|Abba|||true",
            "viewlibrary|songs|Abba|Gold|||",
            "viewlibrary|albumlist||all||false",
            "viewlibrary|genrelist",
            "viewlibrary|artistbygenre|||pop",
            "viewlibrary|songsbygenre|Abba||pop",
            "viewlibrary|zzz",
            "lookupsongs|artist|Abba",
            "lookupsongs|album|Abba|Gold",
            "lookupsongs|genre|||rock",
            "getsearchtypes|Del",
            "searchlibrary|song|Delta|true",
            "searchlibrary|all|a|false",
            "setlibrary|musicvideos",
            "viewlibrary|artists|all",
            "setlibrary|music",
            "getplaylists|user",
            "getlibraryinfo|albums",
            "getlibraryinfo|genres",
            "detectstatus",
            "playtracks|{00000001-0000-0000-0000-000000000000}:{00000002-0000-0000-0000-000000000000}:{00000004-0000-0000-0000-000000000000}|{00000002-0000-0000-0000-000000000000}",
            "getcurrentinfo",
            "getcurrenttrack",
            "setvolume|40",
            "setvolume|",
            "setplaymode|next",
            "getcurrentinfo",
            "setplaymode|pause",
            "setplaymode|play",
            "setplaymode|last",
            "setplaymode|stop",
            "setshufflemode|on",
            "setrepeatmode|all",
            "setplayerposition|30",
            "setrating|{00000001-0000-0000-0000-000000000000}|60",
            "gettrackinfo|{00000001-0000-0000-0000-000000000000}",
            "settrackinfo|{00000001-0000-0000-0000-000000000000}|genre|Disco",
            "getlyrics",
            "saveplaylist|Mine|{00000001-0000-0000-0000-000000000000}:{00000002-0000-0000-0000-000000000000}:{00000003-0000-0000-0000-000000000000}:{00000004-0000-0000-0000-000000000000}:{00000005-0000-0000-0000-000000000000}:{00000006-0000-0000-0000-000000000000}|true",
            "getplaylists|user",
            "getplaylisttracks|Mine",
            "updateplaylist|Mine|{00000005-0000-0000-0000-000000000000}:{00000004-0000-0000-0000-000000000000}|0",
            "getplaylisttracks|Mine",
            "startplaylist|Mine|0",
            "getplaylistimages|Mine",
            "getimagesforplaylist|Mine",
            "deleteplaylist|Mine",
            "runspotlight|rating|80",
            "runspotlight|1:::::2:::::pop|false",
            "playspotlight|1:::::5:::::2:::::2pac",
            "getrefreshtime",
            "setrefreshtime|0100001|4^^^^^30",
            "getrefreshtime",
            "updatelibrary",
            "nosuch"}
        For Each cs In cmds
            Dim c() As String = cs.Split("|"c)
            Dim a(9) As String
            For i As Integer = 0 To 9
                a(i) = If(i < c.Length, c(i), "")
            Next
            Dim r As String
            Try
                r = HSPI.processRequest(a(0), a(1), a(2), a(3), a(4), a(5), a(6), a(7), a(8), a(9))
            Catch ex As Exception
                r = "EXC " & ex.ToString()
            End Try
            o.AppendLine(String.Join(",", c) & " => " & r)
        Next
        o.AppendLine(String.Join(" ", Directory.GetFiles(Path.Combine(Application.StartupPath, "html", "homeface", "modules", "music"), "*", SearchOption.AllDirectories)))
        File.WriteAllText("/tmp/probe/out.txt", o.ToString())
    End Sub
End Class
