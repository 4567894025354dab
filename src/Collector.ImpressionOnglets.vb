' Event handlers for the main form, covering several tabs. The print buttons render the search
' grid or the activities grid to an HTML page and open it in the preview browser on the albums
' tab. The Leave handlers on the engraver, designer and perforation combos reload each list from
' the Timbres table for the current country or lot. One shared handler greys out or whitens many
' buttons as they are disabled or enabled. A menu command zeroes the collection counts for the
' selected years inside one transaction. Most handlers share form state: the Start gate, the
' Choix_Pays/Choix_Lot selection and the open BddTimbres connection. The year reset disposes that
' connection and must open a fresh one before any other handler queries it.
Imports System.Data.OleDb
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Math
Imports System.Globalization.CultureInfo
Imports Microsoft.win32
Imports System.Data
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Mail
Imports System.Security

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------------------------------------

#Region "Imprimer"
    ''' <summary>
    ''' Fills the preview tab from the search result. The HTML is built from Texte_Temp2 and
    ''' DataGrid_Listes, and the browser is pointed at the returned location, which must be an
    ''' absolute path or URI or New Uri throws.
    ''' </summary>
    Private Sub Bouton_ImpRecherche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_ImpRecherche.Click
        ' With an empty grid, the user is told to search again and nothing is generated.
        If DataGrid_Listes.Rows.Count = 0 Then TextBox_Résultat.Text = vbCrLf & "Aucun enregistrement n'a été extrait." & vbCrLf & "Effectuez une nouvelle recherche avant d'afficher le résultat." : Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Dim url = GenerateHtmlChercher(Texte_Temp2, DataGrid_Listes)
        ' Changing Onglets runs Onglets_SelectedIndexChanged while TabControl_Albums may still be
        ' on page 0, which can make MiseEnPage visible. The Opacity = 0 below hides it again once
        ' sub-tab 3 is selected.
        Onglets.SelectedIndex = 4
        TabControl_Albums.SelectedIndex = 3
        WebBrowser_Aperçu.Navigate(New Uri(url))
        Bouton_ImpPage.Enabled = True
        Bouton_Texte.Enabled = False
        MiseEnPage.Opacity = 0
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ConfirmerToolStripMenuItem5_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfirmerToolStripMenuItem5.MouseEnter
        ' Str adds a leading space before a non-negative number, for example 1998 gives " 1998".
        ' That space separates the year from "complète" in the single-year message.
        If Liste_Années.SelectedItems.Count = 1 Then Label_Photo.Text = "ATTENTION : Supprimer l'année complète" & Str(Choix_Année) & " du catalogue et de la Collection après confirmation." Else _
                    Label_Photo.Text = "ATTENTION : Supprimer " & Liste_Années.SelectedItems.Count & " années complètes du Catalogue et de la Collection après confirmation."
    End Sub

    ''' <summary>
    ''' Works like the search print button, but renders DataGrid_Activités. An empty grid also
    ''' suggests the 'Tout voir' button.
    ''' </summary>
    Private Sub Bouton_ImpBudget_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_ImpBudget.Click
        If DataGrid_Activités.Rows.Count = 0 Then TextBox_Aide_Activités.Text = vbCrLf & "Aucun enregistrement n'a été extrait." & vbCrLf & "Effectuez une nouvelle recherche avant d'afficher le résultat ou activez le bouton 'Tout voir'." : Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim url = GenerateHtmlActivites(DataGrid_Activités)
        Onglets.SelectedIndex = 4
        TabControl_Albums.SelectedIndex = 3
        WebBrowser_Aperçu.Navigate(New Uri(url))
        Bouton_ImpPage.Enabled = True
        Bouton_Texte.Enabled = False
        MiseEnPage.Opacity = 0
        Me.Cursor = Cursors.Default
    End Sub

#End Region

    ''' <summary>
    ''' While Start is 0, toggles only reset the cursor and nothing is rendered. Otherwise only the
    ''' photos (1) and stamps (2) album pages are redrawn, with DeplacerWeb cleared first.
    ''' </summary>
    Private Sub CbEnCollection_CheckedChanged(sender As Object, e As EventArgs) Handles cbEnCollection.CheckedChanged
        If Start = 0 Then Me.Cursor = Cursors.Default : Exit Sub

        Me.Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        If TabControl_Albums.SelectedIndex = 2 Then AfficheHTMLTimbre()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TextBox_eMailAndroid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxAndroidMail.KeyPress
        ' On Enter, focus goes to the Android button and straight back to the box, so the box
        ' loses and regains focus without the button being clicked. Its text is then selected for
        ' retyping.
        If e.KeyChar = Chr(13) Then Bouton_IMP_ANDROID.Focus() : TextBoxAndroidMail.Focus() : TextBoxAndroidMail.selectAll()
    End Sub

    ''' <summary>
    ''' A single handler for all listed controls. Enabled controls get a white background and
    ''' disabled ones get light grey (230,230,230). sender is used late-bound, so every listed
    ''' control must expose Enabled and BackColor.
    ''' </summary>
    Private Sub Boutons_EnabledChanged(sender As Object, e As EventArgs) Handles Bouton_Supprimer.EnabledChanged, Bouton_Ajouter.EnabledChanged, Bouton_Modifier.EnabledChanged, Bouton_Rechercher.EnabledChanged, Bouton_ImpPage.EnabledChanged, Bouton_Texte.EnabledChanged, Bouton_SupprActivité.EnabledChanged, Bouton_AjoutActivité.EnabledChanged, Bouton_ModActivité.EnabledChanged, Bouton_ToutVoir.EnabledChanged, Bouton_Revenus.EnabledChanged, Bouton_Dépenses.EnabledChanged, Bouton_Effacer.EnabledChanged, Bouton_Enregistrer.EnabledChanged, Bouton_Valider_Collection.EnabledChanged, Bouton_Exportmdb.EnabledChanged, Bouton_ImportBdd.EnabledChanged, Bouton_RechActiv.EnabledChanged, TextBox_Erreur.EnabledChanged, Bouton_Feuilleter.EnabledChanged, Bouton_ImportAccess.EnabledChanged, Bouton_Vider.EnabledChanged, Bouton_Restaurer.EnabledChanged, Bouton_Sauvegarde.EnabledChanged, Bouton_Renommer_Bdd.EnabledChanged, Bouton_Renommer_Utilisateur.EnabledChanged, bSelectImage.EnabledChanged, bSave.EnabledChanged, bRecadrer.EnabledChanged, bNoicir.EnabledChanged, b90.EnabledChanged, Bouton_Scanner.EnabledChanged, Bouton_Actualiser2.EnabledChanged, Bouton_Exportxls.EnabledChanged, Bouton_Préface.EnabledChanged, Bouton_LOGI_Collector.EnabledChanged, Bouton_RechercheBDD.EnabledChanged, Bouton_MC_Timbres.EnabledChanged, Bouton_Appliquer.EnabledChanged, Bouton_Statistiques.EnabledChanged, Bouton_Notes_Perso.EnabledChanged, Bouton_Info_Timbres.EnabledChanged, Bouton_ImpRecherche.EnabledChanged, Bouton_ImpBudget.EnabledChanged, Bouton_Exportcsv.EnabledChanged, Bouton_IMP_ANDROID.EnabledChanged, Bouton_EXP_ANDROID.EnabledChanged, Bouton_ExportActivités.EnabledChanged, bRedimensionner.EnabledChanged
        If sender.enabled Then sender.backcolor = Color.White Else sender.backcolor = Color.FromArgb(230, 230, 230)
    End Sub

    ''' <summary>
    ''' Same Start gate as the collection checkbox, but this option redraws the album page (0) and
    ''' the photos page (1).
    ''' </summary>
    Private Sub CB_Valeur_Couleur_CheckedChanged(sender As Object, e As EventArgs) Handles cB_Valeur_Couleur.CheckedChanged
        If Start = 0 Then Me.Cursor = Cursors.Default : Exit Sub

        Me.Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TabPageAide_Leave(sender As Object, e As EventArgs) Handles TabPageAide.Leave
        ' Writes the notes editor to Aide\Notes.rtf under Dossier_Appli each time the help tab is
        ' left, replacing the previous file.
        RichTextBox.SaveFile(Dossier_Appli & "\Aide\Notes.rtf", RichTextBoxStreamType.RichText)
    End Sub

    Private Sub TextBox_Bdd_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_Bdd.KeyPress
        ' Enter triggers the rename handler with Nothing for sender and e, so that handler must
        ' not rely on its arguments.
        If e.KeyChar = Chr(13) Then Bouton_Renommer_Bdd_Click(Nothing, Nothing)
    End Sub

    Private Sub DataGridView_BddImages_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView_BddImages.SelectionChanged
        ' A selection change that leaves no cells selected does nothing, so the import button
        ' stays in its current state.
        If DataGridView_BddImages.SelectedCells.Count = 0 Then Exit Sub
        Bouton_ImportBdd.Enabled = True
        Texte_Temp3 = ""

        TextBox_InfoPartage.Font = New Font(Label_Photo.Font, FontStyle.Regular)
        TextBox_InfoPartage.ForeColor = Color.Black
        ' Column 5 of the current row is shown as the sharing information, in regular black text.
        TextBox_InfoPartage.Text = DataGridView_BddImages.Item(5, DataGridView_BddImages.CurrentCell.RowIndex).Value
        ' The whole current row is selected and drawn in bold 8-point type to mark it.
        DataGridView_BddImages.Rows(DataGridView_BddImages.CurrentCell.RowIndex).Selected = True
        With DataGridView_BddImages.CurrentRow.DefaultCellStyle
            .Font = New Font(DataGridView_BddImages.Font.FontFamily, 8, FontStyle.Bold)
        End With
    End Sub

    Private Sub TextBox_CoteNeuf_Enter(sender As Object, e As EventArgs) Handles TextBox_CoteNeuf.Enter
        ' Keeps the text as it was when the box gained focus. It is overwritten on every entry.
        Text_TextBox_CoteNeuf = TextBox_CoteNeuf.Text
    End Sub

    ''' <summary>
    ''' Runs only when the typed engraver is non-empty and not already in the list. When both
    ''' Choix_Pays and Choix_Lot are set, the lot query is assigned second and wins. The country
    ''' query excludes stamps that belong to a lot.
    ''' </summary>
    Private Sub ComboBox_Graveur_Leave(sender As Object, e As EventArgs) Handles ComboBox_Graveur.Leave
        'Génère la liste des Graveurs dans le ComboBox du pays ou du Lot sélectionné
        If Choix_Pays = "" And Choix_Lot = "" Then Exit Sub

        If ComboBox_Graveur.Items.IndexOf(ComboBox_Graveur.Text) = -1 And ComboBox_Graveur.Text <> "" Then
            Dim req = BddTimbres.CreateCommand()
            If Not Choix_Pays = "" Then req.CommandText = "SELECT DISTINCT Graveur FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Graveur IS NOT NULL) AND (Graveur <> '') AND (Lot IS NULL) ORDER BY Graveur"
            If Not Choix_Lot = "" Then req.CommandText = "SELECT DISTINCT Graveur FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Graveur IS NOT NULL) AND (Graveur <> '') ORDER BY Graveur"
            Dim res = req.ExecuteReader()
            ' The typed text is kept as the first item. The database values follow in query order,
            ' and a value equal to the typed text is skipped by the IndexOf test, so it appears
            ' only once.
            ComboBox_Graveur.Items.Clear()
            ComboBox_Graveur.Items.Add(ComboBox_Graveur.Text)
            While res.Read
                If Not IsDBNull(res.GetValue(0)) And ComboBox_Graveur.Items.IndexOf(res.GetValue(0)) = -1 Then ComboBox_Graveur.Items.Add(res.GetValue(0))
            End While
            res.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same refresh rule as the engraver list, but the designer values are read from the
    ''' Utilisateur1 column.
    ''' </summary>
    Private Sub ComboBox_Dessinateur_Leave(sender As Object, e As EventArgs) Handles ComboBox_Dessinateur.Leave
        'Génère la liste des dessinateurs dans le ComboBox du pays ou du Lot sélectionné
        If Choix_Pays = "" And Choix_Lot = "" Then Exit Sub

        If ComboBox_Dessinateur.Items.IndexOf(ComboBox_Dessinateur.Text) = -1 And ComboBox_Dessinateur.Text <> "" Then
            Dim req = BddTimbres.CreateCommand()
            If Not Choix_Pays = "" Then req.CommandText = "SELECT DISTINCT Utilisateur1 FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Utilisateur1 IS NOT NULL) AND (Utilisateur1 <> '') AND (Lot IS NULL) ORDER BY Utilisateur1"
            If Not Choix_Lot = "" Then req.CommandText = "SELECT DISTINCT Utilisateur1 FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Utilisateur1 IS NOT NULL) AND (Utilisateur1 <> '') ORDER BY Utilisateur1"
            Dim res = req.ExecuteReader()
            ComboBox_Dessinateur.Items.Clear()
            ComboBox_Dessinateur.Items.Add(ComboBox_Dessinateur.Text)
            While res.Read
                If Not IsDBNull(res.GetValue(0)) And ComboBox_Dessinateur.Items.IndexOf(res.GetValue(0)) = -1 Then ComboBox_Dessinateur.Items.Add(res.GetValue(0))
            End While
            res.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same refresh rule as the engraver list, applied to the Dentelure column.
    ''' </summary>
    Private Sub ComboBox_Dentelure_Leave(sender As Object, e As EventArgs) Handles ComboBox_Dentelure.Leave
        'Génère la liste des Dentelures dans le ComboBox du pays ou du Lot sélectionné
        If Choix_Pays = "" And Choix_Lot = "" Then Exit Sub

        If ComboBox_Dentelure.Items.IndexOf(ComboBox_Dentelure.Text) = -1 And ComboBox_Dentelure.Text <> "" Then
            Dim req = BddTimbres.CreateCommand()
            If Not Choix_Pays = "" Then req.CommandText = "SELECT DISTINCT Dentelure FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Dentelure IS NOT NULL) AND (Dentelure <> '') AND (Lot IS NULL) ORDER BY Dentelure"
            If Not Choix_Lot = "" Then req.CommandText = "SELECT DISTINCT Dentelure FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Dentelure IS NOT NULL) AND (Dentelure <> '') ORDER BY Dentelure"
            Dim res = req.ExecuteReader()
            ComboBox_Dentelure.Items.Clear()
            ComboBox_Dentelure.Items.Add(ComboBox_Dentelure.Text)
            While res.Read
                If Not IsDBNull(res.GetValue(0)) And ComboBox_Dentelure.Items.IndexOf(res.GetValue(0)) = -1 Then ComboBox_Dentelure.Items.Add(res.GetValue(0))
            End While
            res.Close()
        End If
    End Sub

    Private Sub TextBox_Bdd_Enter(sender As Object, e As EventArgs) Handles TextBox_Bdd.Enter
        TextBox_Bdd.SelectAll()
    End Sub

    Private Sub TextBox_Utilisateur_Enter(sender As Object, e As EventArgs) Handles TextBox_Utilisateur.Enter
        TextBox_Utilisateur.SelectAll()
    End Sub

    Private Sub Bouton_Retouche_MouseEnter(sender As Object, e As EventArgs) Handles Bouton_Retouche.MouseEnter, Bouton_Retouche.Enter
        ' Shows the highlighted icon on hover or keyboard focus. The Leave handler below restores
        ' the normal one.
        Bouton_Retouche.BackgroundImage = My.Resources.ic_131
    End Sub

    Private Sub Bouton_Retouche_Leave(sender As Object, e As EventArgs) Handles Bouton_Retouche.MouseLeave, Bouton_Retouche.Leave
        Bouton_Retouche.BackgroundImage = My.Resources.ic_13
    End Sub

    Private Sub Label67_Click(sender As Object, e As EventArgs) Handles Label67.Click
        ' Clicking the label sets the duration slider to 4. A value outside the TrackBar's
        ' Minimum..Maximum would throw ArgumentOutOfRangeException.
        TrackBar_Durée.Value = 4
    End Sub

    Private Sub Label68_Click(sender As Object, e As EventArgs) Handles Label68.Click
        ' Sets the duration slider to 20, with the same range rule as the label above.
        TrackBar_Durée.Value = 20
    End Sub

    Private Sub Bouton_Image1_MouseLeave(sender As Object, e As EventArgs) Handles Bouton_Image1.MouseLeave
        ' Before the picture is restored from ImageLocationTemp, records whether the image shown
        ' when the pointer left was a "manquant" one (case-insensitive match).
        SortieSurManquant = False
        If InStr(PictureBox_Timbre.ImageLocation.ToLower, "manquant") > 0 Then SortieSurManquant = True
        PictureBox_Timbre.ImageLocation = ImageLocationTemp
    End Sub

    ''' <summary>
    ''' Toggles between enlarged and small. The first click grows the box in 14 equal steps to
    ''' 594x530. For example, from 120x140 the width step is (594-120)/14 ≈ 33.86 and step 14 lands
    ''' on 594. The next click snaps back to 120x140 and resets the counter.
    ''' </summary>
    Private Sub PictureBox_Gestion_Catalogue_Click(sender As Object, e As EventArgs) Handles PictureBox_Gestion_Catalogue.Click
        CptAgrandir1 += 1
        LgDébut1 = PictureBox_Gestion_Catalogue.Width
        HtDébut1 = PictureBox_Gestion_Catalogue.Height

        If CptAgrandir1 = 1 Then
            Dim LgDfinal = 594
            Dim HtDfinal = 530
            Dim Ecart1 = (LgDfinal - LgDébut1) / 14
            Dim Ecart2 = (HtDfinal - HtDébut1) / 14
            For i As Integer = 1 To 14
                PictureBox_Gestion_Catalogue.Size = New Size(LgDébut1 + Ecart1 * i, HtDébut1 + Ecart2 * i)
            Next
        Else
            PictureBox_Gestion_Catalogue.Size = New Size(120, 140)
            CptAgrandir1 = 0
        End If
    End Sub

    Private Sub PictureAlignHautBas_Click(sender As Object, e As EventArgs) Handles PictureAlignHautBas.Click
        ' The counter cycles 1, 2→0, so successive clicks alternate between the bottom and top
        ' alignment icons. The album is redrawn after each change.
        ValeurCouleurHaut += 1
        If ValeurCouleurHaut = 1 Then PictureAlignHautBas.Image = My.Resources.ALIGNBAS
        If ValeurCouleurHaut = 2 Then PictureAlignHautBas.Image = My.Resources.ALIGNHAU : ValeurCouleurHaut = 0

        AfficheHTML()
    End Sub

    Private Sub TextBox_CoteOblitere_Enter(sender As Object, e As EventArgs) Handles TextBox_CoteOblitere.Enter
        Text_TextBox_CoteOblitere = TextBox_CoteOblitere.Text
    End Sub

    Private Sub TextBox_Utilisateur_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_Utilisateur.KeyPress
        If e.KeyChar = Chr(13) Then Bouton_Renommer_Utilisateur_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' MiseEnPage is visible only on main tab 4 with album sub-tab 0, and the page list then gets
    ''' focus.
    ''' </summary>
    Private Sub Onglets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Onglets.SelectedIndexChanged
        If Onglets.SelectedIndex <> 4 Then
            MiseEnPage.Opacity = 0
        ElseIf TabControl_Albums.SelectedIndex <> 0 Then
            MiseEnPage.Opacity = 0
        Else
            MiseEnPage.Opacity = 100
            ListBox_PagesAlbum.Focus()
        End If

        ' While DataGrid_Listes or ListBox_AnnéesAlbum is disabled, the user is held on tab 2 or
        ' tab 4. Assigning SelectedIndex re-enters this handler, which ends because the index no
        ' longer changes.
        If DataGrid_Listes.Enabled = False Then Onglets.SelectedIndex = 2 : Exit Sub
        If ListBox_AnnéesAlbum.Enabled = False Then Onglets.SelectedIndex = 4 : Exit Sub
        If Not Onglets.SelectedIndex = 0 Then Label_ExportMC.Visible = False

        'Apparition du Tooltip RechActivités
        If Onglets.SelectedIndex = 1 And (Liste_Timbres.SelectedItems.Count <> 0 Or Liste_Timbres2.SelectedItems.Count <> 0 Or ListBox_Mancoliste.SelectedItems.Count <> 0 Or ListBox_Dispoliste.SelectedItems.Count <> 0) Then
            My.Computer.Keyboard.SendKeys("{TAB}")
            My.Computer.Keyboard.SendKeys("{TAB}")
            EnregistrerOuiNon()
        End If

        'Sélection automatique de Texte à saisir selon la recherche effectuée
        If Onglets.SelectedIndex = 2 Then
            ' Search kinds 16 to 30 take free text, so that combo is focused. Kind 15 takes an
            ' album name instead.
            If ListBox_Recherches.SelectedIndex > 15 And ListBox_Recherches.SelectedIndex < 31 Then ComboBox_Texte_Saisi.Focus() : ComboBox_Texte_Saisi.SelectAll()
            If ListBox_Recherches.SelectedIndex = 15 Then ComboBox_Album2.Focus() : ComboBox_Album2.SelectAll()
        End If

        ''Actualisation de la liste des fichiers aux normes HTML (utile si le fichie est renommé ou supprimé, etc ....)
        If Onglets.SelectedIndex = 7 Then
            ' On tab 7 the file list is reloaded first, because files may have been renamed or
            ' deleted since the last visit.
            Bouton_Actualiser2_Click(Nothing, Nothing)
            ComboBox_Répertoires_Enter(False)
            TextBox_RechercherGrille.Focus()
            TextBox_RechercherGrille.SelectAll()
        End If

        'Redimensionnement
        If Onglets.SelectedIndex = 6 Then

            ' The first visit to tab 6 only sends a TAB and sets Entrée_Retoucher. Later visits
            ' put focus on the width box with its text selected.
            If Entrée_Retoucher = False Then
                My.Computer.Keyboard.SendKeys("{TAB}") : Entrée_Retoucher = True
            Else
                Panel_Resizing.Select()
                Panel_Resizing.Focus()

                TextBox_Largeur.Focus()
                TextBox_Largeur.Select()
                TextBox_Largeur.SelectAll()
            End If
            ' With no image loaded, the label shows the legend of the fields instead of values.
            If IsNothing(pbImage.ImageLocation) Then Label_DimScan.Text = "Dimensions en px - DPI - Dimensions en mm - Taille en Ko."
        End If
    End Sub

    Private Sub Bouton_Supprimer_Click(sender As Object, e As EventArgs) Handles Bouton_Supprimer.Click, Bouton_SupprActivité.Click
        ' Both delete buttons open the same context menu, 2 px up and left of the pointer so the
        ' pointer lands inside it.
        Bouton_ContextMenuStrip.Show(New Point(Cursor.Position.X - 2, Cursor.Position.Y - 2))
    End Sub

    Private Sub Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1_Click(sender As Object, e As System.EventArgs) Handles Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.Click
        EntréeRecherche = True
        AlbumsModif = True
        GenDISPO = True
        ' The arguments are (1, 0) here and (0, 1) in the used-stamp item, matching one mint or
        ' one used stamp. The flags set before the call mark the search and the albums as needing
        ' refresh.
        Ajout_Timbre_Dispoliste(1, 0)
    End Sub

    Private Sub Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1_Click(sender As Object, e As System.EventArgs) Handles Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1.Click
        EntréeRecherche = True
        AlbumsModif = True
        GenDISPO = True
        Ajout_Timbre_Dispoliste(0, 1)
    End Sub


    'Affiche info modifs menu contextuel
    Private Sub ConfirmerToolStripMenuItem3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfirmerToolStripMenuItem3.MouseEnter, ConfirmerToolStripMenuItem8.MouseEnter
        ' Both confirm items show the tooltip of ConfirmerToolStripMenuItem3 in the status label.
        Label_Photo.Text = ConfirmerToolStripMenuItem3.ToolTipText
    End Sub
    Private Sub ToolStripMenuItem17_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem17.MouseEnter
        Label_Photo.Text = ToolStripMenuItem17.ToolTipText
    End Sub

    Private Sub ConfirmerToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmerToolStripMenuItem6.Click
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Cursor = Cursors.WaitCursor
        EntréeRecherche = True
        AlbumsModif = True
        ' Selected years and their indices are copied into arrays first, because the selection is
        ' cleared and rebuilt later. With nothing selected, Dernier is -1, the arrays are empty
        ' and no update runs.
        Dim I As Object, Dernier As Object = Liste_Années.SelectedItems.Count - 1
        Dim C(Dernier) As Object, D(Dernier) As Object
        Liste_Années.SelectedItems.CopyTo(C, 0)
        Liste_Années.SelectedIndices.CopyTo(D, 0)

        ' Using disposes the shared BddTimbres connection at End Using, whatever the outcome. That
        ' is why a new connection is created and opened afterwards for the other handlers.
        Using BddTimbres
            Try
                'OPTIMISATION (création d'une transaction)
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                'Suppression de la collection des timbres
                For I = 0 To Dernier
                    ' Resets mint count, used count and value to 0 for every stamp of the year, in
                    ' the country outside lots or in the chosen lot. The year is inserted
                    ' unquoted, so Annee is compared as a number.
                    If Choix_Pays <> "" And Choix_Lot = "" Then RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = 0, NbOblitere = 0, Valeur = 0 WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Annee = " & C(I) & ") AND (Lot IS NULL)"
                    If Choix_Pays = "" And Choix_Lot <> "" Then RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = 0, NbOblitere = 0, Valeur = 0 WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Annee = " & C(I) & ")"
                    RequeteBddTimbres.ExecuteNonQuery()
                Next
                'OPTIMISATION (validation de la transaction)
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close()
                MessageBox.Show("L'opération n'a pas pu être effectuée : " & ex.Message, "Collector", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using

        ' Reopens the stamp database through the Jet 4.0 OLE DB provider. |DataDirectory| resolves
        ' to the application's data directory.
        BddTimbres = New Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        Liste_Années.ClearSelected()
        SelMultiple = True
        ' Indices are reselected from last to first with SelMultiple set, so selection handlers
        ' can tell a restore is in progress. Bouton_C_Click then refreshes the view.
        For J As Integer = Dernier To 0 Step -1
            Liste_Années.SelectedIndex = D(J)
        Next J
        SelMultiple = False
        Bouton_C_Click(Nothing, Nothing)
        Cursor = Cursors.Default
    End Sub

    Private Sub ConfirmerToolStripMenuItem6_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfirmerToolStripMenuItem6.MouseEnter

        ' En_Rouge is raised before the warning is shown. The wording differs from the catalogue
        ' deletion message, since only the collection is affected.
        En_Rouge = True
        If Liste_Années.SelectedItems.Count = 1 Then Label_Photo.Text = "ATTENTION : Supprimer l'année complète" & Str(Choix_Année) & " de la Collection après confirmation." Else _
                    Label_Photo.Text = "ATTENTION : Supprimer " & Liste_Années.SelectedItems.Count & " années complètes de la Collection après confirmation."
    End Sub


End Class
