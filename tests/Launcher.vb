' The tests share one X display, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the built launcher as a user would, under the DISPLAY that xvfb-run gives, with its own HOME,
''' registry and copy of the stand-in game, with stubs/ on PATH, and drives it with xdotool.
''' </summary>
Public Class Launcher
    Implements IDisposable
    Public Const Title As String = "Mass Affinity v0.2"
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "massaffinity-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Game As String = Root & "/home/Mass Effect 2"
    Public Program As Process
    Public ReadOnly Output As New Text.StringBuilder
    ' xunit runs a shadow copy of this assembly; CodeBase names the build folder beside the program.
    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(New Uri(GetType(Launcher).Assembly.CodeBase).LocalPath)
    Private Shared ReadOnly Stubs As String = Path.GetFullPath(Folder & "/../../../../stubs")

    Public Sub New()
        Directory.CreateDirectory(Game & "/Binaries")
        File.Copy(Stubs & "/Mass Effect 2/Binaries/MassEffect2.exe", Game & "/Binaries/MassEffect2.exe")
    End Sub

    ''' <summary>Sets HKEY_LOCAL_MACHINE\SOFTWARE\BioWare\Mass Effect 2, value Path, in Mono's registry.</summary>
    Public Sub SetRegistryPath(value As String)
        Dim key = Root & "/registry/LocalMachine/software/bioware/mass effect 2"
        Directory.CreateDirectory(key)
        File.WriteAllText(key & "/values.xml", "<values><value name=""Path"" type=""string"">" & value & "</value></values>")
    End Sub

    ''' <summary>Starts the launcher; the stand-in game that it starts runs for gameSeconds.</summary>
    Public Sub Start(Optional arguments As String = "", Optional gameSeconds As Integer = 20)
        Dim info As New ProcessStartInfo("mono", """" & Folder & "/MassAffinity.exe"" " & arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.EnvironmentVariables("HOME") = Root & "/home"
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Root & "/registry"
        info.EnvironmentVariables("PATH") = Stubs & ":" & Environment.GetEnvironmentVariable("PATH")
        info.EnvironmentVariables("ME2_STUB_SECONDS") = gameSeconds.ToString()
        Program = Process.Start(info)
        AddHandler Program.OutputDataReceived, Sub(sender, e) Output.AppendLine(e.Data)
        Program.BeginOutputReadLine()
    End Sub

    Public Function HasWindow(name As String) As Boolean
        Return Window(name, 1) IsNot Nothing
    End Function

    ''' <summary>Waits for a visible window with this exact title, tries times 200 ms apart.</summary>
    Public Function Window(name As String, Optional tries As Integer = 50) As String
        For i = 1 To tries
            Dim ids = Run("xdotool", "search --onlyvisible --name ""^" & Regex.Escape(name) & "$""")
            If ids <> "" Then Return ids.Split(ChrW(10))(0)
            Threading.Thread.Sleep(200)
        Next
        If tries > 1 Then Throw New Exception("no window " & name)
        Return Nothing
    End Function

    Public Sub Hover(name As String, Optional x As Integer = 5, Optional y As Integer = 5)
        Run("xdotool", "mousemove --window " & Window(name) & " " & x & " " & y)
        Threading.Thread.Sleep(700)
    End Sub

    Public Sub Click(name As String, Optional x As Integer = 5, Optional y As Integer = 5)
        Hover(name, x, y)
        Run("xdotool", "click 1")
        Threading.Thread.Sleep(700)
    End Sub

    Public Sub Keys(keys As String)
        Run("xdotool", "key --delay 500 " & keys)
        Threading.Thread.Sleep(700)
    End Sub

    ''' <summary>Closes the message box that is up with its OK button and returns its height.</summary>
    Public Function Message() As Integer
        Dim height = Geometry(Window("MassAffinity")).Height
        Click("OK")
        Return height
    End Function

    ''' <summary>Counts the pixels of a window, as the screen shows them, that match a test.</summary>
    Public Function Pixels(name As String, test As Func(Of Color, Boolean)) As Integer
        Dim area = Geometry(Window(name))
        Threading.Thread.Sleep(500) ' for the window to be painted
        Using shot As New Bitmap(area.Width, area.Height), g = Graphics.FromImage(shot)
            g.CopyFromScreen(area.Location, Point.Empty, area.Size)
            Pixels = 0
            For x = 0 To area.Width - 1
                For y = 0 To area.Height - 1
                    If test(shot.GetPixel(x, y)) Then Pixels += 1
                Next
            Next
        End Using
    End Function

    ''' <summary>Run shows black text when enabled and grey text when disabled.</summary>
    Public Function RunEnabled() As Boolean
        Return Pixels("Run game", Function(c) c.R < 80 AndAlso c.G < 80 AndAlso c.B < 80) > 0
    End Function

    ''' <summary>A setting in the saved user.config, or "" while none is saved.</summary>
    Public Function Saved(name As String) As String
        Dim settings = String.Concat(Directory.GetFiles(Root & "/home", "user.config", SearchOption.AllDirectories).Select(AddressOf File.ReadAllText))
        Return Regex.Match(settings, "name=""" & name & """[^>]*>\s*<value>([^<]*)<").Groups(1).Value.Trim()
    End Function

    ''' <summary>Clicks Exit, and checks that the launcher closed having saved the game folder and this exe name.</summary>
    Public Sub ExitSaving(exeName As String)
        Click("Exit")
        Assert.True(Program.WaitForExit(10000))
        Assert.Equal(Game, Saved("ME2Path"))
        Assert.Equal(exeName, Saved("ME2Exe"))
    End Sub

    ''' <summary>The processes of the stand-in game in this launcher's game folder.</summary>
    Public Function Games() As List(Of Integer)
        Games = New List(Of Integer)
        For Each entry In Directory.GetDirectories("/proc")
            Try
                If File.ReadAllText(entry & "/cmdline").Contains(Game) Then Games.Add(CInt(Path.GetFileName(entry)))
            Catch ex As IOException
            End Try
        Next
    End Function

    Public Shared Function Affinity(pid As Integer) As String
        Return Regex.Match(File.ReadAllText("/proc/" & pid & "/status"), "Cpus_allowed:\s*(\S+)").Groups(1).Value
    End Function

    Private Shared Function Geometry(id As String) As Rectangle
        Dim info = Run("xwininfo", "-id " & id)
        Dim read = Function(label As String) CInt(Regex.Match(info, label & ":\s*(-?\d+)").Groups(1).Value)
        Return New Rectangle(read("Absolute upper-left X"), read("Absolute upper-left Y"), read("Width"), read("Height"))
    End Function

    Private Shared Function Run(command As String, arguments As String) As String
        Dim info As New ProcessStartInfo(command, arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p = Process.Start(info)
            Run = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Program IsNot Nothing AndAlso Not Program.HasExited Then Program.Kill()
        For Each pid In Games()
            Process.GetProcessById(pid).Kill()
        Next
        Directory.Delete(Root, True)
    End Sub
End Class
