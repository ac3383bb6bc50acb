Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MODS_PAGINAS_WEB.INICIO
        End Sub

    End Class

End Namespace
