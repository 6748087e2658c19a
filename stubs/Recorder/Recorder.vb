''' <summary>
''' Plain stand-in for the programs QUANOMEX starts but that aren't rebuilt here: the game's
''' System\UT2003.exe and System\Setup.exe, and the player registered for .ogg files. A copy under
''' each name adds the command line it was started with as a line of "name.log" beside it, and exits.
''' </summary>
Module Recorder

    Sub Main()
        Dim lstrExe As String = Reflection.Assembly.GetEntryAssembly().Location
        IO.File.AppendAllText(IO.Path.ChangeExtension(lstrExe, ".log"), Command() & vbLf)
    End Sub

End Module
