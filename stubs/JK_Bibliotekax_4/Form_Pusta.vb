' Zamiennik (replacement) Form_Pusta z biblioteki JK_Bibliotekax_4: pusta formatka z górnym
' i dolnym paskiem stanu (na dolnym pasek postępu i opis stanu).
Public Class Form_Pusta
    Inherits Form

    Public SS_Gorny As New StatusStrip With {.Dock = DockStyle.Top, .Visible = False}
    Public SS_Dolny As New StatusStrip With {.Visible = False}
    Public TS_ProgressBar As New ToolStripProgressBar With {.Style = ProgressBarStyle.Marquee, .Visible = False}
    Public TSL_Status As New ToolStripStatusLabel
    Public _Form_Opcje As New Control

    Public Sub New()
        SS_Dolny.Items.Add(TS_ProgressBar)
        SS_Dolny.Items.Add(TSL_Status)
        Controls.Add(SS_Gorny)
        Controls.Add(SS_Dolny)
    End Sub

End Class
