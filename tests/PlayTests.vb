' Drives each launcher's Form1 as the program joins it: shown (its Load handler runs), a language
' picked, Play clicked. Then checks data\config.txt under Application.StartupPath, the registry
' values read back, and what the game stand-in from stubs/ logged in the folder it was started from.
Public Class PlayTests

    Private Const Layers As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers"

    ' Clicks Play on the shown form with the item at index chosen (-1: none), the current folder
    ' holding the stand-in under the game's file name. Returns the text of config.txt, then the file
    ' name and the arguments that the stand-in logged.
    Private Shared Function Play(ByVal form As Form, ByVal game As String, ByVal index As Integer) As String()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GameStandIn.exe"), Path.Combine(folder, game))
        Dim data = Path.Combine(Application.StartupPath, "data")
        Dim madeData = Not Directory.Exists(data)
        Directory.CreateDirectory(data)
        Dim config = Path.Combine(data, "config.txt")
        File.Delete(config)
        Registry.CurrentUser.CreateSubKey(Layers.Substring(Layers.IndexOf("\") + 1)).DeleteValue(Application.StartupPath & "\" & game, False)
        Dim previous = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Try
            form.Show()
            Dim languages = CType(form.Controls("ComboBox1"), ComboBox)
            Assert.Equal("English", languages.Text)
            languages.SelectedIndex = index
            CType(form.Controls("Button1"), Button).PerformClick()
            Dim log = Path.Combine(folder, "stand-in.log")
            Dim waited = Stopwatch.StartNew()
            Do Until (File.Exists(log) AndAlso File.ReadAllText(log).EndsWith(Environment.NewLine)) OrElse waited.Elapsed.TotalSeconds > 60
                Threading.Thread.Sleep(100)
            Loop
            Assert.True(File.Exists(log), game & " was not started")
            Return {File.ReadAllText(config)}.Concat(File.ReadAllText(log).Split(vbTab(0)).Take(2)).ToArray()
        Finally
            Environment.CurrentDirectory = previous
            form.Dispose()
            File.Delete(config)
            If madeData Then Directory.Delete(data)
            Directory.Delete(folder, True)
        End Try
    End Function

    <Fact>
    Public Sub Part001WritesTheChosenLanguageAndStartsTheGameWithIt()
        Assert.Equal({"-gr", "game.exe", "-gr"}, Play(New MotoRacer.Form1(), "game.exe", 2))
        Assert.Equal("~ 16BITCOLOR", Registry.GetValue(Layers, Application.StartupPath & "\game.exe", Nothing))
    End Sub

    <Fact>
    Public Sub Part001FallsBackToEnglishWithNoLanguageChosen()
        Assert.Equal({"-us", "game.exe", "-us"}, Play(New MotoRacer.Form1(), "game.exe", -1))
    End Sub

    <Fact>
    Public Sub Part002WritesItsGameKeysAndStartsMotoWithTheChosenLanguage()
        Dim keys = {"SOFTWARE\Wow6432Node\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "SOFTWARE\DelphineSoft\MotoRacer2\CurrentVersion\Moto"}
        For Each key In keys
            Registry.LocalMachine.DeleteSubKeyTree(key, False)
        Next
        Assert.Equal({"-sp -NoD3D", "moto.exe", "-sp -NoD3D -fullscreen -TextureSquareOnly"}, Play(New MotoRacer2.Form1(), "moto.exe", 4))
        Assert.Equal("~ 16BITCOLOR", Registry.GetValue(Layers, Application.StartupPath & "\moto.exe", Nothing))
        For Each key In keys
            Assert.Equal({".", ".", 2, 1, 150699005, "ENGLISH"}, {"DataPath", "SavingPath", "InstallType", "Version", "PId", "Language"}.Select(Function(name) Registry.GetValue("HKEY_LOCAL_MACHINE\" & key, name, Nothing)))
        Next
    End Sub

    <Fact>
    Public Sub Part002FallsBackToEnglishAt1024By768WithNoLanguageChosen()
        Assert.Equal({"-us -NoD3D", "moto.exe", "-us -NoD3D -fullscreen -Width 1024 -Height 768 -TextureSquareOnly"}, Play(New MotoRacer2.Form1(), "moto.exe", -1))
    End Sub

End Class
