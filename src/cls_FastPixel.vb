Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Fast pixel writes: Lock copies the bitmap's 32-bit pixels into an array, SetPixel changes the
''' array, and Unlock(True) copies it back into the bitmap.
''' </summary>
Public Class cls_FastPixel
    Private bmp As Bitmap
    Private bmpdat As BitmapData
    Private RGBData As Byte()

    Public Sub New(bmp As Bitmap)
        Me.bmp = bmp
    End Sub

    Public Sub Lock()
        bmpdat = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        ReDim RGBData(bmpdat.Stride * bmp.Height - 1)
        Marshal.Copy(bmpdat.Scan0, RGBData, 0, RGBData.Length)
    End Sub

    Public Sub SetPixel(x As Integer, y As Integer, color As Color)
        ' Each pixel is 4 bytes in the order blue, green, red, alpha.
        Dim indx As Integer = y * bmpdat.Stride + x * 4
        RGBData(indx) = color.B
        RGBData(indx + 1) = color.G
        RGBData(indx + 2) = color.R
        RGBData(indx + 3) = color.A
    End Sub

    Public Sub Unlock(setPixels As Boolean)
        If setPixels = True Then Marshal.Copy(RGBData, 0, bmpdat.Scan0, RGBData.Length)
        bmp.UnlockBits(bmpdat)
    End Sub

End Class
