' Copies edited stamp fields from the form's controls into the matching row of DataGrid_Listes,
' then recomputes totals over the whole grid and rewrites the summary in TextBox_Résultat.
' Modifier_Recherche picks which columns to write in two ways: from the "Field = " fragments found
' in RequeteTemp, and from which control has focus or which caller name is passed in Sender. The
' three control sets (plain, 1 and 2 suffixes) pair with the Collection, Mancoliste and Dispoliste
' validate buttons. The form-level fields EntréeRecherche, GridMofif and Texte_Temp2 carry state
' out of the method, and the MouseEnter handler shows a hint that depends on Liste_Sélectionnée.
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    Private Function Modifier_Recherche(ByVal Clef_Grille As Object, ByVal RequeteTemp As String, ByVal Sender As String, ByVal NbNeuf As Integer, ByVal NbOblit As Integer) As Boolean
        'appelé directement de la saisie
        'ou par la sél. d'une cellule avec double clic ou entrée 'on met donc en valeur comme si on entrait une recherche
        If ListBox_Recherches.SelectedIndex = -1 Then Exit Function 'on ne modifie pas les valeurs dans le tableau
        If DataGrid_Listes.Rows.Count = 0 Then Exit Function
        Dim k As Integer = -1

        ' Only the first visible row whose column 0 equals Clef_Grille is updated; hidden rows are
        ' skipped even if their key matches.
        For Each L_row As DataGridViewRow In DataGrid_Listes.Rows

            If DataGrid_Listes.Rows(L_row.Index).Visible = False Then
            ElseIf L_row.Cells(0).Value = Clef_Grille Then
                k = L_row.Index
                ' Moving the current cell here lets the BeginEdit(True) call at the end of the
                ' block open column 1 of this row in edit mode.
                DataGrid_Listes.CurrentCell = DataGrid_Listes.Item(1, k)
                ' InStr returns a position, so any non-zero result counts as True. Each column is
                ' written only when its exact fragment occurs in RequeteTemp; "Numero2 = " does
                ' not contain "Numero = ", and "ValeurCouleur = " does not contain "Valeur = ".
                If InStr(RequeteTemp, "Numero = ") Then DataGrid_Listes.Rows(k).Cells(1).Value = Trim(TextBox_Numero_Timbre.Text)
                If InStr(RequeteTemp, "Annee = ") Then DataGrid_Listes.Rows(k).Cells(2).Value = Trim(TextBox_Année.Text)
                If InStr(RequeteTemp, "Pays = ") Then DataGrid_Listes.Rows(k).Cells(17).Value = Trim(ComboBox_Pays.Text)
                If InStr(RequeteTemp, "ValeurCouleur = ") Then DataGrid_Listes.Rows(k).Cells(3).Value = TextBox_ValeurCouleur.Text
                If InStr(RequeteTemp, "Description = ") Then DataGrid_Listes.Rows(k).Cells(4).Value = TextBox_Description.Text
                If InStr(RequeteTemp, "CoteNeuf = ") Then DataGrid_Listes.Rows(k).Cells(5).Value = CDec(TextBox_CoteNeuf.Text)
                If InStr(RequeteTemp, "CoteOblitere = ") Then DataGrid_Listes.Rows(k).Cells(6).Value = CDec(TextBox_CoteOblitere.Text)
                ' Column 7 takes its value from whichever of the three Valeur boxes has focus or
                ' matches the validate button named by Sender. A non-numeric entry is first reset
                ' to "0,00 €" so that CDec gets that text instead.
                If (TextBox_Valeur.Focused Or Sender = "Bouton_Valider_Collection") And InStr(RequeteTemp, "Valeur = ") Then
                    If Not IsNumeric(TextBox_Valeur.Text) Then TextBox_Valeur.Text = "0,00 €"
                    DataGrid_Listes.Rows(k).Cells(7).Value = CDec(TextBox_Valeur.Text)
                End If
                If (TextBox_Valeur1.Focused Or Sender = "Bouton_Valider_Mancoliste") And InStr(RequeteTemp, "Valeur = ") Then
                    If Not IsNumeric(TextBox_Valeur1.Text) Then TextBox_Valeur1.Text = "0,00 €"
                    DataGrid_Listes.Rows(k).Cells(7).Value = CDec(TextBox_Valeur1.Text)
                End If
                If (TextBox_Valeur2.Focused Or Sender = "Bouton_Valider_Dispoliste") And InStr(RequeteTemp, "Valeur = ") Then
                    If Not IsNumeric(TextBox_Valeur2.Text) Then TextBox_Valeur2.Text = "0,00 €"
                    DataGrid_Listes.Rows(k).Cells(7).Value = CDec(TextBox_Valeur2.Text)
                End If
                If InStr(RequeteTemp, "Page = ") Then DataGrid_Listes.Rows(k).Cells(8).Value = ComboBox_Page.Text
                If InStr(RequeteTemp, "Numero2 = ") Then DataGrid_Listes.Rows(k).Cells(9).Value = TextBox_Numero2.Text
                If InStr(RequeteTemp, "Numero3 = ") Then DataGrid_Listes.Rows(k).Cells(10).Value = ComboBox_Numero3.Text

                ' Quantities come from the focused or validated list's combos. Val reads the
                ' leading number, and "aucun" becomes "0". Column 13 is cote neuf × nb neufs +
                ' cote obl × nb obl, e.g. 2.50 × 3 + 1.00 × 2 = 9.50.
                If ComboBox_NbNeuf.Focused Or ComboBox_NbOblitere.Focused Or Sender = "Bouton_Valider_Collection" Then
                    DataGrid_Listes.Rows(k).Cells(11).Value = CDec(Val(ComboBox_NbNeuf.Text.Replace("aucun", "0")))
                    DataGrid_Listes.Rows(k).Cells(12).Value = CDec(Val(ComboBox_NbOblitere.Text.Replace("aucun", "0")))
                    DataGrid_Listes.Rows(k).Cells(13).Value = CDec((DataGrid_Listes.Rows(k).Cells(5).Value * DataGrid_Listes.Rows(L_row.Index).Cells(11).Value) + (DataGrid_Listes.Rows(k).Cells(6).Value * DataGrid_Listes.Rows(k).Cells(12).Value)) 'Cote total
                End If
                If ComboBox_NbNeuf1.Focused Or ComboBox_NbOblitere1.Focused Or Sender = "Bouton_Valider_Mancoliste" Then
                    DataGrid_Listes.Rows(k).Cells(11).Value = CDec(Val(ComboBox_NbNeuf1.Text.Replace("aucun", "0")))
                    DataGrid_Listes.Rows(k).Cells(12).Value = CDec(Val(ComboBox_NbOblitere1.Text.Replace("aucun", "0")))
                    DataGrid_Listes.Rows(k).Cells(13).Value = CDec((DataGrid_Listes.Rows(k).Cells(5).Value * DataGrid_Listes.Rows(k).Cells(11).Value) + (DataGrid_Listes.Rows(k).Cells(6).Value * DataGrid_Listes.Rows(k).Cells(12).Value)) 'Cote total
                End If
                If ComboBox_NbNeuf2.Focused Or ComboBox_NbOblitere2.Focused Or Sender = "Bouton_Valider_Dispoliste" Then
                    DataGrid_Listes.Rows(k).Cells(11).Value = CDec(Val(ComboBox_NbNeuf2.Text.Replace("aucun", "0")))
                    DataGrid_Listes.Rows(k).Cells(12).Value = CDec(Val(ComboBox_NbOblitere2.Text.Replace("aucun", "0")))
                    DataGrid_Listes.Rows(k).Cells(13).Value = CDec((DataGrid_Listes.Rows(k).Cells(5).Value * DataGrid_Listes.Rows(k).Cells(11).Value) + (DataGrid_Listes.Rows(k).Cells(6).Value * DataGrid_Listes.Rows(k).Cells(12).Value)) 'Cote total
                End If

                ' Column 14 holds "X" when the series box is checked and an empty string
                ' otherwise.
                If CheckBox_Série.Focused Or Sender = "Bouton_Valider_Collection" Then
                    If CheckBox_Série.Checked = True Then DataGrid_Listes.Rows(k).Cells(14).Value = "X"
                    If CheckBox_Série.Checked = False Then DataGrid_Listes.Rows(k).Cells(14).Value = ""
                End If
                If CheckBox_SérieManco.Focused Or Sender = "Bouton_Valider_Mancoliste" Then
                    If CheckBox_SérieManco.Checked = True Then DataGrid_Listes.Rows(k).Cells(14).Value = "X"
                    If CheckBox_SérieManco.Checked = False Then DataGrid_Listes.Rows(k).Cells(14).Value = ""
                End If
                If CheckBox_SérieDispo.Focused Or Sender = "Bouton_Valider_Dispoliste" Then
                    If CheckBox_SérieDispo.Checked = True Then DataGrid_Listes.Rows(k).Cells(14).Value = "X"
                    If CheckBox_SérieDispo.Checked = False Then DataGrid_Listes.Rows(k).Cells(14).Value = ""
                End If
                ' For this caller, the quantities come from the NbNeuf and NbOblit arguments
                ' instead of the combos, and the total cote is recomputed the same way.
                If Sender = "Panel_Année_Album" Then
                    DataGrid_Listes.Rows(k).Cells(11).Value = CDec(NbNeuf)
                    DataGrid_Listes.Rows(k).Cells(12).Value = CDec(NbOblit)
                    DataGrid_Listes.Rows(k).Cells(13).Value = CDec((DataGrid_Listes.Rows(k).Cells(5).Value * DataGrid_Listes.Rows(k).Cells(11).Value) + (DataGrid_Listes.Rows(k).Cells(6).Value * DataGrid_Listes.Rows(k).Cells(12).Value)) 'Cote total
                End If
                ' For this caller, RequeteTemp is not a query fragment; its text is written as the
                ' value of column 9.
                If Sender = "Panel1" Then
                    DataGrid_Listes.Rows(k).Cells(9).Value = RequeteTemp
                End If

                DataGrid_Listes.BeginEdit(True)
                Exit For
            End If
        Next

        ' When no visible row matched, nothing is highlighted and the summary text is left as it
        ' was.
        If k = -1 Then Exit Function
        DataGrid_Listes.Rows(k).Selected = True
        ' The row's own default style is changed, so the bold font stays on the edited row.
        Dim Style_Modif As DataGridViewCellStyle = DataGrid_Listes.Rows(k).DefaultCellStyle
        Style_Modif.Font = New Font(DataGrid_Listes.Font, FontStyle.Bold)

        Style_Modif = Nothing

        ' Both form-level flags are set on every successful update; EntréeRecherche is then raised
        ' only for a country change.
        EntréeRecherche = False
        GridMofif = True

        If InStr(RequeteTemp, "Pays = ") Then EntréeRecherche = True 'pour ne pas lancer le calcul par changement de sél. dans le listbox_années


        Dim T1, T2, T4, T7, T8, T9, TValeurObl As Double
        Dim NbNeufs, NbObl As Integer
        ' The sums run over every row, hidden ones included. T4 adds neufs and oblitérés, and T7
        ' adds oblitérés only, so T4 − T7 gives the neuf count. For example, 5 neufs and 3 obl
        ' give "8 dont 5 N** et 3 Obl.".
        For Each Grid_row As DataGridViewRow In DataGrid_Listes.Rows
            T1 += DataGrid_Listes.Rows(Grid_row.Index).Cells(5).Value 'cote N**
            T2 += DataGrid_Listes.Rows(Grid_row.Index).Cells(6).Value 'cote Obl
            T4 += DataGrid_Listes.Rows(Grid_row.Index).Cells(11).Value 'Nb Neufs
            T4 += DataGrid_Listes.Rows(Grid_row.Index).Cells(12).Value 'Nb Oblit
            T7 += DataGrid_Listes.Rows(Grid_row.Index).Cells(12).Value 'Nb Oblit
            ' These count references, meaning rows with a non-zero quantity, not stamps.
            If DataGrid_Listes.Rows(Grid_row.Index).Cells(11).Value <> 0 Then NbNeufs += 1
            If DataGrid_Listes.Rows(Grid_row.Index).Cells(12).Value <> 0 Then NbObl += 1
            T8 += DataGrid_Listes.Rows(Grid_row.Index).Cells(13).Value 'Cote totale
            ' TValeurObl is the oblitéré share of the total cote; T8 − TValeurObl is the neuf
            ' share used in the owned-stamps summary.
            TValeurObl += DataGrid_Listes.Rows(Grid_row.Index).Cells(12).Value * DataGrid_Listes.Rows(Grid_row.Index).Cells(6).Value
            T9 += DataGrid_Listes.Rows(Grid_row.Index).Cells(7).Value 'Valeur totale

        Next Grid_row 'calcul des totaux de la grille

        Dim NomDeLaVariable As String = ""

        ' The summary starts with a blank line followed by the selected country or lot.
        TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
        ' With one year selected, or with the first entry selected, the header shows a single
        ' year. Right(…, Length − 5) drops the first five characters of the search label.
        If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & ListBox_Années.SelectedItem & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5)
        Else
            'sélection de plusieurs années
            Dim Année As String = "1800"
            ' The latest year is found by string comparison, which orders four-digit years the
            ' same way as numbers. Starting from "1800" keeps any later year selected.
            For Each Cellule_Année As String In ListBox_Années.SelectedItems
                If Cellule_Année > Année Then Année = Cellule_Année
            Next
            TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & ListBox_Années.SelectedItem & " à " & Année & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5)
        End If

        ' Only search entries 17 to 30 put the typed text in « » in place of "..."; for all other
        ' entries "..." is replaced by an empty string.
        If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then NomDeLaVariable = "« " & ComboBox_Texte_Saisi.Text & " »"

        TextBox_Résultat.Text = TextBox_Résultat.Text.Replace("...", NomDeLaVariable) & vbCrLf & "Nb de références extraites : " & DataGrid_Listes.RowCount
        TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote à l'unité N** : " & FormatCurrency(T1, 2, TriState.UseDefault, TriState.True, TriState.True)
        TextBox_Résultat.Text = TextBox_Résultat.Text & ", Obl. : " & FormatCurrency(T2, 2, TriState.UseDefault, TriState.True, TriState.True)
        ' Entry 9 uses the for-sale wording and entry 10 the wanted wording. Any other entry uses
        ' the owned wording, which also splits the total cote into its N** and Obl. shares.
        If ListBox_Recherches.SelectedIndex = 9 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nombre de timbres à vendre : " & T4 & " dont " & T4 - T7 & " N** et " & T7 & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références à vendre : " & NbNeufs & " N**, " & NbObl & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote totale des timbres à vendre : " & FormatCurrency(T8, 2, TriState.UseDefault, TriState.True, TriState.True)
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Montant total des timbres à vendre : " & FormatCurrency(T9, 2, TriState.UseDefault, TriState.True, TriState.True)
        ElseIf ListBox_Recherches.SelectedIndex = 10 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nombre de timbres recherchés : " & T4 & " dont " & T4 - T7 & " N** et " & T7 & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références recherchées : " & NbNeufs & " N**, " & NbObl & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote totale des timbres recherchés : " & FormatCurrency(T8, 2, TriState.UseDefault, TriState.True, TriState.True)
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Montant total des timbres recherchés : " & FormatCurrency(T9, 2, TriState.UseDefault, TriState.True, TriState.True)
        ElseIf ListBox_Recherches.SelectedIndex <> 9 And ListBox_Recherches.SelectedIndex <> 10 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de timbres possédés : " & T4 & " dont " & T4 - T7 & " N** et " & T7 & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références possédées : " & NbNeufs & " N** et " & NbObl & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote totale des timbres possédés : " & FormatCurrency(T8, 2, TriState.UseDefault, TriState.True, TriState.True)
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "dont " & FormatCurrency(T8 - TValeurObl, 2, TriState.UseDefault, TriState.True, TriState.True) & " en N** et " & FormatCurrency(TValeurObl, 2, TriState.UseDefault, TriState.True, TriState.True) & " en Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Montant total des achats : " & FormatCurrency(T9, 2, TriState.UseDefault, TriState.True, TriState.True)
        End If
        ' Keeps a copy of the finished summary in a form-level field.
        Texte_Temp2 = TextBox_Résultat.Text
    End Function

    Private Sub Bouton_Modifier_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Modifier.MouseEnter
        ' Records the name of the control that has focus, which need not be the button under the
        ' mouse.
        Composant_Actif = Me.ActiveControl.Name
        Label_Photo.Text = "Enregistrer les modifications de la fiche du 1er timbre sélectionné dans le catalogue."

        ' "M" and "D" swap in the Mancoliste and Dispoliste wording; any other value keeps the
        ' catalogue text set just above.
        Select Case Liste_Sélectionnée
            Case "M" : Label_Photo.Text = "Enregistrer les modifications de la fiche du 1er timbre sélectionné dans la Mancoliste." : Exit Sub
            Case "D" : Label_Photo.Text = "Enregistrer les modifications de la fiche du 1er timbre sélectionné dans la Dispoliste." : Exit Sub
        End Select

    End Sub


End Class
