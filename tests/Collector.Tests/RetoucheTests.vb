Public Class RetoucheTests

    <Fact>
    Public Sub Une_image_ouverte_se_recadre_en_glissant_la_souris()
        Dim Fiche = Démarrer_Programme()
        Dim Fichier = Path.Combine(Path.GetTempPath(), "Retouche.jpg")
        Using Image As New Bitmap(400, 200)
            Image.Save(Fichier, Imaging.ImageFormat.Jpeg)
        End Using
        Répondre(Fichier)
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageRetoucher
                  Fiche.bSelectImage.PerformClick()
                  Assert.Equal(Fichier, Fiche.lbFileName.Text)
                  ' Mono charge ImageLocation en tâche de fond.
                  Assert.True(Attendre(Function() Fiche.pbImage.Image.Width = 400))
                  ' Glissé de la moitié gauche de l'image affichée.
                  Dim Zoom = Math.Min(Fiche.pbImage.Width / 400, Fiche.pbImage.Height / 200)
                  Dim Haut = (Fiche.pbImage.Height - 200 * Zoom) / 2
                  Dim Gauche = (Fiche.pbImage.Width - 400 * Zoom) / 2
                  Souris(Fiche.pbImage, "OnMouseDown", Gauche, Haut)
                  Souris(Fiche.pbImage, "OnMouseMove", Gauche + 200 * Zoom, Haut + 200 * Zoom)
                  Souris(Fiche.pbImage, "OnMouseUp", Gauche + 200 * Zoom, Haut + 200 * Zoom)
                  ' Au pixel d'écran près.
                  Assert.InRange(Fiche.pbNewImage.Image.Width, 197, 203)
                  Assert.InRange(Fiche.pbNewImage.Image.Height, 197, 203)
              End Sub)
    End Sub

    Private Shared Sub Souris(Contrôle As Control, Méthode As String, X As Double, Y As Double)
        GetType(Control).GetMethod(Méthode, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Contrôle, {New MouseEventArgs(MouseButtons.Left, 1, CInt(X), CInt(Y), 0)})
    End Sub

End Class
