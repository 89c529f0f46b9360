Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared steps of the tests: a started frm_Main, frames in its data folder, answers to its file
''' dialogs and pixel counts.
''' </summary>
Module Helpers

    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "petscii_tests")

    ''' <summary>
    ''' The test host stands where the program looks for c64.bin and ffmpeg.exe, so both are put
    ''' beside it, as the start command puts them beside WindowsApplication1.exe.
    ''' </summary>
    Function StartMain() As frm_Main
        For Each name As String In {"c64.bin", "ffmpeg.exe"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), Path.Combine(Application.StartupPath, name), True)
        Next
        Dim main As New frm_Main
        main.Show()
        Return main
    End Function

    Sub SetDataPath(main As frm_Main, folder As String)
        For Each field As String In {"temp_dataPath", "dataPath"}
            GetType(frm_Main).GetField(field, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, folder)
        Next
    End Sub

    Function NewFolder(name As String) As String
        Dim folder As String = Path.Combine(Work, name)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(Work)
        Return folder
    End Function

    ''' <summary>Writes the frames as ffmpeg names them and lists them as a load does.</summary>
    Function StartWithFrames(ParamArray frames As Bitmap()) As frm_Main
        Dim main As frm_Main = StartMain()
        Dim folder As String = NewFolder("frames")
        Directory.CreateDirectory(folder)
        SetDataPath(main, folder)
        main.trk_Contrast.Value = 100
        For i As Integer = 0 To frames.Length - 1
            Dim name As String = String.Format("frame_{0:000000}.jpg", i + 1)
            frames(i).Save(Path.Combine(folder, name), ImageFormat.Jpeg)
            main.lst_Batch.Items.Add(name)
        Next
        Return main
    End Function

    ''' <summary>A frame of one grey level with white 8x8 tiles at the given tile numbers.</summary>
    Function Frame(grey As Integer, width As Integer, height As Integer, ParamArray whiteTiles As Integer()) As Bitmap
        Dim bmp As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.FromArgb(grey, grey, grey))
            For Each t As Integer In whiteTiles
                g.FillRectangle(Brushes.White, (t Mod (width \ 8)) * 8, (t \ (width \ 8)) * 8, 8, 8)
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Types fileName, unless it is Nothing, into the next file dialog and accepts it, then answers
    ''' each dialog after it with the button named in press, in turn. Returns what each answered
    ''' message box said, which Mono's message box keeps in msgbox_text.
    ''' </summary>
    Function AnswerNextDialog(fileName As String, ParamArray press As String()) As List(Of String)
        Dim answers As New Queue(Of String)(If(fileName Is Nothing, press, New String() {Nothing}.Concat(press)))
        Dim said As New List(Of String)
        Dim answered As Form = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms
                    If dialog.Modal And dialog.AcceptButton IsNot Nothing And dialog IsNot answered Then
                        answered = dialog
                        Dim name As String = answers.Dequeue()
                        If answers.Count = 0 Then t.Stop()
                        Dim message As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If message IsNot Nothing Then said.Add(CStr(message.GetValue(dialog)))
                        If name Is Nothing Then
                            For Each box As Control In dialog.Controls
                                If box.GetType() Is GetType(ComboBox) AndAlso CType(box, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then box.Text = fileName
                            Next
                            dialog.AcceptButton.PerformClick()
                        Else
                            dialog.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = name)?.PerformClick()
                        End If
                        Exit For
                    End If
                Next
            End Sub
        t.Start()
        Return said
    End Function

    Function CountColor(img As Image, c As Color) As Integer
        Dim bmp As New Bitmap(img)
        Dim n As Integer = 0
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).ToArgb() = c.ToArgb() Then n += 1
            Next
        Next
        Return n
    End Function

End Module
