''' <summary>
''' Converts bitmaps by resizing them, turning them to grayscale, reducing them to pure black and
''' white in three ways, and adjusting brightness and contrast. Each black-and-white method first
''' runs ToGrayscale, then locks the bitmap as 24-bit RGB, copies the pixels into a byte array,
''' rewrites them and copies them back before unlocking. After grayscale the three channels are
''' equal, so the dither and threshold loops read only the first byte of each pixel and then write
''' all three. ToGrayscale and the black-and-white methods change the bitmap passed in and return
''' that same instance. ChangeBrightnessContrast always draws into a new bitmap, and
''' ResizeHighQualityTo does so when the size changes.
''' </summary>
Public Class cls_ImageConversion

    Public Function ResizeHighQualityTo(ByVal bmp As Bitmap, ByVal width As Integer, ByVal height As Integer) As Bitmap
        ' When the size already matches, the same instance comes back rather than a copy, so a
        ' caller that disposes the result also disposes the input.
        If bmp.Width = width And bmp.Height = height Then
            Return bmp
        End If
        Dim NewBMP As New Bitmap(width, height)
        Dim g As Graphics = Graphics.FromImage(NewBMP)
        ' Bicubic sampling keeps edges smooth when scaling, and the image is stretched to fill
        ' width by height without keeping its aspect ratio.
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(bmp, 0, 0, width, height)
        g.Dispose()
        Return NewBMP
    End Function

    Public Function ToGrayscale(ByVal bmp As Bitmap, ByVal invert As Boolean) As Bitmap

        Dim bmpData As System.Drawing.Imaging.BitmapData
        Dim GrayByte As Byte
        Dim bytes As Integer
        Dim Average As Long
        Dim pointer As System.IntPtr

        Dim PixelFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
        Dim Rectangle As Rectangle = New Rectangle(0, 0, bmp.Width, bmp.Height)

        ' In Format24bppRgb memory each pixel is stored blue, green, red, so Counter + 2 is red
        ' and Counter + 0 is blue in the loop below.
        bmpData = bmp.LockBits(Rectangle, Imaging.ImageLockMode.ReadWrite, PixelFormat)
        pointer = bmpData.Scan0
        bytes = bmpData.Stride * bmp.Height

        Dim rgbValues(bytes - 1) As Byte

        System.Runtime.InteropServices.Marshal.Copy(pointer, rgbValues, 0, bytes)

        ' Each row is padded to whole 4-byte words, so the pixels of row y start at y * Stride.
        For y As Integer = 0 To bmp.Height - 1
            For Counter As Integer = y * bmpData.Stride To y * bmpData.Stride + bmp.Width * 3 - 1 Step 3
                ' The weights 0.299, 0.587 and 0.114 sum to 1, so the result stays within 0..255,
                ' and assigning to a Long rounds it. For example R=200, G=100, B=50 gives 59.8 +
                ' 58.7 + 5.7 = 124.2, stored as 124, or as 131 when inverted.
                Average = rgbValues(Counter + 2) * 0.299 + rgbValues(Counter + 1) * 0.587 + rgbValues(Counter + 0) * 0.114
                GrayByte = Convert.ToByte(Average)
                If invert = True Then
                    rgbValues(Counter + 2) = 255 - GrayByte
                    rgbValues(Counter + 1) = 255 - GrayByte
                    rgbValues(Counter + 0) = 255 - GrayByte
                Else
                    rgbValues(Counter + 2) = GrayByte
                    rgbValues(Counter + 1) = GrayByte
                    rgbValues(Counter + 0) = GrayByte
                End If

            Next
        Next

        System.Runtime.InteropServices.Marshal.Copy(rgbValues, 0, pointer, bytes)
        bmp.UnlockBits(bmpData)

        Return bmp

    End Function

    Public Function ToBW_floydSteinberg(ByVal bmp As Bitmap, ByVal DitherHardness As Integer, ByVal invert As Boolean) As Bitmap
        ' Grayscale comes first so that the blue byte read at center stands for the whole pixel.
        bmp = ToGrayscale(bmp, invert)
        Dim bmpData As System.Drawing.Imaging.BitmapData
        Dim [error] As Double
        Dim bytes As Integer
        Dim old_color As Byte
        Dim center As Integer
        Dim bottom As Integer
        Dim pointer As System.IntPtr

        Dim PixelFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
        Dim Rectangle As Rectangle = New Rectangle(0, 0, bmp.Width, bmp.Height)

        bmpData = bmp.LockBits(Rectangle, Imaging.ImageLockMode.ReadWrite, PixelFormat)
        pointer = bmpData.Scan0
        bytes = bmpData.Stride * bmp.Height

        Dim rgbValues(bytes - 1) As Byte

        ' The midpoint of 0..255 is fixed here, so this method takes no brightness setting, unlike
        ' the other black-and-white methods.
        Dim threshold As Byte = 128

        System.Runtime.InteropServices.Marshal.Copy(pointer, rgbValues, 0, bytes)

        ' center starts one pixel before the buffer because it is advanced at the top of each
        ' pixel, before it is used.
        center = -3
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                center = center + 3
                ' The value before thresholding includes error pushed in from earlier pixels,
                ' which is what spreads the dither.
                old_color = rgbValues(center)

                If (rgbValues(center)) >= (threshold) Then
                    rgbValues(center + 2) = 255
                    rgbValues(center + 1) = 255
                    rgbValues(center + 0) = 255
                Else
                    rgbValues(center + 2) = 0
                    rgbValues(center + 1) = 0
                    rgbValues(center + 0) = 0
                End If

                ' The quantization error is divided by DitherHardness / 2 + 8. With DitherHardness
                ' 16 the divisor is 16, matching the weights 7, 3, 5 and 1 that sum to 16, and
                ' lower values enlarge the spread error. Example: an old value of 100 turns black,
                ' so the error is 100 / 16 = 6.25 and the right neighbour gains 43.75.
                [error] = (Convert.ToInt16(old_color) - Convert.ToInt16(rgbValues(center))) / (DitherHardness / 2 + 8)
                ' Error goes right, below-left, below and below-right, only to pixels not yet
                ' processed, and each target is checked against the image edges.
                If x + 1 <= bmp.Width - 1 Then
                    rgbValues(center + 3) = AddError(rgbValues(center + 3), 7 * [error])
                End If
                If y + 1 <= bmp.Height - 1 Then
                    ' Adding one Stride reaches the same column in the next row, padding included.
                    bottom = center + bmpData.Stride
                    ' Only the blue byte of each neighbour receives the error, and its other two
                    ' bytes are overwritten when that pixel is thresholded.
                    If x - 1 >= 0 Then rgbValues(bottom - 3) = AddError(rgbValues(bottom - 3), 3 * [error])
                    rgbValues(bottom) = AddError(rgbValues(bottom), 5 * [error])
                    If x + 1 <= bmp.Width - 1 Then rgbValues(bottom + 3) = AddError(rgbValues(bottom + 3), 1 * [error])
                End If
            Next
            ' Skips the padding at the end of the row.
            center = center + bmpData.Stride - 3 * bmp.Width
        Next
        System.Runtime.InteropServices.Marshal.Copy(rgbValues, 0, pointer, bytes)
        bmp.UnlockBits(bmpData)
        Return bmp
    End Function

    Public Function ToBW_Bayer(ByVal bmp As Bitmap, ByVal type As Integer, ByVal Brightness As Integer, ByVal invert As Boolean) As Bitmap

        ' Each array is an ordered-dither matrix stored row by row, with entries running 1..4,
        ' 1..16 and 1..64.
        Dim Threshold2x2 As Integer() = {1, 3, 4, 2}
        Dim Threshold4x4 As Integer() = {1, 9, 3, 11, 13, 5, 15, 7, 4, 12, 2, 10, 16, 8, 14, 6}
        Dim Threshold8x8 As Integer() = {1, 49, 13, 61, 4, 52, 16, 64, 33, 17, 45, _
                  29, 36, 20, 48, 32, 9, 57, 5, 53, 12, 60, 8, 56, 41, _
                  25, 37, 21, 44, 28, 40, 24, 3, 51, 15, 63, 2, 50, 14, _
                  62, 35, 19, 47, 31, 34, 18, 46, 30, 11, 59, 7, 55, _
                  10, 58, 6, 54, 43, 27, 39, 23, 42, 26, 38, 22}

        bmp = ToGrayscale(bmp, invert)

        Dim bmpData As System.Drawing.Imaging.BitmapData
        Dim Bayer As Integer
        Dim bytes As Integer
        Dim pointer As System.IntPtr
        Dim threshold As Byte

        Dim PixelFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
        Dim Rectangle As Rectangle = New Rectangle(0, 0, bmp.Width, bmp.Height)
        bmpData = bmp.LockBits(Rectangle, Imaging.ImageLockMode.ReadWrite, PixelFormat)
        pointer = bmpData.Scan0
        bytes = bmpData.Stride * bmp.Height
        Dim rgbValues(bytes - 1) As Byte
        ' Brightness must be 0..255 or the Byte assignment throws.
        threshold = Brightness


        System.Runtime.InteropServices.Marshal.Copy(pointer, rgbValues, 0, bytes)

        Dim PixelCounter As Integer = 0

        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1

                Select Case type
                    ' The multipliers 32, 8 and 2 scale each matrix so that its largest offset is
                    ' 128. The index is row (y Mod n) times n plus column (x Mod n). A type other
                    ' than 0, 1 or 2 leaves Bayer at 0, which reduces this to plain thresholding.
                    Case 0 : Bayer = 32 * Threshold2x2(((y Mod 2) * 2) + (x Mod 2))
                    Case 1 : Bayer = 8 * Threshold4x4(((y Mod 4) * 4) + (x Mod 4))
                    Case 2 : Bayer = 2 * Threshold8x8(((y Mod 8) * 8) + (x Mod 8))
                End Select

                ' The sum is computed as an Integer, so it can exceed 255 before it is clamped.
                ' Example: type 0 with x=1, y=0 picks entry 3 for an offset of 96, so a gray of
                ' 100 becomes 196 and turns white at threshold 128.
                If rgbValues(PixelCounter) + Bayer > 255 Then
                    rgbValues(PixelCounter) = 255
                Else
                    rgbValues(PixelCounter) = rgbValues(PixelCounter) + Bayer
                End If

                If (rgbValues(PixelCounter)) >= threshold Then
                    rgbValues(PixelCounter + 0) = 255
                    rgbValues(PixelCounter + 1) = 255
                    rgbValues(PixelCounter + 2) = 255
                Else
                    rgbValues(PixelCounter + 0) = 0
                    rgbValues(PixelCounter + 1) = 0
                    rgbValues(PixelCounter + 2) = 0
                End If
                PixelCounter += 3
            Next
            ' Skips the padding at the end of the row.
            PixelCounter += bmpData.Stride - bmp.Width * 3
        Next

        System.Runtime.InteropServices.Marshal.Copy(rgbValues, 0, pointer, bytes)
        bmp.UnlockBits(bmpData)
        Return bmp
    End Function

    Public Function ToBW_nodither(ByVal bmp As Bitmap, ByVal Brightness As Integer, ByVal invert As Boolean) As Bitmap
        bmp = ToGrayscale(bmp, invert)
        Dim bmpData As System.Drawing.Imaging.BitmapData
        Dim bytes As Integer
        Dim threshold As Byte

        Dim PixelFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
        Dim Rectangle As Rectangle = New Rectangle(0, 0, bmp.Width, bmp.Height)

        bmpData = bmp.LockBits(Rectangle, Imaging.ImageLockMode.ReadWrite, PixelFormat)
        Dim pointer As System.IntPtr = bmpData.Scan0
        bytes = bmpData.Stride * bmp.Height
        Dim rgbValues(bytes - 1) As Byte
        ' Brightness is 0..255. A value of 0 turns every pixel white.
        threshold = Brightness

        System.Runtime.InteropServices.Marshal.Copy(pointer, rgbValues, 0, bytes)

        Dim Pixelcounter As Integer = 0

        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                ' Pixels at or above the threshold turn white, so raising Brightness gives a
                ' darker result.
                If (rgbValues(Pixelcounter)) >= (threshold) Then
                    rgbValues(Pixelcounter + 0) = 255
                    rgbValues(Pixelcounter + 1) = 255
                    rgbValues(Pixelcounter + 2) = 255
                Else
                    rgbValues(Pixelcounter + 0) = 0
                    rgbValues(Pixelcounter + 1) = 0
                    rgbValues(Pixelcounter + 2) = 0
                End If
                Pixelcounter += 3
            Next
            ' Skips the padding at the end of the row.
            Pixelcounter += bmpData.Stride - bmp.Width * 3
        Next
        System.Runtime.InteropServices.Marshal.Copy(rgbValues, 0, pointer, bytes)
        bmp.UnlockBits(bmpData)
        Return bmp
    End Function

    ''' <summary>
    ''' Adds diffused error to one byte and clamps the sum to 0..255 before converting, since
    ''' Convert.ToByte throws outside that range. Convert.ToByte also rounds to the nearest whole
    ''' number, with halves going to even.
    ''' </summary>
    Private Function AddError(ByVal pixelvalue As Byte, ByVal err As Double) As Byte
        Dim BytValue As Double
        BytValue = Convert.ToInt16(pixelvalue) + err
        If BytValue > 255 Then BytValue = 255
        If BytValue < 0 Then BytValue = 0
        Return Convert.ToByte(BytValue)
    End Function

    Public Function ChangeBrightnessContrast(ByVal bmp As Bitmap, ByVal bright As Integer, ByVal contr As Integer) As Bitmap
        ' convert from 0...100 to the range that this method likes...
        Dim b As Single = bright / 100
        Dim c As Single = contr / 100
        ' Rows 1 to 3 scale red, green and blue by c, row 4 keeps alpha, and the last row adds b
        ' to each colour. GDI+ applies the matrix on a 0..1 scale, so bright 10 with contr 100
        ' adds a tenth of full scale, about 25 of 255, and contr 50 halves each channel first.
        Dim LinearColorMatrix As New Imaging.ColorMatrix(New Single()() _
                {New Single() {c, 0, 0, 0, 0}, _
                New Single() {0, c, 0, 0, 0}, _
                New Single() {0, 0, c, 0, 0}, _
                New Single() {0, 0, 0, 1, 0}, _
                New Single() {b, b, b, 0, 1}})
        Dim attributes As System.Drawing.Imaging.ImageAttributes = New System.Drawing.Imaging.ImageAttributes
        attributes.SetColorMatrix(LinearColorMatrix)
        ' Drawing into bounds at the same size copies pixel for pixel through the colour matrix
        ' and leaves the source bitmap unchanged.
        Dim bounds As Rectangle = Rectangle.Round(bmp.GetBounds(Drawing.GraphicsUnit.Pixel))
        Dim w As Integer = bmp.Width
        Dim h As Integer = bmp.Height
        Dim bmResult As Bitmap = New Bitmap(w, h)
        Dim g As Graphics = Graphics.FromImage(bmResult)
        g.DrawImage(bmp, bounds, 0, 0, w, h, GraphicsUnit.Pixel, attributes)
        g.Dispose()
        attributes.Dispose()
        Return bmResult
    End Function

End Class
