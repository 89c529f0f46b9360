' Converts video frames into character-cell pictures built from a loaded charset, with previews
' and a compressed data file as output. A video is split by an external ffmpeg process into
' numbered JPEG frames in a data folder, and their names fill the batch list. Selecting a frame
' loads it and applies brightness and contrast, then UpdateAll runs resize, black-and-white
' conversion, tile generation, compression and preview. Grid size, colours and the two helper
' objects are shared form fields, so most control changes simply rerun UpdateAll. Saving passes
' every listed frame through the same chain and writes each result to one file.
Imports System.IO 'For reading files


Public Class frm_Main


    ''' <summary>
    ''' dataPath is reset to this default before each video load. Every frame path is rebuilt as
    ''' dataPath &amp; "\" &amp; a listed name.
    ''' </summary>
    Dim temp_dataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\CBM_image_converter\data"
    Dim dataPath As String = temp_dataPath


    ' Source video
    Dim dataFileVideo As String = "\frame_%06d.jpg"

    ''' <summary>
    ''' Holds the last loaded video's name without extension and is used as the default save name.
    ''' Before any video is loaded it is empty, so the suggested name is just ".dat".
    ''' </summary>
    Dim sourcefilename As String = ""

    ''' <summary>
    ''' Unadjusted copy of the current frame. Brightness and contrast are always applied to it
    ''' rather than to the adjusted picture, so repeated slider moves do not compound.
    ''' </summary>
    Dim SourceImage As Bitmap
    ''' <summary>
    ''' Pixel size is kept at the character grid times 8, as recomputed in
    ''' cmb_XYsize_SelectedIndexChanged; 40x25 cells give 320x200.
    ''' </summary>
    Dim OutputSizeX As Integer = 320
    Dim OutputSizeY As Integer = 200
    Dim CBMsizeX As Integer = 40
    Dim CBMsizeY As Integer = 25
    Dim clsImgConversion As New cls_ImageConversion
    ''' <summary>
    ''' The compression object carries state between calls: UpdateAll loads tiles into it and
    ''' compresses them, and the save routine then writes from it and updates its delta buffer.
    ''' </summary>
    Dim clsImgCompression As New cls_ImageCompression

    ''' <summary>
    ''' These colours only affect how the codebook and preview are drawn, not the conversion itself.
    ''' </summary>
    Dim pixelcolor As Color = Color.White
    Dim backgroundcolor As Color = Color.Black

    Private Sub frm_Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        'Set some output parameters
        cmb_DitherMethod.SelectedIndex = 0
        ' Index 1 selects the 40x25 grid. Changing the index raises the size handler, whose
        ' UpdateAll returns at once because no picture is loaded yet.
        cmb_XYsize.SelectedIndex = 1

        ' Delta options start off, and the two dependent boxes stay disabled until chk_Delta is
        ' checked.
        chk_Delta.Checked = False
        chk_CompDelay.Enabled = False
        chk_CompDelay.Checked = False
        chk_DeltaVisualize.Checked = False
        chk_DeltaVisualize.Enabled = False


        chk_Green.Checked = False

        'Load data for codebooks 
        clsImgCompression.LoadCodeBookFromFile(Application.StartupPath & "\c64.bin")

        'Show early images
        pic_Codebook.Image = clsImgCompression.Codebook_show(pixelcolor, backgroundcolor)
        pic_Codebook.Refresh()
        ' c64.bin is loaded from beside the executable, so the codebook preview exists before any
        ' picture does.
        txt_LoadedCharset.Text = "C64.bin"

        Application.DoEvents()

    End Sub

    Private Sub frm_Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Me.Close elsewhere also passes through this prompt. Any answer other than Yes cancels
        ' the close and skips saving settings.
        If MessageBox.Show("Are you sure you want to exit?", "Exit program?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            My.Settings.Save()
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub cmb_XYsize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_XYsize.SelectedIndexChanged
        ' Each preset sets columns and rows. For example, case 0 gives 22x23 cells, which is
        ' 176x184 pixels, and Case Else also covers an index of -1.
        Select Case cmb_XYsize.SelectedIndex

            Case 0
                CBMsizeX = 22
                CBMsizeY = 23
            Case 1
                CBMsizeX = 40
                CBMsizeY = 25
            Case 2
                CBMsizeX = 80
                CBMsizeY = 25

            Case 3
                CBMsizeX = 24
                CBMsizeY = 20
            Case 4
                CBMsizeX = 18
                CBMsizeY = 14

            Case Else
                CBMsizeX = 40
                CBMsizeY = 25

        End Select

        ' For example, 80x25 cells give 640x200 pixels.
        OutputSizeX = CBMsizeX * 8
        OutputSizeY = CBMsizeY * 8

        ' Frames already extracted keep their old size and are rescaled by ResizeHighQualityTo.
        ' New extractions use the new size.
        UpdateAll()


    End Sub

    Private Sub lst_Batch_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lst_Batch.SelectedIndexChanged
        'Every time the user selects another bitmap, this event will be excuted. This will create the preview
        ' Clearing the list fires this too, with no item selected.
        If lst_Batch.SelectedItem Is Nothing Then Exit Sub
        ' True makes Load_image update the delta buffer after the preview is rebuilt.
        Load_image(dataPath & "\" & lst_Batch.SelectedItem, True)
    End Sub

    Private Sub Load_image(fpath As String, update_deltabuffer As Boolean)


        lbl_Filename.Text = "File: " & Path.GetFileNameWithoutExtension(fpath)

        Dim fnew As New System.IO.FileStream(fpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        ' A copy, because a bitmap read from a stream needs that stream open as long as it is used.
        SourceImage = New Bitmap(System.Drawing.Bitmap.FromStream(fnew))
        fnew.Close()

        ' UpdateAll reads pic_Source.Image, so the adjusted picture must be in place before
        ' UpdateAll is called.
        pic_Source.Image = clsImgConversion.ChangeBrightnessContrast(SourceImage, trk_Brightness.Value, trk_Contrast.Value)
        pic_Source.Refresh()


        UpdateAll()
        ' The buffer is updated after UpdateAll so that it takes the newly compressed frame. The
        ' batch save passes False and updates it itself after writing each frame.
        If update_deltabuffer = True Then
            lbl_TilesChanged.Text = clsImgCompression.Update_DeltaBuffer()
        End If

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Dither method, threshold, invert and delta visualisation all need only a rerun of the
    ''' pipeline.
    ''' </summary>
    Private Sub cmb_DitherMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_DitherMethod.SelectedIndexChanged, trk_Thresshold.ValueChanged, chk_Invert.CheckedChanged, chk_DeltaVisualize.CheckedChanged
        UpdateAll()
    End Sub

    Private Sub contrast_and_brightness(sender As Object, e As EventArgs) Handles trk_Brightness.Scroll, trk_Contrast.Scroll

        ' Before the first image, SourceImage is Nothing, so nothing is adjusted.
        If pic_Source.Image Is Nothing Then Exit Sub

        pic_Source.Image = clsImgConversion.ChangeBrightnessContrast(SourceImage, trk_Brightness.Value, trk_Contrast.Value)
        UpdateAll()

    End Sub

    Private Sub chk_Delta_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Delta.CheckedChanged
        ' Turning delta on checks and enables both options, and turning it off clears and disables
        ' them. chk_CompDelay is only read in the save routine's delta branch.
        If chk_Delta.Checked = False Then
            chk_DeltaVisualize.Checked = False
            chk_DeltaVisualize.Enabled = False
            chk_CompDelay.Checked = False
            chk_CompDelay.Enabled = False
        Else
            chk_DeltaVisualize.Checked = True
            chk_DeltaVisualize.Enabled = True
            chk_CompDelay.Checked = True
            chk_CompDelay.Enabled = True
        End If

    End Sub

    Private Sub chk_Green_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Green.CheckedChanged
        If chk_Green.Checked = True Then
            pixelcolor = Color.LawnGreen
        Else
            pixelcolor = Color.White
        End If

        UpdateAll()
    End Sub


    Private Sub UpdateAll()

        If pic_Source.Image Is Nothing Then Exit Sub
        ' The pipeline works on a copy so that pic_Source keeps the adjusted picture.
        Dim tempbitmap As Bitmap = New Bitmap(pic_Source.Image)

        ' Index 0 is a plain threshold, 1 to 3 pass 0, 1 and 2 to ToBW_Bayer, and 4 is
        ' Floyd-Steinberg. Any other index leaves pic_BW unchanged.
        Select Case cmb_DitherMethod.SelectedIndex
            Case 0
                pic_BW.Image = clsImgConversion.ToBW_nodither(clsImgConversion.ResizeHighQualityTo(tempbitmap, OutputSizeX, OutputSizeY), trk_Thresshold.Value, chk_Invert.Checked)
            Case 1
                pic_BW.Image = clsImgConversion.ToBW_Bayer(clsImgConversion.ResizeHighQualityTo(tempbitmap, OutputSizeX, OutputSizeY), 0, trk_Thresshold.Value, chk_Invert.Checked)
            Case 2
                pic_BW.Image = clsImgConversion.ToBW_Bayer(clsImgConversion.ResizeHighQualityTo(tempbitmap, OutputSizeX, OutputSizeY), 1, trk_Thresshold.Value, chk_Invert.Checked)
            Case 3
                pic_BW.Image = clsImgConversion.ToBW_Bayer(clsImgConversion.ResizeHighQualityTo(tempbitmap, OutputSizeX, OutputSizeY), 2, trk_Thresshold.Value, chk_Invert.Checked)
            Case 4
                pic_BW.Image = clsImgConversion.ToBW_floydSteinberg(clsImgConversion.ResizeHighQualityTo(tempbitmap, OutputSizeX, OutputSizeY), trk_Thresshold.Value, chk_Invert.Checked)
        End Select

        pic_BW.Refresh()


        ' The 8 and 8 match the 8-pixel cells used to derive OutputSizeX and OutputSizeY.
        clsImgCompression.ImageRAW_generate(pic_BW.Image, 8, 8)


        pic_Codebook.Image = clsImgCompression.Codebook_show(pixelcolor, backgroundcolor)
        pic_Codebook.Refresh()

        ' Compression must follow ImageRAW_generate, since it works on the tiles that call
        ' produced. The preview then needs both the pixel and cell sizes.
        clsImgCompression.CompressImage()
        pic_Final.Image = clsImgCompression.ShowPreview(OutputSizeX, OutputSizeY, CBMsizeX, CBMsizeY, pixelcolor, backgroundcolor, chk_DeltaVisualize.Checked)

        pic_Final.Refresh()


    End Sub

    Private Sub toolstrip_Exit_Click(sender As Object, e As EventArgs) Handles toolstrip_Exit.Click
        Me.Close()
    End Sub

    Private Sub Save_PETSCII_video_DAT(sender As Object, e As EventArgs) Handles Toolstrip_PETSCII_videonoaudio.Click
        Dim procvis As New frm_ProgressBar
        Dim firstblock As Boolean = True

        SaveFileDialog.Title = "Save a batch of final images to a compressed data file"
        SaveFileDialog.FileName = sourcefilename & ".dat"
        SaveFileDialog.ValidateNames = False
        SaveFileDialog.Filter = "Data files (*.DAT)|*.DAT|All files (*.*)|*.*"
        If SaveFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Dim seqend As Integer
        ' Every listed frame is processed, not just the selected one. An empty list gives -1, so
        ' the loop is skipped after the file dialog has already run.
        seqend = lst_Batch.Items.Count - 1
        procvis.Init("Processing frames", 0, seqend)
        procvis.Show()

        'Cycle through all the selected files
        For i As Integer = 0 To seqend
            ' False here because the delta buffer is updated below, after the frame is written.
            Load_image(dataPath & "\" & lst_Batch.Items(i), False)
            procvis.Value(i)

            'Do the compression
            If chk_Delta.Checked = False Or i = 0 Then
                clsImgCompression.SaveCompressedImage(firstblock, CBMsizeX, CBMsizeY, SaveFileDialog.FileName)
                firstblock = False
            Else
                clsImgCompression.SaveDeltaCompressedImage(SaveFileDialog.FileName, chk_CompDelay.Checked)
            End If

            ' After each write, the buffer takes this frame, so the next delta is computed against
            ' it.
            lbl_TilesChanged.Text = clsImgCompression.Update_DeltaBuffer()

        Next

        procvis.Dispose()

    End Sub


    Private Sub Show_filenames_in_selected_folder()
        'Loop through bitmap files and find out filenames. Save them into the listbox 
        Try
            ' Only .jpg files at the top of the folder are listed. The six-digit zero-padded frame
            ' names make sorted order match frame order.
            Dim lstFiles() As String = IO.Directory.GetFiles(dataPath, "*.jpg")
            Array.Sort(lstFiles)
            Dim newFile As String
            lst_Batch.Items.Clear()
            For Each CurFile As String In lstFiles
                ' Removing the folder and separator leaves only the file name, which callers join
                ' back onto dataPath.
                newFile = Replace(CurFile, dataPath, "")
                newFile = Replace(newFile, "\", "")
                lst_Batch.Items.Add(newFile)
            Next
        Catch ex As Exception
            ' Any failure, such as a missing folder, shows a generic message, and the list may be
            ' left partly filled.
            MsgBox("Ehhhmmm, something went wrong...")
        End Try

    End Sub

    Private Sub toolstrip_LoadVideo_Click(sender As Object, e As EventArgs) Handles toolstrip_LoadVideo.Click

        'Creating an instance of the process to load ffmpeg
        Dim SplitVideo As New Process

        ' Frames always go to the default folder, whatever dataPath held before.
        dataPath = temp_dataPath

        OpenFileDialog.Filter = "All files (*.*)|*.*"
        If OpenFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        sourcefilename = Path.GetFileNameWithoutExtension(OpenFileDialog.FileName)

        If Directory.Exists(dataPath) Then
            ' Try to delete all files in the data path
            ' Every file at the top of the data folder is deleted, not only earlier frames.
            If MessageBox.Show("You are about to delete the files in path:" & vbNewLine & dataPath, "Important question", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                Cursor = Cursors.Default
                Exit Sub
            End If

            ' go through the files in the temp folder and delete them
            For Each strFile In Directory.GetFiles(dataPath, "*.*", SearchOption.TopDirectoryOnly)
                Try
                    File.Delete(strFile)
                Catch
                    If MessageBox.Show("Can't delete file in temp folder, file seems to be open", "Delete error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Retry Then
                        ' retry one last time
                        Try
                            File.Delete(strFile)
                        Catch
                            MsgBox("Well that didn't help..., closing application", MsgBoxStyle.OkOnly, "Delete error")
                            ' Close goes through the exit confirmation in frm_Main_FormClosing. Declined or
                            ' not, the load stops here.
                            Me.Close()
                            Cursor = Cursors.Default
                            Exit Sub
                        End Try
                    Else
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                End Try
            Next
        Else
            System.IO.Directory.CreateDirectory(dataPath)
        End If

        ' Shell execution must be off for stderr to be redirected, and ffmpeg writes its progress
        ' and messages there.
        SplitVideo.StartInfo.UseShellExecute = False
        SplitVideo.StartInfo.RedirectStandardError = True
        SplitVideo.StartInfo.CreateNoWindow = True

        SplitVideo.StartInfo.FileName = Application.StartupPath & "\ffmpeg.exe"
        ' Frames are taken at 8 per second and scaled to the current grid times 8, so 40x25 gives
        ' -s 320x200. Both paths are quoted so that spaces survive.
        SplitVideo.StartInfo.Arguments = " -i " & """" & OpenFileDialog.FileName & """" & " -vf fps=8 -s " & CBMsizeX * 8 & "x" & CBMsizeY * 8 & " " & """" & dataPath & dataFileVideo & """" & " -hide_banner"


        txt_FFMPEG_output.Text = "Attempting frame extraction, please wait..." & vbNewLine
        txt_FFMPEG_output.Update()
        SplitVideo = Process.Start(SplitVideo.StartInfo)
        ' ReadToEnd blocks until ffmpeg closes stderr, so the frames are written before the list
        ' is rebuilt. The form does not respond meanwhile.
        txt_FFMPEG_output.Text = txt_FFMPEG_output.Text & SplitVideo.StandardError.ReadToEnd()
        txt_FFMPEG_output.Update()
        SplitVideo.Dispose()
        Show_filenames_in_selected_folder()


        Cursor = Cursors.Default

    End Sub

    Private Sub btn_BrowseForBIN_Click(sender As Object, e As EventArgs) Handles btn_BrowseForBIN.Click
        SelectCharset()
    End Sub

    Private Sub SelectCharset()

        OpenFileDialog.Title = "Load a charset from a chrset ROM image file"
        OpenFileDialog.Filter = "2KByte charset ROM file (*.bin*)|*.bin*"
        If OpenFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' The current picture is recompressed against the new charset by the UpdateAll call below.
        clsImgCompression.LoadCodeBookFromFile(OpenFileDialog.FileName)
        pic_Codebook.Image = clsImgCompression.Codebook_show(pixelcolor, backgroundcolor)
        pic_Codebook.Refresh()
        txt_LoadedCharset.Text = Path.GetFileName(OpenFileDialog.FileName)
        txt_LoadedCharset.Enabled = True

        UpdateAll()

    End Sub

End Class
