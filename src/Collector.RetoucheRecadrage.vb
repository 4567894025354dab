' Image retouching and list handling for the form. NoircirLesBords and Recadrer each copy the
' image in pbNewImage, build a new bitmap on a brush-filled background, and store a clone of the
' result in m_OldImage. They then refresh the pixel and millimetre readouts from the DPI chosen in
' ComboBox_DPI. BSave_Click writes that working image as a JPEG and, when it replaces the stamp's
' current photo, reloads the file into the stamp views. The selection handlers copy a selection
' into Liste_Timbres while the shared SelMultiple flag is raised, so the SelectedIndexChanged
' handlers that check it return early.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints the near-black border of the working image with couleurBord, then crops to the first
    ''' non-dark pixels found. A pixel counts as dark when R²+G²+B² is below the tolerance cubed.
    ''' With tolerance 40 the limit is 64000, so grey (100,100,100) gives 30000 and is painted,
    ''' while (150,150,150) gives 67500 and stops the scan. Any failure is swallowed by the empty
    ''' Catch, leaving the picture box as it was before the failing step.
    ''' </summary>
    Private Sub NoircirLesBords(ByVal couleurBord As Color, ByVal brushBord As System.Drawing.Brush)
        If IsNothing(pbNewImage.Image) Then Exit Sub
        Dim couleur As Color
        Dim x As Object
        Dim y As Object
        Dim Xmin As Object
        Dim Xmax As Object
        Dim Ymin As Object
        Dim Ymax As Object
        Try
            Dim mapImag1 As Bitmap = New Bitmap(pbNewImage.Image)

            Me.Cursor = Cursors.WaitCursor
            ' Pixels are read from this untouched clone while mapImag1 receives the paint, so
            ' painting one side never affects the scans of the other sides.
            m_OldImage = mapImag1.Clone
            Xmin = 1000
            Dim Rouge As Integer
            Dim Vert As Integer
            Dim Bleu As Integer
            Dim iResistance As Object
            ' Int of text that is not a number raises an error, which lands in the empty Catch
            ' before anything is painted.
            iResistance = Int(tbTolerance.Text) * Int(tbTolerance.Text) * Int(tbTolerance.Text)

            Dim YLimite As Object = CInt(mapImag1.Height - 1)
            Dim XLimite As Object = CInt(mapImag1.Width - 1)

            ' Scans each row from the left and stops at its first non-dark pixel. Xmin keeps the
            ' smallest such column over all rows. The loops start at 1, so row 0 and column 0 are
            ' never examined or painted.
            For y = 1 To YLimite
                For x = 1 To XLimite
                    couleur = m_OldImage.GetPixel(x, y)
                    Rouge = Int(couleur.R)
                    Vert = Int(couleur.G)
                    Bleu = Int(couleur.B)

                    Dim distance As Double
                    distance = (Rouge * Rouge) + (Vert * Vert) + (Bleu * Bleu)

                    If distance < iResistance Then
                        mapImag1.SetPixel(x, y, couleurBord)
                    Else
                        If x < Xmin Then 'On a trouvé un élément
                            Xmin = x
                        End If
                        Exit For
                    End If
                Next
            Next

            Xmax = 0
            ' Same scan from the right edge. Xmax keeps the largest column where a row's first
            ' non-dark pixel from the right was found.
            For y = 1 To YLimite
                For x = XLimite To 1 Step -1
                    couleur = m_OldImage.GetPixel(x, y)
                    Rouge = Int(couleur.R)
                    Vert = Int(couleur.G)
                    Bleu = Int(couleur.B)

                    Dim distance As Double
                    distance = (Rouge * Rouge) + (Vert * Vert) + (Bleu * Bleu)

                    If distance < iResistance Then
                        mapImag1.SetPixel(x, y, couleurBord)
                    Else
                        If x > Xmax Then 'On a trouvé un élément
                            Xmax = x
                        End If
                        Exit For
                    End If
                Next
            Next

            Ymin = 1000
            ' Column scans from the top give Ymin as the highest non-dark row. The bottom-up pass
            ' that follows gives Ymax the same way.
            For x = 1 To XLimite
                For y = 1 To YLimite
                    couleur = m_OldImage.GetPixel(x, y)
                    Rouge = Int(couleur.R)
                    Vert = Int(couleur.G)
                    Bleu = Int(couleur.B)

                    Dim distance As Double
                    distance = (Rouge * Rouge) + (Vert * Vert) + (Bleu * Bleu)

                    If distance < iResistance Then
                        mapImag1.SetPixel(x, y, couleurBord)
                    Else
                        If y < Ymin Then 'On a trouvé un élément
                            Ymin = y
                        End If
                        Exit For
                    End If
                Next
            Next

            Ymax = 0
            For x = 1 To XLimite
                For y = YLimite To 1 Step -1
                    couleur = m_OldImage.GetPixel(x, y)
                    Rouge = Int(couleur.R)
                    Vert = Int(couleur.G)
                    Bleu = Int(couleur.B)

                    Dim distance As Double
                    distance = (Rouge * Rouge) + (Vert * Vert) + (Bleu * Bleu)

                    If distance < iResistance Then
                        mapImag1.SetPixel(x, y, couleurBord)
                    Else
                        If y > Ymax Then 'On a trouvé un élément
                            Ymax = y
                        End If
                        Exit For
                    End If
                Next
            Next

            pbNewImage.Image = mapImag1
            m_OldImage = mapImag1.Clone

            ' The sentinels survive only when every scanned pixel was dark. The crop then falls
            ' back to the full width and height.
            If Xmin = 1000 Then Xmin = 0
            If Ymin = 1000 Then Ymin = 0

            If Xmax = 0 Then Xmax = m_OldImage.Width
            If Ymax = 0 Then Ymax = m_OldImage.Height

            ' The crop is taken from the painted copy, so dark pixels inside the box already carry
            ' couleurBord. For example, Xmin=12 and Xmax=412 give a width of 400.
            Dim rectCrop3 As New RectangleF(Xmin, Ymin, Xmax - Xmin, Ymax - Ymin)
            Dim bmpCrop3 As Bitmap = m_OldImage.Clone(rectCrop3, PixelFormat.Format32bppRgb)

            Dim Lrg As Integer = Xmax - Xmin
            Dim Hte As Integer = Ymax - Ymin

            ' The canvas is exactly the crop size and is filled with brushBord first, so any
            ' transparent area of the crop shows the brush colour.
            Dim bmpNew As New Bitmap(Lrg, Hte)
            Dim gNew As Graphics = Graphics.FromImage(bmpNew)
            gNew.FillRectangle(brushBord, 0, 0, Lrg, Hte)
            gNew.DrawImage(bmpCrop3, 0, 0)

            pbNewImage.Image = bmpNew
            pbNewImage.Refresh()
            m_OldImage = bmpNew.Clone

            ' Accepts combo text such as "300 DPI" or "&300 DPI". Each size in mm is 25.4 × pixels
            ' / DPI, so 600 px at 300 DPI reads 50.8 mm.
            Résolution = CInt(Trim(ComboBox_DPI.Text.Replace(" DPI", "").Replace("&", "")))
            Label_ImgRetouchée.Text = "100 x 100 px mini. " & m_OldImage.Width & " x " & m_OldImage.Height & " px à " & Résolution & " DPI = " & ((25.4 * pbNewImage.Image.Width) / Résolution).ToString("F1") & " x " & ((25.4 * pbNewImage.Image.Height) / Résolution).ToString("F1") & " mm."
            TextBox_Largeur.Text = pbNewImage.Image.Width
            TextBox_Hauteur.Text = pbNewImage.Image.Height
        Catch
        End Try
        ' Runs after the Try block, so the wait cursor is cleared even when the Catch swallowed an
        ' error.
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Shows the button's tooltip text without the hint about turning tooltips off. When a stamp is
    ''' selected, it instead names the file that would be replaced. CptDos 0 means the front photo
    ''' and any other value means the back photo.
    ''' </summary>
    Private Sub Bouton_Chemin_Image_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Chemin_Image.MouseEnter
        Label_Photo.Text = ToolTip_Aide.GetToolTip(Bouton_Chemin_Image).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        If Liste_Timbres.SelectedIndex <> -1 Then
            If CptDos = 0 Then
                If Not File.Exists(Fichier_Photo) Then
                    ' Backslashes are padded with spaces in the displayed path.
                    Label_Photo.Text = "Affecter l'image du timbre. " & Fichier_Photo.Replace("\", " \ ") & " est absente."
                Else
                    Label_Photo.Text = "Remplacer l'image du timbre. " & Fichier_Photo.Replace("\", " \ ")
                End If
            Else
                If Not File.Exists(Fichier_PhotoDos) Then
                    Label_Photo.Text = "Affecter l'image du dos au timbre. " & Fichier_PhotoDos.Replace("\", " \ ") & " est absente."
                Else
                    Label_Photo.Text = "Remplacer l'image de dos au timbre. " & Fichier_PhotoDos.Replace("\", " \ ")
                End If
            End If
        End If
    End Sub

    Private Sub AnnulerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnulerToolStripMenuItem.Click
        Bouton_ContextMenuStrip.Hide()
    End Sub

    ''' <summary>
    ''' Recadrer with a black brush frames the image in a black margin.
    ''' </summary>
    Private Sub BRecadrer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bRecadrer.Click
        sender.Focus()
        Recadrer(Brushes.Black)
    End Sub

    ''' <summary>
    ''' Copies the selected items of this list into Liste_Timbres by value, then shows the lists for
    ''' "M". SelMultiple is raised while Liste_Timbres changes so that handlers checking it,
    ''' including this one, exit at once. With nothing selected, Sel_Max is -1, so the loop is
    ''' skipped and Liste_Timbres is just cleared.
    ''' </summary>
    Private Sub ListBox_Mancoliste_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox_Mancoliste.SelectedIndexChanged
        If SelMultiple Then
            Exit Sub
        End If
        Dim Sel_Max As Object = ListBox_Mancoliste.SelectedItems.Count - 1
        Dim Item As Integer

        SelMultiple = True
        Liste_Timbres.ClearSelected()
        For Item = 0 To Sel_Max
            Liste_Timbres.SelectedItem = ListBox_Mancoliste.SelectedItems(Item)
        Next
        SelMultiple = False
        Liste_Sélectionnée = "M"
        Afficher_Listes_Timbres(Liste_Sélectionnée)
        AModifier = False
    End Sub

    ''' <summary>
    ''' Same mirroring as the handler above, for this list, tagging the selection "D".
    ''' </summary>
    Private Sub ListBox_Dispoliste_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox_Dispoliste.SelectedIndexChanged
        If SelMultiple Then Exit Sub
        Dim Sel_Max As Object = ListBox_Dispoliste.SelectedItems.Count - 1
        Dim Item As Integer

        SelMultiple = True
        Liste_Timbres.ClearSelected()
        For Item = 0 To Sel_Max
            Liste_Timbres.SelectedItem = ListBox_Dispoliste.SelectedItems(Item)
        Next
        SelMultiple = False
        Liste_Sélectionnée = "D"
        Afficher_Listes_Timbres(Liste_Sélectionnée)
        AModifier = False
    End Sub

    ''' <summary>
    ''' Frames the whole working image in a margin of brushBord. The extents start from sentinels
    ''' and fall straight back to 0 and the full size, so the crop always covers the entire bitmap.
    ''' </summary>
    Private Sub Recadrer(ByVal brushBord As System.Drawing.Brush)
        If IsNothing(pbNewImage.Image) Then Exit Sub
        Try
            Dim mapImag1 As Bitmap = New Bitmap(pbNewImage.Image)
            Dim Xmin As Object = CLng(1000)
            Dim Xmax As Object = CLng(0)
            Dim Ymin As Object = CLng(1000)
            Dim Ymax As Object = CLng(0)

            pbNewImage.Image = mapImag1
            m_OldImage = mapImag1.Clone
            If Xmin = 1000 Then Xmin = 0
            If Ymin = 1000 Then Ymin = 0
            If Xmax = 0 Then Xmax = m_OldImage.Width
            If Ymax = 0 Then Ymax = m_OldImage.Height

            Dim rectCrop3 As New RectangleF(Xmin, Ymin, Xmax - Xmin, Ymax - Ymin)
            Dim bmpCrop3 As Bitmap = m_OldImage.Clone(rectCrop3, PixelFormat.Format32bppRgb)

            ' Only the first two characters of tbMarge are read, so "15 px" gives 15. With that
            ' margin a 400×300 image becomes 430×330 and is drawn at (15,15). Text that is not
            ' numeric raises an error that the empty Catch swallows.
            Dim iMarge As Integer = Int(VB.Left(tbMarge.Text, 2))
            Dim Lrg As Integer = Xmax - Xmin + (2 * iMarge)
            Dim Hte As Integer = Ymax - Ymin + (2 * iMarge)

            Dim bmpNew As New Bitmap(Lrg, Hte)
            Dim gNew As Graphics = Graphics.FromImage(bmpNew)
            gNew.FillRectangle(brushBord, 0, 0, Lrg, Hte)
            gNew.DrawImage(bmpCrop3, iMarge, iMarge)

            pbNewImage.Image = bmpNew
            pbNewImage.Refresh()
            m_OldImage = bmpNew.Clone

            Résolution = CInt(Trim(ComboBox_DPI.Text.Replace(" DPI", "").Replace("&", "")))
            Label_ImgRetouchée.Text = "100 x 100 px mini. " & m_OldImage.Width & " x " & m_OldImage.Height & " px à " & Résolution & " DPI = " & ((25.4 * pbNewImage.Image.Width) / Résolution).ToString("F1") & " x " & ((25.4 * pbNewImage.Image.Height) / Résolution).ToString("F1") & " mm."
            TextBox_Largeur.Text = pbNewImage.Image.Width
            TextBox_Hauteur.Text = pbNewImage.Image.Height
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Saves the working image as a JPEG, but only when TextBox_Evaluation reports a registered
    ''' user.
    ''' </summary>
    Private Sub BSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bSave.Click
        sender.Focus()
        If InStr(TextBox_Evaluation.Text, "Utilisateur enregistré") = 0 Then
            MsgBox("L'enregistrement des images retouchées est réservé aux utilisateurs en possession d'une licence." & vbCrLf & "Rendez-vous sur www.stamps-software.example pour en acquérir une.", MsgBoxStyle.Information, "Licence PHILA-Collector nécessaire")
            Exit Sub
        End If
        Dim Répertoire, NomFichier As String
        Dim Tai As Long
        ' False from the dialog's OK until the file is written: only a failure in between is
        ' reported, not one while the saved image is shown again.
        Dim Enregistrée As Boolean = True
        If IsNothing(pbNewImage.Image) Then Exit Sub
        Répertoire = PictureBox_Timbre.ImageLocation
        Try
            SaveFileDialog1.Filter = "Image de timbre JPG (*.jpg)|*.jpg"
            SaveFileDialog1.Title = "Enregistrer une image de timbre"
            ' The dialog proposes a generic name when no reference is chosen, when lbFileName is
            ' outside Dossier_Appli (checked case-insensitively), or when it contains "MANQUANT".
            ' In those cases the front or back photo path, picked by CptDos, replaces the generic
            ' name when it exists.
            If Choix_Référence = "" Or InStr(lbFileName.Text.ToUpper, Dossier_Appli.ToUpper) = 0 Or InStr(lbFileName.Text, "MANQUANT") Then
                SaveFileDialog1.FileName = "Image_retouchée.jpg"
                If Fichier_Photo <> "" And CptDos = 0 Then
                    SaveFileDialog1.FileName = Fichier_Photo
                    SaveFileDialog1.InitialDirectory = Path.GetDirectoryName(Fichier_Photo)
                End If
                If Fichier_PhotoDos <> "" And CptDos = 1 Then
                    SaveFileDialog1.FileName = Fichier_PhotoDos
                    SaveFileDialog1.InitialDirectory = Path.GetDirectoryName(Fichier_PhotoDos)
                End If
            Else
                If Fichier_Photo <> "" And CptDos = 0 Then lbFileName.Text = Fichier_Photo.Replace(".JPG", ".jpg")
                If Fichier_PhotoDos <> "" And CptDos = 1 Then lbFileName.Text = Fichier_PhotoDos.Replace(".JPG", ".jpg")
                ' Keeps only the part after the last backslash. When there is none, InStrRev
                ' returns 0 and the whole text is kept.
                SaveFileDialog1.FileName = Mid(lbFileName.Text, InStrRev(lbFileName.Text, "\") + 1, Len(lbFileName.Text))
            End If

            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                Enregistrée = False
                Dim mapImage As Bitmap = New Bitmap(pbNewImage.Image)

                Résolution = CInt(Trim(ComboBox_DPI.Text.Replace(" DPI", "").Replace("&", "")))
                ' Stamps the chosen DPI into the JPEG so that its physical size matches the
                ' readout.
                mapImage.SetResolution(Résolution, Résolution)

                NomFichier = SaveFileDialog1.FileName.Replace(".JPG", ".jpg")
                SaveFileDialog1.InitialDirectory = Path.GetDirectoryName(NomFichier)
                ' A ".jpg" anywhere in the name counts, so "scan.jpg.bak" gets no extension added.
                If InStr(NomFichier.ToString.ToLower, ".jpg") = 0 Then NomFichier = NomFichier + ".jpg"
                Enregistrée = SaveJPGWithCompressionSetting(mapImage, NomFichier, tbCompression.Value)
                If Not Enregistrée Then Throw New IOException("Écriture impossible : " & NomFichier)

                ' Saving over the stamp's own photo reloads it from disk into every stamp view.
                ' The image is copied into a new Bitmap so that the stream can be closed
                ' afterwards. Tai keeps the file size for the readout below.
                If lbFileName.Text.ToLower = NomFichier.ToLower Then
                    ' On remplace à l'identique la photo originale par la nouvelle image
                    Dim fs_image As New FileStream(NomFichier, FileMode.Open)
                    ImageOriginale = New Bitmap(Image.FromStream(fs_image))
                    Tai = fs_image.Length
                    fs_image.Close()
                    PictureBox_Timbre.Image = ImageOriginale
                    PictureBox_Timbre.ImageLocation = NomFichier
                    PictureBox_Gestion_Catalogue.Image = ImageOriginale
                    LargeurOriginale = ImageOriginale.Width
                    HauteurOriginale = ImageOriginale.Height
                    pbImage.Image = ImageOriginale
                    Mise_A_Jour_Image_Perso("P")
                    Afficher_Timbre("P")
                    ImagePerso = "P"
                Else
                    ' Saving over the picture shown in PictureBox_Timbre only refreshes that box
                    ' and the catalogue view.
                    If NomFichier.ToLower = PictureBox_Timbre.ImageLocation.ToLower Then
                        ' On remplace l'image originale par la nouvelle image
                        Dim fs_image As New FileStream(NomFichier, FileMode.Open)
                        PictureBox_Timbre.Image = New Bitmap(Drawing.Image.FromStream(fs_image))
                        Tai = fs_image.Length
                        fs_image.Close()
                        PictureBox_Timbre.ImageLocation = NomFichier
                        PictureBox_Gestion_Catalogue.Image = PictureBox_Timbre.Image
                    End If
                End If
                mapImage.Dispose()
            End If
            ' The thumbnail path is the lower-cased photo path with "photos" replaced by
            ' "miniatures". The thumbnail is deleted even when the dialog was cancelled.
            NomFichier = PictureBox_Timbre.ImageLocation.ToLower.Replace("photos", "miniatures")
            If File.Exists(NomFichier) Then
                File.Delete(NomFichier)
            End If
            ' Tai is nonzero only after a reload from disk. The readout shows the size in Ko, so
            ' 51200 bytes shows as 50.0.
            If Tai <> 0 Then
                Dim mapImage As Bitmap = New Bitmap(pbImage.Image)
                Label_DimScan.Text = mapImage.Width & " x " & mapImage.Height & " px à " & Résolution & " DPI = " & ((25.4 * mapImage.Width) / Résolution).ToString("F1") & " x " & ((25.4 * mapImage.Height) / Résolution).ToString("F1") & " mm - " & Format(Tai / 1024, "### ###.0") & " Ko."
                mapImage.Dispose()
                AlbumsModif = True
            End If
        Catch ex As Exception
            If Not Enregistrée Then MsgBox("L'image n'a pas été enregistrée." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Enregistrer une image de timbre")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected stamps from the collection. Their keys are collected first, then their
    ''' entries are taken out of Liste_Timbres2 and ListBox_Clés_Collection, and then
    ''' Menu_Supprimer_Collection is called with those keys.
    ''' </summary>
    Private Sub SupprimerDeLaCollectionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfirmerToolStripMenuItem1.Click
        Dim Index As Integer
        Dim ValDos As Integer
        Dim ListeSélectionnée As Object
        Dim ItemsSel As Integer
        Dim ListeClés As Object
        Dim SelIndex As Object
        Dim SelIndices As Object

        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True
        AlbumsModif = True
        Index = Liste_Timbres.SelectedIndices.Count - 1
        ValDos = Liste_Timbres2.SelectedIndices.Count - 1
        Dim SelIndices1(Index) As Integer
        Dim ListeClés1(Index) As Object
        Dim SelIndices2(ValDos) As Integer
        ' Picks the item just above the current one for reselection afterwards. The string replace
        ' turns both -1, from index 0, and -2, from no selection, into 0. For example, index 5
        ' gives 4.
        SelIndex = (Liste_Timbres2.SelectedIndex - 1).ToString.Replace("-1", 0).Replace("-2", 0)

        SelMultiple = True
        Liste_Timbres.SelectedIndices.CopyTo(SelIndices1, 0) ' Copier les index sélectionnés dans la liste SelIndices1
        Liste_Timbres2.SelectedIndices.CopyTo(SelIndices2, 0) ' Copier les index sélectionnés dans la liste SelIndices2
        For ItemsSel = Index To 0 Step -1
            ListeClés1(ItemsSel) = Clés_Liste_Timbres(Liste_Timbres.SelectedIndices.Item(ItemsSel))
        Next
        ' Removal runs from the last selected index to the first, so removing one entry never
        ' shifts the positions still waiting to be removed. A failed removal is ignored and the
        ' loop continues.
        For ItemsSel = Index To 0 Step -1
            Try
                Liste_Timbres2.Items.RemoveAt(SelIndices1(ItemsSel))
                ListBox_Clés_Collection.Items.RemoveAt(SelIndices1(ItemsSel))
            Catch err As Exception
            End Try
        Next
        SelMultiple = False
        Liste_Sélectionnée = "C"
        ListeSélectionnée = ListeClés1
        Menu_Supprimer_Collection(ListeSélectionnée, Index)
        ListeClés1 = ListeSélectionnée
        Bouton_C_Click(Nothing, Nothing)

        Bouton = "Modifier"
        Select_Année()

        ' When the collection list ends up empty, the former selection is restored in
        ' Liste_Timbres with SelMultiple raised. Its SelectedIndexChanged handler is then run once
        ' by hand instead of once per item.
        If Liste_Timbres2.Items.Count = 0 Then
            SelMultiple = True
            For ItemsSel = Index To 0 Step -1
                Liste_Timbres.SelectedIndex = SelIndices1(ItemsSel)
            Next
            SelMultiple = False
            Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
        Else
            Liste_Timbres2.SelectedIndex = SelIndex
        End If
        Me.Cursor = Cursors.Default
    End Sub

End Class
