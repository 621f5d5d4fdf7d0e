''' <summary>
''' Launches the game executable found under a Binaries subfolder of a chosen root folder. It then
''' briefly pins the running game to one processor, restores its affinity and closes itself.
''' Main_Load fills the path and executable name from saved settings, falling back to a registry
''' value and a default name, and either starts the game at once or leaves the form open for
''' configuration. RunGame starts the process and LoadTimer. The first tick narrows affinity and
''' rearms the timer, and the second restores it and calls PerformClose, which saves both text boxes
''' to settings.
''' </summary>
Public Class Main
    Dim ME2Path As String
#Region "Timing stuff"
    Private WithEvents LoadTimer As New Timer
    Private WithEvents ME2Process As Process
    ''' <summary>
    ''' Phase flag for LoadTimer_Tick: False until the first tick has narrowed the affinity, then
    ''' True so the next tick restores it.
    ''' </summary>
    Dim AffinitySet As Boolean = False
    ''' <summary>
    ''' Affinity mask read before narrowing and written back on the second tick.
    ''' </summary>
    Dim OldAffinity As IntPtr
    ''' <summary>
    ''' Used when no executable name is saved, and by btn_UseDefaultEXE_Click.
    ''' </summary>
    Dim ME2EXEName As String = "MassEffect2.exe"
#End Region

    ''' <summary>
    ''' Raised only because RunGame sets EnableRaisingEvents before Start; ends the application
    ''' directly, without the settings save that PerformClose does.
    ''' </summary>
    Private Sub ProcessExit(ByVal sender As Object, ByVal e As System.EventArgs) Handles ME2Process.Exited
        Application.Exit()
    End Sub

    Private Sub btn_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Run.Click
        RunGame()
    End Sub

    Private Sub btn_Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Browse.Click
        Dim result As System.Windows.Forms.DialogResult
        Dim foldersel As New FolderBrowserDialog
        result = foldersel.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            ' The executable is looked up under Binaries of the chosen folder, e.g. choosing
            ' C:\Games\Root checks C:\Games\Root\Binaries\ plus the name in tb_EXEName; choosing
            ' Binaries itself would check Binaries\Binaries and fail.
            If My.Computer.FileSystem.FileExists(foldersel.SelectedPath & "\Binaries\" & tb_EXEName.Text) Then
                tb_ME2Path.Text = foldersel.SelectedPath
                btn_Run.Enabled = True
            Else
                MsgBox("Mass Effect 2 was not found in the specified directory. Make sure to select the root 'Mass Effect 2' folder, and not the 'Binaries' subfolder.", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim RegistryME2Path As String = GetPathFromRegistry()
        Dim CurrentME2Path As String = My.Settings.ME2Path
        Dim CurrentME2EXEName As String = My.Settings.ME2Exe
        ' Set when a value had to be filled in from the registry or the default name, which keeps
        ' the form open once so the user can confirm before PerformClose saves the choice.
        Dim config_needed As Boolean = False
        If CurrentME2Path.Length = 0 Then
            If RegistryME2Path IsNot Nothing Then
                tb_ME2Path.Text = RegistryME2Path
                MsgBox("Your Mass Effect 2 path (" & RegistryME2Path & ") has been automatically detected via the system registry. You will now be given the opportunity to change it, if it is incorrect.", MsgBoxStyle.Information)
                config_needed = True
            End If
        Else
            tb_ME2Path.Text = CurrentME2Path
        End If
        If CurrentME2EXEName.Length = 0 Then
            tb_EXEName.Text = ME2EXEName
            config_needed = True
        Else
            tb_EXEName.Text = CurrentME2EXEName
        End If
        ' First tick comes ten seconds after RunGame starts the timer; LoadTimer_Tick later
        ' shortens the interval to 500 ms.
        LoadTimer.Interval = 10000
        Dim cmdarg = ""
        If My.Application.CommandLineArgs.Count > 0 Then
            cmdarg = My.Application.CommandLineArgs.Item(0).ToLower
        End If
        ' Auto-launch happens only when both fields are filled, the first argument is not /config,
        ' nothing was auto-filled and the executable exists; otherwise the form stays visible with
        ' Run enabled only if the file exists.
        If tb_ME2Path.Text.Length > 0 And tb_EXEName.Text.Length > 0 And cmdarg <> "/config" And config_needed = False And My.Computer.FileSystem.FileExists(tb_ME2Path.Text & "\Binaries\" & tb_EXEName.Text) Then
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized
            ' Under Mono, ShowInTaskbar recreates the window here, which runs Main_Load once more
            ' and starts the game there.
            If ME2Process Is Nothing Then RunGame()
        ElseIf My.Computer.FileSystem.FileExists(tb_ME2Path.Text & "\Binaries\" & tb_EXEName.Text) Then
            btn_Run.Enabled = True
        Else
            btn_Run.Enabled = False
        End If
    End Sub

    Private Sub btn_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Exit.Click
        PerformClose()
    End Sub

    Private Sub PerformClose()
        ' Saves whatever the text boxes hold, so Main_Load reads these values on the next start.
        My.Settings.ME2Path = tb_ME2Path.Text
        My.Settings.ME2Exe = tb_EXEName.Text
        My.Settings.Save()
        Application.Exit()
    End Sub
    Private Sub LoadTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadTimer.Tick
        Dim RestoreAffinity, SetAffinity As Boolean
        RestoreAffinity = True
        SetAffinity = False
        LoadTimer.Stop()
        If ME2Process.HasExited = False Then
            ' AffinitySet is matched against the two locals: False selects the narrowing branch,
            ' True the restoring one. Timeline: at 10 s the mask becomes 1, at 10.5 s the old mask
            ' returns and the launcher closes.
            Select Case AffinitySet
                Case SetAffinity
                    OldAffinity = ME2Process.ProcessorAffinity
                    ' Mask 1 keeps only the lowest-numbered logical processor.
                    ME2Process.ProcessorAffinity = 1
                    AffinitySet = True
                    LoadTimer.Interval = 500
                    LoadTimer.Start()
                Case RestoreAffinity
                    ME2Process.ProcessorAffinity = OldAffinity
                    LoadTimer.Stop()
                    Me.PerformClose()
            End Select
        Else
            ' The game has already exited when the timer fires, so no affinity change is
            ' attempted.
            PerformClose()
        End If
    End Sub

    Private Sub RunGame()
        ' The form is hidden rather than closed, so it stays alive for LoadTimer and the Exited
        ' handler.
        Me.Hide()
        Dim ProcessToExecute As New ProcessStartInfo
        ProcessToExecute.FileName = tb_ME2Path.Text & "\Binaries\" & tb_EXEName.Text
        ME2Process = New Process
        ' Must be set before Start for ProcessExit to be raised.
        ME2Process.EnableRaisingEvents = True
        ME2Process.StartInfo = ProcessToExecute
        ME2Process.Start()
        LoadTimer.Start()
    End Sub

    Private Sub lbl_Website_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Website.Click
        Shell("explorer http://www.gamer-tools.example", AppWinStyle.NormalFocus)
    End Sub

    Private Sub lbl_Website_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Website.MouseEnter
        lbl_Website.ForeColor = Color.Blue
    End Sub

    Private Sub lbl_Website_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Website.MouseLeave
        lbl_Website.ForeColor = Color.Black
    End Sub

    Private Function GetPathFromRegistry() As String
        ' Yields Nothing when the key or the value is absent, which Main_Load tests before using
        ' the registry path.
        Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\BioWare\Mass Effect 2", "Path", Nothing)
    End Function


    Private Sub btn_UseDefaultEXE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_UseDefaultEXE.Click
        tb_EXEName.Text = ME2EXEName
    End Sub

    Private Sub tb_EXEName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tb_EXEName.TextChanged
        ' Same root-plus-Binaries check as btn_Browse_Click; red text and a disabled Run button
        ' mark a name that does not resolve to a file under the current path.
        If My.Computer.FileSystem.FileExists(tb_ME2Path.Text & "\Binaries\" & tb_EXEName.Text) Then
            btn_Run.Enabled = True
            tb_EXEName.ForeColor = Color.Black
        Else
            btn_Run.Enabled = False
            tb_EXEName.ForeColor = Color.Red
        End If
    End Sub

    Private Sub btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Help.Click
        MsgBox("Usage: Click the folder icon and select your Mass Effect 2 directory, then hit 'Run game'. After the program is configured, this window will not appear again, and Mass Effect 2 will start automatically. If you need to change the path later, use the '/config' switch from the command line." & vbNewLine & vbNewLine & "If you have renamed the Mass Effect 2 executable, or the executable does not match the default name, use the 'Use different executable name' to specify the correct filename. It will then be saved for future use." & vbNewLine & vbNewLine & "What it does: MassAffinity will execute Mass Effect 2. After ten seconds, it will change the game's processor affinity to one core, then half a second later back to all cores. MassAffinity will then close down. " & vbNewLine & vbNewLine & "While it is not known exactly why this trick works, it will reduce loading times while traversing decks on the Normandy significantly for certain combinations of dual-core CPUs and operating systems." & vbNewLine & vbNewLine & "Note that you use this program at your own risk - the author accepts no liability if your system is damaged in any way.", MsgBoxStyle.Information)
    End Sub
End Class
