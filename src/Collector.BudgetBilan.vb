' Lists expense or revenue records in a grid, totals them, shows a financial summary, and manages
' the album tabs and notes box. Each filter button queries the Timbres table for rows with Annee
' 1002 whose ValeurCouleur matches its word, and rebuilds DataGrid_Activités one row at a time.
' While loading, it adds prices and cotes into form-level totals. Maj_Activité then copies the
' current row into the editing controls and Maj_BilanActivité prints the totals, so the totals
' must be reset and filled before those two run. The tab handler enables option controls per album
' tab and restores each tab's remembered list selection.
Option Explicit On

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists expense rows. Record columns map to grid columns as Clef to 0, DateEmission to 1,
    ''' ValeurCouleur to 2 (activity type), Description to 3, Observation to 4, CoteNeuf to 5
    ''' (price) and CoteOblitere to 6 (cote). Every loaded row feeds the running totals that
    ''' Maj_BilanActivité prints.
    ''' </summary>
    Private Sub Bouton_Dépenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Dépenses.Click
        ' - Recherche des dépenses :
        Dim CommandeSQL As OleDb.OleDbCommand
        Dim RéponseSQL As OleDb.OleDbDataReader
        Dim Ligne As Integer

        CommandeSQL = BddTimbres.CreateCommand
        ' AND binds tighter than OR, so the query returns rows with Annee 1002 whose ValeurCouleur
        ' contains either the accented or the unaccented spelling, sorted by DateEmission.
        CommandeSQL.CommandText = "SELECT Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, Observation, DateEmission FROM Timbres WHERE (Annee = 1002) AND (ValeurCouleur LIKE '%Dépense%') OR (Annee = 1002) AND (ValeurCouleur LIKE '%Depense%') ORDER BY DateEmission"
        RéponseSQL = CommandeSQL.ExecuteReader
        ' Préparation de la page avant affichage :
        DataGrid_Activités.Rows.Clear()

        ' All totals are zeroed before the loop; without this, clicking a filter twice would add
        ' the same rows again. Valeur_Totale and the two counters are reset here even though this
        ' loop never adds to them.
        Ligne = 0 : Valeur_Totale = 0 : Nb_Total_Réf = 0 : Nb_Total_Oblitérés = 0 : Revenus_Totaux = 0 : Dépenses_Totales = 0 : Cote_Achats = 0 : Cote_Ventes = 0
        DataGrid_Activités.ColumnCount = 7
        Do While RéponseSQL.Read = True
            ' The grid grows by one row per record so that Item(column, Ligne) exists before it is
            ' written; with no records the grid stays empty.
            DataGrid_Activités.RowCount = Ligne + 1
            DataGrid_Activités.Item(0, Ligne).Value = RéponseSQL.GetValue(0)          ' Clef (n° d'enregistrement du timbre dans la BDD).
            ' Only the first ten characters of the date text are kept, which drops any time part
            ' that follows them.
            DataGrid_Activités.Item(1, Ligne).Value = Strings.Left(CStr(RéponseSQL.GetValue(8)), 10)       ' Date (de l'activité).
            DataGrid_Activités.Item(1, Ligne).ReadOnly = False
            DataGrid_Activités.Item(2, Ligne).Value = RéponseSQL.GetValue(3)          ' Type d'activité.
            ' Null database fields become empty strings, so the InStr tests and the edit boxes
            ' filled by Maj_Activité get text rather than DBNull.
            If IsDBNull(DataGrid_Activités.Item(2, Ligne).Value) = True Then DataGrid_Activités.Item(2, Ligne).Value = ""
            DataGrid_Activités.Item(2, Ligne).ReadOnly = False
            DataGrid_Activités.Item(3, Ligne).Value = RéponseSQL.GetValue(4)          ' Produit de l'activité.
            If IsDBNull(DataGrid_Activités.Item(3, Ligne).Value) = True Then DataGrid_Activités.Item(3, Ligne).Value = ""
            DataGrid_Activités.Item(3, Ligne).ReadOnly = False
            DataGrid_Activités.Item(4, Ligne).Value = RéponseSQL.GetValue(7)          ' Observations.
            If IsDBNull(DataGrid_Activités.Item(4, Ligne).Value) = True Then DataGrid_Activités.Item(4, Ligne).Value = ""
            DataGrid_Activités.Item(4, Ligne).ReadOnly = False
            ' A null price is shown as zero; FormatCurrency gives two decimals, grouped digits and
            ' parentheses for negatives.
            DataGrid_Activités.Item(5, Ligne).Value = FormatCurrency(If(IsDBNull(RéponseSQL.GetValue(5)), 0, RéponseSQL.GetValue(5)), 2, , TriState.True, TriState.True) ' Prix de l'activité.
            DataGrid_Activités.Item(5, Ligne).ReadOnly = False
            ' Totals are summed from the formatted cell text, which Visual Basic converts back to
            ' a number implicitly. The type is tested for both words whatever the filter. For
            ' example, a row typed 'Revenu' with price 12.50 adds 12.50 to Revenus_Totaux, and a
            ' type containing both words counts on both sides.
            If InStr(DataGrid_Activités.Item(2, Ligne).Value, "Revenu") <> 0 Then Revenus_Totaux += DataGrid_Activités.Item(5, Ligne).Value
            If InStr(DataGrid_Activités.Item(2, Ligne).Value, "Dépense") <> 0 Then Dépenses_Totales += DataGrid_Activités.Item(5, Ligne).Value

            DataGrid_Activités.Item(6, Ligne).Value = FormatCurrency(If(IsDBNull(RéponseSQL.GetValue(6)), 0, RéponseSQL.GetValue(6)), 2, , TriState.True, TriState.True)
            DataGrid_Activités.Item(6, Ligne).ReadOnly = False
            ' The cote column is split the same way: expense rows add to Cote_Achats and revenue
            ' rows add to Cote_Ventes.
            If InStr(DataGrid_Activités.Item(2, Ligne).Value, "Dépense") <> 0 Then Cote_Achats += DataGrid_Activités.Item(6, Ligne).Value
            If InStr(DataGrid_Activités.Item(2, Ligne).Value, "Revenu") <> 0 Then Cote_Ventes += DataGrid_Activités.Item(6, Ligne).Value

            Ligne += 1
        Loop
        ' Closing the reader frees the connection for later commands on BddTimbres.
        RéponseSQL.Close()

        DataGrid_Activités.Focus()

        ' Detail fields and the summary are refreshed only after the loop, so Maj_BilanActivité
        ' prints the complete totals.
        Maj_Activité()
        Maj_BilanActivité()
    End Sub

    ''' <summary>
    ''' Does the same loading and totalling as the expense button, filtered on the single spelling
    ''' 'Revenu'. Any change to the column mapping or the totals has to be made in both handlers.
    ''' </summary>
    Private Sub Bouton_Revenus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Revenus.Click
        ' - Recherche des recettes :
        Dim CommandeSQL As OleDb.OleDbCommand
        Dim RéponseSQL As OleDb.OleDbDataReader
        Dim Ligne As Integer
        CommandeSQL = BddTimbres.CreateCommand
        CommandeSQL.CommandText = "SELECT Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, Observation, DateEmission FROM Timbres WHERE (Annee = 1002) AND (ValeurCouleur LIKE '%Revenu%') ORDER BY DateEmission"
        RéponseSQL = CommandeSQL.ExecuteReader

        ' Préparation de la page avant affichage :
        DataGrid_Activités.Rows.Clear()
        Revenus_Totaux = 0 : Dépenses_Totales = 0 : Cote_Achats = 0 : Cote_Ventes = 0 : Ligne = 0 : Valeur_Totale = 0 : Nb_Total_Réf = 0 : Nb_Total_Oblitérés = 0
        DataGrid_Activités.ColumnCount = 7
        Do While RéponseSQL.Read = True
            DataGrid_Activités.RowCount = Ligne + 1
            DataGrid_Activités.Item(0, Ligne).Value = RéponseSQL.GetValue(0)          ' Clef (n° d'enregistrement du timbre dans la BDD).
            DataGrid_Activités.Item(1, Ligne).Value = Strings.Left(CStr(RéponseSQL.GetValue(8)), 10)       ' Date (de l'activité).
            DataGrid_Activités.Item(1, Ligne).ReadOnly = False
            DataGrid_Activités.Item(2, Ligne).Value = RéponseSQL.GetValue(3)          ' Type d'activité.
            If IsDBNull(DataGrid_Activités.Item(2, Ligne).Value) = True Then DataGrid_Activités.Item(2, Ligne).Value = ""
            DataGrid_Activités.Item(2, Ligne).ReadOnly = False
            DataGrid_Activités.Item(3, Ligne).Value = RéponseSQL.GetValue(4)          ' Produit de l'activité.
            If IsDBNull(DataGrid_Activités.Item(3, Ligne).Value) = True Then DataGrid_Activités.Item(3, Ligne).Value = ""
            DataGrid_Activités.Item(3, Ligne).ReadOnly = False
            DataGrid_Activités.Item(4, Ligne).Value = RéponseSQL.GetValue(7)          ' Observations.
            If IsDBNull(DataGrid_Activités.Item(4, Ligne).Value) = True Then DataGrid_Activités.Item(4, Ligne).Value = ""
            DataGrid_Activités.Item(4, Ligne).ReadOnly = False
            DataGrid_Activités.Item(5, Ligne).Value = FormatCurrency(If(IsDBNull(RéponseSQL.GetValue(5)), 0, RéponseSQL.GetValue(5)), 2, , TriState.True, TriState.True) ' Prix de l'activité.
            DataGrid_Activités.Item(5, Ligne).ReadOnly = False
            If InStr(DataGrid_Activités.Item(2, Ligne).Value, "Revenu") <> 0 Then Revenus_Totaux += DataGrid_Activités.Item(5, Ligne).Value
            If InStr(DataGrid_Activités.Item(2, Ligne).Value, "Dépense") <> 0 Then Dépenses_Totales += DataGrid_Activités.Item(5, Ligne).Value

            DataGrid_Activités.Item(6, Ligne).Value = FormatCurrency(If(IsDBNull(RéponseSQL.GetValue(6)), 0, RéponseSQL.GetValue(6)), 2, , TriState.True, TriState.True)
            DataGrid_Activités.Item(6, Ligne).ReadOnly = False
            If InStr(DataGrid_Activités.Item(2, Ligne).Value, "Dépense") <> 0 Then Cote_Achats += DataGrid_Activités.Item(6, Ligne).Value
            If InStr(DataGrid_Activités.Item(2, Ligne).Value, "Revenu") <> 0 Then Cote_Ventes += DataGrid_Activités.Item(6, Ligne).Value

            Ligne += 1

        Loop
        RéponseSQL.Close()

        DataGrid_Activités.Focus()

        Maj_Activité()
        Maj_BilanActivité()
    End Sub

    ''' <summary>
    ''' Rebuilds the list through Maj_ListeActivités, then refreshes the detail fields and the
    ''' summary from whatever totals the form holds at that point, and finally clears AModifier.
    ''' </summary>
    Private Sub Bouton_ToutVoir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_ToutVoir.Click
        Maj_ListeActivités()
        Maj_Activité()
        Maj_BilanActivité()
        AModifier = False
    End Sub

    ''' <summary>
    ''' Copies the grid's current row into the editing controls. It exits when the grid is empty or
    ''' no cell is current (X of -1), since CurrentCell.RowIndex would otherwise fail.
    ''' </summary>
    Private Sub Maj_Activité()
        If DataGrid_Activités.RowCount < 1 Or DataGrid_Activités.CurrentCellAddress.X = -1 Then Exit Sub

        ComboBox_Activités.Text = (DataGrid_Activités.Item(2, DataGrid_Activités.CurrentCell.RowIndex).Value)
        ComboBox_Produits.Text = (DataGrid_Activités.Item(3, DataGrid_Activités.CurrentCell.RowIndex).Value)
        TextBox_ObsActivité.Text = (DataGrid_Activités.Item(4, DataGrid_Activités.CurrentCell.RowIndex).Value)
        TextBox_Prix.Text = Trim((DataGrid_Activités.Item(5, DataGrid_Activités.CurrentCell.RowIndex).Value))
        ' The Leave handlers are called directly to reformat the copied price and cote; they
        ' ignore their arguments, so Nothing is enough.
        TextBox_Prix_Leave(Nothing, Nothing)
        TextBox_CoteActivité.Text = Trim((DataGrid_Activités.Item(6, DataGrid_Activités.CurrentCell.RowIndex).Value))
        TextBox_CoteActivité_Leave(Nothing, Nothing)

        ' A date cell that does not parse as a date is overwritten in the grid with today's date
        ' in dd/MM/yyyy form, so SetDate always receives a valid date.
        If Not IsDate(DataGrid_Activités.Item(1, DataGrid_Activités.CurrentCell.RowIndex).Value) Then DataGrid_Activités.Item(1, DataGrid_Activités.CurrentCell.RowIndex).Value = Today.ToString("dd/MM/yyyy")
        Calendrier.SetDate(DataGrid_Activités.Item(1, DataGrid_Activités.CurrentCell.RowIndex).Value)

    End Sub

    ''' <summary>
    ''' Writes the financial summary into TextBox_Aide_Activités from the form-level totals and
    ''' keeps a copy in Texte_Temp6. The balance is revenues minus expenses: revenues of 150 and
    ''' expenses of 200 give -50, which is shown in parentheses with two decimals.
    ''' </summary>
    Private Sub Maj_BilanActivité()

        TextBox_Aide_Activités.Text = vbCrLf & "Bilan financier des activités philatéliques : " & FormatCurrency((Revenus_Totaux - Dépenses_Totales), 2, , TriState.True, TriState.True) & vbCrLf
        TextBox_Aide_Activités.Text += "Total des dépenses : " & FormatCurrency(Dépenses_Totales, 2, , TriState.True, TriState.True) & vbCrLf
        TextBox_Aide_Activités.Text += "Total des revenus : " & FormatCurrency(Revenus_Totaux, 2, , TriState.True, TriState.True) & vbCrLf
        TextBox_Aide_Activités.Text += "Cote totale représentée par mes achats : " & FormatCurrency(Cote_Achats, 2, , TriState.True, TriState.True) & vbCrLf
        TextBox_Aide_Activités.Text += "Cote totale représentée par mes ventes : " & FormatCurrency(Cote_Ventes, 2, , TriState.True, TriState.True)

        Texte_Temp6 = TextBox_Aide_Activités.Text

    End Sub

    ''' <summary>
    ''' Sets which option controls are enabled for the selected album tab (0 to 3) and restores the
    ''' list selection remembered for that tab. Tabs 1 and 2 share ListBox_AnnéesAlbum but keep
    ''' separate memories, Ancien_Index_Année_Album and Ancien_Index_Classeur_Album, so switching
    ''' between them restores each tab's own item.
    ''' </summary>
    Private Sub TabControl_Albums_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl_Albums.SelectedIndexChanged
        Try
            If Me.TabControl_Albums.SelectedIndex = 3 Then
                Me.Bouton_Texte.Enabled = False
                Me.Bouton_Préface.Enabled = False
                Me.Bouton_Feuilleter.Enabled = False
                ' MiseEnPage is set to zero opacity here and on tabs 1 and 2; only tab 0 raises it
                ' again.
                MiseEnPage.Opacity = 0
            End If

            If Me.TabControl_Albums.SelectedIndex = 2 Then

                Ancien_Index_TabPageAlbums = TabControl_Albums.SelectedIndex
                cbGrille.Enabled = False : cbPhiligrane.Enabled = False : Bouton_Choix_Philigrane.Enabled = False : cbZoom.Enabled = False : cbSouris.Enabled = False : cbNumerotation.Enabled = True : cbEncadrement.Enabled = False : cbFondNoir.Enabled = False
                cbPhotos.Enabled = False : cbTextes.Enabled = False : cbCadre.Enabled = False : cbCadreExt.Enabled = False : cbTitre.Enabled = False : cbPage.Enabled = False : cbEnCollection.Enabled = True
                cB_Valeur_Couleur.Enabled = False : PictureAlignHautBas.Enabled = False : cbPerforations.Enabled = False : cbEnNoirEtBlanc.Enabled = True : ComboBox_Cadre.Enabled = False : Bouton_Texte.Enabled = False
                MiseEnPage.Opacity = 0 : Bouton_Préface.Enabled = False : Bouton_Feuilleter.Enabled = False

                ' On the first visit (-1), the memory is taken from the current selection, else
                ' from the year tab's memory, else 0. Clearing before assigning SelectedIndex
                ' makes the assignment a real change, so the list's selection-changed handling
                ' runs even when the same index is chosen again.
                If Ancien_Index_Classeur_Album = -1 Then
                    If ListBox_AnnéesAlbum.SelectedIndex <> -1 Then
                        Ancien_Index_Classeur_Album = ListBox_AnnéesAlbum.SelectedIndex
                    Else
                        If Ancien_Index_Année_Album <> -1 Then
                            Ancien_Index_Classeur_Album = Ancien_Index_Année_Album
                        Else
                            Ancien_Index_Classeur_Album = 0
                        End If
                    End If

                    ListBox_AnnéesAlbum.ClearSelected()
                    AlbumsModif2 = False
                    ListBox_AnnéesAlbum.SelectedIndex = Ancien_Index_Classeur_Album
                    ListBox_AnnéesAlbum.Focus()
                    Exit Sub

                End If

                ' Mémorise l'album précédemment sélectionné :
                If ListBox_AnnéesAlbum.SelectedIndex <> Ancien_Index_Classeur_Album Then
                    ' A different, non-empty selection becomes the new memory, while an empty
                    ' selection keeps the old one. When the list already shows the remembered
                    ' item, only focus is given, so nothing is reloaded. For example, a memory of
                    ' 4 and a selection of 2 give a memory of 2, and item 2 is then reselected.
                    If ListBox_AnnéesAlbum.SelectedIndex <> -1 Then
                        Ancien_Index_Classeur_Album = ListBox_AnnéesAlbum.SelectedIndex
                    End If
                Else : ListBox_AnnéesAlbum.Focus() : Exit Sub
                End If

                ListBox_AnnéesAlbum.ClearSelected()
                AlbumsModif2 = False
                ListBox_AnnéesAlbum.SelectedIndex = Ancien_Index_Classeur_Album
                ListBox_AnnéesAlbum.Focus()

            End If

            If Me.TabControl_Albums.SelectedIndex = 1 Then

                Ancien_Index_TabPageAlbums = TabControl_Albums.SelectedIndex
                cbGrille.Enabled = False : cbPhiligrane.Enabled = False : Bouton_Choix_Philigrane.Enabled = False : cbZoom.Enabled = False : cbSouris.Enabled = True : cbNumerotation.Enabled = True : cbEncadrement.Enabled = True : cbFondNoir.Enabled = True
                cbPhotos.Enabled = True : cbTextes.Enabled = False : cbCadre.Enabled = True : cbCadreExt.Enabled = False : cbTitre.Enabled = False : cbPage.Enabled = False : cbEnCollection.Enabled = True
                cB_Valeur_Couleur.Enabled = False : PictureAlignHautBas.Enabled = False : cbPerforations.Enabled = False : cbEnNoirEtBlanc.Enabled = True : ComboBox_Cadre.Enabled = False : Bouton_Texte.Enabled = False
                MiseEnPage.Opacity = 0 : Bouton_Préface.Enabled = False : Bouton_Feuilleter.Enabled = False

                ' Uses the same first-visit and memory logic as tab 2, but falls back to 0 only,
                ' without consulting the other tab's memory.
                If Ancien_Index_Année_Album = -1 Then
                    If ListBox_AnnéesAlbum.SelectedIndex <> -1 Then
                        Ancien_Index_Année_Album = ListBox_AnnéesAlbum.SelectedIndex
                    Else
                        Ancien_Index_Année_Album = 0
                    End If

                    ListBox_AnnéesAlbum.ClearSelected()
                    AlbumsModif2 = False
                    ListBox_AnnéesAlbum.SelectedIndex = Ancien_Index_Année_Album
                    ListBox_AnnéesAlbum.Focus()
                    Exit Sub

                End If

                ' Mémorise l'album précédemment sélectionné :
                If ListBox_AnnéesAlbum.SelectedIndex <> Ancien_Index_Année_Album Then
                    If ListBox_AnnéesAlbum.SelectedIndex <> -1 Then
                        Ancien_Index_Année_Album = ListBox_AnnéesAlbum.SelectedIndex
                    End If
                Else : ListBox_AnnéesAlbum.Focus() : Exit Sub
                End If

                ListBox_AnnéesAlbum.ClearSelected()
                AlbumsModif2 = False
                ListBox_AnnéesAlbum.SelectedIndex = Ancien_Index_Année_Album
                ListBox_AnnéesAlbum.Focus()

            End If

            If Me.TabControl_Albums.SelectedIndex = 0 Then
                ' Remet tous les contrôles en état sur la page "Pages".
                cbGrille.Enabled = True : cbPhiligrane.Enabled = True : Bouton_Choix_Philigrane.Enabled = True : cbSouris.Enabled = True : cbNumerotation.Enabled = True : cbEncadrement.Enabled = True : cbFondNoir.Enabled = True
                cbPhotos.Enabled = True : cbTextes.Enabled = True : cbCadre.Enabled = True : cbCadreExt.Enabled = True : cbTitre.Enabled = True : cbPage.Enabled = True : cbEnCollection.Enabled = False
                cB_Valeur_Couleur.Enabled = True : PictureAlignHautBas.Enabled = True : cbPerforations.Enabled = True : cbEnNoirEtBlanc.Enabled = True : ComboBox_Cadre.Enabled = True : MiseEnPage.Opacity = 100

                If ListBox_PagesAlbum.Items.Count > 0 Then
                    ' 1 And Not Checked is an integer And. Unchecked gives 1 And -1 = 1 and
                    ' checked gives 1 And 0 = 0; the result converts back to True or False, so
                    ' these buttons follow the perforations box.
                    Bouton_Texte.Enabled = 1 And Not cbPerforations.Checked
                    Bouton_Feuilleter.Enabled = 1 And Not cbPerforations.Checked
                    Bouton_Préface.Enabled = 1 And Not cbPerforations.Checked : cbZoom.Enabled = 1 And Not cbPerforations.Checked
                Else : Bouton_Texte.Enabled = False : Bouton_Feuilleter.Enabled = False : Bouton_Préface.Enabled = False : cbZoom.Enabled = False
                End If

                ' This line overrides the preface button state set just above. The button is
                ' enabled only when countries are listed, no '-PRÉFACE-' page exists yet,
                ' perforations are off and the selected country does not contain 'OLISTE'.
                If ListBox_PaysAlbum.Items.Count <> 0 And ListBox_PagesAlbum.Items.IndexOf("-PRÉFACE-") = -1 Then Bouton_Préface.Enabled = 1 And Not cbPerforations.Checked And InStr(ListBox_PaysAlbum.SelectedItem, "OLISTE") = 0 Else Bouton_Préface.Enabled = False

                Bouton_ImpPage.Enabled = True

                ' Pages follow the same first-visit and memory rules as the album lists, with a
                ' fallback of 0.
                If Ancien_Index_Page_Album = -1 Then
                    If ListBox_PagesAlbum.SelectedIndex <> -1 Then
                        Ancien_Index_Page_Album = ListBox_PagesAlbum.SelectedIndex
                    Else
                        Ancien_Index_Page_Album = 0
                    End If

                    ListBox_PagesAlbum.ClearSelected()
                    ListBox_PagesAlbum.SelectedIndex = Ancien_Index_Page_Album
                    ListBox_PagesAlbum.Focus()
                    Exit Sub
                End If

                ' Mémorise la page précédemment sélectionnée :
                If ListBox_PagesAlbum.SelectedIndex <> Ancien_Index_Page_Album Then
                    If ListBox_PagesAlbum.SelectedIndex <> -1 Then
                        Ancien_Index_Page_Album = ListBox_PagesAlbum.SelectedIndex
                    End If
                Else
                    ' SelMultiplePages is true only while ClearSelected runs, and it is reset
                    ' before the remembered page is reselected.
                    SelMultiplePages = True
                    ListBox_PagesAlbum.ClearSelected()
                    SelMultiplePages = False
                    ListBox_PagesAlbum.SelectedIndex = Ancien_Index_Page_Album
                    ListBox_PagesAlbum.Focus()
                    Exit Sub
                End If

                ' A single selection is cleared so the remembered page is freshly selected; a
                ' selection of several pages is not cleared first.
                If ListBox_PagesAlbum.SelectedItems.Count = 1 Then ListBox_PagesAlbum.ClearSelected()

                ListBox_PagesAlbum.SelectedIndex = Ancien_Index_Page_Album
                ListBox_PagesAlbum.Focus()

            End If

            Exit Sub

        Catch ex As Exception
            ' Any exception while switching tabs is swallowed, and the controls keep whatever
            ' state they reached before it.
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reformats the price when the box loses focus and when Maj_Activité loads a row. GetDoubleSQL
    ''' normalises the text, then a non-empty result is shown as two-decimal currency through
    ''' GetEuro; an empty one stays empty instead of becoming a zero amount.
    ''' </summary>
    Private Sub TextBox_Prix_Leave(sender As Object, e As EventArgs) Handles TextBox_Prix.Leave
        TextBox_Prix.Text = GetDoubleSQL(TextBox_Prix.Text)                                                  ' S'il existe, supprime le point séparateur des milliers.
        If TextBox_Prix.Text <> "" Then                                                                      ' Sort + Ajoute un symbole Euro à la cote du timbre.
            TextBox_Prix.Text = FormatCurrency(GetEuro(TextBox_Prix.Text), 2, , TriState.True, TriState.True)
        Else
            TextBox_Prix.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Applies the same normalisation to the cote field that TextBox_Prix_Leave applies to the
    ''' price.
    ''' </summary>
    Private Sub TextBox_CoteActivité_Leave(sender As Object, e As EventArgs) Handles TextBox_CoteActivité.Leave
        TextBox_CoteActivité.Text = GetDoubleSQL(TextBox_CoteActivité.Text)     ' S'il existe supprime le point séparateur des milliers.
        If TextBox_CoteActivité.Text <> "" Then                                 ' Sort + Ajoute un symbole Euro à la cote du timbre.
            TextBox_CoteActivité.Text = FormatCurrency(GetEuro(TextBox_CoteActivité.Text), 2, , TriState.True, TriState.True)
        Else
            TextBox_CoteActivité.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Shows a hint in Label_Photo when a reference is chosen and the page box is empty or reads 'A
    ''' définir'; with no reference, the label is left unchanged.
    ''' </summary>
    Private Sub TextBox_Page_MouseEnter(sender As Object, e As EventArgs)
        If ComboBox_Page.Text = "" And Choix_Référence <> "" Then Label_Photo.Text = "Le numéro de page du timbre n° " & Choix_Référence & " est indéfini."
        If ComboBox_Page.Text = "A définir" And Choix_Référence <> "" Then Label_Photo.Text = "Le numéro de page du timbre n° " & Choix_Référence & " est indéfini."
    End Sub

    ''' <summary>
    ''' Shows a hint that an album name is needed while ComboBox_Album is empty.
    ''' </summary>
    Private Sub ComboBox_Album_MouseEnter(sender As Object, e As EventArgs)
        If ComboBox_Album.Text = "" Then Label_Photo.Text = "Renseigner ou sélectionner un nom d'album de classement."
    End Sub

    ''' <summary>
    ''' Brings the notes box to the front and empties it; nothing is written to disk until the save
    ''' button is used.
    ''' </summary>
    Private Sub Bouton_Effacer_Click(sender As Object, e As EventArgs) Handles Bouton_Effacer.Click
        ' - Efface le contenu des notes :
        RichTextBox.BringToFront()
        RichTextBox.Clear()
        RichTextBox.Focus()
        RichTextBox.Text = ""
    End Sub

    Private Sub Bouton_Enregistrer_Click(sender As Object, e As EventArgs) Handles Bouton_Enregistrer.Click
        ' - Enregistre le contenu des notes :
        RichTextBox.BringToFront()
        ' Writes the notes as rich text to Aide\Notes.rtf under Dossier_Appli, replacing any
        ' earlier file.
        RichTextBox.SaveFile(Dossier_Appli & "\Aide\Notes.rtf", RichTextBoxStreamType.RichText)
        RichTextBox.Focus()
        RichTextBox.Text = RichTextBox.Text & ""
    End Sub

End Class
