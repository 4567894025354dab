Imports Mono.Data.Sqlite

''' <summary>
''' Onglet Recherches : recherches prédéfinies, recherche de texte, filtres, travail dans la grille
''' et exports, sur quelques timbres de deux pays, possédés ou non.
''' </summary>
Public Class RecherchesTests

    ''' <summary>Timbres de l'essai : Clef 1-4 France (2000, 2001), 5-6 Monaco (2000).</summary>
    Private Const Timbres As String =
        "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, Page) VALUES " &
        "('1', 2000, '3,00 F rouge', 'Étoile de Noël', 1.5, 0.5, 2, 1, 1.2, 'coin daté', 'France', '12'), " &
        "('2', 2000, '4,50 F bleu', 'Marianne', 2, 1, 0, 0, 0, NULL, 'France', '12'), " &
        "('3', 2001, '0,46 € vert', 'Château de Pau', 1, 0.3, 3, 0, 0.8, NULL, 'France', '13'), " &
        "('A 4', 2001, '0,53 € jaune', 'Étoile filante', 3, 2, 0, 0, 0, NULL, 'France', NULL), " &
        "('10', 2000, '5,00 F gris', 'Prince Rainier', 2.5, 1, 1, 1, 2, NULL, 'Monaco', NULL), " &
        "('11', 2000, '6,00 F brun', 'Grand Prix', 4, 3, 0, 0, 0, NULL, 'Monaco', NULL)"

    ''' <summary>
    ''' Opens a new connection to the test folder's database file; every caller wraps it in Using,
    ''' so each query or insert gets its own short-lived connection.
    ''' </summary>
    Private Shared Function Base() As SqliteConnection
        Dim c As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
        c.Open()
        Return c
    End Function

    ''' <summary>
    ''' Returns the first column of the first row; the tests also pass UPDATE statements here and
    ''' ignore the returned value.
    ''' </summary>
    Private Shared Function Lire(Sql As String) As Object
        Using c = Base(), Cde = New SqliteCommand(Sql, c)
            Return Cde.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Installation neuve avec les timbres de l'essai, relancée pour que les listes les chargent, sur l'onglet Recherches.</summary>
    Private Shared Function Démarrer(Optional Autres As String = "") As Global.Collector.Collector
        ' The first form is disposed before the rows are inserted; the form fetched below is
        ' created afterwards and so loads its lists from a base that already holds the six stamps.
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub() Fiche.Dispose())
        Using c = Base(), Cde = New SqliteCommand(Timbres & ";" & Autres, c)
            Cde.ExecuteNonQuery()
        End Using
        Fiche = SurUI(Function()
                          ' After the Dispose above, reading the My.Forms default instance builds
                          ' a new form rather than reusing the disposed one.
                          Dim F = Global.Collector.My.MyProject.Forms.Collector
                          F.Show()
                          F.Onglets.SelectedTab = F.TabPageRecherches
                          Return F
                      End Function)
        Return Fiche
    End Function

    ''' <summary>Choisit le pays, l'année (0 = Toutes) et la recherche comme à la souris.</summary>
    Private Shared Sub Chercher(Fiche As Global.Collector.Collector, Pays As String, Année As Integer, Recherche As Integer)
        ' Clearing before selecting leaves only the requested item chosen and forces a selection
        ' change even when the same country is picked again.
        Fiche.ListBox_Pays_Lots.ClearSelected()
        Fiche.ListBox_Pays_Lots.SelectedItem = Pays
        Fiche.ListBox_Années.ClearSelected()
        ' Année is a list index, not a year: 0 is Toutes, and with the test rows 1 is 2000 and 2
        ' is 2001 for France, while for Monaco 1 is 2000.
        Fiche.ListBox_Années.SelectedIndex = Année
        Fiche.ListBox_Recherches.SelectedIndex = Recherche
    End Sub

    ''' <summary>Numéros des lignes visibles de la grille.</summary>
    Private Shared Function Numéros(Fiche As Global.Collector.Collector) As String
        ' Only visible rows count, so rows hidden by a filter drop out; "A 4" is one number
        ' containing a space, so "2 A 4" means two stamps.
        Return String.Join(" ", Fiche.DataGrid_Listes.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells(1).Value)))
    End Function

    <Fact>
    Public Sub Les_recherches_prédéfinies_donnent_les_timbres_de_leur_libellé()
        Dim Fiche = Démarrer()
        Directory.CreateDirectory(Path.Combine(Dossier, "Photos", "France"))
        ' Gives stamp 1 a photo file, named after its number, under the France folder before the
        ' searches run.
        File.Copy(Path.Combine(Dossier, "Photos", "MANQUANT.JPG"), Path.Combine(Dossier, "Photos", "France", "N1.jpg"), True)
        SurUI(Sub()
                  Assert.Equal({"France", "Monaco"}, Fiche.ListBox_Pays_Lots.Items.Cast(Of Object).Select(Function(o) CStr(o)))
                  Chercher(Fiche, "France", 1, 0)
                  ' Search 0 on France 2000: stamps 1 and 2 are from 2000, stamp 1 holds 2 copies
                  ' and stamp 2 none, so only 2 is listed and one reference is extracted.
                  Assert.Equal("2", Numéros(Fiche))
                  Assert.Contains("France / 2000 / Timbres manquants", Fiche.TextBox_Résultat.Text)
                  Assert.Contains("Nb de références extraites : 1", Fiche.TextBox_Résultat.Text)
                  ' Pays, année (0 = Toutes), recherche : numéros attendus.
                  For Each Cas In {({"France", 0, 0}, "2 A 4"), ({"France", 0, 1}, "2 A 4"), ({"France", 0, 2}, "2 3 A 4"),
                                   ({"France", 0, 3}, "A 4"), ({"France", 0, 11}, "1 3"), ({"France", 0, 12}, "1 3"),
                                   ({"France", 0, 13}, "1"), ({"France", 2, 14}, "3"), ({"France", 0, 31}, "A 4"),
                                   ({"France", 0, 37}, "1"), ({"France", 0, 38}, "2 3 A 4"), ({"France", 0, 39}, "1 2 3 A 4"),
                                   ({"Monaco", 0, 14}, "10"), ({"Monaco", 1, 0}, "11")}
                      Chercher(Fiche, Cas.Item1(0), Cas.Item1(1), Cas.Item1(2))
                      ' The failure message names the case and the list actually shown, so a
                      ' failing row of the table is identified.
                      Assert.True(Cas.Item2 = Numéros(Fiche), $"{String.Join("/", Cas.Item1)} : {Numéros(Fiche)}")
                  Next
                  Chercher(Fiche, "France", 0, 14)
                  ' Worked totals for search 14: stamp 1 holds 2 copies (1 oblitéré) and stamp 3
                  ' holds 3 new ones, giving 5 stamps, 1 oblitéré and 4 new; references are 1 and
                  ' 3 new, and 1 oblitéré.
                  Assert.Contains("Nb de timbres possédés : 5 dont 4 N** et 1 Obl.", Fiche.TextBox_Résultat.Text)
                  Assert.Contains("Nb de références possédées : 2 N**, 1 Obl.", Fiche.TextBox_Résultat.Text)
                  Assert.True(Fiche.Bouton_Exportcsv.Enabled)
              End Sub)
    End Sub

    <Fact>
    Public Sub La_recherche_de_texte_ignore_les_accents_sauf_en_texte_exact()
        Dim Fiche = Démarrer()
        Lire("UPDATE Timbres SET Observation = 'Thèmes et Mots-Clés : Fleurs.' WHERE Clef = 3")
        Lire("UPDATE Timbres SET DateEmission = '1990-05-12 00:00:00' WHERE Clef = 2")
        SurUI(Sub()
                  ' Un mot-clé choisi cherche les observations (27) ; la première ligne, vide, revient à la saisie d'un numéro (18).
                  Chercher(Fiche, "France", 0, 23)
                  Fiche.ComboBox_Texte_Saisi.SelectedItem = "Fleurs"
                  Assert.Equal(27, Fiche.ListBox_Recherches.SelectedIndex)
                  Assert.Equal("3", Numéros(Fiche))
                  ' Choosing the blank first item switches the search to 18 and empties the grid.
                  Fiche.ComboBox_Texte_Saisi.SelectedIndex = 0
                  Assert.Equal(18, Fiche.ListBox_Recherches.SelectedIndex)
                  Assert.Equal("", Numéros(Fiche))
                  Chercher(Fiche, "France", 0, 23)
                  Assert.True(Fiche.Bouton_Rechercher.Enabled)
                  ' Lower case without an accent still matches "Étoile de Noël" (1) and "Étoile
                  ' filante" (A 4).
                  Fiche.ComboBox_Texte_Saisi.Text = "etoile"
                  Fiche.Bouton_Rechercher.PerformClick()
                  Assert.Equal("1 A 4", Numéros(Fiche))
                  Assert.Contains("France / Toutes / Description contenant « etoile »", Fiche.TextBox_Résultat.Text)
                  ' Ticking the box alone changes the result: the grid empties with no click,
                  ' since "etoile" fails an accent-sensitive match.
                  Fiche.CheckBox_Texte_Exact.Checked = True
                  Assert.Equal("", Numéros(Fiche))
                  ' "Étoile de" keeps stamp 1 and drops "Étoile filante".
                  Fiche.ComboBox_Texte_Saisi.Text = "Étoile de"
                  Fiche.Bouton_Rechercher.PerformClick()
                  Assert.Equal("1", Numéros(Fiche))
                  Fiche.CheckBox_Texte_Exact.Checked = False
                  ' Critères : numéro commençant par, cote inférieure à, date d'émission tapée avec des tirets, page.
                  For Each Cas In {(18, "A", "A 4"), (20, "1", "1 3"), (29, "12-05-1990", "2"), (19, "12", "1 2")}
                      Fiche.ListBox_Recherches.SelectedIndex = Cas.Item1
                      Fiche.ComboBox_Texte_Saisi.Text = Cas.Item2
                      Fiche.Bouton_Rechercher.PerformClick()
                      Assert.True(Cas.Item3 = Numéros(Fiche), $"{Cas.Item1} : {Numéros(Fiche)}")
                  Next
                  ' Une saisie validée par un clic sur la ligne suivante : la recherche n'est pas refaite au milieu du clic.
                  Fiche.DataGrid_Listes.CurrentCell = Fiche.DataGrid_Listes.Item(8, 0)
                  Fiche.DataGrid_Listes.BeginEdit(True)
                  Fiche.DataGrid_Listes.EditingControl.Text = "14"
                  Dim Case_Suivante = Fiche.DataGrid_Listes.GetCellDisplayRectangle(8, 1, False)
                  ' The press lands 5 px inside the same column of row 1; this commits the edit,
                  ' the grid still shows both page-12 rows, and the current row becomes 1.
                  Lever(Fiche.DataGrid_Listes, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Case_Suivante.X + 5, Case_Suivante.Y + 5, 0))
                  Assert.Equal("1 2", Numéros(Fiche))
                  Assert.Equal(1, Fiche.DataGrid_Listes.CurrentCell.RowIndex)
              End Sub)
        ' Read after SurUI returns, straight from the base, to show that the edit was saved.
        Assert.Equal("14", Lire("SELECT Page FROM Timbres WHERE Clef = 1"))
    End Sub

    <Fact>
    Public Sub Chaque_filtre_montre_les_lignes_que_son_texte_nomme()
        Dim Fiche = Démarrer()
        SurUI(Sub()
                  ' Search 39 on France with all years lists the four French stamps in grid order
                  ' 1 2 3 A 4.
                  Chercher(Fiche, "France", 0, 39)
                  Assert.True(Fiche.ComboBox_Filtrer_Recherche.Enabled)
                  ' Lignes : 1 (1 N, 1 Obl.), 2 (aucun), 3 (3 N), A 4 (aucun).
                  Dim Attendus = {"1 2 3 A 4", "2 A 4", "2 3 A 4", "2 A 4", "2 3 A 4", "1", "1 3", "1 3", "1", "", "3", "3", "", "1 2 3 A 4"}
                  For i = 1 To 13
                      ' i Mod 13 walks indices 1 to 12 and ends on 0, so the last check,
                      ' Attendus(13) with every row, also shows that filter 0 undoes the previous
                      ' filter.
                      Fiche.ComboBox_Filtrer_Recherche.SelectedIndex = i Mod 13
                      Assert.True(Attendus(i) = Numéros(Fiche), $"{Fiche.ComboBox_Filtrer_Recherche.Text} : {Numéros(Fiche)}")
                  Next
                  ' Filter 7 keeps 1 and 3, the only rows with a new copy; the stamp totals stay
                  ' those of the whole search.
                  Fiche.ComboBox_Filtrer_Recherche.SelectedIndex = 7
                  Assert.Contains("Nb de références extraites : 2", Fiche.TextBox_Résultat.Text)
                  Assert.Contains("Nb de timbres possédés : 5 dont 4 N** et 1 Obl.", Fiche.TextBox_Résultat.Text)
              End Sub)
    End Sub

    ''' <summary>Saisie dans une cellule, comme au clavier : l'entrée dans la cellule, le texte tapé dans son éditeur, puis la fin de saisie.</summary>
    Private Shared Sub Saisir(Fiche As Global.Collector.Collector, Colonne As Integer, Ligne As Integer, Texte As String)
        ' The edit starts with its text selected and ends with EndEdit, so the grid's own commit
        ' path runs, as it would after typing.
        Fiche.DataGrid_Listes.CurrentCell = Fiche.DataGrid_Listes.Item(Colonne, Ligne)
        Fiche.DataGrid_Listes.BeginEdit(True)
        Fiche.DataGrid_Listes.EditingControl.Text = Texte
        Fiche.DataGrid_Listes.EndEdit()
    End Sub

    <Fact>
    Public Sub Les_saisies_et_les_comptes_de_la_grille_vont_dans_la_base()
        Dim Fiche = Démarrer("INSERT INTO Timbres (Numero, Annee, Description, Pays, Lot, NbTbrTotal, NbOblitere, Valeur, CoteNeuf, CoteOblitere) VALUES ('7', 2000, 'Bloc ancien', 'Monaco', 'DISPOLISTE', 0, 0, 1.5, 1, 0.5)")
        SurUI(Sub()
                  Chercher(Fiche, "France", 0, 39)
                  ' Columns 5 and 6 are the two cotes, 9 is Numero2 and 18 is the observation:
                  ' "2.5" is stored as 2.5, "abc" becomes 0, and "24.7x30" is kept as "24x30".
                  Saisir(Fiche, 5, 0, "2.5")
                  Saisir(Fiche, 6, 0, "abc")
                  Saisir(Fiche, 9, 0, "24.7x30")
                  Saisir(Fiche, 18, 0, "coin 13")
                  Saisir(Fiche, 11, 1, "3")
                  ' SQLite writes reals with a dot; Replace turns it into a comma, so 2.5 and 0.0
                  ' read as 2,5 and 0,0.
                  Assert.Equal("2,5|0,0|24x30|coin 13", Lire("SELECT CoteNeuf || '|' || CoteOblitere || '|' || IFNULL(Numero2,'?') || '|' || IFNULL(Observation,'?') FROM Timbres WHERE Clef = 1").ToString.Replace(".", ","))
                  Assert.Equal("3|0", Lire("SELECT NbTbrTotal || '|' || NbOblitere FROM Timbres WHERE Clef = 2"))
                  ' Column 13 is derived: stamp 2 now holds 3 new copies at a CoteNeuf of 2, so it
                  ' shows 3 × 2 = 6.
                  Assert.Equal(6D, Fiche.DataGrid_Listes.Item(13, 1).Value)
                  ' Le numéro et l'année ne s'écrivent pas depuis la grille.
                  Assert.True(Fiche.DataGrid_Listes.Item(1, 0).ReadOnly And Fiche.DataGrid_Listes.Item(2, 0).ReadOnly)
                  Fiche.DataGrid_Listes.CurrentCell = Fiche.DataGrid_Listes.Item(1, 2)
                  ' Row 2 is stamp 3 (3|0): one new copy makes 4|0, then one oblitéré copy raises
                  ' both counts to 5|1.
                  Fiche.ToolStripGrille_AjoutNeuf.PerformClick()
                  Fiche.ToolStripGrille_AjoutOblit.PerformClick()
                  Assert.Equal("5|1", Lire("SELECT NbTbrTotal || '|' || NbOblitere FROM Timbres WHERE Clef = 3"))
                  Fiche.ToolStripGrille_NeufTous.PerformClick()
                  Fiche.ToolStripGrille_OblitTous.PerformClick()
                  ' Before the clicks France holds 2+3+5+0 = 10 copies with 1+0+1+0 = 2 oblitéré;
                  ' one new and one oblitéré copy on each of the four rows adds 8 and 4, giving
                  ' 18|6.
                  Assert.Equal("18|6", Lire("SELECT SUM(NbTbrTotal) || '|' || SUM(NbOblitere) FROM Timbres WHERE Pays = 'France'"))
                  Fiche.ToolStripGrille_SoustraireNeufTous.PerformClick()
                  Fiche.ToolStripGrille_SoustraireOblitTous.PerformClick()
                  ' The two subtractions take off the same 8 and 4 again, back to 10 copies, of
                  ' which 8 are new and 2 oblitéré.
                  Assert.Equal("10|2", Lire("SELECT SUM(NbTbrTotal) || '|' || SUM(NbOblitere) FROM Timbres WHERE Pays = 'France'"))
                  Assert.Contains("Nb de timbres possédés : 10 dont 8 N** et 2 Obl.", Fiche.TextBox_Résultat.Text)
                  ' Dans la DISPOLISTE, une description saisie laisse la valeur enregistrée.
                  Chercher(Fiche, "DISPOLISTE", 0, 39)
                  Saisir(Fiche, 4, 0, "Bloc")
              End Sub)
        Assert.Equal("Bloc|1.5", Lire("SELECT Description || '|' || Valeur FROM Timbres WHERE Lot = 'DISPOLISTE'"))
    End Sub

    <Fact>
    Public Sub Le_résultat_s_exporte_en_texte()
        Dim Fiche = Démarrer()
        ' An earlier export is removed so that the lines read below come from this click.
        File.Delete(Path.Combine(Dossier, "Archives", "Export.txt"))
        SurUI(Sub()
                  Chercher(Fiche, "France", 0, 14)
                  Répondre(Path.Combine(Dossier, "Archives", "Export.txt"))
                  Fiche.Bouton_Exportcsv.PerformClick()
              End Sub)
        Dim Lignes = File.ReadAllLines(Path.Combine(Dossier, "Archives", "Export.txt"))
        Assert.Equal("France / Toutes / Timbres de la Collection", Lignes(0))
        Assert.Contains("Pays§Thématique§Numéro§Année§Valeur / Coul.§", Lignes.First(Function(l) l.StartsWith("Pays§")))
        ' Search 14 yields stamps 1 and 3; the first five §-separated fields are country, an empty
        ' Thématique, number, year and value/colour.
        Assert.Equal({"France§§1§2000§3,00 F rouge", "France§§3§2001§0,46 € vert"}, Lignes.Where(Function(l) l.StartsWith("France§")).Select(Function(l) String.Join("§", l.Split("§"c).Take(5))))
    End Sub

    <Fact>
    Public Sub Le_résultat_s_exporte_vers_Excel_avec_les_images()
        Dim Fiche = Démarrer()
        Directory.CreateDirectory(Path.Combine(Dossier, "Photos", "France"))
        File.Copy(Path.Combine(Dossier, "Photos", "MANQUANT.JPG"), Path.Combine(Dossier, "Photos", "France", "N1.jpg"), True)
        Dim Excel = Global.Microsoft.Office.Interop.Excel.Application.Ouvertes
        ' The open-workbook count is taken before the click; the export must add exactly one.
        Dim Avant = Excel.Count
        SurUI(Sub()
                  Chercher(Fiche, "France", 0, 14)
                  Répondre(MsgBoxResult.Yes)
                  Fiche.Bouton_Exportxls.PerformClick()
              End Sub)
        Assert.Equal(Avant + 1, Excel.Count)
        Dim Feuille = Excel.Last.Workbooks(0).Sheets(1)
        Assert.Equal("FRANCE", Feuille.Name)
        ' Data starts on row 4, with the country in column B and the number in column C: row 4 is
        ' stamp 1 and row 5 is stamp 3.
        Assert.Equal(New Object() {"France", "1", "France", "3"}, {Feuille.Valeurs("B4"), Feuille.Valeurs("C4"), Feuille.Valeurs("B5"), Feuille.Valeurs("C5")})
        Assert.Equal("=G:G*M:M+H:H*N:N", Feuille.Valeurs("O4"))
        ' Le logo, puis la vignette de la ligne 4 tirée de sa photo.
        Assert.Equal(2, Feuille.Shapes.Images.Count)
        Assert.True(File.Exists(Path.Combine(Dossier, "Photos", "TEMP.JPG")))
        ' Stamp 3, on row 5, has no photo file, so its image cell holds text instead of a picture.
        Assert.Equal("AUCUNE IMAGE", Feuille.Valeurs("A5"))
    End Sub

    <Fact>
    Public Sub Le_résultat_s_exporte_dans_une_base_des_seuls_timbres_trouvés()
        Dim Fiche = Démarrer()
        SurUI(Sub()
                  Chercher(Fiche, "France", 0, 14)
                  ' Ni les données personnelles ni celles de l'album.
                  Répondre(Path.Combine(Dossier, "Archives", "Recherche.mdb"), MsgBoxResult.No, MsgBoxResult.No)
                  Fiche.Bouton_Exportmdb.PerformClick()
              End Sub)
        ' The exported file is read as a SQLite base; sqlite_sequence is left out of the list, so
        ' the only table expected is Recherche.
        Using c As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Archives", "Recherche.mdb")), Cde = New SqliteCommand("SELECT group_concat(name) FROM sqlite_master WHERE type = 'table' AND name <> 'sqlite_sequence'", c)
            c.Open()
            Assert.Equal("Recherche", Cde.ExecuteScalar())
            Cde.CommandText = "SELECT group_concat(Numero || ':' || NbTbrTotal || ':' || IFNULL(Observation, '-') || ':' || IFNULL(Page, '-')) FROM Recherche"
            ' The source rows hold 2 and 3 copies, 'coin daté' and pages 12 and 13; after the two
            ' No answers, the copies are 0 and the observation and page are null.
            Assert.Equal("1:0:-:-,3:0:-:-", Cde.ExecuteScalar())
        End Using
        ' Le programme a rouvert sa base.
        SurUI(Sub()
                  Chercher(Fiche, "Monaco", 0, 14)
                  ' Stamp 10 is Monaco's only owned stamp, so the search works on the program's
                  ' own base again.
                  Assert.Equal("10", Numéros(Fiche))
              End Sub)
    End Sub

    <Fact>
    Public Sub La_liste_à_imprimer_reprend_les_lignes_affichées()
        Dim Fiche = Démarrer()
        SurUI(Sub()
                  Chercher(Fiche, "France", 0, 39)
                  Fiche.ComboBox_Filtrer_Recherche.SelectedIndex = 7
                  Fiche.Bouton_ImpRecherche.PerformClick()
                  ' The printable list opens on tab 4 and is written to Liste.html, which the
                  ' checks below read.
                  Assert.Equal(4, Fiche.Onglets.SelectedIndex)
              End Sub)
        Dim Html = File.ReadAllText(Path.Combine(Dossier, "Liste.html"))
        Assert.Contains("<b>France / Toutes les années / Tous les timbres<br>Au moins un neuf.</b>", Html)
        Assert.Contains("3,00 F rouge", Html)
        Assert.Contains("0,46 € vert", Html)
        Assert.DoesNotContain("Marianne", Html)
    End Sub

    <Fact>
    Public Sub La_grille_réévalue_montre_la_vignette_et_mène_à_la_fiche()
        Dim Fiche = Démarrer()
        Directory.CreateDirectory(Path.Combine(Dossier, "Photos", "France"))
        File.Copy(Path.Combine(Dossier, "Photos", "MANQUANT.JPG"), Path.Combine(Dossier, "Photos", "France", "N1.jpg"), True)
        SurUI(Sub()
                  Chercher(Fiche, "France", 0, 14)
                  ' À 50 % de la cote : 1 N à 1,5 et 1 Obl. à 0,5, puis 3 N à 1.
                  Fiche.ToolStripComboBox1.SelectedIndex = 5
                  Fiche.ConfirmerToolStripMenuItem9.PerformClick()
                  ' At 50 %, stamp 1 gives 1 × 1.5 × 0.5 + 1 × 0.5 × 0.5 = 1.0 and stamp 3 gives 3
                  ' × 1 × 0.5 = 1.5, so the purchases total 2.50.
                  Assert.Equal("1.0|1.5", Lire("SELECT group_concat(Valeur, '|') FROM Timbres WHERE Clef IN (1, 3)"))
                  Assert.Contains("Montant total des achats : 2,50", Fiche.TextBox_Résultat.Text)
                  Fiche.DataGrid_Listes.CurrentCell = Fiche.DataGrid_Listes.Item(1, 0)
                  ' The click handler is private, so reflection calls it with row 0 current; this
                  ' is stamp 1, which has a photo, and the thumbnail becomes visible.
                  Fiche.GetType.GetMethod("DataGrid_Listes_MouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Fiche, {Fiche.DataGrid_Listes, New MouseEventArgs(MouseButtons.Left, 1, 40, 50, 0)})
                  Assert.True(Fiche.PictureBox_Vignette.Visible)
                  Fiche.DataGrid_Listes.CurrentCell = Fiche.DataGrid_Listes.Item(1, 1)
                  Fiche.ToolStripGrille_Afficher.PerformClick()
                  Assert.Equal(1, Fiche.Onglets.SelectedIndex)
                  ' Row 1 is stamp 3; ListBox_Clés_Timbres is read at the position selected in
                  ' Liste_Timbres and gives key 3, the one whose card opens on tab 1.
                  Assert.Equal(3L, CLng(Fiche.ListBox_Clés_Timbres.Items(Fiche.Liste_Timbres.SelectedIndex)))
              End Sub)
    End Sub

End Class
