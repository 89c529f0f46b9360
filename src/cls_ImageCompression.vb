' Turns a bitmap into a stream of character-tile indices. ImageRAW_generate cuts the picture into
' tiles of eight row bytes, and Codebook_generate or LoadCodeBookFromFile fills a codebook.
' CompressImage then maps each tile slot to the codebook entry that matches exactly or shares the
' most pixels. All results sit in shared arrays, so these calls must run in that order before
' ShowPreview or either save method reads ImageCompressed. prvImageCompressed holds the previous
' frame's indices: the delta preview and delta save compare against it, and Update_DeltaBuffer
' moves it forward afterwards.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Public Class cls_ImageCompression
    ''' <summary>
    ''' VB array bounds are inclusive, so each array sized with max_tiles holds max_tiles + 1
    ''' entries; the second dimension of 8 allows indices 0 to 8, of which 0 to 7 hold a tile's
    ''' eight pixel rows.
    ''' </summary>
    Const max_tiles As Integer = 2000
    ''' <summary>
    ''' One byte per tile row, with the most significant bit as the leftmost pixel; tiles are stored
    ''' left to right, then top to bottom.
    ''' </summary>
    Private Image_RAW(max_tiles, 8) As Byte
    Private Image_RAWsize As Integer
    ''' <summary>
    ''' Same layout as Image_RAW; only entries 0 to 255 are used for compression and display, since
    ''' a tile index is written as one byte.
    ''' </summary>
    Private Codebook_RAW(max_tiles, 8) As Byte
    ''' <summary>
    ''' Occurrence count per unique pattern, filled by Codebook_generate and used as its sort key.
    ''' </summary>
    Private Codebook_cnt(max_tiles) As Integer
    ''' <summary>
    ''' Marks tiles already claimed by an earlier identical pattern, so each copy is counted only
    ''' once.
    ''' </summary>
    Private Codebook_match(max_tiles) As Boolean
    ''' <summary>
    ''' Codebook index chosen for each tile slot by CompressImage; prvImageCompressed keeps the
    ''' previous frame's values, copied over by Update_DeltaBuffer.
    ''' </summary>
    Private ImageCompressed(max_tiles) As Integer
    Private prvImageCompressed(max_tiles) As Integer
    Private DeltaTable(max_tiles * 2) As Integer

    Private wavFile As WavFileForIO
    Private sample_pntr As Long = 0
    Private soundtrack = New WavFileForIO()

    ''' <summary>
    ''' The file size selects the layout. A 2048-byte file gives 128 tiles from its first 1024
    ''' bytes, plus their bit-inverted copies at 128 to 255. Files of 4096 or 8192 bytes both fill
    ''' 256 tiles from their first 4096 bytes. Any other size only shows a message and leaves the
    ''' codebook as it was.
    ''' </summary>
    Public Sub LoadCodeBookFromFile(filename As String)
        Dim tmpbuffer As Byte
        Dim file_size As Integer
        Using fs As New FileStream(filename, FileMode.Open)
            file_size = fs.Length

            Select Case file_size
                Case 2048
                    fs.Position = 0
                    Using reader As BinaryReader = New BinaryReader(fs)
                        For i As Integer = 0 To 127
                            For j As Integer = 0 To 7
                                tmpbuffer = reader.ReadByte()
                                Codebook_RAW(i, j) = tmpbuffer
                                ' Not on a Byte flips all eight pixels, so entry 128 + i is the
                                ' reverse form of entry i; for example 0x3C becomes 0xC3.
                                Codebook_RAW(128 + i, j) = Not tmpbuffer
                            Next
                        Next
                    End Using
                Case 4096
                    fs.Position = 0
                    Using reader As BinaryReader = New BinaryReader(fs)
                        For i As Integer = 0 To 255
                            For j As Integer = 0 To 7
                                Codebook_RAW(i, j) = reader.ReadByte()
                            Next
                        Next
                    End Using
                Case 8192
                    fs.Position = 0
                    Using reader As BinaryReader = New BinaryReader(fs)
                        For i As Integer = 0 To 255
                            For j As Integer = 0 To 7
                                Codebook_RAW(i, j) = reader.ReadByte()
                            Next
                        Next
                    End Using
                Case Else
                    MsgBox("sorry, BIN format not suported (must be exactly 2K, 4K or 8K)")
            End Select
        End Using
    End Sub

    ''' <summary>
    ''' Zeroes only the 256 entries used for compression; counts and higher entries are left
    ''' unchanged.
    ''' </summary>
    Public Sub CodeBook_clear()
        For i As Integer = 0 To 255
            For j As Integer = 0 To 7
                Codebook_RAW(i, j) = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Locks the bitmap as 24 bits per pixel, copies width * height * 3 bytes and walks the tiles
    ''' left to right, top to bottom. Each tile row always samples eight pixels starting at the
    ''' tile's x, whatever charpixelwidth is. It also resets Codebook_cnt and Codebook_match for
    ''' every tile, ready for Codebook_generate.
    ''' </summary>
    Public Sub ImageRAW_generate(bmp As Bitmap, charpixelheight As Integer, charpixelwidth As Integer)
        Dim bmpdat As Imaging.BitmapData
        Dim ptr As IntPtr
        Dim ptrcnt As Integer
        Dim imglineindx As Integer
        Dim RGBData As Byte()
        Dim ChangeByte As Byte
        Dim tilecnt As Integer = 0
        Dim pixel2check As Integer
        bmpdat = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        ptr = bmpdat.Scan0
        ptrcnt = (bmp.Width * bmp.Height) * 3
        ReDim RGBData(ptrcnt - 1)
        Marshal.Copy(ptr, RGBData, 0, ptrcnt)

        ' A 320 by 200 image with 8 by 8 tiles gives 40 * 25 = 1000 tiles.
        For y As Integer = 0 To bmp.Height - 1 Step charpixelheight
            imglineindx = y * bmp.Width
            For x As Integer = 0 To bmp.Width - 1 Step charpixelwidth
                pixel2check = x + imglineindx
                For row As Integer = 0 To charpixelheight - 1
                    ChangeByte = 0
                    ' The index is the pixel number times 3, so only the first byte of each pixel
                    ' is tested, which is blue in Format24bppRgb; a pixel counts as set only when
                    ' that byte is exactly 255.
                    If RGBData((pixel2check + (row * bmp.Width) + 0) * 3) = 255 Then ChangeByte = ChangeByte + 128
                    If RGBData((pixel2check + (row * bmp.Width) + 1) * 3) = 255 Then ChangeByte = ChangeByte + 64
                    If RGBData((pixel2check + (row * bmp.Width) + 2) * 3) = 255 Then ChangeByte = ChangeByte + 32
                    If RGBData((pixel2check + (row * bmp.Width) + 3) * 3) = 255 Then ChangeByte = ChangeByte + 16
                    If RGBData((pixel2check + (row * bmp.Width) + 4) * 3) = 255 Then ChangeByte = ChangeByte + 8
                    If RGBData((pixel2check + (row * bmp.Width) + 5) * 3) = 255 Then ChangeByte = ChangeByte + 4
                    If RGBData((pixel2check + (row * bmp.Width) + 6) * 3) = 255 Then ChangeByte = ChangeByte + 2
                    If RGBData((pixel2check + (row * bmp.Width) + 7) * 3) = 255 Then ChangeByte = ChangeByte + 1

                    Image_RAW(tilecnt, row) = ChangeByte
                    Codebook_cnt(tilecnt) = 0
                    Codebook_match(tilecnt) = False
                Next
                tilecnt = tilecnt + 1
            Next
        Next
        Image_RAWsize = tilecnt
        bmp.UnlockBits(bmpdat)
    End Sub

    ''' <summary>
    ''' Copies every image tile into the codebook, counts duplicates, then sorts by count so the
    ''' most frequent patterns land in the first 256 slots that CompressImage searches.
    ''' </summary>
    Public Sub Codebook_generate()
        Dim equal As Boolean
        Dim doneflag As Boolean = False
        Dim tmptile(8) As Byte
        Dim tmpcnt As Integer
        Dim i, j, k As Integer

        For i = 0 To Image_RAWsize - 1
            For j = 0 To 7 'each line
                Codebook_RAW(i, j) = Image_RAW(i, j)
            Next
        Next

        ' The first tile of each pattern claims all of its copies, itself included, and receives
        ' their total; later copies find every match already claimed and keep a count of 0. For
        ' tiles A, B, A, A the counts become 3, 1, 0, 0.
        For i = 0 To Image_RAWsize - 1
            For j = 0 To Image_RAWsize - 1
                equal = True
                For k = 0 To 7
                    If Codebook_RAW(i, k) <> Codebook_RAW(j, k) Then equal = False
                Next
                If equal = True And Codebook_match(j) = False Then
                    Codebook_cnt(i) = Codebook_cnt(i) + 1
                    Codebook_match(j) = True
                End If
            Next
        Next

        ' Bubble sort over all max_tiles entries, highest count first; equal counts are never
        ' swapped, so ties keep their image order and the count-0 copies sink below the unique
        ' patterns.
        While doneflag = False
            doneflag = True
            For i = 0 To max_tiles - 2  'sort tiles by count, highest count first
                j = i + 1
                If Codebook_cnt(i) < Codebook_cnt(j) Then   'switch lower with higher count tile
                    doneflag = False
                    For k = 0 To 7
                        tmptile(k) = Codebook_RAW(i, k)
                        Codebook_RAW(i, k) = Codebook_RAW(j, k)
                        Codebook_RAW(j, k) = tmptile(k)
                    Next
                    tmpcnt = Codebook_cnt(i)
                    Codebook_cnt(i) = Codebook_cnt(j)
                    Codebook_cnt(j) = tmpcnt
                End If
            Next
        End While
    End Sub


    ''' <summary>
    ''' Draws entries 0 to 255 as a 16 by 16 grid in a 144 by 144 bitmap. Each cell is 9 pixels wide
    ''' and tall, and the ninth column and row are never set, which leaves a one-pixel gap between
    ''' tiles.
    ''' </summary>
    Public Function Codebook_show(pixelcolor As System.Drawing.Color, backgroundcolor As System.Drawing.Color) As System.Drawing.Image
        Dim tilesX As Integer = 16
        Dim tilesY As Integer = 256 / tilesX
        Dim preview_bmp As Bitmap
        Dim preview_pix As cls_FastPixel
        Dim valpixel As Point

        Dim tilecnt_X As Integer
        Dim tilecnt_Y As Integer
        Dim bytecnt_X As Integer
        Dim bytecnt_Y As Integer
        Dim src_code(7) As Byte
        src_code(0) = 128
        src_code(1) = 64
        src_code(2) = 32
        src_code(3) = 16
        src_code(4) = 8
        src_code(5) = 4
        src_code(6) = 2
        src_code(7) = 1

        preview_bmp = New Bitmap(9 * tilesX, 9 * tilesY)
        preview_pix = New cls_FastPixel(preview_bmp)

        preview_pix.Lock()
        For tilecnt_Y = 0 To tilesY - 1
            For tilecnt_X = 0 To tilesX - 1
                For bytecnt_Y = 0 To 8
                    valpixel.Y = tilecnt_Y * 9 + bytecnt_Y
                    If bytecnt_Y < 8 Then
                        For bytecnt_X = 0 To 8
                            If bytecnt_X < 8 Then
                                valpixel.X = tilecnt_X * 9 + bytecnt_X
                                ' The entry index is column plus row times 16, and src_code
                                ' selects bit 7 for the leftmost pixel down to bit 0 for the
                                ' rightmost.
                                If (Codebook_RAW(tilecnt_X + tilecnt_Y * tilesX, bytecnt_Y) And src_code(bytecnt_X)) > 0 Then
                                    preview_pix.SetPixel(valpixel.X, valpixel.Y, pixelcolor)
                                Else
                                    preview_pix.SetPixel(valpixel.X, valpixel.Y, backgroundcolor)
                                End If
                            End If
                        Next
                    End If
                Next
            Next
        Next
        preview_pix.Unlock(True)
        Codebook_show = preview_bmp
    End Function

    ''' <summary>
    ''' Covers all max_tiles slots, not only Image_RAWsize. For each slot it tries entries 0 to 255
    ''' in order and stops at the first exact match. Returns the number of slots that had no exact
    ''' match.
    ''' </summary>
    Public Function CompressImage() As Integer
        Dim matchcnt(256) As Integer
        Dim tmp_matchcnt As Integer
        Dim compbyte As Byte
        Dim isequal As Boolean
        Dim rowequallycnt As Integer
        Dim xorByte As Byte
        Dim missmatch As Integer = 0

        For x As Integer = 0 To max_tiles - 1 'each tile in the bitmap
            For y As Integer = 0 To 255 'each tile in the codebook
                isequal = True
                matchcnt(y) = 0
                rowequallycnt = 0
                For i As Integer = 0 To 7 'each line
                    compbyte = Image_RAW(x, i)
                    If compbyte <> Codebook_RAW(y, i) Then isequal = False
                    ' XOR leaves a 0 bit wherever tile and entry agree, so the eight tests below
                    ' count agreeing pixels; over eight rows the score runs from 0 to 64, and a
                    ' tile that differs from an entry in 3 pixels scores 61.
                    xorByte = compbyte Xor Codebook_RAW(y, i)

                    If (xorByte And &H80) = 0 Then rowequallycnt = rowequallycnt + 1
                    If (xorByte And &H40) = 0 Then rowequallycnt = rowequallycnt + 1
                    If (xorByte And &H20) = 0 Then rowequallycnt = rowequallycnt + 1
                    If (xorByte And &H10) = 0 Then rowequallycnt = rowequallycnt + 1
                    If (xorByte And &H8) = 0 Then rowequallycnt = rowequallycnt + 1
                    If (xorByte And &H4) = 0 Then rowequallycnt = rowequallycnt + 1
                    If (xorByte And &H2) = 0 Then rowequallycnt = rowequallycnt + 1
                    If (xorByte And &H1) = 0 Then rowequallycnt = rowequallycnt + 1

                Next
                matchcnt(y) = matchcnt(y) + rowequallycnt

                If isequal = True Then
                    ImageCompressed(x) = y
                    Exit For

                End If
            Next y
            If isequal = False Then          'tile doesn't have a match
                missmatch = missmatch + 1
                tmp_matchcnt = 0
                ' Strict less-than keeps the lowest-numbered entry among equal best scores; if
                ' every score is 0, nothing is assigned and ImageCompressed(x) keeps its earlier
                ' value.
                For i As Integer = 0 To 255     'search the best so far
                    If tmp_matchcnt < matchcnt(i) Then
                        tmp_matchcnt = matchcnt(i)
                        ImageCompressed(x) = i
                    End If
                Next
            End If

        Next x
        CompressImage = missmatch
    End Function


    ''' <summary>
    ''' Draws each tile's codebook entry at 8 by 8 pixels, taking indices in the same row-major
    ''' order as ImageRAW_generate, so CBMsizeX has to equal the tiles per image row for the picture
    ''' to line up. The drawn area is CBMsizeX * 8 by CBMsizeY * 8 pixels.
    ''' </summary>
    Public Function ShowPreview(outputsize_X As Integer, outputsize_Y As Integer, CBMsizeX As Integer, CBMsizeY As Integer, pixelcolor As System.Drawing.Color, backgroundcolor As System.Drawing.Color, showdelta As Boolean) As System.Drawing.Image
        Dim tileindx As Integer = 0
        Dim preview_bmp As Bitmap
        Dim preview_pix As cls_FastPixel
        Dim valpixelcolor As Color
        Dim backgroundpixelcolor As Color
        Dim valpixel As Point

        Dim tilecnt_X As Integer
        Dim tilecnt_Y As Integer
        Dim bytecnt_X As Integer
        Dim bytecnt_Y As Integer
        Dim src_code(7) As Byte
        src_code(0) = 128
        src_code(1) = 64
        src_code(2) = 32
        src_code(3) = 16
        src_code(4) = 8
        src_code(5) = 4
        src_code(6) = 2
        src_code(7) = 1

        preview_bmp = New Bitmap(outputsize_X, outputsize_Y)
        preview_pix = New cls_FastPixel(preview_bmp)

        preview_pix.Lock()
        For tilecnt_Y = 0 To CBMsizeY - 1
            For tilecnt_X = 0 To CBMsizeX - 1

                valpixelcolor = pixelcolor
                backgroundpixelcolor = backgroundcolor

                ' Tiles whose index differs from prvImageCompressed are drawn yellow on red, so
                ' this must run before Update_DeltaBuffer for the current frame.
                If showdelta = True Then
                    If prvImageCompressed(tileindx) <> ImageCompressed(tileindx) Then
                        valpixelcolor = System.Drawing.Color.Yellow
                        backgroundpixelcolor = System.Drawing.Color.Red
                    End If
                End If

                For bytecnt_Y = 0 To 7
                    valpixel.Y = tilecnt_Y * 8 + bytecnt_Y
                    For bytecnt_X = 0 To 7
                        valpixel.X = tilecnt_X * 8 + bytecnt_X
                        If (Codebook_RAW(ImageCompressed(tileindx), bytecnt_Y) And src_code(bytecnt_X)) > 0 Then

                            preview_pix.SetPixel(valpixel.X, valpixel.Y, valpixelcolor)
                        Else
                            preview_pix.SetPixel(valpixel.X, valpixel.Y, backgroundpixelcolor)
                        End If
                    Next
                Next
                tileindx = tileindx + 1
            Next
        Next
        preview_pix.Unlock(True)
        ShowPreview = preview_bmp
    End Function

    ''' <summary>
    ''' Counts the indices that differ from the previous frame, then copies the current ones into
    ''' prvImageCompressed; call it after the delta preview and SaveDeltaCompressedImage, since both
    ''' compare against the old values.
    ''' </summary>
    Public Function Update_DeltaBuffer() As String
        Dim changedcnt As Integer = 0
        For cnt As Integer = 0 To max_tiles
            If prvImageCompressed(cnt) <> ImageCompressed(cnt) Then changedcnt = changedcnt + 1
            prvImageCompressed(cnt) = ImageCompressed(cnt)
        Next
        Update_DeltaBuffer = CStr(changedcnt) & " tiles changed"
    End Function

    ''' <summary>
    ''' On the first call the file gets a 22-byte header. Every call appends a 0 marker, then
    ''' CBMsizeX * CBMsizeY tile indices as single bytes in row-major order, and increments the
    ''' frame counter.
    ''' </summary>
    Public Sub SaveCompressedImage(firstcall As Boolean, CBMsizeX As Integer, CBMsizeY As Integer, filename As String)
        Dim tmpbyte As Byte
        Dim fs As FileStream

        ' FileMode.Append creates a missing file, so only an existing file needs FileMode.Create
        ' to truncate it.
        If firstcall = True And System.IO.File.Exists(filename) = True Then
            fs = New FileStream(filename, FileMode.Create)
        Else
            fs = New FileStream(filename, FileMode.Append)
        End If

        If firstcall = True Then
            fs.WriteByte(&H50)  'tell that is a compressed image
            fs.WriteByte(&H45)
            fs.WriteByte(&H54)
            fs.WriteByte(&H53)
            fs.WriteByte(&H43)
            fs.WriteByte(&H49)
            fs.WriteByte(&H49)
            fs.WriteByte(&H56)
            fs.WriteByte(&H49)
            fs.WriteByte(&H44)
            fs.WriteByte(&H45)
            fs.WriteByte(&H4F)
            fs.WriteByte(&H1)
            ' Offsets 13 and 14 start at zero and hold the big-endian frame counter that
            ' IncrementTotalFramesCounter updates.
            fs.WriteByte(0)
            fs.WriteByte(0)
            ' Offsets 15 and 16 hold the tile grid size, one byte each.
            fs.WriteByte(CBMsizeX)
            fs.WriteByte(CBMsizeY)
            fs.WriteByte(&H0)
            fs.WriteByte(&H0)
            fs.WriteByte(&H0)
            fs.WriteByte(0)
            fs.WriteByte(0)
        End If
        fs.WriteByte(0) 'row of chars in the imge
        For y As Integer = 0 To CBMsizeY - 1
            For x As Integer = 0 To CBMsizeX - 1
                tmpbyte = ImageCompressed(x + y * CBMsizeX)
                fs.WriteByte(tmpbyte)
            Next
        Next
        fs.Close()
        IncrementTotalFramesCounter(filename)
    End Sub

    ''' <summary>
    ''' Appends a frame that lists only tiles changed since prvImageCompressed, as pairs of distance
    ''' from the previous pair and new codebook index, ended by a 0 byte and a delay byte. The
    ''' header from SaveCompressedImage must already exist, because the frame counter at offset 13
    ''' is updated afterwards.
    ''' </summary>
    Public Sub SaveDeltaCompressedImage(filename As String, CompensationDelay As Boolean)
        Dim tbyte As Byte
        Dim tmpcnt As Integer = 0
        Dim tindx As UInt32
        Dim tmp_Same_Cnt As Integer
        Dim SameCount As UInt32 = 0
        Dim fs As FileStream

        For i As UInt32 = 0 To max_tiles
            ' If the tile is different than the last one show then  (we don't want to waste time programming, extra delay is always good)
            If prvImageCompressed(i) <> ImageCompressed(i) Or tmpcnt = 255 Then
                If prvImageCompressed(i) = ImageCompressed(i) And tmpcnt = 255 Then    'maxcount with same tile and has to fill a delay
                    ' A filler pair is only held as pending here; it joins SameCount once a real
                    ' change follows, so fillers after the last change stay in DeltaTable but are
                    ' never written.
                    tmp_Same_Cnt = tmp_Same_Cnt + 1
                Else
                    SameCount = SameCount + 1 + tmp_Same_Cnt 'when the next tile is different count it as one extra byte in the payload
                    tmp_Same_Cnt = 0
                End If

                ' tmpcnt is the distance from the last emitted slot, or from 0 for the first pair:
                ' changes at slots 5 and 8 give pairs (5, index) and (3, index). When 255 slots
                ' pass without a change, a filler pair repeating the current index keeps the
                ' distance within a byte.
                DeltaTable(tindx) = tmpcnt
                tindx = tindx + 1
                DeltaTable(tindx) = ImageCompressed(i)     'set the tile to change with this byte (the VIC-20 and C-64 lower byte address =  16x16 = 256 tiles)
                tindx = tindx + 1
                tmpcnt = 0

            End If
            tmpcnt = tmpcnt + 1
        Next

        fs = New FileStream(filename, FileMode.Append)

        fs.WriteByte(&H80) 'tell the delta file format is used (needs at least 4kB of storage)

        ' SameCount is the number of pairs to write; with no changes, one pair of distance 0 and
        ' tile 0's index is written instead, so a frame is never empty.
        If SameCount > 0 Then
            For j As Integer = 0 To SameCount - 1
                tbyte = DeltaTable(j * 2)
                fs.WriteByte(tbyte)
                tbyte = DeltaTable((j * 2) + 1)
                fs.WriteByte(tbyte)
            Next
            fs.WriteByte(&H0)
        Else
            fs.WriteByte(&H0)
            fs.WriteByte(ImageCompressed(0))
            fs.WriteByte(&H0)
        End If

        ' With compensation, the delay byte tops the pair count up to 255: 40 pairs give a delay
        ' of 215, so frames with few changes take as long as busy ones. At 255 or more pairs, or
        ' without compensation, it is 0.
        If SameCount < 255 And CompensationDelay = True Then    'Display always the transition (motion tween) at the same step of frames.... than draw completly the screen
            tbyte = (255 - SameCount)
        Else
            tbyte = &H0
        End If

        fs.WriteByte(tbyte)

        fs.Close()
        IncrementTotalFramesCounter(filename)

    End Sub

    ''' <summary>
    ''' Reads the two bytes at offset 13 as a big-endian count, adds one and writes it back; for
    ''' example 0x01, 0xFF is 511 and becomes 0x02, 0x00.
    ''' </summary>
    Private Sub IncrementTotalFramesCounter(filename As String)
        Dim tbyte As Byte
        Dim frmscntr As Integer
        Dim fs As New FileStream(filename, FileMode.Open)
        Try
            fs.Seek(&HD, SeekOrigin.Begin)
            tbyte = fs.ReadByte
            frmscntr = tbyte * 256
            tbyte = fs.ReadByte
            frmscntr = frmscntr + tbyte
            frmscntr = frmscntr + 1
            fs.Seek(&HD, SeekOrigin.Begin)
            fs.WriteByte(frmscntr >> 8)
            fs.WriteByte(frmscntr Mod 256)
        Finally
            fs.Close()
        End Try

    End Sub

End Class
