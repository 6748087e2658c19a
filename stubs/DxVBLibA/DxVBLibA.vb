''' <summary>
''' Stand-in for DirectX 8 for Visual Basic (DxVBLibA), which can't be had here: only the members
''' that DalvaLia's Screenshots uses. The display and device parts are plain stand-ins with no
''' renderer; the texture file parts do the real work, reading a DXT1 .dds and writing a .bmp.
''' </summary>
Namespace DxVBLibA

    Public Enum CONST_D3DDEVTYPE
        D3DDEVTYPE_HAL = 1
    End Enum

    Public Enum CONST_D3DCREATEFLAGS
        D3DCREATE_SOFTWARE_VERTEXPROCESSING = 32
    End Enum

    Public Enum CONST_D3DXIMAGE_FILEFORMAT
        D3DXIFF_BMP = 0
    End Enum

    Public Structure D3DDISPLAYMODE
        Public Format As Integer
    End Structure

    Public Structure D3DPRESENT_PARAMETERS
        Public Windowed As Integer
        Public SwapEffect As Integer
        Public BackBufferFormat As Integer
    End Structure

    Public Structure PALETTEENTRY
        Public red As Byte
        Public green As Byte
        Public blue As Byte
        Public flags As Byte
    End Structure

    Public Class DirectX8Class
        Public Function Direct3DCreate() As Direct3D8
            Return New Direct3D8
        End Function
    End Class

    Public Class Direct3D8
        ''' <summary>
        ''' Plain stand-in: reports a 32-bit desktop (D3DFMT_X8R8G8B8).
        ''' </summary>
        Public Sub GetAdapterDisplayMode(ByVal Adapter As Integer, ByRef Mode As D3DDISPLAYMODE)
            Mode.Format = 22
        End Sub

        Public Function CreateDevice(ByVal Adapter As Integer, ByVal DeviceType As CONST_D3DDEVTYPE, ByVal hFocusWindow As Integer, ByVal BehaviorFlags As CONST_D3DCREATEFLAGS, ByRef PresentationParameters As D3DPRESENT_PARAMETERS) As Direct3DDevice8
            Return New Direct3DDevice8
        End Function
    End Class

    Public Class Direct3DDevice8
    End Class

    ''' <summary>
    ''' The top level of a texture, as 32-bit BGRA pixels, top row first.
    ''' </summary>
    Public Class Direct3DTexture8
        Friend Width As Integer
        Friend Height As Integer
        Friend Pixels() As Byte
    End Class

    Public Class D3DX8Class

        ''' <summary>
        ''' Reads a DXT1 .dds (height at 12, width at 16, FourCC at 84, data from 128) and decodes
        ''' its top level. Returns Nothing for any other file.
        ''' </summary>
        Public Function CreateTextureFromFile(ByVal Device As Direct3DDevice8, ByVal SrcFile As String) As Direct3DTexture8
            Dim lbytFile() As Byte = IO.File.ReadAllBytes(SrcFile)
            If lbytFile.Length < 128 OrElse Text.Encoding.ASCII.GetString(lbytFile, 0, 4) <> "DDS " OrElse Text.Encoding.ASCII.GetString(lbytFile, 84, 4) <> "DXT1" Then Return Nothing

            Dim lobjTexture As New Direct3DTexture8
            lobjTexture.Height = BitConverter.ToInt32(lbytFile, 12)
            lobjTexture.Width = BitConverter.ToInt32(lbytFile, 16)
            ReDim lobjTexture.Pixels(lobjTexture.Width * lobjTexture.Height * 4 - 1)

            Dim lintBlock As Integer = 128
            Dim lintColours(3, 3) As Integer
            For lintY As Integer = 0 To lobjTexture.Height - 1 Step 4
                For lintX As Integer = 0 To lobjTexture.Width - 1 Step 4
                    If lintBlock + 8 > lbytFile.Length Then Return Nothing
                    Dim lintC0 As Integer = BitConverter.ToUInt16(lbytFile, lintBlock)
                    Dim lintC1 As Integer = BitConverter.ToUInt16(lbytFile, lintBlock + 2)
                    ' Each colour as B, G, R, A from its 5:6:5 bits.
                    For lintPart As Integer = 0 To 1
                        Dim lintC As Integer = If(lintPart = 0, lintC0, lintC1)
                        lintColours(lintPart, 0) = (lintC And 31) * 255 \ 31
                        lintColours(lintPart, 1) = ((lintC >> 5) And 63) * 255 \ 63
                        lintColours(lintPart, 2) = (lintC >> 11) * 255 \ 31
                        lintColours(lintPart, 3) = 255
                    Next
                    For lintPart As Integer = 0 To 3
                        If lintC0 > lintC1 Then
                            lintColours(2, lintPart) = (2 * lintColours(0, lintPart) + lintColours(1, lintPart)) \ 3
                            lintColours(3, lintPart) = (lintColours(0, lintPart) + 2 * lintColours(1, lintPart)) \ 3
                        Else
                            ' The third colour is the mean, and the fourth transparent black.
                            lintColours(2, lintPart) = (lintColours(0, lintPart) + lintColours(1, lintPart)) \ 2
                            lintColours(3, lintPart) = 0
                        End If
                    Next
                    ' Four rows of 2-bit indices, lowest bits first.
                    For lintRow As Integer = 0 To 3
                        Dim lintBits As Integer = lbytFile(lintBlock + 4 + lintRow)
                        For lintColumn As Integer = 0 To 3
                            Dim lintIndex As Integer = (lintBits >> (2 * lintColumn)) And 3
                            Dim lintPixel As Integer = ((lintY + lintRow) * lobjTexture.Width + lintX + lintColumn) * 4
                            For lintPart As Integer = 0 To 3
                                lobjTexture.Pixels(lintPixel + lintPart) = CByte(lintColours(lintIndex, lintPart))
                            Next
                        Next
                    Next
                    lintBlock += 8
                Next
            Next
            Return lobjTexture
        End Function

        ''' <summary>
        ''' Writes the texture as a 32-bit .bmp, bottom row first.
        ''' </summary>
        Public Sub SaveTextureToFile(ByVal DestFile As String, ByVal DestFormat As CONST_D3DXIMAGE_FILEFORMAT, ByVal SrcTexture As Direct3DTexture8, ByRef SrcPalette As PALETTEENTRY)
            Dim lintStride As Integer = SrcTexture.Width * 4
            Using lobjWriter As New IO.BinaryWriter(IO.File.Create(DestFile))
                lobjWriter.Write(Text.Encoding.ASCII.GetBytes("BM"))
                lobjWriter.Write(54 + SrcTexture.Pixels.Length)
                lobjWriter.Write(0)
                lobjWriter.Write(54)
                lobjWriter.Write(40)
                lobjWriter.Write(SrcTexture.Width)
                lobjWriter.Write(SrcTexture.Height)
                lobjWriter.Write(CShort(1))
                lobjWriter.Write(CShort(32))
                lobjWriter.Write(0)
                lobjWriter.Write(SrcTexture.Pixels.Length)
                lobjWriter.Write(New Byte(15) {})
                For lintY As Integer = SrcTexture.Height - 1 To 0 Step -1
                    lobjWriter.Write(SrcTexture.Pixels, lintY * lintStride, lintStride)
                Next
            End Using
        End Sub

    End Class

End Namespace
