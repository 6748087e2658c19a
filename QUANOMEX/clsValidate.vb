''' <summary>
''' Checks that a folder holds the game's expected subfolders. It returns True only when every
''' required one exists, and all checks still run after one fails.
''' </summary>
Public Class clsValidate

    Public Function ValidateUT2003Folder(ByVal pstrFolder As String, ByVal pblnServer As Boolean) As Boolean
        'check folder to see if: /Maps /Music /Textures /StaticMeshes /Sounds /System /Animations
        'exist

        Dim blnTemp As Boolean = True

        If Not System.IO.Directory.Exists(pstrFolder) Then blnTemp = False
        ' Names are appended directly, so the folder must end with a separator: "C:\UT2003\" gives
        ' "C:\UT2003\Maps".
        If Not System.IO.Directory.Exists(pstrFolder & "Maps") Then blnTemp = False
        ' Music is required only when pblnServer is False.
        If Not pblnServer Then If Not System.IO.Directory.Exists(pstrFolder & "Music") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "Textures") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "StaticMeshes") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "Sounds") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "System") Then blnTemp = False
        If Not System.IO.Directory.Exists(pstrFolder & "Animations") Then blnTemp = False

        Return blnTemp

    End Function

End Class
