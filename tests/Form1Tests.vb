' Form1 as the program creates and shows it, with Mono's registry in a scratch folder whose
' SOFTWARE\Xfire names a scratch install. The tests share both, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Shared initialisers run before the first instance constructor, so the registry path variable
    ''' is set before the constructor first touches Registry.LocalMachine, and every test uses the
    ''' same scratch folder.
    ''' </summary>
    Shared ReadOnly Scratch As String = UseScratchRegistry()
    ReadOnly Install As String = Path.Combine(Scratch, "Xfire")
    ReadOnly IniFile As String = Path.Combine(Install, "xfire_games.ini")
    Dim Form As Form1

    ''' <summary>
    ''' The random folder is only named here, not created. The registry data goes in its "registry"
    ''' subfolder, and the install folder is a sibling "Xfire" subfolder.
    ''' </summary>
    Shared Function UseScratchRegistry() As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(folder, "registry"))
        Return folder
    End Function

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with an empty install
    ''' folder. The recursive delete removes any ini or client copy left by an earlier test, and the
    ''' key's default value is reset to point at the folder.
    ''' </summary>
    Public Sub New()
        If Directory.Exists(Install) Then Directory.Delete(Install, True)
        Directory.CreateDirectory(Install)
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Xfire").SetValue("", Install)
    End Sub

    ''' <summary>
    ''' Only tests that called ShowForm have a form to dispose.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then Form.Dispose()
    End Sub

    Sub ShowForm()
        Form = New Form1()
        Form.Show()
    End Sub

    ''' <summary>
    ''' Controls(name) searches only the form's direct children by name. If no control matches, the
    ''' result is Nothing, which fails at the first member access rather than here.
    ''' </summary>
    Function Find(Of T As Control)(name As String) As T
        Return CType(Form.Controls(name), T)
    End Function

    ' Both sections of the game with the given values, between lines that the patch must keep.
    Shared Function GamesIni(game As String, renderer As String) As String
        ' Every line ends in vbLf, with no trailing blank line after [4179_1]. This lets the
        ' comparison after a patch check the exact text, including that Detect=1, the leading
        ' comment and the unrelated section survive.
        Return "; games" & vbLf &
               "[4178_1]" & vbLf & "LauncherExe=" & game & vbLf & "InGameRenderer=" & renderer & vbLf &
               "Detect=1" & vbLf & vbLf &
               "[4178_2]" & vbLf & "LauncherExe=" & game & vbLf & "InGameRenderer=" & renderer & vbLf & vbLf &
               "[4179_1]" & vbLf & "LauncherExe=other.exe" & vbLf
    End Function

    <Fact>
    Public Sub StartWithoutXfireShowsNotFound()
        ' Passing False makes the delete succeed even when the key is already absent.
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Xfire", False)
        ShowForm()
        Assert.Equal("Xfire Not Found", Find(Of TextBox)("txtXfirePath").Text)
        Assert.Equal("Xfire must be installed before using this patcher.", Find(Of Label)("lblMsg").Text)
        Assert.False(Find(Of Button)("btnRunPatch").Enabled)
    End Sub

    <Theory>
    <InlineData("game2.exe", "D3D9", True)>
    <InlineData("game.exe", "D3D8", False)>
    Public Sub LoadSetsCheckboxesFromFirstSection(game As String, renderer As String, checked As Boolean)
        ' The second section holds the opposite values: only the first one counts.
        File.WriteAllText(IniFile, "[4178_1]" & vbLf & "LauncherExe=" & game & vbLf & "InGameRenderer=" & renderer & vbLf &
                                   "[4178_2]" & vbLf & "LauncherExe=" & If(checked, "game.exe", "game2.exe") & vbLf &
                                   "InGameRenderer=" & If(checked, "D3D8", "D3D9") & vbLf)
        ShowForm()
        ' Both checkboxes follow the same first-section state: game2.exe with D3D9 ticks them, and
        ' game.exe with D3D8 leaves them clear.
        For Each name In {"chkRGInstalled", "chkDX9Installed"}
            Assert.Equal(checked, Find(Of CheckBox)(name).Checked)
            Assert.True(Find(Of CheckBox)(name).Enabled)
        Next
        Assert.Equal(Install, Find(Of TextBox)("txtXfirePath").Text)
        Assert.True(Find(Of Button)("btnRunPatch").Enabled)
        Assert.Equal("Xfire found! Prepared to patch on demand.", Find(Of Label)("lblMsg").Text)
    End Sub

    <Fact>
    Public Sub LoadWithoutIniCannotPatch()
        ' The constructor created the install folder and key but wrote no xfire_games.ini.
        ShowForm()
        Assert.Equal("Xfire found, unable to patch (missing xfire_games.ini)", Find(Of Label)("lblMsg").Text)
        Assert.False(Find(Of Button)("btnRunPatch").Enabled)
    End Sub

    <Theory>
    <InlineData(True, "game2.exe", "D3D9")>
    <InlineData(False, "game.exe", "D3D8")>
    Public Sub RunPatchWritesBothSections(ticked As Boolean, game As String, renderer As String)
        ' The file starts in the opposite state to the boxes, so the patch has to rewrite both
        ' sections. For example, ticked=True starts from game.exe/D3D8 and must end with
        ' game2.exe/D3D9 in both 4178_1 and 4178_2.
        File.WriteAllText(IniFile, GamesIni(If(ticked, "game.exe", "game2.exe"), If(ticked, "D3D8", "D3D9")))
        ShowForm()
        Find(Of CheckBox)("chkRGInstalled").Checked = ticked
        Find(Of CheckBox)("chkDX9Installed").Checked = ticked
        Find(Of Button)("btnRunPatch").PerformClick()
        Assert.Equal(GamesIni(game, renderer), File.ReadAllText(IniFile))
        Dim progress = Find(Of ProgressBar)("pbPatch")
        ' A full bar shows the patch ran to its end.
        Assert.Equal(progress.Maximum, progress.Value)
        Assert.Equal("Patch operation completed! Restart Xfire for changes to take effect.", Find(Of Label)("lblMsg").Text)
        Assert.True(Find(Of Button)("btnRestartXfire").Visible)
    End Sub

    <Fact>
    Public Sub RunPatchWithoutIniFails()
        File.WriteAllText(IniFile, GamesIni("game.exe", "D3D8"))
        ShowForm()
        ' The button was enabled at load time, so deleting the file now tests the check made at
        ' click time. The patch also must not recreate the file.
        File.Delete(IniFile)
        Find(Of Button)("btnRunPatch").PerformClick()
        Assert.Equal("Patch Failed (xfire_games.ini not found)", Find(Of Label)("lblMsg").Text)
        Assert.False(File.Exists(IniFile))
    End Sub

    <Fact>
    Public Sub RestartXfireReplacesTheClient()
        Dim client = Path.Combine(Install, "xfire.exe")
        ' The stub client is found by walking up four levels from the test output folder.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..\..\..\..\stubs\bin\xfire.exe"), client)
        Dim old = Process.Start(New ProcessStartInfo(client) With {.WorkingDirectory = Install, .UseShellExecute = False})
        Try
            File.WriteAllText(IniFile, GamesIni("game.exe", "D3D8"))
            ShowForm()
            Find(Of Button)("btnRunPatch").PerformClick()
            Find(Of Button)("btnRestartXfire").PerformClick()
            ' The restart must end the client that was already running before it starts a new one.
            Assert.True(old.HasExited)
            ' The new client may take a moment to be listed under its own name.
            Dim running As Process() = {}
            For tries = 1 To 50
                running = Process.GetProcessesByName("xfire")
                If running.Length > 0 Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' Exactly one client should remain, and its Id differing from the old one's shows it
            ' was started afresh.
            Assert.Single(running)
            Assert.NotEqual(old.Id, running(0).Id)
            Assert.Equal("Xfire found! Prepared to patch on demand.", Find(Of Label)("lblMsg").Text)
            Assert.False(Find(Of Button)("btnRestartXfire").Visible)
        Finally
            ' Kills any stub still running so it cannot hold files in the install folder that the
            ' next test's constructor deletes.
            For Each p In Process.GetProcessesByName("xfire")
                p.Kill()
            Next
        End Try
    End Sub
End Class
