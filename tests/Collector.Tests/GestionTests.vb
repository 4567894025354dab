Imports Mono.Data.Sqlite

Public Class GestionTests

    ''' <summary>Lignes d'une requête sur Timbres.mdb (ou une autre base), champs séparés par "|".</summary>
    Private Shared Function Lignes(Sql As String, Optional Base As String = "Timbres.mdb") As List(Of String)
        Dim Résultat As New List(Of String)
        Using Cnx As New SqliteConnection("Data Source=" & Path.Combine(Dossier, Base))
            Cnx.Open()
            Using Cmd As New SqliteCommand(Sql, Cnx), Lecteur = Cmd.ExecuteReader()
                While Lecteur.Read()
                    Résultat.Add(String.Join("|", Enumerable.Range(0, Lecteur.FieldCount).Select(Function(i) Convert.ToString(Lecteur.GetValue(i)))))
                End While
            End Using
        End Using
        Return Résultat
    End Function

    ''' <summary>Saisit une activité dans l'onglet Budget et clique Ajouter.</summary>
    Private Shared Sub Ajouter_Activité(Fiche As Global.Collector.Collector, Activité As String, Produit As String, Prix As String, Cote As String, Obs As String, Jour As Date)
        Fiche.ComboBox_Activités.Text = Activité
        Fiche.ComboBox_Produits.Text = Produit
        Fiche.TextBox_Prix.Text = Prix
        Fiche.TextBox_CoteActivité.Text = Cote
        Fiche.TextBox_ObsActivité.Text = Obs
        Fiche.Calendrier.SetDate(Jour)
        Fiche.Bouton_AjoutActivité.PerformClick()
    End Sub

    <Fact>
    Public Sub Budget_ajouter_une_dépense_et_un_revenu_puis_les_totaux()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Carnet", "12,50", "20", "achat", #3/2/2024#)
                  Ajouter_Activité(Fiche, "Revenu", "Bloc", "30", "25,5", "vente", #3/5/2024#)
              End Sub)
        Assert.Equal({"ACTIVITE|1002|Dépense|Carnet|12,5|20|achat|France", "ACTIVITE|1002|Revenu|Bloc|30|25,5|vente|France"},
                     Lignes("SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, Observation, Pays FROM Timbres WHERE Annee = 1002 ORDER BY Clef"))
        SurUI(Sub()
                  Fiche.Bouton_ToutVoir.PerformClick()
                  Assert.Equal(2, Fiche.DataGrid_Activités.RowCount)
                  Assert.Equal("02/03/2024", Fiche.DataGrid_Activités.Item(1, 0).Value)
                  Assert.Contains("Bilan financier des activités philatéliques : 17,50 €", Fiche.TextBox_Aide_Activités.Text)
                  Assert.Contains("Total des dépenses : 12,50 €", Fiche.TextBox_Aide_Activités.Text)
                  Assert.Contains("Cote totale représentée par mes ventes : 25,50 €", Fiche.TextBox_Aide_Activités.Text)
                  Fiche.Bouton_Dépenses.PerformClick()
                  Assert.Equal(1, Fiche.DataGrid_Activités.RowCount)
                  Assert.Equal("Carnet", Fiche.DataGrid_Activités.Item(3, 0).Value)
                  Fiche.Bouton_Revenus.PerformClick()
                  Assert.Equal("Bloc", Fiche.DataGrid_Activités.Item(3, 0).Value)
                  Assert.Contains("Total des revenus : 30,00 €", Fiche.TextBox_Aide_Activités.Text)
              End Sub)
    End Sub

End Class
