Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Easy_Flashmenu.frmMain
        End Sub

    End Class

End Namespace
