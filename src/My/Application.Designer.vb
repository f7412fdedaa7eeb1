Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Updater.frmWin32
        End Sub

    End Class

End Namespace
