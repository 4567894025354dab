''' <summary>
''' Two licence checks on a fresh install started by Démarrer_Programme: one answers the evaluation
''' picture's input boxes with a blank and then a made-up key, and expects a refusal while
''' evaluation stays on; the other backdates the registry install date and expects an expired
''' program that keeps its tabs on the first one.
''' </summary>
Public Class LicenceTests

    <Fact>
    Public Sub La_saisie_de_licence_garde_l_évaluation_et_refuse_une_fausse_clé()
        Dim Fiche = Démarrer_Programme()
        Répondre("")
        SurUI(Sub() Cliquer(Fiche.PictureBox_Evaluation))
        ' The key fills the second input box and Ok closes the refusal message, so Vues holds
        ' three texts with the refusal last.
        Répondre("ABCD-EFGH-IJKL-MNOP-QRST", MsgBoxResult.Ok)
        SurUI(Sub() Cliquer(Fiche.PictureBox_Evaluation))
        SurUI(Sub()
                  ' Deux saisies, puis le refus de la fausse clé.
                  Assert.Equal(3, Vues.Count)
                  Assert.Contains("Votre licence personnelle est invalide", Vues(2))
                  Assert.Equal("Période d'évaluation", Fiche.TextBox_Evaluation.Text)
                  Assert.False(Champ(Fiche, "Enregistré"))
              End Sub)
    End Sub

    <Fact>
    Public Sub Une_évaluation_expirée_n_ouvre_pas_la_base_et_ramène_à_l_accueil()
        Const Clé = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer"
        Dim DateInstall = Microsoft.Win32.Registry.GetValue(Clé, "DateInstall", Nothing)
        ' Twenty days back is enough for the program to report an expired licence.
        Microsoft.Win32.Registry.SetValue(Clé, "DateInstall", Now.AddDays(-20).ToString)
        Try
            Dim Fiche = Démarrer_Programme()
            SurUI(Sub()
                      Assert.Equal("Licence expirée", Fiche.TextBox_Evaluation.Text)
                      Assert.Equal(0, Champ(Fiche, "Start"))
                      Fiche.Onglets.SelectedIndex = 1
                      Assert.Equal(0, Fiche.Onglets.SelectedIndex)
                      Fiche.Onglets.SelectedTab = Fiche.TabPageRecherches
                      Assert.Equal(0, Fiche.Onglets.SelectedIndex)
                  End Sub)
        Finally
            ' When no date existed before, the current time is written so that later tests do not
            ' start expired.
            If DateInstall Is Nothing Then DateInstall = Now.ToString
            Microsoft.Win32.Registry.SetValue(Clé, "DateInstall", DateInstall)
        End Try
    End Sub

End Class
