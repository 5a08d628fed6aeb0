Namespace DungeonMaster
''' <summary>
''' A window that shows one drawn image, such as the map of a level, scrolling when it is larger
''' than the window.
''' </summary>
Public Class MapViewer
    Inherits System.Windows.Forms.Form

    Private picture As New PictureBox

    Public Shared Sub ShowImage(ByVal image As Image)
        Dim viewer As New MapViewer
        viewer.Text = "Map"
        viewer.AutoScroll = True
        viewer.picture.SizeMode = PictureBoxSizeMode.AutoSize
        ' A 32-bit copy: Mono's picture box shows no 24-bit bitmap once its Graphics is gone.
        viewer.picture.Image = New Bitmap(image)
        viewer.Controls.Add(viewer.picture)
        viewer.ClientSize = New Size(Math.Min(image.Width, 1024), Math.Min(image.Height, 768))
        viewer.Show()
    End Sub
End Class
End Namespace
