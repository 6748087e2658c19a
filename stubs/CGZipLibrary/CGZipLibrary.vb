''' <summary>
''' Stand-in for the CGZipLibrary COM zip library, which can't be had here: only the members that
''' clsExtract uses, with the work handed to System.IO.Compression.
''' </summary>
Namespace CGZipLibrary

    Public Interface CGUnzipFiles
        Property ZipFileName() As String
        Property ExtractDir() As String
        Function Unzip(ByVal x As Object, ByVal y As Object) As Integer
    End Interface

    Public Class CGUnzipFilesClass
        Implements CGUnzipFiles

        Private mstrZipFileName As String
        Private mstrExtractDir As String

        Public Property ZipFileName() As String Implements CGUnzipFiles.ZipFileName
            Get
                Return mstrZipFileName
            End Get
            Set(ByVal Value As String)
                mstrZipFileName = Value
            End Set
        End Property

        Public Property ExtractDir() As String Implements CGUnzipFiles.ExtractDir
            Get
                Return mstrExtractDir
            End Get
            Set(ByVal Value As String)
                mstrExtractDir = Value
            End Set
        End Property

        ''' <summary>
        ''' Extracts every entry into ExtractDir, keeping the archive's folders and overwriting.
        ''' Returns 0 when all went well, nonzero when the archive can't be read.
        ''' </summary>
        Public Function Unzip(ByVal x As Object, ByVal y As Object) As Integer Implements CGUnzipFiles.Unzip
            Try
                Using lobjArchive As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(mstrZipFileName)
                    For Each lobjEntry As IO.Compression.ZipArchiveEntry In lobjArchive.Entries
                        Dim lstrTarget As String = IO.Path.Combine(mstrExtractDir, lobjEntry.FullName.Replace("\"c, "/"c))
                        If lobjEntry.Name.Length = 0 Then
                            IO.Directory.CreateDirectory(lstrTarget)
                        Else
                            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(lstrTarget))
                            IO.Compression.ZipFileExtensions.ExtractToFile(lobjEntry, lstrTarget, True)
                        End If
                    Next
                End Using
                Return 0
            Catch
                Return 1
            End Try
        End Function
    End Class

End Namespace
