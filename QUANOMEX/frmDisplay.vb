Public Class frmDisplay

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Setting this loads the file. Only the text box or only the picture is shown. Other
    ''' extensions leave both hidden, giving a blank window.
    ''' </summary>
    Public WriteOnly Property strFilename() As String
        ' filename is either a text file or an image

        Set(ByVal Value As String)

            Dim strTitle As String = System.IO.Path.GetFileName(Value)
            Dim strExt As String = LCase(System.IO.Path.GetExtension(Value))

            Me.Text = strTitle

            If strExt = ".txt" Or strExt = ".doc" Or strExt = ".int" Or strExt = ".itt" Or strExt = ".est" Or strExt = ".frt" Or strExt = ".ini" Or strExt = ".upl" Then

                ' show the text file
                Me.TextBox1.Visible = True

                Dim objStreamReader As System.IO.TextReader

                ' A missing or unreadable file throws out of the setter to its caller.
                objStreamReader = System.IO.File.OpenText(Value)
                Me.TextBox1.Text = objStreamReader.ReadToEnd

                ' Puts the caret at the start with nothing highlighted.
                Me.TextBox1.SelectionStart = 0
                Me.TextBox1.SelectionLength = 0
                objStreamReader.Close()
                objStreamReader = Nothing

                ' resize to filling 3/4 of screen
                Me.Width = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.75)
                ' E.g. a 1024x768 screen gives 768x576.
                Me.Height = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.75)

            ElseIf strExt = ".bmp" Or strExt = ".jpg" Then

                ' show the image
                Me.PictureBox1.Visible = True

                Dim objStream As System.IO.FileStream

                objStream = System.IO.File.OpenRead(Value)
                ' The image is copied, so it needs the stream no more and the file is not held open.
                Try
                    Using lobjImage As System.Drawing.Image = System.Drawing.Image.FromStream(objStream)
                        Me.PictureBox1.Image = New System.Drawing.Bitmap(lobjImage)
                    End Using
                Finally
                    objStream.Close()
                End Try
                objStream = Nothing

                ' resize to image
                Me.Width = Me.PictureBox1.Image.Size.Width
                Me.Height = Me.PictureBox1.Image.Size.Height

                Me.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

            End If

        End Set

    End Property

End Class
