' Scans an image through EZTwain, loads it into pbImage and reports its pixel size, DPI,
' millimetre size and file size. Colour, brightness and contrast changes from one slider are
' applied to pbNewImage through GDI+ ColorMatrix transforms. The slider's Scroll handler restores
' the image saved when the drag began, then lets one of the three Set…Ret methods replace
' pbNewImage.Image with an adjusted copy. m_ImageAvantRéglage holds that saved image between
' Scroll events until MouseUp or MouseLeave clears it. A separate refresh button rebuilds the
' downloadable-files grid and may first create a per-collection list file.
Imports System.IO
Imports System.Drawing.Imaging
Imports Collector.EZTwainLibrary

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    '																																	BOUTON SCANNER
    Private Sub Bouton_Scanner_Click(sender As Object, e As EventArgs) Handles Bouton_Scanner.Click

        sender.Focus
        ' A TWAIN source is chosen only while Scanner is 0, so later clicks reuse the stored
        ' source without asking again.
        If Scanner = 0 Then
            Scanner = EZTwain.SelectTwainsource(0)
        End If

        Dim File = EZTwain.AcquireNative(EZTwainLibrary.EZTwain.PixelTypes.RGB)

        ' When the acquisition returns an empty path, nothing is loaded and only the form is
        ' brought to the front.
        If File <> "" Then
            Dim Dimension As Long
            Dim Largeur As Single

            lbFileName.Text = File
            Dim fs As New FileStream(File, FileMode.Open)
            Dim ImageFlux As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
            ' The decoded image is copied into a new Bitmap, so the displayed picture no longer
            ' needs the stream and the decoder image can be disposed.
            pbImage.Image = New Bitmap(ImageFlux)
            Dimension = fs.Length
            Largeur = ImageFlux.HorizontalResolution
            ImageFlux.Dispose()
            pbImage.ImageLocation = File
            fs.Close()
            ' The horizontal resolution is rounded up, for example 299.9 becomes 300, and that
            ' whole value is used for every millimetre figure below.
            Résolution = Math.Ceiling(Largeur)

            ' The DPI box is updated only when the file name does not contain "MANQUANT".
            If InStr(lbFileName.Text, "MANQUANT") = 0 Then
                ComboBox_DPI.Text = Résolution & " DPI"
            End If

            Dim ImageScan As New Bitmap(pbImage.Image)
            ' Millimetres are 25.4 × pixels / DPI, so 2480 px at 300 DPI gives 210.0 mm, and the
            ' file length is shown in kilobytes (bytes / 1024).
            Label_DimScan.Text = ImageScan.Width & " x " & ImageScan.Height & " px à " & Résolution & " DPI = " & (25.4 * ImageScan.Width / Résolution).ToString("F1") & " x " & (25.4 * ImageScan.Height / Résolution).ToString("F1") & " mm - " & Format(Dimension / 1024, "### ###.0") & " Ko."
            m_ImageFileName = Dossier_Appli & "\Photos\MANQUANT.JPG"

        End If
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Each Scroll event applies the chosen matrix to the image as it was before the first Scroll
    ''' of the move, so the slider value is applied once and not on top of the previous steps.
    ''' </summary>
    Private Sub Réglages_ImageRet_Scroll(sender As Object, e As EventArgs) Handles Réglages_ImageRet.Scroll

        ' The image is saved only on the first Scroll of a drag, while m_ImageAvantRéglage is
        ' still Nothing, so every later step starts again from that same image.
        If IsNothing(m_ImageAvantRéglage) And Not IsNothing(pbNewImage.Image) Then m_ImageAvantRéglage = pbNewImage.Image.Clone
        If Not IsNothing(m_ImageAvantRéglage) Then
            ' Images also held in m_ImageSansHorizontales or m_OldImage are never disposed here,
            ' because those fields still use them.
            If pbNewImage.Image IsNot m_ImageSansHorizontales AndAlso pbNewImage.Image IsNot m_OldImage Then pbNewImage.Image.Dispose()
            pbNewImage.Image = m_ImageAvantRéglage.Clone
        End If

        ' Only the method that matches the combo text runs; with any other text, the image just
        ' returns to its state before the drag.
        If ComboBoxRet.Text = "Couleur" Then
            Call SetCouleurRet(Réglages_ImageRet.Value)
        End If

        If ComboBoxRet.Text = "Luminosité" Then
            Call SetLuminositéRet(Réglages_ImageRet.Value)
        End If

        If ComboBoxRet.Text = "Contraste" Then
            Call SetContrastRet(Réglages_ImageRet.Value)
        End If


        If IsNothing(pbNewImage.Image) Then
            Exit Sub
        End If

        Dim MyBitMapZV As New Bitmap(pbNewImage.Image)
        ' Nothing changes these bounds before they are checked, so the copied area always becomes
        ' the whole image, from 0,0 to its width and height.
        Dim X1 = 1000
        Dim X2 = 0
        Dim Y1 = 1000
        Dim Y2 = 0

        Try

            If pbNewImage.Image IsNot m_ImageSansHorizontales AndAlso pbNewImage.Image IsNot m_OldImage Then pbNewImage.Image.Dispose()
            pbNewImage.Image = MyBitMapZV
            m_OldImage = MyBitMapZV.Clone

            If X1 = 1000 Then
                X1 = 0
            End If
            If Y1 = 1000 Then
                Y1 = 0
            End If
            If X2 = 0 Then
                X2 = m_OldImage.Width
            End If
            If Y2 = 0 Then
                Y2 = m_OldImage.Height
            End If

            Dim Zone_Copie As New RectangleF(X1, Y1, X2 - X1, Y2 - Y1)
            ' The copy is taken in Format32bppRgb and drawn over a black-filled bitmap of the same
            ' size, so the displayed result has a black background behind it.
            Dim Image_Copiee As Bitmap = m_OldImage.Clone(Zone_Copie, PixelFormat.Format32bppRgb)
            Dim x As Integer = X2 - X1
            Dim y As Integer = Y2 - Y1
            Dim n2 As New Bitmap(x, y)
            Dim g1 As Graphics = Graphics.FromImage(n2)
            g1.FillRectangle(Brushes.Black, 0, 0, x, y)
            g1.DrawImage(Image_Copiee, 0, 0)
            g1.Dispose()
            Image_Copiee.Dispose()
            pbNewImage.Image = n2
            MyBitMapZV.Dispose()
            pbNewImage.Refresh()
            m_OldImage.Dispose()
            ' m_OldImage ends as a separate clone of the displayed bitmap, and Poids_Image is
            ' called only once that final image is in place.
            m_OldImage = n2.Clone

            Poids_Image()

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Slider values above 0 are divided by 80 and values below 0 by 200, then 1 is added, giving
    ''' the factor that scales R, G and B.
    ''' </summary>
    Private Sub SetContrastRet(ByVal Coeffcontrast)

        If IsNothing(pbNewImage.Image) Then
            Exit Sub
        End If

        Dim BMP = pbNewImage.Image
        Dim Contrast As Single = Coeffcontrast

        If Contrast > 0.0F Then
            Contrast /= 80.0F
            Contrast += 1.0F
        Else
            Contrast /= 200.0F
            Contrast += 1.0F
        End If

        Dim S As Single = 1.5 * Contrast - 0.5
        Dim O As Single

        ' The offset row keeps mid-grey fixed. For example, value 40 gives a factor of 1.5 and O =
        ' -0.25, and 0.5 × 1.5 − 0.25 is still 0.5. Value −100 gives 0.5 and O = 0.25.
        O = -0.5 * Contrast + 0.5
        Dim ArrayMat()() As Single =
        {
            New Single() {Contrast, 0, 0, 0, 0},
            New Single() {0, Contrast, 0, 0, 0},
            New Single() {0, 0, Contrast, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {O, O, O, 0, 1}}

        Dim CMatrix_Click As New ColorMatrix(ArrayMat)
        Dim Attrib As New ImageAttributes
        Attrib.SetColorMatrix(CMatrix_Click, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)

        ' The clone supplies a canvas of the same size, and the source is drawn onto it through
        ' the matrix. The previous image is disposed only after the new one is shown.
        IM = BMP.Clone
        Graphe = Graphics.FromImage(IM)

        Graphe.DrawImage(BMP, New Rectangle(0, 0, IM.Width, IM.Height), 0, 0, IM.Width, IM.Height, GraphicsUnit.Pixel, Attrib)
        Graphe.Dispose()
        Attrib.Dispose()

        pbNewImage.Image = IM
        If BMP IsNot m_ImageSansHorizontales AndAlso BMP IsNot m_OldImage Then BMP.Dispose()
    End Sub

    Private Sub SetCouleurRet(ByVal Coeffcontrast)

        If IsNothing(pbNewImage.Image) Then
            Exit Sub
        End If

        Dim BMP = pbNewImage.Image
        Dim Couleurdesaturer As Single = Coeffcontrast
        If Couleurdesaturer > 0.0F Then

            ' The factor is value / 33 + 1 for both signs. Value 33 gives 2.0 and A = −0.5, which
            ' strengthens colour. Value −33 gives 0 and A = 0.5, so each channel becomes the mean
            ' of the other two.
            Couleurdesaturer = Couleurdesaturer / 33.0F + 1.0F
        Else
            Couleurdesaturer = Couleurdesaturer / 33.0F + 1.0F
        End If

        ' Each output channel is a weighted sum whose weights total factor + 2A = 1, so greys (R =
        ' G = B) keep their value whatever the setting.
        Dim A As Single = (1.0F - Couleurdesaturer) / 2.0F
        Dim ArrayMat()() As Single =
        {
            New Single() {Couleurdesaturer, A, A, 0, 0},
            New Single() {A, Couleurdesaturer, A, 0, 0},
            New Single() {A, A, Couleurdesaturer, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {0, 0, 0, 0, 1}}

        Dim CMatrix_Click As New ColorMatrix(ArrayMat)
        Dim Attrib As New ImageAttributes
        Attrib.SetColorMatrix(CMatrix_Click, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)

        IM = BMP.Clone
        Graphe = Graphics.FromImage(IM)

        Graphe.DrawImage(BMP, New Rectangle(0, 0, IM.Width, IM.Height), 0, 0, IM.Width, IM.Height, GraphicsUnit.Pixel, Attrib)
        Graphe.Dispose()
        Attrib.Dispose()
        pbNewImage.Image = IM
        If BMP IsNot m_ImageSansHorizontales AndAlso BMP IsNot m_OldImage Then BMP.Dispose()

    End Sub

    Private Sub SetLuminositéRet(ByVal Coeffcontrast)

        If IsNothing(pbNewImage.Image) Then
            Exit Sub
        End If

        Dim BMP = pbNewImage.Image
        ' The fifth row adds Sombre to R, G and B on the 0–1 colour scale, so value 50 adds 0.25
        ' and value −50 takes 0.25 away.
        Dim Sombre As Single = Coeffcontrast / 200
        Dim ArrayMat()() As Single =
        {
            New Single() {1, 0, 0, 0, 0},
            New Single() {0, 1, 0, 0, 0},
            New Single() {0, 0, 1, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {Sombre, Sombre, Sombre, 0, 1}}

        Dim CMatrix_Click As New ColorMatrix(ArrayMat)
        Dim Attrib As New ImageAttributes
        Attrib.SetColorMatrix(CMatrix_Click, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)

        IM = BMP.Clone
        Graphe = Graphics.FromImage(IM)

        Graphe.DrawImage(BMP, New Rectangle(0, 0, IM.Width, IM.Height), 0, 0, IM.Width, IM.Height, GraphicsUnit.Pixel, Attrib)
        Graphe.Dispose()
        Attrib.Dispose()
        pbNewImage.Image = IM
        If BMP IsNot m_ImageSansHorizontales AndAlso BMP IsNot m_OldImage Then BMP.Dispose()

    End Sub

    Private Sub Réglages_ImageRet_MouseLeave(sender As Object, e As EventArgs) Handles Réglages_ImageRet.MouseLeave

        ' Returning to 0 makes the next drag start from a neutral position, on the image as it is
        ' now.
        Réglages_ImageRet.Value = 0
        m_ImageAvantRéglage = Nothing

    End Sub

    Private Sub Réglages_ImageRet_MouseUp(sender As Object, e As MouseEventArgs) Handles Réglages_ImageRet.MouseUp

        ' A drag ends here just as it does on leaving the slider, and setting Value in code does
        ' not raise Scroll.
        Réglages_ImageRet.Value = 0
        m_ImageAvantRéglage = Nothing

    End Sub

    '																																	BOUTON ACTUALISER
    Private Sub Bouton_Actualiser2_Click(sender As Object, e As EventArgs) Handles Bouton_Actualiser2.Click

        ' A call with no sender is ignored when the grid already has rows, so the list is rebuilt
        ' only on a real click or when the grid is empty.
        If IsNothing(sender) = True And DataGridView_BddImages.Rows.Count <> 0 Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Bouton_ImportBdd.Enabled = False
        TextBox_RechercherGrille.Text = "Saisir le texte à rechercher"
        ProgressBar_Partage.Maximum = 100
        DataGridView_BddImages.Rows.Clear()
        DataGridView_BddImages.Refresh()
        ComboBox_Fichier.SelectedIndex = 0
        TextBox_Erreur.Text = "0"
        Bouton_RechercheBDD.Enabled = False
        TabPagePartager.Refresh()

        ' One list file exists for each selected collection index. It is written only when it is
        ' missing, listing each country and then each lot or theme in upper case followed by "/0".
        Dim Fichier = Dossier_Appli & "\Archives\TELECHARGEMENTS-" & CheckedList_Collections.SelectedIndex & ".txt"

        If File.Exists(Fichier) = False Then

            Dim Writer As StreamWriter
            Writer = New StreamWriter(Fichier, True, System.Text.Encoding.UTF8)
            ' The loop counts come from the two text boxes, not from the list boxes, so the boxes
            ' must hold at least that many items.
            Dim Nbr_Eléments = CInt(TextBox_Nb_Pays.Text)
            If Nbr_Eléments > 0 Then
                For i As Integer = 0 To Nbr_Eléments - 1
                    Dim Chaîne = Liste_Pays.Items(i).ToString.ToUpper & "/0"
                    Writer.WriteLine(Chaîne)
                Next
            End If
            Nbr_Eléments = CInt(TextBox_Nb_Lots.Text)
            If Nbr_Eléments > 0 Then
                For i As Integer = 0 To Nbr_Eléments - 1
                    Dim Chaîne = Liste_Lots_Thèmes.Items(i).ToString.ToUpper & "/0"
                    Writer.WriteLine(Chaîne)
                Next
            End If
            Writer.Close()
        End If

        InitListBdd()

        ' InitListBdd reports failure by setting TextBox_Erreur to "1". The flag is then reset,
        ' the controls are enabled again, and sorting and flags are skipped.
        If TextBox_Erreur.Text = "1" Then

            TextBox_Erreur.Text = "0"
            Me.Cursor = Cursors.Default
            ComboBox_Fichier.Enabled = True
            Bouton_IMP_ANDROID.Enabled = True
            Bouton_EXP_ANDROID.Enabled = True
            Bouton_RechercheBDD.Enabled = True
            Bouton_ImportBdd.Enabled = False
            Exit Sub

        End If

        ' An empty grid skips sorting, because reading Item(6, 0) needs at least one row.
        If DataGridView_BddImages.Rows.Count = 0 Then
        Else

            DataGridView_BddImages.Refresh()
            Call TriBDD()

            ' After the first TriBDD, a second call is made only if row 0's date in column 6 is
            ' later than the date in the last row.
            Dim D1 As Date = DataGridView_BddImages.Item(6, 0).Value
            Dim D2 As Date = DataGridView_BddImages.Item(6, DataGridView_BddImages.RowCount - 1).Value

            If D1 > D2 Then
                Call TriBDD()
            End If

            Call Affecter_Drapeaux()

        End If

        DataGridView_BddImages.ClearSelection()

        ' The success message shows only when the server check (RecupAccesSite) set PingPhila and
        ' offline mode is unchecked.
        If PingPhila = True And CheckBox_Hors_Connexion.Checked = False Then
            TextBox_InfoPartage.Text = "La liste des fichiers téléchargeables a été mise à jour avec succès."
        Else
            TextBox_InfoPartage.Text = ""
        End If

        ' Texte_Temp3 keeps a copy of the message as it was just set, including the empty case.
        Texte_Temp3 = TextBox_InfoPartage.Text
        Me.Cursor = Cursors.Default
        ComboBox_Fichier.Enabled = True
        Bouton_RechercheBDD.Enabled = True
        Bouton_ImportBdd.Enabled = False

    End Sub

End Class
