Public Class RetoucheTests

    <Fact>
    Public Sub Une_image_ouverte_se_recadre_en_glissant_la_souris()
        Dim Fiche = Démarrer_Programme()
        Dim Fichier = Timbre("Retouche.jpg")
        SurUI(Sub()
                  Ouvrir(Fiche, Fichier)
                  Assert.Equal(Fichier, Fiche.lbFileName.Text)
                  Assert.StartsWith("600 x 400 px à ", Fiche.Label_DimScan.Text)
                  ' Glissé de la moitié gauche de l'image ; au pixel d'écran près.
                  Glisser(Fiche, 300, 400)
                  Assert.InRange(Fiche.pbNewImage.Image.Width, 297, 303)
                  Assert.InRange(Fiche.pbNewImage.Image.Height, 397, 403)
              End Sub)
    End Sub

    <Fact>
    Public Sub La_photo_du_timbre_choisi_s_ouvre_en_entrant_dans_l_onglet()
        Dim Fiche = Démarrer_Programme()
        Directory.CreateDirectory(Path.Combine(Dossier, "Photos", "France"))
        File.Copy(Timbre("N1.jpg"), Path.Combine(Dossier, "Photos", "France", "N1.jpg"), True)
        SurUI(Sub()
                  ' Le chemin que la fiche du timbre laisse (Collector.FicheImages.vb:194).
                  Fiche.GetType.GetField("Fichier_Photo_Temp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Fiche, Dossier & "\Photos\France\N1.jpg")
                  Fiche.Onglets.SelectedTab = Fiche.TabPageRetoucher
                  Assert.Equal(New Size(600, 400), Fiche.pbImage.Image.Size)
                  Assert.StartsWith("600 x 400 px à ", Fiche.Label_DimScan.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub Les_retouches_transforment_l_image_retouchée()
        Dim Fiche = Démarrer_Programme()
        Dim Fichier = Timbre("Bords.jpg")
        SurUI(Sub()
                  Ouvrir(Fiche, Fichier)
                  Glisser(Fiche, 600, 400)
                  Dim Image = Function() CType(Fiche.pbNewImage.Image, Bitmap)
                  ' Noircir les bords coupe le cadre noir : il reste le rectangle bleu de 400 x 240.
                  Fiche.bNoicir.PerformClick()
                  Dim L = Image().Width, H = Image().Height
                  Assert.InRange(L, 397, 401)
                  Assert.InRange(H, 237, 241)
                  ' Recadrer ajoute la marge de 10 px ; 90° tourne d'un quart de tour.
                  Fiche.bRecadrer.PerformClick()
                  Assert.Equal(New Size(L + 20, H + 20), Image().Size)
                  Fiche.b90.PerformClick()
                  Assert.Equal(New Size(H + 20, L + 20), Image().Size)
                  Assert.Equal(CStr(L + 20), Fiche.TextBox_Hauteur.Text)
                  ' Rotation de 10° : le coin du bleu passe dans le noir, la taille reste.
                  Assert.True(Image().GetPixel(15, 15).B > 100)
                  Fiche.tbRotation.Value = 100
                  Lever(Fiche.tbRotation, "OnScroll", EventArgs.Empty)
                  Lever(Fiche.tbRotation, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                  Assert.Equal(New Size(H + 20, L + 20), Image().Size)
                  Assert.True(Image().GetPixel(15, 15).GetBrightness < 0.1)
                  ' Redimensionner, les côtés tenus entre 100 et 4096 px.
                  Fiche.TextBox_Largeur.Text = "50"
                  Lever(Fiche.TextBox_Largeur, "OnLeave", EventArgs.Empty)
                  Assert.Equal("100", Fiche.TextBox_Largeur.Text)
                  ' Un texte collé qui n'est pas un nombre vide la case ; trop de chiffres donnent 4096.
                  Fiche.TextBox_Largeur.Text = "12 px"
                  Lever(Fiche.TextBox_Largeur, "OnLeave", EventArgs.Empty)
                  Assert.Equal("", Fiche.TextBox_Largeur.Text)
                  Fiche.TextBox_Largeur.Text = "99999999999"
                  Lever(Fiche.TextBox_Largeur, "OnLeave", EventArgs.Empty)
                  Assert.Equal("4096", Fiche.TextBox_Largeur.Text)
                  Fiche.TextBox_Largeur.Text = "200" : Fiche.TextBox_Hauteur.Text = "300"
                  Fiche.bRedimensionner.PerformClick()
                  Assert.Equal(New Size(200, 300), Image().Size)
                  ' Couleur à -33 : chaque canal du jaune central devient la moyenne des deux autres.
                  Dim Avant = Image().GetPixel(100, 150)
                  Fiche.ComboBoxRet.Text = "Couleur"
                  Fiche.Réglages_ImageRet.Value = -33
                  Lever(Fiche.Réglages_ImageRet, "OnScroll", EventArgs.Empty)
                  Lever(Fiche.Réglages_ImageRet, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                  Dim Après = Image().GetPixel(100, 150)
                  Assert.InRange(CInt(Après.B), (CInt(Avant.R) + Avant.G) \ 2 - 3, (CInt(Avant.R) + Avant.G) \ 2 + 3)
                  ' Luminosité glissée par 25 jusqu'à 50 : un quart de l'échelle (64) ajouté à chaque canal, une fois.
                  Fiche.ComboBoxRet.Text = "Luminosité"
                  For Each Valeur In {25, 50}
                      Fiche.Réglages_ImageRet.Value = Valeur
                      Lever(Fiche.Réglages_ImageRet, "OnScroll", EventArgs.Empty)
                  Next
                  Assert.InRange(CInt(Image().GetPixel(100, 150).R) - Après.R, 60, 67)
              End Sub)
    End Sub

    <Fact>
    Public Sub Pinceau_pipette_aperçu_JPEG_et_enregistrement_réservé_à_la_licence()
        Dim Fiche = Démarrer_Programme()
        Dim Fichier = Timbre("Pinceau.jpg")
        SurUI(Sub()
                  Ouvrir(Fiche, Fichier)
                  Glisser(Fiche, 600, 400)
                  ' Clic droit : la pipette ; clic gauche : le pinceau pose sa couleur.
                  Pointer(Fiche, 300, 200, MouseButtons.Right)
                  Dim Jaune = Fiche.Bouton_Pipette.BackColor
                  Assert.True(Jaune.R > 200 And Jaune.B < 80)
                  Pointer(Fiche, 150, 150, MouseButtons.Left)
                  Pointer(Fiche, 450, 150, MouseButtons.Right)
                  Assert.True(Fiche.Bouton_Pipette.BackColor.B > 150)
                  Pointer(Fiche, 150, 150, MouseButtons.Right)
                  Assert.Equal(Jaune, Fiche.Bouton_Pipette.BackColor)

                  ' Aperçu : la qualité JPEG et la résolution choisies donnent le poids et les mm.
                  Dim Temp = Path.Combine(Dossier, "Photos", "TEMP.JPG")
                  Lever(Fiche.tbCompression, "OnScroll", EventArgs.Empty)
                  Dim Poids90 = New FileInfo(Temp).Length
                  Fiche.tbCompression.Value = 10
                  Lever(Fiche.tbCompression, "OnScroll", EventArgs.Empty)
                  Assert.True(New FileInfo(Temp).Length < Poids90)
                  Fiche.ComboBox_DPI.SelectedIndex = 6
                  Assert.StartsWith("600 DPI, 10%,", Fiche.Label_Poids.Text)
                  Dim L = Fiche.pbNewImage.Image.Width, H = Fiche.pbNewImage.Image.Height
                  Assert.EndsWith($" {L} x {H} px à 600 DPI = {25.4 * L / 600:F1} x {25.4 * H / 600:F1} mm.", Fiche.Label_ImgRetouchée.Text)

                  ' En période d'évaluation, Enregistrer s'arrête sur le message de licence.
                  Dim Vus = Vues.Count
                  Fiche.bSave.PerformClick()
                  Assert.Equal(Vus + 1, Vues.Count)
                  Assert.Contains("réservé aux utilisateurs en possession d'une licence", Vues.Last)
              End Sub)
    End Sub

    <Fact>
    Public Sub Le_scanner_porte_la_page_acquise_dans_l_onglet_Retoucher()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageRetoucher
                  Fiche.Bouton_Scanner.PerformClick()
                  Assert.Equal(Path.Combine(Path.GetTempPath(), "Scan.jpg"), Fiche.lbFileName.Text)
                  Assert.Equal(New Size(1240, 1748), Fiche.pbImage.Image.Size)
                  Assert.Equal("300 DPI", Fiche.ComboBox_DPI.Text)
                  Assert.StartsWith("1240 x 1748 px à 300 DPI = 105,0 x 148,0 mm - ", Fiche.Label_DimScan.Text)
                  ' La page se recadre comme une image ouverte.
                  Glisser(Fiche, 620, 1748)
                  Assert.InRange(Fiche.pbNewImage.Image.Width, 610, 630)
              End Sub)
    End Sub

    <Fact>
    Public Sub L_avatar_prend_l_image_choisie_ou_revient_au_précédent()
        Dim Fiche = Démarrer_Programme()
        Dim Avatar = Path.Combine(Dossier, "Photos", "AVATAR-MC.JPG")
        ' Oui : le carré central, réduit à 160 px, est enregistré et affiché.
        Répondre(Timbre("Avatar.jpg"), MsgBoxResult.Yes)
        SurUI(Sub() Cliquer(Fiche.PictureBox_Avatar))
        Assert.Equal(New Size(160, 160), Taille(Avatar))
        SurUI(Sub()
                  Assert.Equal(160, Fiche.PictureBox_Avatar.BackgroundImage.Width)
                  Assert.Equal(160, Fiche.PictureBox_Accueil.BackgroundImage.Width)
              End Sub)
        ' Non : l'avatar d'avant revient.
        File.Copy(Timbre("Ancien.jpg"), Avatar, True)
        Répondre(Timbre("Autre.jpg"), MsgBoxResult.No)
        SurUI(Sub() Cliquer(Fiche.PictureBox_Avatar))
        Assert.Equal(New Size(600, 400), Taille(Avatar))
        Assert.False(File.Exists(Path.Combine(Dossier, "Photos", "AVATAR-SAUVE.JPG")))
    End Sub

    <Fact>
    Public Sub Le_pseudo_se_renomme_sur_vingt_caractères_et_refuse_un_nom_pris()
        Dim Fiche = Démarrer_Programme()
        Répondre("  Philatéliste du dimanche matin ")
        SurUI(Sub() Cliquer(Fiche.Label_Compte))
        SurUI(Sub()
                  Assert.Equal("Philatéliste du dima", Fiche.Label_Compte.Text)
                  Assert.Equal("Philatéliste du dima", Fiche.CheckedList_Utilisateurs.Items(0))
                  Assert.EndsWith(" / Philatéliste du dima", Fiche.Text)
              End Sub)
        Assert.Contains("Philatéliste du dima", File.ReadAllLines(Path.Combine(Dossier, "Archives", "Timbres.ini")))
        ' Un nom déjà pris par un autre utilisateur est refusé.
        Répondre("Utilisateur 2", MsgBoxResult.Ok)
        SurUI(Sub() Cliquer(Fiche.Label_Compte))
        Assert.Contains("est déjà utilisé", Vues.Last)
        SurUI(Sub() Assert.Equal("Philatéliste du dima", Fiche.CheckedList_Utilisateurs.Items(0)))
    End Sub

    ''' <summary>Image de timbre 600 x 400 : cadre noir, rectangle bleu de 400 x 240 à (100, 80), ovale jaune au centre.</summary>
    Private Shared Function Timbre(Nom As String) As String
        Dim Fichier = Path.Combine(Path.GetTempPath(), Nom)
        Using Image As New Bitmap(600, 400), g = Graphics.FromImage(Image)
            g.Clear(Color.Black)
            g.FillRectangle(Brushes.SteelBlue, 100, 80, 400, 240)
            g.FillEllipse(Brushes.Gold, 200, 120, 200, 160)
            Image.Save(Fichier, Imaging.ImageFormat.Jpeg)
        End Using
        Return Fichier
    End Function

    Private Shared Function Taille(Fichier As String) As Size
        Using Image = Drawing.Image.FromStream(New MemoryStream(File.ReadAllBytes(Fichier)))
            Return Image.Size
        End Using
    End Function

    ''' <summary>Onglet Retoucher, bouton Ouvrir une image, le fichier donné à la boîte de Mono.</summary>
    Private Shared Sub Ouvrir(Fiche As Global.Collector.Collector, Fichier As String)
        Répondre(Fichier)
        Fiche.Onglets.SelectedTab = Fiche.TabPageRetoucher
        Fiche.bSelectImage.PerformClick()
    End Sub

    ''' <summary>Glissé sur pbImage (affichée en Zoom, centrée) du coin haut gauche de l'image au point (X, Y) de l'image.</summary>
    Private Shared Sub Glisser(Fiche As Global.Collector.Collector, X As Integer, Y As Integer)
        Dim Boîte = Fiche.pbImage, Image = Fiche.pbImage.Image
        Dim Zoom = Math.Min(Boîte.Width / Image.Width, Boîte.Height / Image.Height)
        Dim Gauche = (Boîte.Width - Image.Width * Zoom) / 2, Haut = (Boîte.Height - Image.Height * Zoom) / 2
        Lever(Boîte, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, CInt(Gauche), CInt(Haut), 0))
        Dim Fin = New MouseEventArgs(MouseButtons.Left, 1, CInt(Gauche + X * Zoom), CInt(Haut + Y * Zoom), 0)
        Lever(Boîte, "OnMouseMove", Fin)
        Lever(Boîte, "OnMouseUp", Fin)
    End Sub

    ''' <summary>Bouton de souris enfoncé sur pbNewImage au point (X, Y) de l'image, tel que le programme le lit.</summary>
    Private Shared Sub Pointer(Fiche As Global.Collector.Collector, X As Integer, Y As Integer, Bouton As MouseButtons)
        Dim Boîte = Fiche.pbNewImage, Image = Fiche.pbNewImage.Image
        Dim Zoom = Math.Min(Boîte.Width / Image.Width, Boîte.Height / Image.Height)
        Dim Px = Int((Boîte.Width - Image.Width * Zoom) / 2) + X * Zoom / 1.006
        Dim Py = Int((Boîte.Height - Image.Height * Zoom) / 2) + Y * Zoom / 1.006
        ' Le programme lit le bouton tenu (Control.MouseButtons), que Mono tient dans XplatUIX11.MouseState.
        Dim État = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("MouseState", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        État.SetValue(Nothing, Bouton)
        Lever(Boîte, "OnMouseDown", New MouseEventArgs(Bouton, 1, CInt(Px), CInt(Py), 0))
        État.SetValue(Nothing, MouseButtons.None)
    End Sub

End Class
