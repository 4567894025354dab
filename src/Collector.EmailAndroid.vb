' When the Android e-mail box loses focus, the entry is stripped of accents, trimmed and checked
' for basic format. A rejected entry is cleared and focus returns to the box. An accepted address
' is stored under "eMailAndroid" in the registry and kept in sMailAndroid. ActiverPREMIUM is then
' called, the account summary is updated, and the box is disabled. Hovering several controls
' copies their tooltip into TextBox_InfoPartage.
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    Private Sub TextBox_eMailAndroid_Leave(sender As Object, e As EventArgs) Handles TextBoxAndroidMail.Leave
        ' An unchanged address skips validation, the registry write and activation.
        If sMailAndroid = TextBoxAndroidMail.Text Then Exit Sub
        Dim texte As String = TextBoxAndroidMail.Text
        If texte = "" Then Exit Sub
        'Retire les accents de l'email saisi
        Dim AvecAccent As Object = "ÀÁÂÃÄÅàáâãäåÒÓÔÕÖØòóôõöøÈÉÊËèéêëÌÍÎÏìíîïÙÚÛÜùúûüÿÑñÇç"
        Dim SansAccent As Object = "AAAAAAaaaaaaOOOOOOooooooEEEEeeeeIIIIiiiiUUUUuuuuyNnCc"
        Dim i, j As Object
        For k As Object = 1 To 53
            i = Mid(AvecAccent, k, 1)
            j = Mid(SansAccent, k, 1)
            texte = texte.Replace(i, j)
        Next
        texte = Trim(texte)
        TextBoxAndroidMail.Text = texte
        'Vérifie que l'email ne comporte pas d'erreur essentielle de frappe
        If InStr(TextBoxAndroidMail.Text, "@") < InStrRev(TextBoxAndroidMail.Text, ".") And TextBoxAndroidMail.Text.Length - InStrRev(TextBoxAndroidMail.Text, ".") < 2 _
            Or InStr(TextBoxAndroidMail.Text, ".") = 0 _
            Or InStr(TextBoxAndroidMail.Text, "@") = 0 _
            Or InStr(Microsoft.VisualBasic.Right(TextBoxAndroidMail.Text, 5), ".") = 0 _
            Or Microsoft.VisualBasic.Left(TextBoxAndroidMail.Text, 1) = "@" Then
            TextBox_InfoPartage.Text = "Cette adresse E-mail est invalide, effectuez une nouvelle saisie."
            TextBoxAndroidMail.Text = ""
            TextBoxAndroidMail.Focus()
            Exit Sub
        End If
        ' The old address is read before being overwritten so it can be replaced inside the
        ' account text.
        Dim sAncienMail As Object = My.Computer.Registry.GetValue(sRegExplorer, "eMailAndroid", Nothing)
        If sAncienMail = Nothing Then sAncienMail = ""
        My.Computer.Registry.SetValue(sRegExplorer, "eMailAndroid", TextBoxAndroidMail.Text)
        sMailAndroid = TextBoxAndroidMail.Text
        sPremium = My.Computer.Registry.GetValue(sRegExplorer, "MCTimbres", Nothing)
        Dim ResA As Object = ActiverPREMIUM()
        ' When an account text and an old address already exist, both lines are patched in place;
        ' otherwise the text is rebuilt from scratch.
        If TextBox_Compte_Utilisateur.Text <> "" And sAncienMail <> "" Then
            TextBox_Compte_Utilisateur.Text = TextBox_Compte_Utilisateur.Text.Replace(sAncienMail, sMailAndroid)
            TextBox_Compte_Utilisateur.Text = TextBox_Compte_Utilisateur.Text.Replace("MC Timbres : " + sPremium, "MC Timbres : Activé")
        Else
            TextBox_Compte_Utilisateur.Text = TextBoxAndroidMail.Text
            TextBox_Compte_Utilisateur.Text += Chr(13) + Chr(10) + "MC Timbres : Activé"
        End If
        TextBoxAndroidMail.Enabled = False
    End Sub
    Private Sub Bouton_EXP_ANDROID_Enter(sender As Object, e As EventArgs) Handles PictureBox_Avatar.MouseEnter, Label_Compte.MouseEnter, ComboBox_Filtrer_Exporter_MC.MouseEnter, Bouton_IMP_ANDROID.MouseEnter, Bouton_EXP_ANDROID.MouseEnter, ComboBox_Filtrer_Import_Bourse.MouseEnter
        'Affiche les aides.
        Texte_Temp7 = TextBox_InfoPartage.Text
        ' The previous info text is kept in Texte_Temp7, and the tooltip's trailing hint line is
        ' dropped.
        TextBox_InfoPartage.Text = Me.ToolTip_Aide.GetToolTip(CType(sender, Control)).Replace(Chr(13) & Chr(10) & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        If sender.Name = "Bouton_IMP_ANDROID" Or sender.Name = "Bouton_EXP_ANDROID" Then Label_Téléchargement.Text = "Import / Export"
    End Sub

End Class
