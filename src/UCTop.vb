' Wraps a PictureBox as a header image whose location or image can be set from outside. The
' getters always read PictureBox1 again before returning, so the private fields only mirror it.
' The LoadCompleted handler refreshes that mirror when an asynchronous load finishes.
Imports System
Imports System.Drawing
Imports System.Windows.Forms.PictureBox
Public Class UCTop
    Private ImageSource As String
    Private HeaderImage As Image

    Public Property ImageLocation() As String
        Get
            ImageSource = PictureBox1.ImageLocation
            Return ImageSource
        End Get
        Set(ByVal value As String)
            ImageSource = value
            PictureBox1.ImageLocation = ImageSource
        End Set
    End Property

    Public Property HeadImage() As Image
        Get
            HeaderImage = PictureBox1.Image
            Return HeaderImage
        End Get
        Set(ByVal value As Image)
            HeaderImage = value
            PictureBox1.Image = HeaderImage
        End Set
    End Property

    Private Sub PictureBox1_LoadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles PictureBox1.LoadCompleted
        ImageSource = PictureBox1.ImageLocation
        HeaderImage = PictureBox1.Image
    End Sub
End Class
