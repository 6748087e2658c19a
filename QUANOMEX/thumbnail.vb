' A scrolling column of image previews: each added image becomes a 128 by 64 picture box stacked
' 72 pixels below the previous one inside an inner panel. Double-clicking any preview raises
' ThumbClick with the file name it was loaded from. The inner panel grows by 72 for each image,
' and a separate vertical scroll bar moves it up and down inside its container below a 28 pixel
' top margin. mintCount is the running row number that places each new preview and sizes the
' panel; Clear resets it.
Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing

Public Class Thumbnail

    Public Event ThumbClick(ByVal Filename As String)
    Private mintCount As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Disposes the previews and their images, an image handed to AddImage too.
    ''' </summary>
    Sub Clear()
        Dim mctlControl As Control

        ' Loops over a copy because the collection changes as controls are disposed.
        For Each mctlControl In New ArrayList(pnlScroll.Controls)
            RemoveHandler mctlControl.DoubleClick, AddressOf ClickHandler
            CType(mctlControl, PictureBox).Image.Dispose()
            mctlControl.Dispose()
        Next

        pnlScroll.Controls.Clear()
        mintCount = 0
        pnlScroll.Height = 72 * mintCount
        VScrollBar1.Value = 0
        VScrollBar1.Minimum = 0
        VScrollBar1.Maximum = 1
        VScrollBar1.Refresh()
        VScrollBar1.ResumeLayout()
        SizeScrollbar()
    End Sub

    ''' <summary>
    ''' Previews added from an Image carry an empty Tag, so their double-click raises ThumbClick
    ''' with an empty file name.
    ''' </summary>
    Private Sub ClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ThumbClick(CType(sender.tag, String))
    End Sub

    Public Function AddImage(ByVal Filename As String) As Integer
        Dim mpicImage As New PictureBox
        ' New image
        AddHandler mpicImage.DoubleClick, AddressOf ClickHandler
        ' Same event for all pictures
        mpicImage.Name = "picPreview" & mintCount
        mpicImage.Width = 128
        mpicImage.Height = 64
        mpicImage.Left = 4
        ' With mintCount at 3 the preview's top is 216.
        mpicImage.Top = 72 * mintCount
        mpicImage.Tag = Filename

        ' Use fstream to read image - this prevents the file being locked in the temp dir. The
        ' image is copied, since an image read from a stream needs that stream open.
        Dim inFileStream As FileStream = File.OpenRead(Filename)
        Try
            Using lobjImage As Image = Image.FromStream(inFileStream)
                mpicImage.Image = New Bitmap(lobjImage)
            End Using
        Finally
            inFileStream.Close()
        End Try
        inFileStream = Nothing

        mpicImage.SizeMode = PictureBoxSizeMode.StretchImage
        mpicImage.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        pnlScroll.Controls.Add(mpicImage)
        mpicImage = Nothing
        mintCount = mintCount + 1
        pnlScroll.Height = 72 * mintCount
        SizeScrollbar()
    End Function

    Public Function AddImage(ByVal Image As System.Drawing.Image) As Integer
        Dim mpicImage As New PictureBox    ' New image
        AddHandler mpicImage.DoubleClick, AddressOf ClickHandler
        ' Same event for all pictures
        mpicImage.Name = "picPreview" & mintCount
        mpicImage.Width = 128
        mpicImage.Height = 64
        mpicImage.Left = 4
        mpicImage.Top = 72 * mintCount
        mpicImage.Tag = ""
        mpicImage.Image = Image
        mpicImage.SizeMode = PictureBoxSizeMode.StretchImage
        mpicImage.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        pnlScroll.Controls.Add(mpicImage)
        mpicImage = Nothing
        mintCount = mintCount + 1
        pnlScroll.Height = 72 * mintCount
        SizeScrollbar()
    End Function

    Public Function SizeScrollbar()
        If pnlScroll.Height > pnlContainer.Height Then
            VScrollBar1.Minimum = 0
            ' A scroll bar's value stops at Maximum - LargeChange + 1, so the added 72 lets the
            ' panel rise by the overflow plus 29. For a 360 pixel panel in a 200 pixel container
            ' the maximum is 260, and the top can reach 28 - 189 = -161.
            VScrollBar1.Maximum = pnlScroll.Height - pnlContainer.Height + 72 + 28
            VScrollBar1.LargeChange = 72
        Else
            VScrollBar1.Minimum = 0
            VScrollBar1.Maximum = 0
            VScrollBar1.Value = 0
            ' When everything fits, the panel is pinned back under the 28 pixel margin.
            pnlScroll.Top = 28
        End If
        VScrollBar1.Refresh()
    End Function

    Private Sub Thumbnail_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        SizeScrollbar()
    End Sub

    Private Sub VScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        pnlScroll.Top = 28 - e.NewValue
    End Sub
End Class
