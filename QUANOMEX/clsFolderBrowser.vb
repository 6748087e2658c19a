''' <summary>
''' Wraps the framework's folder picker. The picker only offers file-system folders and opens at the
''' desktop.
''' </summary>
Public Class clsFolderBrowser
       Inherits System.Windows.Forms.Design.FolderNameEditor
       Private mo_FB As New FolderBrowserDialog

       Public Sub New()
        mo_FB.RootFolder = Environment.SpecialFolder.Desktop
        End Sub

       Public Overloads Sub ShowDialog()
              mo_FB.ShowDialog()
       End Sub

    Public ReadOnly Property DirectoryPath() As String
        Get
            Return mo_FB.SelectedPath
        End Get
       End Property

    Public ReadOnly Property Cancelled() As Boolean
        Get
            ' A cancelled picker leaves the path empty, so an empty path is read as cancelled.
            If mo_FB.SelectedPath.Length = 0 Then
                Return True
            End If
            Return False
        End Get
       End Property

    Public WriteOnly Property Description() As String
        Set(ByVal Value As String)
            mo_FB.Description = Value
        End Set
    End Property
End Class
