Namespace My

    Partial Friend Class MyApplication

        ' The application framework opens this form at start.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WindowsApplication1.frm_Main
        End Sub

    End Class

End Namespace
