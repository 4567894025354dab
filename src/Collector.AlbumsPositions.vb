' Handles a mixed set of main-form events: hover hints for the Excel export button, a JPEG size
' preview, text search in the image database grid, theme tagging of observations, zoom shortcuts,
' cancelling a photo retouch, website links and want-list additions. The main path reads where
' stamps and texts sit on an album page. GetDetail pulls LEFT and TOP from an element's style in
' the WebBrowser page, GetValue turns them into zoom-independent clamped integers, and
' Recup_Position joins them as "XxY". Récup_POCHETTES and Récup_TEXTES compare that string with
' the in-memory arrays and write changes to the Timbres table; Panel1_Leave calls them, stamps
' first. Each update disposes the shared connection BddTimbres and then reopens it, so later code
' finds it open again.
Imports System.IO
Imports System.Data.OleDb
Imports ICSharpCode.SharpZipLib.Zip

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Net.Mail
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the current result text so MouseLeave can put it back, then replaces it with a summary
    ''' of the filter the export would use. The year part is the single selected year; when several
    ''' are selected and index 0 is not among them, it is a range from the first selected item to
    ''' the highest selected year, e.g. 1950, 1962 and 1971 give "1950 à 1971".
    ''' </summary>
    Private Sub Bouton_Exportxls_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Exportxls.MouseEnter      'REF-AVEC
        Texte_Temp2 = TextBox_Résultat.Text
        Dim Année_Choisie As Object, Album_Choisi, MaxAnnéesel As String
        ' Texte_Temp2 is already saved at this point, so the leave handler still restores the text
        ' after these early exits.
        If ListBox_Recherches.SelectedIndex = -1 Then Bouton_Exportxls.Enabled = False : Exit Sub
        ' An empty grid disables the button, but the hint is still built.
        If DataGrid_Listes.Rows.Count = 0 Then Bouton_Exportxls.Enabled = False
        If Choix_Pays_Lots2 = "" Then Exit Sub
        Année_Choisie = CStr(ListBox_Années.SelectedItem)
        If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then GoTo Suite
        MaxAnnéesel = "1800"
        For Each Année_Sel As String In ListBox_Années.SelectedItems
            ' Years are compared as strings, which orders four-digit years correctly; "1800" is
            ' only the starting floor.
            If Année_Sel > MaxAnnéesel Then MaxAnnéesel = Année_Sel
        Next
        Année_Choisie = ListBox_Années.SelectedItem & " à " & MaxAnnéesel
