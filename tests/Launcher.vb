' The tests share one X display, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the built launcher as a user would, under the DISPLAY that xvfb-run gives, with its own HOME,
''' registry and game folder, and drives it with xdotool.
''' </summary>
Public Class Launcher
    Implements IDisposable
    Public Const Title As String = "Mass Affinity v0.2"
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "massaffinity-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Game As String = Root & "/home/Mass Effect 2"
    Public Program As Process

    Public Sub New()
        Directory.CreateDirectory(Game & "/Binaries")
        File.WriteAllText(Game & "/Binaries/MassEffect2.exe", "")
    End Sub

    ''' <summary>Sets HKEY_LOCAL_MACHINE\SOFTWARE\BioWare\Mass Effect 2, value Path, in Mono's registry.</summary>
    Public Sub SetRegistryPath(value As String)
        Dim key = Root & "/registry/LocalMachine/software/bioware/mass effect 2"
        Directory.CreateDirectory(key)
        File.WriteAllText(key & "/values.xml", "<values><value name=""Path"" type=""string"">" & value & "</value></values>")
    End Sub

    Public Sub Start(Optional arguments As String = "")
        ' xunit runs a shadow copy of this assembly; CodeBase names the build folder beside the program.
        Dim folder = Path.GetDirectoryName(New Uri(GetType(Launcher).Assembly.CodeBase).LocalPath)
        Dim info As New ProcessStartInfo("mono", """" & folder & "/MassAffinity.exe"" " & arguments)
        info.UseShellExecute = False
        info.EnvironmentVariables("HOME") = Root & "/home"
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Root & "/registry"
        Program = Process.Start(info)
    End Sub

    ''' <summary>Waits up to ten seconds for a visible window with this exact title.</summary>
    Public Function Window(name As String) As String
        For i = 1 To 50
            Dim id = Xdotool("search --onlyvisible --name ""^" & Regex.Escape(name) & "$""")
            If id <> "" Then Return id.Split(ChrW(10))(0)
            Threading.Thread.Sleep(200)
        Next
        Throw New Exception("no window " & name)
    End Function

    Public Function HasWindow(name As String) As Boolean
        Return Xdotool("search --onlyvisible --name ""^" & Regex.Escape(name) & "$""") <> ""
    End Function

    Public Sub Hover(name As String, Optional x As Integer = 5, Optional y As Integer = 5)
        Xdotool("mousemove --window " & Window(name) & " " & x & " " & y)
        Threading.Thread.Sleep(700)
    End Sub

    Public Sub Click(name As String, Optional x As Integer = 5, Optional y As Integer = 5)
        Hover(name, x, y)
        Xdotool("click 1")
        Threading.Thread.Sleep(700)
    End Sub

    Public Sub Keys(keys As String)
        Xdotool("key --delay 500 " & keys)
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

    Public Shared Function Dark(c As Color) As Boolean
        Return c.R < 80 AndAlso c.G < 80 AndAlso c.B < 80
    End Function

    ''' <summary>Run shows black text when enabled and grey text when disabled.</summary>
    Public Function RunEnabled() As Boolean
        Return Pixels("Run game", AddressOf Dark) > 0
    End Function

    ''' <summary>The saved user.config, or "" while nothing has been saved.</summary>
    Public Function Settings() As String
        Dim files = Directory.GetFiles(Root & "/home", "user.config", SearchOption.AllDirectories)
        Return If(files.Length = 0, "", File.ReadAllText(files(0)))
    End Function

    Public Function Saved(name As String) As String
        Return Regex.Match(Settings(), "name=""" & name & """[^>]*>\s*<value>([^<]*)<").Groups(1).Value
    End Function

    Private Shared Function Geometry(id As String) As Rectangle
        Dim info = Run("xwininfo", "-id " & id)
        Dim read = Function(label As String) CInt(Regex.Match(info, label & ":\s*(-?\d+)").Groups(1).Value)
        Return New Rectangle(read("Absolute upper-left X"), read("Absolute upper-left Y"), read("Width"), read("Height"))
    End Function

    Private Shared Function Xdotool(arguments As String) As String
        Return Run("xdotool", arguments)
    End Function

    Private Shared Function Run(command As String, arguments As String) As String
        Dim info As New ProcessStartInfo(command, arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p = Process.Start(info)
            Dim text = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text.Trim()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Program IsNot Nothing AndAlso Not Program.HasExited Then Program.Kill()
        Directory.Delete(Root, True)
    End Sub
End Class
