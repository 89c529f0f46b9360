''' <summary>
''' A titled progress window: Init sets the title and the range, and each Value call moves and
''' repaints the bar.
''' </summary>
Public Class frm_ProgressBar

    Public Sub Init(title As String, min As Integer, max As Integer)
        Me.Text = title
        ProgressBar1.Minimum = min
        ProgressBar1.Maximum = max
    End Sub

    Public Sub Value(i As Integer)
        ProgressBar1.Value = i
        ProgressBar1.Refresh()
    End Sub

End Class
