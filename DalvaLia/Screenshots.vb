' Scans a whole file for the two-byte marker 64,128 and checks two Int16 values just before each
' hit. The byte after the marker decides how the pixel data that follows is saved as an image.
' Compressed blocks get a fixed DDS header, are written to a temporary .dds file, converted to
' .bmp through Direct3D8 and D3DX, and the .dds is then deleted. Uncompressed blocks are written
' straight to a .bmp with their rows in reverse order. Output files are numbered by one image
' counter, which is also the return value.
Imports DxVBLibA
Imports DalvaLia.clsBoyerMooreSearch
Imports System.IO
Module Screenshots
    Sub Main()
        ' Arguments are the source file, the output directory and a window handle, in that order;
        ' none may contain a comma, and fewer than three pieces throws here or just below, outside
        ' any handler.
        Dim args() As String = Command().Split(",")
        Dim lstrUT2 As String = args(0)
        Dim lstrTempDir As String = args(1)
        Dim hWnd As Int32 = CInt(args(2))

        Call ExtractScreenshots(lstrUT2, lstrTempDir, hWnd)
    End Sub
    ''' <summary>
    ''' Returns how many images were written; the count is also returned after the Catch, so a
    ''' failure mid-scan still reports the images finished before it.
    ''' </summary>
    Function ExtractScreenshots(ByVal lstrUT2 As String, ByVal lstrTempDir As String, ByVal hWnd As Int32) As Int16
        Dim lshtImages As Int16
        Dim lngStartTicks As Integer
        lngStartTicks = Environment.TickCount
        If Not Directory.Exists(lstrTempDir) Then
            Directory.CreateDirectory(lstrTempDir)
        End If

        Dim lbinReader As BinaryReader = Nothing
        Try
            lbinReader = New BinaryReader(File.OpenRead(lstrUT2))
            ' The whole file is held in memory for the searcher while the same reader's stream is
            ' reused for seeks, so positions from the finder are file offsets.
            Dim lbytFile As Byte() = lbinReader.ReadBytes(lbinReader.BaseStream.Length)
            Console.WriteLine("File Size : " & lbinReader.BaseStream.Length)

            Dim lobjFinder As New clsBoyerMooreSearch
            Dim lbytSearchString As Byte() = New Byte() {64, 128}
            lobjFinder.ToFind = lbytSearchString
            lobjFinder.ToSearch = lbytFile

            Dim lshtType As Int16
            Dim lshtUnknown As Int16
            Dim lbytDXTType As Byte
            Dim lbytCompress As Byte

            While lobjFinder.FindNext
                ' Position is the offset of the first marker byte; a hit fewer than 17 bytes from
                ' the start makes this seek throw, which ends the whole scan in the Catch below.
                lbinReader.BaseStream.Seek(lobjFinder.Position - 17, SeekOrigin.Begin)
                lshtType = lbinReader.ReadInt16

                ' When the value at offset -17 is 34, the value one byte later is read instead, so
                ' the type test below can match either alignment.
                If lshtType = 34 Then
                    lbinReader.BaseStream.Seek(lobjFinder.Position - 16, SeekOrigin.Begin)
                    lshtType = lbinReader.ReadInt16
                End If
                lbinReader.BaseStream.Seek(lobjFinder.Position - 10, SeekOrigin.Begin)
                lshtUnknown = lbinReader.ReadInt16
                If lshtType = 512 And lshtUnknown = 256 Then
                    ' The byte right after the two-byte marker selects the format, and pixel data
                    ' starts one byte after that, at Position + 3.
                    lbinReader.BaseStream.Seek(lobjFinder.Position + 2, SeekOrigin.Begin)
                    lbytCompress = lbinReader.ReadByte
                    Select Case lbytCompress
                        Case 8, 16
                            'Possible DDS
                            Console.WriteLine("DXTx Address : " & Hex(lobjFinder.Position + 3))
                            ' Code 8 gives factor 1 and code 16 gives factor 2, so 87400 or 174800
                            ' bytes are read.
                            lbytDXTType = 1
                            If lbytCompress = 16 Then
                                lbytDXTType = 2
                            End If
                            lbinReader.BaseStream.Seek(lobjFinder.Position + 3, SeekOrigin.Begin)
                            Dim lbytImage() As Byte
                            ReDim lbytImage(87400 * lbytDXTType - 1)
                            ' Near the end of the file ReadBytes returns a shorter array, so later
                            ' indexing can throw and end the scan.
                            lbytImage = lbinReader.ReadBytes(87400 * lbytDXTType)

                            'Fix because DXT5 is wacked
                            If lbytDXTType = 2 Then
                                Dim lbytNewImage() As Byte
                                Dim lintImg As Int32
                                lintImg = 0
                                ReDim lbytNewImage(87400 - 1)
                                ' Keeps the second half of each 16-byte block: 174800 bytes make
                                ' 10925 blocks, and 8 bytes from each give exactly 87400; for the
                                ' block at i = 16, bytes 24 to 31 go to new positions 8 to 15.
                                For i As Int32 = 0 To (87400 * lbytDXTType - 1) Step 16
                                    For A As Int32 = i + 8 To i + 15
                                        lbytNewImage(lintImg) = lbytImage(A)
                                        lintImg += 1
                                    Next
                                Next
                                ReDim lbytImage(87400 - 1)
                                lbytImage = lbytNewImage
                                ReDim lbytNewImage(0)
                                lbytNewImage = Nothing
                            End If

                            Dim lbytDDSHeader(0 To 127) As Byte
                            ' The same fixed header serves both codes, since after the step above
                            ' the payload is always 87400 bytes.
                            Call CreateDDSHeader(lbytDDSHeader)

                            ' The name is built by plain concatenation, so the directory argument
                            ' needs its own trailing separator to put files inside it; the counter
                            ' suffix keeps names distinct within one run.
                            Dim lstrFile As String = lstrTempDir & Path.GetFileNameWithoutExtension(lstrUT2) & "_" & lshtImages
                            Dim lbinWriter As New BinaryWriter(File.Create(lstrFile & ".dds"))
                            Try
                                'Writes header...
                                lbinWriter.BaseStream.Write(lbytDDSHeader, 0, 128)
                                lbinWriter.BaseStream.Write(lbytImage, 0, 87400)
                                lbinWriter.Flush()
                            Finally
                                lbinWriter.Close()
                            End Try
                            lbinWriter = Nothing
                            ReDim lbytImage(0)
                            lbytImage = Nothing

                            ' The conversion result is not checked, so the .dds file is deleted
                            ' whether or not a .bmp was produced.
                            Call ConvertDDStoBMP(lstrFile & ".dds", lstrFile & ".bmp", hWnd)
                            File.Delete(lstrFile & ".dds")

                            lobjFinder.Position = lobjFinder.Position + (87400 * lbytDXTType) - 1
                            lshtImages += 1
                        Case 64
                            'Possible RGBA8
                            Console.WriteLine("RGBA8 Address : " & Hex(lobjFinder.Position + 3))
                            lbinReader.BaseStream.Seek(lobjFinder.Position + 3, SeekOrigin.Begin)
                            ' Reads 524288 bytes, exactly 256 rows of 2048 bytes.
                            Dim lbytImage(0 To ((65536 * 4) * 2) - 1) As Byte
                            lbytImage = lbinReader.ReadBytes(((65536 * 4) * 2))
                            ' The array holds 55 bytes, but only the first 54 are written as the
                            ' header.
                            Dim lbytBitHeader(0 To 54) As Byte
                            Call CreateBMPHeader(lbytBitHeader)
                            Dim lstrFile As String = lstrTempDir & Path.GetFileNameWithoutExtension(lstrUT2) & "_" & lshtImages
                            Dim lbinWriter As New BinaryWriter(File.Create(lstrFile & ".bmp"))
                            Try
                                'Writes header...
                                lbinWriter.BaseStream.Write(lbytBitHeader, 0, 54)
                                Dim lngStarted As Int16
                                Dim lngCounter As Int32
                                Dim lbytLineImage() As Byte
                                lngStarted = 0
                                ' Rows are copied from the last (255) down to the first (0),
                                ' because bitmap files store rows bottom-up; the first pass copies
                                ' bytes 522240 to 524287 and the last copies bytes 0 to 2047.
                                lngCounter = 255
                                Do
                                    lngStarted = lngStarted + 1
                                    ReDim lbytLineImage(2048 - 1)
                                    For i As Int32 = lngCounter * (2048) To (lngCounter * (2048)) + 2048 - 1
                                        lbytLineImage(i - (lngCounter * (2048))) = lbytImage(i)
                                    Next
                                    lbinWriter.BaseStream.Write(lbytLineImage, 0, 2048)
                                    lngCounter -= 1
                                Loop Until lngCounter < 0
                                lbinWriter.Flush()
                            Finally
                                lbinWriter.Close()
                            End Try
                            lbinWriter = Nothing
                            ReDim lbytImage(0)
                            lbytImage = Nothing
                            lshtImages += 1
                        Case Else
                            ' Other codes are only logged; nothing is written or counted.
                            Console.WriteLine("Possible : " & Hex(lobjFinder.Position + 3))
                    End Select
                End If
            End While
            ReDim lbytFile(0)
            lbytFile = Nothing
            lobjFinder.Close()
            lobjFinder = Nothing
            lbinReader.Close()
            lbinReader = Nothing
            Console.WriteLine("Elapsed Ticks : " & Environment.TickCount - lngStartTicks)
        Catch ex As Exception
            ' Only the reader is closed here, and images already written stay on disk.
            If Not lbinReader Is Nothing Then lbinReader.Close()
            Console.WriteLine("Error : " & ex.Message())
            Console.WriteLine("Elapsed Ticks : " & Environment.TickCount - lngStartTicks)
        End Try
        Return lshtImages

    End Function
    ''' <summary>
    ''' Fills the array in place and sets only the nonzero bytes, so it needs a freshly allocated,
    ''' all-zero array of at least 37 bytes; it returns no value.
    ''' </summary>
    Private Function CreateBMPHeader(ByRef lbytHeader() As Byte)
        lbytHeader(0) = 66
        lbytHeader(1) = 77
        lbytHeader(2) = 54
        lbytHeader(4) = 8
        lbytHeader(10) = 54
        lbytHeader(14) = 40
        lbytHeader(19) = 2
        lbytHeader(23) = 1
        lbytHeader(26) = 1
        lbytHeader(28) = 32
        lbytHeader(36) = 8
    End Function
    ''' <summary>
    ''' Same in-place pattern as CreateBMPHeader, needing a fresh zeroed array of at least 111
    ''' bytes; the caller passes 128, and all 128 are written out.
    ''' </summary>
    Private Function CreateDDSHeader(ByRef lbytHeader() As Byte)
        lbytHeader(0) = 68
        lbytHeader(1) = 68
        lbytHeader(2) = 83
        lbytHeader(3) = 32
        lbytHeader(4) = 124
        lbytHeader(8) = 7
        lbytHeader(9) = 16
        lbytHeader(10) = 10
        lbytHeader(13) = 1
        lbytHeader(17) = 2
        lbytHeader(22) = 1
        lbytHeader(28) = 10
        lbytHeader(76) = 32
        lbytHeader(80) = 4
        lbytHeader(84) = 68
        lbytHeader(85) = 88
        lbytHeader(86) = 84
        lbytHeader(87) = 49
        lbytHeader(108) = 8
        lbytHeader(109) = 16
        lbytHeader(110) = 64
    End Function
    ''' <summary>
    ''' Returns True only when the texture loaded and the save call returned; a missing Direct3D
    ''' object, a null texture or any exception gives False.
    ''' </summary>
    Private Function ConvertDDStoBMP(ByVal lstrSourceDDS As String, ByVal lstrDestBMP As String, ByVal hWnd As Int32) As Boolean
        Try
            Dim lD3D8 As Direct3D8
            Dim lD3Dx8 As New DirectX8Class
            lD3D8 = lD3Dx8.Direct3DCreate

            If Not lD3D8 Is Nothing Then
                Dim lFormat As D3DDISPLAYMODE
                ' Adapter 0's current display format becomes the back-buffer format so a windowed
                ' device can be created on the given handle.
                lD3D8.GetAdapterDisplayMode(0, lFormat)

                Dim lD3DDev As Direct3DDevice8
                Dim lD3Dpp As D3DPRESENT_PARAMETERS
                lD3Dpp.Windowed = 1 'True
                lD3Dpp.SwapEffect = 1
                lD3Dpp.BackBufferFormat = lFormat.Format
                lD3DDev = lD3D8.CreateDevice(0, CONST_D3DDEVTYPE.D3DDEVTYPE_HAL, hWnd, CONST_D3DCREATEFLAGS.D3DCREATE_SOFTWARE_VERTEXPROCESSING, lD3Dpp)

                Dim lTexture As Direct3DTexture8
                Dim lD3Dx As New D3DX8Class
                ' D3DX needs a device to create the texture, which is why the window handle is
                ' passed down from the command line.
                lTexture = lD3Dx.CreateTextureFromFile(lD3DDev, lstrSourceDDS)

                If Not lTexture Is Nothing Then
                    Dim lPallette As PALETTEENTRY
                    lD3Dx.SaveTextureToFile(lstrDestBMP, CONST_D3DXIMAGE_FILEFORMAT.D3DXIFF_BMP, lTexture, lPallette)
                    lTexture = Nothing
                    lD3DDev = Nothing
                    lD3D8 = Nothing
                    lD3Dx8 = Nothing
                    Return True
                End If
                lTexture = Nothing
                lD3DDev = Nothing
            End If
            lD3D8 = Nothing
            lD3Dx8 = Nothing
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
