''' <summary>
''' Prepares the environment a game executable needs and then starts it. On load the form centres
''' itself and preselects the first language. The button click writes the game's settings under two
''' machine-wide registry keys, writes a language and renderer argument line to data\config.txt
''' beside the launcher, and marks moto.exe to run in 16-bit colour for the current user. It then
''' starts moto.exe with matching arguments and exits. The combo box selection is the only state the
''' two handlers share.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Integer division keeps the coordinates whole; for example, a 1920-wide screen and an
    ''' 800-wide form give x = 560. The primary screen's full bounds are used, including the
    ''' taskbar.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '// Centers form on screen
        Me.Location = New Point((Screen.PrimaryScreen.Bounds.Width - Me.Width) \ 2, (Screen.PrimaryScreen.Bounds.Height - Me.Height) \ 2)

        '// Default to english
        ComboBox1.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Writing under HKEY_LOCAL_MACHINE needs administrator rights, and SetValue throws if access
    ''' is refused, so the config file is never written and nothing is launched. SetValue creates
    ''' missing keys, and the integer values are stored as DWORDs.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '// New game registry setup
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "DataPath", ".")
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "SavingPath", ".")
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "InstallType", 2)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "Version", 1)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "PId", 150699005)
        ' Language is always written as ENGLISH; the combo box choice reaches the game only
        ' through the config file and the launch arguments.
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "Language", "ENGLISH")

        '// Additional needed regist path (Windows 7)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "DataPath", ".")
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "SavingPath", ".")
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "InstallType", 2)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "Version", 1)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "PId", 150699005)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\DelphineSoft\MotoRacer2\CurrentVersion\Moto", "Language", "ENGLISH")

        ' Every branch, including Case Else, assigns launchArgs, so it is always set before
        ' Process.Start.
        Dim launchArgs As String
        Select Case ComboBox1.SelectedIndex
            Case 0 'english
                ' Passing False overwrites config.txt instead of appending to it; the data folder
                ' must already exist or the write throws.
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\data\config.txt", "-us -NoD3D", False)
                launchArgs = "-us -NoD3D -fullscreen -TextureSquareOnly"
            Case 1 'french
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\data\config.txt", "-fr -NoD3D", False)
                launchArgs = "-fr -NoD3D -fullscreen -TextureSquareOnly"
            Case 2 'german
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\data\config.txt", "-gr -NoD3D", False)
                launchArgs = "-gr -NoD3D -fullscreen -TextureSquareOnly"
            Case 3 'italian
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\data\config.txt", "-it -NoD3D", False)
                launchArgs = "-it -NoD3D -fullscreen -TextureSquareOnly"
            Case 4 'spanish
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\data\config.txt", "-sp -NoD3D", False)
                launchArgs = "-sp -NoD3D -fullscreen -TextureSquareOnly"
            ' This branch is reached for SelectedIndex -1 or above 4, and only here is a fixed
            ' 1024x768 size added.
            Case Else 'default to english
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\data\config.txt", "-us -NoD3D", False)
                launchArgs = "-us -NoD3D -fullscreen -Width 1024 -Height 768 -TextureSquareOnly"
        End Select

        ' Force 16-bit colour mode for Moto (Windows 7)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers\", Application.StartupPath & "\moto.exe", "~ 16BITCOLOR")

        '// Start the program and close the form
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("moto.exe", launchArgs))
        ' moto.exe is given as a bare name rather than under Application.StartupPath like the
        ' other paths, so it is found relative to the current directory.
        Application.Exit()
    End Sub
End Class
