Imports Mono.Data.Sqlite

''' <summary>
''' Collection, mancoliste et dispoliste (M1-M8) : menus des timbres et des années, panneau Gérer.
''' </summary>
Public Class CollectionTests

    ''' <summary>
    ''' Installation neuve avec la France 1960 : n° 1 absent, n° 2 (1 neuf), n° 3 (1 neuf, 1 oblitéré),
    ''' n° 2 en mancoliste (clé 4), n° 3 en dispoliste (clé 5), et 1961 : n° 1 (clé 6). Le pays et
    ''' l'année 1960 sont choisis comme le ferait l'utilisateur, sur l'onglet Gérer de la fiche.
    ''' </summary>
    Private Function Préparer() As Global.Collector.Collector
        Démarrer_Programme()
        Base("INSERT INTO Timbres (Numero, Annee, Pays, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Utilisateur3, Lot) VALUES " &
             "('1', 1960, 'France', 2, 1, 0, 0, 0, NULL, NULL), ('2', 1960, 'France', 4, 2, 1, 0, 0, 'XXXXQ2X', NULL), " &
             "('3', 1960, 'France', 10, 5, 2, 1, 0, 'XXXXQ5X', NULL), ('2', 1960, 'France', 4, 2, 1, 0, 0, 'XXXXQ2X', 'MANCOLISTE'), " &
             "('3', 1960, 'France', 10, 5, 1, 1, 0, 'XXXXQ5X', 'DISPOLISTE'), ('1', 1961, 'France', 3, 1, 0, 0, 0, NULL, NULL)")
        Return SurUI(Function()
                         Global.Collector.My.MyProject.Forms.Collector.Dispose()
                         Dim Fiche = Global.Collector.My.MyProject.Forms.Collector
                         Fiche.Show()
                         Fiche.Onglets.SelectedTab = Fiche.TabPageCatalogue
                         Fiche.TabControl_Fiche.SelectedTab = Fiche.TabPage_Gérer
                         Fiche.Liste_Pays.SelectedIndex = 0
                         Fiche.Liste_Années.SelectedIndex = 0
                         Return Fiche
                     End Function)
    End Function

    ''' <summary>Exécute Sql sur Timbres.mdb ; rend les lignes lues, colonnes séparées par « | ».</summary>
    Private Function Base(Sql As String) As String
        Using c As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
            c.Open()
            Using Cmd = c.CreateCommand
                Cmd.CommandText = Sql
                Using r = Cmd.ExecuteReader
                    Dim Lignes As New List(Of String)
                    While r.Read
                        Lignes.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture))))
                    End While
                    Return String.Join(";", Lignes)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>NbTbrTotal|NbOblitere|Utilisateur3 de la ligne Clef.</summary>
    Private Function Ligne(Clef As Integer) As String
        Return Base("SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Clef = " & Clef)
    End Function

    <Fact>
    Public Sub M1_Marquer_neuf_ou_oblitéré()
        Dim Fiche = Préparer()
        SurUI(Sub()
                  Fiche.Liste_Timbres.SelectedIndex = 0
                  Fiche.Liste_Timbres.SetSelected(1, True)
                  Fiche.ToolStripMenu_Oblitéré.PerformClick()
              End Sub)
        Assert.Equal("1|1|XXXXQ5X", Ligne(1))
        Assert.Equal("1|1|XXXXQ5X", Ligne(2))
        SurUI(Sub()
                  Assert.Equal({"1", "2", "3"}, Fiche.Liste_Timbres2.Items.Cast(Of String))
                  Assert.Equal("1", Fiche.ComboBox_NbOblitere.Text)
                  ' Mancoliste : le n° 2 passe en neuf par le menu des listes.
                  Fiche.Bouton_M.PerformClick()
                  Fiche.ListBox_Mancoliste.SelectedIndex = 0
                  Fiche.ToolStripMenu_Oblitéré2.PerformClick()
              End Sub)
        Assert.Equal("1|1|XXXXQ5X", Ligne(4))
    End Sub

    <Fact>
    Public Sub M2_Ajouter_et_enlever_un_exemplaire()
        Dim Fiche = Préparer()
        SurUI(Sub()
                  Fiche.Liste_Timbres.SelectedIndex = 2
                  Fiche.ToolStripMenu_AjoutNeuf.PerformClick()
                  Assert.Equal("3", Fiche.ComboBox_NbTotal.Text)
                  Assert.Equal("2", Fiche.ComboBox_NbNeuf.Text)
              End Sub)
        Assert.Equal("3|1|XXXXQ5X", Ligne(3))
        SurUI(Sub()
                  Fiche.Bouton_D.PerformClick()
                  Fiche.ListBox_Dispoliste.SelectedIndex = 0
                  Fiche.ToolStripMenu_AjoutOblitéré2.PerformClick()
                  Assert.Equal("2", Fiche.ComboBox_NbOblitere2.Text)
              End Sub)
        Assert.Equal("2|2|XXXXQ5X", Ligne(5))
        SurUI(Sub()
                  Fiche.SoustraireUnTimbreOblitéréOblToolStripMenuItem.PerformClick()
                  Assert.Equal({"3"}, Fiche.ListBox_Dispoliste.Items.Cast(Of String))
                  ' Le seul neuf de la mancoliste enlevé : la ligne disparaît de la liste.
                  Fiche.Bouton_M.PerformClick()
                  Fiche.ListBox_Mancoliste.SelectedIndex = 0
                  Fiche.EnleverUnTimbreNeufNToolStripMenuItem.PerformClick()
                  Assert.Equal(0, Fiche.ListBox_Mancoliste.Items.Count)
              End Sub)
        Assert.Equal("1|1|XXXXQ5X", Ligne(5))
        Assert.Equal("", Ligne(4))
    End Sub

    <Fact>
    Public Sub M3_Toute_l_année_neuf_ou_oblitéré()
        Dim Fiche = Préparer()
        SurUI(Sub()
                  Fiche.Liste_Années.SetSelected(1, True)
                  Fiche.ToolStripMenu_AnnéeNeuf.PerformClick()
              End Sub)
        Assert.Equal("1|0|XXXXQ2X;1|0|XXXXQ2X;1|0|XXXXQ2X;1|0|XXXXQ2X", Base("SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Lot IS NULL ORDER BY Clef"))
        SurUI(Sub()
                  Fiche.ToolStripMenuItem6.PerformClick()
                  Assert.Equal({"1", "2", "3"}, Fiche.Liste_Timbres2.Items.Cast(Of String))
              End Sub)
        Assert.Equal("1|1|XXXXQ5X;1|1|XXXXQ5X;1|1|XXXXQ5X;1|1|XXXXQ5X", Base("SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Lot IS NULL ORDER BY Clef"))
    End Sub

    <Fact>
    Public Sub M4_Enregistrer_une_possession()
        Dim Fiche = Préparer()
        SurUI(Sub()
                  ' Collection : n° 3 (1 neuf, 1 oblitéré, cotes 10 et 5) payé 12 €.
                  Fiche.Liste_Timbres.SelectedIndex = 2
                  Fiche.TextBox_Valeur.Text = "12"
                  Appeler(Fiche, "TextBox_Valeur_Leave", Fiche.TextBox_Valeur, EventArgs.Empty)
                  Assert.Equal("(80 % de la cote)", Fiche.Label_Pourcent_Collection.Text)
                  Fiche.ComboBox_Qualité.SelectedIndex = 3
                  Fiche.CheckBox_Série.Checked = True
                  Fiche.Bouton_Valider_Collection.PerformClick()
              End Sub)
        Assert.Equal("2|1|SXXXQ3X|12", Base("SELECT NbTbrTotal, NbOblitere, Utilisateur3, Valeur FROM Timbres WHERE Clef = 3"))
        SurUI(Sub()
                  ' Mancoliste : 2 oblitérés de plus cherchés à 3 € ; la ligne de la mancoliste change.
                  Fiche.Bouton_M.PerformClick()
                  Fiche.ListBox_Mancoliste.SelectedIndex = 0
                  Fiche.ComboBox_NbOblitere1.Text = "2"
                  Fiche.TextBox_Valeur1.Text = "3"
                  Fiche.Bouton_Valider_Mancoliste.PerformClick()
              End Sub)
        Assert.Equal("3|2|XXXXQ2X|3", Base("SELECT NbTbrTotal, NbOblitere, Utilisateur3, Valeur FROM Timbres WHERE Clef = 4"))
        Assert.Equal("1|0|XXXXQ2X", Ligne(2))
        SurUI(Sub()
                  ' Dispoliste : plus aucun exemplaire, la ligne est supprimée.
                  Fiche.Bouton_D.PerformClick()
                  Fiche.ListBox_Dispoliste.SelectedIndex = 0
                  Fiche.ComboBox_NbNeuf2.Text = "aucun"
                  Fiche.ComboBox_NbOblitere2.Text = "aucun"
                  Fiche.Bouton_Valider_Dispoliste.PerformClick()
                  Assert.Equal(0, Fiche.ListBox_Dispoliste.Items.Count)
              End Sub)
        Assert.Equal("", Ligne(5))
    End Sub

    <Fact>
    Public Sub M5_Mancoliste_timbres_et_année()
        Dim Fiche = Préparer()
        ' Manquants de l'année en neuf : seul le n° 1 n'a aucun neuf ; le n° 2 déjà cherché reste à 1 neuf.
        SurUI(Sub() Fiche.ToolStripMenuItem20.PerformClick())
        Assert.Equal("4|1|0|XXXXQ2X;7|1|0|XXXXQ2X", Base("SELECT Clef, NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Lot = 'MANCOLISTE' ORDER BY Clef"))
        SurUI(Sub()
                  ' 1 oblitéré des n° 1 et 2 sélectionnés (deux clics : l'image du premier se charge entre eux) :
                  ' ajouté à leurs lignes de la mancoliste.
                  Fiche.Liste_Timbres.SelectedIndex = 0
              End Sub)
        SurUI(Sub() Fiche.Liste_Timbres.SetSelected(1, True))
        SurUI(Sub()
                  Fiche.ToolStripMenuItem26.PerformClick()
                  Assert.Equal({"1", "2"}, Fiche.ListBox_Mancoliste.Items.Cast(Of String))
              End Sub)
        Assert.Equal("4|2|1|XXXXQ5X;7|2|1|XXXXQ5X", Base("SELECT Clef, NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Lot = 'MANCOLISTE' ORDER BY Clef"))
        ' + 1 oblitéré à toute l'année : le n° 3, nouveau dans la mancoliste, y a 1 exemplaire, oblitéré.
        SurUI(Sub() Fiche.ToolStripMenuItem33.PerformClick())
        Assert.Equal("4|3|2;7|3|2;8|1|1", Base("SELECT Clef, NbTbrTotal, NbOblitere FROM Timbres WHERE Lot = 'MANCOLISTE' ORDER BY Clef"))
    End Sub

    <Fact>
    Public Sub M6_Dispoliste_ajout_et_doubles()
        Dim Fiche = Préparer()
        SurUI(Sub()
                  ' 1 neuf du n° 3 (déjà 1 oblitéré en dispoliste) : ajouté à sa ligne.
                  Fiche.Liste_Timbres.SelectedIndex = 2
                  Fiche.Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.PerformClick()
              End Sub)
        Assert.Equal("2|1|XXXXQ5X", Ligne(5))
        ' Le n° 3 a 3 neufs et 1 oblitéré en collection : 2 neufs en double passent à la dispoliste.
        Base("UPDATE Timbres SET NbTbrTotal = 4 WHERE Clef = 3")
        SurUI(Sub()
                  Fiche.Liste_Timbres.ClearSelected()
                  Fiche.DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.PerformClick()
                  Assert.Equal({"3"}, Fiche.ListBox_Dispoliste.Items.Cast(Of String))
              End Sub)
        Assert.Equal("2|1", Base("SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = 3"))
        Assert.Equal("4|1", Base("SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = 5"))
        ' + 1 oblitéré à toute l'année : les n° 1 et 2, nouveaux dans la dispoliste, y ont 1 exemplaire, oblitéré.
        SurUI(Sub() Fiche.ToolStripMenuItem28.PerformClick())
        Assert.Equal("1|1|1;2|1|1;3|5|2", Base("SELECT Numero, NbTbrTotal, NbOblitere FROM Timbres WHERE Lot = 'DISPOLISTE' ORDER BY Numero"))
    End Sub

    <Fact>
    Public Sub M7_Supprimer_des_listes_et_des_années()
        Dim Fiche = Préparer()
        SurUI(Sub()
                  ' Le n° 3 quitte la collection : ses nombres passent à 0, la ligne reste au catalogue.
                  Fiche.Liste_Timbres.SelectedIndex = 2
                  Fiche.ConfirmerToolStripMenuItem1.PerformClick()
                  Assert.Equal({"2"}, Fiche.Liste_Timbres2.Items.Cast(Of String))
              End Sub)
        Assert.Equal("0|0|XXXXQ0X|0", Base("SELECT NbTbrTotal, NbOblitere, Utilisateur3, Valeur FROM Timbres WHERE Clef = 3"))
        SurUI(Sub()
                  ' Le n° 2 de la mancoliste : sa ligne est supprimée.
                  Fiche.Bouton_M.PerformClick()
                  Fiche.ListBox_Mancoliste.SelectedIndex = 0
                  Fiche.ToolStripMenuItem23.PerformClick()
                  Assert.Equal(0, Fiche.ListBox_Mancoliste.Items.Count)
              End Sub)
        Assert.Equal("", Ligne(4))
        ' Toute l'année 1960 vidée de la collection.
        SurUI(Sub() Fiche.ConfirmerToolStripMenuItem6.PerformClick())
        Assert.Equal("0", Base("SELECT SUM(NbTbrTotal) FROM Timbres WHERE Lot IS NULL"))
        SurUI(Sub()
                  ' L'année 1960 de la DISPOLISTE, choisie comme lot, est supprimée.
                  Fiche.Liste_Lots_Thèmes.SelectedItem = "DISPOLISTE"
                  Fiche.Liste_Années.SelectedIndex = 0
                  Fiche.ToolStripMenuItem31.PerformClick()
              End Sub)
        Assert.Equal("0", Base("SELECT COUNT(*) FROM Timbres WHERE Lot = 'DISPOLISTE'"))
    End Sub

    <Fact>
    Public Sub M8_Qualité_et_valeur_de_la_sélection()
        Dim Fiche = Préparer()
        SurUI(Sub()
                  ' Toute la collection sélectionnée, passée en « Neuf * » (qualité 3).
                  Fiche.Bouton_C.PerformClick()
                  Fiche.ToolStripMenuItem8.PerformClick()
                  Assert.Equal(2, Fiche.Liste_Timbres2.SelectedItems.Count)
              End Sub)
        SurUI(Sub() Fiche.ToolStripMenuItem14.PerformClick())
        Assert.Equal("XXXXQ3X;XXXXQ3X", Base("SELECT Utilisateur3 FROM Timbres WHERE Clef IN (2, 3) ORDER BY Clef"))
        SurUI(Sub()
                  ' Réévaluées à 50 % de la cote : 4 € x 1 neuf ; 10 € x 1 neuf + 5 € x 1 oblitéré.
                  Fiche.ToolStripComboBox2.SelectedIndex = 5
                  Fiche.ConfirmerToolStripMenuItem10.PerformClick()
              End Sub)
        Assert.Equal("2|real;7.5|real", Base("SELECT Valeur, typeof(Valeur) FROM Timbres WHERE Clef IN (2, 3) ORDER BY Clef"))
        SurUI(Sub()
                  Fiche.ToolStripMenu_Inverser.PerformClick()
                  Assert.Equal(0, Fiche.Liste_Timbres2.SelectedItems.Count)
              End Sub)
    End Sub

End Class
