''' <summary>
''' Stand-in for Unrar.exe, which can't be had here: takes the command line that clsExtract gives,
''' e -y -p- "archive" "folder", and hands the work to SharpCompress. Every file of the archive
''' goes into the folder without its path, overwriting. Prints "All OK" at the end when all went
''' well, else an error message, and exits nonzero.
''' </summary>
Module Unrar

    Function Main(ByVal args() As String) As Integer
        Try
            Dim lstrArchive As String = args(args.Length - 2)
            Dim lstrFolder As String = args(args.Length - 1)
            Using lobjArchive As SharpCompress.Archives.IArchive = SharpCompress.Archives.Rar.RarArchive.Open(lstrArchive)
                For Each lobjEntry As SharpCompress.Archives.IArchiveEntry In lobjArchive.Entries
                    If Not lobjEntry.IsDirectory Then
                        Dim lstrName As String = IO.Path.GetFileName(lobjEntry.Key.Replace("\"c, "/"c))
                        Console.WriteLine("Extracting  " & lstrName)
                        Using lobjOut As IO.Stream = IO.File.Create(IO.Path.Combine(lstrFolder, lstrName)), lobjIn As IO.Stream = lobjEntry.OpenEntryStream()
                            lobjIn.CopyTo(lobjOut)
                        End Using
                    End If
                Next
            End Using
            Console.Write("All OK" & vbCrLf)
            Return 0
        Catch ex As Exception
            Console.Write("ERROR: " & ex.Message & vbCrLf)
            Return 3
        End Try
    End Function

End Module
