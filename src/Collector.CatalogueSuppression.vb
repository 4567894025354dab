' Deletes catalogue entries from the Timbres table of the Access database, backs that database
' file up, or empties it. For a deletion, Bouton_Confirmer_Click saves the current list positions,
' passes the selected years or stamps to Confirmer, refreshes with Maj_Catalogue and then
' re-selects a nearby entry. If a country or theme is left with no dated stamps, its remaining
' rows are deleted, it is removed from the download list file, and the album lists are rebuilt.
' Confirmer, the backup and the emptying all close the shared BddTimbres connection and open a new
' one, and later queries rely on it being open again.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses between two deletions: if a year is selected and no stamp is, the selected years are
    ''' deleted; otherwise the selected stamps are deleted. Positions are saved first because
    ''' Maj_Catalogue rebuilds the lists.
    ''' </summary>
    Private Sub Bouton_Confirmer_Click(sender As Object, e As EventArgs) Handles ConfirmerToolStripMenuItem4.Click, ConfirmerToolStripMenuItem5.Click

        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor

        EntréeRecherche = True
        AlbumsModif = True 'Prise en compte des modifications dans l'onglet albums

        'Relevé les informations de positionnement 
        Dim ChoixPaysA, ChoixLotA, ChoixAnnéeA, ChoixTimbreA
        Dim IndexPaysA, IndexLotA, IndexAnnéeA
        'Provenance Onglet A
        ChoixPaysA = Choix_Pays
        ' Takes the index of the previous item, with "-1" turned into 0, so the neighbour before a
        ' deleted entry is selected afterwards. For example, SelectedIndex 4 gives "3", and
        ' SelectedIndex 0 gives "-1", which becomes "0".
        IndexPaysA = (Liste_Pays.SelectedIndex - 1).ToString.Replace("-1", 0)
        ChoixLotA = Choix_Lot
        IndexLotA = (Liste_Lots_Thèmes.SelectedIndex - 1).ToString.Replace("-1", 0)
        IndexAnnéeA = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0)
        ChoixAnnéeA = Choix_Année
        ' Same rule for the stamp list: this is the stamp index to restore when the year is still
        ' present after the deletion.
        ChoixTimbreA = (Liste_Timbres.SelectedIndex - 1).ToString.Replace("-1", 0)
        Dim Index As Integer = Liste_Années.SelectedIndex
        '/////////////////////////////////////////////////////////////////////////////////
        'Enregistrement de la saisie effectuée avant avancement
        '/////////////////////////////////////////////////////////////////////////////////
        '------------------------
        If Not Liste_Années.SelectedIndex = -1 And Liste_Timbres.SelectedIndex = -1 Then

            Dim I As Integer = Liste_Années.SelectedItems.Count - 1
            Dim BufferInt(I) As Integer
            Dim Buffer(I) As Object
            ' Copies the selected indices first, then reads the item at each index so that
            ' Confirmer receives the year values.
            Liste_Années.SelectedIndices.CopyTo(BufferInt, 0)
            For J As Integer = 0 To I
                Buffer(J) = Liste_Années.Items(BufferInt(J))
            Next
            ' With "Années", Confirmer deletes every row of those years for the current country or
            ' lot in one transaction.
            Confirmer(Buffer, Nothing, "Années")
            Bouton = "Confirmer"
            ' Runs after Confirmer so that the list contents and counts tested below reflect the
            ' deleted rows.
            Maj_Catalogue()
            ' When neither countries nor lots remain, the detail combos are cleared because there
            ' is nothing left to describe.
            If Liste_Pays.Items.Count = 0 And Liste_Lots_Thèmes.Items.Count = 0 Then
                ComboBox_Graveur.Items.Clear()
                ComboBox_Dessinateur.Items.Clear()
                ComboBox_Impression.Items.Clear()
                ComboBox_Dentelure.Items.Clear()
                ComboBox_Album.Items.Clear()
                ComboBox_Page.Items.Clear()
            Else
                ' An empty Choix_Lot means the user is browsing by country, so the country list is
                ' the one to restore.
                If Choix_Lot = "" Then
                    If Liste_Pays.Items.Count = 0 Then
                        Bouton = "Premier"
                        Select_Lot()
                    Else
                        ' If the country disappeared (all its years were deleted), the entry at
                        ' the saved previous index is selected instead.
                        If Liste_Pays.Items.IndexOf(ChoixPaysA) = -1 Then
                            Choix_Pays = Liste_Pays.Items(IndexPaysA)
                            Select_Pays()
                            Select_Année()
                        Else
                            Select_Pays()
                            ' The country still exists, so the year before the deleted one is
                            ' selected.
                            Choix_Année = Liste_Années.Items(IndexAnnéeA)
                            Liste_Années.SelectedIndex = IndexAnnéeA
                        End If
                    End If
                Else
                    ' The lot branch mirrors the country branch, using Liste_Lots_Thèmes and
                    ' IndexLotA.
                    If Liste_Lots_Thèmes.Items.Count = 0 Then
                        Bouton = "Premier"
                        Select_Pays()
                    Else
                        If Liste_Lots_Thèmes.Items.IndexOf(ChoixLotA) = -1 Then
                            Choix_Lot = Liste_Lots_Thèmes.Items(IndexLotA)
                            Select_Lot()
                            Select_Année()
                        Else
                            Select_Lot()
                            Choix_Année = Liste_Années.Items(IndexAnnéeA)
                            Liste_Années.SelectedIndex = IndexAnnéeA
                        End If
                    End If
                End If
            End If
            '------------------------
        Else
            '-----------------------
            Dim I As Integer = Liste_Timbres.SelectedItems.Count - 1
            ' Stamp deletion: the stamp numbers shown come from Liste_Timbres, and the database
            ' keys come from ListBox_Clés_Timbres at the same indices.
            Dim BufferInt(I) As Integer
            Dim BufferKey(I) As Object
            Dim BufferValue(I) As Object
            Liste_Timbres.SelectedIndices.CopyTo(BufferInt, 0)
            Liste_Timbres.SelectedItems.CopyTo(BufferValue, 0)
            For J As Integer = 0 To I
                ' The key list is read by position, so it must stay aligned item by item with
                ' Liste_Timbres.
                BufferKey(J) = ListBox_Clés_Timbres.Items(BufferInt(J))
            Next
            ' Each key is deleted, together with any MANCOLISTE or DISPOLISTE row that has the
            ' same number for the current country and year.
            Confirmer(BufferKey, BufferValue, "TimbresCatalogue")
            Bouton = "Confirmer"
            Maj_Catalogue()
            If Liste_Pays.Items.Count = 0 And Liste_Lots_Thèmes.Items.Count = 0 Then

            Else
                If Choix_Lot = "" Then
                    If Liste_Pays.Items.Count = 0 Then
                        Bouton = "Premier"
                        Select_Lot()
                    Else
                        If Liste_Pays.Items.IndexOf(ChoixPaysA) = -1 Then
                            Choix_Pays = Liste_Pays.Items(IndexPaysA)
                            Select_Pays()
                            Select_Année()
                            Select_Timbre()
                        Else
                            Select_Pays()
                            ' CDbl is needed because IndexOf compares by value and type, so the
                            ' saved year matches only if the list holds years as Double. If the
                            ' year is gone, the previous year and its first stamp are selected;
                            ' otherwise the stamp before the deleted one is selected.
                            If Liste_Années.Items.IndexOf(CDbl(ChoixAnnéeA)) = -1 Then
                                Choix_Année = Liste_Années.Items(IndexAnnéeA)
                                Liste_Années.SelectedIndex = IndexAnnéeA
                                Liste_Timbres.SelectedIndex = 0
                            Else
                                Choix_Année = ChoixAnnéeA
                                Select_Année()
                                Liste_Timbres.SelectedIndex = ChoixTimbreA
                            End If
                        End If
                    End If
                Else
                    If Liste_Lots_Thèmes.Items.Count = 0 Then
                        Bouton = "Premier"
                        Select_Pays()
                    Else
                        If Liste_Lots_Thèmes.Items.IndexOf(ChoixLotA) = -1 Then
                            Choix_Lot = Liste_Lots_Thèmes.Items(IndexLotA)
                            Select_Lot()
                            Select_Année()
                            Select_Timbre()
                        Else
                            Select_Lot()
                            If Liste_Années.Items.IndexOf(CDbl(ChoixAnnéeA)) = -1 Then
                                Choix_Année = Liste_Années.Items(IndexAnnéeA)
                                Liste_Années.SelectedIndex = IndexAnnéeA
                                Liste_Timbres.SelectedIndex = 0
                            Else
                                Choix_Année = ChoixAnnéeA
                                Select_Année()
                                Liste_Timbres.SelectedIndex = ChoixTimbreA
                            End If
                        End If
                    End If
                End If
            End If
            '--------------------------
        End If
        '-------------------------Suppression des timbres non valables-----------------------------
        '------------------------------------------------------------------------------------------
        Dim CmdRead As OleDbCommand = BddTimbres.CreateCommand
        ' After the deletion, counts the stamps of the previous country (outside lots) or lot that
        ' have a year above 1800. The lot condition is assigned last, so it wins when both values
        ' are set.
        If ChoixPaysA <> "" And ChoixLotA = "" Then CmdRead.CommandText = "SELECT COUNT(Numero) FROM Timbres WHERE (Pays = " & GetStringSQL(ChoixPaysA) & ") AND (Annee > 1800) AND (Lot IS NULL)"
        If ChoixLotA <> "" Then CmdRead.CommandText = "SELECT COUNT(Numero) FROM Timbres WHERE (Lot = " & GetStringSQL(ChoixLotA) & ") AND (Annee > 1800)"
        ' CommandText stays empty when neither a country nor a lot was chosen, and the clean-up is
        ' then skipped.
        If CmdRead.CommandText <> "" Then
            Dim Chx = CmdRead.ExecuteScalar
            ' When no dated stamp remains, the leftover rows of that country or lot are deleted;
            ' for a country, rows numbered 'ACTIVITE' are kept.
            If Chx = 0 Then
                Dim CmdDelete As OleDbCommand = BddTimbres.CreateCommand
                If ChoixPaysA <> "" And ChoixLotA = "" Then CmdDelete.CommandText = "DELETE FROM Timbres WHERE (Pays = " & GetStringSQL(ChoixPaysA) & ") AND (Lot IS NULL) AND (Numero <> 'ACTIVITE')"
                If ChoixLotA <> "" Then CmdDelete.CommandText = "DELETE FROM Timbres WHERE (Lot = " & GetStringSQL(ChoixLotA) & ")"
                CmdDelete.ExecuteNonQuery()
                ' PaysRésiduel holds the name of the country or lot that has just been emptied.
                Dim PaysRésiduel As Object = ""
                If ChoixPaysA <> "" And ChoixLotA = "" Then PaysRésiduel = ChoixPaysA
                If ChoixLotA <> "" Then PaysRésiduel = ChoixLotA

                ' When the name is no longer in the country list, the lines that mention it are
                ' removed from the download file of the selected collection.
                If Liste_Pays.Items.IndexOf(PaysRésiduel) = -1 Then

                    ' There is one download file per collection, named after the collection's
                    ' index, for example TELECHARGEMENTS-2.txt for index 2.
                    Dim N As String = Dossier_Appli & "\Archives\TELECHARGEMENTS-" & CheckedList_Collections.SelectedIndex & ".txt"
                    If File.Exists(N) Then
                        IniReader = File.OpenText(N)
                        Dim J As Integer = 0
                        Dim Ligne As String() = {""}
                        Dim MyObject As Object
                        MyObject = IniReader.ReadLine
                        ' ReadLine returns Nothing at the end of the file, and VB compares Nothing
                        ' equal to "", so reading stops at end of file or at the first empty line.
                        ' The array grows by one slot per line, which leaves a trailing empty
                        ' slot.
                        Do While MyObject <> ""
                            Ligne(J) = MyObject
                            J += 1
                            ReDim Preserve Ligne(J)
                            MyObject = IniReader.ReadLine
                        Loop
                        IniReader.Close()
                        Dim TelechargementsTxt As StreamWriter
                        For J = 0 To Ligne.Length - 1
                            ' InStr does a substring match against the upper-cased name; the lines
                            ' that match are blanked so the write loop skips them.
                            If InStr(Ligne(J), PaysRésiduel.ToString.ToUpper) <> 0 Then
                                Ligne(J) = ""
                            End If
                        Next
                        ' The file is deleted before writing, so the append-mode StreamWriter
                        ' creates a new UTF-8 file holding only the kept lines.
                        IO.File.Delete(N)
                        TelechargementsTxt = New StreamWriter(N, True, System.Text.Encoding.UTF8)
                        For J = 0 To Ligne.Length - 1
                            If Ligne(J) <> "" Then
                                TelechargementsTxt.WriteLine(Ligne(J))
                            End If
                        Next
                        TelechargementsTxt.Close()
                    End If

                End If

                ' Rebuilds both album list boxes from the refreshed lists, countries first and
                ' then lots, so that the removed entry no longer appears there.
                ListBox_AnnéesAlbum.Items.Clear()
                ListBox_PagesAlbum.Items.Clear()


                ListBox_Pays_Lots.Items.Clear()
                ListBox_PaysAlbum.Items.Clear()

                Dim Nbre As Integer = Liste_Pays.Items.Count

                If Nbre <> 0 Then

                    For Num As Integer = 0 To Nbre - 1
                        ListBox_Pays_Lots.Items.Add(Liste_Pays.Items(Num))
                        ListBox_PaysAlbum.Items.Add(Liste_Pays.Items(Num))
                    Next

                End If

                Nbre = Liste_Lots_Thèmes.Items.Count

                If Nbre <> 0 Then

                    For Num As Integer = 0 To Nbre - 1
                        ListBox_Pays_Lots.Items.Add(Liste_Lots_Thèmes.Items(Num))
                        ListBox_PaysAlbum.Items.Add(Liste_Lots_Thèmes.Items(Num))
                    Next

                End If

                ' The label shows a singular form for one entry, a plural form for several, and no
                ' count when the list is empty.
                If ListBox_Pays_Lots.Items.Count = 1 Then
                    Label53.Text = ListBox_Pays_Lots.Items.Count.ToString & " pays ou thématique"
                Else
                    If ListBox_Pays_Lots.Items.Count > 1 Then
                        Label53.Text = ListBox_Pays_Lots.Items.Count.ToString & " pays et thématiques"
                    Else
                        Label53.Text = "Pays et thématiques"
                    End If
                End If
                If ListBox_PaysAlbum.Items.Count = 1 Then
                    Label59.Text = ListBox_PaysAlbum.Items.Count.ToString & " pays ou thématique"
                Else
                    If ListBox_PaysAlbum.Items.Count > 1 Then
                        Label59.Text = ListBox_PaysAlbum.Items.Count.ToString & " pays et thématiques"
                    Else
                        Label59.Text = "Pays et thématiques"
                    End If
                End If

            End If
        End If

        ' Resets the details only when the catalogue holds neither countries nor lots.
        If Liste_Pays.Items.Count + Liste_Lots_Thèmes.Items.Count = 0 Then Raz_Détails()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs every deletion in one transaction on BddTimbres and commits only after all of them
    ''' succeed. On an exception the connection is closed before the commit and a message is shown.
    ''' Using disposes BddTimbres, so a new open connection is assigned at the end in both cases.
    ''' NumérosConcernées is read at the same index as ClésConcernées and may be Nothing for
    ''' "Années".
    ''' </summary>
    Private Sub Confirmer(ClésConcernées() As Object, NumérosConcernées() As Object, TypeObjects As String)

        Dim Index As Integer = ClésConcernées.Length - 1
        Using BddTimbres
            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                For J As Integer = 0 To Index
                    If TypeObjects = "TimbresCatalogue" Then
                        'Suppression du timbre
                        RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE Clef = " & ClésConcernées(J)
                        RequeteBddTimbres.ExecuteNonQuery()
                        ' When Choix_Pays is empty, the key deletion above runs a second time and
                        ' matches nothing.
                        If Choix_Pays <> "" Then RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Annee = " & Choix_Année & ") AND (Numero = " & GetStringSQL(NumérosConcernées(J)) & ") AND ((Lot = 'MANCOLISTE') OR (Lot = 'DISPOLISTE'))"
                        RequeteBddTimbres.ExecuteNonQuery()
                    End If
                    If TypeObjects = "TimbresMancoliste" Then
                        RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE (Numero = " & GetStringSQL(NumérosConcernées(J)) & ") AND (Lot = 'MANCOLISTE') AND (Pays = " & GetStringSQL(Choix_Pays) & ")"
                        RequeteBddTimbres.ExecuteNonQuery()
                    End If
                    If TypeObjects = "TimbresDispoliste" Then
                        RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE (Numero = " & GetStringSQL(NumérosConcernées(J)) & ") AND (Lot = 'DISPOLISTE') AND (Pays = " & GetStringSQL(Choix_Pays) & ")"
                        RequeteBddTimbres.ExecuteNonQuery()
                    End If
                    If TypeObjects = "Années" Then

                        ' The year is placed into the SQL without quotes and compared as a number
                        ' against Annee.
                        Dim Annee As Object = CStr(ClésConcernées(J))
                        ' For a country, this deletes the catalogue rows (Lot IS NULL) and the
                        ' MANCOLISTE and DISPOLISTE rows of that year. For a lot, it deletes all
                        ' of that lot's rows for the year. The lot statement is assigned second,
                        ' so it applies when both values are set.
                        If Choix_Pays <> "" Then RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Annee = " & Annee & ") AND ((Lot IS NULL) OR (Lot = 'MANCOLISTE') OR (Lot = 'DISPOLISTE'))"
                        If Choix_Lot <> "" Then RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Annee = " & Annee & ")"
                        RequeteBddTimbres.ExecuteNonQuery()

                    End If
                Next
                ' The commit comes before Close, so the deletions are kept; the failure path
                ' closes without committing.
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close()
                MsgBox("La suppression n'a pas pu être effectuée : " & ex.Message, MsgBoxStyle.Exclamation, "Supprimer des timbres")
            End Try
        End Using
        ' Reopens the database through |DataDirectory| so that later calls such as Maj_Catalogue
        ' and the count query have an open connection.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

    End Sub

    ''' <summary>
    ''' Closes the connection so the Jet file can be copied, then copies Fichier_Bdd to
    ''' Archives\Exporter&lt;Ancien_Bdd&gt;.mdb. Trim removes the leading space that Str adds, so
    ''' Ancien_Bdd 3 gives Exporter3.mdb.
    ''' </summary>
    Private Sub Bouton_Sauvegarde_Click(sender As Object, e As EventArgs) Handles Bouton_Sauvegarde.Click

        Try
            TabControl_Bdd.Enabled = False
            BddTimbres.Close()
            If File.Exists(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb") Then File.Delete(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb")
            File.Copy(Fichier_Bdd, Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb", True)
            TextBox_Sauve.Text = "La Base " & Fichier_Bdd & " a été sauvegardée sous Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb avec succès."
            If File.Exists(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb") Then
                ' The restore label shows the archive's last write time, which is the moment of
                ' this copy.
                Label_Restaurer.Text = "Restaurer la dernière archive manuelle Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb du " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.LongDate) & " à " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.ShortTime)
                Dim BddTest As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb")
                BddTest.Open()
                Try
                    Dim Cmd As OleDbCommand = BddTest.CreateCommand
                    ' The Bourse table is dropped from the copy only; any error, such as the table
                    ' being absent, is ignored so the backup still counts as done.
                    Cmd.CommandText = "DROP TABLE Bourse"
                    Cmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try
                BddTest.Close()
            End If
        Catch ex As Exception
            ' Any failure while copying or opening the archive ends up here and is reported in the
            ' text box instead of a message box.
            TextBox_Sauve.Text = "La sauvegarde de la Base " & Fichier_Bdd & " a échoué : " & ex.Message
        End Try

        ' Reopened whether or not the backup succeeded, because the connection was closed at the
        ' start.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        Timer_025.Start()
        TabControl_Bdd.Enabled = True
        ' Emptying is enabled again after a backup attempt; Bouton_Vider_Click disables it and the
        ' backup button.
        Bouton_Vider.Enabled = True

    End Sub

    ''' <summary>
    ''' Empties the database by copying Archives\Vide.mdb over Timbres.mdb in the application
    ''' folder, then refreshes the views. If Vide.mdb is absent, nothing is copied and only the
    ''' connection is reopened.
    ''' </summary>
    Private Sub Bouton_Vider_Click(sender As Object, e As EventArgs) Handles Bouton_Vider.Click

        Bouton_Sauvegarde.Enabled = False
        Bouton_Vider.Enabled = False
        ' The connection is closed only when Fichier_Bdd exists, because the copy below needs the
        ' database file unlocked.
        If File.Exists(Fichier_Bdd) Then BddTimbres.Close()
        If File.Exists(Dossier_Appli & "\Archives\Vide.mdb") Then
            File.Copy(Dossier_Appli & "\Archives\Vide.mdb", Dossier_Appli & "\Timbres.mdb", True)
            TextBox_Sauve.Text = "La Base " & Fichier_Bdd & " a été vidée avec succès."
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
            ' The current download file is kept as a .old copy, replacing any earlier one, and
            ' then removed, because the database it described is now empty.
            Dim N As Object = Dossier_Appli & "\Archives\TELECHARGEMENTS-" & CheckedList_Collections.SelectedIndex & ".txt"
            Dim M As Object = Dossier_Appli & "\Archives\TELECHARGEMENTS-" & CheckedList_Collections.SelectedIndex & ".old"
            If File.Exists(N) Then
                File.Copy(N, M, True)
                File.Delete(N)
            End If

            ' Refreshes from the empty database before the details and albums are cleared.
            Maj_Catalogue()
            Raz_Détails()
            Effacer_Albums()
        Else
            TextBox_Sauve.Text = "La base de données Vide.mdb est ABSENTE. Copie abandonnée."
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        End If
        ' The display reset below runs in both branches, even when no copy took place.
        PictureBox_Timbre.Image = My.Resources.Transparent
        PictureBox_Pochette.Image = My.Resources.Transparent
        PictureBox_Gestion_Catalogue.Image = My.Resources.Transparent
        Label_Résolution.Text = ""
        Label_Pays.Text = "Pays"
        PictureBox_Drapeau1.Visible = False
        Label_Années.Text = "Années"
        Label_Timbres.Text = "Timbres"
        Label_Thématiques.Text = "Thématiques"
        Label_Collec_Manco_Dispo.Text = "0 en Collection"
        ComboBox_Pays.Text = ""

        ComboBox_Lots.Text = ""
        ComboBox_Page.Items.Clear()
        ComboBox_Graveur.Items.Clear()
        ComboBox_Dessinateur.Items.Clear()
        ComboBox_Impression.Items.Clear()
        ComboBox_Dentelure.Items.Clear()
        ComboBox_Album.Items.Clear()
        ComboBox_Album2.Items.Clear()
        ComboBox_Album2.Enabled = False
        DataGrid_Listes.Rows.Clear()
        TextBox_Résultat.Text = ""
        ComboBox_Filtrer_Recherche.SelectedIndex = 0
        ComboBox_Filtrer_Recherche.Enabled = False
        ListBox_Pays_Lots.Items.Clear()
        ListBox_Années.Items.Clear()
        ListBox_Recherches.ClearSelected()
        TextBox_Numero_Timbre.Text = ""
        TextBox_Année.Text = ""
        Attente_Secondes(0.2)
        Timer_025.Start()

        Bouton_Préface.Enabled = False

        Bouton_Restaurer.Focus()
        ' The same flags as in Bouton_Confirmer_Click are set here, plus GridMofif, before
        ' Ecrire_Ini is called.
        EntréeRecherche = True
        AlbumsModif = True
        GridMofif = True
        Ecrire_Ini()

    End Sub

End Class
