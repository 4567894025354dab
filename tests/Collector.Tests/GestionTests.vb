Imports Mono.Data.Sqlite

''' <summary>
''' Covers the budget tab, backups, collection switching, imports and exports, renaming, and closing
''' with its archive prompt.
''' </summary>
Public Class GestionTests

    ''' <summary>Saisit une activité dans l'onglet Budget, champ après champ, et clique Ajouter.</summary>
    Private Shared Sub Ajouter_Activité(Fiche As Global.Collector.Collector, Activité As String, Produit As String, Prix As String, Cote As String, Obs As String, Jour As Date)
        ' The first element is cast to Control so that every tuple in the array shares one
        ' (Control, String) type. Focusing each field before writing it moves focus from field to
        ' field in order, as typing would.
        For Each Saisie In {(CType(Fiche.ComboBox_Activités, Control), Activité), (Fiche.ComboBox_Produits, Produit), (Fiche.TextBox_Prix, Prix),
                            (Fiche.TextBox_CoteActivité, Cote), (Fiche.TextBox_ObsActivité, Obs)}
            Saisie.Item1.Focus()
            Saisie.Item1.Text = Saisie.Item2
        Next
        ' The activity date is taken from the calendar, not from a text field.
        Fiche.Calendrier.SetDate(Jour)
        Fiche.Bouton_AjoutActivité.PerformClick()
    End Sub

    ''' <summary>Édite une cellule de la première ligne de la grille du budget, comme au clavier.</summary>
    Private Shared Sub Éditer(Fiche As Global.Collector.Collector, Colonne As Integer, Valeur As String)
        Dim Grille = Fiche.DataGrid_Activités
        Grille.CurrentCell = Grille.Item(Colonne, 0)
        ' BeginEdit(True) opens the editing control with its content selected. Setting its text
        ' and calling EndEdit commits the value, which lets the grid's change handlers update the
        ' base and the bilan.
        Grille.BeginEdit(True)
        Grille.EditingControl.Text = Valeur
        Grille.EndEdit()
    End Sub

    ''' <summary>Ferme le programme (réponse donnée à l'archive proposée) puis le démarre de nouveau, sans rien remettre à neuf.</summary>
    Private Shared Function Relancer(Fiche As Global.Collector.Collector, Réponse As MsgBoxResult) As Global.Collector.Collector
        SurUI(Sub()
                  ' The answer is queued before Close, because closing asks whether to archive.
                  ' Yes, No or Cancel decides what happens at shutdown.
                  Répondre(Réponse)
                  Fiche.Close()
              End Sub)
        Return SurUI(Function()
                         ' My.Forms returns a new Collector once the previous default instance has
                         ' been disposed. Showing it runs a full start on the files left by the
                         ' previous run.
                         Dim Nouvelle = Global.Collector.My.MyProject.Forms.Collector
                         Nouvelle.Show()
                         Return Nouvelle
                     End Function)
    End Function

    <Fact>
    Public Sub Budget_ajouter_une_dépense_et_un_revenu_puis_les_totaux()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Carnet", "12,50", "20", "achat", #3/2/2024#)
                  Ajouter_Activité(Fiche, "Revenu", "Bloc", "30", "25,5", "vente", #3/5/2024#)
              End Sub)
        ' An activity is stored as a Timbres row with Numero ACTIVITE and Annee 1002: its type
        ' goes in ValeurCouleur, the product in Description, the price in CoteNeuf, the cote in
        ' CoteOblitere and the note in Observation, with Pays France. The text "12,50" is stored
        ' as the number 12.5.
        Assert.Equal({"ACTIVITE|1002|Dépense|Carnet|12,5|20|achat|France", "ACTIVITE|1002|Revenu|Bloc|30|25,5|vente|France"},
                     Lignes("SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, Observation, Pays FROM Timbres WHERE Annee = 1002 ORDER BY Clef"))
        SurUI(Sub()
                  Fiche.Bouton_ToutVoir.PerformClick()
                  Assert.Equal(2, Fiche.DataGrid_Activités.RowCount)
                  ' The literal #3/2/2024# is month-first, so it is 2 March, shown in the grid as
                  ' 02/03/2024.
                  Assert.Equal("02/03/2024", Fiche.DataGrid_Activités.Item(1, 0).Value)
                  ' The bilan is revenue minus expense: 30 − 12.50 = 17.50.
                  Assert.Contains("Bilan financier des activités philatéliques : 17,50 €", Fiche.TextBox_Aide_Activités.Text)
                  Assert.Contains("Total des dépenses : 12,50 €", Fiche.TextBox_Aide_Activités.Text)
                  ' The sales cote adds the cotes of Revenu rows only, here 25.50.
                  Assert.Contains("Cote totale représentée par mes ventes : 25,50 €", Fiche.TextBox_Aide_Activités.Text)
                  ' Each filter reloads the grid with one type. Column 3 holds the product.
                  Fiche.Bouton_Dépenses.PerformClick()
                  Assert.Equal(1, Fiche.DataGrid_Activités.RowCount)
                  Assert.Equal("Carnet", Fiche.DataGrid_Activités.Item(3, 0).Value)
                  Fiche.Bouton_Revenus.PerformClick()
                  Assert.Equal("Bloc", Fiche.DataGrid_Activités.Item(3, 0).Value)
                  Assert.Contains("Total des revenus : 30,00 €", Fiche.TextBox_Aide_Activités.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub Budget_rechercher_modifier_éditer_dans_la_grille_et_supprimer()
        Dim Fiche = Démarrer_Programme()
        Dim Requête = "SELECT ValeurCouleur, Description, CoteNeuf, CoteOblitere, Observation FROM Timbres WHERE Annee = 1002 ORDER BY Clef"
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Carnet", "10", "0", "bourse de Lyon", #3/2/2024#)
                  Ajouter_Activité(Fiche, "Revenu", "Bloc", "30", "5", "vente", #3/5/2024#)
                  Fiche.TextBox_SaisieRechActiv.Text = "lyon"
                  ' The search is case-insensitive: "lyon" finds "bourse de Lyon" and nothing
                  ' else.
                  Fiche.Bouton_RechActiv.PerformClick()
                  Assert.Equal(1, Fiche.DataGrid_Activités.RowCount)
                  ' Le bilan est celui de la seule dépense trouvée : aucune vente.
                  Assert.Contains("Cote totale représentée par mes ventes : 0,00 €", Fiche.TextBox_Aide_Activités.Text)
                  Assert.Equal("Carnet", Fiche.DataGrid_Activités.Item(3, 0).Value)
                  ' Modifier la ligne choisie depuis les champs de saisie.
                  Fiche.ComboBox_Produits.Text = "Carnet Croix-Rouge"
                  Fiche.TextBox_Prix.Text = "11,25"
                  ' The modify button rewrites the selected row from the fields. The cote and note
                  ' that were not changed stay as they were.
                  Fiche.Bouton_ModActivité.PerformClick()
              End Sub)
        Assert.Equal("Dépense|Carnet Croix-Rouge|11,25|0|bourse de Lyon", Lignes(Requête)(0))
        SurUI(Sub()
                  ' Édition du prix puis de l'observation dans la grille : la base et le bilan suivent.
                  Éditer(Fiche, 5, "14.75")
                  Assert.Contains("Total des dépenses : 14,75 €", Fiche.TextBox_Aide_Activités.Text)
                  Éditer(Fiche, 4, "Lyon, stand 4")
              End Sub)
        Assert.Equal("Dépense|Carnet Croix-Rouge|14,75|0|Lyon, stand 4", Lignes(Requête)(0))
        SurUI(Sub()
                  ' Le type changé dans la grille fait passer le prix des dépenses aux revenus (30 € du Bloc).
                  Éditer(Fiche, 2, "Revenu")
                  Assert.Contains("Total des dépenses : 0,00 €", Fiche.TextBox_Aide_Activités.Text)
                  Assert.Contains("Total des revenus : 44,75 €", Fiche.TextBox_Aide_Activités.Text)
                  ' Supprimer (menu contextuel de la grille) la ligne choisie.
                  Fiche.DataGrid_Activités.CurrentCell = Fiche.DataGrid_Activités.Item(1, 0)
                  Fiche.ConfirmerToolStripMenuItem2.PerformClick()
                  Assert.Equal(1, Fiche.DataGrid_Activités.RowCount)
              End Sub)
        Assert.Equal({"Revenu|Bloc|30|5|vente"}, Lignes(Requête))
    End Sub

    <Fact>
    Public Sub Budget_une_activité_sans_prix_ni_cote_se_liste()
        ' The inserted row has no price or cote (both NULL). Each listing below must still show
        ' "0,00 €" in the price column instead of failing.
        Dim Fiche = Démarrer_Programme("INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, DateEmission) VALUES ('ACTIVITE', 1002, 'Dépense', 'Carnet', '2024-03-02 00:00:00')")
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  For Each Bouton In {Fiche.Bouton_ToutVoir, Fiche.Bouton_Dépenses, Fiche.Bouton_RechActiv}
                      Bouton.PerformClick()
                      Assert.Equal("0,00 €", Fiche.DataGrid_Activités.Item(5, 0).Value)
                  Next
              End Sub)
    End Sub

    <Fact>
    Public Sub Budget_imprimer_la_liste()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Carnet", "12,50", "20", "achat", #3/2/2024#)
                  ' Printing writes Liste.html into the program folder, with the same bilan lines
                  ' as the screen.
                  Fiche.Bouton_ImpBudget.PerformClick()
              End Sub)
        Dim Liste = File.ReadAllText(Path.Combine(Dossier, "Liste.html"))
        Assert.Contains("Total des dépenses : 12,50 €", Liste)
        Assert.Contains("Carnet", Liste)
    End Sub

    <Fact>
    Public Sub Sauvegarder_vider_puis_restaurer_la_collection()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Carnet", "12,50", "20", "achat", #3/2/2024#)
                  ' The click handlers are called directly with no sender and no arguments. The
                  ' backup goes to Archives/Exporter0.mdb.
                  Appeler(Fiche, "Bouton_Sauvegarde_Click", Nothing, Nothing)
              End Sub)
        Assert.Single(Lignes("SELECT Clef FROM Timbres WHERE Annee = 1002", "Archives/Exporter0.mdb"))
        ' Emptying clears every row of Timbres, stamps and activities alike.
        SurUI(Sub() Appeler(Fiche, "Bouton_Vider_Click", Nothing, Nothing))
        Assert.Empty(Lignes("SELECT Clef FROM Timbres"))
        ' Restoring brings back the content of the backup made above.
        SurUI(Sub() Appeler(Fiche, "Bouton_Restaurer_Click", Nothing, Nothing))
        Assert.Equal({"Carnet"}, Lignes("SELECT Description FROM Timbres WHERE Annee = 1002"))
    End Sub

    <Fact>
    Public Sub Notes_enregistrées_effacées_et_page_d_aide()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.RichTextBox.Text = "Penser à la bourse de mars"
                  Appeler(Fiche, "Bouton_Enregistrer_Click", Nothing, Nothing)
                  Appeler(Fiche, "Bouton_Effacer_Click", Nothing, Nothing)
                  Assert.Equal("", Fiche.RichTextBox.Text)
                  Appeler(Fiche, "Bouton_Notes_Perso_Click", Nothing, Nothing)
                  ' TrimEnd ignores any trailing whitespace that saving and reloading the notes
                  ' may add.
                  Assert.Equal("Penser à la bourse de mars", Fiche.RichTextBox.Text.TrimEnd())
                  Fiche.Bouton_Info_Timbres.PerformClick()
                  ' The help button stores the path of the page it opens in Fichier_InfoGénérales,
                  ' and that path ends with Aide\Infos.html.
                  Assert.EndsWith("Aide\Infos.html", CStr(Champ(Fiche, "Fichier_InfoGénérales")))
              End Sub)
        ' Les notes restent au démarrage suivant.
        Fiche = Relancer(Fiche, MsgBoxResult.No)
        SurUI(Sub() Assert.Equal("Penser à la bourse de mars", Fiche.RichTextBox.Text.TrimEnd()))
    End Sub

    <Fact>
    Public Sub Changer_de_collection_archive_l_une_et_charge_l_autre()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Carnet", "12,50", "20", "achat", #3/2/2024#)
                  ' Choosing collection 2 archives the current base as Archives/Timbres0.mdb and
                  ' opens an empty one. The title follows the change.
                  Fiche.CheckedList_Collections.SelectedIndex = 1
                  Assert.Equal(" PHILA-Collector - Collection 2 / Utilisateur 1", Fiche.Text)
              End Sub)
        Assert.Single(Lignes("SELECT Clef FROM Timbres WHERE Annee = 1002", "Archives/Timbres0.mdb"))
        Assert.Empty(Lignes("SELECT Clef FROM Timbres"))
        ' Going back to index 0 restores collection 1 and archives collection 2 as Timbres1.mdb.
        SurUI(Sub() Fiche.CheckedList_Collections.SelectedIndex = 0)
        Assert.Equal({"Carnet"}, Lignes("SELECT Description FROM Timbres WHERE Annee = 1002"))
        Assert.True(File.Exists(Path.Combine(Dossier, "Archives", "Timbres1.mdb")))
    End Sub

    <Fact>
    Public Sub Exporter_les_activités_puis_les_réimporter_à_la_place_des_présentes()
        Dim Fichier = Path.Combine(Dossier, "Budget2024.mdb")
        ' Any earlier export file is deleted, so the reads below see only this export.
        If File.Exists(Fichier) Then File.Delete(Fichier)
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Carnet", "12,50", "20", "achat", #3/2/2024#)
                  Ajouter_Activité(Fiche, "Revenu", "Bloc", "30", "25,5", "vente", #3/5/2024#)
                  ' Le nom saisi perd ses blancs : il devient aussi le nom de l'unique table du fichier.
                  Répondre(Path.Combine(Dossier, "Budget 2024.mdb"))
                  Fiche.Bouton_ExportActivités.PerformClick()
              End Sub)
        Assert.Equal({"Carnet", "Bloc"}, Lignes("SELECT Description FROM Budget2024 ORDER BY Clef", "Budget2024.mdb"))
        ' sqlite_sequence is excluded because SQLite adds that table when AUTOINCREMENT is used.
        ' Only Budget2024 must remain.
        Assert.Equal({"Budget2024"}, Lignes("SELECT name FROM sqlite_master WHERE type = 'table' AND name <> 'sqlite_sequence'", "Budget2024.mdb"))

        ' Starting again gives a fresh base, so the two exported activities are absent until they
        ' are imported.
        Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Album", "40", "0", "", #1/1/2024#)
                  Fiche.Onglets.SelectedTab = Fiche.TabPageImport
                  ' Répondre « Non » garde les activités présentes.
                  Répondre(Fichier, MsgBoxResult.No)
                  Fiche.Bouton_ImportAccess.PerformClick()
              End Sub)
        Assert.Equal({"Album"}, Lignes("SELECT Description FROM Timbres WHERE Annee = 1002"))
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageImport
                  ' With Yes, the present activities are replaced and the Budget tab is selected.
                  Répondre(Fichier, MsgBoxResult.Yes)
                  Fiche.Bouton_ImportAccess.PerformClick()
                  Assert.Same(Fiche.TabPageBudget, Fiche.Onglets.SelectedTab)
              End Sub)
        ' The Album row is gone, and the two imported activities keep their type, product, price
        ' and note.
        Assert.Equal({"Dépense|Carnet|12,5|achat", "Revenu|Bloc|30|vente"},
                     Lignes("SELECT ValeurCouleur, Description, CoteNeuf, Observation FROM Timbres WHERE Annee = 1002 ORDER BY Clef"))
    End Sub

    <Fact>
    Public Sub Importer_un_catalogue_ses_textes_d_album_et_ses_cotes()
        ' Deux exports de la même recherche (tous les timbres de France, toutes années, album compris).
        Dim Fiche = Démarrer_Programme("INSERT INTO Timbres (Numero, Annee, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Pays, Page) VALUES " &
                                       "('1', 1900, 'Semeuse', 2, 1, 0, 0, 0, 'France', NULL), ('2', 1901, 'Blanc', 3, 1.5, 0, 0, 0, 'France', NULL), ('TEXTE1', 1000, 'Titre', 0, 0, 0, 0, 0, 'France', '1')")
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageRecherches
                  Fiche.ListBox_Pays_Lots.SelectedItem = "France"
                  Fiche.ListBox_Années.SelectedItem = "Toutes"
                  Fiche.ListBox_Recherches.SelectedIndex = 39
                  For Each Nom In {"COTES France.mdb", "Catalogue France.mdb"}
                      ' Each export is given its path and two Yes answers. The files are written
                      ' without the space, as COTESFrance.mdb and CatalogueFrance.mdb.
                      Répondre(Path.Combine(Dossier, Nom), MsgBoxResult.Yes, MsgBoxResult.Yes)
                      Fiche.Bouton_Exportmdb.PerformClick()
                  Next
              End Sub)
        Dim Requête = "SELECT Numero, Description, CoteNeuf FROM Timbres ORDER BY Numero"
        ' The new base has a no. 1 with another description and cote, an older album text, and no
        ' no. 2.
        Fiche = Démarrer_Programme("INSERT INTO Timbres (Numero, Annee, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Pays, Page) VALUES " &
                                   "('1', 1900, 'Ancienne', 1, 1, 0, 0, 0, 'France', NULL), ('TEXTE1', 1000, 'Vieux titre', 0, 0, 0, 0, 0, 'France', '1')")
        ' Un fichier de COTES met à jour les timbres présents sans en ajouter.
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageImport
                  Répondre(Path.Combine(Dossier, "COTESFrance.mdb"))
                  Fiche.Bouton_ImportAccess.PerformClick()
                  ' A COTES file updates only the stamps present: no. 1 takes Semeuse and cote 2,
                  ' no. 2 is not added, and TEXTE1 is left alone.
                  Assert.Equal("Les cotes de 1 timbres ont été mises à jour.", Fiche.TextBox_Sauve.Text)
              End Sub)
        Assert.Equal({"1|Semeuse|2", "TEXTE1|Vieux titre|0"}, Lignes(Requête))
        ' Le catalogue complet, avec ses pages d'album : le timbre manquant est ajouté, le texte d'album mis à jour.
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageImport
                  ' The full catalogue needs three Yes answers. It adds no. 2 and replaces the
                  ' album text's title.
                  Répondre(Path.Combine(Dossier, "CatalogueFrance.mdb"), MsgBoxResult.Yes, MsgBoxResult.Yes, MsgBoxResult.Yes)
                  Fiche.Bouton_ImportAccess.PerformClick()
              End Sub)
        Assert.Equal({"1|Semeuse|2", "2|Blanc|3", "TEXTE1|Titre|0"}, Lignes(Requête))
        ' Une sauvegarde ExporterN.mdb est refusée.
        SurUI(Sub()
                  ' A backup is made first so that Archives/Exporter0.mdb exists. Importing that
                  ' file is then refused with an "Import annulé" message.
                  Appeler(Fiche, "Bouton_Sauvegarde_Click", Nothing, Nothing)
                  Fiche.Onglets.SelectedTab = Fiche.TabPageImport
                  Répondre(Path.Combine(Dossier, "Archives", "Exporter0.mdb"))
                  Fiche.Bouton_ImportAccess.PerformClick()
                  Assert.StartsWith("Import annulé", Fiche.TextBox_Sauve.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub Renommer_la_collection_et_l_utilisateur_gardés_au_démarrage_suivant()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageImport
                  Fiche.TabControl_Bdd.SelectedTab = Fiche.Collections
                  ' Un nom déjà pris (casse comprise) est refusé.
                  Fiche.TextBox_Bdd.Text = "collection 2"
                  Fiche.Bouton_Renommer_Bdd.PerformClick()
                  Assert.Equal("Collection 1", Fiche.TextBox_Bdd.Text)
                  Fiche.TextBox_Bdd.Text = "Europe"
                  Fiche.Bouton_Renommer_Bdd.PerformClick()
                  Assert.Equal("Europe", Fiche.CheckedList_Collections.Items(0))
                  ' Choisir un des cinq utilisateurs le coche seul, puis le renommer.
                  Fiche.CheckedList_Utilisateurs.SelectedIndex = 2
                  Assert.Equal({"Utilisateur 3"}, Fiche.CheckedList_Utilisateurs.CheckedItems.Cast(Of String))
                  Fiche.TextBox_Utilisateur.Text = "Marie"
                  Fiche.Bouton_Renommer_Utilisateur.PerformClick()
                  Assert.Equal(" PHILA-Collector - Europe / Marie", Fiche.Text)
              End Sub)
        Dim Ini = File.ReadAllLines(Path.Combine(Dossier, "Archives", "Timbres.ini"))
        ' The first three lines of Timbres.ini give the current collection first, then collections
        ' 1 and 2. Renaming collection 1 therefore changes the first two lines.
        Assert.Equal({"Europe", "Europe", "Collection 2"}, Ini.Take(3))
        Assert.Equal({"Marie", "Utilisateur 1", "Utilisateur 2", "Marie"}, Ini.Skip(11).Take(4))
        ' After a restart, the title and the checked items come back from the saved names.
        Fiche = Relancer(Fiche, MsgBoxResult.No)
        SurUI(Sub()
                  Assert.Equal(" PHILA-Collector - Europe / Marie", Fiche.Text)
                  Assert.Equal({"Europe"}, Fiche.CheckedList_Collections.CheckedItems.Cast(Of String))
                  Assert.Equal({"Marie"}, Fiche.CheckedList_Utilisateurs.CheckedItems.Cast(Of String))
              End Sub)
    End Sub

    <Fact>
    Public Sub Fermer_archive_compacte_enregistre_les_préférences_et_tout_revient_au_démarrage()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageBudget
                  Ajouter_Activité(Fiche, "Dépense", "Carnet", "12,50", "20", "achat", #3/2/2024#)
                  Fiche.CheckBox_Loupe.Checked = True
                  ' « Annuler » à l'archive proposée : le programme reste ouvert.
                  Répondre(MsgBoxResult.Cancel)
                  ' With Cancel at the archive prompt, closing is abandoned and the form is not
                  ' disposed.
                  Fiche.Close()
                  Assert.False(Fiche.IsDisposed)
              End Sub)
        ' With Yes at closing, the base is archived both as Exporter0.mdb and as Timbres0.mdb, and
        ' no Compact.mdb is left. The magnifier choice is saved and comes back at the next start.
        Fiche = Relancer(Fiche, MsgBoxResult.Yes)
        Try
            Assert.Equal({"Carnet"}, Lignes("SELECT Description FROM Timbres WHERE Annee = 1002", "Archives/Exporter0.mdb"))
            Assert.Equal({"Carnet"}, Lignes("SELECT Description FROM Timbres WHERE Annee = 1002", "Archives/Timbres0.mdb"))
            Assert.False(File.Exists(Path.Combine(Dossier, "Archives", "Compact.mdb")))
            Assert.Equal({"Carnet"}, Lignes("SELECT Description FROM Timbres WHERE Annee = 1002"))
            SurUI(Sub()
                      Assert.True(Fiche.CheckBox_Loupe.Checked)
                      Assert.StartsWith("Restaurer la dernière archive manuelle Exporter0.mdb du ", Fiche.Label_Restaurer.Text)
                  End Sub)
        Finally
            ' The magnifier preference is kept in the registry under HKEY_CURRENT_USER. It is set
            ' back to Unchecked even when an assertion fails, so that later tests start with the
            ' magnifier off.
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\PHILA-Collector", "Loupe", "Unchecked")
        End Try
    End Sub

End Class
