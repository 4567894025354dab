' Writes stamp records to the Timbres table of an Access database over OleDb, and handles a few
' display events of the collection form. The menu handler walks each selected year and, for every
' stamp in the list, either creates a MANCOLISTE copy of the stamp or resets an existing
' MANCOLISTE row. It then reselects the years and calls Bouton_M_Click. The validate button writes
' the edited value, counts and quality string of one catalogue stamp in its own transaction. Both
' writers dispose the shared BddTimbres connection through Using and then open a new one, so later
' code always finds it open.
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' Styles d'affectation de noms
#Enable Warning IDE1006 ' Styles d'affectation de noms

    '---------------------------------------------------------------------------------------------------------------------------------
    '--- Cette procédure sert à faire la mise à jour globale de la liste des lacunes ---------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        ' The waiting message and cursor stay in place for the whole year loop, and the cursor is
        ' reset only at the end of the handler.
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Cursor = Cursors.WaitCursor

        Dim TempI, K As Object
        Dim I, J, T_Manco(), T_Timbres() As Integer
        Dim Listing(), T_Key() As Object
        Dim Ligne1, Ligne4, Ligne5 As OleDbDataReader
        Dim Pays As String
        Dim NbTbrColl, NbTbrTr, Clef_Retour As Integer
        Dim QualitéOrigine As String
        Dim Existence As Boolean
        EntréeRecherche = True
        AlbumsModif = True

        Pays = Choix_Pays
        ' TempI is the index of the last selected year, so with three years selected it is 2 and
        ' T_Timbres gets three slots.
        TempI = Liste_Années.SelectedItems.Count - 1

        ReDim T_Timbres(TempI)
        ' The selected indices are copied first because the loop clears the selection and then
        ' selects one year at a time, which would otherwise lose the original choice.
        Liste_Années.SelectedIndices.CopyTo(T_Timbres, 0)

        For I = 0 To TempI
            ' SelMultipleAnnées is raised only around ClearSelected. The stamp list and key list
            ' below are read after each single-year selection, so they are read once per year.
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            Liste_Années.SelectedIndex = T_Timbres(I)

            K = Liste_Timbres.Items.Count - 1
            ReDim T_Key(K)
            ReDim Listing(K)
            ' T_Manco holds the identity mapping 0..K, so T_Key(J) is the key at the same position
            ' as Listing(J). ListBox_Clés_Timbres must therefore list keys in the same order as
            ' Liste_Timbres, with at least as many items.
            ReDim T_Manco(K)

            Liste_Timbres.Items.CopyTo(Listing, 0)

            For J = 0 To K
                T_Manco(J) = J
            Next

            For J = 0 To K
                T_Key(J) = ListBox_Clés_Timbres.Items.Item(T_Manco(J))
            Next

            ' Using disposes BddTimbres at End Using, which is why a fresh connection is created
            ' and opened after the block for the next year.
            Using BddTimbres
                Try
                    ' Each year runs in its own transaction. If any statement fails, the catch
                    ' closes the connection without Commit, that year's changes are not kept, and
                    ' the loop continues with the next year.
                    ConnectBddTimbres = BddTimbres.BeginTransaction
                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres

                    For J = 0 To K
                        ' The read assumes the key exists. If no row comes back, GetValue throws
                        ' and the whole year falls into the catch.
                        RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = " & T_Key(J)
                        Ligne1 = RequeteBddTimbres.ExecuteReader
                        Ligne1.Read()
                        NbTbrColl = Ligne1.GetValue(0)
                        NbTbrTr = Ligne1.GetValue(1)
                        Ligne1.Close()

                        ' This query looks for an existing MANCOLISTE row with the same country,
                        ' year and number as the listed stamp. If several rows match, only the
                        ' first key is used.
                        RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Pays = " & GetStringSQL(Pays) & ") AND (Annee = " & Liste_Années.SelectedItem &
                            ") AND (Lot = 'MANCOLISTE') AND (Numero = " & GetStringSQL(Listing(J)) & ")"
                        Ligne4 = RequeteBddTimbres.ExecuteReader
                        Existence = False
                        Ligne4.Read()
                        If Ligne4.HasRows Then
                            Existence = True
                            Clef_Retour = Ligne4.GetValue(0)
                        End If
                        Ligne4.Close()

                        If Existence = False Then
                            ' A new MANCOLISTE copy is made only when the source stamp's
                            ' NbOblitere is 0. When the count is nonzero and no MANCOLISTE row
                            ' exists, nothing is written for that stamp.
                            If NbTbrTr = 0 Then
                                RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef=" & T_Key(J)
                                Ligne5 = RequeteBddTimbres.ExecuteReader
                                Ligne5.Read()
                                QualitéOrigine = Ligne5.GetValue(0).ToString
                                Ligne5.Close()

                                ' Mid needs at least six characters to overwrite position 6, so
                                ' shorter quality strings are replaced by the seven-character
                                ' template. For example, "ABC" becomes "XXXXQ0X", and the next
                                ' line turns it into "XXXXQ5X".
                                If QualitéOrigine.Length <= 5 Then QualitéOrigine = "XXXXQ0X"

                                Mid(QualitéOrigine, 6, 1) = "5"

                                ' INSERT ... SELECT copies the source row's descriptive fields. It
                                ' fixes NbTbrTotal and NbOblitere at 1 and Valeur at 0, sets Lot
                                ' to MANCOLISTE, and clears Numero2, Page and Utilisateur2. Quotes
                                ' in the quality string are doubled to keep the SQL literal
                                ' intact.
                                RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, " &
                                    "Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) " &
                                    "SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, 1, 1, 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, " &
                                    "NULL, Numero3, 'MANCOLISTE', NULL, Utilisateur1, NULL, '" & QualitéOrigine.Replace("'", "''") & "' FROM Timbres WHERE Clef = " & T_Key(J)
                                RequeteBddTimbres.ExecuteNonQuery()
                            End If

                        Else
                            ' When the MANCOLISTE row already exists, it is reset to 1 stamp, 1
                            ' used, with quality digit 5, whatever the source stamp's NbOblitere.
                            RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & Clef_Retour
                            Ligne5 = RequeteBddTimbres.ExecuteReader
                            Ligne5.Read()

                            If Ligne5.HasRows Then
                                QualitéOrigine = Ligne5.GetValue(0).ToString
                                Ligne5.Close()

                                If QualitéOrigine.Length <= 5 Then QualitéOrigine = "XXXXQ0X"

                                Mid(QualitéOrigine, 6, 1) = "5"

                                RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = 1, NbOblitere = 1, Utilisateur3 = '" & QualitéOrigine.Replace("'", "''") & "' WHERE Clef = " & Clef_Retour
                                RequeteBddTimbres.ExecuteNonQuery()
                            End If
                        End If
                    Next J

                    ' Commit comes before Close, so only a year that finishes its whole stamp loop
                    ' is kept.
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()

                Catch ex As Exception
                    BddTimbres.Close()
                    MsgBox("Une erreur est intervenue lors de l'enregistrement de l'année sélectionnée. Les modifications de cette année n'ont pas été enregistrées." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Erreur d'accès à la base de données")

                End Try
            End Using
            ' This new connection replaces the one disposed by Using, so both the next iteration
            ' and other handlers can use BddTimbres.
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        Next I

        ' Maj_Thématiques runs only when MANCOLISTE is not yet listed among the lots and themes.
        If Liste_Lots_Thèmes.Items.IndexOf("MANCOLISTE") = -1 Then
            Maj_Thématiques()
        End If

        Liste_Années.ClearSelected()

        ' The years are reselected from last to first while SelMultiple is raised. The final
        ' selection set is therefore T_Timbres(0).
        SelMultiple = True

        For I = TempI To 0 Step -1
            Liste_Années.SelectedIndex = T_Timbres(I)
        Next

        SelMultiple = False

        ' The M button handler is called directly with no sender or arguments, after the years are
        ' restored.
        Bouton_M_Click(Nothing, Nothing)

        Cursor = Cursors.Default
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------
    '--- Cette procédure permet de terminer la mise à jour des variables et de la bdd ------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------

    Private Sub Bouton_Valider_Collection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Valider_Collection.Click
        Dim Nbreneufs, Nbrecoll As Integer
        Dim Qualité, Valeur As String

        ' Nothing is saved when no stamp is selected.
        If Liste_Timbres.SelectedItems.Count = 0 Then Exit Sub
        EntréeRecherche = False
        AlbumsModif = True
        Valeur = TextBox_Valeur.Text
        ' "aucun" is mapped to 0 before Val. Nbreneufs becomes the total count including used
        ' copies, so 2 new and 3 used are stored as NbTbrTotal 5 and NbOblitere 3.
        Nbrecoll = Val(ComboBox_NbOblitere.Text.Replace("aucun", "0"))
        Nbreneufs = CInt(Val(ComboBox_NbNeuf.Text.Replace("aucun", "0"))) + Nbrecoll
        Qualité = TextBox_Qualité_Sauve.Text
        TextBox_Valeur_Sauve.Text = Valeur
        ' The same seven-character template as in the year update is used, so position 6 always
        ' exists for Mid.
        If Qualité.Length <= 5 Then Qualité = "XXXXQ0X"
        ' The quality combo index becomes the sixth character, and no selection (-1) gives "0".
        ' Mid writes only one character, so an index of 10 or more stores just its first digit.
        Mid(Qualité, 6, 1) = ComboBox_Qualité.SelectedIndex.ToString.Replace("-1", "0")
        Champ(2) = GetDoubleSQL(Valeur)

        ' With no stamps at all, the stored value and the quality digit are both forced to 0,
        ' whatever was typed.
        If Nbreneufs = 0 Then
            Champ(2) = "0"
            Mid(Qualité, 6, 1) = "0"
        End If

        ' The first character of the quality string records the series checkbox as "S" or "X".
        If CheckBox_Série.Checked = True Then
            Mid(Qualité, 1, 1) = "S"
        Else
            Mid(Qualité, 1, 1) = "X"
        End If

        Using BddTimbres
            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres

                ' The SQL text is built by concatenation. Champ(2) already holds the value
                ' formatted by GetDoubleSQL, or "0" when there are no stamps.
                RequeteBddTimbres.CommandText = "UPDATE Timbres Set Valeur = " & Champ(2) & ", NbTbrTotal = " & Nbreneufs & ", NbOblitere = " &
                    Nbrecoll & ", Utilisateur3 = " & GetStringSQL(Qualité) & " WHERE Clef = " & Clef_Select_Catalogue
                RequeteBddTimbres.ExecuteNonQuery()

                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch ex As Exception
                BddTimbres.Close()

            End Try
        End Using
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        ' The year's lists are reloaded when the stamp now has no copies or the list shows the
        ' catalogue colour. The selected index is saved first so it can be restored after the
        ' reload.
        If Nbreneufs = 0 Or Liste_Timbres.BackColor = Color_Catalogue Then
            Dim Idx As Object = Liste_Timbres.SelectedIndex
            Liste_Années_SelectedIndexChanged(Nothing, Nothing)
            Liste_Timbres.SelectedIndex = Idx
            Afficher_Listes_Timbres("CATALOGUE")
        End If

        ' RequeteBddTimbres.CommandText still holds the UPDATE text at this point and is passed to
        ' Modifier_Recherche. sender.name is late-bound, so sender must expose a Name.
        Modifier_Recherche(Clef_Select_Catalogue, RequeteBddTimbres.CommandText, sender.name, 0, 0)

        AModifier = False

        Surligner_Composant_Actif()

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------
    '--- Cette procédure affiche les conseils d'utilisation lorsqu'on survole certains boutons ---------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------

    Private Sub Bouton_Rechercher_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Rechercher.MouseEnter,
        ComboBox_Texte_Saisi.MouseEnter, CheckBox_Rechercher.MouseEnter, ComboBox_Filtrer_Recherche.MouseEnter, CheckBox_Texte_Exact.MouseEnter
        ' The current result text is saved so the matching MouseLeave can restore it. Two Enter
        ' events without a Leave between them would save a hint instead of the real text.
        Texte_Temp2 = TextBox_Résultat.Text
        If sender.Name = "Bouton_Rechercher" Then TextBox_Résultat.Text = vbCrLf & "Extraire les timbres : " &
            vbCrLf & vbCrLf & "La grille des résultats est modifiable." & vbCrLf & "Cliquez dans les cellules pour éditer leur contenu." & vbCrLf & "Utilisez le menu contextuel." & vbCrLf &
            "Triez en cliquant les entêtes des colonnes."
        If sender.Name = "ComboBox_Texte_Saisi" Then TextBox_Résultat.Text = vbCrLf & "Rechercher un texte ou sélectionner un mot-clé :" &
            vbCrLf & vbCrLf & "Recherche insensible à la casse." & vbCrLf & "Lettres accentuées prises en compte si " & Chr(34) & "Texte exact" & Chr(34) & " est coché." &
            vbCrLf & vbCrLf & "Utilisez les caractères génériques * et ?." & vbCrLf & "* remplace tous les caractères, ? un seul caractère."
        If sender.Name = "ComboBox_Filtrer_Recherche" Then TextBox_Résultat.Text = vbCrLf & "Filtrer le résultat de la recherche :" &
            vbCrLf & vbCrLf & "Sélectionnez un des 12 filtres prédéfinis concernant :" & vbCrLf & "Les timbres manquants" & vbCrLf & "Les timbres collectionnés" & vbCrLf &
            "Les timbres en double." & vbCrLf & vbCrLf & "Le filtre " & Chr(34) & "Afficher tous les timbres extraits" & Chr(34) & " rétablit la liste complète."
        If sender.Name = "CheckBox_Rechercher" Then TextBox_Résultat.Text = vbCrLf & "Extraire les timbres avec ou sans l'image de face :" &
            vbCrLf & "Cocher pour activer la recherche systématique des timbres avec les vignettes affichées dans la grille de résultat de recherche, même pour la " &
            "sélection des années " & Chr(34) & "Toutes" & Chr(34) & " ou une sélection de plusieurs années distinctes."
        If sender.Name = "CheckBox_Texte_Exact" Then TextBox_Résultat.Text = vbCrLf & "Activer la recherche de la valeur ou du texte exact saisi dans la zone de recherche, sans respecter la casse " & "(Majuscules / Minuscules)."
    End Sub

    Private Sub Bouton_Rechercher_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Rechercher.MouseLeave,
        ComboBox_Texte_Saisi.MouseLeave, CheckBox_Rechercher.MouseLeave, ComboBox_Filtrer_Recherche.MouseLeave, CheckBox_Texte_Exact.MouseLeave
        ' This restores whatever text was saved on the last MouseEnter from any of the five
        ' controls.
        TextBox_Résultat.Text = Texte_Temp2
    End Sub

    Private Sub Menu_Grille_Timbre_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Menu_Grille_Timbre.Opening
        Try
            ' Or does not short-circuit, so all three tests run. Any exception during the checks
            ' disables the whole menu.
            If DataGrid_Listes.Rows.Count = 0 Or IsNothing(DataGrid_Listes.CurrentCell) Or ListBox_Recherches.SelectedIndex = -1 Then
                Menu_Grille_Timbre.Enabled = False
            Else
                Menu_Grille_Timbre.Enabled = True
                ToolStripGrille_SoustraireNeufTous.Enabled = True
                ToolStripGrille_SoustraireOblitTous.Enabled = True

                ' InStr returns a position, and any nonzero position counts as True. A pays/lot or
                ' search name containing "OLISTE", such as MANCOLISTE, disables both bulk-subtract
                ' items.
                If InStr(ListBox_Pays_Lots.SelectedItem, "OLISTE") Or InStr(ListBox_Recherches.SelectedItem, "OLISTE") Then
                    ToolStripGrille_SoustraireNeufTous.Enabled = False
                    ToolStripGrille_SoustraireOblitTous.Enabled = False
                End If
            End If

        Catch ex As Exception
            Menu_Grille_Timbre.Enabled = False

        End Try
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------
    '--- Cette procédure sert à afficher les sous-total à mi-parcours pendant la saisie de la valeur ----------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------

    Private Sub TextBox_Valeur_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Valeur1.Leave,
        TextBox_Valeur.Leave, TextBox_Valeur2.Leave
        Dim Nbneufsstock, Nboblstock As Object
        Dim Valeurneuf, Valeuroblt, Sscolvaleur As Double

        ' Liste_Sélectionnée selects which set of controls is recalculated: M, D, or the
        ' collection controls for any other value.
        Select Case Liste_Sélectionnée
            Case "M"

                ' Minus signs are removed from the counts so the weighted total below cannot go
                ' negative through user input.
                ComboBox_NbNeuf1.Text = ComboBox_NbNeuf1.Text.Replace("-", "")
                ComboBox_NbOblitere1.Text = ComboBox_NbOblitere1.Text.Replace("-", "")
                If CheckBox_TauxManco.Checked = True Then Label_Pourcent_Mancoliste.Visible = False

                ' The value is reformatted as currency with two decimals. CDbl later parses this
                ' formatted text back, relying on the current culture.
                TextBox_Valeur1.Text = FormatCurrency(GetEuro(TextBox_Valeur1.Text), 2, TriState.UseDefault, TriState.True, TriState.True)
                ' Nbneufsstock includes used copies, so the unused count is Nbneufsstock minus
                ' Nboblstock.
                Nbneufsstock = Val(ComboBox_NbNeuf1.Text) + Val(ComboBox_NbOblitere1.Text)
                Nboblstock = Val(ComboBox_NbOblitere1.Text)

                Valeurneuf = 0
                Valeuroblt = 0

                If TextBox_CoteNeuf.Text <> "" Then Valeurneuf = GetEuro(TextBox_CoteNeuf.Text)
                If TextBox_CoteOblitere.Text <> "" Then Valeuroblt = GetEuro(TextBox_CoteOblitere.Text)

                ' The denominator is new rating × unused count + used rating × used count. For
                ' example, ratings 2 and 1 with 3 stamps, 1 of them used, give 2×2 + 1×1 = 5. A
                ' zero denominator skips the update and leaves the old label text.
                If Valeurneuf * (Nbneufsstock - Nboblstock) + Valeuroblt * Nboblstock <> 0 Then

                    If CheckBox_TauxManco.Checked = False Then Label_Pourcent_Mancoliste.Visible = True

                    Sscolvaleur = CDbl(TextBox_Valeur1.Text)

                    Dim Sscolpourcent = CDbl(100 * Sscolvaleur / (Valeurneuf * (Nbneufsstock - Nboblstock) + Valeuroblt * Nboblstock))
                    ' Int truncates toward negative infinity, so 49.9 % shows as 49. A value of
                    ' 2.50 against the denominator 5 above shows 50 %.
                    Label_Pourcent_Mancoliste.Text = "(" & Int(Sscolpourcent) & " % de la cote)"

                End If

            ' Same calculation as the M case, using the second set of controls and the
            ' available-list percentage label.
            Case "D"

                ComboBox_NbNeuf2.Text = ComboBox_NbNeuf2.Text.Replace("-", "")
                ComboBox_NbOblitere2.Text = ComboBox_NbOblitere2.Text.Replace("-", "")
                If CheckBox_TauxDispo.Checked = True Then Label_Pourcent_Dispoliste.Visible = False

                TextBox_Valeur2.Text = FormatCurrency(GetEuro(TextBox_Valeur2.Text), 2, TriState.UseDefault, TriState.True, TriState.True)
                Nbneufsstock = Val(ComboBox_NbNeuf2.Text) + Val(ComboBox_NbOblitere2.Text)
                Nboblstock = Val(ComboBox_NbOblitere2.Text)

                Valeurneuf = 0
                Valeuroblt = 0

                If TextBox_CoteNeuf.Text <> "" Then Valeurneuf = GetEuro(TextBox_CoteNeuf.Text)
                If TextBox_CoteOblitere.Text <> "" Then Valeuroblt = GetEuro(TextBox_CoteOblitere.Text)

                If Valeurneuf * (Nbneufsstock - Nboblstock) + Valeuroblt * Nboblstock <> 0 Then

                    If CheckBox_TauxDispo.Checked = False Then Label_Pourcent_Dispoliste.Visible = True
                    Sscolvaleur = CDbl(TextBox_Valeur2.Text)

                    ' As above, 100 × value / weighted rating, truncated by Int for display.
                    Dim Sscoldispo = CDbl(100 * Sscolvaleur / (Valeurneuf * (Nbneufsstock - Nboblstock) + Valeuroblt * Nboblstock))
                    Label_Pourcent_Dispoliste.Text = "(" & Int(Sscoldispo) & " % de la cote)"

                End If

            ' The collection controls use the same weighted rating formula as the other two lists.
            Case Else
                ComboBox_NbNeuf.Text = ComboBox_NbNeuf.Text.Replace("-", "")
                ComboBox_NbOblitere.Text = ComboBox_NbOblitere.Text.Replace("-", "")
                If CheckBox_TauxCollec.Checked = True Then Label_Pourcent_Collection.Visible = False

                TextBox_Valeur.Text = FormatCurrency(GetEuro(TextBox_Valeur.Text), 2, TriState.UseDefault, TriState.True, TriState.True)

                Nbneufsstock = Val(ComboBox_NbNeuf.Text) + Val(ComboBox_NbOblitere.Text)
                Nboblstock = Val(ComboBox_NbOblitere.Text)

                Valeurneuf = 0
                Valeuroblt = 0

                If TextBox_CoteNeuf.Text <> "" Then Valeurneuf = GetEuro(TextBox_CoteNeuf.Text)
                If TextBox_CoteOblitere.Text <> "" Then Valeuroblt = GetEuro(TextBox_CoteOblitere.Text)

                If Valeurneuf * (Nbneufsstock - Nboblstock) + Valeuroblt * Nboblstock <> 0 Then

                    If CheckBox_TauxCollec.Checked = False Then Label_Pourcent_Collection.Visible = True
                    Sscolvaleur = CDbl(TextBox_Valeur.Text)

                    ' The percentage is 100 × value divided by the weighted rating of new and used
                    ' copies held.
                    Dim Sscolpourcent As Double = CDbl(100 * Sscolvaleur / (Valeurneuf * (Nbneufsstock - Nboblstock) + Valeuroblt * Nboblstock))
                    If Valeurneuf + Valeuroblt = 0 Then Label_Pourcent_Collection.Visible = False
                    Label_Pourcent_Collection.Text = "(" & Int(Sscolpourcent) & " % de la cote)"
                End If
        End Select

    End Sub

End Class
