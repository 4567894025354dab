' Sets which context-menu items are enabled from the current selections: a stamp, a year, an entry
' in the collection, mancoliste or dispoliste list, and the chosen lot, where the lots
' "DISPOLISTE" and "MANCOLISTE" get their own item sets. Two routines write to the Timbres
' database through the shared BddTimbres connection, the RequeteBddTimbres command and the
' ConnectBddTimbres transaction. Album_Par_Année stores an album name for each selected year.
' Ajout_Timbre_Dispoliste adds copies of the selected stamps to the DISPOLISTE lot or raises the
' counts of rows already there. Each write runs inside Using BddTimbres, which disposes the
' connection, so the routine then opens a new one and later code still finds BddTimbres open.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO


Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The blocks run in sequence, so the last block whose test passes decides an item's state. The
    ''' first block sets defaults for a selected stamp, and each lot block then overrides them. With
    ''' no stamp selected the whole menu is disabled, but the lot blocks still set the item states
    ''' underneath.
    ''' </summary>
    Private Sub Menu_Catalogue_Timbre_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Menu_Catalogue_Timbre.Opening
        ' Always True here, so ToolStripMenuItem17 depends only on the photo files existing.
        Dim SelDemandée As Boolean = True

        If Liste_Timbres.SelectedItems.Count <> 0 Then
            ' With no lot selected this item is turned off. Every lot block below turns it back on
            ' when a lot is selected.
            If Liste_Lots_Thèmes.SelectedItems.Count = 0 Then
                VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem.Enabled = False
            End If
            Menu_Catalogue_Timbre.Enabled = True
            SupprimerToolStripMenuItem1.Enabled = True
            ' Enabled when either the photo file or its "-D" variant exists. The variant
            ' lowercases the whole path before replacing the extension, so "Img\A.JPG" becomes
            ' "img\a-D.jpg".
            ToolStripMenuItem17.Enabled = SelDemandée And (File.Exists(Fichier_Photo) Or File.Exists(Fichier_Photo.ToLower.Replace(".jpg", "-D.jpg")))
            ' Both items always follow the state of ToolStripMenuItem17.
            If ToolStripMenuItem17.Enabled = True Then
                AnnulerToolStripMenuItem3.Enabled = True
                ConfirmerToolStripMenuItem3.Enabled = True
            Else
                AnnulerToolStripMenuItem3.Enabled = False
                ConfirmerToolStripMenuItem3.Enabled = False
            End If
            ToolStripMenu_Neuf.Enabled = True
            ToolStripMenu_Oblitéré.Enabled = True
            ToolStripMenu_AjoutNeuf.Enabled = True
            ToolStripMenu_AjoutOblitéré.Enabled = True
            SupprimerDeLaCollectionToolStripMenuItem.Enabled = True
            ToolStripMenuItem18.Enabled = True
            ToolStripMenuItem26.Enabled = True
            ToolStripMenuItem9.Enabled = True
            Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.Enabled = True
            Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1.Enabled = True
            ToolStripMenuItem24.Enabled = True
        Else
            Menu_Catalogue_Timbre.Enabled = False
        End If
        ' In the dispoliste, removal, mint/used marking and collection items are off; only the
        ' dispoliste add items and ToolStripMenuItem24 stay on.
        If Liste_Lots_Thèmes.SelectedItem = "DISPOLISTE" Then
            VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem.Enabled = True
            SupprimerToolStripMenuItem1.Enabled = False
            ToolStripMenu_Neuf.Enabled = False
            ToolStripMenu_Oblitéré.Enabled = False
            ToolStripMenu_AjoutNeuf.Enabled = False
            ToolStripMenu_AjoutOblitéré.Enabled = False
            SupprimerDeLaCollectionToolStripMenuItem.Enabled = False
            ToolStripMenuItem18.Enabled = False
            ToolStripMenuItem26.Enabled = False
            ToolStripMenuItem9.Enabled = False
            Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.Enabled = True
            Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1.Enabled = True
            ToolStripMenuItem24.Enabled = True
        End If
        ' In the mancoliste, the removal and dispoliste items are off, and ToolStripMenuItem18, 26
        ' and 9 are on.
        If Liste_Lots_Thèmes.SelectedItem = "MANCOLISTE" Then
            VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem.Enabled = True
            SupprimerToolStripMenuItem1.Enabled = False
            ToolStripMenu_Neuf.Enabled = False
            ToolStripMenu_Oblitéré.Enabled = False
            ToolStripMenu_AjoutNeuf.Enabled = False
            ToolStripMenu_AjoutOblitéré.Enabled = False
            SupprimerDeLaCollectionToolStripMenuItem.Enabled = False
            ToolStripMenuItem18.Enabled = True
            ToolStripMenuItem26.Enabled = True
            ToolStripMenuItem9.Enabled = True
            Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.Enabled = False
            Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1.Enabled = False
            ToolStripMenuItem24.Enabled = False
        End If
        ' Any other selected lot restores the collection items and turns off both the
        ' mancoliste-only and dispoliste-only sets.
        If Liste_Lots_Thèmes.SelectedItems.Count > 0 And Liste_Lots_Thèmes.SelectedItem <> "MANCOLISTE" And Liste_Lots_Thèmes.SelectedItem <> "DISPOLISTE" Then
            VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem.Enabled = True
            SupprimerToolStripMenuItem1.Enabled = True
            ToolStripMenu_Neuf.Enabled = True
            ToolStripMenu_Oblitéré.Enabled = True
            ToolStripMenu_AjoutNeuf.Enabled = True
            ToolStripMenu_AjoutOblitéré.Enabled = True
            SupprimerDeLaCollectionToolStripMenuItem.Enabled = True
            ToolStripMenuItem18.Enabled = False
            ToolStripMenuItem26.Enabled = False
            ToolStripMenuItem9.Enabled = False
            Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.Enabled = False
            Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1.Enabled = False
            ToolStripMenuItem24.Enabled = False
        End If
    End Sub

    Private Sub Menu_Collection_Timbre_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Menu_Collection_Timbre.Opening
        ' The list in use is the one whose BackColor equals its colour constant. The lists are
        ' tested in the order collection, mancoliste, dispoliste, and the first one that also has
        ' a selection wins.
        If Me.Liste_Timbres2.BackColor = Color_Collection And Liste_Timbres2.SelectedItems.Count <> 0 Then
            EnleverUnTimbreNeufNToolStripMenuItem.Enabled = True
            SoustraireUnTimbreOblitéréOblToolStripMenuItem.Enabled = True
            Menu_Collection_Timbre.Enabled = True
            ' ToolStripMenuItem43 is enabled only when a lot is also selected.
            If Liste_Lots_Thèmes.SelectedItems.Count = 0 Then
                ToolStripMenuItem43.Enabled = False
            Else
                ToolStripMenuItem43.Enabled = True
            End If
        Else
            If Me.ListBox_Mancoliste.BackColor = Color_Mancoliste And ListBox_Mancoliste.SelectedItems.Count <> 0 Then
                EnleverUnTimbreNeufNToolStripMenuItem.Enabled = True
                SoustraireUnTimbreOblitéréOblToolStripMenuItem.Enabled = True
                Menu_Collection_Timbre.Enabled = True
                If Liste_Lots_Thèmes.SelectedItems.Count = 0 Then
                    ToolStripMenuItem43.Enabled = False
                Else
                    ToolStripMenuItem43.Enabled = True
                End If
            Else
                If Me.ListBox_Dispoliste.BackColor = Color_Dispoliste And ListBox_Dispoliste.SelectedItems.Count <> 0 Then
                    EnleverUnTimbreNeufNToolStripMenuItem.Enabled = True
                    SoustraireUnTimbreOblitéréOblToolStripMenuItem.Enabled = True
                    Menu_Collection_Timbre.Enabled = True
                    If Liste_Lots_Thèmes.SelectedItems.Count = 0 Then
                        ToolStripMenuItem43.Enabled = False
                    Else
                        ToolStripMenuItem43.Enabled = True
                    End If
                Else
                    ' No list qualifies, so the whole menu is disabled. The two remove items keep
                    ' whatever state they had before.
                    Menu_Collection_Timbre.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub AnnéeComplèteToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs)
        ' ToolStripMenuItem21 is allowed only outside the two special lots, and then only when
        ' Catal_Collec is 0.
        If Liste_Lots_Thèmes.SelectedItem = "DISPOLISTE" Or Liste_Lots_Thèmes.SelectedItem = "MANCOLISTE" Then
            ToolStripMenuItem21.Enabled = False
        Else
            If Catal_Collec = 0 Then
                ToolStripMenuItem21.Enabled = True
            Else
                ToolStripMenuItem21.Enabled = False
            End If
        End If
        ' Nothing in this method enables ToolStripMenu_Manquant2, so it keeps its earlier state
        ' when another lot is chosen.
        If Choix_Lot = "DISPOLISTE" Then
            ToolStripMenu_Manquant2.Enabled = False
        End If
    End Sub
    Private Sub Album_Par_Année()
        Dim i As Object
        Dim TabAnnée() As String

        ' Champ(11) holds the album name as an SQL literal taken from the combo text. That text
        ' can be the placeholder set by Menu_Catalogue_Année_Opening.
        Champ(11) = GetStringSQL(ComboBox_Album.Text)


        ' The array is sized Count+1 and used from index 1. The selected indices are saved before
        ' the loop because each pass clears the selection. With years 2 and 5 selected,
        ' TabAnnée(1)=2 and TabAnnée(2)=5.
        ReDim TabAnnée(Liste_Années.SelectedItems.Count)
        For i = 1 To Liste_Années.SelectedItems.Count
            TabAnnée(i) = Liste_Années.SelectedIndices(i - 1)
        Next

        ' VB evaluates the For upper bound once, so clearing the selection inside the loop does
        ' not shorten it.
        For i = 1 To Liste_Années.SelectedItems.Count
            ' The flag is True only while the selection is being cleared.
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            ' Selects one year at a time. The UPDATE below reads Choix_Année after this selection.
            Liste_Années.SelectedIndex = TabAnnée(i)

            Using BddTimbres
                Try
                    ConnectBddTimbres = BddTimbres.BeginTransaction
                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres

                    ' In country mode, only stamps with no lot (Lot IS NULL) for that country and
                    ' year are updated.
                    If Choix_Pays <> "" Then RequeteBddTimbres.CommandText = "UPDATE Timbres SET Utilisateur2 = " & Champ(11) & " WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Annee = " & Choix_Année & ") AND (Lot IS NULL)"

                    ' When a lot is chosen, this command replaces the country one, so the lot
                    ' takes precedence if both are set.
                    If Choix_Lot <> "" Then RequeteBddTimbres.CommandText = "UPDATE Timbres SET Utilisateur2 = " & Champ(11) & " WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Annee = " & Choix_Année & ")"

                    RequeteBddTimbres.ExecuteNonQuery()

                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()
                Catch ex As Exception
                    BddTimbres.Close()
                End Try
            End Using

            ' The Using block has disposed BddTimbres, so each pass needs a new open connection
            ' before the next year.
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()

        Next i
    End Sub
    Private Sub ClasserDansAlbumToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        Album_Par_Année()
    End Sub
    Private Sub Menu_Catalogue_Année_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Menu_Catalogue_Année.Opening

        ' The year menu is offered only when a year is selected and no stamp is, so it and the
        ' stamp menu do not apply together.
        If Liste_Années.SelectedIndex <> -1 And Liste_Timbres.SelectedIndex = -1 Then
            Menu_Catalogue_Année.Enabled = True
            SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem.Enabled = True
            ToolStripMenu_AnnéeNeuf.Enabled = True
            ToolStripMenuItem6.Enabled = True '' DUPLIQUER NEUFS
            ToolStripMenuItem20.Enabled = True '' Déplacer NEUFS
            ToolStripMenuItem7.Enabled = True '' DUPLIQUER MANQUANTS
            ToolStripMenuItem21.Enabled = True '' Déplacer MANQUANTS
            DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.Enabled = True '' Déplacer VERS DISPO NEUFS
            DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem.Enabled = True '' Déplacer VERS DISPO OBLITERES
            ToolStripMenu_AnnéeOblitéré.Enabled = True

            MarquerLesImagesCommepersonnellesToolStripMenuItem.Enabled = True


            ' These items move or copy stamps toward the collection, mancoliste or dispoliste.
            ' They start off here and only the lot blocks below turn them on.
            ToolStripMenuItem32.Enabled = False '' Déplacer VERS COLLEC 
            ToolStripMenuItem33.Enabled = False '' Dupliquer VERS COLLEC
            ToolStripMenuItem11.Enabled = False '' Dupliquer VERS MANCO
            AjouterUnNeufNEnDispolisteToolStripMenuItem.Enabled = False '' Dupliquer VERS DISPO
            ToolStripMenuItem28.Enabled = False '' Déplacer VERS DISPO NEUFS et MANQUANTS
            ToolStripMenuItem29.Enabled = False '' Déplacer VERS DISPO OBLITERES et MANQUANTS
        Else
            Menu_Catalogue_Année.Enabled = False
        End If

        ' Dispoliste: only the three dispoliste transfer items are enabled.
        If Liste_Lots_Thèmes.SelectedItem = "DISPOLISTE" Then

            SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem.Enabled = False
            ToolStripMenu_AnnéeNeuf.Enabled = False
            ToolStripMenuItem6.Enabled = False
            ToolStripMenuItem20.Enabled = False
            ToolStripMenuItem7.Enabled = False
            ToolStripMenuItem21.Enabled = False
            DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.Enabled = False
            DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem.Enabled = False
            ToolStripMenu_AnnéeOblitéré.Enabled = False

            MarquerLesImagesCommepersonnellesToolStripMenuItem.Enabled = False


            ToolStripMenuItem32.Enabled = False
            ToolStripMenuItem33.Enabled = False
            ToolStripMenuItem11.Enabled = False
            AjouterUnNeufNEnDispolisteToolStripMenuItem.Enabled = True
            ToolStripMenuItem28.Enabled = True
            ToolStripMenuItem29.Enabled = True
        End If

        ' Mancoliste: only the items moving or copying to the collection or mancoliste are
        ' enabled, and the dispoliste transfers are off.
        If Liste_Lots_Thèmes.SelectedItem = "MANCOLISTE" Then

            SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem.Enabled = False
            ToolStripMenu_AnnéeNeuf.Enabled = False
            ToolStripMenuItem6.Enabled = False
            ToolStripMenuItem20.Enabled = False
            ToolStripMenuItem7.Enabled = False
            ToolStripMenuItem21.Enabled = False
            ToolStripMenu_AnnéeOblitéré.Enabled = False

            MarquerLesImagesCommepersonnellesToolStripMenuItem.Enabled = False

            ToolStripMenuItem32.Enabled = True '' Déplacer VERS COLLEC --> ANNEE COMPLETE
            ToolStripMenuItem33.Enabled = True '' Dupliquer VERS COLLEC --> ANNEE COMPLETE
            ToolStripMenuItem11.Enabled = True '' Dupliquer VERS MANCO
            AjouterUnNeufNEnDispolisteToolStripMenuItem.Enabled = False
            DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.Enabled = False
            DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem.Enabled = False
            ToolStripMenuItem28.Enabled = False
            ToolStripMenuItem29.Enabled = False
        End If

        ' Ordinary lot: deletion, mint/used and the duplicate item ToolStripMenuItem6 stay on.
        ' Moving, missing-stamp and special-lot items are off.
        If Liste_Lots_Thèmes.SelectedItems.Count > 0 And Liste_Lots_Thèmes.SelectedItem <> "MANCOLISTE" And Liste_Lots_Thèmes.SelectedItem <> "DISPOLISTE" Then

            SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem.Enabled = True
            ToolStripMenu_AnnéeNeuf.Enabled = True
            ToolStripMenuItem6.Enabled = True
            ToolStripMenuItem20.Enabled = False
            ToolStripMenuItem7.Enabled = False
            ToolStripMenuItem21.Enabled = False
            ToolStripMenu_AnnéeOblitéré.Enabled = True

            MarquerLesImagesCommepersonnellesToolStripMenuItem.Enabled = False

            ToolStripMenuItem32.Enabled = False '' Déplacer VERS COLLEC --> ANNEE COMPLETE
            ToolStripMenuItem33.Enabled = False '' Dupliquer VERS COLLEC --> ANNEE COMPLETE
            ToolStripMenuItem11.Enabled = False '' Dupliquer VERS MANCO
            AjouterUnNeufNEnDispolisteToolStripMenuItem.Enabled = False
            DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.Enabled = False
            DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem.Enabled = False
            ToolStripMenuItem28.Enabled = False
            ToolStripMenuItem29.Enabled = False
        End If

        ' Applied last, so an empty year list disables the menu whatever the lot blocks set.
        If Liste_Années.Items.Count = 0 Then
            Menu_Catalogue_Année.Enabled = False
        End If

        ' An empty album box gets this placeholder. Album_Par_Année would store it as the album
        ' name unless the user types one.
        If ComboBox_Album.Text = "" Then ComboBox_Album.Text = "A saisir au clavier"


    End Sub
    'CLICK DROIT ---------------------------------------------------------------------------------

    Private Sub Ajout_Timbre_Dispoliste(NbNeuf As Integer, NbOblit As Integer)
        ' Adds NbNeuf mint and NbOblit used copies of each selected stamp to the DISPOLISTE lot. A
        ' new DISPOLISTE row is inserted, or an existing one with the same number and year gets
        ' higher counts. All rows are written in one transaction, then the lists are refreshed and
        ' the selection is restored.
        Dim Description As String
        Dim Indice() As Object
        Dim IndiceListBox() As Object
        Dim NumerosTimbres() As Object
        Dim TabIndices() As Integer
        Dim ClefDispoliste As Integer

        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor

        ' NbSélection is the last index (Count-1), and every per-stamp array is sized to it.
        Dim NbSélection As Object = Liste_Timbres.SelectedItems.Count - 1
        ReDim Indice(NbSélection)
        ReDim NumerosTimbres(Liste_Timbres.SelectedItems.Count - 1)
        ReDim TabIndices(NbSélection)
        Dim PaysTemp As String = Choix_Pays
        Dim AnnéeTemp As String = Choix_Année

        ' The selected numbers and list positions are copied because the selection is rebuilt at
        ' the end.
        Liste_Timbres.SelectedItems.CopyTo(NumerosTimbres, 0)
        Liste_Timbres.SelectedIndices.CopyTo(TabIndices, 0)

        For i As Integer = 0 To NbSélection

            ' The key lists are read at the same position as Liste_Timbres. The key list used
            ' depends on whether a country is chosen.
            If PaysTemp <> "" Then
                Indice(i) = ListBox_Clés_Timbres.Items(TabIndices(i))
            Else
                Indice(i) = ListBox_Clés_Dispoliste.Items(TabIndices(i))
            End If

        Next i

        Using BddTimbres
            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres

                Description = ""

                For i As Integer = 0 To NbSélection
                    If PaysTemp <> "" Then
                        ' Looks for an existing DISPOLISTE row with the same number and year, also
                        ' matched on country in country mode. Only the first row's Clef is kept.
                        RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Pays = " & GetStringSQL(PaysTemp) & ") AND (Annee = " & AnnéeTemp & ") AND (Lot = 'DISPOLISTE') AND (Numero = " & GetStringSQL(NumerosTimbres(i)) & ")"
                    Else
                        RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Annee = " & AnnéeTemp & ") AND (Lot = 'DISPOLISTE') AND (Numero = " & GetStringSQL(NumerosTimbres(i)) & ")"
                    End If
                    Dim RésultatRequeteNum As OleDbDataReader = RequeteBddTimbres.ExecuteReader()
                    Dim DoublonDispoliste As Boolean = False
                    RésultatRequeteNum.Read()
                    If RésultatRequeteNum.HasRows Then
                        DoublonDispoliste = True
                        ClefDispoliste = RésultatRequeteNum.GetValue(0)
                    End If
                    RésultatRequeteNum.Close()


                    If DoublonDispoliste = False Then

                        RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & Indice(i)
                        RequeteBddTimbres.ExecuteNonQuery()

                        RésultatRequeteNum = RequeteBddTimbres.ExecuteReader()
                        RésultatRequeteNum.Read()
                        Description = RésultatRequeteNum.GetValue(0).ToString

                        ' Descriptions of 5 characters or fewer are replaced by a 7-character
                        ' default, and the 6th character is then set. With NbOblit=1, "XXXXQ0X"
                        ' becomes "XXXXQ5X". If both counts are 1, the "5" wins because it is
                        ' written last.
                        If Description.Length <= 5 Then Description = "XXXXQ0X"
                        If NbNeuf = 1 Then Mid(Description, 6, 1) = "2"
                        If NbOblit = 1 Then Mid(Description, 6, 1) = "5"
                        RésultatRequeteNum.Close()

                        ' The new row copies the source row's columns, sets
                        ' NbTbrTotal=NbNeuf+NbOblit and NbOblitere=NbOblit, and sets Valeur to 0.
                        ' Numero2, Page and Utilisateur2 are NULL. For example, NbNeuf=1 and
                        ' NbOblit=0 give a total of 1 and 0 used.
                        RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) " &
                                            "SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, " & NbNeuf + NbOblit & ", " & NbOblit & ", 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'DISPOLISTE', NULL, Utilisateur1, NULL, '" & Description.Replace("'", "''") & "' FROM Timbres WHERE Clef = " & Indice(i)
                        RequeteBddTimbres.ExecuteNonQuery()
                    Else
                        If DoublonDispoliste = True Then
                            RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Clef = " & ClefDispoliste
                            Dim RésultatRequêteDoub As OleDbDataReader = RequeteBddTimbres.ExecuteReader()

                            RésultatRequêteDoub.Read()
                            ' NbNeufDispo is the new overall total, since both added counts go
                            ' into it. A row holding 2 copies with 1 used, plus one used copy,
                            ' becomes 3 total and 2 used.
                            Dim NbNeufDispo = RésultatRequêteDoub.GetValue(0) + NbNeuf + NbOblit
                            Dim NbOblitDispo = RésultatRequêteDoub.GetValue(1) + NbOblit
                            Description = RésultatRequêteDoub.GetValue(2).ToString
                            If Description.Length <= 5 Then Description = "XXXXQ0X"
                            ' The 6th character is "2" when the row has no used copies and "5"
                            ' when it has any.
                            If NbOblitDispo = 0 Then Mid(Description, 6, 1) = "2"
                            If NbOblitDispo > 0 Then Mid(Description, 6, 1) = "5"
                            RésultatRequêteDoub.Close()

                            ' Single quotes are doubled so the description is a valid SQL string
                            ' literal.
                            RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbNeufDispo & ", NbOblitere = " & NbOblitDispo & ", Utilisateur3 = '" & Description.Replace("'", "''") & "' WHERE Clef = " & ClefDispoliste
                            RequeteBddTimbres.ExecuteNonQuery()

                        End If
                    End If
                Next i

                ' One commit covers every selected stamp. An exception anywhere in the loop skips
                ' it, so none of the batch is committed.
                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch ex As Exception
                BddTimbres.Close()
                MsgBox("L'ajout à la Dispoliste n'a pas pu être enregistré." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Erreur d'enregistrement")
            End Try
        End Using

        ' The Using block has disposed BddTimbres, so a new connection is opened for the code that
        ' follows.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        ' When the lot list has no "DISPOLISTE" entry yet, Maj_Thématiques is called to refresh
        ' it.
        If Liste_Lots_Thèmes.Items.IndexOf("DISPOLISTE") = -1 Then Maj_Thématiques()

        ' The event handlers are called directly with Nothing arguments to reload the year data
        ' and the stamp list after the write.
        Liste_Années_SelectedIndexChanged(Nothing, Nothing)
        Bouton_D_Click(Nothing, Nothing)

        ' Each stamp is selected again by finding its key in ListBox_Clés_Timbres, going from the
        ' last to the first. SelMultiple is True only during this loop.
        SelMultiple = True
        For i As Integer = NbSélection To 0 Step -1
            Liste_Timbres.SelectedIndex = ListBox_Clés_Timbres.Items.IndexOf(Indice(i))
        Next i
        SelMultiple = False
        ' After the selection is restored, the selection handler runs once for the whole set.
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)

        Me.Cursor = Cursors.Default
    End Sub

End Class