Suite:
        Album_Choisi = ComboBox_Album2.Text
        ' Search 15 shows the album name and the first selected year instead of the country or lot
        ' and the year range. Right(..., Length - 5) drops the first five characters of the search
        ' label.
        If ListBox_Recherches.SelectedIndex = 15 Then   ' Compte-pages de l'Album
            TextBox_Résultat.Text = vbCrLf & "Exporter le résultat de la dernière recherche effectuée, " & vbCrLf &
                                "EN appliquant le filtre sélectionné " & vbCrLf &
                                 ChrW(171) & " " & Album_Choisi & " / " & ListBox_Années.SelectedItem & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) & " " & ChrW(187) & vbCrLf &                   'CHR(171) : «  CHR(187) : » CHR(8216) : ‘   CHR(8217)     ’ 
                               "dans un classeur MS Excel. (Nécessite Microsoft Office et Excel installés sur votre PC)."                               'REF-AVEC
        Else
            ' Both checks run. If the value is in both lists, the second assignment wins with the
            ' same text. If it is in neither list, the box keeps its previous text.
            If Liste_Pays.Items.IndexOf(Choix_Pays_Lots2) <> -1 Then
                TextBox_Résultat.Text = vbCrLf & "Exporter le résultat de la dernière recherche effectuée " & vbCrLf &
                                      "EN appliquant le filtre sélectionné " & vbCrLf &
                                       ChrW(171) & " " & ListBox_Pays_Lots.SelectedItem & " / " & Année_Choisie & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) & " " & ChrW(187) & vbCrLf &                   'CHR(171) : «  CHR(187) : » CHR(8216) : ‘   CHR(8217)     ’ 
                                       "dans un classeur MS Excel. (Nécessite Microsoft Office et Excel installés sur votre PC)."                               'REF-AVEC
            End If
            If Liste_Lots_Thèmes.Items.IndexOf(Choix_Pays_Lots2) <> -1 Then
                TextBox_Résultat.Text = vbCrLf & "Exporter le résultat de la dernière recherche effectuée " & vbCrLf &
                                      "EN appliquant le filtre sélectionné " & vbCrLf &
                                       ChrW(171) & " " & ListBox_Pays_Lots.SelectedItem & " / " & Année_Choisie & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) & " " & ChrW(187) & vbCrLf &                   'CHR(171) : «  CHR(187) : » CHR(8216) : ‘   CHR(8217)     ’ 
                                       "dans un classeur MS Excel. (Nécessite Microsoft Office et Excel installés sur votre PC)."                               'REF-AVEC
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by three buttons, each restoring whatever Texte_Temp2 last held.
    ''' </summary>
    Private Sub Bouton_Exportxls_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Exportxls.MouseLeave, Bouton_ImpRecherche.MouseLeave, Bouton_Exportcsv.MouseLeave
        TextBox_Résultat.Text = Texte_Temp2
    End Sub


    Private Sub TbCompression_Scroll(sender As Object, e As EventArgs) Handles tbCompression.Scroll, ComboBox_DPI.SelectedIndexChanged
        Poids_Image()
    End Sub
    Private Sub Poids_Image()
        If IsNothing(pbNewImage.Image) Then Exit Sub
        ' The size is measured by actually encoding to TEMP.JPG at the slider's quality and
        ' reading the file length, so each refresh rewrites that file.
        SaveJPGWithCompressionSetting(pbNewImage.Image, Dossier_Appli & "/Photos/TEMP.JPG", tbCompression.Value)
        Label_Poids.Text = ComboBox_DPI.Text.Replace("&", "") & ", " & tbCompression.Value & "%," & Format(FileLen(Dossier_Appli & "/Photos/TEMP.JPG") / 1024, "### ###.0") & " Ko."
        ' Combo text such as "300 DPI" becomes a number once "&" is removed. Print size is pixels
        ' × 25.4 / DPI, e.g. 1200 px at 300 DPI gives 101.6 mm.
        Dim Resolution As Double = Trim(ComboBox_DPI.Text.Replace(" DPI", "").Replace("&", ""))
        Label_ImgRetouchée.Text = "100 x 100 px mini. " & pbNewImage.Image.Width & " x " & pbNewImage.Image.Height & " px à " & Resolution & " DPI = " & (25.4 * pbNewImage.Image.Width / Resolution).ToString("F1") & " x " & (25.4 * pbNewImage.Image.Height / Resolution).ToString("F1") & " mm."
    End Sub
    Private Sub TextBox_RechercherGrille_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_RechercherGrille.KeyPress
        ' Only Enter (character 13) starts a search, and only when the grid has rows.
        If Not e.KeyChar = ChrW(13) Then Exit Sub
        If DataGridView_BddImages.RowCount = 0 Then Exit Sub
        Dim Saisie = TextBox_RechercherGrille.Text.ToLower
        RechercheBDD(Saisie)
    End Sub

    Private Sub Bouton_RechercheBDD_Click(sender As Object, e As EventArgs) Handles Bouton_RechercheBDD.Click
        ' The placeholder is selected rather than searched, so the next keystroke replaces it.
        If TextBox_RechercherGrille.Text = "Saisir le texte à rechercher" Then
            TextBox_RechercherGrille.Focus()
            TextBox_RechercherGrille.SelectAll()
            Exit Sub
        End If
        Dim Saisie = TextBox_RechercherGrille.Text.ToLower
        RechercheBDD(Saisie)
    End Sub
    ''' <summary>
    ''' Filters the grid by hiding rows. Callers pass lowercased text to match the lowercased cells.
    ''' The selection is cleared and the import button disabled before anything else.
    ''' </summary>
    Private Sub RechercheBDD(Saisie As String)
        Dim i As Integer
        DataGridView_BddImages.ClearSelection()
        Bouton_ImportBdd.Enabled = False
        ' An empty search returns before rows are shown again, so the previous filter stays
        ' applied.
        If Saisie = "" Then Exit Sub

        ' All rows are shown first so that a new search is not limited to the rows left by the
        ' previous one.
        For i = 0 To DataGridView_BddImages.RowCount - 1
            DataGridView_BddImages.Rows(i).Visible = True
        Next i

        For i = 0 To DataGridView_BddImages.RowCount - 1
            ' A row stays visible if the text occurs in column 1, 5, 6 or 7, e.g. "fleur" keeps a
            ' row whose column 6 reads "Fleurs des champs".
            If InStr(DataGridView_BddImages(1, i).Value.ToString.ToLower, Saisie) = 0 And InStr(DataGridView_BddImages(5, i).Value.ToString.ToLower, Saisie) = 0 And InStr(DataGridView_BddImages(6, i).Value.ToString.ToLower, Saisie) = 0 And InStr(DataGridView_BddImages(7, i).Value.ToString.ToLower, Saisie) = 0 Then DataGridView_BddImages.Rows(i).Visible = False
        Next i
    End Sub

    Private Sub TextBox_RechercherGrille_Enter(sender As Object, e As EventArgs) Handles TextBox_RechercherGrille.Enter, TextBox_RechercherGrille.Click
        If TextBox_RechercherGrille.Text = "Saisir le texte à rechercher" Then TextBox_RechercherGrille.SelectAll()
    End Sub

    ''' <summary>
    ''' Builds a keyword list in the observation box. The header "Thèmes et Mots-Clés : " is added
    ''' once, after ". " when text already exists, and each choice then appends the theme plus ", ".
    ''' For "Bel état." and the theme Fleurs, the result is "Bel état. Thèmes et Mots-Clés : Fleurs,
    ''' ". The ".." replacement removes the doubled period, and it applies anywhere in the text.
    ''' </summary>
    Private Sub ComboBox_Thème_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' When the header is already present, only the theme is appended.
        If InStr(RichTextBox_Observation.Text, "Thèmes et Mots-Clés : ") <> 0 Then
        ElseIf RichTextBox_Observation.Text = "" Then
            RichTextBox_Observation.Text = RichTextBox_Observation.Text & "Thèmes et Mots-Clés : "
        Else
            RichTextBox_Observation.Text = RichTextBox_Observation.Text & ". Thèmes et Mots-Clés : "
            RichTextBox_Observation.Text = RichTextBox_Observation.Text.Replace("..", ".")
        End If
        RichTextBox_Observation.Text = RichTextBox_Observation.Text + ComboBox_Thème.SelectedItem + ", "
    End Sub

    ''' <summary>
    ''' Returns results through ByRef X and Y. X and Y keep their incoming values in two cases: when
    ''' cbTextes is unchecked and the id contains "TEXTE", or when reading the element throws.
    ''' </summary>
    Public Sub GetDetail(ByRef id, ByRef X, ByRef Y)
        Try
            ' InStr returns a position, so this And is nonzero only when the box is unchecked and
            ' "TEXTE" occurs in the id.
            If Not cbTextes.Checked And InStr(id, "TEXTE") Then Exit Sub
            Dim Style As String = WebBrowser_Pages.Document.GetElementById(id).Style.ToString
            X = GetValue(Style, "LEFT")
            Y = GetValue(Style, "TOP")
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Reads the number between a style property and the first following "px", then rescales it by
    ''' the zoom slider. For "LEFT: 250px" and the tag LEFT, the slice starts at character 6 and
    ''' spans 10 - 4 - 2 = 4 characters, giving " 250". With TrackBar1 at 20, that becomes 250 × 10
    ''' / 20 = 125. A missing tag yields 0, which the floor then lifts to 1.
    ''' </summary>
    Public Function GetValue(sTexte, sTag) As Integer
        Dim i, j, Début_Tag, Taille_Tag
        GetValue = 0
        If InStr(sTexte, sTag) > 0 Then
            Début_Tag = InStr(sTexte, sTag)
            j = Mid(sTexte, Début_Tag)
            i = InStr(j, "px")
            Taille_Tag = Len(sTag)
            GetValue = Mid(j, Taille_Tag + 2, (i - Taille_Tag - 2))
        End If
        ' Dividing by the slider value removes the page zoom, and the result is rounded to Integer
        ' on assignment; a slider value of 10 leaves the number unchanged.
        GetValue = GetValue * 10 / TrackBar1.Value
        ' Results are held between 1 and 209 for LEFT and between 1 and 296 for TOP, so this
        ' function never returns 0.
        If GetValue < 1 Then GetValue = 1
        If GetValue > 209 And sTag = "LEFT" Then GetValue = 209
        If GetValue > 296 And sTag = "TOP" Then GetValue = 296
    End Function
    ''' <summary>
    ''' Skips the tag and the two characters after it, then drops the last eight characters of the
    ''' remainder. Returns "" when the tag is absent.
    ''' </summary>
    Public Function GetId(sTexte, sTag) As String
        Dim i, j, Début_Tag, Taille_Tag
        GetId = ""
        If InStr(sTexte, sTag) > 0 Then
            Début_Tag = InStr(sTexte, sTag)
            j = Mid(sTexte, Début_Tag)
            Taille_Tag = Len(sTag)
            GetId = Mid(j, Taille_Tag + 3, Len(j) - Taille_Tag - 10)
        End If
    End Function
    ''' <summary>
    ''' Gives a position such as "125x40". Since GetValue never returns 0, "0x0" appears only when
    ''' GetDetail left X and Y untouched, and "1x1" when both values hit the floor.
    ''' </summary>
    Public Function Recup_Position(TEXTE As String)      'RECUPERE LA POSITION DANS LA PAGE (X et Y en mm) POUR LE TIMBRE INDIQUE.
        Dim X, Y As Integer
        GetDetail(TEXTE, X, Y)
        Recup_Position = X.ToString & "x" & Y.ToString
    End Function

    ''' <summary>
    ''' Textes is indexed from row 1, in step with list item i. Column 0 holds the record key and
    ''' column 2 the stored position.
    ''' </summary>
    Public Sub Récup_TEXTES()
        Dim i, Indice_Sélec As Object
        Dim Dim_TEXTE, Dim_TextesSauve As String
        Dim Indice_D
        If MiseEnPage.Liste_Textes.Items.Count = 0 Then Exit Sub
        Indice_Sélec = MiseEnPage.Liste_Textes.SelectedIndex
        For i = 0 To MiseEnPage.Liste_Textes.Items.Count - 1    'Boucle pour mise à jour des coordonnés de la liste texte.
            Dim_TEXTE = Recup_Position(MiseEnPage.Liste_Textes.Items.Item(i))
            Dim_TextesSauve = Textes(i + 1, 2)
            ' Unread positions are skipped, so the stored value stays as it is.
            If Dim_TEXTE = "0x0" Then GoTo NEXT_TEXTE
            ' Only changed positions are written. "1x1", which missing LEFT and TOP values
            ' produce, is never saved.
            If Dim_TextesSauve <> Dim_TEXTE And Dim_TEXTE <> "1x1" Then
                ' The array is updated before the database write, so it keeps the new position
                ' even if the write fails.
                Textes(i + 1, 2) = Dim_TEXTE
                Indice_D = Textes(i + 1, 0)
                If i = Indice_Sélec Then MiseEnPage.TextBox_XYTexte.Text = Dim_TEXTE
                '***********MISE A JOUR DANS LA BASE DE DONNEES********
                Using BddTimbres
                    Try
                        ConnectBddTimbres = BddTimbres.BeginTransaction()
                        RequeteBddTimbres.Connection = BddTimbres
                        RequeteBddTimbres.Transaction = ConnectBddTimbres
                        RequeteBddTimbres.CommandText = "UPDATE Timbres SET Numero2 = ? WHERE Clef = ?"
                        RequeteBddTimbres.Parameters.Clear()
                        RequeteBddTimbres.Parameters.AddWithValue("@Numero2", Dim_TEXTE)
                        ' The key is passed as Double for the Clef comparison.
                        RequeteBddTimbres.Parameters.AddWithValue("@Clef", CDbl(Indice_D))
                        RequeteBddTimbres.ExecuteNonQuery()
                        RequeteBddTimbres.Parameters.Clear()
                        ConnectBddTimbres.Commit()
                        BddTimbres.Close()
                    Catch ex As Exception
                        BddTimbres.Close()
                    End Try
                End Using
                ' The Using block disposed BddTimbres, so a new connection is created and opened
                ' for the next item and for other handlers.
                BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                BddTimbres.Open()
                '***********MISE A JOUR DANS LA BASE DE DONNEES********
            End If
NEXT_TEXTE:
        Next
    End Sub

    ''' <summary>
    ''' Same scheme as Récup_TEXTES, applied to the page's stamps through Clef_Timbre, where column
    ''' 0 is the key and column 1 the stored position.
    ''' </summary>
    Public Sub Récup_POCHETTES()
        Dim i, Indice_Sélec As Object
        Dim Dim_POCHETTE, Dim_PochetteSauve As String
        If MiseEnPage.Liste_Timbres_Page.Items.Count = 0 Then Exit Sub
        Indice_Sélec = MiseEnPage.Liste_Timbres_Page.SelectedIndex
        For i = 0 To MiseEnPage.Liste_Timbres_Page.Items.Count - 1    'Boucle pour mise à jour des coordonnés de la liste des timbres.
            Dim_POCHETTE = Recup_Position(MiseEnPage.Liste_Timbres_Page.Items.Item(i))
            Dim_PochetteSauve = Clef_Timbre(i + 1, 1)
            ' As for the texts, "0x0" only comes from GetDetail giving up, so it is never saved.
            If Dim_PochetteSauve <> Dim_POCHETTE And Dim_POCHETTE <> "1x1" And Dim_POCHETTE <> "0x0" Then
                ' Like the text array, Clef_Timbre is changed before the write and keeps the value
                ' even if the write fails.
                Clef_Timbre(i + 1, 1) = Dim_POCHETTE
                If i = Indice_Sélec Then MiseEnPage.TextBox_XYTexte.Text = Dim_POCHETTE
                '***********MISE A JOUR DANS LA BASE DE DONNEES********
                ClefDeplacement = Clef_Timbre(i + 1, 0)
                Using BddTimbres
                    Try
                        ConnectBddTimbres = BddTimbres.BeginTransaction()
                        RequeteBddTimbres.Connection = BddTimbres
                        RequeteBddTimbres.Transaction = ConnectBddTimbres
                        RequeteBddTimbres.CommandText = "UPDATE Timbres SET Numero2 = ? WHERE Clef = ?"
                        RequeteBddTimbres.Parameters.Clear()
                        RequeteBddTimbres.Parameters.AddWithValue("@Numero2", Dim_POCHETTE)
                        RequeteBddTimbres.Parameters.AddWithValue("@Clef", ClefDeplacement)
                        RequeteBddTimbres.ExecuteNonQuery()
                        RequeteBddTimbres.Parameters.Clear()
                        ConnectBddTimbres.Commit()
                        BddTimbres.Close()
                        ' Reached only after a successful commit: the search results receive the
                        ' new position and both modification flags are set.
                        Modifier_Recherche(ClefDeplacement, Dim_POCHETTE, "Panel1", 0, 0)
                        GridMofif = True
                        AlbumsModif = True
                    Catch ex As Exception
                        BddTimbres.Close()
                    End Try
                End Using
                ' Reopens the shared connection that the Using block disposed.
                BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                BddTimbres.Open()
                '***********MISE A JOUR DANS LA BASE DE DONNEES********
            End If
        Next
    End Sub

    ''' <summary>
    ''' Blinks the save box between black and teal on each tick. After the 11th tick the timer stops
    ''' and the counter returns to 0 for the next run. The colour is then forced to black, because
    ''' from black an odd number of toggles would leave it teal.
    ''' </summary>
    Private Sub Timer_025_Tick(sender As Object, e As EventArgs) Handles Timer_025.Tick
        If TextBox_Sauve.ForeColor = Color.Black Then TextBox_Sauve.ForeColor = Color.Teal Else TextBox_Sauve.ForeColor = Color.Black
        NbTimer_250 += 1
        If NbTimer_250 = 11 Then
            Timer_025.Stop()
            NbTimer_250 = 0
            TextBox_Sauve.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Leaving the panel saves dragged positions, stamps first and then texts, unless
    ''' cbPerforations is checked.
    ''' </summary>
    Private Sub Panel1_Leave(sender As Object, e As EventArgs) Handles Panel1.Leave
        If cbPerforations.Checked Then Exit Sub
        Récup_POCHETTES() 'pour supprimer la déformation due à la flèche
        Récup_TEXTES()
    End Sub

    ''' <summary>
    ''' Creates the preface only once, as a single bold, underlined 12px text at 55x50, added
    ''' through MiseEnPage's own add-text handler. Any error is swallowed.
    ''' </summary>
    Private Sub Bouton_Préface_Click(sender As Object, e As EventArgs) Handles Bouton_Préface.Click      'PRESENTATION DE LA GENERATION DE PREFACE.
        If ListBox_PagesAlbum.Items.IndexOf("-PRÉFACE-") <> -1 Then Exit Sub    'Si Existance Préface, pas de génération.
        Try
            MiseEnPage.Liste_Textes.Items.Clear()                                   'Effacement des Textes d'une généraion précédente.
            MiseEnPage.Liste_Timbres_Page.Items.Clear()                             'Effacement des Timbres d'une généraion précédente.
            MiseEnPage.TextBox_Texte.Text = "Rédiger la page de garde de l'Album virtuel."
            MiseEnPage.TextBox_XYTexte.Text = "55x50"
            MiseEnPage.ComboBox_Taille.SelectedItem = "12px"
            MiseEnPage.Location = PointAlbum
            MiseEnPage.Show()
            MiseEnPage.cbGras.CheckState = CheckState.Checked
            MiseEnPage.cbSouligné.CheckState = CheckState.Checked
            MiseEnPage.cbItalique.CheckState = CheckState.Unchecked
            MiseEnPage.Bouton_AjoutTexte_Click(Nothing, Nothing)
            Bouton_Préface.Enabled = False
            TabControl_Albums.SelectedIndex = 0
            ' Clearing and reselecting the same country makes the list raise its selection change
            ' again, so that handling runs before "-PRÉFACE-" is selected.
            Dim obj = ListBox_PaysAlbum.SelectedItem
            ListBox_PaysAlbum.ClearSelected()
            ListBox_PaysAlbum.SelectedItem = obj
            ListBox_PagesAlbum.SelectedItem = "-PRÉFACE-"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The three labels move the zoom slider to its minimum, middle and maximum and apply it
    ''' through the MouseUp handler; they do nothing on tab 2.
    ''' </summary>
    Private Sub Label60_Click(sender As Object, e As EventArgs) Handles Label60.Click
        If TabControl_Albums.SelectedIndex = 2 Then Exit Sub
        TrackBar1.Value = TrackBar1.Minimum
        TrackBar1_MouseUp(Nothing, Nothing)
    End Sub

    Private Sub Label14_Click(sender As Object, e As EventArgs) Handles Label14.Click
        If TabControl_Albums.SelectedIndex = 2 Then Exit Sub
        ' The middle is rounded to Integer, e.g. a range of 1 to 10 gives 5.5, stored as 6.
        TrackBar1.Value = (TrackBar1.Minimum + TrackBar1.Maximum) / 2
        TrackBar1_MouseUp(Nothing, Nothing)
    End Sub

    Private Sub Label61_Click(sender As Object, e As EventArgs) Handles Label61.Click
        If TabControl_Albums.SelectedIndex = 2 Then Exit Sub
        TrackBar1.Value = TrackBar1.Maximum
        TrackBar1_MouseUp(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Cancels a retouch by deleting the photo and its "-D" copy, plus the matching files under
    ''' miniatures, then points the form back at MANQUANT.JPG.
    ''' </summary>
    Private Sub ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles ConfirmerToolStripMenuItem3.Click, ConfirmerToolStripMenuItem8.Click 'ANNULER LA RETOUCHE
        Dim Chemin_Mini As String
        ' Nothing is deleted when the current file is already the missing-photo image.
        If InStr(Fichier_JPG, "MANQUANT") Then Exit Sub
        Try
            If System.IO.File.Exists(Fichier_JPG.Replace(".jpg", "-D.jpg")) = True Then System.IO.File.Delete(Fichier_JPG.Replace(".jpg", "-D.jpg"))
            If System.IO.File.Exists(Fichier_JPG) = True Then System.IO.File.Delete(Fichier_JPG)
            Mise_A_Jour_Image_Perso("X")
            ' The thumbnail path is the photo path lowercased, with "photos" replaced by
            ' "miniatures".
            Chemin_Mini = Fichier_JPG.ToLower.Replace("photos", "miniatures")
            If System.IO.File.Exists(Chemin_Mini) Then System.IO.File.Delete(Chemin_Mini)
            If System.IO.File.Exists(Chemin_Mini.Replace(".jpg", "-d.jpg")) Then System.IO.File.Delete(Chemin_Mini.Replace(".jpg", "-d.jpg"))
        Catch
            MsgBox("Une erreur d'accès aux fichiers à supprimer est intervenue." & vbCrLf & "La suppression est annulée.", vbExclamation, "Erreur d'accès aux fichiers")
        End Try

        ' These resets run whether or not the deletions succeeded. The display is then refreshed:
        ' first image, catalogue index 0, then the stamp list selection handler.
        Fichier_JPG = Dossier_Appli & "\Photos\MANQUANT.JPG"
        Label_Photo.Text = Fichier_Photo_Sauve & " manquante"
        CptDos = 0
        Bouton_Image1_Click(Nothing, Nothing)
        Catal_Collec = 0
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
        AlbumsModif = True
    End Sub

    ''' <summary>
    ''' Saves the notes to Aide\Notes.rtf first, then opens the site in the browser only when a
    ''' network is reported available.
    ''' </summary>
    Private Sub Bouton_JalmeVio_Click(sender As Object, e As EventArgs) Handles Bouton_LOGI_Collector.Click
        Bouton_Effacer.Enabled = False
        Bouton_Enregistrer.Enabled = False
        RichTextBox.SaveFile(Dossier_Appli & "\Aide\Notes.rtf", RichTextBoxStreamType.RichText)
        Dim A = My.Computer.Network.IsAvailable
        If A = False Then MsgBox("Votre connexion Internet n'est pas active. Essayez à nouveau d'accéder au site dans quelques minutes après avoir rétabli votre accès au réseau et à Internet.", vbExclamation, "ACCES AU SITE INTERNET") Else Process.Start("https://www.publisher-site.example")
    End Sub

    ''' <summary>
    ''' Same steps as the previous handler, for a different site.
    ''' </summary>
    Private Sub Bouton_MC_Timbres_Click(sender As Object, e As EventArgs) Handles Bouton_MC_Timbres.Click
        Bouton_Effacer.Enabled = False
        Bouton_Enregistrer.Enabled = False
        RichTextBox.SaveFile(Dossier_Appli & "\Aide\Notes.rtf", RichTextBoxStreamType.RichText)
        Dim A = My.Computer.Network.IsAvailable
        If A = False Then MsgBox("Votre connexion Internet n'est pas active. Essayez à nouveau d'accéder au site dans quelques minutes après avoir rétabli votre accès au réseau et à Internet.", vbExclamation, "ACCES AU SITE INTERNET") Else Process.Start("https://www.stamps-app.example")
    End Sub

    ''' <summary>
    ''' Marks the search and the albums as modified, clears GenMANCO, and adds to the want list with
    ''' (1, 0); the next handler passes (0, 1) instead.
    ''' </summary>
    Private Sub ToolStripMenuItem18_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem18.Click 'Manquant
        EntréeRecherche = True
        AlbumsModif = True
        GenMANCO = False
        Ajout_Timbre_Mancoliste(1, 0)
    End Sub

    Private Sub ToolStripMenuItem26_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem26.Click 'Manquant
        EntréeRecherche = True
        AlbumsModif = True
        GenMANCO = False
        Ajout_Timbre_Mancoliste(0, 1)
    End Sub

End Class
