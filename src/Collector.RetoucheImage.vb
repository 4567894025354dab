' Implements the image retouching tab of the Collector form. A JPG picked with the file dialog is
' shown in pbImage. Dragging over it crops the dragged area into pbNewImage, where a click either
' paints with the colour in Pinceau or picks that colour from the image. The rotation slider and
' the 90° button then work on that crop. State is shared through m_OldImage, the unrotated base
' for every rotation, and m_ImageSansHorizontales, the last result without the orange guide grid.
' nZoomEcran holds the display scale measured on the last click in pbNewImage, and Rotation
' depends on it. The same form also routes the help text of many data-entry controls into
' Label_Photo.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Math
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region " Variables Privées Principales"

    ''' <summary>
    ''' Full path of the last JPG chosen in BSelectImage_Click; it is shown in lbFileName and opened
    ''' from here.
    ''' </summary>
    Private m_ImageFileName As Object

#End Region

#Region " Variables Privées Retoucheur d'Images"
    ''' <summary>
    ''' Fits the bitmap inside Largeur on the long side while keeping the source ratio: a 400x200
    ''' source with 100x100 gives ratio 2 and 100x50, and a 200x400 source gives 50x100. The
    ''' function has no declared return type, so it returns Object. Any exception returns the source
    ''' bitmap itself, not a copy.
    ''' </summary>
    Public Shared Function RedimImage(ImageSource As Drawing.Bitmap, Largeur As Integer, Hauteur As Integer)
        Try
            Dim _Ratio, HauteurDest, LargeurDest As Double
            HauteurDest = ImageSource.Height
            LargeurDest = ImageSource.Width
            _Ratio = LargeurDest / HauteurDest

            If _Ratio >= 1 Then
                LargeurDest = Largeur
                HauteurDest = CInt(Hauteur / _Ratio)
            Else
                LargeurDest = CInt(Largeur * _Ratio)
                HauteurDest = Hauteur
            End If
            RedimImage = ImageSource.GetThumbnailImage(CInt(LargeurDest), CInt(HauteurDest), Nothing, IntPtr.Zero)
        Catch ex As Exception
            RedimImage = ImageSource : Exit Function
        End Try
    End Function

    ''' <summary>
    ''' The canvas is as large as the bigger of the two images in each direction. img2 is drawn over
    ''' img1 at img1's width and height, so it is stretched to match. Canvas areas outside img1 stay
    ''' transparent. The caller owns the returned bitmap.
    ''' </summary>
    Public Shared Function Merging_Images(img1 As System.Drawing.Image, img2 As System.Drawing.Image) As System.Drawing.Image
        Dim bmp As Bitmap = New Bitmap(Math.Max(img1.Width, img2.Width), Math.Max(img1.Height, img2.Height))
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.DrawImage(img1, 0, 0, img1.Width, img1.Height)
        g.DrawImage(img2, 0, 0, img1.Width, img1.Height)
        g.Dispose()
        Return bmp
    End Function

    ''' <summary>
    ''' Ends the drag started in pbImage. The crop is stored as m_ImageSansHorizontales so that
    ''' releasing the rotation slider can restore it. The slider returns to 0 because the new crop
    ''' is unrotated.
    ''' </summary>
    Private Sub PbImage_MouseUp(sender As Object, e As MouseEventArgs) Handles pbImage.MouseUp
        bMouseMove = False
        bZoneSelected = True
        tbRotation.Value = 0
        m_ImageSansHorizontales = pbNewImage.Image
        ' With automatic retouching checked, the crop goes through Recadrer, NoircirLesBords and
        ' Recadrer again, in that order, before Poids_Image runs.
        If CheckBox_RetAuto.Checked Then
            Recadrer(Brushes.Black)
            NoircirLesBords(Color.Black, Brushes.Black)
            Recadrer(Brushes.Black)
        End If
        Poids_Image()
    End Sub

    Private Sub PbImage_MouseMove(sender As Object, e As MouseEventArgs) Handles pbImage.MouseMove
        ' Pendant le glissé commencé par MouseDown, la zone entre le point de départ et le pointeur
        ' est recadrée de l'image d'origine dans pbNewImage ; l'image est affichée en Zoom, centrée.
        If Not bMouseMove Or IsNothing(pbImage.Image) Then Exit Sub
        m_X2 = e.X : m_Y2 = e.Y
        ' Example: a 400x300 box showing an 800x400 image gives Zoom = min(0.5, 0.75) = 0.5, a
        ' 400x200 picture, DécalageX 0 and DécalageY 50.
        Dim Zoom = Math.Min(pbImage.Width / pbImage.Image.Width, pbImage.Height / pbImage.Image.Height)
        Dim DécalageX = (pbImage.Width - pbImage.Image.Width * Zoom) / 2
        Dim DécalageY = (pbImage.Height - pbImage.Image.Height * Zoom) / 2
        ' Using Min of the start and current points lets the drag go in any direction. Max(0, …)
        ' clamps a start inside the margin to the image edge; with the example above, a drag from
        ' (0,50) to (100,150) gives X 0, Y 0 and a 200x200 source area.
        Dim X = CInt(Math.Max(0, (Math.Min(m_X1, m_X2) - DécalageX) / Zoom))
        Dim Y = CInt(Math.Max(0, (Math.Min(m_Y1, m_Y2) - DécalageY) / Zoom))
        ' The size is limited so the rectangle never passes the right or bottom edge of the image.
        Dim Largeur = CInt(Math.Min(Math.Abs(m_X2 - m_X1) / Zoom, pbImage.Image.Width - X))
        Dim Hauteur = CInt(Math.Min(Math.Abs(m_Y2 - m_Y1) / Zoom, pbImage.Image.Height - Y))
        If Largeur < 1 Or Hauteur < 1 Then Exit Sub
        pbNewImage.Image = RognerImage(pbImage.Image, X, Y, Largeur, Hauteur)
        ' The fresh crop becomes the base that later rotations and paint strokes start from.
        m_OldImage = pbNewImage.Image.Clone
    End Sub

    Private Sub PbNewImage_MouseDown(sender As Object, e As MouseEventArgs) Handles pbNewImage.MouseDown
        If IsNothing(pbNewImage.Image) Then Exit Sub
        Try
            ' This copy is used only for its size and for the pipette read; painting goes directly
            ' onto pbNewImage.Image.
            Dim BmImage As Bitmap = pbNewImage.Image.Clone
            Dim hi = BmImage.Height : Dim wi = BmImage.Width
            Dim hp = pbNewImage.Height : Dim wp = pbNewImage.Width

            Dim RapportY = hp / hi : Dim RapportX = wp / wi ' calcul du zoom vertical et horizontal
            ' The smaller of the two ratios is the Zoom-mode scale. It is kept in nZoomEcran
            ' because Rotation uses it to size the guide grid.
            nZoomEcran = RapportY
            If RapportX < RapportY Then nZoomEcran = RapportX
            Dim offsetYI = Int((hp - hi * nZoomEcran) / 2) ' bord rajouté au dessus coupé en dessous
            Dim offsetXI = Int((wp - wi * nZoomEcran) / 2) ' bord rajouté à gauche coupé à droite
            ' Turns the click into image pixels by removing the centring margin and dividing by
            ' the scale. Negative results from a click in the margin are clamped to 0.
            Dim cObjX = Math.Round(((e.X - offsetXI) * 1.006) / nZoomEcran) ' coordonnées du clic
            Dim cObjY = Math.Round(((e.Y - offsetYI) * 1.006) / nZoomEcran)
            If cObjX < 0 Then cObjX = 0
            If cObjY < 0 Then cObjY = 0
            Dim X As Integer = CInt(cObjX) : Dim Y As Integer = CInt(cObjY) ' convertion des coordonnées
            ' Brush sizes are divided by the scale so that the painted spot covers the same screen
            ' area as the blue outline from PbNewImage_MouseMove. With the slider at 10 and a
            ' scale of 0.5, this gives 18 and 36 image pixels.
            Dim taille_pincaeu As Integer = CInt((TrackBar_Pinceau.Value * 0.5 + 4) / nZoomEcran) ' taille du curseur
            Dim Trait_Hori As Integer = CInt((8 + TrackBar_Pinceau.Value) / nZoomEcran)
            Dim Trait_Vert As Integer = CInt((8 + TrackBar_Pinceau.Value) / nZoomEcran)
            ' Control.MouseButtons reads the buttons held down now, not e.Button. Any button other
            ' than the left one alone selects the pipette.
            If MouseButtons = MouseButtons.Left Then
                Dim g As Graphics = Graphics.FromImage(pbNewImage.Image)
                Dim myBrush As New SolidBrush(Pinceau)
                ' As in the outline, the circle lies above the pointer: horizontally from X−taille
                ' to X−taille+Trait_Vert, vertically from Y−Trait_Hori up to Y.
                g.FillEllipse(myBrush, X - taille_pincaeu, Y - Trait_Hori, Trait_Vert, Trait_Vert)
                g.Dispose()
                myBrush.Dispose()
                BmImage.Dispose()
                ' Keeps each paint stroke in the base used by the rotation slider.
                m_OldImage = pbNewImage.Image.Clone
            Else
                Try
                    ' Picks the colour at the vertical middle of the brush circle. A point outside
                    ' the bitmap throws, and the outer Catch then leaves Pinceau and the button
                    ' colour as they were.
                    Pinceau = BmImage.GetPixel(X, CInt(Y - Trait_Hori / 2))
                Finally
                    BmImage.Dispose()
                End Try
            End If
            Bouton_Pipette.BackColor = Pinceau
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PbNewImage_MouseMove(sender As Object, e As MouseEventArgs) Handles pbNewImage.MouseMove
        ' Refresh erases the previous outline. The outline is drawn on the control surface only,
        ' so it never reaches the image.
        pbNewImage.Refresh()
        Dim g As Graphics = sender.CreateGraphics
        Dim Trait_Hori As Integer = CInt(8 + TrackBar_Pinceau.Value)
        Dim taille_pincaeu As Integer = CInt((TrackBar_Pinceau.Value * 0.5 + 4))
        Dim Trait_Vert As Integer = CInt(TrackBar_Pinceau.Value + 8)
        ' Screen-pixel preview of the brush: with the slider at 10, the circle is 18 px wide,
        ' starting 9 px left of the pointer and 18 px above it.
        g.DrawEllipse(Pens.Blue, e.X - taille_pincaeu, e.Y - Trait_Vert, Trait_Hori, Trait_Hori)
        g.Dispose()
    End Sub

    Private Sub TbRotation_Scroll(sender As Object, e As EventArgs) Handles tbRotation.Scroll
        ' Restoring the unrotated base first means each slider position is applied fresh instead
        ' of adding up; a value of 25 gives 2.5°.
        pbNewImage.Image = m_OldImage
        Rotation(tbRotation.Value / 10)
    End Sub

    Private Sub TbRotation_MouseUp(sender As Object, e As MouseEventArgs) Handles tbRotation.MouseUp
        ' Releasing the slider shows the rotated image without the orange guide lines drawn by
        ' Rotation.
        pbNewImage.Image = m_ImageSansHorizontales
        pbNewImage.Refresh()
    End Sub

    Private Sub Rotation(angle As Double)
        If IsNothing(pbNewImage.Image) Then Exit Sub
        ' Grid spacing is 10% of the box size converted to image pixels; a 400 px high box at
        ' scale 0.5 gives one line every 80 image pixels.
        Dim Taille_Ligne_H = (0.1 * pbNewImage.Height) / nZoomEcran
        Dim Taille_Ligne_L = (0.1 * pbNewImage.Width) / nZoomEcran
        Dim Av_W = m_OldImage.Width
        Dim Av_H = m_OldImage.Height
        Try

            Dim bm As Bitmap = New Bitmap(pbNewImage.Image)
            Dim bm_return As Bitmap = New Bitmap(bm)

            Dim g As Graphics = Graphics.FromImage(bm_return)
            ' Black fill first, so the corners left uncovered by the rotated picture come out
            ' black.
            g.FillRectangle(Brushes.Black, 0, 0, bm_return.Width, bm_return.Height)

            ' Translating to the centre, rotating, and translating back turns the image about its
            ' centre instead of its top-left corner.
            g.TranslateTransform(bm.Width / 2, bm.Height / 2)
            g.RotateTransform(angle)
            g.TranslateTransform(-bm.Width / 2, -bm.Height / 2)

            g.DrawImage(bm, 0, 0)
            g.Dispose()
            pbNewImage.Image = bm_return
            ' bm is still the unrotated input, so m_OldImage stays the base for the next slider
            ' step. The grid-free rotation is saved before the lines are drawn.
            m_OldImage = bm.Clone
            m_ImageSansHorizontales = bm_return.Clone

            Dim g2 As Graphics = Graphics.FromImage(pbNewImage.Image)
            Dim redPen As New Pen(Color.Orange, 1)

            ' Orange guide lines start 40 px from the top and left edges and cover the size
            ' recorded before rotating.
            For i As Integer = 40 To Av_H Step Taille_Ligne_H
                g2.DrawRectangle(redPen, 0, i, Av_W, 1)
            Next
            For i As Integer = 40 To Av_W Step Taille_Ligne_L
                g2.DrawRectangle(redPen, i, 0, 1, Av_H)
            Next
            g2.Dispose()
            redPen.Dispose()
            pbNewImage.Refresh()
        Catch
        End Try
    End Sub


    Private Sub BSelectImage_Click(sender As System.Object, e As System.EventArgs) Handles bSelectImage.Click
        bSelectImage.Focus()
        OpenFileDialog1.Filter = "Image compressée JPG (*.jpg)|*.jpg"
        OpenFileDialog1.InitialDirectory = ""
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            m_ImageFileName = OpenFileDialog1.FileName
            lbFileName.Text = m_ImageFileName
            If lbFileName.Text.Length > 3 Then
                ' Keeps the folder part of the path, up to but not including the last separator.
                Dossier_Import_Retoucher = Path.GetDirectoryName(lbFileName.Text)
            End If
            ' chargement de l'image à retoucher
            Dim myStream As FileStream = New FileStream(m_ImageFileName, FileMode.Open, FileAccess.Read)
            Dim Taille As Long
            Try
                Dim Flux As New MemoryStream()
                myStream.CopyTo(Flux)
                Flux.Position = 0
                pbImage.Image = Image.FromStream(Flux)
                Taille = myStream.Length
                pbImage.ImageLocation = m_ImageFileName
            Finally
                myStream.Close()
            End Try
            ' Resolution is rounded up to a whole DPI. Millimetres are px × 25.4 / DPI, so 1200 px
            ' at 300 DPI gives 101.6 mm. Ko is bytes / 1024.
            Résolution = Math.Ceiling(CDbl(pbImage.Image.HorizontalResolution))
            Dim m_NewImage As New Bitmap(pbImage.Image)
            ' The DPI list is left unchanged for files whose name contains MANQUANT.
            If InStr(lbFileName.Text, "MANQUANT") = 0 Then ComboBox_DPI.Text = Résolution & " DPI"
            Label_DimScan.Text = m_NewImage.Width & " x " & m_NewImage.Height & " px à " & Résolution & " DPI = " & (25.4 * m_NewImage.Width / Résolution).ToString("F1") & " x " & (25.4 * m_NewImage.Height / Résolution).ToString("F1") & " mm - " & Format(Taille / 1024, "### ###.0") & " Ko."
            m_NewImage.Dispose()

            ' The next dialog opens in the folder of the file just chosen.
            OpenFileDialog1.InitialDirectory = Dossier_Import_Retoucher
        End If
    End Sub

    Private Sub B90_Click(sender As System.Object, e As System.EventArgs) Handles b90.Click
        sender.Focus()
        If IsNothing(pbNewImage.Image) Then Exit Sub
        Try
            ' Works only after a drag has produced a crop. Rotate270FlipNone turns the picture a
            ' quarter turn anticlockwise, in place.
            If CBool(bZoneSelected) Then
                pbNewImage.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                pbNewImage.Refresh()
                Dim bm_second As New Bitmap(pbNewImage.Image)
                tbRotation.Value = 0
                ' The turned image becomes the new rotation base, and the slider is reset to
                ' match.
                m_OldImage = bm_second.Clone
                ' DPI is parsed from text such as "300 DPI". If the text is not numeric, CInt
                ' throws and the Catch skips the label and size boxes, even though the image is
                ' already turned.
                Résolution = CInt(Trim(ComboBox_DPI.Text.Replace(" DPI", "").Replace("&", "")))
                Label_ImgRetouchée.Text = "100 x 100 px mini. " & m_OldImage.Width & " x " & m_OldImage.Height & " px à " & Résolution & " DPI = " & (25.4 * m_OldImage.Width / Résolution).ToString("F1") & " x " & (25.4 * m_OldImage.Height / Résolution).ToString("F1") & " mm."
                TextBox_Largeur.Text = pbNewImage.Image.Width
                TextBox_Hauteur.Text = pbNewImage.Image.Height
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub BNoicir_Click(sender As System.Object, e As System.EventArgs) Handles bNoicir.Click
        sender.Focus()
        ' Blackens the borders with black, the same call made during automatic retouching.
        NoircirLesBords(Color.Black, Brushes.Black)
    End Sub

    Private Sub AfficherToolTip_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    ComboBox_Qualité.MouseEnter, ComboBox_QualitéDispo.MouseEnter,
    TextBox_Année.MouseEnter, TextBox_CoteOblitere.MouseEnter, TextBox_CoteNeuf.MouseEnter, TextBox_ValeurCouleur.MouseEnter,
    ComboBox_NbNeuf.MouseEnter, ComboBox_NbOblitere.MouseEnter,
     ComboBox_NbNeuf1.MouseEnter, ComboBox_NbOblitere1.MouseEnter,
     ComboBox_NbNeuf2.MouseEnter, ComboBox_NbOblitere2.MouseEnter,
    ComboBox_QualitéManco.MouseEnter,
    TextBox_Description.MouseEnter, TextBox_Numero_Timbre.MouseEnter, ComboBox_Pays.MouseEnter, ComboBox_Lots.MouseEnter, TextBox_Tirage.MouseEnter, TextBox_DateRetrait.MouseEnter, TextBox_DateEmission.MouseEnter, ComboBox_Dentelure.MouseEnter, ComboBox_Impression.MouseEnter, ComboBox_Graveur.MouseEnter, ComboBox_Dessinateur.MouseEnter,
    Bouton_Valider_Collection.MouseEnter, Bouton_Valider_Dispoliste.MouseEnter, Bouton_Valider_Mancoliste.MouseEnter, Bouton_Appliquer.MouseEnter, Bouton_Loupe.MouseEnter,
    TextBox_DimensionsProposées.MouseEnter,
    ComboBox_Album.MouseEnter, TextBox_Numero2.MouseEnter, ComboBox_Numero3.MouseEnter, ComboBox_Thème.MouseEnter,
    Bouton_Image1.MouseEnter, Bouton_Editer.MouseEnter, Bouton_Image2.MouseEnter, RichTextBox_Observation.MouseEnter,
    CheckBox_Série.MouseEnter, Bouton_Statistiques.MouseEnter, CheckBox_SérieDispo.MouseEnter, CheckBox_SérieManco.MouseEnter, TextBox_Valeur.MouseEnter, TextBox_Valeur1.MouseEnter, TextBox_Valeur2.MouseEnter,
    Bouton_M.MouseEnter, Bouton_D.MouseEnter, Bouton_C.MouseEnter, Bouton_Précédent.MouseEnter, Bouton_Suivant.MouseEnter, Bouton_Suivant1.MouseEnter, Bouton_Précédent1.MouseEnter, Bouton_Suivant2.MouseEnter, Bouton_Précédent2.MouseEnter,
    ComboBox_Page.MouseEnter, ComboBox_Rubrique.MouseEnter,
    Label89.MouseEnter, CheckBox_TauxCollec.MouseEnter, CheckBox_TauxDispo.MouseEnter, CheckBox_TauxManco.MouseEnter, ComboBox_TauxNeufCollec.MouseEnter, ComboBox_TauxOblitCollec.MouseEnter, ComboBox_TauxNeufDispo.MouseEnter, ComboBox_TauxOblitDispo.MouseEnter, ComboBox_TauxNeufManco.MouseEnter, ComboBox_TauxOblitManco.MouseEnter, TextBox_Description.Enter, RichTextBox_Observation.Enter

        ' Also runs when TextBox_Description and RichTextBox_Observation gain focus. Each time,
        ' Label_Photo shows the control's tooltip without its closing hint line about disabling
        ' tooltips.
        Composant_Actif = Me.ActiveControl.Name
        ' The quantity combos take focus on hover. The quality combos only show their help text.
        If sender.name = "ComboBox_NbNeuf" Or sender.name = "ComboBox_NbNeuf1" Or sender.name = "ComboBox_NbNeuf2" Then
            Label_Photo.Text = ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
            sender.Focus()
        ElseIf sender.name = "ComboBox_NbOblitere" Or sender.name = "ComboBox_NbOblitere1" Or sender.name = "ComboBox_NbOblitere2" Then
            Label_Photo.Text = ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
            sender.Focus()
        ElseIf sender.name = "ComboBox_Qualité" Or sender.name = "ComboBox_QualitéManco" Or sender.name = "ComboBox_QualitéDispo" Then
            Label_Photo.Text = ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        Else
            En_Rouge = False
            Label_Photo.Text = ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
            If sender.name = "TextBox_Valeur" Then
                TextBox_Valeur.Focus()
            ElseIf sender.name = "TextBox_Valeur1" Then
                TextBox_Valeur1.Focus()
            ElseIf sender.name = "TextBox_Valeur2" Then
                TextBox_Valeur2.Focus()
            Else
                ' The current stamp picture location is kept in ImageLocationTemp before a photo
                ' preview replaces it.
                ImageLocationTemp = PictureBox_Timbre.ImageLocation
                If sender.name = "Bouton_Image2" Then
                    ' Bouton_Image2 previews the back photo and Bouton_Image1 the front one. When
                    ' the file is missing, the matching MANQUANT image from the application's
                    ' Photos folder is shown instead, with backslashes turned into slashes.
                    If File.Exists(Fichier_PhotoDos) Then PictureBox_Timbre.ImageLocation = Fichier_PhotoDos.Replace("\", "/") Else PictureBox_Timbre.ImageLocation = Dossier_Appli.Replace("\", "/") & "/Photos/MANQUANT-D.JPG"
                ElseIf sender.name = "Bouton_Image1" Then
                    If File.Exists(Fichier_Photo) Then PictureBox_Timbre.ImageLocation = Fichier_Photo.Replace("\", "/") Else PictureBox_Timbre.ImageLocation = Dossier_Appli.Replace("\", "/") & "/Photos/MANQUANT.JPG"
                ElseIf sender.name = "TextBox_Description" Then
                    If InStr(TextBox_Description.Text, vbCr) Or (TextBox_Description.Text.Length > 150) Then
                        ' The drop in length after removing vbCr is the number of line breaks: "a"
                        ' & vbCrLf & "b" & vbCrLf & "c" & vbCrLf & "d" counts 3.
                        Dim NbLignes As Integer = TextBox_Description.Text.Length - Len(Replace(TextBox_Description.Text, vbCr, ""))
                        If NbLignes > 2 Or TextBox_Description.Text.Length > 150 Then
                            ' Grows only while the box is under 50 px high, so repeated hovers
                            ' enlarge it once, together with TextBox2.
                            If TextBox_Description.Height < 50 Then
                                TextBox_Description.Height += 50
                                TextBox2.Height += 50
                            End If
                        End If
                    End If
                ElseIf sender.name = "RichTextBox_Observation" Then
                    ' RichTextBox text uses vbLf line breaks, so it counts those here. The box is
                    ' set to a fixed 86 px, with TextBox1 at 88, rather than grown step by step.
                    If InStr(RichTextBox_Observation.Text, vbLf) Or (RichTextBox_Observation.Text.Length > 180) Then
                        Dim NbLignes As Object = RichTextBox_Observation.Text.Length - Len(Replace(RichTextBox_Observation.Text, vbLf, ""))
                        If NbLignes > 2 Or RichTextBox_Observation.Text.Length > 180 Then
                            If RichTextBox_Observation.Height < 86 Then
                                RichTextBox_Observation.Height = 86
                                TextBox1.Height = 88
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
