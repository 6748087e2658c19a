Public Class clsValidate

    ''' <summary>
    ''' The folder must end with a separator, since names are appended directly. Every check runs,
    ''' and True means all exist. Server installs need no music folder.
    ''' </summary>
    Public Function ValidateUT2003Folder(ByVal pstrFolder As String, ByVal pblnServer As Boolean) As Boolean
        'check folder to see if: /maps /music /textures /stativemeshes /sounds /system /animations
        'exist

        Dim blnTemp As Boolean = True

        If Not System.IO.Directory.Exists(pstrFolder) Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "maps") Then blnTemp = False
        If Not pblnServer Then If Not System.IO.Directory.Exists(pstrFolder & "music") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "textures") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "staticmeshes") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "sounds") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "system") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "animations") Then blnTemp = False

        Return blnTemp

    End Function

End Class
