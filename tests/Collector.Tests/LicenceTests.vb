Public Class LicenceTests

    <Fact>
    Public Sub La_saisie_de_licence_garde_l_évaluation_et_refuse_une_fausse_clé()
        Dim Fiche = Démarrer_Programme()
        Répondre("")
        SurUI(Sub() Cliquer(Fiche.PictureBox_Evaluation))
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

End Class
