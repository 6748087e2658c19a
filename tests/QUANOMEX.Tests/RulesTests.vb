''' <summary>
''' The rules the jobs rest on: what a valid game folder is, and where each kind of file goes.
''' </summary>
Public Class RulesTests

    <Fact>
    Public Sub AGameFolderNeedsEachFolderAndAServerNeedsNoMusic()
        Dim lobjValidate As New clsValidate
        ' NewGame(name) builds a game folder without the named folder. A client needs Music, a
        ' server does not, and both need StaticMeshes.
        Assert.True(lobjValidate.ValidateUT2003Folder(NewGame(), False))
        Assert.False(lobjValidate.ValidateUT2003Folder(NewGame("Music"), False))
        Assert.True(lobjValidate.ValidateUT2003Folder(NewGame("Music"), True))
        Assert.False(lobjValidate.ValidateUT2003Folder(NewGame("StaticMeshes"), True))
        ' A folder that does not exist is rejected.
        Assert.False(lobjValidate.ValidateUT2003Folder(NewTempDir() & "none/", False))
    End Sub

    ''' <summary>
    ''' The extension decides the type whatever its case, as DM-A.UT2 shows. Several kinds share
    ''' System, and an unknown extension has an empty folder.
    ''' </summary>
    <Theory>
    <InlineData("DM-A.UT2", "Map", "Maps")>
    <InlineData("a.usx", "Static Mesh", "StaticMeshes")>
    <InlineData("a.utx", "Texture", "Textures")>
    <InlineData("a.uax", "Sound", "Sounds")>
    <InlineData("a.ukx", "Animation", "Animations")>
    <InlineData("a.ogg", "Music", "Music")>
    <InlineData("a.frt", "Configuration", "System")>
    <InlineData("a.u", "Unreal Script", "System")>
    <InlineData("a.upl", "Player", "System")>
    <InlineData("a.ka", "Karma", "KarmaData")>
    <InlineData("a.zip", "Unknown", "")>
    Public Sub EachKindHasItsNameAndFolder(ByVal pstrFile As String, ByVal pstrType As String, ByVal pstrDir As String)
        Dim lobjUT2003 As New clsUT2003
        Assert.Equal(pstrType, lobjUT2003.FileType(pstrFile))
        Assert.Equal(pstrDir, lobjUT2003.FileDir(pstrFile))
    End Sub

End Class
