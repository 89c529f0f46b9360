Imports System.IO
Imports System.Reflection

''' <summary>Each job as a user runs it on frm_Main, whose controls fire its handlers.</summary>
Public Class MainFormTests

    <Fact>
    Public Sub Start_LoadsTheCharsetAndShowsTheCodebook()
        Using main As frm_Main = StartMain()
            Assert.Equal("C64.bin", main.txt_LoadedCharset.Text)
            ' The codebook is drawn as 16 by 16 cells of 9 pixels each, an 8-pixel glyph plus a
            ' one-pixel gap, so each side is 16 * 9 = 144.
            Assert.Equal(New Size(144, 144), main.pic_Codebook.Image.Size)
            ' The blank placeholder gives 128 empty characters, then their solid inverses.
            Assert.Equal(Color.Black.ToArgb(), CType(main.pic_Codebook.Image, Bitmap).GetPixel(3, 3).ToArgb())
            ' Cell row 8 starts at y = 8 * 9 = 72, so the pixel at (3, 75) lies inside slot 128,
            ' the first slot of the second half.
            Assert.Equal(Color.White.ToArgb(), CType(main.pic_Codebook.Image, Bitmap).GetPixel(3, 8 * 9 + 3).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheWindowOnlyWhenAnsweredYes()
        Using main As frm_Main = StartMain()
            ' The answer is armed before the click because the confirmation box is modal, and
            ' PerformClick does not return until it closes.
            AnswerNextDialog(Nothing, "No")
            main.toolstrip_Exit.PerformClick()
            Assert.True(main.Visible)
            AnswerNextDialog(Nothing, "Yes")
            main.toolstrip_Exit.PerformClick()
            ' Answering Yes closes the shown form, and closing disposes it, so IsDisposed is
            ' checked instead of Visible.
            Assert.True(main.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub LoadVideo_ListsItsFramesInFrameOrder()
        Using main As frm_Main = StartMain()
            ' A fresh data folder means only the frames extracted in this run can reach the list.
            SetDataPath(main, NewFolder("video"))
            Dim video As String = Path.Combine(Work, "video.mp4")
            ' ffmpeg's lavfi testsrc source writes a real 2-second clip at 25 frames a second for
            ' the load to extract.
            Process.Start("ffmpeg", "-y -v error -f lavfi -i testsrc=duration=2:size=320x240:rate=25 " & video).WaitForExit()
            AnswerNextDialog(video)
            main.toolstrip_LoadVideo.PerformClick()
            Assert.Contains("frame=", main.txt_FFMPEG_output.Text)
            Assert.Equal(16, main.lst_Batch.Items.Count)
            For i As Integer = 0 To 15
                ' EndsWith accepts the item whether or not it carries a folder, and the loop still
                ' checks the zero-padded numbering in order.
                Assert.EndsWith(String.Format("frame_{0:000000}.jpg", i + 1), CStr(main.lst_Batch.Items(i)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LoadVideo_Cancel_OrAFileThatWontDelete_KeepsTheFilesAndExtractsNothing()
        Using main As frm_Main = StartMain()
            Dim folder As String = NewFolder("kept")
            Directory.CreateDirectory(folder)
            Dim kept As String = Path.Combine(folder, "frame_000001.jpg")
            ' An old frame left in the data folder makes the load warn before it deletes the
            ' folder's files.
            Frame(0, 8, 8).Save(kept)
            SetDataPath(main, folder)
            ' The file name answers the open dialog, and Cancel answers the delete warning, whose
            ' text is collected in said.
            Dim said As List(Of String) = AnswerNextDialog(kept, "Cancel")
            main.toolstrip_LoadVideo.PerformClick()
            Assert.StartsWith("You are about to delete the files in path:", Assert.Single(said))
            Assert.True(File.Exists(kept))
            Assert.Empty(main.lst_Batch.Items)

            ' An immutable file stands for one that is open elsewhere. Retry fails again and the
            ' exit is declined.
            Process.Start("chattr", "+i " & kept).WaitForExit()
            Try
                ' The chosen file is never extracted. After the open dialog, the four presses
                ' answer the boxes that follow in turn, ending with No to the exit question.
                said = AnswerNextDialog(Path.Combine(Application.StartupPath, "c64.bin"), "OK", "Retry", "OK", "No")
                main.toolstrip_LoadVideo.PerformClick()
                Assert.Equal("Are you sure you want to exit?", said.Last())
                Assert.True(main.Visible)
                ' The failed delete stops the load before ffmpeg runs, so there is no output and
                ' nothing is listed.
                Assert.Equal("", main.txt_FFMPEG_output.Text)
                Assert.Empty(main.lst_Batch.Items)
            Finally
                ' The flag is cleared in Finally so that NewFolder can still delete this folder on
                ' later runs, even when an assert above fails.
                Process.Start("chattr", "-i " & kept).WaitForExit()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SelectFrame_DrawsThePreviewsAndCountsTheChangedTiles()
        ' Tiles 0, 1 and 41 of a 40-tile-wide frame are white: the first two tiles of row 0 and
        ' the second tile of row 1, 3 * 64 pixels in all.
        Using main As frm_Main = StartWithFrames(Frame(0, 320, 200, 0, 1, 41))
            main.lst_Batch.SelectedIndex = 0
            Assert.Equal("File: frame_000001", main.lbl_Filename.Text)
            Assert.Equal(3 * 64, CountColor(main.pic_Source.Image, Color.White))
            Assert.Equal(3 * 64, CountColor(main.pic_BW.Image, Color.White))
            Assert.Equal(3 * 64, CountColor(main.pic_Final.Image, Color.White))
            ' The count equals the three white tiles, so the black remainder matched what the
            ' delta buffer held before.
            Assert.Equal("3 tiles changed", main.lbl_TilesChanged.Text)
            ' Clearing the list for the next video leaves no item selected, as this does.
            main.lst_Batch.SelectedIndex = -1
            Assert.Equal("File: frame_000001", main.lbl_Filename.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DitherMethods_ThresholdAndInvert_ChangeTheBlackAndWhitePicture()
        Using main As frm_Main = StartWithFrames(Frame(101, 320, 200))
            main.lst_Batch.SelectedIndex = 0
            ' Every one of the 320 * 200 = 64000 pixels is grey 101, so each threshold step flips
            ' the whole picture at once.
            Assert.Equal(0, CountColor(main.pic_BW.Image, Color.White))
            main.trk_Thresshold.Value = 100
            Assert.Equal(64000, CountColor(main.pic_BW.Image, Color.White))
            main.trk_Thresshold.Value = 128
            ' At threshold 128 the picture is all black, so Invert turns all 64000 pixels white.
            main.chk_Invert.Checked = True
            Assert.Equal(64000, CountColor(main.pic_BW.Image, Color.White))
            main.chk_Invert.Checked = False

            ' Grey 101 plus the matrix value scaled to 128 reaches 210 at 1 in 4, 3 in 16 and 10
            ' in 64 places.
            main.trk_Thresshold.Value = 210
            main.cmb_DitherMethod.SelectedIndex = 1
            ' One place in four reaches 210, giving 64000 / 4 = 16000 white pixels, one of them at
            ' (0, 1).
            Assert.Equal(16000, CountColor(main.pic_BW.Image, Color.White))
            Assert.Equal(Color.White.ToArgb(), CType(main.pic_BW.Image, Bitmap).GetPixel(0, 1).ToArgb())
            main.cmb_DitherMethod.SelectedIndex = 2
            ' Three in sixteen of 64000 is 12000, and ten in sixty-four at index 3 is 10000.
            Assert.Equal(12000, CountColor(main.pic_BW.Image, Color.White))
            main.cmb_DitherMethod.SelectedIndex = 3
            Assert.Equal(10000, CountColor(main.pic_BW.Image, Color.White))

            ' With the classic weights the error spreads so the white share matches the grey.
            main.trk_Thresshold.Value = 16
            main.cmb_DitherMethod.SelectedIndex = 4
            ' Grey 101 / 255 is about 0.396, so error diffusion should leave about that share of
            ' pixels white.
            Assert.InRange(CountColor(main.pic_BW.Image, Color.White) / 64000, 0.38, 0.41)
        End Using
    End Sub

    <Fact>
    Public Sub BrightnessAndContrast_AdjustTheUnadjustedFrameEachTime()
        Using main As frm_Main = StartWithFrames(Frame(101, 320, 200))
            main.lst_Batch.SelectedIndex = 0
            ' OnScroll is invoked by reflection because setting Value raises ValueChanged but not
            ' Scroll.
            Dim scroll As MethodInfo = GetType(TrackBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance)
            main.trk_Brightness.Value = 20
            For i As Integer = 1 To 2
                scroll.Invoke(main.trk_Brightness, {EventArgs.Empty})
                ' Both scrolls give 152, so the second adjustment did not stack on the first.
                Assert.Equal(152, CType(main.pic_Source.Image, Bitmap).GetPixel(5, 5).R)
            Next
            main.trk_Brightness.Value = 0
            main.trk_Contrast.Value = 200
            scroll.Invoke(main.trk_Contrast, {EventArgs.Empty})
            ' Contrast 200 turns grey 101 into 202, and that value makes every pixel of the
            ' black-and-white picture white.
            Assert.Equal(202, CType(main.pic_Source.Image, Bitmap).GetPixel(5, 5).R)
            Assert.Equal(64000, CountColor(main.pic_BW.Image, Color.White))
        End Using
    End Sub

    <Fact>
    Public Sub ScreenSize_GivesEightPixelsACharacter()
        Using main As frm_Main = StartWithFrames(Frame(0, 320, 200, 0))
            main.lst_Batch.SelectedIndex = 0
            ' Each size is a whole number of 8-pixel characters: 22x23, 40x25 and 80x25.
            Dim sizes As Size() = {New Size(176, 184), New Size(320, 200), New Size(640, 200)}
            ' The order 0, 2, 1 switches both up and down and ends on 320x200.
            For Each index As Integer In {0, 2, 1}
                main.cmb_XYsize.SelectedIndex = index
                Assert.Equal(sizes(index), main.pic_BW.Image.Size)
                Assert.Equal(sizes(index), main.pic_Final.Image.Size)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GreenAndVisualizeChanges_ColourTheFinalPicture()
        Using main As frm_Main = StartWithFrames(Frame(0, 320, 200), Frame(0, 320, 200, 0, 5))
            main.lst_Batch.SelectedIndex = 1
            main.chk_Delta.Checked = True
            ' Turning delta on also ticks the visualize box.
            Assert.True(main.chk_DeltaVisualize.Checked)
            ' Tiles 0 and 5 turn blank: they are drawn on red.
            main.lst_Batch.SelectedIndex = 0
            ' Going back to the blank first frame changes two tiles, 2 * 64 = 128 pixels, and they
            ' are drawn red.
            Assert.Equal(128, CountColor(main.pic_Final.Image, Color.Red))
            main.lst_Batch.SelectedIndex = 1
            ' Returning to the second frame changes the same two tiles back, and they are now
            ' drawn yellow with no red left.
            Assert.Equal(128, CountColor(main.pic_Final.Image, Color.Yellow))
            Assert.Equal(0, CountColor(main.pic_Final.Image, Color.Red))

            main.chk_Delta.Checked = False
            main.chk_Green.Checked = True
            Assert.Equal(128, CountColor(main.pic_Final.Image, Color.LawnGreen))
            ' The codebook count, 128 * 64, equals 128 whole 8x8 glyphs coloured green.
            Assert.Equal(128 * 64, CountColor(main.pic_Codebook.Image, Color.LawnGreen))
        End Using
    End Sub

    <Fact>
    Public Sub Browse_Loads2K4KAnd8KCharsets()
        Using main As frm_Main = StartMain()
            For Each size As Integer In {2048, 4096, 8192}
                Dim rom(size - 1) As Byte
                For i As Integer = 0 To size - 1
                    ' Each size gets bytes from the same formula, and the slot-by-slot check
                    ' compares every shown pixel with the file just loaded.
                    rom(i) = CByte((i * 7 + i \ 256) Mod 256)
                Next
                Dim file As String = Path.Combine(Work, "charset" & size & ".bin")
                IO.File.WriteAllBytes(file, rom)
                AnswerNextDialog(file)
                main.btn_BrowseForBIN.PerformClick()
                Assert.Equal("charset" & size & ".bin", main.txt_LoadedCharset.Text)

                Dim shown As Bitmap = main.pic_Codebook.Image
                For slot As Integer = 0 To 255
                    For row As Integer = 0 To 7
                        ' A 2K file fills slots 128 to 255 with the inverse of slots 0 to 127.
                        Dim bits As Integer = rom(slot * 8 + row)
                        If size = 2048 And slot >= 128 Then bits = 255 - rom((slot - 128) * 8 + row)
                        For x As Integer = 0 To 7
                            Dim expected As Color = If((bits And (128 >> x)) > 0, Color.White, Color.Black)
                            ' Slot s is drawn in cell column s Mod 16 and cell row s \ 16; for
                            ' example slot 17, row 2, bit 3 lands at (9 + 3, 9 + 2).
                            Assert.Equal(expected.ToArgb(), shown.GetPixel((slot Mod 16) * 9 + x, (slot \ 16) * 9 + row).ToArgb())
                        Next
                    Next
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Browse_RefusesOtherSizes_AndKeepsTheCodebook()
        Using main As frm_Main = StartMain()
            Dim before As Bitmap = main.pic_Codebook.Image
            Dim file As String = Path.Combine(Work, "charset1000.bin")
            ' 1000 bytes is none of 2048, 4096 or 8192.
            IO.File.WriteAllBytes(file, Enumerable.Repeat(CByte(&H3C), 1000).ToArray())
            Dim said As List(Of String) = AnswerNextDialog(file, "OK")
            main.btn_BrowseForBIN.PerformClick()
            ' Assert.Single also proves that this was the only box shown.
            Assert.Equal("sorry, BIN format not suported (must be exactly 2K, 4K or 8K)", Assert.Single(said))
            Dim shown As Bitmap = main.pic_Codebook.Image
            For y As Integer = 0 To before.Height - 1
                For x As Integer = 0 To before.Width - 1
                    Assert.Equal(before.GetPixel(x, y).ToArgb(), shown.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SaveDAT_WritesFullAndDeltaFrames()
        Dim frames As Bitmap() = {Frame(0, 320, 200), Frame(0, 320, 200, 0, 300), Frame(0, 320, 200, 0, 300)}
        Dim header As Byte() = {&H50, &H45, &H54, &H53, &H43, &H49, &H49, &H56, &H49, &H44, &H45, &H4F, 1, 0, 3, 40, 25, 0, 0, 0, 0, 0}
        Using main As frm_Main = StartWithFrames(frames)
            Dim full As String = Path.Combine(Work, "full.dat")
            ' Deleting first means the bytes read back come from this save.
            IO.File.Delete(full)
            AnswerNextDialog(full)
            main.Toolstrip_PETSCII_videonoaudio.PerformClick()
            Dim saved As Byte() = IO.File.ReadAllBytes(full)
            ' The file is a 22-byte header plus three full frames, each one lead byte and 40 * 25
            ' = 1000 tile codes.
            Assert.Equal(22 + 3 * 1001, saved.Length)
            Assert.Equal(header, saved.Take(22).ToArray())
            Assert.Equal(New Byte() {0, 0, 0}, {saved(22), saved(22 + 1001), saved(22 + 2002)})
            ' In the second frame, tiles 0 and 300 (at offsets +1 and +301) are code 128, and tile
            ' 1 is 0.
            Assert.Equal(New Byte() {128, 0, 128}, {saved(22 + 1001 + 1), saved(22 + 1001 + 2), saved(22 + 1001 + 1 + 300)})

            Dim delta As String = Path.Combine(Work, "delta.dat")
            IO.File.Delete(delta)
            ' With delta on, the first frame is still written whole, which is why the check below
            ' skips its 1001 bytes.
            main.chk_Delta.Checked = True
            AnswerNextDialog(delta)
            main.Toolstrip_PETSCII_videonoaudio.PerformClick()
            saved = IO.File.ReadAllBytes(delta)
            Assert.Equal(header, saved.Take(22).ToArray())
            ' Tiles 0 and 300 change, with a filler pair after 255 unchanged tiles; the unchanged
            ' third frame rewrites tile 0.
            Assert.Equal(New Byte() {&H80, 0, 128, 255, 0, 45, 128, 0, 252, &H80, 0, 128, 0, 255}, saved.Skip(22 + 1001).ToArray())
        End Using
    End Sub

End Class
