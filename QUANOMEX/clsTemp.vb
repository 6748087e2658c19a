''' <summary>
''' Builds the path of a temp subfolder for extracted files, and deletes such a folder. GetTempPath
''' ends with a separator, so the result looks like "...\Temp\GameFileExtractor\".
''' </summary>
Public Class clsTemp

    Private Const mcstTempFolder As String = "GameFileExtractor\"

    Public Sub New()
        MyBase.New()

    End Sub

    Public Function GetTempDir() As String

        ' Return the Windows Temp Dir and Append the FolderName
        Return System.IO.Path.GetTempPath() + mcstTempFolder

    End Function

    Public Function DeleteTempDir(ByVal pstrPath As String) As Boolean

        Try
            ' Deletes the folder and everything in it. Any failure is shown to the user and
            ' returns False instead of throwing.
            System.IO.Directory.Delete(pstrPath, True)
            Return True

        Catch ex As Exception
            MsgBox("Error deleting Temporary Directory - " & pstrPath & vbCrLf & "Error Details  - " & ex.Message & vbCrLf & "Please delete the folder manually.", MsgBoxStyle.Information)
            Return False
        Finally

        End Try

    End Function


End Class
