''' <summary>
''' Starts the program on a new base and checks the first-start state: the evaluation period with
''' its remaining validity, the version label, a Start field of 1, and the title naming collection 1
''' and user 1. The Recherches tab must still open when the base has neither countries nor lots.
''' </summary>
Public Class DémarrageTests

    <Fact>
    Public Sub Le_premier_démarrage_ouvre_la_période_d_évaluation_et_la_base()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Assert.Equal("Période d'évaluation", Fiche.TextBox_Evaluation.Text)
                  Assert.StartsWith("Valide encore ", Fiche.TextBox_Compte_Utilisateur.Text)
                  Assert.Equal("PHILA-Collector v21.11.26.0", Fiche.Label_Logiciel.Text)
                  Assert.Equal(1, Champ(Fiche, "Start"))
                  Assert.Equal(" PHILA-Collector - Collection 1 / Utilisateur 1", Fiche.Text)
                  ' La base neuve n'a ni pays ni lot : l'onglet Recherches s'ouvre quand même.
                  Fiche.Onglets.SelectedTab = Fiche.TabPageRecherches
                  Assert.Same(Fiche.TabPageRecherches, Fiche.Onglets.SelectedTab)
              End Sub)
    End Sub

End Class
