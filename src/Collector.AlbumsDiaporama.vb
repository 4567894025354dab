' Runs the album slideshow, filters the image-database grid, shows the cover flag and adapts the
' layout when the form is resized. Bouton_Feuilleter_Click starts and stops the slideshow. When
' starting, it fills IndexFeuilletés with the page indices to show and sets Feuilleté to True.
' Timer_3s_Tick then reads Feuilleté and IndexFeuilletés, selects the next page, builds its HTML
' with GenerateHtmlPage and navigates WebBrowser_Diaporama to it, wrapping NbTimer_3s back to 0.
' Bouton_Pleinecran_Click turns the slideshow window into a small topmost tool window; when
' leaving that mode it calls Bouton_Feuilleter_Click to stop the slideshow. Several handlers do
' nothing while Start is 0.
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used with sUtilisateur to rebuild the window title after the slideshow or full-screen mode
    ''' ends.
    ''' </summary>
    Private sBdd As Object
    Private sUtilisateur As Object

    ''' <summary>
    ''' Works out the flag file from the chosen country or lot and shows it when the file exists,
    ''' then resets the captions of the statistics labels.
    ''' </summary>
    Private Sub Drapeau1()

        'le drapeau à afficher pour les pages de couvertures
        'Procédure pour éviter de gérer les drapeaux par cases à cocher

        'Efface le drapeau
        Dim Pays_Choisi As Object = Choix_Pays
        Dim Lot_Choisi As Object = Choix_Lot
        ' When neither a country nor a lot is chosen the path stays empty, File.Exists returns
        ' False and the picture box is hidden.
        Fichier_Drapeau1 = ""

        If Pays_Choisi <> "" Then
            Fichier_Drapeau1 = Dossier_Appli + "\Photos\Drapeaux\" + Pays_Choisi + ".bmp"
        End If

        ' A chosen lot overrides the country path, and the name comes from ComboBox_Pays.Text
        ' rather than from the lot value itself.
        If Lot_Choisi <> "" Then
            Fichier_Drapeau1 = (Dossier_Appli & "\Photos\Drapeaux\" & ComboBox_Pays.Text & ".bmp")
        End If

        If System.IO.File.Exists(Fichier_Drapeau1) Then
            PictureBox_Drapeau1.Visible = True
            ' FileMode.Open needs an existing file, which the File.Exists test above guarantees.
            Dim Fichier_Drap As System.IO.FileStream = New System.IO.FileStream(Fichier_Drapeau1, IO.FileMode.Open)
            PictureBox_Drapeau1.Image = System.Drawing.Image.FromStream(Fichier_Drap)
            Fichier_Drap.Close()
        Else
            PictureBox_Drapeau1.Visible = False
        End If


        ' These captions are written again on every call, whatever flag was found.
        Label_Titre_Pays.Text = "Pays ou Thématique"
        Label_Titre_Année.Text = "Année sélectionnée"
        Label_Collection.Text = "Nombre de pays, thématiques et timbres référencés."
        Label_NeufOblitérés.Text = "Nombre de timbres neufs et oblitérés de la Collection par pays."
        Label_EtatTousPays.Text = "Estimation de la valeur des timbres de la Collection par pays."
        Label_NeufOblitérésThématiques.Text = "Nombre de timbres neufs et oblitérés dans les thématiques."
        Label_EtatTousThématiques.Text = "Estimation de la valeur des timbres dans les thématiques."
        Label_EtatPays.Text = "Nombre de timbres dans le catalogue sélectionné."
        Label_Nb_Images.Text = "Nombre d'images face et dos dans le dossier du pays."
        Label_NbTimbres_Pays.Text = "Nombre de timbres neufs et oblitérés en Collection."
        Label_EtatPays2.Text = "Estimation de la valeur des timbres en Collection."
        Label_NbMancoDispo.Text = "Nombre de timbres en Mancoliste et Dispoliste."
        Label_CoteTot_Année.Text = "Cote totale de l'année en timbres neufs."
        Label_NbTimbres_Année.Text = "Nombre de timbres neufs et oblitérés en Collection."
        Label_CoteAnnée_Collection.Text = "Estimation de la valeur des timbres en Collection."
        Label_CoteMoyAnnée_Collection.Text = "Valeur moyenne de chaque timbre possédé."
    End Sub

    ''' <summary>
    ''' Filters DataGridView_BddImages on the text of column 1, using the keywords found in the
    ''' chosen category text.
    ''' </summary>
    Private Sub ComboBox_Fichier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Fichier.SelectedIndexChanged

        'Affichage des images suivant le sujet somme exemple : Images Originales,  PDF, Images ALBUM, etc.

        If Start = 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim Compteur_AJOUTIMAGE As Integer

        DataGridView_BddImages.ClearSelection()
        Bouton_ImportBdd.Enabled = False
        TextBox_RechercherGrille.Text = "Saisir le texte à rechercher"

        ' Every row is made visible first, so each filter starts from the full grid rather than
        ' from the previous filter's result.
        For Compteur_AJOUTIMAGE = 0 To DataGridView_BddImages.RowCount - 1
            DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = True
        Next Compteur_AJOUTIMAGE

        ' InStr returns a position, and any non-zero position counts as True. A text containing
        ' "TOUS" takes this branch only, and no keyword filter runs.
        If InStr(ComboBox_Fichier.Text.ToUpper, "TOUS") Then
            For Compteur_AJOUTIMAGE = 0 To DataGridView_BddImages.RowCount - 1
                DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = True
            Next Compteur_AJOUTIMAGE

            ' Stops on an empty grid before row 0 and the last row are read.
            If DataGridView_BddImages.RowCount = 0 Then Exit Sub
            TriBDD()

            ' If, after sorting, the date in column 6 of the first row is later than that of the
            ' last row (for example 2020 first, 2019 last), TriBDD runs a second time.
            Dim Date_Début As Object = CDate(DataGridView_BddImages.Item(6, 0).Value)
            Dim Date_Fin As Object = CDate(DataGridView_BddImages.Item(6, DataGridView_BddImages.RowCount - 1).Value)

            If Date_Début > Date_Fin Then
                TriBDD()
            End If
        Else

            ' The keyword filters below add up: a category text holding several keywords hides
            ' every row that fails any of them. Cell text is matched case-sensitively here, except
            ' in the IMAGE filter.
            If InStr(ComboBox_Fichier.Text.ToUpper, "CATALOGUE") Then
                For Compteur_AJOUTIMAGE = 0 To DataGridView_BddImages.RowCount - 1
                    If InStr(CStr(DataGridView_BddImages.Item(1, Compteur_AJOUTIMAGE).Value), "CATALOGUE") = 0 Then DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = False
                Next
            End If

            If InStr(ComboBox_Fichier.Text.ToUpper, "ALBUM") Then
                For Compteur_AJOUTIMAGE = 0 To DataGridView_BddImages.RowCount - 1
                    If InStr(CStr(DataGridView_BddImages.Item(1, Compteur_AJOUTIMAGE).Value), "ALBUM") = 0 Then DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = False
                Next
            End If

            ' The category keyword is "COTE", but the cell must contain "COTES", so a cell holding
            ' only "COTE" is hidden.
            If InStr(ComboBox_Fichier.Text.ToUpper, "COTE") Then
                For Compteur_AJOUTIMAGE = 0 To DataGridView_BddImages.RowCount - 1
                    If InStr(CStr(DataGridView_BddImages.Item(1, Compteur_AJOUTIMAGE).Value), "COTES") = 0 Then DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = False
                Next
            End If

            If InStr(ComboBox_Fichier.Text.ToUpper, "IMAGE") Then
                For Compteur_AJOUTIMAGE = 0 To DataGridView_BddImages.RowCount - 1
                    ' The cell text is upper-cased first, so "Image" or "image" in column 1 also
                    ' matches.
                    If InStr(DataGridView_BddImages.Item(1, Compteur_AJOUTIMAGE).Value.ToString.ToUpper, "IMAGE") = 0 Then DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = False
                Next
            End If

            If InStr(ComboBox_Fichier.Text.ToUpper, "MISE") Then
                For Compteur_AJOUTIMAGE = 0 To DataGridView_BddImages.RowCount - 1
                    If InStr(CStr(DataGridView_BddImages.Item(1, Compteur_AJOUTIMAGE).Value), "MISE") = 0 Then DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = False
                    ' A row whose column 10 holds "A mettre à jour" is shown again even when
                    ' column 1 lacks "MISE" or an earlier filter hid it.
                    If InStr(CStr(DataGridView_BddImages.Item(10, Compteur_AJOUTIMAGE).Value), "A mettre à jour") Then DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = True
                Next
            End If

            If InStr(ComboBox_Fichier.Text.ToUpper, "PDF") Then
                For Compteur_AJOUTIMAGE = 0 To DataGridView_BddImages.RowCount - 1
                    ' Unlike the other filters, this one also sets matching rows visible, so a PDF
                    ' row hidden by an earlier keyword reappears.
                    If InStr(CStr(DataGridView_BddImages.Item(1, Compteur_AJOUTIMAGE).Value), "PDF") = 0 Then
                        DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = False
                    Else
                        DataGridView_BddImages.Rows(Compteur_AJOUTIMAGE).Visible = True
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' CStr of a Char is never empty, so every key press is replaced by Chr(0). Typing is blocked,
    ''' and these combo boxes can only be changed by picking an item.
    ''' </summary>
    Private Sub ComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_Fichier.KeyPress, ComboBox_Qualité.KeyPress, ComboBox_QualitéDispo.KeyPress, ComboBox_TauxOblitCollec.KeyPress, ComboBox_TauxNeufCollec.KeyPress, ComboBox_TauxOblitDispo.KeyPress, ComboBox_TauxNeufDispo.KeyPress, ComboBox_QualitéManco.KeyPress, ComboBox_TauxNeufManco.KeyPress, ComboBox_TauxOblitManco.KeyPress, ComboBox_Filtrer_Recherche.KeyPress
        If CStr(e.KeyChar) <> "" Then
            e.KeyChar = Chr(0)
        End If
    End Sub

    Private Sub DataGrid_Listes_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid_Listes.CellLeave


        ' When a cell is left, the current row's font goes back to regular 8 points, whatever
        ' style it had while it was current.
        DataGrid_Listes.CurrentRow.DefaultCellStyle.Font = New Font(DataGrid_Listes.Font.FontFamily, 8, FontStyle.Regular)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DataGrid_Activités_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid_Activités.CellLeave

        ' Same reset for the activities grid, at 9 points.
        DataGrid_Activités.CurrentRow.DefaultCellStyle.Font = New Font(DataGrid_Activités.Font.FontFamily, 9, FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' Removes apostrophes and trims the page text, so " 'p3' " becomes "p3". If nothing is left,
    ''' the text becomes "A définir".
    ''' </summary>
    Private Sub TextBox_Page_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        ComboBox_Page.Text = Trim(ComboBox_Page.Text.Replace("'", ""))
        If ComboBox_Page.Text = "" Then
            ComboBox_Page.Text = "A définir"
        End If

    End Sub

    ''' <summary>
    ''' Applies the chosen font family to the page text box at 10 points, keeping its current style,
    ''' and saves the name to the registry value PoliceAlbums.
    ''' </summary>
    Private Sub ComboBox_Polices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Polices.SelectedIndexChanged

        'Pour choisir la police des textes

        If Start = 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        sPoliceTextes = ComboBox_Polices.Text
        Dim Police As New FontFamily(ComboBox_Polices.Text)
        MiseEnPage.TextBox_Texte.Font = New Font(Police, 10, MiseEnPage.TextBox_Texte.Font.Style)

        My.Computer.Registry.SetValue(CStr(sRegPHILA), "PoliceAlbums", sPoliceTextes)

        'Pour être visible, mais activation des boutons de choix des planches
        '-----------------------------------------------------------------------

        Dim SelectionPays As Object = ListBox_PaysAlbum.SelectedItem
        ' Clearing and then restoring the same country raises the list box's selection change
        ' again, so its dependent handlers run again after the font change.
        ListBox_PaysAlbum.SelectedIndex = -1
        ListBox_PaysAlbum.SelectedItem = SelectionPays

    End Sub

    ''' <summary>
    ''' Acts as a toggle, and Feuilleté decides the direction. When it is False the slideshow is
    ''' prepared and started; when it is True the slideshow is stopped.
    ''' </summary>
    Private Sub Bouton_Feuilleter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Feuilleter.Click

        'CREER LE TABLEAU DES FEUILLETES
        '--------------------------------
        If Feuilleté = False Then

            ' With several pages selected, only those are shown; for example, selected indices 2,
            ' 5 and 7 give IndexFeuilletés = {2, 5, 7}. SelMultiplePages2 records that this
            ' selection must be restored when the slideshow stops.
            If ListBox_PagesAlbum.SelectedItems.Count > 1 Then
                ReDim Preserve IndexFeuilletés(ListBox_PagesAlbum.SelectedIndices.Count - 1)
                ListBox_PagesAlbum.SelectedIndices.CopyTo(IndexFeuilletés, 0)
                SelMultiplePages2 = True
            Else
                ' Otherwise every page index from 0 to Count - 1 is used. With no pages the loop
                ' does not run, and the array keeps its previous contents.
                For i As Integer = 0 To ListBox_PagesAlbum.Items.Count - 1
                    ReDim Preserve IndexFeuilletés(i)
                    IndexFeuilletés(i) = i
                Next i
            End If

        End If

        ' The timer starts before the direction is known; the stop branch below stops it again.
        Timer_3s.Start() 'Déclenche l'événement à intervalles réguliers (variable Timer_3s.interval)

        ' With no pages, Feuilleté is forced to True so that the branch below stops at once
        ' instead of starting an empty slideshow.
        If ListBox_PagesAlbum.Items.Count < 1 Then

            Bouton_Feuilleter.Enabled = False 'Feuilleter =False >> boucle sans fin

            'Sortie du programme Timer_3s_Tick
            'Condition sortie Feuilleté = True
            Feuilleté = True
        End If

        If Feuilleté = False Then
            ' Both browsers are blanked before a new slideshow starts.
            WebBrowser_Pages.Navigate(New Uri("about:blank"))
            WebBrowser_Diaporama.Navigate(New Uri("about:blank"))
        End If

        If Feuilleté = False Then
            ' Grid and watermark are switched off for the slideshow pages.
            If cbGrille.Checked = True Then cbGrille.Checked = False
            If cbPhiligrane.Checked = True Then cbPhiligrane.Checked = False
        End If

        ' Stop branch: resets the counter and the flag, then restores the album tabs, buttons and
        ' lists that the start branch disabled.
        If Feuilleté = True Then 'DESACTIVE LE DIAPORAMA

            Timer_3s.Stop()
            NbTimer_3s = 0
            Feuilleté = False

            WebBrowser_Diaporama.SendToBack()
            WebBrowser_Diaporama.Visible = False
            TabControl_Albums.Visible = True

            Bouton_Retouche.Visible = True
            Panel_Options.Visible = False

            Refresh()
            WebBrowser_Diaporama.Width = Panel_Sélections.Location.X - 3
            Bouton_Feuilleter.Text = "Feuilleter"
            ' MiseEnPage was made fully transparent while the slideshow ran, and this makes it
            ' visible again.
            MiseEnPage.Opacity = 100
            Me.Text = " PHILA-Collector - " + sBdd + " / " + sUtilisateur

            If ListBox_PagesAlbum.Items.Count > 0 Then Bouton_Texte.Enabled = True

            ' The preface button stays disabled when a "-PRÉFACE-" page already exists.
            If Not ListBox_PagesAlbum.Items.IndexOf("-PRÉFACE-") = -1 Then Bouton_Préface.Enabled = False Else Bouton_Préface.Enabled = True

            Bouton_ImpPage.Enabled = True

            Bouton_Pleinecran.Visible = False
            ListBox_AnnéesAlbum.Enabled = True
            ListBox_PaysAlbum.Enabled = True

            ' SelMultiplePages is raised while the indices are added back, as in the tick handler,
            ' and the selection handler is then called once, explicitly.
            If SelMultiplePages2 Then  'Remettre la sélection multiple

                SelMultiplePages = True
                For i As Integer = 0 To IndexFeuilletés.Length - 1
                    ListBox_PagesAlbum.SelectedIndices.Add(IndexFeuilletés(i))
                Next
                SelMultiplePages = False
                ListBox_PagesAlbum.Refresh()

                ListBox_PagesAlbum_SelectedIndexChanged(Nothing, Nothing)
                SelMultiplePages2 = False
            End If

        Else

            ' Start branch: hides the album tabs, shows the slideshow browser on top and locks the
            ' lists and editing buttons until the slideshow stops.
            WebBrowser_Diaporama.Width = Panel_Sélections.Location.X - 3

            TabControl_Albums.Visible = False
            Bouton_Retouche.Visible = False

            WebBrowser_Diaporama.BringToFront()
            WebBrowser_Diaporama.Visible = True
            Me.Text = " PHILA-Collector - Diaporama de l'Album virtuel " & ListBox_PaysAlbum.SelectedItem
            Bouton_Feuilleter.Text = "Arrêter"
            MiseEnPage.Opacity = 0

            Bouton_Préface.Enabled = False
            Bouton_Texte.Enabled = False
            Bouton_ImpPage.Enabled = False


            ListBox_AnnéesAlbum.Enabled = False
            ListBox_PaysAlbum.Enabled = False
            Bouton_Pleinecran.Visible = True
            Bouton_Pleinecran.BringToFront()
            Refresh()

            'Lance le timer
            'Condition de sortie du Timer_Feuilleter = True
            '-----------------------------------------------
            Feuilleté = True
            ' The counter goes back to 0 with Feuilleté now True, so the first tick shows
            ' IndexFeuilletés(0).
            NbTimer_3s = 0

        End If
    End Sub

    ''' <summary>
    ''' Widens the slideshow browser up to the selection panel and adjusts grids and panels to the
    ''' new form size.
    ''' </summary>
    Private Sub Catalogue_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        WebBrowser_Diaporama.Width = Panel_Sélections.Location.X - 3


        ' Above 1240 pixels, columns 4 and 18 appear and share the extra width. For example, a
        ' 1440-wide form gives a 1406-wide grid, 196 spare pixels, and widths of 198 and 218.
        If Me.Size.Width > 1240 Then
            DataGrid_Listes.Size = New Size(Me.Size.Width - 34, DataGrid_Listes.Height)
            DataGrid_Listes.Columns(4).Visible = True
            DataGrid_Listes.Columns(4).Width = 100 + (DataGrid_Listes.Width - 1210) / 2
            DataGrid_Listes.Columns(18).Visible = True
            DataGrid_Listes.Columns(18).Width = 120 + (DataGrid_Listes.Width - 1210) / 2
            DataGrid_Listes.Location = New Point(Onglets.Location.X + 12, DataGrid_Listes.Location.Y)
            TabPageRecherches.Refresh()

        Else
            DataGrid_Listes.Columns(4).Visible = False
            DataGrid_Listes.Columns(18).Visible = False
            DataGrid_Listes.Width = 988
            DataGrid_Listes.Location = New Point(ListBox_Pays_Lots.Location.X, DataGrid_Listes.Location.Y)
            DataGrid_Listes.Refresh()
        End If

        If CheckBox_LongPays.Checked Then
            ' With the long-country option, the panel grows by half of the width beyond 1026; for
            ' example, 1226 gives a width of 264.
            Panel_Sélections.Width = 164 + (Me.Size.Width - 1026) / 2
            Panel_Sélections.Location = New Point(TabControl_Albums.Location.X + 840, 22)
        End If

        ' The collection sheet is resized only when its first tab and the second main tab are both
        ' showing.
        If TabControl_Fiche.SelectedIndex = 0 And Onglets.SelectedIndex = 1 Then 'Resize TabPage Fiche Collection
            TabControl_Fiche.Width = Me.Size.Width - 26 - TabControl_Fiche.Location.X
            TabControl_Fiche.Height = Me.Size.Height - 136
            GroupBox_Info.Width = TabControl_Fiche.Width - 1
        End If

    End Sub

    ''' <summary>
    ''' Each tick shows one slideshow page, then moves the counter on.
    ''' </summary>
    Private Sub Timer_3s_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_3s.Tick

        'Chaque pages de l'ALBUM est exposée à intervalles réguliers = Timer_3s.interval

        Try

            If Feuilleté = True Then

                ' The interval is read again on every tick, in milliseconds, so a TrackBar_Durée
                ' value of 6 gives 3000 ms from the next tick on.
                Timer_3s.Interval = TrackBar_Durée.Value * 1000 / 2
                ' SelMultiplePages is raised around clearing the list, as it is when a selection
                ' is restored in Bouton_Feuilleter_Click.
                SelMultiplePages = True
                ListBox_PagesAlbum.ClearSelected()
                ListBox_PagesAlbum.Refresh()
                SelMultiplePages = False
                ' Selects the page at the current position, then advances the position.
                ListBox_PagesAlbum.SelectedIndex = IndexFeuilletés(NbTimer_3s)
                NbTimer_3s += 1
                Dim Page As String = Trim(ListBox_PagesAlbum.Text)
                ' The page is built from the selected item's text, the country and every display
                ' option; TrackBar1.Value / 10 turns 38 into a scale of 3.8.
                Dim Adresse_Page As Object = GenerateHtmlPage(Page, ListBox_PaysAlbum.Text, cbNumerotation.Checked, cbEncadrement.Checked, cbFondNoir.Checked, cbPhotos.Checked, TrackBar1.Value / 10, cbCadre.Checked, cbGrille.Checked, cbTextes.Checked, cbZoom.Checked, cbCadreExt.Checked, cbTitre.Checked, cbPage.Checked, cbPhiligrane.Checked, cB_Valeur_Couleur.Checked, cbPerforations.Checked, cbEnNoirEtBlanc.Checked, 0)
                ' The browser navigates only when a non-empty address comes back.
                If Len(Adresse_Page) > 0 Then WebBrowser_Diaporama.Navigate(New Uri(CStr(Adresse_Page)))
                ' With three indices, showing the third page brings the counter to 3, which wraps
                ' to 0, so the pages loop until the slideshow is stopped.
                If NbTimer_3s = IndexFeuilletés.Length Then NbTimer_3s = 0

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Switches between a compact topmost slideshow window and the normal 1024 × 768 form.
    ''' </summary>
    Private Sub Bouton_Pleinecran_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Pleinecran.Click

        If Not PleinEcranUtilisé Then

            Me.AutoScroll = False
            Me.MinimumSize = New Size(320, 320)
            ' The window size follows TrackBar1; at 38 it is 825 × 1175 pixels.
            Me.Size = New Size(820 * TrackBar1.Value / 38 + 5, 1175 * TrackBar1.Value / 38) 'CP211 Format A5

            Panel_Sélections.Visible = False
            Onglets.Visible = False

            ' Moving the hidden panel 300 pixels to the right widens the browser by the same
            ' amount, because its width is tied to the panel's position.
            Panel_Sélections.Location = New Point(Panel_Sélections.Location.X + 300, 22)
            WebBrowser_Diaporama.Width = Panel_Sélections.Location.X - 3
            WebBrowser_Diaporama.Refresh()

            Me.TopMost = True
            Me.Text = " PHILA-Collector - Diaporama de l'Album virtuel " & ListBox_PaysAlbum.SelectedItem

            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.WindowState = FormWindowState.Normal

            PleinEcranUtilisé = True

            Bouton_Pleinecran.BackgroundImage = My.Resources.ic_13
            Bouton_Pleinecran.BringToFront()
            Refresh()

        Else

            Me.AutoScroll = True
            Me.MinimumSize = New Size(1024, 768)
            Me.Size = New Size(1024, 768)

            Me.TopMost = False
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            Me.Text = " PHILA-Collector - " + sBdd + " / " + sUtilisateur

            ' This button is visible only while the slideshow runs, so Feuilleté is True here and
            ' the call takes the stop branch.
            Bouton_Feuilleter_Click(Nothing, Nothing)
            Me.WindowState = FormWindowState.Normal
            PleinEcranUtilisé = False

            ' The panel goes back to its fixed place, and the browser width is recomputed from it.
            Panel_Sélections.Location = New Point(844, 22)
            WebBrowser_Diaporama.Width = Panel_Sélections.Location.X - 3
            WebBrowser_Diaporama.Refresh()
            Panel_Sélections.Visible = True
            Onglets.Visible = True
            TabControl_Albums.Visible = True

            Bouton_Pleinecran.BackgroundImage = My.Resources.ic_7
            Bouton_Pleinecran.SendToBack()
        End If

    End Sub

    ''' <summary>
    ''' Only a click on the column shown at display position 4 sorts the grid; the flags are then
    ''' assigned again for the new row order.
    ''' </summary>
    Private Sub DataGridView_BddImages_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView_BddImages.ColumnHeaderMouseClick

        Dim Colonne_Choisie = DataGridView_BddImages.Columns(e.ColumnIndex)
        If Not Colonne_Choisie.DisplayIndex = 4 Then Exit Sub
        TriBDD()
        Affecter_Drapeaux()


    End Sub

End Class
