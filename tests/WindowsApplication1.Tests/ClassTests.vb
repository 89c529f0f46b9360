Imports System.IO

''' <summary>The parts no screen calls, and the rules the jobs rest on, through the classes.</summary>
Public Class ClassTests

    <Fact>
    Public Sub CodebookGenerate_PutsTheMostFrequentTilesFirst_AndClearEmptiesIt()
        ' 80x25 tiles fill every slot: 800 black ones first, then 1200 white ones.
        Dim compression As New cls_ImageCompression
        compression.ImageRAW_generate(Frame(0, 640, 200, Enumerable.Range(800, 1200).ToArray()), 8, 8)
        compression.Codebook_generate()
        Dim shown As Bitmap = compression.Codebook_show(Color.White, Color.Black)
        Assert.Equal(Color.White.ToArgb(), shown.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.Black.ToArgb(), shown.GetPixel(9, 0).ToArgb())
        compression.CodeBook_clear()
        Assert.Equal(0, CountColor(compression.Codebook_show(Color.White, Color.Black), Color.White))
    End Sub

    <Fact>
    Public Sub CompressImage_TakesTheLowestExactMatchElseTheClosest()
        ' Character c has every row equal to c, but character 200 repeats character 100.
        Dim rom(4095) As Byte
        For i As Integer = 0 To 4095
            rom(i) = If(i \ 8 = 200, 100, (i \ 8) Mod 256)
        Next
        Dim charset As String = Path.Combine(Work, "rows.bin")
        Directory.CreateDirectory(Work)
        File.WriteAllBytes(charset, rom)
        ' Tile rows, leftmost pixel first: column 0 alone is 128; 100; 128 but 129 in row 0 is
        ' closest to 128; rows of 1 and 3 are as close to 1 as to 3; blank.
        Dim tiles As Integer(,) = {
            {128, 128, 128, 128, 128, 128, 128, 128}, {100, 100, 100, 100, 100, 100, 100, 100},
            {129, 128, 128, 128, 128, 128, 128, 128}, {1, 1, 1, 1, 3, 3, 3, 3}, {0, 0, 0, 0, 0, 0, 0, 0}}
        Dim bmp As New Bitmap(40, 8)
        For t As Integer = 0 To 4
            For row As Integer = 0 To 7
                For x As Integer = 0 To 7
                    bmp.SetPixel(t * 8 + x, row, If((tiles(t, row) And (128 >> x)) > 0, Color.White, Color.Black))
                Next
            Next
        Next

        Dim compression As New cls_ImageCompression
        compression.LoadCodeBookFromFile(charset)
        compression.ImageRAW_generate(bmp, 8, 8)
        Assert.Equal(2, compression.CompressImage())
        Dim saved As String = Path.Combine(Work, "rules.dat")
        compression.SaveCompressedImage(True, 5, 1, saved)
        Assert.Equal(New Byte() {0, 128, 100, 128, 1, 0}, File.ReadAllBytes(saved).Skip(22).ToArray())

        ' The delta buffer counts the tiles that differ from the frame committed before.
        Assert.Equal("4 tiles changed", compression.Update_DeltaBuffer())
        Assert.Equal("0 tiles changed", compression.Update_DeltaBuffer())
    End Sub

    <Fact>
    Public Sub Conversions_SkipThePaddingAtTheEndOfEachRow()
        ' A row of 24-bit data is padded to whole 4-byte words: 5 pixels take 16 bytes, not 15.
        Dim conversion As New cls_ImageConversion
        Assert.Equal(15, CountColor(conversion.ToGrayscale(Frame(200, 5, 3), False), Color.FromArgb(200, 200, 200)))
        Assert.Equal(15, CountColor(conversion.ToBW_nodither(Frame(200, 5, 3), 128, False), Color.White))
        Assert.Equal(15, CountColor(conversion.ToBW_floydSteinberg(Frame(255, 5, 3), 16, False), Color.White))
        Dim wide As Bitmap = conversion.ToBW_Bayer(Frame(101, 8, 8), 1, 210, False)
        Dim narrow As Bitmap = conversion.ToBW_Bayer(Frame(101, 5, 8), 1, 210, False)
        For y As Integer = 0 To 7
            For x As Integer = 0 To 4
                Assert.Equal(wide.GetPixel(x, y), narrow.GetPixel(x, y))
            Next
        Next
    End Sub

    <Fact>
    Public Sub WavFile_SavesReadsAndGivesSampleBytes()
        Directory.CreateDirectory(Work)
        ' 16-bit stereo: two samples of left and right.
        Dim wav As New WavFileForIO With {.Path = Path.Combine(Work, "stereo.wav"), .Format = 1, .Channels = 2,
            .SampleRate = 8000, .ByteRate = 32000, .BlockAlign = 4, .BitsPerSample = 16,
            .Data = {&H0, &H10, &H0, &H20, &H0, &HF0, &HFF, &HFF}}
        wav.Save()
        Dim read As New WavFileForIO(wav.Path)
        Assert.Equal(wav.Data, read.Data)
        Assert.Equal(&H10 + 128, read.GetByteFromSample(0, 0))
        Assert.Equal(&H20 + 128, read.GetByteFromSample(0, 1))
        Assert.Equal(&HF0 - 128, read.GetByteFromSample(1, 0))
        Assert.Equal(127, read.GetByteFromSample(1, 1))
        Assert.Equal(0, read.GetByteFromSample(2, 0))
        Assert.Contains("0" & vbTab & ": ChunkID       = RIFF", read.getSummary())
        Assert.Contains("40" & vbTab & ": Data Size     = 8", read.getSummary())

        ' 8-bit: samples are bytes, channels interleaved.
        read.BitsPerSample = 8
        Assert.Equal(&HF0, read.GetByteFromSample(2, 1))
        Assert.Equal(0, read.GetByteFromSample(4, 0))
    End Sub

End Class
