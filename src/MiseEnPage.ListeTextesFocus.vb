' Showing a selection prompt in Label_ErreurTexte while Liste_Textes has focus or the pointer,
' hiding both alignment pictures, and restoring the label's earlier text on leave.
Partial Public Class MiseEnPage
    Inherits System.Windows.Forms.Form

    Private Sub Liste_Textes_Enter(sender As Object, e As EventArgs) Handles Liste_Textes.Enter, Liste_Textes.MouseEnter
        ' The check keeps the prompt itself from being saved, so a second enter event (focus then
        ' mouse) doesn't overwrite the stored text.
        If Label_ErreurTexte.Text <> "Sélectionner un ou des TEXTE-XX." Then Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Sélectionner un ou des TEXTE-XX."
        PictureAlignCentre.Visible = False
        PictureAlignVertical.Visible = False
    End Sub

    Private Sub Liste_Textes_Leave(sender As Object, e As EventArgs) Handles Liste_Textes.Leave, Liste_Textes.MouseLeave
        Label_ErreurTexte.Text = Collector.TexteAlbum_Temp
    End Sub

End Class
