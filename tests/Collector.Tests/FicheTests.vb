Imports Mono.Data.Sqlite

''' <summary>
''' Fiche d'un timbre : contrôles des champs, mots-clés, menu texte, modification en masse,
''' photos, statistiques et drapeau (C6 à C9).
''' </summary>
Public Class FicheTests

    ''' <summary>Ajoute un timbre par le bouton Ajouter de la fiche, comme un utilisateur.</summary>
    Private Shared Sub Ajouter(Fiche As Global.Collector.Collector, Pays As String, Année As String, Numéro As String, Optional CoteNeuf As String = "")
        ' Clearing the list selection first means the click on Ajouter works from the typed fields
        ' alone. The lot is always emptied, so every stamp added here has a NULL lot; the
        ' mass-change test counts on this when it checks that two rows keep Lot IS NULL.
        Fiche.Liste_Timbres.ClearSelected()
        Fiche.ComboBox_Pays.Text = Pays
        Fiche.ComboBox_Lots.Text = ""
        Fiche.TextBox_Année.Text = Année
        Fiche.TextBox_Numero_Timbre.Text = Numéro
        ' The neuf cote defaults to an empty string, so callers that pass no cote leave the field
        ' blank.
        Fiche.TextBox_CoteNeuf.Text = CoteNeuf
        Fiche.Bouton_Ajouter.PerformClick()
    End Sub

    ''' <summary>Largeur de l'image de la fiche, une fois son chargement (asynchrone sous Mono) fini.</summary>
    Private Shared Function Largeur_Photo(Fiche As Global.Collector.Collector) As Integer
        ' The image is shown as InitialImage until loading ends, so this polls up to 50 times, 100
        ' ms apart (about 5 seconds in all). After a timeout the loop still falls through, and the
        ' width read is then that of the placeholder image.
        For i = 1 To 50
            If Not SurUI(Function() Fiche.PictureBox_Timbre.Image Is Fiche.PictureBox_Timbre.InitialImage) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return SurUI(Function() Fiche.PictureBox_Timbre.Image.Width)
    End Function

    <Fact>
    Public Sub Les_champs_de_la_fiche_sont_contrôlés_à_la_sortie()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  ' 31 February does not exist, so the Leave handler empties the field and writes
                  ' the date-format message in Label_Photo.
                  Fiche.TextBox_DateEmission.Text = "31/02/1950"
                  Appeler(Fiche, "TextBox_DateEmission_Leave")
                  Assert.Equal("", Fiche.TextBox_DateEmission.Text)
                  Assert.Equal("Saisir une date valide au format jj/mm/aaaa.", Fiche.Label_Photo.Text)
                  ' A real date is kept exactly as typed.
                  Fiche.TextBox_DateRetrait.Text = "14/07/1950"
                  Appeler(Fiche, "TextBox_DateRetrait_Leave")
                  Assert.Equal("14/07/1950", Fiche.TextBox_DateRetrait.Text)

                  ' The outer spaces are trimmed, the inner spaces are removed and the capital X
                  ' is lowered, so " 120 X 150 " becomes "120x150".
                  Fiche.TextBox_Numero2.Text = " 120 X 150 "
                  Appeler(Fiche, "TextBox_Numero2_Leave")
                  Assert.Equal("120x150", Fiche.TextBox_Numero2.Text)
                  ' Some well-formed dimensions are still refused. The field is emptied instead of
                  ' being normalised.
                  Fiche.TextBox_Numero2.Text = "220x10"
                  Appeler(Fiche, "TextBox_Numero2_Leave")
                  Assert.Equal("", Fiche.TextBox_Numero2.Text)

                  ' The "&" separator is refused. Unlike the date check, the alert goes to
                  ' Label_Alerte_Pochette and not to Label_Photo.
                  Fiche.ComboBox_Numero3.Text = "24 & 28"
                  Appeler(Fiche, "ComboBox_Numero3_Leave")
                  Assert.Equal("", Fiche.ComboBox_Numero3.Text)
                  Assert.Equal("Valeurs incorrectes.", Fiche.Label_Alerte_Pochette.Text)
                  ' The decimal part is dropped: "24,5 x 28" becomes "24x28" and is kept, not
                  ' refused.
                  Fiche.ComboBox_Numero3.Text = "24,5 x 28"
                  Appeler(Fiche, "ComboBox_Numero3_Leave")
                  Assert.Equal("24x28", Fiche.ComboBox_Numero3.Text)

                  ' The print run is regrouped in thousands with spaces: 1234567 gives "1 234
                  ' 567".
                  Fiche.TextBox_Tirage.Text = "1234567"
                  Appeler(Fiche, "TextBox_Tirage_Leave")
                  Assert.Equal("1 234 567", Fiche.TextBox_Tirage.Text)
                  ' 99999999999 does not fit in an Integer, so the value is clamped to
                  ' Integer.MaxValue, 2 147 483 647, and then grouped.
                  Fiche.TextBox_Tirage.Text = "99999999999"
                  Appeler(Fiche, "TextBox_Tirage_Leave")
                  Assert.Equal("2 147 483 647", Fiche.TextBox_Tirage.Text)

                  ' The handler is called directly with its sender and event arguments. A
                  ' forbidden key has its KeyChar set to ChrW(0), which drops the character, and
                  ' the forbidden-characters message is shown.
                  Dim Touche As New KeyPressEventArgs("/"c)
                  Appeler(Fiche, "TextBox_Numero_Timbre_KeyPress", Fiche.TextBox_Numero_Timbre, Touche)
                  Assert.Equal(ChrW(0), Touche.KeyChar)
                  Assert.Equal("Caractères \ / : * ? ""< > | , ; ! interdits.", Fiche.Label_Photo.Text)
                  ' The apostrophe passes when the sender is the stamp-number box.
                  Touche = New KeyPressEventArgs("'"c)
                  Appeler(Fiche, "TextBox_Numero_Timbre_KeyPress", Fiche.TextBox_Numero_Timbre, Touche)
                  Assert.Equal("'"c, Touche.KeyChar)
                  ' The same KeyPress handler reads its sender: the same apostrophe, with
                  ' TextBox_Numero2 as the sender, is cancelled.
                  Appeler(Fiche, "TextBox_Numero_Timbre_KeyPress", Fiche.TextBox_Numero2, Touche)
                  Assert.Equal(ChrW(0), Touche.KeyChar)
              End Sub)
    End Sub

    <Fact>
    Public Sub Les_mots_clés_s_ajoutent_aux_observations()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  ' The observation is emptied first, so the expected text starts with the "Thèmes
                  ' et Mots-Clés : " prefix that the first keyword adds.
                  Fiche.RichTextBox_Observation.Text = ""
                  Fiche.ComboBox_Thème.SelectedItem = "Fleurs"
                  ' Choosing a theme appends it followed by a period. The combo then returns to
                  ' index 0, so the same theme can be picked again.
                  Assert.Equal("Thèmes et Mots-Clés : Fleurs.", Fiche.RichTextBox_Observation.Text)
                  Assert.Equal(0, Fiche.ComboBox_Thème.SelectedIndex)
                  Fiche.ComboBox_Rubrique.SelectedItem = "Variété"
                  ' A second keyword, from another combo, is appended after the first with a
                  ' space, and the prefix is not repeated.
                  Assert.Equal("Thèmes et Mots-Clés : Fleurs. Variété.", Fiche.RichTextBox_Observation.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub La_dimension_proposée_passe_dans_la_pochette()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.TextBox_DimensionsProposées.Text = "30x40"
                  ' Clicking this label copies the proposed dimension into the pochette combo
                  ' unchanged.
                  Appeler(Fiche, "Label89_Click")
                  Assert.Equal("30x40", Fiche.ComboBox_Numero3.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub Le_menu_texte_copie_colle_efface_et_change_la_casse()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageCatalogue
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  Fiche.TextBox_Description.Text = "marianne de gandon"
                  ' The context-menu items act on the active control, so the description box is
                  ' made active before the menu is used.
                  Fiche.ActiveControl = Fiche.TextBox_Description
                  Fiche.TextBox_Description.Select(0, 8)
                  ' The Opening handler runs before any item is clicked, with no sender and a
                  ' fresh CancelEventArgs, as the menu would fire it when shown.
                  Appeler(Fiche, "ComboBox_ContextMenuStrip_Opening", Nothing, New ComponentModel.CancelEventArgs)
                  ' Item 6 raises the selected characters: Select(0, 8) covers "marianne", so only
                  ' that word becomes upper case.
                  Fiche.ComboBox_ContextMenuStrip6.PerformClick()
                  Assert.Equal("MARIANNE de gandon", Fiche.TextBox_Description.Text)
                  Fiche.TextBox_Description.Select(0, 8)
                  ' Item 7 lowers the same selection back.
                  Fiche.ComboBox_ContextMenuStrip7.PerformClick()
                  Assert.Equal("marianne de gandon", Fiche.TextBox_Description.Text)
                  ' In "marianne de gandon", index 12 is the "g" and 6 characters reach the end,
                  ' so the selection is "gandon". Item 3 copies it to the clipboard.
                  Fiche.TextBox_Description.Select(12, 6)
                  Fiche.ComboBox_ContextMenuStrip3.PerformClick()
                  Assert.Equal("gandon", Clipboard.GetText)
                  ' Item 5 empties the whole text, not only the selected word.
                  Fiche.ComboBox_ContextMenuStrip5.PerformClick()
                  Assert.Equal("", Fiche.TextBox_Description.Text)
                  ' Item 4 pastes the clipboard into the empty box, which gives back "gandon".
                  Fiche.ComboBox_ContextMenuStrip4.PerformClick()
                  Assert.Equal("gandon", Fiche.TextBox_Description.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub La_modification_en_masse_suit_le_champ_actif_et_copie_dans_une_thématique()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageCatalogue
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  Ajouter(Fiche, "France", "1950", "1")
                  Ajouter(Fiche, "France", "1950", "2")
                  ' Both stamps are selected at once, so the next change applies to each of them.
                  Fiche.Liste_Timbres.SetSelected(0, True)
                  Fiche.Liste_Timbres.SetSelected(1, True)
                  ' Which field the mass change copies follows the active control; here that is
                  ' the description.
                  Fiche.ActiveControl = Fiche.TextBox_Description
                  Fiche.TextBox_Description.Text = "Marianne"
                  Fiche.ComboBox_ContextMenuStrip2.PerformClick()
              End Sub)
        ' The database is read outside the UI callback, after the change has been written for both
        ' rows.
        Assert.Equal({"Marianne", "Marianne"}, Lignes("SELECT Description FROM Timbres ORDER BY Numero"))
        SurUI(Sub()
                  Fiche.Liste_Timbres.ClearSelected()
                  ' A left-button release on the year list is simulated directly before the two
                  ' stamps are selected again.
                  Appeler(Fiche, "Listes_MouseUp", Fiche.Liste_Années, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                  Fiche.Liste_Timbres.SetSelected(0, True)
                  Fiche.Liste_Timbres.SetSelected(1, True)
                  ' With the lot combo now active, the same menu item (2) works on the lot instead
                  ' of the description.
                  Fiche.ActiveControl = Fiche.ComboBox_Lots
                  Fiche.ComboBox_Lots.Text = "Fleurs"
                  Fiche.ComboBox_ContextMenuStrip2.PerformClick()
              End Sub)
        ' Setting a lot makes new rows for France nos. 1 and 2, with lot Fleurs and NbTbrTotal 0.
        Assert.Equal({"1", "2"}, Lignes("SELECT Numero FROM Timbres WHERE Lot = 'Fleurs' AND Pays = 'France' AND NbTbrTotal = 0 ORDER BY Numero"))
        ' The two original rows still have no lot, so the lot change added copies and did not move
        ' the stamps.
        Assert.Equal(2, Lignes("SELECT Clef FROM Timbres WHERE Lot IS NULL").Count)
    End Sub

    <Fact>
    Public Sub Les_statistiques_comptent_les_timbres_saisis_et_le_drapeau_s_affiche()
        Dim Fiche = Démarrer_Programme()
        Dim Drapeaux = Path.Combine(Dossier, "Photos", "Drapeaux")
        Directory.CreateDirectory(Drapeaux)
        ' A 3×2 bitmap is saved as France.bmp. Its width of 3 later proves that this file is the
        ' flag shown.
        Using Drapeau As New Bitmap(3, 2) : Drapeau.Save(Path.Combine(Drapeaux, "France.bmp"), Imaging.ImageFormat.Bmp) : End Using
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageCatalogue
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  Ajouter(Fiche, "France", "1950", "1", "2")
                  Ajouter(Fiche, "France", "1950", "2", "3")
                  Ajouter(Fiche, "Monaco", "1960", "1", "9")
                  ' With no country selected, the statistics refuse to run and only write a
                  ' message.
                  Fiche.Liste_Pays.ClearSelected()
                  Fiche.Bouton_Statistiques.PerformClick()
                  Assert.Equal("Sélectionner un pays ou une thématique avant d'exécuter le calcul.", Fiche.Label_Photo.Text)
              End Sub)
        ' France no. 1 now counts 3 owned stamps, 1 of them used, with a used cote of 0.5 and a
        ' value of 4.
        Lignes("UPDATE Timbres SET NbTbrTotal = 3, NbOblitere = 1, CoteOblitere = 0.5, Valeur = 4 WHERE Pays = 'France' AND Numero = '1'")
        SurUI(Sub()
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Assert.True(Fiche.PictureBox_Drapeau1.Visible)
                  Assert.Equal(3, Fiche.PictureBox_Drapeau1.Image.Width)
                  ' The year items are Doubles, so 1950.0 is needed to match an item.
                  Fiche.Liste_Années.SelectedItem = 1950.0
                  Fiche.Bouton_Statistiques.PerformClick()
                  ' The counts cover the whole collection: France and Monaco make 2 countries, and
                  ' the three stamps added are counted.
                  Assert.Equal("2 pays, 0 thématique(s), 3 timbres référencés.", Fiche.Label_Collection.Text)
                  Assert.Equal("Le catalogue France comporte 2 référence(s) de timbre(s).", Fiche.Label_EtatPays.Text)
                  ' Of the 3 owned stamps, 1 is used, which leaves 2 mint.
                  Assert.Equal("Je possède 3 timbre(s) dont 2 neuf(s) et 1 oblitéré(s),", Fiche.Label_NbTimbres_Pays.Text)
                  ' The cote is 2 mint × 2 (neuf cote) + 1 used × 0.5 = 4.50. The value is the
                  ' stored 4.
                  Assert.Equal("coté(s) à 4,50 €, valorisé(s) à 4,00 €.", Fiche.Label_EtatPays2.Text)
                  ' The 1950 N** total adds the neuf cotes of France nos. 1 and 2: 2 + 3 = 5.00.
                  Assert.Equal("Cote totale N** de l'année 1950 : 5,00 €.", Fiche.Label_CoteTot_Année.Text)
                  ' The mean value is 4 divided by the 3 owned stamps, which gives 1.33.
                  Assert.Equal("Valeur moyenne de chaque timbre : 1,33 €.", Fiche.Label_CoteMoyAnnée_Collection.Text)
                  Fiche.Liste_Pays.SelectedItem = "Monaco"
                  ' Monaco has no flag file, so the flag box is hidden.
                  Assert.False(Fiche.PictureBox_Drapeau1.Visible)
              End Sub)
    End Sub

    <Fact>
    Public Sub Une_photo_s_affecte_s_affiche_recto_verso_se_zoome_et_s_efface()
        Dim Fiche = Démarrer_Programme()
        Dim Scan = Path.Combine(Dossier, "Scan.jpg")
        Using Image As New Bitmap(60, 40) : Image.Save(Scan, Imaging.ImageFormat.Jpeg) : End Using
        Dim Photo = Path.Combine(Dossier, "Photos", "France", "N1.jpg")
        ' The target N1.jpg is removed first, so the later File.Exists check proves the photo was
        ' copied there.
        If File.Exists(Photo) Then File.Delete(Photo)
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageCatalogue
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  Ajouter(Fiche, "France", "1950", "1")
              End Sub)
        ' The scan path is given as the answer to the dialog that the next click opens.
        Répondre(Scan)
        SurUI(Sub() Fiche.Bouton_Chemin_Image.PerformClick())
        Assert.True(File.Exists(Photo))
        ' Only the last character of Utilisateur3 moves in these tests: P while the stamp has a
        ' photo, X once it has none.
        Assert.Equal({"XXXXQ0P"}, Lignes("SELECT Utilisateur3 FROM Timbres"))
        ' A width of 60 shows that the 60×40 scan is now the displayed image.
        Assert.Equal(60, Largeur_Photo(Fiche))
        ' Button 2 shows the verso, N1-D.jpg. That file is missing, so a message naming it appears
        ' and some other image, not the scan, is shown.
        SurUI(Sub() Fiche.Bouton_Image2.PerformClick())
        Assert.EndsWith("N1-D.jpg manquante.", SurUI(Function() Fiche.Label_Photo.Text))
        Assert.NotEqual(60, Largeur_Photo(Fiche))
        SurUI(Sub() Fiche.Bouton_Image1.PerformClick())
        Assert.Equal(60, Largeur_Photo(Fiche))
        SurUI(Sub()
                  Dim Taille = Fiche.PictureBox_Timbre.Width
                  ' The first click enlarges the picture. The second gives it back the tab width
                  ' minus 337.
                  Appeler(Fiche, "PictureBox_Timbre_Click")
                  Assert.True(Fiche.PictureBox_Timbre.Width > Taille)
                  Appeler(Fiche, "PictureBox_Timbre_Click")
                  Taille = Fiche.TabPage_Fiche.Width - 337
                  Assert.Equal(Taille, Fiche.PictureBox_Timbre.Width)
                  ' With the magnifier checked, the zoom panel is visible and a click on the
                  ' picture no longer changes its width.
                  Fiche.Bouton_Loupe.PerformClick()
                  Assert.True(Fiche.CheckBox_Loupe.Checked And Fiche.Panel_Zoom.Visible)
                  Appeler(Fiche, "PictureBox_Timbre_Click")
                  Assert.Equal(Taille, Fiche.PictureBox_Timbre.Width)
                  Fiche.Bouton_Loupe.PerformClick()
                  Assert.False(Fiche.CheckBox_Loupe.Checked Or Fiche.Panel_Zoom.Visible)
                  ' Survoler le bouton du verso montre son image, ici celle qui manque.
                  Appeler(Fiche, "AfficherToolTip_MouseEnter", Fiche.Bouton_Image2, EventArgs.Empty)
                  Assert.EndsWith("/Photos/MANQUANT-D.JPG", Fiche.PictureBox_Timbre.ImageLocation)
                  ' This menu item deletes the photo file and turns the last character of the flag
                  ' back to X.
                  Fiche.ToolStripMenuItem39.PerformClick()
              End Sub)
        Assert.False(File.Exists(Photo))
        Assert.Equal({"XXXXQ0X"}, Lignes("SELECT Utilisateur3 FROM Timbres"))
    End Sub

    <Fact>
    Public Sub Les_photos_de_l_année_se_marquent_personnelles_et_le_verso_s_efface()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageCatalogue
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  For Each Numéro In {"1", "2", "3"} : Ajouter(Fiche, "France", "1950", Numéro) : Next
              End Sub)
        Dim Photos = Directory.CreateDirectory(Path.Combine(Dossier, "Photos", "France")).FullName
        ' Stamp 1 has a recto and a verso, stamp 2 only a verso, and stamp 3 only a recto.
        For Each Nom In {"N1.jpg", "N1-D.jpg", "N2-D.jpg", "N3.jpg"}
            Using Image As New Bitmap(60, 40) : Image.Save(Path.Combine(Photos, Nom), Imaging.ImageFormat.Jpeg) : End Using
        Next
        ' Only stamps 1 and 2 are owned. Stamp 3 has NbTbrTotal 0.
        Lignes("UPDATE Timbres SET NbTbrTotal = 1 WHERE Numero <> '3'")
        SurUI(Sub()
                  Fiche.Liste_Années.SelectedItem = 1950.0
                  Fiche.MarquerLesImagesCommepersonnellesToolStripMenuItem.PerformClick()
              End Sub)
        ' Only the owned stamps are marked: stamp 2 becomes P through its verso alone, while stamp
        ' 3 stays X even though N3.jpg exists.
        Assert.Equal({"XXXXQ0P", "XXXXQ0P", "XXXXQ0X"}, Lignes("SELECT Utilisateur3 FROM Timbres ORDER BY Numero"))
        ' Le verso effacé, le timbre reste personnel tant que son recto existe.
        SurUI(Sub()
                  Fiche.Liste_Timbres.SelectedIndex = 0
                  Fiche.Bouton_Image2.PerformClick()
                  ' Item 42 deletes only the verso currently shown.
                  Fiche.ToolStripMenuItem42.PerformClick()
                  Fiche.Liste_Timbres.ClearSelected()
                  ' The selection is cleared before index 1 is chosen, so only the second stamp is
                  ' selected and acted on.
                  Fiche.Liste_Timbres.SelectedIndex = 1
                  Fiche.Bouton_Image2.PerformClick()
                  Fiche.ToolStripMenuItem42.PerformClick()
              End Sub)
        ' Both versos are gone and the rectos are kept.
        Assert.Equal({"N1.jpg", "N3.jpg"}, Directory.GetFiles(Photos).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        ' Stamp 1 keeps P because its recto remains. Stamp 2 had only a verso, so it falls back to
        ' X.
        Assert.Equal({"XXXXQ0P", "XXXXQ0X", "XXXXQ0X"}, Lignes("SELECT Utilisateur3 FROM Timbres ORDER BY Numero"))
        ' Recto et verso supprimés ensemble.
        File.Copy(Path.Combine(Photos, "N1.jpg"), Path.Combine(Photos, "N1-D.jpg"))
        SurUI(Sub()
                  Fiche.Liste_Timbres.ClearSelected()
                  Fiche.Liste_Timbres.SelectedIndex = 0
                  ' This item removes the recto and the verso together, so only N3.jpg is left and
                  ' every flag is X.
                  Fiche.ConfirmerToolStripMenuItem8.PerformClick()
              End Sub)
        Assert.Equal({"N3.jpg"}, Directory.GetFiles(Photos).Select(Function(f) Path.GetFileName(f)))
        Assert.Equal({"XXXXQ0X", "XXXXQ0X", "XXXXQ0X"}, Lignes("SELECT Utilisateur3 FROM Timbres ORDER BY Numero"))
    End Sub

    <Fact>
    Public Sub L_administrateur_écarte_les_photos_sans_timbre()
        ' Le n° 2 en double, saisi deux fois dans le catalogue.
        Dim Fiche = Démarrer_Programme("INSERT INTO Timbres (Numero, Annee, Pays, NbTbrTotal, NbOblitere, Utilisateur3) VALUES " &
                                       "('1', 1950, 'France', 0, 0, 'XXXXQ0X'), ('2', 1950, 'France', 0, 0, 'XXXXQ0X'), ('2', 1950, 'France', 0, 0, 'XXXXQ0X')")
        Dim Photos = Directory.CreateDirectory(Path.Combine(Dossier, "Photos", "France")).FullName
        ' Empty files are enough, since only the names count here: N1 matches a stamp in the base,
        ' while N7 matches none.
        For Each Nom In {"N1.jpg", "N1-D.jpg", "N7.jpg", "N7-D.jpg"}
            File.WriteAllText(Path.Combine(Photos, Nom), "")
        Next
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageRecherches
                  Fiche.Onglets.SelectedTab = Fiche.TabPageAccueil
                  ' Administrator mode is entered through the label, then the pseudo and password;
                  ' the password's Leave handler does the check.
                  Cliquer(Fiche.Label_Admin)
                  Fiche.TextBox_Pseudo.Text = "admin"
                  Fiche.MaskedTextBox_Motdepasse.Text = "pacomoki"
                  Appeler(Fiche, "MaskedTextBox_Motdepasse_Leave")
                  Fiche.ListBox_Pays_Lots.SelectedItem = "France"
                  Fiche.Bouton_Img_NA.PerformClick()
              End Sub)
        ' The four photo files are counted, and the duplicated no. 2 is reported before any file
        ' is moved.
        Assert.Equal({"Collector : 4 fichier(s) à traiter", "Collector : Numéro(s) en double :  / 2"}, Vues)
        ' Les photos du timbre 1, recto et verso, restent ; celles du 7 vont, sans leur "N", dans Temp-France.
        Assert.Equal({"N1-D.jpg", "N1.jpg"}, Directory.GetFiles(Photos).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        ' Photos with no matching stamp are moved into Temp-France and lose their leading N.
        Assert.Equal({"7-D.jpg", "7.jpg"}, Directory.GetFiles(Path.Combine(Dossier, "Photos", "Temp-France")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Sub

End Class
