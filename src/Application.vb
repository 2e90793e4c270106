Namespace My

    'start programu: Form1 jako formatka główna (TrN_TrNID z linii poleceń czyta Form1 przez Command())
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JK_WZ_PWP.Form1
        End Sub

    End Class

End Namespace
