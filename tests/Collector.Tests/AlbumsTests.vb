Imports Mono.Data.Sqlite

Public Class AlbumsTests

    ' Deux timbres de France 1950 : le n° 1 placé en page 01 de l'album, le n° 2 pas encore placé.
    Private Const Timbres As String = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Pays, Page, Numero2, Numero3, Utilisateur2, Utilisateur3) VALUES " &
        "('1', 1950, '15c rouge', 'Marianne', 1.5, 0.5, 1, 0, 'France', '01', '50x60', '30x40', 'Mon album', 'XXXXQ0X'), " &
        "('2', 1950, '20c bleu', 'Cérès', 2, 1, 1, 1, 'France', 'A définir', NULL, NULL, NULL, 'XXXXQ0X')"

    ''' <summary>
    ''' Opens a new connection on each call, so every read sees what the program has committed so
    ''' far. ExecuteScalar yields the first column of the first row, or Nothing when no row matches.
    ''' </summary>
    Private Shared Function Lire(Sql As String) As Object
        Using Base As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
            Base.Open()
            Using Commande As New SqliteCommand(Sql, Base)
                Return Commande.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The whole file is read again on every call, so each assertion sees the HTML as last written
    ''' after the UI change before it.
    ''' </summary>
    Private Shared Function Fichier(Nom As String) As String
        Return File.ReadAllText(Path.Combine(Dossier, Nom))
    End Function

    ' Clic sur une image (PictureBox n'a pas de PerformClick).
    ' L'onglet Albums, la France et sa première page, comme un utilisateur les choisit.
    Private Shared Function Ouvrir_Page(Optional Autres As String = "") As Global.Collector.Collector
        ' Autres is concatenated after the fixture VALUES list, so it must start with ", " and
        ' give complete rows in the same fourteen-column order.
        Dim Fiche = Démarrer_Programme(Timbres & Autres)
        SurUI(Sub()
                  ' In the base fixture only stamp 1 is on a page ('01'), so index 0 of the pages
                  ' list selects page 01.
                  Fiche.Onglets.SelectedIndex = 4
                  Fiche.ListBox_PaysAlbum.SelectedItem = "France"
                  Fiche.ListBox_PagesAlbum.SelectedIndex = 0
              End Sub)
        Return Fiche
    End Function

    <Fact>
    Public Sub A1_La_page_d_album_s_écrit_dans_Album_html_et_les_options_la_redessinent()
        Dim Fiche = Ouvrir_Page()
        SurUI(Sub()
                  ' Only stamp 1 has Page '01' and album 'Mon album'. Stamp 2, with 'A définir',
                  ' is not counted, hence "1 timbre".
                  Assert.Equal("Mon album - Page 01 - 1 timbre", Fiche.Label_Page.Text)
                  Assert.Contains("<div id=""1"" style=""position:absolute; left:", Fichier("Album.html"))
                  ' Without options the page shows no description, so the word from stamp 1's
                  ' Description must be absent. ToUpper makes the check ignore case.
                  Assert.DoesNotContain("MARIANNE", Fichier("Album.html").ToUpper)
                  ' Each option checkbox rewrites Album.html as soon as its Checked value changes,
                  ' since the file is read right after with no other action.
                  Fiche.cbNumerotation.Checked = True
                  Assert.Contains("color=black>1</font>", Fichier("Album.html"))
                  Fiche.cbTitre.Checked = True
                  Assert.Contains("<b> FRANCE </b>", Fichier("Album.html"))
                  Fiche.cbPhotos.Checked = True
                  ' Neither fixture stamp has a photo file, so the picture slot points at
                  ' MANQUANT.JPG.
                  Assert.Contains("Photos/MANQUANT.JPG", Fichier("Album.html"))
              End Sub)
    End Sub

    <Fact>
    Public Sub A2_L_année_en_photos_et_en_bandes()
        ' Adds stamp 3 (France 1951) and stamp 7 (Monaco 1960), so each country has a year apart
        ' from France's 1950.
        Dim Fiche = Ouvrir_Page(", ('3', 1951, '30c vert', NULL, 1, 1, 0, 0, 'France', NULL, NULL, NULL, NULL, 'XXXXQ0X'), ('7', 1960, '1F gris', NULL, 1, 1, 0, 0, 'Monaco', NULL, NULL, NULL, NULL, 'XXXXQ0X')")
        SurUI(Sub()
                  ' Tab 1 of the album tabs is the view whose output is read from Annee.html.
                  Fiche.TabControl_Albums.SelectedIndex = 1
                  ' Sous Mono, le Click de la liste vient après son changement de sélection.
                  Fiche.ListBox_AnnéesAlbum.SelectedItem = 1951.0
                  Cliquer(Fiche.ListBox_AnnéesAlbum)
                  ' Stamp 3 is the only France stamp of 1951, hence "1 timbre".
                  Assert.Contains("<b>FRANCE - 1951 - 1 timbre", Fichier("Annee.html"))
                  Fiche.ListBox_PaysAlbum.SelectedItem = "Monaco"
                  Fiche.ListBox_AnnéesAlbum.SelectedItem = 1960.0
                  Cliquer(Fiche.ListBox_AnnéesAlbum)
                  Assert.Contains("<b>MONACO - 1960 - 1 timbre", Fichier("Annee.html"))
                  Fiche.ListBox_PaysAlbum.SelectedItem = "France"
                  Fiche.ListBox_AnnéesAlbum.SelectedItem = 1950.0
                  ' France 1950 holds stamps 1 and 2, placed or not, so this view counts 2 and
                  ' prints stamp 2's value and description.
                  Assert.Contains("<b>FRANCE - 1950 - 2 timbres - </b>", Fichier("Annee.html"))
                  Assert.Contains("n° 2 - 20c bleu<br>Cérès", Fichier("Annee.html"))
                  Fiche.TabControl_Albums.SelectedIndex = 2
                  ' Clearing the selection first makes reselecting 1950 a real change, so tab 2
                  ' rewrites Timbre.html.
                  Fiche.ListBox_AnnéesAlbum.SelectedIndex = -1
                  Fiche.ListBox_AnnéesAlbum.SelectedItem = 1950.0
                  Assert.Contains("<b>FRANCE - 1950 - 2 timbres - </b>", Fichier("Timbre.html"))
              End Sub)
    End Sub

    <Fact>
    Public Sub A3_Un_timbre_placé_sur_une_page_paraît_dans_la_mise_en_page()
        Dim Fiche = Ouvrir_Page()
        SurUI(Sub()
                  ' The stamp card is on tab 1. Its inner tab 2 holds the page, position, size and
                  ' album fields that Bouton_Appliquer writes back to stamp 2's row.
                  Fiche.Onglets.SelectedIndex = 1
                  Fiche.Liste_Pays.SelectedItem = "France"
                  Fiche.Liste_Années.SelectedIndex = 0
                  Fiche.Liste_Timbres.SelectedItem = "2"
                  Fiche.TabControl_Fiche.SelectedIndex = 2
                  Fiche.ComboBox_Page.Text = "01"
                  Fiche.TextBox_Numero2.Text = "100x60"
                  Fiche.ComboBox_Numero3.Text = "30x40"
                  Fiche.ComboBox_Album.Text = "Mon album"
                  Fiche.Bouton_Appliquer.PerformClick()
              End Sub)
        ' The four columns are checked in one string: Page, Numero2, Numero3 and Utilisateur2, as
        ' typed into the card.
        Assert.Equal("01|100x60|30x40|Mon album", Lire("SELECT Page || '|' || Numero2 || '|' || Numero3 || '|' || Utilisateur2 FROM Timbres WHERE Numero = '2'"))
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 4
                  ' Setting -1 and then 0 makes the page selection change again, so the page is
                  ' rebuilt with the newly placed stamp 2.
                  Fiche.ListBox_PagesAlbum.SelectedIndex = -1
                  Fiche.ListBox_PagesAlbum.SelectedIndex = 0
                  ' The MiseEnPage form lists the stamps of the selected page in the order 1 then
                  ' 2, and the label now counts two.
                  Assert.Equal({"1", "2"}, Global.Collector.My.MyProject.Forms.MiseEnPage.Liste_Timbres_Page.Items.Cast(Of String))
                  Assert.Equal("Mon album - Page 01 - 2 timbres", Fiche.Label_Page.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub A4_Les_textes_de_la_page_se_créent_se_modifient_se_déplacent_et_se_suppriment()
        Dim Fiche = Ouvrir_Page()
        ' SurUI returns the function's value, so MEP is the default MiseEnPage instance, and every
        ' later block of this test uses it.
        Dim MEP = SurUI(Function() Global.Collector.My.MyProject.Forms.MiseEnPage)
        SurUI(Sub()
                  Fiche.cbTextes.Checked = True
                  Fiche.Bouton_Texte.PerformClick()
                  Assert.True(MEP.Visible)
                  ' The position box starts at 50x60, the same value as stamp 1's Numero2 in the
                  ' fixture.
                  Assert.Equal("50x60", MEP.TextBox_XYTexte.Text)
                  MEP.Bouton_AjoutTexte.PerformClick()
                  MEP.TextBox_Texte.Text = "Second"
                  ' The first add keeps the default text. The second uses "Second" and is numbered
                  ' TEXTE-02, after TEXTE-01.
                  MEP.Bouton_AjoutTexte.PerformClick()
                  Assert.Equal({"TEXTE-01", "TEXTE-02"}, MEP.Liste_Textes.Items.Cast(Of String))
                  ' In the HTML, each space of the default text is written as &nbsp.
                  Assert.Contains(">Mon&nbspnouveau&nbsptexte&nbspest&nbspici</font>", Fichier("Album.html"))
              End Sub)
        ' A text is stored as a Timbres row with Annee 1000, the page, its position in Numero2 and
        ' its style in ValeurCouleur: size, colour and the alignment letter L.
        Assert.Equal("1000|01|10x65|10px-#000000-L", Lire("SELECT CAST(Annee AS INTEGER) || '|' || Page || '|' || Numero2 || '|' || ValeurCouleur FROM Timbres WHERE Numero = 'TEXTE-01'"))
        ' Deux modifications de suite du premier texte : gras, centré, puis un autre texte.
        SurUI(Sub()
                  MEP.Liste_Textes.SelectedItem = "TEXTE-01"
                  MEP.TextBox_Texte.Text = "Titre"
                  MEP.cbGras.Checked = True
                  MEP.cbCentre.Checked = True
                  ' The alignment boxes exclude each other, so checking the centre box clears the
                  ' left box.
                  Assert.False(MEP.cbGauche.Checked)
                  ' The bold box changes the editing font before anything is saved.
                  Assert.True(MEP.TextBox_Texte.Font.Bold)
                  MEP.Bouton_ModTexte.PerformClick()
                  MEP.Liste_Textes.SelectedItem = "TEXTE-01"
                  MEP.TextBox_Texte.Text = "Titre de la page"
                  MEP.Bouton_ModTexte.PerformClick()
              End Sub)
        ' The second change replaces only the text. The style from the first change remains, with
        ' G after checking bold and C after checking centre.
        Assert.Equal("Titre de la page|10px-G#000000-C", Lire("SELECT Observation || '|' || ValeurCouleur FROM Timbres WHERE Numero = 'TEXTE-01'"))
        Assert.Equal("Second", Lire("SELECT Observation FROM Timbres WHERE Numero = 'TEXTE-02'"))
        ' Déplacer d'un pas vers le bas, aligner à gauche sur l'autre texte, puis supprimer.
        SurUI(Sub()
                  MEP.Liste_Textes.SelectedItem = "TEXTE-02"
                  ' PictureBas moves the selected text one step down.
                  Cliquer(MEP.PictureBas)
              End Sub)
        ' The move is stored in Numero2 without any click on Bouton_ModTexte.
        Assert.Equal("10x75", Lire("SELECT Numero2 FROM Timbres WHERE Numero = 'TEXTE-02'"))
        SurUI(Sub()
                  MEP.Liste_Textes.SelectedItem = "TEXTE-01"
                  MEP.Bouton_SupTexte.PerformClick()
                  Assert.Equal({"TEXTE-02"}, MEP.Liste_Textes.Items.Cast(Of String))
                  ' With TEXTE-01 gone, this second click still deletes the remaining text, as the
                  ' count below confirms.
                  MEP.Bouton_SupTexte.PerformClick()
              End Sub)
        ' SQLite returns COUNT(*) as a 64-bit integer, so the expected value is 0L to match the
        ' boxed result of ExecuteScalar.
        Assert.Equal(0L, Lire("SELECT COUNT(*) FROM Timbres WHERE Numero LIKE 'TEXTE%'"))
    End Sub

    <Fact>
    Public Sub A4_Copie_vers_la_page_suivante_centrage_vertical_et_préface()
        ' Stamp 3 on page '02' gives page 01 a following page for the copy to land on.
        Dim Fiche = Ouvrir_Page(", ('3', 1951, '1f vert', 'Coq', 3, 1, 0, 0, 'France', '02', '20x200', '30x40', 'Mon album', 'XXXXQ0X')")
        Dim MEP = SurUI(Function() Global.Collector.My.MyProject.Forms.MiseEnPage)
        SurUI(Sub()
                  Fiche.Bouton_Texte.PerformClick()
                  MEP.cbCentre.Checked = True
                  MEP.Bouton_AjoutTexte.PerformClick()
                  MEP.Liste_Textes.SelectedItem = "TEXTE-01"
                  ' Copying TEXTE-01 writes a second row with the same Numero on page 02.
                  MEP.Bouton_CopieTexte.PerformClick()
              End Sub)
        Assert.Equal("Mon nouveau texte est ici", Lire("SELECT Observation FROM Timbres WHERE Numero = 'TEXTE-01' AND Page = '02'"))
        ' La copie garde le style du texte, centrage compris.
        Assert.EndsWith("-C", Lire("SELECT ValeurCouleur FROM Timbres WHERE Numero = 'TEXTE-01' AND Page = '01'"))
        Assert.Equal(Lire("SELECT ValeurCouleur FROM Timbres WHERE Numero = 'TEXTE-01' AND Page = '01'"), Lire("SELECT ValeurCouleur FROM Timbres WHERE Numero = 'TEXTE-01' AND Page = '02'"))
        ' Un timbre centré verticalement dans le cadre de 260 : (297 - 260 - 24) / 2 + 284 / 2 - 40 / 2.
        SurUI(Sub()
                  Fiche.ListBox_PagesAlbum.SelectedIndex = 0
                  MEP.Liste_Timbres_Page.SelectedItem = "1"
                  Cliquer(MEP.PictureAlignVertical)
              End Sub)
        ' Worked with stamp 1's Numero3 of 30x40: (297 - 260 - 24) / 2 = 6.5, plus 142, minus 20,
        ' gives 128.5, which is stored as 128. The x value 50 from 50x60 is kept.
        Assert.Equal("50x128", Lire("SELECT Numero2 FROM Timbres WHERE Numero = '1'"))
        SurUI(Sub() Fiche.Bouton_Préface.PerformClick())
        ' Préface adds a row on the page '-PRÉFACE-' with a default text and a 12px style that
        ' carries G and C as a bold centred text does. That page then becomes the selected one.
        Assert.Equal("Rédiger la page de garde de l'Album virtuel.|12px-GS#000000-C", Lire("SELECT Observation || '|' || ValeurCouleur FROM Timbres WHERE Page = '-PRÉFACE-'"))
        SurUI(Sub() Assert.Equal("-PRÉFACE-", Fiche.ListBox_PagesAlbum.SelectedItem))
    End Sub

    <Fact>
    Public Sub A5_Le_diaporama_feuillette_les_pages_en_plein_écran()
        Dim Fiche = Ouvrir_Page(", ('3', 1951, '1f vert', 'Coq', 3, 1, 0, 0, 'France', '02', '20x200', '30x40', 'Mon album', 'XXXXQ0X')")
        SurUI(Sub()
                  ' The file is deleted first, so the wait below can only succeed if the slideshow
                  ' writes Album.html again.
                  File.Delete(Path.Combine(Dossier, "Album.html"))
                  Fiche.Bouton_Feuilleter.PerformClick()
                  Assert.True(Fiche.Bouton_Pleinecran.Visible)
                  Assert.True(Attendre(Function() File.Exists(Path.Combine(Dossier, "Album.html"))))
                  ' The first full-screen click puts the album's country in the window title. The
                  ' second click leaves the slideshow: the button reads Feuilleter again and
                  ' Timer_3s is stopped.
                  Fiche.Bouton_Pleinecran.PerformClick()
                  Assert.Equal(" PHILA-Collector - Diaporama de l'Album virtuel France", Fiche.Text)
                  Fiche.Bouton_Pleinecran.PerformClick()
                  Assert.Equal("Feuilleter", Fiche.Bouton_Feuilleter.Text)
                  Assert.False(Fiche.Timer_3s.Enabled)
              End Sub)
    End Sub

    <Fact>
    Public Sub A6_Aperçu_police_des_textes_et_taille_du_cadre()
        Dim Fiche = Ouvrir_Page()
        SurUI(Sub()
                  Fiche.cbTitre.Checked = True
                  ' The chosen font goes into the page's font tags and is saved under
                  ' PoliceAlbums, which is checked after the UI block.
                  Fiche.ComboBox_Polices.SelectedItem = "Georgia"
                  Fiche.ListBox_PagesAlbum.SelectedIndex = 0
                  Assert.Contains("<font face=""Georgia""", Fichier("Album.html"))
                  Fiche.ComboBox_Cadre.SelectedItem = "200x280"
                  ' Choosing the 200x280 frame changes the page drawing and stores its first
                  ' figure, 200, as LCadre.
                  Assert.Contains("Width=760px; height=2px;", Fichier("Album.html"))
                  ' Le filigrane choisi (panneau des options, bouton actif sur l'onglet des pages) est copié en
                  ' Photos/FILIGRANE.JPG, que la page affiche ; les perforations, écrites au démarrage, de même.
                  Fiche.TabControl_Albums.SelectedIndex = 1
                  Fiche.TabControl_Albums.SelectedIndex = 0
                  Fiche.Bouton_Retouche.PerformClick()
                  Using Image As New Bitmap(20, 20) : Image.Save(Path.Combine(Dossier, "fond.jpg"), Imaging.ImageFormat.Jpeg) : End Using
                  ' Répondre receives the image path before the click that asks for a watermark
                  ' file.
                  Répondre(Path.Combine(Dossier, "fond.jpg"))
                  Fiche.Bouton_Choix_Philigrane.PerformClick()
                  Fiche.cbPhiligrane.Checked = True
                  Assert.Contains("url('./Photos/FILIGRANE.JPG')", Fichier("Album.html"))
                  Fiche.cbPhiligrane.Checked = False
                  Fiche.cbPerforations.Checked = True
                  Assert.Contains("url('./Photos/PERFORATIONS.JPG')", Fichier("Album.html"))
                  ' L'aperçu avant impression du WebBrowser n'existe pas sous Mono : seuls les réglages de page écrits avant se vérifient.
                  Assert.Throws(Of NotImplementedException)(Sub() Fiche.Bouton_ImpPage.PerformClick())
              End Sub)
        ' These registry reads run after the UI block has returned, so they see the values written
        ' during it.
        Assert.Equal("200", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\PHILA-Collector", "LCadre", Nothing).ToString)
        Assert.Equal("Georgia", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\PHILA-Collector", "PoliceAlbums", Nothing))
        ' margin_left under the PageSetup key is set to zero before the preview call throws.
        Assert.Equal("0.000000", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\PageSetup", "margin_left", Nothing))
    End Sub

End Class
