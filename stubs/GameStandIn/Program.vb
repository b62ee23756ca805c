' Stand-in for the games that the launchers start, which are host programs outside this project:
' copied into a game folder as game.exe or moto.exe, it plays nothing. Started, it appends one line
' to stand-in.log in its current folder: its own file name, the arguments it got and the text of
' data/config.txt as it found it (empty when there is none), separated by tabs.
Module Program

    Sub Main(ByVal args As String())
        Dim configPath As String = Path.Combine("data", "config.txt")
        Dim config As String = If(File.Exists(configPath), File.ReadAllText(configPath), "")
        Dim name As String = Path.GetFileName(System.Reflection.Assembly.GetEntryAssembly().Location)
        File.AppendAllText("stand-in.log", name & vbTab & String.Join(" ", args) & vbTab & config & Environment.NewLine)
    End Sub

End Module
