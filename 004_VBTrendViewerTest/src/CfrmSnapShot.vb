' Shows an image shrunk by a factor of 1.7 and sizes the form around its picture box.
Imports TrendViewer3.Net20
Imports TrendViewer3

Public Class CfrmSnapShot

    Public Sub CreateSnapShot(ByVal snapShotPicture As Image)
        ' selWidth comes from the height and selHeight from the width: a 340 by 170 image gives
        ' selWidth 100 and selHeight 200.
        Dim selWidth As Long = CLng(snapShotPicture.Height / 1.7)
        Dim selHeight As Long = CLng(snapShotPicture.Width / 1.7)
        Me.Height = CInt(selWidth + pctrSnapShot.Top * 3)
        Me.Width = CInt(selHeight + pctrSnapShot.Left * 2)
        pctrSnapShot.Height = CInt(selWidth)
        pctrSnapShot.Width = CInt(selHeight)
        pctrSnapShot.Image = snapShotPicture
    End Sub
End Class
