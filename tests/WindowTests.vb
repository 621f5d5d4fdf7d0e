''' <summary>The launcher's window, started with nothing saved.</summary>
Public Class WindowTests
    <Fact>
    Public Sub WindowOpensWithItsControlsAndNoPath()
        Using launcher As New Launcher
            launcher.Start()
            For Each name In {Launcher.Title, "Path to Mass Effect 2:", "Use different executable name:", "Use default EXE name", "Run game", "Help", "Exit", "www.gamer-tools.example"}
                launcher.Window(name)
            Next
            ' Nothing saved and no registry value: no notice, and Run disabled.
            Assert.False(launcher.HasWindow("MassAffinity"))
            Assert.False(launcher.RunEnabled())
        End Using
    End Sub

    <Fact>
    Public Sub BrowseTakesOnlyAFolderHoldingTheGame()
        Using launcher As New Launcher
            launcher.Start()
            ' The folder button sits above "Use default EXE name". The dialog's tree takes the keys
            ' once Right has selected Desktop; under it Personal (HOME) holds the game folder.
            launcher.Click("Use default EXE name", 30, -25)
            launcher.Click("Cancel")
            Assert.False(launcher.RunEnabled())

            launcher.Click("Use default EXE name", 30, -25)
            launcher.Keys("Down Right Down Right Down Right Down Return")
            Assert.True(launcher.Message() < 150, "the warning")
            Assert.False(launcher.RunEnabled())

            launcher.Click("Use default EXE name", 30, -25)
            launcher.Keys("Down Right Down Right Down Return")
            Assert.True(launcher.RunEnabled())
            launcher.ExitSaving("MassEffect2.exe")
        End Using
    End Sub

    <Fact>
    Public Sub ExeNameBoxRechecksEveryEdit()
        Using launcher As New Launcher
            launcher.SetRegistryPath(launcher.Game)
            launcher.Start()
            launcher.Message()
            Dim red = Function() launcher.Pixels(Launcher.Title, Function(c) c.R > 150 AndAlso c.G < 80 AndAlso c.B < 80)
            Assert.Equal(0, red())
            Assert.True(launcher.RunEnabled())

            ' The exe-name box lies under its label.
            launcher.Click("Use different executable name:", 100, 25)
            launcher.Keys("x")
            Assert.True(red() > 0)
            Assert.False(launcher.RunEnabled())

            launcher.Click("Use default EXE name")
            Assert.Equal(0, red())
            Assert.True(launcher.RunEnabled())
        End Using
    End Sub

    <Fact>
    Public Sub ExitSavesTheBoxesAndTheNextStartShowsThem()
        Using launcher As New Launcher
            launcher.SetRegistryPath(launcher.Game)
            launcher.Start()
            launcher.Message()
            launcher.Click("Use different executable name:", 100, 25)
            launcher.Keys("End x")
            launcher.ExitSaving("MassEffect2.exex")

            ' With the exe missing the next start shows its window; Exit saves what the boxes hold.
            launcher.Start()
            launcher.ExitSaving("MassEffect2.exex")
        End Using
    End Sub

    <Fact>
    Public Sub HelpShowsTheUsageMessage()
        Using launcher As New Launcher
            launcher.Start()
            launcher.Click("Help")
            Assert.True(launcher.Message() > 250, "five paragraphs of usage")
            Assert.False(launcher.Program.HasExited)
        End Using
    End Sub

    <Fact>
    Public Sub WebsiteLineTurnsBlueUnderTheMouseAndOpensInExplorer()
        Using launcher As New Launcher
            launcher.Start()
            ' Under Mono the window cuts the website line short: only its top shows.
            Dim blue = Function() launcher.Pixels("www.gamer-tools.example", Function(c) c.B > 150 AndAlso c.R < 80 AndAlso c.G < 80)
            Assert.Equal(0, blue())
            launcher.Hover("www.gamer-tools.example", 20, 4)
            Assert.True(blue() > 0)
            launcher.Hover("Help")
            Assert.Equal(0, blue())
            launcher.Click("www.gamer-tools.example", 20, 4)
            Assert.Contains("explorer: http://www.gamer-tools.example", launcher.Output.ToString())
        End Using
    End Sub
End Class
