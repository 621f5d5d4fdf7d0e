''' <summary>Starting the stand-in game, and what decides whether the launcher starts it or shows its window.</summary>
Public Class GameTests
    ''' <summary>A first run from the registry: the notice, then Run enabled; Exit saves path and exe name.</summary>
    Private Shared Sub Configure(launcher As Launcher)
        launcher.SetRegistryPath(launcher.Game)
        launcher.Start()
        Assert.True(launcher.Message() < 150, "the notice")
        Assert.True(launcher.RunEnabled())
        launcher.ExitSaving("MassEffect2.exe")
    End Sub

    ''' <summary>Waits for the game that the launcher has started, and for the launcher to close after its two ticks.</summary>
    Private Shared Sub AssertClosesAfterTheTwoTicks(launcher As Launcher, clock As Stopwatch)
        Dim game = Assert.Single(launcher.Games())
        Dim mask = Launcher.Affinity(game)
        Assert.True(launcher.Program.WaitForExit(20000))
        Assert.InRange(clock.Elapsed.TotalSeconds, 10, 15)
        ' The game runs on. Mono's ProcessorAffinity does nothing on Linux, so its mask is as before.
        Assert.Equal(game, Assert.Single(launcher.Games()))
        Assert.Equal(mask, Launcher.Affinity(game))
        Assert.Equal(launcher.Game, launcher.Saved("ME2Path"))
        Assert.Equal("MassEffect2.exe", launcher.Saved("ME2Exe"))
    End Sub

    <Fact>
    Public Sub ConfiguredStartRunsTheGameWithoutAClick()
        Using launcher As New Launcher
            Configure(launcher)
            Dim clock = Stopwatch.StartNew()
            launcher.Start()
            Threading.Thread.Sleep(3000)
            AssertClosesAfterTheTwoTicks(launcher, clock)
        End Using
    End Sub

    <Fact>
    Public Sub RunGameButtonRunsTheGame()
        Using launcher As New Launcher
            launcher.SetRegistryPath(launcher.Game)
            launcher.Start()
            launcher.Message()
            Dim clock = Stopwatch.StartNew()
            launcher.Click("Run game")
            AssertClosesAfterTheTwoTicks(launcher, clock)
        End Using
    End Sub

    <Fact>
    Public Sub GameExitingFirstClosesTheLauncherWithoutSavingTheBoxes()
        Using launcher As New Launcher
            launcher.SetRegistryPath(launcher.Game)
            launcher.Start(gameSeconds:=2)
            launcher.Message()
            launcher.Click("Run game")
            Assert.True(launcher.Program.WaitForExit(6000))
            Assert.Equal("", launcher.Saved("ME2Path"))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigSwitchOrAMissingExeShowsTheWindowInstead()
        Using launcher As New Launcher
            Configure(launcher)
            For Each arguments In {"/config", "/CONFIG"}
                launcher.Start(arguments)
                launcher.Window(Launcher.Title)
                Assert.True(launcher.RunEnabled())
                Assert.Empty(launcher.Games())
                launcher.ExitSaving("MassEffect2.exe")
            Next

            File.Delete(launcher.Game & "/Binaries/MassEffect2.exe")
            launcher.Start()
            launcher.Window(Launcher.Title)
            Assert.False(launcher.RunEnabled())
        End Using
    End Sub

    <Fact>
    Public Sub FirstRunTakesThePathFromTheRegistry()
        Using launcher As New Launcher
            Configure(launcher)
        End Using
    End Sub
End Class
