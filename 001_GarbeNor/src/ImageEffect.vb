' Resizes images and converts them to grayscale with GDI+. Gray copies the image, then redraws the
' copy onto itself through a color matrix. Each output channel becomes 0.299R + 0.587G + 0.114B,
' and alpha passes through unchanged.
Imports System
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Public Class ImageEffect

    Public Shared Function Zoom(ByVal img As System.Drawing.Image, ByVal newSize As Size) As Image
        ' Stretches to exactly newSize, ignoring the original aspect ratio.
        Dim bp As New Bitmap(img, newSize)
        Return bp
    End Function

    Public Shared Function Gray(ByVal orgData As System.Drawing.Image) As System.Drawing.Image
        Dim resultBitmap As Bitmap = New Bitmap(orgData)
        Dim resultGra As Graphics = Graphics.FromImage(resultBitmap)
        ' The copy is drawn onto itself: replace its pixels rather than blend over them.
        resultGra.CompositingMode = Drawing2D.CompositingMode.SourceCopy
        Dim imgAttr As New ImageAttributes
        ' GDI+ color matrices are 5x5, and each row weights one input: R, G, B, A, then the
        ' translation term. For example, pure red 255 gives about 76 in all three channels.
        Dim ptsArray As Single()() = New Single(4)() {}
        ptsArray(0) = New Single(4) {0.299, 0.299, 0.299, 0, 0}
        ptsArray(1) = New Single(4) {0.587, 0.587, 0.587, 0, 0}
        ptsArray(2) = New Single(4) {0.114, 0.114, 0.114, 0, 0}
        ptsArray(3) = New Single(4) {0, 0, 0, 1, 0}
        ptsArray(4) = New Single(4) {0, 0, 0, 0, 1}
        Dim clrMatrix As ColorMatrix = New ColorMatrix(ptsArray)
        imgAttr.SetColorMatrix(clrMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
        resultGra.DrawImage(resultBitmap, New Rectangle(0, 0, resultBitmap.Width, resultBitmap.Height), _
                                0, 0, resultBitmap.Width, resultBitmap.Height, GraphicsUnit.Pixel, imgAttr)
        resultGra.Dispose()
        Return resultBitmap
    End Function
End Class
