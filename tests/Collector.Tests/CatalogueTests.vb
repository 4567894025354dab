Imports Mono.Data.Sqlite

''' <summary>
''' Catalogue et fiche (C1-C5) sur la base SQLite qui tient lieu de Timbres.mdb : parcourir, voir la
''' fiche, ajouter, modifier, supprimer ; fermeture avec compactage ; dialecte Jet.
''' </summary>
Public Class CatalogueTests

    ''' <summary>Exécute une requête SQLite sur Timbres.mdb et rend la première colonne de chaque ligne.</summary>
    Private Shared Function Lire(Requête As String) As List(Of Object)
        ' Collects column 0 of every row. Statements that return no rows, such as the UPDATEs in a
        ' later test, still run and give an empty list.
        Dim Valeurs As New List(Of Object)
        Using Cnx As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
            Cnx.Open()
            Using Cmd As New SqliteCommand(Requête, Cnx), Lecteur = Cmd.ExecuteReader
                While Lecteur.Read : Valeurs.Add(Lecteur.GetValue(0)) : End While
            End Using
        End Using
        Return Valeurs
    End Function

    ''' <summary>
    ''' Installation neuve dont la base reçoit ces lignes (Clef, Numero, Annee, Pays, Lot, NbTbrTotal),
    ''' puis le programme redémarré dessus.
    ''' </summary>
    Private Shared Function Démarrer_Avec(ParamArray Lignes()() As Object) As Global.Collector.Collector
        ' Démarrer_Programme creates the new installation and its base. The form it returns is not
        ' used here.
        Démarrer_Programme()
        Using Cnx As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
            Cnx.Open()
            For Each Ligne In Lignes
                ' Six ? placeholders take Clef, Numero, Annee, Pays, Lot and NbTbrTotal in that
                ' order, so each row array must hold exactly six values. NbOblitere is always 0.
                Using Cmd As New SqliteCommand("INSERT INTO Timbres (Clef, Numero, Annee, Pays, Lot, NbTbrTotal, NbOblitere, Utilisateur3) VALUES (?, ?, ?, ?, ?, ?, 0, 'XXXXQ0X')", Cnx)
                    ' Unnamed parameters are added in array order and bound to the placeholders by
                    ' position.
                    For Each v In Ligne : Cmd.Parameters.Add(New SqliteParameter With {.Value = v}) : Next
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return SurUI(Function()
                         ' Disposing the default instance makes the next My.Forms.Collector access
                         ' create a new form, which loads the inserted rows when it is shown.
                         Global.Collector.My.MyProject.Forms.Collector.Dispose()
                         Dim Fiche = Global.Collector.My.MyProject.Forms.Collector
                         Fiche.Show()
                         Return Fiche
                     End Function)
    End Function

    Private Shared Function Textes(Liste As ListBox) As String()
        ' CStr turns every item, years included, into text, so the lists can be compared with
        ' string arrays.
        Return Liste.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray
    End Function

    ''' <summary>Clic de l'utilisateur sur la ligne Index d'une liste : sélection puis MouseUp.</summary>
    Private Shared Sub Cliquer(Liste As ListBox, Index As Integer)
        ' Clearing first leaves Index as the only selected row, even in a multi-select list.
        Liste.ClearSelected()
        Liste.SelectedIndex = Index
        ' Setting SelectedIndex does not bring the MouseUp of a real click, so OnMouseUp is raised
        ' with a left button.
        Lever(Liste, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Private Shared Sub Saisir(Fiche As Global.Collector.Collector, Pays As String, Lot As String, Année As String, Numéro As String)
        ' Only these four key fields are set. The rest of the card keeps what it held, and an
        ' empty Lot means no lot.
        Fiche.ComboBox_Pays.Text = Pays
        Fiche.ComboBox_Lots.Text = Lot
        Fiche.TextBox_Année.Text = Année
        Fiche.TextBox_Numero_Timbre.Text = Numéro
    End Sub

    <Fact>
    Public Sub Deux_timbres_ajoutés_par_la_fiche_sont_listés_et_leur_fiche_s_affiche()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  ' Tab 1 holds the stamp card and the catalogue lists.
                  Fiche.Onglets.SelectedIndex = 1
                  Saisir(Fiche, "France", "", "1950", "1")
                  Fiche.TextBox_ValeurCouleur.Text = "10c rouge"
                  ' The comma decimal is read as 18.5, as the query at the end shows.
                  Fiche.TextBox_CoteNeuf.Text = "18,5"
                  Fiche.Bouton_Ajouter.PerformClick()
                  Saisir(Fiche, "France", "", "1950", "2")
                  Fiche.TextBox_ValeurCouleur.Text = "20c bleu"
                  ' This add sets no cote, and the box still holds 18,5, so stamp 2 is also stored
                  ' at 18.5.
                  Fiche.Bouton_Ajouter.PerformClick()
                  ' Le même numéro, la même année et le même pays, sans lot : pas de seconde ligne.
                  Saisir(Fiche, "France", "", "1950", "1")
                  ' Only two rows exist after this, since the final query returns two values.
                  Fiche.Bouton_Ajouter.PerformClick()

                  Assert.Equal({"France"}, Textes(Fiche.Liste_Pays))
                  Assert.Equal({"1950"}, Textes(Fiche.Liste_Années))
                  Assert.Equal({"1", "2"}, Textes(Fiche.Liste_Timbres))
                  Fiche.Liste_Timbres.ClearSelected()
                  ' ClearSelected followed by SelectedIndex makes a real selection change, which
                  ' fills the card with stamp 1.
                  Fiche.Liste_Timbres.SelectedIndex = 0
                  Assert.Equal("1", Fiche.TextBox_Numero_Timbre.Text)
                  Assert.Equal("10c rouge", Fiche.TextBox_ValeurCouleur.Text)
                  Assert.Equal("1950", Fiche.TextBox_Année.Text)
              End Sub)
        ' CoteNeuf comes back as Double, hence Cast(Of Double).
        Assert.Equal({18.5, 18.5}, Lire("SELECT CoteNeuf FROM Timbres ORDER BY Clef").Cast(Of Double))
    End Sub

    <Fact>
    Public Sub L_ajout_refuse_un_pays_une_année_ou_un_numéro_manquant()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  ' Each case gives the country, year, number and the expected message in
                  ' Label_Photo, with one bad field per case.
                  For Each Cas In {({"", "1950", "1", "Saisir ou sélectionner un nom de pays valide."}),
                                   ({"France", "1800", "1", "Saisir une année valide. (Valeur numérique, supérieure à 1800)"}),
                                   ({"France", "1950", " ", "Saisir un numéro de timbre valide."})}
                      Saisir(Fiche, Cas(0), "", Cas(1), Cas(2))
                      Fiche.Bouton_Ajouter.PerformClick()
                      Assert.Equal(Cas(3), Fiche.Label_Photo.Text)
                  Next
              End Sub)
        ' None of the three refused attempts writes a row.
        Assert.Empty(Lire("SELECT Clef FROM Timbres"))
    End Sub

    <Fact>
    Public Sub Parcourir_un_pays_une_année_et_une_thématique()
        ' Rows 1 and 2 are plain France 1950 rows. Row 3 is a MANCOLISTE line for number 2, row 4
        ' a DISPOLISTE line for number 1, row 5 is number 7 in the lot Fleurs, and row 6 is Monaco
        ' 1951.
        Dim Fiche = Démarrer_Avec({1, "1", 1950.0, "France", Nothing, 1}, {2, "2", 1950.0, "France", Nothing, 0},
                                  {3, "2", 1950.0, "France", "MANCOLISTE", 0}, {4, "1", 1950.0, "France", "DISPOLISTE", 1},
                                  {5, "7", 1960.0, "France", "Fleurs", 0}, {6, "3", 1951.0, "Monaco", Nothing, 0})
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  Assert.Equal({"France", "Monaco"}, Textes(Fiche.Liste_Pays))
                  ' The lot Fleurs appears among the themes.
                  Assert.Contains("Fleurs", Textes(Fiche.Liste_Lots_Thèmes))
                  Fiche.Liste_Pays.SelectedItem = "France"
                  ' Row 5's 1960 is not listed for France, because that row belongs to the Fleurs
                  ' lot, so only 1950 remains.
                  Assert.Equal({"1950"}, Textes(Fiche.Liste_Années))
                  Fiche.Liste_Années.SelectedIndex = 0
                  ' Only the plain rows 1 and 2 show here, not the M and D lines with the same
                  ' numbers.
                  Assert.Equal({"1", "2"}, Textes(Fiche.Liste_Timbres))
                  ' Liste_Timbres2 holds only number 1, the one plain row whose NbTbrTotal is 1.
                  Assert.Equal({"1"}, Textes(Fiche.Liste_Timbres2))
                  Assert.Equal({"2"}, Textes(Fiche.ListBox_Mancoliste))
                  Assert.Equal({"1"}, Textes(Fiche.ListBox_Dispoliste))
                  ' Choosing the theme switches the year and stamp lists to that lot's rows, 1960
                  ' and number 7.
                  Fiche.Liste_Lots_Thèmes.SelectedItem = "Fleurs"
                  Assert.Equal({"1960"}, Textes(Fiche.Liste_Années))
                  Fiche.Liste_Années.SelectedIndex = 0
                  Assert.Equal({"7"}, Textes(Fiche.Liste_Timbres))
              End Sub)
    End Sub

    <Fact>
    Public Sub La_fiche_montre_chaque_champ_enregistré_et_la_photo_puis_suit_les_boutons_et_la_vue_M()
        Dim Fiche = Démarrer_Avec({1, "1", 1950.0, "France", Nothing, 0}, {2, "2", 1950.0, "France", Nothing, 0},
                                  {3, "2", 1950.0, "France", "MANCOLISTE", 1})
        ' Lire also runs these UPDATEs. They return no rows, so the empty result is ignored.
        Lire("UPDATE Timbres SET ValeurCouleur = '10c rouge', Description = 'Cérès', CoteNeuf = 18.5, CoteOblitere = 2, " &
             "Observation = 'Note', DateEmission = '1950-07-14', DateRetrait = '1951-01-02', Tirage = 5000, Dentelure = '13', " &
             "Impression = 'Typo', Graveur = 'Piel', Utilisateur1 = 'Mazelin' WHERE Clef = 1")
        Lire("UPDATE Timbres SET Observation = 'Manque' WHERE Clef = 3")
        ' The photo is looked for as Photos/<country>/N<number>.jpg. A 30x20 bitmap lets the width
        ' check prove that the file was loaded.
        Directory.CreateDirectory(Path.Combine(Dossier, "Photos", "France"))
        Using Photo As New Bitmap(30, 20) : Photo.Save(Path.Combine(Dossier, "Photos", "France", "N1.jpg"), Imaging.ImageFormat.Jpeg) : End Using
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Fiche.Liste_Années.SelectedIndex = 0
                  Fiche.Liste_Timbres.SelectedIndex = 0
                  ' Cotes are shown with two decimals and the euro sign, ISO dates as
                  ' day/month/year, a null Lot as empty, and Utilisateur1 in ComboBox_Dessinateur.
                  Assert.Equal({"1", "1950", "10c rouge", "Cérès", "18,50 €", "2,00 €", "Note", "14/07/1950", "02/01/1951", "5000", "13", "Typo", "Piel", "France", "", "Mazelin"},
                               {Fiche.TextBox_Numero_Timbre.Text, Fiche.TextBox_Année.Text, Fiche.TextBox_ValeurCouleur.Text, Fiche.TextBox_Description.Text,
                                Fiche.TextBox_CoteNeuf.Text, Fiche.TextBox_CoteOblitere.Text, Fiche.RichTextBox_Observation.Text, Fiche.TextBox_DateEmission.Text,
                                Fiche.TextBox_DateRetrait.Text, Fiche.TextBox_Tirage.Text, Fiche.ComboBox_Dentelure.Text, Fiche.ComboBox_Impression.Text,
                                Fiche.ComboBox_Graveur.Text, Fiche.ComboBox_Pays.Text, Fiche.ComboBox_Lots.Text, Fiche.ComboBox_Dessinateur.Text})
                  Assert.EndsWith("N1.jpg", Fiche.PictureBox_Timbre.ImageLocation)
                  Assert.Equal(30, Fiche.PictureBox_Timbre.Image.Width)
                  Fiche.Bouton_Suivant.PerformClick()
                  Assert.Equal("2", Fiche.TextBox_Numero_Timbre.Text)
                  ' Number 2 has no file, so the missing-photo picture is used.
                  Assert.EndsWith("MANQUANT.JPG", Fiche.PictureBox_Timbre.ImageLocation)
                  ' After Bouton_M, selecting the first mancoliste entry shows row 3: its
                  ' Observation and its NbTbrTotal of 1.
                  Fiche.Bouton_M.PerformClick()
                  Fiche.ListBox_Mancoliste.SelectedIndex = 0
                  Assert.Equal("Manque", Fiche.RichTextBox_Observation.Text)
                  Assert.Equal("1", Fiche.ComboBox_NbTotal1.Text)
                  Fiche.Bouton_Précédent.PerformClick()
                  Assert.Equal("1", Fiche.TextBox_Numero_Timbre.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub Ajouter_dans_une_thématique_un_timbre_une_sélection_ou_une_année_sans_doublon()
        ' Number 1 is held twice (NbTbrTotal 2) and the others not at all.
        Dim Fiche = Démarrer_Avec({1, "1", 1950.0, "France", Nothing, 2}, {2, "2", 1950.0, "France", Nothing, 0}, {3, "3", 1950.0, "France", Nothing, 0})
        ' Thème lists each row of a lot as number/country/total, sorted by number.
        Dim Thème = Function(Lot As String) String.Join(" ", Lire("SELECT Numero || '/' || Pays || '/' || NbTbrTotal FROM Timbres WHERE Lot = '" & Lot & "' ORDER BY Numero"))
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  ' Deux timbres sélectionnés : Créer_Timbres_Thématique.
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Fiche.Liste_Années.SelectedIndex = 0
                  Fiche.Liste_Timbres.SelectedIndices.Add(0)
                  ' Two selected stamps plus a lot name make the add copy those stamps into the
                  ' lot.
                  Fiche.Liste_Timbres.SelectedIndices.Add(2)
                  Fiche.ComboBox_Lots.Text = "Fleurs"
                  Fiche.Bouton_Ajouter.PerformClick()
              End Sub)
        ' The copies of 1 and 3 are stored with NbTbrTotal 0, even though number 1 is held twice
        ' in the catalogue.
        Assert.Equal("1/France/0 3/France/0", Thème("Fleurs"))
        SurUI(Sub()
                  ' Aucun timbre sélectionné, un pays et une année : Créer_Année_Thématique, deux fois.
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Fiche.Liste_Années.SelectedIndex = 0
                  Fiche.Liste_Timbres.ClearSelected()
                  Saisir(Fiche, "France", "Oiseaux", "1950", "")
                  Fiche.Bouton_Ajouter.PerformClick()
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Fiche.Liste_Années.SelectedIndex = 0
                  Fiche.Liste_Timbres.ClearSelected()
                  Saisir(Fiche, "France", "Oiseaux", "1950", "")
                  ' This second identical add still leaves three rows in Oiseaux, so numbers
                  ' already in the lot are not copied again.
                  Fiche.Bouton_Ajouter.PerformClick()
              End Sub)
        Assert.Equal("1/France/0 2/France/0 3/France/0", Thème("Oiseaux"))
        SurUI(Sub()
                  ' Un timbre nouveau saisi dans la thématique : Ajout_Dans_Lot.
                  Fiche.Liste_Lots_Thèmes.SelectedItem = "Fleurs"
                  Fiche.Liste_Années.SelectedIndex = 0
                  Fiche.Liste_Timbres.SelectedIndex = 0
                  Saisir(Fiche, "France", "Fleurs", "1950", "9")
                  ' Adding number 9 while the theme is shown creates it inside the lot, and the
                  ' stamp list shows it at once.
                  Fiche.Bouton_Ajouter.PerformClick()
                  Assert.Equal({"1", "3", "9"}, Textes(Fiche.Liste_Timbres))
              End Sub)
        Assert.Equal("1/France/0 3/France/0 9/France/0", Thème("Fleurs"))
    End Sub

    <Fact>
    Public Sub Modifier_une_fiche_son_numéro_et_sa_photo_puis_proposer_d_enregistrer()
        ' Le n° 1, en collection, est choisi dans la liste du catalogue.
        Dim Fiche = Démarrer_Avec({1, "1", 1950.0, "France", Nothing, 1}, {2, "2", 1950.0, "France", Nothing, 0})
        ' The country photo folder is rebuilt, so only N1.jpg exists at the start.
        Dim Photos = Path.Combine(Dossier, "Photos", "France")
        If Directory.Exists(Photos) Then Directory.Delete(Photos, True)
        Directory.CreateDirectory(Photos)
        Using Photo As New Bitmap(30, 20) : Photo.Save(Path.Combine(Photos, "N1.jpg"), Imaging.ImageFormat.Jpeg) : End Using
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Cliquer(Fiche.Liste_Années, 0)
                  Cliquer(Fiche.Liste_Timbres, 0)
                  ' Renumbering 1 to 1a also renames the photo N1.jpg to N1a.jpg, as the checks at
                  ' the end show.
                  Fiche.TextBox_Numero_Timbre.Text = "1a"
                  Fiche.TextBox_ValeurCouleur.Text = "10c vermillon"
                  Fiche.TextBox_CoteNeuf.Text = "2,5"
                  Fiche.Bouton_Modifier.PerformClick()
                  Assert.Equal({"1a", "2"}, Textes(Fiche.Liste_Timbres))
                  ' Une saisie laissée en suspens : Non l'abandonne, Oui l'enregistre.
                  Cliquer(Fiche.Liste_Timbres, 1)
                  Fiche.TextBox_Description.Text = "Non"
                  ' Each answer is queued before the event that asks. OnMouseEnter on the stamp
                  ' list brings the question about the pending edit, and No drops "Non".
                  Répondre(MsgBoxResult.No)
                  Lever(Fiche.Liste_Timbres, "OnMouseEnter", EventArgs.Empty)
                  Fiche.TextBox_Description.Text = "Oui"
                  Répondre(MsgBoxResult.Yes)
                  Lever(Fiche.Liste_Timbres, "OnMouseEnter", EventArgs.Empty)
                  ' Une cote retapée pour la même somme laisse en suspens la saisie d'avant.
                  Cliquer(Fiche.Liste_Timbres, 0)
                  Fiche.TextBox_Description.Text = "Retouche"
                  ' Retyping 2,5 as 2,50 is the same amount, yet the question still comes and Yes
                  ' saves "Retouche".
                  Lever(Fiche.TextBox_CoteNeuf, "OnEnter", EventArgs.Empty)
                  Fiche.TextBox_CoteNeuf.Text = "2,50"
                  Répondre(MsgBoxResult.Yes)
                  Lever(Fiche.Liste_Timbres, "OnMouseEnter", EventArgs.Empty)
              End Sub)
        ' There is one question per OnMouseEnter, three in all.
        Assert.Equal(3, Vues.Where(Function(v) v.StartsWith("Enregistrer les modifications ?")).Count)
        ' Row 2 kept "Oui", not "Non", and its CoteNeuf reads 0.0, so saving that edit stored a
        ' zero cote. Row 1 holds every modification.
        Assert.Equal({"1a|10c vermillon|2.5|Retouche", "2||0.0|Oui"}, Lire("SELECT Numero || '|' || IFNULL(ValeurCouleur, '') || '|' || IFNULL(CoteNeuf, '') || '|' || IFNULL(Description, '') FROM Timbres ORDER BY Clef"))
        Assert.True(File.Exists(Path.Combine(Photos, "N1a.jpg")))
        Assert.False(File.Exists(Path.Combine(Photos, "N1.jpg")))
    End Sub

    <Fact>
    Public Sub Renommer_un_pays_déplace_ses_timbres_ses_listes_et_son_dossier_de_photos()
        Dim Fiche = Démarrer_Avec({1, "1", 1950.0, "France", Nothing, 0}, {2, "1", 1950.0, "France", "MANCOLISTE", 1},
                                  {3, "1", 1950.0, "France", "Fleurs", 0}, {4, "5", 1960.0, "Monaco", Nothing, 0})
        ' Folders of both names are removed, so photos left by another test cannot hide the move.
        For Each Dossier_Pays In {"France", "Gaule"}
            If Directory.Exists(Path.Combine(Dossier, "Photos", Dossier_Pays)) Then Directory.Delete(Path.Combine(Dossier, "Photos", Dossier_Pays), True)
        Next
        Directory.CreateDirectory(Path.Combine(Dossier, "Photos", "France"))
        File.WriteAllText(Path.Combine(Dossier, "Photos", "France", "N1.jpg"), "")
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  Fiche.Liste_Pays.SelectedItem = "France"
                  ' Un nom déjà pris est refusé.
                  Fiche.ComboBox_Pays.Text = "Monaco"
                  Fiche.Bouton_Modifier.PerformClick()
                  ' The refusal comes before any question, since Vues later holds a single
                  ' message.
                  Assert.Equal("Impossible de renommer « France » vers « Monaco » qui existe déjà.", Fiche.Label_Photo.Text)
                  Fiche.ComboBox_Pays.Text = "Gaule"
                  ' Ok answers the one confirmation that the rename asks for.
                  Répondre(MsgBoxResult.Ok)
                  Fiche.Bouton_Modifier.PerformClick()
                  Assert.Equal({"Gaule", "Monaco"}, Textes(Fiche.Liste_Pays))
              End Sub)
        Assert.StartsWith("Renommer un Catalogue de timbres", Vues.Single)
        ' Rows 1 and 2, the mancoliste line included, move to Gaule. Row 3, in the Fleurs lot,
        ' keeps France, and Monaco is untouched.
        Assert.Equal({"Gaule", "Gaule", "France", "Monaco"}, Lire("SELECT Pays FROM Timbres ORDER BY Clef"))
        Assert.True(File.Exists(Path.Combine(Dossier, "Photos", "Gaule", "N1.jpg")))
        ' The photo folder is moved, not copied: N1.jpg is under Gaule and the France folder is
        ' gone.
        Assert.False(Directory.Exists(Path.Combine(Dossier, "Photos", "France")))
    End Sub

    <Fact>
    Public Sub Supprimer_des_timbres_avec_leurs_lignes_M_et_D_puis_des_années_entières()
        ' Number 2 has a plain row, an M line (3) and a Fleurs row (5). 1952 has a plain row and a
        ' D line.
        Dim Fiche = Démarrer_Avec({1, "1", 1950.0, "France", Nothing, 0}, {2, "2", 1950.0, "France", Nothing, 0},
                                  {3, "2", 1950.0, "France", "MANCOLISTE", 1}, {4, "1", 1950.0, "France", "DISPOLISTE", 1},
                                  {5, "2", 1950.0, "France", "Fleurs", 0}, {6, "3", 1951.0, "France", Nothing, 0},
                                  {7, "4", 1952.0, "France", Nothing, 0}, {8, "4", 1952.0, "France", "DISPOLISTE", 1})
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Cliquer(Fiche.Liste_Années, 0)
                  ' Index 1 of the stamp list is number 2.
                  Cliquer(Fiche.Liste_Timbres, 1)
                  Fiche.ConfirmerToolStripMenuItem5.PerformClick()
                  Assert.Equal({"1"}, Textes(Fiche.Liste_Timbres))
              End Sub)
        ' Rows 2 and 3, number 2 and its mancoliste line, are gone. Its Fleurs row 5 and the other
        ' numbers remain.
        Assert.Equal({1L, 4L, 5L, 6L, 7L, 8L}, Lire("SELECT Clef FROM Timbres ORDER BY Clef").Cast(Of Long))
        SurUI(Sub()
                  Fiche.Liste_Pays.SelectedItem = "France"
                  ' Years 1951 and 1952 are selected together with no stamp, so this menu item
                  ' removes whole years.
                  Cliquer(Fiche.Liste_Années, 1)
                  Fiche.Liste_Années.SelectedIndices.Add(2)
                  Fiche.Liste_Timbres.ClearSelected()
                  Fiche.ConfirmerToolStripMenuItem4.PerformClick()
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Assert.Equal({"1950"}, Textes(Fiche.Liste_Années))
              End Sub)
        ' Rows 6, 7 and 8 are gone, including the 1952 D line, and the 1950 rows stay.
        Assert.Equal({1L, 4L, 5L}, Lire("SELECT Clef FROM Timbres ORDER BY Clef").Cast(Of Long))
    End Sub

    <Fact>
    Public Sub La_fermeture_compacte_la_base_dans_son_archive_et_le_démarrage_suivant_la_retrouve()
        Dim Fiche = Démarrer_Avec({7, "1", 1950.0, "France", Nothing, 0})
        ' No is queued for the question asked when the form closes.
        Répondre(MsgBoxResult.No)
        SurUI(Sub() Fiche.Close())
        Assert.StartsWith("Archiver la session de travail puis Quitter", Vues.Single)
        ' Closing leaves row 7 in the working base.
        Assert.Equal({7L}, Lire("SELECT Clef FROM Timbres").Cast(Of Long))
        ' L'archive de la collection 1 (Ancien_Bdd = 0) est la base compactée.
        Using Cnx As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Archives", "Timbres0.mdb")), Cmd As New SqliteCommand("SELECT Numero FROM Timbres", Cnx)
            Cnx.Open()
            ' Reading Numero from the archive proves that the row was carried into it.
            Assert.Equal("1", Cmd.ExecuteScalar)
        End Using
        Assert.False(File.Exists(Path.Combine(Dossier, "Archives", "Compact.mdb")))
        SurUI(Sub()
                  ' After Close, the default instance is a new form that reads the same base, so
                  ' the country is listed again.
                  Dim Suivante = Global.Collector.My.MyProject.Forms.Collector
                  Suivante.Show()
                  Assert.Equal({"France"}, Textes(Suivante.Liste_Pays))
              End Sub)
    End Sub

    <Fact>
    Public Sub Le_dialecte_Jet_du_catalogue_compare_sans_casse_ni_accent_et_filtre_par_LIKE()
        ' Jet compare le texte sans égard à la casse (É = é) : DISTINCT Pays, Pays = ..., LIKE 'TEXTE%', LIKE '%OLISTE'.
        Dim Fiche = Démarrer_Avec({1, "1", 1950.0, "Réunion", Nothing, 0}, {2, "2", 1950.0, "RÉUNION", Nothing, 0},
                                  {3, "texte 1", 1960.0, "réunion", Nothing, 0}, {4, "2", 1950.0, "Réunion", "mancoliste", 0},
                                  {5, "1", 1950.0, "Réunion", "Fleurs", 0})
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  ' The three spellings of Réunion make a single country.
                  Assert.Equal(1, Fiche.Liste_Pays.Items.Count)
                  Fiche.Liste_Pays.SelectedIndex = 0
                  ' Row 3, numbered 'texte 1', is left out as a text line, so its 1960 does not
                  ' appear.
                  Assert.Equal({"1950"}, Textes(Fiche.Liste_Années))
                  ' Renommer le pays emporte toutes ses lignes, « mancoliste » comprise.
                  Fiche.ComboBox_Pays.Text = "La Réunion"
                  Fiche.Bouton_Modifier.PerformClick()
                  Cliquer(Fiche.Liste_Années, 0)
                  ' Row 4's lot 'mancoliste' marks it as a mancoliste line, so only 1 and 2 are
                  ' listed.
                  Assert.Equal({"1", "2"}, Textes(Fiche.Liste_Timbres))
                  ' L'année copiée dans la thématique saisie en capitales (Créer_Année_Thématique) n'y double pas le timbre 1.
                  Fiche.Liste_Timbres.ClearSelected()
                  Saisir(Fiche, "RÉUNION", "FLEURS", "1950", "1")
                  Fiche.Bouton_Ajouter.PerformClick()
              End Sub)
        ' All four rows with Clef below 5 now read La Réunion.
        Assert.Equal({"La Réunion"}, Lire("SELECT DISTINCT Pays FROM Timbres WHERE Clef < 5").Cast(Of String))
        ' Only number 2 was added to Fleurs, because number 1 was already there in row 5.
        Assert.Equal({"1", "2"}, Lire("SELECT Numero FROM Timbres WHERE Lot = 'Fleurs' ORDER BY Numero").Cast(Of String))
    End Sub

End Class
