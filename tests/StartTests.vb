<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start: what MMS_Load joins before the licence check, and the check itself.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartBringsThePlayerUp()
        Maestro_Media_Server.My.MySettings.Default.player = "itunes"
        HSPI.start()
        Assert.Equal("itunes", HSPI.getPlayer())
        Assert.NotNull(HSPI.mlibrary)
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "html", "homeface", "modules", "music", "moduleinfo.ini")))
    End Sub

    <Fact>
    Public Sub TheMainFormStartsAndTheLicenceCheckClosesIt()
        Dim main As MMS = Maestro_Media_Server.My.MyProject.Forms.MMS
        ' MMS_Load closes the form itself; Show then finds it disposed.
        Record.Exception(Sub() main.Show())
        Application.DoEvents()
        Assert.True(main.novalidation)
        Assert.Null(HSPI.mmslicense)
        Assert.True(main.doneclosing)
        Assert.True(main.IsDisposed)
    End Sub
End Class
