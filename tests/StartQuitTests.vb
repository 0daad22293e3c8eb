' Form1 and My.Settings are shared by every test, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartQuitTests

    ''' <summary>
    ''' The shared default settings instance is used, so values saved here persist for Form1 and for
    ''' later tests.
    ''' </summary>
    Private ReadOnly Settings As Global.GeocodeApp.My.MySettings = Global.GeocodeApp.My.MySettings.Default

    <Fact>
    Public Sub StartShowsTheSavedSystemAndDatalib()
        ' The values are saved before Form1 is created, so the form reads them when it starts.
        Settings.System = "PRODSYS"
        Settings.Datalib = "TANKLIB"
        Settings.Save()
        Using form As New Form1()
            form.Show()
            Assert.Equal("PRODSYS", form.Controls("TextSystem").Text)
            Assert.Equal("TANKLIB", form.Controls("TextDatalib").Text)
            Assert.Equal("Ready", form.Controls("LabelStatus").Text)
        End Using
    End Sub

    <Fact>
    Public Sub QuitSavesSystemAndDatalibAndCloses()
        Dim form As New Form1()
        form.Show()
        form.Controls("TextSystem").Text = "TESTSYS"
        form.Controls("TextDatalib").Text = "TESTLIB"
        CType(form.Controls("ButtonQuit"), Button).PerformClick()
        Assert.True(form.IsDisposed)
        ' Reload rereads the stored settings, so the assertions check what Quit saved.
        Settings.Reload()
        Assert.Equal("TESTSYS", Settings.System)
        Assert.Equal("TESTLIB", Settings.Datalib)
    End Sub
End Class
