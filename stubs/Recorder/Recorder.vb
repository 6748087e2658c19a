''' <summary>
''' Plain stand-in for the programs QUANOMEX starts but that aren't rebuilt here: the game's
''' System\UT2003.exe and System\Setup.exe, and the player registered for .ogg files. A copy under
''' each name adds the arguments it was started with, joined by spaces, as a line of "name.log" beside it, and exits.
''' </summary>
Module Recorder

    Sub Main(ByVal args() As String)
        Dim lstrExe As String = Reflection.Assembly.GetEntryAssembly().Location
        IO.File.AppendAllText(IO.Path.ChangeExtension(lstrExe, ".log"), String.Join(" ", args) & vbLf)
    End Sub

End Module
