' Works out the value of stamps on the Mancoliste and the Dispoliste, moves surplus stamps from
' the collection to the Dispoliste in the database, and handles a few events of the main form. The
' two calculation methods read the quantity boxes and the shared cote boxes. They then either
' restore a hand-entered price from a hidden save box and show it as a percentage of the cote, or
' save that price and show a rate-based estimate in its place. The transfer handler treats the
' selected years one at a time, with one transaction per year. For each year it reads counts by
' key, inserts or tops up Dispoliste rows, and lowers the collection counts; afterwards it reopens
' the connection and restores the year selection. The other handlers load the pending scan into
' the retouch tab, compute a fit-to-box zoom factor and limit the splitter position.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form


#Region " === Calculs de valeur des listes === "
    ''' <summary>
    ''' Has two modes, chosen by CheckBox_TauxManco. Unchecked shows the price the user wants for
    ''' the stamps and compares it with the cote. Checked shows cote times rate.
    ''' TextBox_Valeur_Sauve1 holds the user's own price while the estimate is shown, so switching
    ''' modes back and forth does not lose it.
    ''' </summary>
    Private Sub Calcul_Gestion_Mancoliste()

        Dim Nb_Timbres, Nb_Oblitérés As Object
        Dim nCote_Neuf, nCote_Oblitéré, nTaux_Neuf, nTaux_Oblitéré As Double
        Dim nCote, nPourcent As Double

        ' Removing "-" and "&" keeps Val from reading a negative count. An emptied box is written
        ' back as "0", so the box shows zero rather than staying blank.
        ComboBox_NbNeuf1.Text = ComboBox_NbNeuf1.Text.Replace("-", "").Replace("&", "") : ComboBox_NbOblitere1.Text = ComboBox_NbOblitere1.Text.Replace("-", "").Replace("&", "")
        If ComboBox_NbNeuf1.Text = "" Then ComboBox_NbNeuf1.Text = "0"
        If ComboBox_NbOblitere1.Text = "" Then ComboBox_NbOblitere1.Text = "0"

        ' Val reads only the leading number, so "3 ex" counts as 3. Both variables hold Doubles in
        ' Object, so the comparisons below are late-bound. For example, 3 mint plus 2 used gives
        ' Nb_Timbres = 5 and Nb_Oblitérés = 2.
        Nb_Timbres = Val(ComboBox_NbNeuf1.Text) + Val(ComboBox_NbOblitere1.Text)
        Nb_Oblitérés = Val(ComboBox_NbOblitere1.Text)

        ' A rate entry such as "à 40" becomes "40" after the Replace, so the rate is 0.4. An entry
        ' with no number gives a rate of 0.
        nCote_Neuf = 0 : nCote_Oblitéré = 0 : nTaux_Neuf = Val(ComboBox_TauxNeufManco.Text.Replace("à ", "")) / 100 : nTaux_Oblitéré = Val(ComboBox_TauxOblitManco.Text.Replace("à ", "")) / 100

        ' An empty cote box leaves that cote at 0, so that kind of stamp adds nothing to either
        ' the percentage or the estimate.
        If Not TextBox_CoteNeuf.Text = "" Then nCote_Neuf = GetEuro(TextBox_CoteNeuf.Text)
        If Not TextBox_CoteOblitere.Text = "" Then nCote_Oblitéré = GetEuro(TextBox_CoteOblitere.Text)

        ' Only the label wording and the handling of zero stamps differ between the two branches.
        ' The single-stamp branch also covers a count of 0.
        If Nb_Timbres > 1 Then
            ' Plusieurs timbres
            If CheckBox_TauxManco.Checked = False Then
                Label_Qté_Mancoliste.Text = "Prix souhaité pour les " & Nb_Timbres & " timbres"
                TextBox_Valeur1.BackColor = Color.AliceBlue
                Label_Pourcent_Mancoliste.Visible = True
                ' Restores the user's price from the save box. FormatCurrency is called with 2
                ' decimals, parentheses for negative amounts and digit grouping.
                TextBox_Valeur1.Text = FormatCurrency(GetEuro(TextBox_Valeur_Sauve1.Text), 2, TriState.UseDefault, TriState.True, TriState.True)
                ' A zero price is replaced by the placeholder text and the percentage is hidden.
                If CDbl(TextBox_Valeur1.Text) = 0 Then Label_Pourcent_Mancoliste.Visible = False : TextBox_Valeur1.Text = "à définir."
                nCote = GetEuro(TextBox_Valeur1.Text)
                ' With 3 mint at 1.00 and 2 used at 0.50, the total cote is 3 + 1 = 4, so a price
                ' of 2.00 gives 50 %. A zero total only yields Infinity or NaN as a Double, and
                ' the next line then leaves the label text unchanged.
                nPourcent = 100 * nCote / ((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) + (nCote_Oblitéré * Nb_Oblitérés))
                ' Int truncates, so 62.9 % is shown as 62 %.
                If ((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) + (nCote_Oblitéré * Nb_Oblitérés)) <> 0 Then Label_Pourcent_Mancoliste.Text = "(" & Int(nPourcent) & " % de la cote)"
            Else
                TextBox_Valeur_Sauve1.Text = GetEuro(TextBox_Valeur1.Text)
                Label_Qté_Mancoliste.Text = "les " & Nb_Timbres & " timbres sont évalués à"
                TextBox_Valeur1.BackColor = Color.FromArgb(255, 249, 227)
                ' With 3 mint at 1.00 and a 40 % rate, plus 2 used at 0.50 and a 20 % rate, the
                ' estimate is 1.20 + 0.20 = 1.40. The pale yellow background set just above marks
                ' the box as computed, not typed.
                TextBox_Valeur1.Text = FormatCurrency(((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) * nTaux_Neuf + (nCote_Oblitéré * Nb_Oblitérés) * nTaux_Oblitéré), 2, TriState.UseDefault, TriState.True, TriState.True)
                Label_Pourcent_Mancoliste.Visible = False
            End If
        Else
            ' 1 seul timbre
            If CheckBox_TauxManco.Checked = False Then
                Label_Qté_Mancoliste.Text = "Prix souhaité pour le timbre"
                TextBox_Valeur1.BackColor = Color.AliceBlue
                ' With zero stamps the value box is left as it is and only the percentage label is
                ' hidden.
                If Nb_Timbres <> 0 Then
                    Label_Pourcent_Mancoliste.Visible = True
                    TextBox_Valeur1.Text = FormatCurrency(GetEuro(TextBox_Valeur_Sauve1.Text), 2, TriState.UseDefault, TriState.True, TriState.True)
                    nCote = GetEuro(TextBox_Valeur1.Text)
                    nPourcent = 100 * nCote / ((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) + (nCote_Oblitéré * Nb_Oblitérés))
                    If ((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) + (nCote_Oblitéré * Nb_Oblitérés)) <> 0 Then Label_Pourcent_Mancoliste.Text = "(" & Int(nPourcent) & " % de la cote)"
                    ' Here the zero-price test comes after the percentage is computed, so a zero
                    ' price still sets the label text before the label is hidden.
                    If CDbl(TextBox_Valeur1.Text) = 0 Then Label_Pourcent_Mancoliste.Visible = False : TextBox_Valeur1.Text = "à définir."
                Else
                    Label_Pourcent_Mancoliste.Visible = False
                End If
            Else
                ' Same save-before-overwrite order as in the multi-stamp branch, so the manual
                ' price survives while the estimate is displayed.
                TextBox_Valeur_Sauve1.Text = GetEuro(TextBox_Valeur1.Text)
                Label_Qté_Mancoliste.Text = "Le timbre est évalué à"
                TextBox_Valeur1.BackColor = Color.FromArgb(255, 249, 227)
                TextBox_Valeur1.Text = FormatCurrency(((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) * nTaux_Neuf + (nCote_Oblitéré * Nb_Oblitérés) * nTaux_Oblitéré), 2, TriState.UseDefault, TriState.True, TriState.True)
                Label_Pourcent_Mancoliste.Visible = False
            End If
        End If

        ' Cleared at the end, so the flag is false after all the text changes made above.
        AModifier = False

    End Sub
    ''' <summary>
    ''' Same logic as Calcul_Gestion_Mancoliste, using the second set of controls,
    ''' CheckBox_TauxDispo and TextBox_Valeur_Sauve2. It shares the cote boxes TextBox_CoteNeuf and
    ''' TextBox_CoteOblitere with that method.
    ''' </summary>
    Private Sub Calcul_Gestion_Dispoliste()

        Dim Nb_Timbres, Nb_Oblitérés As Object
        Dim nCote_Neuf, nCote_Oblitéré, nTaux_Neuf, nTaux_Oblitéré As Double
        Dim nCote, nPourcent As Double

        ComboBox_NbNeuf2.Text = ComboBox_NbNeuf2.Text.Replace("-", "").Replace("&", "") : ComboBox_NbOblitere2.Text = ComboBox_NbOblitere2.Text.Replace("-", "").Replace("&", "")
        If ComboBox_NbNeuf2.Text = "" Then ComboBox_NbNeuf2.Text = "0"
        If ComboBox_NbOblitere2.Text = "" Then ComboBox_NbOblitere2.Text = "0"

        Nb_Timbres = Val(ComboBox_NbNeuf2.Text) + Val(ComboBox_NbOblitere2.Text)
        Nb_Oblitérés = Val(ComboBox_NbOblitere2.Text)

        nCote_Neuf = 0 : nCote_Oblitéré = 0 : nTaux_Neuf = Val(ComboBox_TauxNeufDispo.Text.Replace("à ", "")) / 100 : nTaux_Oblitéré = Val(ComboBox_TauxOblitDispo.Text.Replace("à ", "")) / 100

        If Not TextBox_CoteNeuf.Text = "" Then nCote_Neuf = GetEuro(TextBox_CoteNeuf.Text)
        If Not TextBox_CoteOblitere.Text = "" Then nCote_Oblitéré = GetEuro(TextBox_CoteOblitere.Text)

        If Nb_Timbres > 1 Then
            ' Plusieurs timbres
            If CheckBox_TauxDispo.Checked = False Then
                Label_Pourcent_Dispoliste.Visible = True
                Label_Qté_Dispoliste.Text = "Prix de vente des " & Nb_Timbres & " timbres"
                TextBox_Valeur2.BackColor = Color.AliceBlue
                TextBox_Valeur2.Text = FormatCurrency(GetEuro(TextBox_Valeur_Sauve2.Text), 2, TriState.UseDefault, TriState.True, TriState.True)
                ' A zero sale price shows the placeholder text and hides the percentage, as in the
                ' Mancoliste version.
                If CDbl(TextBox_Valeur2.Text) = 0 Then Label_Pourcent_Dispoliste.Visible = False : TextBox_Valeur2.Text = "à définir."
                nCote = GetEuro(TextBox_Valeur2.Text)
                nPourcent = 100 * nCote / ((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) + (nCote_Oblitéré * Nb_Oblitérés))
                If ((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) + (nCote_Oblitéré * Nb_Oblitérés)) <> 0 Then Label_Pourcent_Dispoliste.Text = "(" & Int(nPourcent) & " % de la cote)"
            Else
                ' Saves the hand-entered sale price before the rate-based estimate replaces it.
                TextBox_Valeur_Sauve2.Text = GetEuro(TextBox_Valeur2.Text)
                Label_Qté_Dispoliste.Text = "les " & Nb_Timbres & " timbres sont évalués à"
                TextBox_Valeur2.BackColor = Color.FromArgb(255, 249, 227)
                TextBox_Valeur2.Text = FormatCurrency(((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) * nTaux_Neuf + (nCote_Oblitéré * Nb_Oblitérés) * nTaux_Oblitéré), 2, TriState.UseDefault, TriState.True, TriState.True)
                Label_Pourcent_Dispoliste.Visible = False
            End If
        Else
            ' 1 seul timbre
            If CheckBox_TauxDispo.Checked = False Then
                Label_Qté_Dispoliste.Text = "Prix de vente du timbre"
                TextBox_Valeur2.BackColor = Color.AliceBlue
                If Nb_Timbres <> 0 Then
                    Label_Pourcent_Dispoliste.Visible = True
                    TextBox_Valeur2.Text = FormatCurrency(GetEuro(TextBox_Valeur_Sauve2.Text), 2, TriState.UseDefault, TriState.True, TriState.True)
                    nCote = GetEuro(TextBox_Valeur2.Text)
                    nPourcent = 100 * nCote / ((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) + (nCote_Oblitéré * Nb_Oblitérés))
                    If ((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) + (nCote_Oblitéré * Nb_Oblitérés)) <> 0 Then Label_Pourcent_Dispoliste.Text = "(" & Int(nPourcent) & " % de la cote)"
                    If CDbl(TextBox_Valeur2.Text) = 0 Then Label_Pourcent_Dispoliste.Visible = False : TextBox_Valeur2.Text = "à définir."
                Else
                    Label_Pourcent_Dispoliste.Visible = False
                End If
            Else
                TextBox_Valeur_Sauve2.Text = GetEuro(TextBox_Valeur2.Text)
                Label_Qté_Dispoliste.Text = "le timbre est évalué à"
                TextBox_Valeur2.BackColor = Color.FromArgb(255, 249, 227)
                TextBox_Valeur2.Text = FormatCurrency(((nCote_Neuf * (Nb_Timbres - Nb_Oblitérés)) * nTaux_Neuf + (nCote_Oblitéré * Nb_Oblitérés) * nTaux_Oblitéré), 2, TriState.UseDefault, TriState.True, TriState.True)
                Label_Pourcent_Dispoliste.Visible = False
            End If
        End If

        AModifier = False

    End Sub
#End Region


    ''' <summary>
    ''' For every selected year, keeps one copy of each stamp that the collection holds more than
    ''' once, preferring a mint one. The extra copies go to the Dispoliste: a new row is inserted,
    ''' or an existing Dispoliste row with a matching list entry has its counts increased.
    ''' </summary>
    Private Sub ToolStripMenuItem21_Click_1(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem21.Click

        Dim i, j, k As Integer
        Dim LeDernier As Object
        Dim Tableau_Selection_Années() As Integer
        Dim BddSource As OleDbDataReader
        Dim NbTimbres_Coll, NbTimbres_Disp, NbOblitérés_Coll, NbOblitérés_Disp, NbNeufs_Disp As Integer
        Dim Index_Dispoliste, NbTimbres_Dispoliste, NbOblitérés_Dispoliste As Integer
        Dim Clefs_Coll, Clefs_Disp As Object
        Dim tabIndex_Coll() As Integer, tabClefs_Coll() As Object, tabTimbres_Coll() As Object
        Dim tabIndex_Disp() As Integer, tabClefs_Disp() As Object

        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Cursor = Cursors.WaitCursor

        EntréeRecherche = True

        AlbumsModif = True

        ' With no year selected, LeDernier is -1, so the loop is skipped, but the selection
        ' restore and refresh at the end still run.
        LeDernier = Liste_Années.SelectedItems.Count - 1
        ReDim Tableau_Selection_Années(LeDernier)
        ' The selected indices are copied first because each pass clears the selection and selects
        ' a single year.
        Liste_Années.SelectedIndices.CopyTo(Tableau_Selection_Années, 0)

        For i = 0 To LeDernier

            ' SelMultipleAnnées is true only while ClearSelected runs.
            SelMultipleAnnées = True : Liste_Années.ClearSelected() : SelMultipleAnnées = False


            ' The lists copied next are read only after this single-year selection is made.
            Liste_Années.SelectedIndex = Tableau_Selection_Années(i)


            Clefs_Coll = Liste_Timbres2.Items.Count - 1

            ReDim tabClefs_Coll(Clefs_Coll)
            ReDim tabTimbres_Coll(Clefs_Coll)
            ReDim tabIndex_Coll(Clefs_Coll)

            Clefs_Disp = ListBox_Dispoliste.Items.Count - 1

            ReDim tabClefs_Disp(Clefs_Disp)
            ReDim tabIndex_Disp(Clefs_Disp)

            Liste_Timbres2.Items.CopyTo(tabTimbres_Coll, 0)

            ' The index arrays are filled with 0..n, so tabClefs_Coll(j) is simply the j-th key.
            ' This relies on the key list boxes being in the same order as Liste_Timbres2 and
            ' ListBox_Dispoliste.
            For j = 0 To Clefs_Coll : tabIndex_Coll(j) = j : Next
            For j = 0 To Clefs_Disp : tabIndex_Disp(j) = j : Next

            For j = 0 To Clefs_Coll : tabClefs_Coll(j) = ListBox_Clés_Collection.Items(tabIndex_Coll(j)) : Next
            For j = 0 To Clefs_Disp : tabClefs_Disp(j) = ListBox_Clés_Dispoliste.Items(tabIndex_Disp(j)) : Next

            ' ----------------------------------------------------------------------------------------------------

            Using BddTimbres


                Try

                    ' One transaction per year. If any statement fails, that year's changes are
                    ' dropped, while years already committed stay committed.
                    ConnectBddTimbres = BddTimbres.BeginTransaction()
                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres

                    For j = 0 To Clefs_Coll

                        With RequeteBddTimbres
                            .CommandText = "SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = ?"
                            .Parameters.Clear()
                            .Parameters.AddWithValue("@Clef", tabClefs_Coll(j))
                            BddSource = .ExecuteReader()
                        End With

                        ' Read is not checked. If no row exists for the key, GetValue throws and
                        ' control goes to the Catch below.
                        BddSource.Read()
                        NbTimbres_Coll = BddSource.GetValue(0)
                        NbOblitérés_Coll = BddSource.GetValue(1)
                        BddSource.Close()

                        ' Calcul des quantités de timbres (et oblitérés) à mettre sur la Dispoliste

                        NbTimbres_Disp = 0 : NbOblitérés_Disp = 0 : NbNeufs_Disp = 0

                        ' With 4 stamps of which 1 is used: 3 are moved, 2 of them mint and 1
                        ' used, and the collection keeps 1 mint. With 3 used and no mint: 2 used
                        ' are moved and the collection keeps 1 used. Totals of 0 or 1 are skipped.
                        If NbTimbres_Coll > 1 Then
                            NbTimbres_Disp = NbTimbres_Coll - 1
                            NbNeufs_Disp = NbTimbres_Coll - NbOblitérés_Coll - 1
                            If NbNeufs_Disp < 0 Then NbNeufs_Disp = 0
                            NbOblitérés_Disp = NbTimbres_Disp - NbNeufs_Disp

                            ' Matches by list item equality between the collection list entry and
                            ' a Dispoliste list entry. The position found then selects the key in
                            ' tabClefs_Disp.
                            Index_Dispoliste = ListBox_Dispoliste.Items.IndexOf(tabTimbres_Coll(j))

                            If Index_Dispoliste = -1 Then

                                ' Copie des dispos

                                With RequeteBddTimbres
                                    ' The new row copies the catalogue columns from the collection
                                    ' row, takes the moved counts, sets Valeur to 0 and Lot to
                                    ' 'DISPOLISTE', and sets Numero2, Page and Utilisateur2 to
                                    ' NULL.
                                    .CommandText = "INSERT INTO Timbres " & _
                                                   "(Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) " & _
                                                   "SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, ?, ?, 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'DISPOLISTE', NULL, Utilisateur1, NULL, Utilisateur3 " & _
                                                   "FROM Timbres WHERE Clef = ?"
                                    .Parameters.Clear()
                                    .Parameters.AddWithValue("@NbTbrTotal", NbTimbres_Disp)
                                    .Parameters.AddWithValue("@NbOblitere", NbOblitérés_Disp)
                                    .Parameters.AddWithValue("@Clef", tabClefs_Coll(j))
                                    .ExecuteNonQuery()
                                End With

                            Else

                                ' Déplacement des dispos

                                With RequeteBddTimbres

                                    .CommandText = "SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = ?"
                                    .Parameters.Clear()
                                    .Parameters.AddWithValue("@Clef", tabClefs_Disp(Index_Dispoliste))
                                    BddSource = .ExecuteReader()
                                End With

                                BddSource.Read()
                                ' Adds the moved counts to the counts already stored on the
                                ' matching Dispoliste row.
                                NbTimbres_Dispoliste = BddSource.GetValue(0) + NbTimbres_Disp
                                NbOblitérés_Dispoliste = BddSource.GetValue(1) + NbOblitérés_Disp
                                BddSource.Close()

                                With RequeteBddTimbres

                                    .CommandText = "UPDATE Timbres SET NbTbrTotal = ?, NbOblitere = ? WHERE Clef = ?"
                                    .Parameters.Clear()
                                    .Parameters.AddWithValue("@NbTbrTotal", NbTimbres_Dispoliste)
                                    .Parameters.AddWithValue("@NbOblitere", NbOblitérés_Dispoliste)
                                    .Parameters.AddWithValue("@Clef", tabClefs_Disp(Index_Dispoliste))
                                    .ExecuteNonQuery()
                                End With

                            End If

                            ' Mise à jour des quantités dans la collection

                            With RequeteBddTimbres
                                ' The collection row keeps the difference between its counts and
                                ' the moved counts, that is one stamp in both worked examples
                                ' above.
                                .CommandText = "UPDATE Timbres SET NbTbrTotal = ?, NbOblitere = ? WHERE Clef = ?"
                                .Parameters.Clear()
                                .Parameters.AddWithValue("@NbTbrTotal", NbTimbres_Coll - NbTimbres_Disp)
                                .Parameters.AddWithValue("@NbOblitere", NbOblitérés_Coll - NbOblitérés_Disp)
                                .Parameters.AddWithValue("@Clef", tabClefs_Coll(j))
                                .ExecuteNonQuery()
                            End With

                        End If

                    Next

                    ' Commits only after all of this year's keys have been processed.
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()

                Catch ex As Exception
                    ' Closing with the transaction pending cancels this year's changes.
                    BddTimbres.Close()
                End Try


            End Using

            ' Clears the parameters left from the last statement before the command is used again.
            RequeteBddTimbres.Parameters.Clear()

            ' ----------------------------------------------------------------------------------------------------

            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            ' The Using block has disposed the old connection, so the new connection created just
            ' above is opened for the next year and for the code after the loop.
            BddTimbres.Open()

        Next

        ' Rows inserted above carry Lot 'DISPOLISTE'. If the lot list has no such entry yet,
        ' Maj_Thématiques is called.
        If Liste_Lots_Thèmes.Items.IndexOf("DISPOLISTE") = -1 Then Maj_Thématiques()

        Liste_Années.ClearSelected() : SelMultiple = True
        ' The years are re-selected in reverse order with SelMultiple raised, and the flag is
        ' cleared once all are selected again.
        For k = LeDernier To 0 Step -1
            Liste_Années.SelectedIndex = Tableau_Selection_Années(k)
        Next
        SelMultiple = False
        ' Called directly with no sender or event arguments.
        Bouton_D_Click(Nothing, Nothing)

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' If Durée is negative, the form switches to the first tab. If the grid is disabled, it
    ''' switches to tab 2. Otherwise it loads the pending scan file, unless the name is empty or
    ''' contains "manquant".
    ''' </summary>
    Private Sub TabPageRetoucher_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageRetoucher.Enter

        Try
            If Durée < 0 Then
                Onglets.SelectedIndex = 0
            Else
                If Not DataGrid_Listes.Enabled Then
                    Onglets.SelectedIndex = 2
                Else

                    If Not IsNothing(Fichier_Photo_Temp) Then
                        If Not Fichier_Photo_Temp = "" Then
                            If Not Fichier_Photo_Temp.ToLower.Contains("manquant") Then

                                ' Etre sur d'avoir le fichier photo en cours de traitement suite à un scan

                                lbFileName.Text = Fichier_Photo_Temp

                                ' afficher la photo dans le pictureBox d'affichage

                                Dim longueur As Long
                                ' FileMode.Open throws if the file is missing, and that exception
                                ' is shown in Label_DimScan.
                                Using fs As New FileStream(Fichier_Photo_Temp, FileMode.Open)

                                    ' convertir le FileStream en Image
                                    pbImage.Image = Image.FromStream(fs)

                                    ' pour avoir l'info sur la taille d'image
                                    longueur = fs.Length
                                End Using

                                ' ImageLocation gets the same path with forward slashes.
                                pbImage.ImageLocation = Fichier_Photo_Temp.Replace("\", "/")
                                m_ImageFileName = Fichier_Photo_Temp

                                ' Rounded up, so 299.5 DPI becomes 300.
                                Résolution = Math.Ceiling(pbImage.Image.HorizontalResolution)

                                RetoucheModif = True

                                Dim b = New Bitmap(pbImage.Image)

                                ' Physical size is 25.4 × pixels ÷ DPI. For example, 1200 px at
                                ' 600 DPI gives 50.8 mm. The size in Ko is bytes ÷ 1024.
                                Label_DimScan.Text = b.Width & " x " & b.Height & " px" & " à " & Résolution & " DPI" & " = " & (25.4 * b.Width / Résolution).ToString("F1") & " x " & (25.4 * b.Height / Résolution).ToString("F1") & " mm" & " - " & Format(longueur / 1024, "### ###.0") & " Ko"

                                If Not lbFileName.Text.ToLower.Contains("manquant") Then ComboBox_DPI.Text = Résolution & " DPI"

                                b.Dispose()

                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure while loading or measuring the image is shown as text in place of the
            ' dimensions.
            Label_DimScan.Text = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Stores in nZoomEcran the scale at which the whole image fits inside pbNewImage. A box with
    ''' no image leaves nZoomEcran unchanged.
    ''' </summary>
    Private Sub PbNewImage_MouseEnter(sender As Object, e As EventArgs) Handles pbNewImage.MouseEnter

        If IsNothing(pbNewImage.Image) Then Exit Sub

        Dim monbitmap = DirectCast(pbNewImage.Image.Clone(), Bitmap)

        Dim hauteurImage As Object = monbitmap.Height
        Dim largeurImage As Object = monbitmap.Width
        Dim hauteurPictureBox As Object = pbNewImage.Height
        Dim largeurPictureBox As Object = pbNewImage.Width

        Dim ratioHauteur As Object = hauteurPictureBox / hauteurImage
        Dim ratioLargeur As Object = largeurPictureBox / largeurImage

        ' The smaller ratio wins. For a 400×300 box and an 800×1200 image, the ratios are 0.5 for
        ' width and 0.25 for height, so the zoom is 0.25.
        nZoomEcran = ratioHauteur : If ratioLargeur < ratioHauteur Then nZoomEcran = ratioLargeur

        monbitmap.Dispose()

    End Sub

    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved

        ' Keeps at least about 500 px for the second panel. For a width of 1200, a distance of 750
        ' is set back to 699.
        If SplitContainer1.SplitterDistance > (SplitContainer1.Width - 500) Then
            SplitContainer1.SplitterDistance = (SplitContainer1.Width - 501)
        End If

    End Sub


End Class
