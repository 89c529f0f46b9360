<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pic_BW = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lst_Batch = New System.Windows.Forms.ListBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.trk_Brightness = New System.Windows.Forms.TrackBar()
        Me.trk_Contrast = New System.Windows.Forms.TrackBar()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmb_XYsize = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_Filename = New System.Windows.Forms.Label()
        Me.pic_Source = New System.Windows.Forms.PictureBox()
        Me.txt_FFMPEG_output = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chk_Invert = New System.Windows.Forms.CheckBox()
        Me.cmb_DitherMethod = New System.Windows.Forms.ComboBox()
        Me.trk_Thresshold = New System.Windows.Forms.TrackBar()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.pic_Codebook = New System.Windows.Forms.PictureBox()
        Me.gpb_PETSCII = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.lbl_TilesChanged = New System.Windows.Forms.Label()
        Me.chk_CompDelay = New System.Windows.Forms.CheckBox()
        Me.chk_Delta = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txt_LoadedCharset = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForBIN = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chk_DeltaVisualize = New System.Windows.Forms.CheckBox()
        Me.chk_Green = New System.Windows.Forms.CheckBox()
        Me.pic_Final = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mne_Menu = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolstrip_LoadVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Toolstrip_PETSCII_videonoaudio = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolstrip_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.pic_BW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.trk_Brightness, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trk_Contrast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Source, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.trk_Thresshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Codebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpb_PETSCII.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.pic_Final, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pic_BW
        '
        Me.pic_BW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic_BW.Location = New System.Drawing.Point(6, 20)
        Me.pic_BW.Name = "pic_BW"
        Me.pic_BW.Size = New System.Drawing.Size(320, 200)
        Me.pic_BW.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_BW.TabIndex = 3
        Me.pic_BW.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lst_Batch)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.lbl_Filename)
        Me.GroupBox1.Controls.Add(Me.pic_Source)
        Me.GroupBox1.Location = New System.Drawing.Point(1, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(332, 553)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source"
        '
        'lst_Batch
        '
        Me.lst_Batch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lst_Batch.FormattingEnabled = True
        Me.lst_Batch.Location = New System.Drawing.Point(6, 373)
        Me.lst_Batch.Name = "lst_Batch"
        Me.lst_Batch.Size = New System.Drawing.Size(320, 173)
        Me.lst_Batch.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.trk_Brightness)
        Me.GroupBox6.Controls.Add(Me.trk_Contrast)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Controls.Add(Me.cmb_XYsize)
        Me.GroupBox6.Controls.Add(Me.Label5)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 240)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(320, 125)
        Me.GroupBox6.TabIndex = 42
        Me.GroupBox6.TabStop = False
        '
        'trk_Brightness
        '
        Me.trk_Brightness.Location = New System.Drawing.Point(73, 73)
        Me.trk_Brightness.Maximum = 100
        Me.trk_Brightness.Minimum = -100
        Me.trk_Brightness.Name = "trk_Brightness"
        Me.trk_Brightness.Size = New System.Drawing.Size(240, 45)
        Me.trk_Brightness.TabIndex = 42
        Me.trk_Brightness.TickFrequency = 20
        Me.trk_Brightness.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'trk_Contrast
        '
        Me.trk_Contrast.Location = New System.Drawing.Point(73, 38)
        Me.trk_Contrast.Maximum = 200
        Me.trk_Contrast.Name = "trk_Contrast"
        Me.trk_Contrast.Size = New System.Drawing.Size(241, 45)
        Me.trk_Contrast.TabIndex = 43
        Me.trk_Contrast.TickFrequency = 20
        Me.trk_Contrast.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.trk_Contrast.Value = 128
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 82)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "Brightness"
        '
        'cmb_XYsize
        '
        Me.cmb_XYsize.FormattingEnabled = True
        Me.cmb_XYsize.Items.AddRange(New Object() {"22x23 (VIC20)", "40x25 (C64, PET)", "80x25 (PET 80XX)"})
        Me.cmb_XYsize.Location = New System.Drawing.Point(73, 11)
        Me.cmb_XYsize.Name = "cmb_XYsize"
        Me.cmb_XYsize.Size = New System.Drawing.Size(240, 21)
        Me.cmb_XYsize.TabIndex = 47
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Contrast"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Screen size"
        '
        'lbl_Filename
        '
        Me.lbl_Filename.AutoSize = True
        Me.lbl_Filename.Location = New System.Drawing.Point(6, 221)
        Me.lbl_Filename.Name = "lbl_Filename"
        Me.lbl_Filename.Size = New System.Drawing.Size(47, 13)
        Me.lbl_Filename.TabIndex = 39
        Me.lbl_Filename.Text = "File: n.a."
        '
        'pic_Source
        '
        Me.pic_Source.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic_Source.Location = New System.Drawing.Point(6, 18)
        Me.pic_Source.Name = "pic_Source"
        Me.pic_Source.Size = New System.Drawing.Size(320, 200)
        Me.pic_Source.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Source.TabIndex = 1
        Me.pic_Source.TabStop = False
        '
        'txt_FFMPEG_output
        '
        Me.txt_FFMPEG_output.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txt_FFMPEG_output.Location = New System.Drawing.Point(6, 374)
        Me.txt_FFMPEG_output.Multiline = True
        Me.txt_FFMPEG_output.Name = "txt_FFMPEG_output"
        Me.txt_FFMPEG_output.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txt_FFMPEG_output.Size = New System.Drawing.Size(320, 173)
        Me.txt_FFMPEG_output.TabIndex = 43
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt_FFMPEG_output)
        Me.GroupBox2.Controls.Add(Me.GroupBox5)
        Me.GroupBox2.Controls.Add(Me.pic_BW)
        Me.GroupBox2.Location = New System.Drawing.Point(339, 26)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(333, 554)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "B/W (HIRES)"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.chk_Invert)
        Me.GroupBox5.Controls.Add(Me.cmb_DitherMethod)
        Me.GroupBox5.Controls.Add(Me.trk_Thresshold)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 241)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(321, 125)
        Me.GroupBox5.TabIndex = 34
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Image conversion control"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 82)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 13)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "Thresshold"
        '
        'chk_Invert
        '
        Me.chk_Invert.AutoSize = True
        Me.chk_Invert.Location = New System.Drawing.Point(9, 21)
        Me.chk_Invert.Name = "chk_Invert"
        Me.chk_Invert.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chk_Invert.Size = New System.Drawing.Size(53, 17)
        Me.chk_Invert.TabIndex = 39
        Me.chk_Invert.Text = "Invert"
        Me.chk_Invert.UseVisualStyleBackColor = True
        '
        'cmb_DitherMethod
        '
        Me.cmb_DitherMethod.FormattingEnabled = True
        Me.cmb_DitherMethod.Items.AddRange(New Object() {"No dithering", "Bayer ordered 2x2", "Bayer ordered 4x4", "Bayer ordered 8x8", "Floyd and steinberg"})
        Me.cmb_DitherMethod.Location = New System.Drawing.Point(68, 21)
        Me.cmb_DitherMethod.Name = "cmb_DitherMethod"
        Me.cmb_DitherMethod.Size = New System.Drawing.Size(247, 21)
        Me.cmb_DitherMethod.TabIndex = 38
        '
        'trk_Thresshold
        '
        Me.trk_Thresshold.Location = New System.Drawing.Point(67, 73)
        Me.trk_Thresshold.Maximum = 255
        Me.trk_Thresshold.Name = "trk_Thresshold"
        Me.trk_Thresshold.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.trk_Thresshold.Size = New System.Drawing.Size(248, 45)
        Me.trk_Thresshold.TabIndex = 13
        Me.trk_Thresshold.TickFrequency = 20
        Me.trk_Thresshold.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.trk_Thresshold.Value = 128
        '
        'pic_Codebook
        '
        Me.pic_Codebook.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic_Codebook.Location = New System.Drawing.Point(6, 68)
        Me.pic_Codebook.Name = "pic_Codebook"
        Me.pic_Codebook.Size = New System.Drawing.Size(144, 144)
        Me.pic_Codebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic_Codebook.TabIndex = 30
        Me.pic_Codebook.TabStop = False
        '
        'gpb_PETSCII
        '
        Me.gpb_PETSCII.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpb_PETSCII.Controls.Add(Me.GroupBox9)
        Me.gpb_PETSCII.Controls.Add(Me.GroupBox8)
        Me.gpb_PETSCII.Controls.Add(Me.GroupBox7)
        Me.gpb_PETSCII.Controls.Add(Me.GroupBox4)
        Me.gpb_PETSCII.Controls.Add(Me.GroupBox3)
        Me.gpb_PETSCII.Controls.Add(Me.pic_Final)
        Me.gpb_PETSCII.Location = New System.Drawing.Point(678, 27)
        Me.gpb_PETSCII.Name = "gpb_PETSCII"
        Me.gpb_PETSCII.Size = New System.Drawing.Size(331, 553)
        Me.gpb_PETSCII.TabIndex = 31
        Me.gpb_PETSCII.TabStop = False
        Me.gpb_PETSCII.Text = "Final"
        '
        'GroupBox9
        '
        Me.GroupBox9.Location = New System.Drawing.Point(169, 414)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(162, 48)
        Me.GroupBox9.TabIndex = 43
        Me.GroupBox9.TabStop = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label2)
        Me.GroupBox8.Location = New System.Drawing.Point(3, 468)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(328, 79)
        Me.GroupBox8.TabIndex = 42
        Me.GroupBox8.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(44, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(246, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Developed by Jan Calrifen (2018)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lbl_TilesChanged)
        Me.GroupBox7.Controls.Add(Me.chk_CompDelay)
        Me.GroupBox7.Controls.Add(Me.chk_Delta)
        Me.GroupBox7.Location = New System.Drawing.Point(169, 241)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(163, 94)
        Me.GroupBox7.TabIndex = 41
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Compression"
        '
        'lbl_TilesChanged
        '
        Me.lbl_TilesChanged.AutoSize = True
        Me.lbl_TilesChanged.Location = New System.Drawing.Point(73, 20)
        Me.lbl_TilesChanged.Name = "lbl_TilesChanged"
        Me.lbl_TilesChanged.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_TilesChanged.Size = New System.Drawing.Size(82, 13)
        Me.lbl_TilesChanged.TabIndex = 39
        Me.lbl_TilesChanged.Text = "... tiles changed"
        '
        'chk_CompDelay
        '
        Me.chk_CompDelay.AutoSize = True
        Me.chk_CompDelay.Location = New System.Drawing.Point(33, 65)
        Me.chk_CompDelay.Name = "chk_CompDelay"
        Me.chk_CompDelay.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chk_CompDelay.Size = New System.Drawing.Size(124, 17)
        Me.chk_CompDelay.TabIndex = 49
        Me.chk_CompDelay.Text = "Compensation_delay"
        Me.chk_CompDelay.UseVisualStyleBackColor = True
        '
        'chk_Delta
        '
        Me.chk_Delta.AutoSize = True
        Me.chk_Delta.Location = New System.Drawing.Point(77, 42)
        Me.chk_Delta.Name = "chk_Delta"
        Me.chk_Delta.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chk_Delta.Size = New System.Drawing.Size(80, 17)
        Me.chk_Delta.TabIndex = 40
        Me.chk_Delta.Text = "Delta mode"
        Me.chk_Delta.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.pic_Codebook)
        Me.GroupBox4.Controls.Add(Me.txt_LoadedCharset)
        Me.GroupBox4.Controls.Add(Me.btn_BrowseForBIN)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 241)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(160, 222)
        Me.GroupBox4.TabIndex = 40
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Charset (codebook)"
        '
        'txt_LoadedCharset
        '
        Me.txt_LoadedCharset.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_LoadedCharset.Location = New System.Drawing.Point(3, 16)
        Me.txt_LoadedCharset.Name = "txt_LoadedCharset"
        Me.txt_LoadedCharset.ReadOnly = True
        Me.txt_LoadedCharset.Size = New System.Drawing.Size(151, 20)
        Me.txt_LoadedCharset.TabIndex = 43
        Me.txt_LoadedCharset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_BrowseForBIN
        '
        Me.btn_BrowseForBIN.Location = New System.Drawing.Point(3, 42)
        Me.btn_BrowseForBIN.Name = "btn_BrowseForBIN"
        Me.btn_BrowseForBIN.Size = New System.Drawing.Size(151, 20)
        Me.btn_BrowseForBIN.TabIndex = 46
        Me.btn_BrowseForBIN.Text = "Browse"
        Me.btn_BrowseForBIN.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chk_DeltaVisualize)
        Me.GroupBox3.Controls.Add(Me.chk_Green)
        Me.GroupBox3.Location = New System.Drawing.Point(169, 341)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(162, 67)
        Me.GroupBox3.TabIndex = 33
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Preview visualisation"
        '
        'chk_DeltaVisualize
        '
        Me.chk_DeltaVisualize.AutoSize = True
        Me.chk_DeltaVisualize.Location = New System.Drawing.Point(45, 43)
        Me.chk_DeltaVisualize.Name = "chk_DeltaVisualize"
        Me.chk_DeltaVisualize.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chk_DeltaVisualize.Size = New System.Drawing.Size(111, 17)
        Me.chk_DeltaVisualize.TabIndex = 48
        Me.chk_DeltaVisualize.Text = "Visualize changes"
        Me.chk_DeltaVisualize.UseVisualStyleBackColor = True
        '
        'chk_Green
        '
        Me.chk_Green.AutoSize = True
        Me.chk_Green.Location = New System.Drawing.Point(62, 20)
        Me.chk_Green.Name = "chk_Green"
        Me.chk_Green.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chk_Green.Size = New System.Drawing.Size(94, 17)
        Me.chk_Green.TabIndex = 42
        Me.chk_Green.Text = "Show in green"
        Me.chk_Green.UseVisualStyleBackColor = True
        '
        'pic_Final
        '
        Me.pic_Final.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic_Final.Location = New System.Drawing.Point(6, 18)
        Me.pic_Final.Name = "pic_Final"
        Me.pic_Final.Size = New System.Drawing.Size(320, 200)
        Me.pic_Final.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Final.TabIndex = 33
        Me.pic_Final.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mne_Menu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1021, 24)
        Me.MenuStrip1.TabIndex = 32
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mne_Menu
        '
        Me.mne_Menu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolstrip_LoadVideo, Me.Separator1, Me.Toolstrip_PETSCII_videonoaudio, Me.Separator3, Me.toolstrip_Exit})
        Me.mne_Menu.Name = "mne_Menu"
        Me.mne_Menu.Size = New System.Drawing.Size(37, 20)
        Me.mne_Menu.Text = "File"
        '
        'toolstrip_LoadVideo
        '
        Me.toolstrip_LoadVideo.Name = "toolstrip_LoadVideo"
        Me.toolstrip_LoadVideo.Size = New System.Drawing.Size(209, 22)
        Me.toolstrip_LoadVideo.Text = "Load ""Source"" video"
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        Me.Separator1.Size = New System.Drawing.Size(206, 6)
        '
        'Toolstrip_PETSCII_videonoaudio
        '
        Me.Toolstrip_PETSCII_videonoaudio.Name = "Toolstrip_PETSCII_videonoaudio"
        Me.Toolstrip_PETSCII_videonoaudio.Size = New System.Drawing.Size(209, 22)
        Me.Toolstrip_PETSCII_videonoaudio.Text = "Save PETSCII ""video"".DAT"
        '
        'Separator3
        '
        Me.Separator3.Name = "Separator3"
        Me.Separator3.Size = New System.Drawing.Size(206, 6)
        '
        'toolstrip_Exit
        '
        Me.toolstrip_Exit.Name = "toolstrip_Exit"
        Me.toolstrip_Exit.Size = New System.Drawing.Size(209, 22)
        Me.toolstrip_Exit.Text = "Exit"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        '
        'frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1021, 586)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.gpb_PETSCII)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(696, 596)
        Me.Name = "frm_Main"
        Me.Text = "CBM PETSCII video converter"
        CType(Me.pic_BW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.trk_Brightness, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trk_Contrast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Source, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.trk_Thresshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Codebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpb_PETSCII.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.pic_Final, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pic_BW As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents trk_Thresshold As System.Windows.Forms.TrackBar
    Friend WithEvents pic_Codebook As System.Windows.Forms.PictureBox
    Friend WithEvents gpb_PETSCII As System.Windows.Forms.GroupBox
    Friend WithEvents pic_Final As System.Windows.Forms.PictureBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mne_Menu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolstrip_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmb_DitherMethod As System.Windows.Forms.ComboBox
    Friend WithEvents pic_Source As System.Windows.Forms.PictureBox
    Friend WithEvents lst_Batch As System.Windows.Forms.ListBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents chk_Invert As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Delta As System.Windows.Forms.CheckBox
    Friend WithEvents Separator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lbl_Filename As System.Windows.Forms.Label
    Friend WithEvents lbl_TilesChanged As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents trk_Brightness As System.Windows.Forms.TrackBar
    Friend WithEvents trk_Contrast As System.Windows.Forms.TrackBar
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chk_Green As System.Windows.Forms.CheckBox
    Friend WithEvents txt_LoadedCharset As System.Windows.Forms.TextBox
    Friend WithEvents btn_BrowseForBIN As System.Windows.Forms.Button
    Friend WithEvents cmb_XYsize As System.Windows.Forms.ComboBox
    Friend WithEvents chk_DeltaVisualize As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chk_CompDelay As System.Windows.Forms.CheckBox
    Friend WithEvents txt_FFMPEG_output As System.Windows.Forms.TextBox
    Friend WithEvents toolstrip_LoadVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Toolstrip_PETSCII_videonoaudio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
