''' <summary>
''' A launcher window that centers itself on the primary screen and preselects the first language.
''' Clicking the button writes the chosen language code to data\config.txt and sets a per-user
''' Windows compatibility flag requesting 16-bit color for game.exe. It then starts game.exe with
''' the same code as its argument and exits.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Integer division centers the form; a 1920-wide screen and a 400-wide form give x = 760.
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width - Me.Width) \ 2, (Screen.PrimaryScreen.Bounds.Height - Me.Height) \ 2)
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim LanguageConfig As String
        ' The False argument overwrites config.txt. Case Else falls back to "-us" for any index
        ' outside 0 to 4, including -1.
        Select Case ComboBox1.SelectedIndex
            Case 0
                My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\data\config.txt", "-us", False)
                LanguageConfig = "-us"
            Case 1
                My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\data\config.txt", "-fr", False)
                LanguageConfig = "-fr"
            Case 2
                My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\data\config.txt", "-gr", False)
                LanguageConfig = "-gr"
            Case 3
                My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\data\config.txt", "-it", False)
                LanguageConfig = "-it"
            Case 4
                My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\data\config.txt", "-sp", False)
                LanguageConfig = "-sp"
            Case Else
                My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\data\config.txt", "-us", False)
                LanguageConfig = "-us"
        End Select

        ' The value is keyed by game.exe's full path, and it is written before the game starts.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers\", Application.StartupPath + "\game.exe", "~ 16BITCOLOR")
		Process.Start(New ProcessStartInfo("game.exe", LanguageConfig))
		Application.Exit()
	End Sub
End Class
