''' <summary>
''' Maps a filename's extension, compared in lower case, to a display type name and to the subfolder
''' where that kind of file is installed. FileType and FileDir test the same extensions, so adding
''' an extension means changing both. clsCache uses them to label cached files and to pick the
''' install folder.
''' </summary>
Public Class clsUT2003

    ''' <summary>
    ''' Any extension not listed, or no extension at all, gives Unknown.
    ''' </summary>
    Public Function FileType(ByVal pstrFilename As String) As String
        Dim lstrType As String = "Unknown"
        Dim lstrExtension As String

        lstrExtension = LCase(System.IO.Path.GetExtension(pstrFilename))

        If lstrExtension = ".ut2" Then
            lstrType = "Map"
        ElseIf lstrExtension = ".usx" Then
            lstrType = "Static Mesh"
        ElseIf lstrExtension = ".utx" Then
            lstrType = "Texture"
        ElseIf lstrExtension = ".uax" Then
            lstrType = "Sound"
        ElseIf lstrExtension = ".ukx" Then
            lstrType = "Animation"
        ElseIf lstrExtension = ".ogg" Then
            lstrType = "Music"
        ElseIf lstrExtension = ".int" OrElse lstrExtension = ".itt" OrElse lstrExtension = ".est" OrElse lstrExtension = ".frt" OrElse lstrExtension = ".ini" Then
            lstrType = "Configuration"
        ElseIf lstrExtension = ".u" Then
            lstrType = "Unreal Script"
        ElseIf lstrExtension = ".upl" Then
            lstrType = "Player"
        ElseIf lstrExtension = ".ka" Then
            lstrType = "Karma"
        End If

        Return lstrType
    End Function

    ''' <summary>
    ''' Returns an empty string for an unlisted extension, which clsCache then joins into the
    ''' install path as an empty folder part.
    ''' </summary>
    Public Function FileDir(ByVal pstrFilename As String) As String
        Dim lstrDir As String = ""
        Dim lstrExtension As String

            lstrExtension = LCase(System.IO.Path.GetExtension(pstrFilename))

        If lstrExtension = ".ut2" Then
            lstrDir = "Maps"
        ElseIf lstrExtension = ".usx" Then
            lstrDir = "StaticMeshes"
        ElseIf lstrExtension = ".utx" Then
            lstrDir = "Textures"
        ElseIf lstrExtension = ".uax" Then
            lstrDir = "Sounds"
        ElseIf lstrExtension = ".ukx" Then
            lstrDir = "Animations"
        ElseIf lstrExtension = ".ogg" Then
            lstrDir = "Music"
        ElseIf lstrExtension = ".int" OrElse lstrExtension = ".itt" OrElse lstrExtension = ".est" OrElse lstrExtension = ".frt" OrElse lstrExtension = ".ini" OrElse lstrExtension = ".u" OrElse lstrExtension = ".upl" Then
            lstrDir = "System"
        ElseIf lstrExtension = ".ka" Then
            lstrDir = "KarmaData"
        End If

        Return lstrDir
    End Function
End Class
