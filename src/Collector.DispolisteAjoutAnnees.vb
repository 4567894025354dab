' Four form handlers write stamp counts, prices and quality codes into the Timbres table of the
' Jet database. The two validate handlers save the edited values of the row selected in
' ListBox_Mancoliste or ListBox_Dispoliste, or delete that row when its total count is zero. After
' a delete they reload the lot or country, the year and the list, and reselect a nearby entry. The
' two menu handlers add one mint or one used copy of every stamp shown, for each selected year, to
' rows whose Lot is 'DISPOLISTE'. All four handlers share BddTimbres, RequeteBddTimbres and
' ConnectBddTimbres, and every Using block disposes BddTimbres, so each one reopens the same
' database file before the next database call.
Option Explicit On
Option Infer Off


Imports System.Data.OleDb


Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Déclaration des variables"



#End Region


#Region "Déclaration des feuilles"

    ''' <summary>
    ''' Reads the price, counts, quality and series flag from the Mancoliste editing controls and
    ''' writes them to the row keyed by Clef_Select_Mancoliste in one transaction. When the total
    ''' becomes zero it deletes that row instead, then rebuilds the selection.
    ''' </summary>
    Private Sub Bouton_Valider_Mancoliste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Valider_Mancoliste.Click
        ' With no stamp selected there is nothing to save, so the handler returns before
        ' AlbumsModif or the database are touched.
        If Liste_Timbres.SelectedItems.Count = 0 Then Exit Sub
        EntréeRecherche = False

        AlbumsModif = True
        ' Pos_N is the index just before the current one, clamped at 0: selection 3 gives "2", and
        ' selection 0 gives "-1", which becomes "0". After a delete, this is the entry that gets
        ' reselected.
        Dim Année_N As Object = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0)
        Dim Année_M As Object = Liste_Années.SelectedItem
        Dim Pos_N As Object = (ListBox_Mancoliste.SelectedIndex - 1).ToString.Replace("-1", 0)
        Dim Pos_M As Object = ListBox_Mancoliste.SelectedIndex
        Dim Valeur As String = TextBox_Valeur1.Text
        ' "aucun" stands for zero copies; Val also yields 0 for empty or non-numeric text.
        Dim NbOblite As Integer = Val(ComboBox_NbOblitere1.Text.Replace("aucun", "0"))
        ' NbNeuf ends up as the total of both kinds: 2 mint plus 1 used gives 3, which is stored
        ' in NbTbrTotal, while NbOblite alone goes to NbOblitere.
        Dim NbNeuf As Integer = CInt(Val(ComboBox_NbNeuf1.Text.Replace("aucun", "0"))) + NbOblite
        Dim Qualite As String = TextBox_Qualité_Sauve1.Text
        TextBox_Valeur_Sauve1.Text = Valeur
        ' Codes of five characters or fewer are replaced by a seven-character default, so the Mid
        ' assignments at positions 1 and 6 always have a character to overwrite.
        If Qualite.Length <= 5 Then Qualite = "XXXXQ0X"
        ' Position 6 takes the quality combo index, and no selection (-1) writes "0". The Mid
        ' statement writes only one character, so an index of 12 would store "1".
        Mid(Qualite, 6, 1) = ComboBox_QualitéManco.SelectedIndex.ToString.Replace("-1", "0")
        Champ(2) = GetDoubleSQL(Valeur)
        ' A zero total zeroes the price and the quality digit as well, although the row is then
        ' deleted below.
        If NbNeuf = 0 Then
            Champ(2) = "0"
            Mid(Qualite, 6, 1) = "0"
        End If
        If CheckBox_SérieManco.Checked Then
            Mid(Qualite, 1, 1) = "S"
        Else
            Mid(Qualite, 1, 1) = "X"
        End If


        ' --- Mettre à jour MANQUANTS ---------------------------------------------------------------------------------------          
        Using BddTimbres
            Try

                ' The shared command is reattached to the current connection and to a new
                ' transaction each time, because other handlers reuse the same command object.
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres 'Relation avec la BDD 
                RequeteBddTimbres.Transaction = ConnectBddTimbres 'Relation avec transaction

                ' A non-zero total updates the row in place; a zero total removes it, so the list
                ' no longer holds stamps with no copies.
                If NbNeuf <> 0 Then
                    RequeteBddTimbres.CommandText = "UPDATE Timbres Set Valeur = " & Champ(2) & ", NbTbrTotal = " & NbNeuf & ", NbOblitere = " & NbOblite & ", Utilisateur3 = " & GetStringSQL(Qualite) & " WHERE Clef = " & Clef_Select_Mancoliste
                Else
                    RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE Clef = " & Clef_Select_Mancoliste
                End If

                RequeteBddTimbres.ExecuteNonQuery()

                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch ex As Exception

                ' Any exception is swallowed here: the transaction is committed, the connection is
                ' closed, and the handler goes on to the reopen and reload below.
                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            End Try
        End Using
        ' End Using has disposed BddTimbres, so a fresh connection to the same file is created and
        ' opened for every later use of this shared field.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        ' --- Mettre à jour MANQUANTS ---------------------------------------------------------------------------------------

        If NbNeuf = 0 Then

            ' The catalogue, lists and selection are rebuilt only after a delete; an update leaves
            ' the current display as it is.
            Maj_Catalogue()

            Bouton = "Confirmer"
            ' InStr returns the match position. With Option Strict off, And combines bitwise, and
            ' True (-1) And 5 gives 5, which is non-zero and so counts as true. A chosen lot whose
            ' name contains "OLISTE" is reloaded; otherwise the country is.
            If Choix_Lot <> "" And InStr(Choix_Lot, "OLISTE") Then
                Select_Lot()
            Else
                Select_Pays()
            End If

            ' The year item captured before the reload is selected again, so Select_Année can
            ' rebuild that year's lists.
            Choix_Année = Année_M
            Select_Année()

            ' A non-zero item count counts as true, so reselection happens only when the reloaded
            ' list still has entries.
            If ListBox_Mancoliste.Items.Count Then
                If NbNeuf Then
                    Choix_Référence = ListBox_Mancoliste.Items(Pos_M)
                    ListBox_Mancoliste.SelectedIndex = Pos_M
                Else
                    ' The entry before the removed one, or the first entry, becomes the current
                    ' reference and is displayed through Bouton_M_Click.
                    Choix_Référence = ListBox_Mancoliste.Items(Pos_N)
                    ListBox_Mancoliste.SelectedIndex = Pos_N
                End If

                Bouton_M_Click(Nothing, Nothing)
            Else
                ' With the list empty, the reference is taken from Liste_Timbres at the same
                ' clamped position instead.
                Choix_Référence = Liste_Timbres.Items(Pos_N)
            End If

            Select_Timbre()
        End If
        ' The late-bound sender.name passes the clicked control's name, together with the key and
        ' the last SQL text sent, to Modifier_Recherche.
        Modifier_Recherche(Clef_Select_Mancoliste, RequeteBddTimbres.CommandText, sender.name, 0, 0)
        Surligner_Composant_Actif()
    End Sub

    ''' <summary>
    ''' Follows the Mancoliste handler step for step, but uses the second set of editing controls,
    ''' Clef_Select_Dispoliste, ListBox_Dispoliste and Bouton_D_Click.
    ''' </summary>
    Private Sub Bouton_Valider_Dispoliste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Valider_Dispoliste.Click
        If Liste_Timbres.SelectedItems.Count = 0 Then Exit Sub
        EntréeRecherche = False

        AlbumsModif = True
        Dim Année_N As Object = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0)
        Dim Année_M As Object = Liste_Années.SelectedItem
        Dim Pos_N As Object = (ListBox_Dispoliste.SelectedIndex - 1).ToString.Replace("-1", 0)
        Dim Pos_M As Object = ListBox_Dispoliste.SelectedIndex
        Dim Valeur As String = TextBox_Valeur2.Text
        Dim NbOblite As Integer = Val(ComboBox_NbOblitere2.Text.Replace("aucun", "0"))
        Dim NbNeuf As Integer = CInt(Val(ComboBox_NbNeuf2.Text.Replace("aucun", "0"))) + NbOblite
        Dim Qualite As String = TextBox_Qualité_Sauve2.Text
        TextBox_Valeur_Sauve2.Text = Valeur
        If Qualite.Length <= 5 Then Qualite = "XXXXQ0X"
        Mid(Qualite, 6, 1) = ComboBox_QualitéDispo.SelectedIndex.ToString.Replace("-1", "0")
        Champ(2) = GetDoubleSQL(Valeur)
        If NbNeuf = 0 Then
            Champ(2) = "0"
            ' As in the other list, a zero total forces quality digit 6 to "0" before the row is
            ' deleted.
            Mid(Qualite, 6, 1) = "0"
        End If
        If CheckBox_SérieDispo.Checked Then
            Mid(Qualite, 1, 1) = "S"
        Else
            Mid(Qualite, 1, 1) = "X"
        End If

        ' --- Mettre à jour DISPONIBLES -------------------------------------------------------------------------------------           
        Using BddTimbres
            Try

                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres 'Relation avec la BDD 
                RequeteBddTimbres.Transaction = ConnectBddTimbres 'Relation avec transaction

                If NbNeuf <> 0 Then
                    RequeteBddTimbres.CommandText = "UPDATE Timbres Set Valeur = " & Champ(2) & ", NbTbrTotal = " & NbNeuf & ", NbOblitere = " & NbOblite & ", Utilisateur3 = " & GetStringSQL(Qualite) & " WHERE Clef = " & Clef_Select_Dispoliste
                Else
                    RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE Clef = " & Clef_Select_Dispoliste
                End If

                RequeteBddTimbres.ExecuteNonQuery()

                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch ex As Exception
                ' This catch only closes the connection, without Commit, so a failed UPDATE or
                ' DELETE is not committed.
                BddTimbres.Close()
            End Try
        End Using
        ' The Using block has disposed the connection, so it is recreated and opened for the code
        ' that follows.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        ' --- Mettre à jour DISPONIBLES -------------------------------------------------------------------------------------

        If NbNeuf = 0 Then

            Maj_Catalogue()

            Bouton = "Confirmer"
            ' Same lot-or-country choice as above: a lot containing "OLISTE" is reloaded,
            ' otherwise the country is.
            If Choix_Lot <> "" And InStr(Choix_Lot, "OLISTE") Then
                Select_Lot()
            Else
                Select_Pays()
            End If
            Choix_Année = Année_M
            Select_Année()

            If ListBox_Dispoliste.Items.Count Then
                If NbNeuf Then
                    Choix_Référence = ListBox_Dispoliste.Items(Pos_M)
                    ListBox_Dispoliste.SelectedIndex = Pos_M
                Else
                    Choix_Référence = ListBox_Dispoliste.Items(Pos_N)
                    ListBox_Dispoliste.SelectedIndex = Pos_N
                End If
                ' The reselected Dispoliste entry is displayed through Bouton_D_Click.
                Bouton_D_Click(Nothing, Nothing)
            Else
                Choix_Référence = Liste_Timbres.Items(Pos_N)
            End If

            Select_Timbre()
        End If
        ' Records the Dispoliste key, the SQL just sent and the clicked control's name.
        Modifier_Recherche(Clef_Select_Dispoliste, RequeteBddTimbres.CommandText, sender.name, 0, 0)
        Surligner_Composant_Actif()
    End Sub

    Private Sub TextBox_Année_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Année.Leave
        ' Empty or non-numeric text reads as 0 and is cleared too: "1800" is erased, while "1801"
        ' is kept.
        If Val(TextBox_Année.Text) < 1801 Then TextBox_Année.Text = ""
    End Sub

    ''' <summary>
    ''' Adds one mint copy of every stamp in Liste_Timbres to the Dispoliste rows, handling each
    ''' selected year in turn. It inserts a row for stamps not yet listed and increments the counts
    ''' of stamps already there.
    ''' </summary>
    Private Sub AjouterUnNeufNEnDispolisteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AjouterUnNeufNEnDispolisteToolStripMenuItem.Click

        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        ' The wait message and cursor stay in place through the whole loop; the cursor is reset at
        ' the end.
        Cursor = Cursors.WaitCursor

        EntréeRecherche = True

        AlbumsModif = True
        ' SurvolMax is the last selected position. With no year selected it is -1, so the arrays
        ' are empty and neither loop runs.
        Dim SurvolMax As Object = Liste_Années.SelectedItems.Count - 1
        Dim PosAnnées(SurvolMax) As Integer
        ' The selected positions are copied first, because the loop clears the selection and would
        ' otherwise lose them.
        Liste_Années.SelectedIndices.CopyTo(PosAnnées, 0)
        For K As Integer = 0 To SurvolMax
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            Liste_Années.SelectedIndex = PosAnnées(K)
            ' The arrays are sized from Liste_Timbres after the single year is selected.
            ' ListBox_Clés_Timbres must hold at least as many items, because keys are read at the
            ' same positions.
            Dim VerifMax As Object = Liste_Timbres.Items.Count - 1
            Dim ObjetTrié(VerifMax) As Object
            Dim TrouIns(VerifMax) As Object
            Dim TrouPos(VerifMax) As Integer
            Dim VerifMax2 As Object = ListBox_Dispoliste.Items.Count - 1
            ' One mint copy and no used copy are added per stamp.
            Dim NbNeuf As Integer = 1
            Dim NbOblite As Integer = 0

            ' --- Pointer les Rubriques ------
            Liste_Timbres.Items.CopyTo(TrouIns, 0)
            ' TrouPos is the identity mapping, so ObjetTrié(I) is the key paired with the stamp
            ' text TrouIns(I).
            For I As Integer = 0 To VerifMax
                TrouPos(I) = I
            Next I
            For I As Integer = 0 To VerifMax
                ObjetTrié(I) = ListBox_Clés_Timbres.Items(TrouPos(I))
            Next I
            ' --- Pointer les Rubriques ------

            Using BddTimbres
                Try
                    ' All inserts and updates for one year share one transaction and commit
                    ' together.
                    ConnectBddTimbres = BddTimbres.BeginTransaction
                    RequeteBddTimbres.Connection = BddTimbres 'Relation avec la BDD 
                    RequeteBddTimbres.Transaction = ConnectBddTimbres 'Relation avec transaction

                    Dim NbDispo = 0

                    For J As Integer = 0 To VerifMax

                        ' A stamp is matched to Dispoliste by its list text: if the text is
                        ' absent, a new row is copied from the catalogue; otherwise the existing
                        ' row is incremented.
                        If ListBox_Dispoliste.Items.IndexOf(TrouIns(J)) = -1 Then

                            RequeteBddTimbres.CommandText = "Select Utilisateur3 FROM Timbres WHERE Clef = " & ObjetTrié(J)
                            RequeteBddTimbres.ExecuteNonQuery()
                            Dim ReadQualite As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                            ReadQualite.Read()
                            Dim Qualité As String = ReadQualite.GetValue(0).ToString

                            ' Here NbOblite is 0, so digit 6 of a new row's code is set to "2".
                            If Qualité.Length <= 5 Then Qualité = "XXXXQ0X"
                            If NbNeuf = 1 Then Mid(Qualité, 6, 1) = "2" 'Neuf + Manquant 1
                            If NbOblite = 1 Then Mid(Qualité, 6, 1) = "5" 'Oblitéré + Manquant 1

                            ' The reader is closed before the next command runs, since the
                            ' connection cannot execute another command while it is open.
                            ReadQualite.Close()

                            ' Copies the catalogue row with counts of 1 total and 0 used, and a
                            ' price of 0. Lot becomes 'DISPOLISTE', Numero2, Page and Utilisateur2
                            ' are set to NULL, and quotes in the code are doubled.
                            RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) Select Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, " & NbNeuf + NbOblite & ", " & NbOblite & ", 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'DISPOLISTE', NULL, Utilisateur1, NULL, '" & Qualité.Replace("'", "''") & "' FROM Timbres WHERE Clef = " & ObjetTrié(J)
                            RequeteBddTimbres.ExecuteNonQuery()
                            NbDispo += 1

                        Else

                            Dim Index = ListBox_Dispoliste.Items.IndexOf(TrouIns(J))
                            If Index <> -1 Then

                                ' ListBox_Clés_Dispoliste runs parallel to ListBox_Dispoliste and
                                ' gives the key of the matching row.
                                Dim NewClé = ListBox_Clés_Dispoliste.Items(Index)
                                RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Clef = " & NewClé
                                Dim ReadNBMA As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                                ReadNBMA.Read()
                                ' Example: a stored total of 2, with 1 used, becomes a total of 3
                                ' while the used count stays 1.
                                Dim NbNeufMan = ReadNBMA.GetValue(0) + NbNeuf + NbOblite
                                Dim NbOblitereMan = ReadNBMA.GetValue(1) + NbOblite
                                Dim Qualité As String = ReadNBMA.GetValue(2).ToString

                                If Qualité.Length <= 5 Then Qualité = "XXXXQ0X"
                                ' Digit 6 follows the resulting used count: 0 gives "2", more than
                                ' 0 gives "5", so the example above stores "5".
                                If NbOblitereMan = 0 Then Mid(Qualité, 6, 1) = "2" 'Neuf + Manquant 1
                                If NbOblitereMan > 0 Then Mid(Qualité, 6, 1) = "5" 'Oblitéré + Manquant 1

                                ReadNBMA.Close()

                                RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbNeufMan & ", NbOblitere = " & NbOblitereMan & ", Utilisateur3 = " & "'" & Qualité.Replace("'", "''") & "' WHERE Clef = " & NewClé
                                RequeteBddTimbres.ExecuteNonQuery()

                            End If

                        End If

                    Next J
                    ' A failure anywhere in a year skips this Commit, so only that year's changes
                    ' are lost and the loop moves on to the next year.
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()

                Catch ex As Exception
                    BddTimbres.Close()
                End Try
            End Using
            ' Reopened for every year, because each pass of the Using block disposes the
            ' connection.
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        Next K
        ' Restores the original year selection, last to first, with SelMultiple raised while it
        ' happens.
        Liste_Années.ClearSelected()
        SelMultiple = True
        For K As Integer = SurvolMax To 0 Step -1
            Liste_Années.SelectedIndex = PosAnnées(K)
        Next K
        SelMultiple = False

        ' Bouton_D_Click runs once, after all years are processed.
        Bouton_D_Click(Nothing, Nothing)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same as the mint-copy handler, but with NbNeuf 0 and NbOblite 1. A new row is written with
    ''' NbTbrTotal 1 and NbOblitere 1, and an existing row gains one in both counts.
    ''' </summary>
    Private Sub ToolStripMenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem28.Click

        ' Shows the wait message and cursor until processing ends.
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Cursor = Cursors.WaitCursor

        EntréeRecherche = True

        AlbumsModif = True
        ' No selected year gives SurvolMax -1 and empty arrays, so nothing is written.
        Dim SurvolMax As Object = Liste_Années.SelectedItems.Count - 1
        Dim PosAnnées(SurvolMax) As Integer
        ' The selected positions are saved before the loop clears the selection.
        Liste_Années.SelectedIndices.CopyTo(PosAnnées, 0)
        For K As Integer = 0 To SurvolMax
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            Liste_Années.SelectedIndex = PosAnnées(K)
            ' Keys come from ListBox_Clés_Timbres at the same positions as the Liste_Timbres
            ' texts.
            Dim VerifMax As Object = Liste_Timbres.Items.Count - 1
            Dim ObjetTrié(VerifMax) As Object
            Dim TrouIns(VerifMax) As Object
            Dim TrouPos(VerifMax) As Integer
            Dim VerifMax2 As Object = ListBox_Dispoliste.Items.Count - 1
            Dim NbNeuf As Integer = 0
            ' One used copy and no mint copy are added per stamp.
            Dim NbOblite As Integer = 1

            ' --- Pointer les Rubriques ------
            Liste_Timbres.Items.CopyTo(TrouIns, 0)
            For I As Integer = 0 To VerifMax
                TrouPos(I) = I
            Next I
            For I As Integer = 0 To VerifMax
                ObjetTrié(I) = ListBox_Clés_Timbres.Items(TrouPos(I))
            Next I
            ' --- Pointer les Rubriques ------

            Using BddTimbres
                Try
                    ConnectBddTimbres = BddTimbres.BeginTransaction
                    RequeteBddTimbres.Connection = BddTimbres 'Relation avec la BDD 
                    RequeteBddTimbres.Transaction = ConnectBddTimbres 'Relation avec transaction

                    Dim NbDispo = 0

                    For J As Integer = 0 To VerifMax

                        ' A stamp whose text is not in ListBox_Dispoliste gets a new row;
                        ' otherwise the existing row is incremented.
                        If ListBox_Dispoliste.Items.IndexOf(TrouIns(J)) = -1 Then

                            RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & ObjetTrié(J)
                            RequeteBddTimbres.ExecuteNonQuery()
                            Dim ReadQualite As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                            ReadQualite.Read()
                            Dim Qualité As String = ReadQualite.GetValue(0).ToString

                            ' With NbOblite 1, digit 6 of a new row's code is set to "5".
                            If Qualité.Length <= 5 Then Qualité = "XXXXQ0X"
                            If NbNeuf = 1 Then Mid(Qualité, 6, 1) = "2" 'Neuf + Manquant 1
                            If NbOblite = 1 Then Mid(Qualité, 6, 1) = "5" 'Oblitéré + Manquant 1

                            ' The reader must be closed before the INSERT runs on the same
                            ' connection.
                            ReadQualite.Close()

                            RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, " & NbNeuf + NbOblite & ", " & NbOblite & ", 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'DISPOLISTE', NULL, Utilisateur1, NULL, '" & Qualité.Replace("'", "''") & "' FROM Timbres WHERE Clef = " & ObjetTrié(J)
                            RequeteBddTimbres.ExecuteNonQuery()
                            NbDispo += 1

                        Else

                            Dim Index = ListBox_Dispoliste.Items.IndexOf(TrouIns(J))
                            If Index <> -1 Then

                                Dim NewClé = ListBox_Clés_Dispoliste.Items(Index)
                                RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Clef = " & NewClé
                                Dim ReadNBMA As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                                ReadNBMA.Read()
                                ' Example: a stored total of 1 with 0 used becomes a total of 2
                                ' with 1 used.
                                Dim NbNeufMan = ReadNBMA.GetValue(0) + NbNeuf + NbOblite
                                Dim NbOblitereMan = ReadNBMA.GetValue(1) + NbOblite
                                Dim Qualité As String = ReadNBMA.GetValue(2).ToString

                                If Qualité.Length <= 5 Then Qualité = "XXXXQ0X"
                                ' When the stored used count is 0 or more, the new used count is
                                ' positive and digit 6 becomes "5".
                                If NbOblitereMan = 0 Then Mid(Qualité, 6, 1) = "2" 'Neuf + Manquant 1
                                If NbOblitereMan > 0 Then Mid(Qualité, 6, 1) = "5" 'Oblitéré + Manquant 1

                                ReadNBMA.Close()

                                RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbNeufMan & ", NbOblitere = " & NbOblitereMan & ", Utilisateur3 = " & "'" & Qualité.Replace("'", "''") & "' WHERE Clef = " & NewClé
                                RequeteBddTimbres.ExecuteNonQuery()

                            End If

                        End If

                    Next J
                    ' Commits that year's changes; on failure the catch only closes the
                    ' connection.
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()

                Catch ex As Exception
                    BddTimbres.Close()
                End Try
            End Using
            ' A new connection replaces the one disposed by the Using block.
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        Next K
        ' Reselects the saved years, last to first, with SelMultiple raised while it happens.
        Liste_Années.ClearSelected()
        SelMultiple = True
        For K As Integer = SurvolMax To 0 Step -1
            Liste_Années.SelectedIndex = PosAnnées(K)
        Next K
        SelMultiple = False

        ' Bouton_D_Click runs once, after every year has been handled.
        Bouton_D_Click(Nothing, Nothing)
        Cursor = Cursors.Default
    End Sub

#End Region

End Class
