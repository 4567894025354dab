' Applies one field edit to many stamp records at once, from a context-menu click. The handler
' first gathers the target rows: either the years selected in Liste_Années, or the keys of the
' rows selected in the catalogue, mancoliste or dispoliste list. It then reads whichever field has
' focus and builds one SQL SET clause in Maj. It runs that clause in one transaction against the
' Timbres table. Finally it reloads the catalogue and reselects the edited rows. Quality, series
' and rate-driven value edits are passed to Appliquer_Qualité, Appliquer_Série and
' Appliquer_Valeurs instead, and return before any SQL is built.
Imports System.Drawing.Text
Imports System.Drawing.Printing

Partial Public Class Collector
    Inherits System.Windows.Forms.Form
' Modification des lots timbres piochés en masse.
#Disable Warning BC42105 ' La fonction ne retourne pas tous les codes de chemins.
    ''' <summary>
    ''' The focused control decides everything here, so the menu must be opened while the edited
    ''' field still has focus. At most one SET clause survives: each later matching block overwrites
    ''' Maj.
    ''' </summary>
    Private Sub ComboBox_ContextMenuStrip2_Click(sender As Object, e As EventArgs) Handles ComboBox_ContextMenuStrip2.Click

        Dim j, k, Indice As Integer, Année_Sélection As Object, Lot_Sélection As Object
        ' The focused control's name is kept because the reloads further down can move focus, and
        ' the L2 section still has to know whether the year or the lot was edited.
        Composant_Actif = Me.ActiveControl.Name
        Dim Pays_Sélection As Object = Trim$(ComboBox_Pays.Text), Select_Thème As Object = Trim$(ComboBox_Lots.Text), Année_Maj As Object = Trim$(TextBox_Année.Text)

        ' Only a non-numeric year stops the whole edit here. A numeric year of 1800 or less is
        ' replaced later, and only when the year box itself is being edited.
        If Not IsNumeric(Année_Maj) Then
            En_Rouge = True
            Label_Photo.Text = "Saisir une année valide. (Numérique, valeur supérieure à 1800)."
            MsgBox("Saisir une année valide. (Numérique, valeur supérieure à 1800).", MsgBoxStyle.Exclamation, "Saisie de l'année invalide")
            Surligner_Composant_Actif()
            Exit Sub
        End If

        Dim NumTim As Object = Trim$(TextBox_Numero_Timbre.Text)
        ' Every array starts with one Nothing slot. That matters for Années: if it stays
        ' untouched, Années(0) is Nothing, and the update step takes this as meaning rows are
        ' targeted by key rather than by year.
        Dim Contenu As Object() = New Object(0) {}, Années() As Object = New Object(0) {}, Tbr_Surlignés() As Object = New Object(0) {},
        Clés() As Object = New Object(0) {}, Indices_Liste_Timbres() As Integer = New Integer(0) {}, Indices_Liste_Timbres2() As Integer = New Integer(0) {},
        Depuis_Liste_Timbres() As Integer = New Integer(0) {}, Maj As String = "", Act As Integer = -1,
        Couleur_Composant As Color, Nb_Tim As Integer, Indice_Sélection As Integer
        Couleur_Composant = Color_Catalogue
        Dim Select_Année_Cat As Object = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0)
        Année_Sélection = Liste_Années.SelectedItem
        Lot_Sélection = Liste_Lots_Thèmes.SelectedItem

        ' Album mode: when the album box has focus, years are selected and no stamp list has a
        ' selection, the edit targets whole years instead of single records.
        If ComboBox_Album.Focused And Liste_Années.SelectedItems.Count > 0 And Liste_Timbres.SelectedIndex = -1 And Liste_Timbres2.SelectedIndex = -1 And ListBox_Dispoliste.SelectedIndex = -1 And ListBox_Mancoliste.SelectedIndex = -1 Then
            Act = Liste_Années.SelectedItems.Count - 1
            If Act < 0 Then Exit Sub
            ReDim Preserve Années(Act)
            For k = 0 To Act : Années(k) = Liste_Années.SelectedItems(k) : Next
            ' Clearing and then reselecting index 15 makes the selection change again, so the
            ' search list's change handler runs again on the refreshed data.
            Select Case ListBox_Recherches.SelectedIndex
                Case 15
                    ListBox_Recherches.ClearSelected() : ListBox_Recherches.SelectedIndex = 15
            End Select
        Else
            ' Catalogue mode: each selected catalogue index is mapped through Clés_Liste_Timbres
            ' to a record key. The same indices are kept in Depuis_Liste_Timbres so they can be
            ' reselected after the reload.
            If Liste_Timbres.BackColor = Color_Catalogue Or Liste_Timbres.BackColor = Color_Catalogue_Exit Then
                ' The index minus one becomes 0 when the result is -1 or -2. For example,
                ' SelectedIndex -1 gives "-2" then 0, SelectedIndex 0 gives "-1" then 0, and
                ' SelectedIndex 5 gives 4.
                Indice_Sélection = (Liste_Timbres2.SelectedIndex - 1).ToString.Replace("-1", 0).ToString.Replace("-2", 0)
                Act = Liste_Timbres.SelectedItems.Count - 1
                ReDim Preserve Indices_Liste_Timbres2(Act) : ReDim Preserve Tbr_Surlignés(Act) : Liste_Timbres2.SelectedIndices.CopyTo(Indices_Liste_Timbres2, 0)
                Liste_Timbres.SelectedItems.CopyTo(Tbr_Surlignés, 0)
                ' With no catalogue selection, Act is -1, so the ReDim calls above have produced
                ' empty arrays, and the sub leaves before any key is read.
                If Act < 0 Then Exit Sub
                Couleur_Composant = Color_Collection
                Nb_Tim = Liste_Timbres2.Items.Count
                ReDim Preserve Contenu(Act) : ReDim Preserve Indices_Liste_Timbres(Act) : ReDim Preserve Depuis_Liste_Timbres(Act)

                For k = 0 To Act
                    Contenu(k) = Clés_Liste_Timbres(Liste_Timbres.SelectedIndices(k))
                    Indices_Liste_Timbres(k) = Liste_Timbres.SelectedIndices(k)
                    Depuis_Liste_Timbres(k) = Liste_Timbres.SelectedIndices(k)
                Next
            End If
            ' The mancoliste block runs after the catalogue block, so when its list is active and
            ' has a selection, its keys and colour replace the catalogue ones. The dispoliste
            ' block below can replace them again in the same way.
            If ListBox_Mancoliste.BackColor = Color_Mancoliste And ListBox_Mancoliste.SelectedItems.Count <> 0 Then
                Indice_Sélection = (ListBox_Mancoliste.SelectedIndex - 1).ToString.Replace("-1", 0).ToString.Replace("-2", 0)
                Couleur_Composant = Color_Mancoliste
                Act = ListBox_Mancoliste.SelectedItems.Count - 1 : Nb_Tim = ListBox_Mancoliste.Items.Count
                If Act < 0 Then Exit Sub
                ReDim Preserve Contenu(Act) : ReDim Preserve Indices_Liste_Timbres(Act)
                For k = 0 To Act
                    Contenu(k) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices(k))
                    Indices_Liste_Timbres(k) = ListBox_Mancoliste.SelectedIndices(k)
                Next
            End If
            If ListBox_Dispoliste.BackColor = Color_Dispoliste And ListBox_Dispoliste.SelectedItems.Count <> 0 Then
                Indice_Sélection = (ListBox_Dispoliste.SelectedIndex - 1).ToString.Replace("-1", 0).ToString.Replace("-2", 0)
                Couleur_Composant = Color_Dispoliste
                Act = ListBox_Dispoliste.SelectedItems.Count - 1
                Nb_Tim = ListBox_Dispoliste.Items.Count
                If Act < 0 Then Exit Sub
                ReDim Preserve Contenu(Act) : ReDim Preserve Indices_Liste_Timbres(Act)
                For k = 0 To Act
                    Contenu(k) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices(k))
                    Indices_Liste_Timbres(k) = ListBox_Dispoliste.SelectedIndices(k)
                Next
            End If
            ' Reaching this point with Act -1 means no list had a usable selection, so there is
            ' nothing to update.
            If Act < 0 Then Exit Sub
        End If
        ' Quality and series edits are handed off whole and never build an SQL clause here. A
        ' quality box with no selection (-1) is treated as condition 0.
        If ComboBox_Qualité.Focused Or ComboBox_QualitéManco.Focused Or ComboBox_QualitéDispo.Focused Then
            Dim Condition As Integer = -1
            If ComboBox_Qualité.Focused Then Condition = ComboBox_Qualité.SelectedIndex : If Condition = -1 Then Condition = 0
            If ComboBox_QualitéManco.Focused Then Condition = ComboBox_QualitéManco.SelectedIndex : If Condition = -1 Then Condition = 0
            If ComboBox_QualitéDispo.Focused Then Condition = ComboBox_QualitéDispo.SelectedIndex : If Condition = -1 Then Condition = 0
            Appliquer_Qualité(Contenu, Condition)
            Exit Sub
        ElseIf CheckBox_Série.Focused Or CheckBox_SérieManco.Focused Or CheckBox_SérieDispo.Focused Then
            Appliquer_Série(Contenu)
            Exit Sub
        End If
        ' The word "aucun" counts as zero before Val parses the number. For example, 2 mint and 0
        ' used gives a total of 2 and quality 2. 0 mint and 3 used gives 3 = 3, so quality 5. 0
        ' and 0 also sets Valeur to '0' and quality 0. A mix such as 1 and 1 leaves quality
        ' untouched.
        If ComboBox_NbNeuf.Focused Or ComboBox_NbOblitere.Focused Then
            Dim NbOblitere1 As Integer = Val(ComboBox_NbOblitere.Text.Replace("aucun", "0")), NbNeuf1 As Integer = Val(ComboBox_NbNeuf.Text.Replace("aucun", "0"))
            ' Indice keeps the total. Later, 0 selects the reselect-by-list-item path, while any
            ' other value reselects the saved catalogue indices.
            Dim NbTotal As Integer = NbNeuf1 + NbOblitere1 : Indice = NbTotal
            Maj = "NbTbrTotal = " + GetStringSQL(NbTotal) + ", NbOblitere = " + GetStringSQL(NbOblitere1)
            If NbTotal = 0 Then Maj = Maj + ", Valeur = '0'" : Appliquer_Qualité(Contenu, 0)
            If NbTotal > 0 And NbOblitere1 = 0 Then Appliquer_Qualité(Contenu, 2)
            If NbTotal = NbOblitere1 And NbTotal <> 0 Then Appliquer_Qualité(Contenu, 5)
        End If
        ' Same count rule for the ComboBox_NbNeuf1/ComboBox_NbOblitere1 pair; the block below does
        ' the same for the pair ending in 2.
        If ComboBox_NbNeuf1.Focused Or ComboBox_NbOblitere1.Focused Then
            Dim NbOblitere1 As Integer = Val(ComboBox_NbOblitere1.Text.Replace("aucun", "0")), NbNeuf1 As Integer = Val(ComboBox_NbNeuf1.Text.Replace("aucun", "0"))
            Dim NbTotal As Object = NbNeuf1 + NbOblitere1 : Indice = NbTotal
            Maj = "NbTbrTotal = " + GetStringSQL(NbTotal) + ", NbOblitere = " + GetStringSQL(NbOblitere1)
            If NbTotal = 0 Then Maj = Maj + ", Valeur = '0'" : Appliquer_Qualité(Contenu, 0)
            If NbTotal > 0 And NbOblitere1 = 0 Then Appliquer_Qualité(Contenu, 2)
            If NbTotal = NbOblitere1 And NbTotal <> 0 Then Appliquer_Qualité(Contenu, 5)
        End If
        If ComboBox_NbNeuf2.Focused Or ComboBox_NbOblitere2.Focused Then
            Dim NbOblitere1 As Integer = Val(ComboBox_NbOblitere2.Text.Replace("aucun", "0")), NbNeuf1 As Integer = Val(ComboBox_NbNeuf2.Text.Replace("aucun", "0"))
            Dim NbTotal As Object = NbNeuf1 + NbOblitere1 : Indice = NbTotal
            Maj = "NbTbrTotal = " + GetStringSQL(NbTotal) + ", NbOblitere = " + GetStringSQL(NbOblitere1)
            If NbTotal = 0 Then Maj = Maj + ", Valeur = '0'" : Appliquer_Qualité(Contenu, 0)
            If NbTotal > 0 And NbOblitere1 = 0 Then Appliquer_Qualité(Contenu, 2)
            If NbTotal = NbOblitere1 And NbTotal <> 0 Then Appliquer_Qualité(Contenu, 5)
        End If
        If TextBox_CoteNeuf.Focused Then
            Maj = "CoteNeuf = " : Dim Valeur As String
            Valeur = GetDoubleSQL(TextBox_CoteNeuf.Text)
            Dim Entier As Object = GetEuro(TextBox_CoteNeuf.Text), Decim As Object
            ' Ratings of 100 or more are shown without decimals, so 150 displays as a whole amount
            ' while 12.5 keeps two decimals.
            If Entier >= 100 Then Decim = 0 Else Decim = 2
            ' The dot in the SQL number text is swapped for a comma before FormatCurrency reads it
            ' back for display. Maj itself keeps the dot form.
            TextBox_CoteNeuf.Text = FormatCurrency((Valeur.ToString.Replace(".", ",")), Decim, , TriState.True, TriState.True)
            Maj = Maj + Valeur
        End If
        If TextBox_CoteOblitere.Focused Then
            Maj = "CoteOblitere = " : Dim Valeur As String
            Valeur = GetDoubleSQL(TextBox_CoteOblitere.Text)
            Dim Entier As Object = GetEuro(TextBox_CoteOblitere.Text), Decim As Object
            If Entier >= 100 Then Decim = 0 Else Decim = 2
            TextBox_CoteOblitere.Text = FormatCurrency((Valeur.ToString.Replace(".", ",")), Decim, , TriState.True, TriState.True)
            Maj = Maj + Valeur
        End If
        If TextBox_ValeurCouleur.Focused Then
            ' The text is passed through Corriger_Champ with a limit of 128 before being quoted,
            ' and Description below uses 512.
            TextBox_ValeurCouleur.Text = Corriger_Champ(TextBox_ValeurCouleur.Text, 128) : Maj = "ValeurCouleur = " : Dim Valeur As String
            Valeur = GetStringSQL(TextBox_ValeurCouleur.Text) : Maj = Maj + Valeur
        End If
        If TextBox_Description.Focused Then
            TextBox_Description.Text = Corriger_Champ(TextBox_Description.Text, 512) : Maj = "Description = " : Dim Valeur As String
            Valeur = GetStringSQL(TextBox_Description.Text) : Maj = Maj + Valeur
        End If
        If TextBox_Valeur.Focused Then
            Maj = "Valeur = " : Dim Valeur As String : Valeur = GetDoubleSQL(TextBox_Valeur.Text)
            TextBox_Valeur.Text = FormatCurrency((Valeur.ToString.Replace(".", ",")), 2, , TriState.True, TriState.True)
            Maj = Maj + Valeur
            ' Setting Indice to 1 makes the later reselection use the saved catalogue indices.
            Indice = 1
            ' When the rate box is checked, Appliquer_Valeurs takes over, and the typed value is
            ' not written through the SQL path.
            If CheckBox_TauxCollec.Checked Then Appliquer_Valeurs(Contenu, 1) : Exit Sub
        End If
        If TextBox_Valeur1.Focused Then
            Maj = "Valeur = " : Dim Valeur As String : Valeur = GetDoubleSQL(TextBox_Valeur1.Text)
            TextBox_Valeur1.Text = FormatCurrency((Valeur.ToString.Replace(".", ",")), 2, , TriState.True, TriState.True)
            Maj = Maj + Valeur
            Indice = 1
            If CheckBox_TauxManco.Checked Then Appliquer_Valeurs(Contenu, 1) : Exit Sub
        End If
        If TextBox_Valeur2.Focused Then
            Maj = "Valeur = " : Dim Valeur As String : Valeur = GetDoubleSQL(TextBox_Valeur2.Text)
            TextBox_Valeur2.Text = FormatCurrency((Valeur.ToString.Replace(".", ",")), 2, , TriState.True, TriState.True)
            Maj = Maj + Valeur
            Indice = 1
            If CheckBox_TauxDispo.Checked Then Appliquer_Valeurs(Contenu, 1) : Exit Sub
        End If
        If TextBox_DateEmission.Focused Then
            Maj = "DateEmission = " : Dim Valeur As String
            ' In a single-line If, both statements after Else belong to Else. An invalid date
            ' therefore writes SQL NULL and also clears the box.
            If IsDate(TextBox_DateEmission.Text) Then Valeur = GetStringSQL(TextBox_DateEmission.Text) Else Valeur = "NULL" : TextBox_DateEmission.Text = ""
            Maj = Maj + Valeur
        End If
        If TextBox_DateRetrait.Focused Then
            Maj = "DateRetrait = " : Dim Valeur As String
            If IsDate(TextBox_DateRetrait.Text) Then Valeur = GetStringSQL(TextBox_DateRetrait.Text) Else Valeur = "NULL" : TextBox_DateRetrait.Text = ""
            Maj = Maj + Valeur
        End If
        If TextBox_Tirage.Focused Then
            Maj = "Tirage = " : Dim Valeur As String
            ' Val keeps only the leading number. The display uses digit groups and Trim removes
            ' the padding, so 1500000 shows as "1 500 000".
            Valeur = GetDoubleSQL(Val(TextBox_Tirage.Text))
            TextBox_Tirage.Text = Trim$(Format(Val(TextBox_Tirage.Text), "# ### ### ###"))
            Maj = Maj + Valeur
        End If
        If TextBox_Numero2.Focused Then
            ' The field's Leave handler is run first, so whatever it does to the text is done
            ' before the value is read.
            TextBox_Numero2_Leave(Nothing, Nothing) : Maj = "Numero2 = " : Dim Valeur As String
            Valeur = GetStringSQL(TextBox_Numero2.Text) : Maj = Maj + Valeur
        End If
        If ComboBox_Impression.Focused Then
            Maj = "Impression = " : Dim Valeur As String
            Valeur = GetStringSQL(ComboBox_Impression.Text) : Maj = Maj + Valeur
        End If
        If ComboBox_Graveur.Focused Then
            Maj = "Graveur = " : Dim Valeur As String
            Valeur = GetStringSQL(ComboBox_Graveur.Text) : Maj = Maj + Valeur
        End If
        If ComboBox_Dessinateur.Focused Then
            ' The designer box is stored in the Utilisateur1 column, and the album box further
            ' down in Utilisateur2.
            Maj = "Utilisateur1 = " : Dim Valeur As String
            Valeur = GetStringSQL(ComboBox_Dessinateur.Text) : Maj = Maj + Valeur
        End If
        If ComboBox_Dentelure.Focused Then
            Maj = "Dentelure = " : Dim Valeur As String
            Valeur = GetStringSQL(ComboBox_Dentelure.Text) : Maj = Maj + Valeur
        End If
        If ComboBox_Numero3.Focused Then
            ComboBox_Numero3_Leave(Nothing, Nothing) : Maj = "Numero3 = " : Dim Valeur As String
            Valeur = GetStringSQL(ComboBox_Numero3.Text) : Maj = Maj + Valeur
            Dim Texte_Sel As Object = ComboBox_Numero3.Text
            ' A new, non-empty value is added to the dropdown so it can be picked next time.
            If ComboBox_Numero3.Items.IndexOf(Texte_Sel) = -1 And Texte_Sel <> "" Then ComboBox_Numero3.Items.Add(Texte_Sel)
        End If
        ' The placeholder "A définir" is never written when it is typed as is. A blank page,
        ' however, is turned into that placeholder and saved, and the placeholder is never added
        ' to the list.
        If ComboBox_Page.Focused And ComboBox_Page.Text <> "A définir" Then
            Maj = "Page = " : Dim Valeur As String
            ComboBox_Page.Text = Trim$(ComboBox_Page.Text) : If ComboBox_Page.Text = "" Then ComboBox_Page.Text = "A définir"
            Valeur = GetStringSQL(ComboBox_Page.Text) : Maj = Maj + Valeur
            Dim Texte_Sel As Object = ComboBox_Page.Text
            If ComboBox_Page.Items.IndexOf(Texte_Sel) = -1 And Texte_Sel <> "" And Texte_Sel <> "A définir" Then ComboBox_Page.Items.Add(Texte_Sel)
        End If
        ' The prompt text of the album box is excluded, so it never reaches the database.
        If ComboBox_Album.Focused And ComboBox_Album.Text <> "Sélectionner ou saisir au clavier." Then
            Maj = "Utilisateur2 = " : Dim Valeur As String
            Valeur = GetStringSQL(ComboBox_Album.Text) : Maj = Maj + Valeur
            Dim Texte_Sel As String = ComboBox_Album.Text
            If ComboBox_Album.Items.IndexOf(Texte_Sel) = -1 And Texte_Sel <> "" Then ComboBox_Album.Items.Add(Texte_Sel)
            Select Case ListBox_Recherches.SelectedIndex
                Case 15
                    ListBox_Recherches.ClearSelected() : ListBox_Recherches.SelectedIndex = 15
            End Select
        End If
        If RichTextBox_Observation.Focused Then
            ' Each pass halves runs of spaces and cuts the text to 512 characters, until no double
            ' space is left. For example, "a    b" becomes "a  b", then "a b".
            While (InStr(RichTextBox_Observation.Text, "  ")) : RichTextBox_Observation.Text = Trim$(Mid$(RichTextBox_Observation.Text.Replace("  ", " "), 1, 512)) : End While
            Maj = "Observation = " : Dim Valeur As String : Valeur = GetStringSQL(RichTextBox_Observation.Text) : Maj = Maj + Valeur
        End If
        ' With no lot selected in the catalogue, the stamp is added to the theme lot through
        ' Ajout_Dans_Thématique, and the SQL step is skipped by jumping to L2.
        If ComboBox_Lots.Focused And Liste_Lots_Thèmes.SelectedIndex = -1 And Liste_Timbres.BackColor = Color_Catalogue And Trim$(ComboBox_Lots.Text) <> "" And Trim$(ComboBox_Pays.Text) <> "" And Trim$(TextBox_Année.Text) <> "" And Trim$(TextBox_Numero_Timbre.Text) <> "" Then
            Ajout_Dans_Thématique()
            GoTo L2
        End If
        ' With a lot already selected, the Lot column is rewritten for the targeted rows instead.
        If ComboBox_Lots.Focused And Liste_Lots_Thèmes.SelectedIndex <> -1 And Liste_Timbres.BackColor = Color_Catalogue And Trim$(ComboBox_Lots.Text) <> "" And Trim$(ComboBox_Pays.Text) <> "" And Trim$(TextBox_Année.Text) <> "" And Trim$(TextBox_Numero_Timbre.Text) <> "" Then
            Maj = "Lot = " : Dim Valeur As String
            Valeur = GetStringSQL(ComboBox_Lots.Text) : Maj = Maj + Valeur
        End If
        If TextBox_Année.Focused And Trim$(ComboBox_Pays.Text) <> "" And Trim$(TextBox_Numero_Timbre.Text) <> "" Then
            Maj = "Annee = "
            ' A numeric year of 1800 or less is stored as 9999. For example, "1750" becomes "9999"
            ' both in the box and in the database.
            If Val(TextBox_Année.Text) <= 1800 Then TextBox_Année.Text = "9999"
            Année_Maj = TextBox_Année.Text : Dim Valeur As String
            Valeur = GetStringSQL(TextBox_Année.Text) : Maj = Maj + Valeur
        End If

        ' An empty Maj means the focused control has no mass-update rule, so nothing is written.
        If Maj = "" Then Exit Sub
        EntréeRecherche = False : AlbumsModif = True
        Dim Échec_Maj As Boolean = False
        Try
            Dim Mise_À_Jour As OleDb.OleDbCommand = BddTimbres.CreateCommand
            Using BddTimbres
                ' The command is tied to a transaction on BddTimbres. The Using block disposes
                ' that connection when it ends, which is why a new connection is opened after the
                ' Try.
                ConnectBddTimbres = BddTimbres.BeginTransaction : Mise_À_Jour.Connection = BddTimbres : Mise_À_Jour.Transaction = ConnectBddTimbres
                ' Key mode: each collected key gets its own UPDATE, and Modifier_Recherche
                ' receives the same clause so the search data can follow the change.
                If IsNothing(Années(0)) Then
                    For j = 0 To Act
                        Mise_À_Jour.CommandText = "UPDATE Timbres SET " + Maj + " WHERE Clef = " + CStr(Contenu(j))
                        Mise_À_Jour.ExecuteNonQuery() : Modifier_Recherche(Contenu(j), Maj, "", 0, 0)
                    Next
                    ' After the per-key updates, rows whose total count is now 0 and whose Lot
                    ' ends in OLISTE are deleted. This runs only in key mode.
                    Mise_À_Jour.CommandText = "DELETE * FROM Timbres WHERE (NbTbrTotal = 0) AND (Lot LIKE '%OLISTE')"
                    Mise_À_Jour.ExecuteNonQuery()
                Else
                    For j = 0 To Act
                        ' Year mode filters on the chosen country with no lot, or on the chosen
                        ' lot, with one statement for each selected year.
                        If Choix_Pays <> "" And Choix_Lot = "" Then Mise_À_Jour.CommandText = "UPDATE Timbres SET " + Maj + " WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Annee = " + CStr(Années(j)) + ") AND (Lot IS NULL)"
                        If Choix_Lot <> "" Then Mise_À_Jour.CommandText = "UPDATE Timbres SET " + Maj + " WHERE (Lot = " + GetStringSQL(Choix_Lot) + ") AND (Annee = " + CStr(Années(j)) + ")"
                        Mise_À_Jour.ExecuteNonQuery()
                    Next
                End If
                ' Commit comes only after the whole loop, so the whole batch is saved together.
                ConnectBddTimbres.Commit() : BddTimbres.Close()
            End Using
        Catch ex As Exception
            ' On any error, the connection is closed, the failure is flagged and the message is
            ' shown. The code below still reconnects before it leaves.
            BddTimbres.Close() : Échec_Maj = True
            MsgBox("La modification n'a pas été enregistrée." + vbCrLf + ex.Message, MsgBoxStyle.Critical, "Erreur de mise à jour")
        End Try
        ' A fresh connection is opened on every path, so the rest of the form always has an open
        ' BddTimbres after this handler.
        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb") : BddTimbres.Open()
        If Échec_Maj Then Exit Sub
        ' Year and lot edits change which list the rows belong to, so they skip the normal
        ' reselection and reload in the L2 section.
        If Composant_Actif = "TextBox_Année" Or Composant_Actif = "ComboBox_Lots" Then GoTo L2
        ' The catalogue is rebuilt and reselected only when tab 1 is showing.
        If TabControl_Fiche.SelectedIndex = 1 Then
            Maj_Catalogue() : Bouton = "Confirmer"
            If Choix_Lot <> "" Then Select_Lot() Else Select_Pays()
            Choix_Année = Année_Sélection : Select_Année()
            ' The mancoliste or dispoliste button is pressed before the reselection and again
            ' after it, so that side list shows its contents while the items are matched.
            If Couleur_Composant = Color_Mancoliste Then Bouton_M_Click(Nothing, Nothing)
            If Couleur_Composant = Color_Dispoliste Then Bouton_D_Click(Nothing, Nothing)
            ' SelMultiple stays set while items are selected one by one. It is cleared before the
            ' change handler is run once by hand at the end.
            SelMultiple = True : Liste_Timbres.ClearSelected()
            Dim Boucle As Integer
            ' Indice is still 0 for most edits and for a count total of 0. In that case each
            ' catalogue item is tried in the active side list, and items not found there are
            ' skipped silently.
            If Indice = 0 Then
                Boucle = Liste_Timbres.Items.Count - 1
                For j = Boucle To 0 Step -1
                    Try
                        If Couleur_Composant = Color_Mancoliste Then ListBox_Mancoliste.SelectedItem = Liste_Timbres.Items(j)
                        If Couleur_Composant = Color_Dispoliste Then ListBox_Dispoliste.SelectedItem = Liste_Timbres.Items(j)
                        If Couleur_Composant = Color_Collection Then Liste_Timbres2.SelectedItem = Liste_Timbres.Items(j)
                    Catch ex As Exception
                    End Try
                Next
            Else
                ' Otherwise, the catalogue indices saved before the update are reselected from
                ' last to first, and indices that no longer exist are ignored.
                Boucle = Depuis_Liste_Timbres.Length - 1
                For j = Boucle To 0 Step -1
                    Try : Liste_Timbres.SelectedIndex = Depuis_Liste_Timbres(j) : Catch ex As Exception : End Try
                Next
            End If
            SelMultiple = False : Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
            If Couleur_Composant = Color_Mancoliste Then Bouton_M_Click(Nothing, Nothing)
            If Couleur_Composant = Color_Dispoliste Then Bouton_D_Click(Nothing, Nothing)
            If Couleur_Composant = Color_Collection Then Bouton_C_Click(Nothing, Nothing)
            ' If nothing ended up selected, the last item of the active list is chosen, and index
            ' 0 is the last fallback.
            If Liste_Timbres.SelectedItems.Count = 0 Then
                If Couleur_Composant = Color_Mancoliste And ListBox_Mancoliste.Items.Count <> 0 Then Liste_Timbres.SelectedItem = ListBox_Mancoliste.Items(ListBox_Mancoliste.Items.Count - 1)
                If Couleur_Composant = Color_Dispoliste And ListBox_Dispoliste.Items.Count <> 0 Then Liste_Timbres.SelectedItem = ListBox_Dispoliste.Items(ListBox_Dispoliste.Items.Count - 1)
                If Couleur_Composant = Color_Collection And Liste_Timbres2.Items.Count <> 0 Then Liste_Timbres.SelectedItem = Liste_Timbres2.Items(Liste_Timbres2.Items.Count - 1)
                If Liste_Timbres.SelectedItems.Count = 0 Then Liste_Timbres.SelectedIndex = 0
            End If
        End If
' This runs after a year or lot edit, or after a theme addition that jumped here. It compares the
' new value with the one selected when the menu was clicked.
L2:     Try
            If Composant_Actif = "ComboBox_Lots" And Select_Thème <> Lot_Sélection Then
                Maj_Catalogue() : Choix_Lot = Select_Thème : Bouton = "Confirmer" : If Choix_Lot <> "" Then Select_Lot()
                Choix_Année = Année_Sélection : Liste_Années.SelectedItem = CDbl(Choix_Année)
                ' The rows highlighted before the edit are reselected by item, from last to first,
                ' inside the reloaded lot.
                For k = Act To 0 Step -1 : Liste_Timbres.SelectedItem = Tbr_Surlignés(k) : Next
            End If
            If Composant_Actif = "TextBox_Année" And Année_Maj <> Année_Sélection Then
                Maj_Catalogue() : Bouton = "Confirmer" : If Choix_Pays <> "" And Choix_Lot = "" Then Select_Pays()
                If Choix_Lot <> "" Then Select_Lot()
                ' The year is converted with CDbl so it can match the items of Liste_Années.
                Choix_Année = Année_Maj : Liste_Années.SelectedItem = CDbl(Choix_Année)
                For k = Act To 0 Step -1 : Liste_Timbres.SelectedItem = Tbr_Surlignés(k) : Next
            End If
        Catch ex As Exception : End Try
        ' Always reached unless the sub left early or the update failed. It clears the
        ' pending-edit flag and highlights the control that was active.
        AModifier = False : NbModification = 1 : Surligner_Composant_Actif()

    End Sub
#Enable Warning BC42105 ' La fonction ne retourne pas tous les codes de chemins.

End Class
