' Event handlers of the Collector form that work on the stamp database and on several list, tab
' and image controls. Two menu actions move each selected year's spare used or mint copies into
' rows whose Lot is 'DISPOLISTE' in the Timbres table, with one transaction per year. An export
' button copies the rows whose Numero is ACTIVITE into a new Access file. These database handlers
' close or dispose the shared BddTimbres connection, then recreate and reopen it with the same
' connection string, and they wrap changes to list selections in flags such as SelMultipleAnnées
' and SelMultiple. The other handlers adjust widths, check the image size input, resize the image
' and toggle the perforation view.
Option Explicit On
Option Infer On

Imports System.IO
Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects, in the country, year and stamp lists, the entries typed in the country, year and
    ''' number boxes. Any exception ends the handler silently, so a year text that CDbl cannot
    ''' convert stops it before any list changes, though Index_Pays has already been updated by
    ''' then.
    ''' </summary>
    Private Sub VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem.Click, ToolStripMenuItem43.Click
        Try
            Index_Pays = Liste_Pays.Items.IndexOf(ComboBox_Pays.Text)
            Dim NumeroTimbre As String = TextBox_Numero_Timbre.Text
            Dim Annee As Double = CDbl(TextBox_Année.Text)
            If Index_Pays = -1 Then Exit Sub

            Liste_Pays.SelectedIndex = Index_Pays

            ' IndexOf compares the boxed Double with each item, so the year is found only if the
            ' list holds equal Double items; otherwise it returns -1, and setting SelectedIndex to
            ' -1 clears the selection.
            Liste_Années.SelectedIndex = Liste_Années.Items.IndexOf(Annee)

            Liste_Timbres.SelectedIndex = Liste_Timbres.Items.IndexOf(NumeroTimbre)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For every stamp of each selected year with more than one copy, all used copies but one move
    ''' to its DISPOLISTE row. That row is created by copying the stamp's row when its displayed
    ''' item is not in ListBox_Dispoliste, and increased otherwise. Example: NbTbrTotal 5 and
    ''' NbOblitere 3 move 2; the stamp row becomes 3 total and 1 used, and the dispoliste row gets 2
    ''' and 2, or gains 2 in both counts. With NbOblitere 0 or 1 nothing moves.
    ''' </summary>
    Private Sub DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem.Click
        ' Déplace le nombre de timbres oblitérés vers la dispoliste à partir du 2ème exemplaire
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True : AlbumsModif = True
        ' Count - 1 is the upper bound of AnnéeIndex; with no year selected it is -1, the array is
        ' empty and the year loop does not run.
        Dim NbAnnées As Object = Liste_Années.SelectedItems.Count - 1
        Dim AnnéeIndex(NbAnnées) As Integer
        ' The indices are copied first because each pass clears and resets the selection, which
        ' changes SelectedIndices.
        Liste_Années.SelectedIndices.CopyTo(AnnéeIndex, 0)
        For j As Integer = 0 To NbAnnées
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            Liste_Années.SelectedIndex = AnnéeIndex(j)

            Dim nbAlEn As Object = Liste_Timbres2.Items.Count - 1
            Dim TimbresEn(nbAlEn) As Object
            Dim IndexEn(nbAlEn) As Object
            Dim AlIndex(nbAlEn) As Integer
            Dim nbAlLa As Object = ListBox_Dispoliste.Items.Count - 1
            Dim IndexLa(nbAlLa) As Object
            Dim AlIndexLa(nbAlLa) As Integer
            ' IndexEn holds the displayed items of Liste_Timbres2, and TimbresEn holds the keys at
            ' the same positions in ListBox_Clés_Collection; IndexLa pairs ListBox_Clés_Dispoliste
            ' keys with ListBox_Dispoliste positions in the same way. The pairing relies on each
            ' list sharing the order of its key list.
            Liste_Timbres2.Items.CopyTo(IndexEn, 0)
            For i As Integer = 0 To nbAlEn
                AlIndex(i) = i
            Next
            For i As Integer = 0 To nbAlLa
                AlIndexLa(i) = i
            Next
            For i As Integer = 0 To nbAlEn
                TimbresEn(i) = ListBox_Clés_Collection.Items(AlIndex(i))
            Next
            For i As Integer = 0 To nbAlLa
                IndexLa(i) = ListBox_Clés_Dispoliste.Items(AlIndexLa(i))
            Next

            ' End Using disposes the connection BddTimbres refers to, whether the year commits or
            ' fails, which is why a new connection is created after each year.
            Using BddTimbres
                Try
                    ConnectBddTimbres = BddTimbres.BeginTransaction()

                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres
                    For i As Integer = 0 To nbAlEn
                        RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = " & TimbresEn(i)
                        Dim RowBdd As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                        ' The result of Read is not checked: a key with no row makes GetValue
                        ' throw, and the catch then drops the whole year's pending changes.
                        RowBdd.Read()
                        Dim NbMB As Integer = RowBdd.GetValue(0)
                        Dim NbOblitere As Integer = RowBdd.GetValue(1)
                        RowBdd.Close()
                        Dim NbOblRécup As Integer = 0
                        Dim NbOblRécup2 As Integer = 0
                        Dim NbTotalRécup As Integer = 0
                        Dim NbTotalTotal As Integer
                        Dim NbOblTotal As Integer
                        ' Stamps with fewer than two copies are skipped. NbOblRécup keeps the
                        ' unclamped NbOblitere - 1, so a value of -1 or 0 blocks both the insert
                        ' and the dispoliste update.
                        If NbMB > 1 Then
                            NbTotalRécup = NbOblitere - 1
                            NbOblRécup = NbTotalRécup
                            If NbTotalRécup < 0 Then NbTotalRécup = 0
                            ' The position of the displayed item in ListBox_Dispoliste is also its
                            ' index into IndexLa, which gives the key of the matching dispoliste
                            ' row. If the item is present but nothing is to move, neither branch
                            ' writes.
                            If ListBox_Dispoliste.Items.IndexOf(IndexEn(i)) = -1 And NbOblRécup > 0 Then
                                ' Timbre oblitéré ou non absent de la dispoliste : on l'ajoute
                                RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, " & NbOblRécup & ", " & NbTotalRécup & ", 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'DISPOLISTE', NULL, Utilisateur1, NULL, Utilisateur3 FROM Timbres WHERE Clef = " & TimbresEn(i)
                                RequeteBddTimbres.ExecuteNonQuery()
                            Else
                                ' Timbre neuf ou non dans la dispoliste &  S'il y a plus d'1 timbre oblitéré : on actualise la dispoliste
                                If NbOblRécup > 0 Then
                                    RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = " & IndexLa(ListBox_Dispoliste.Items.IndexOf(IndexEn(i)))
                                    RowBdd = RequeteBddTimbres.ExecuteReader
                                    RowBdd.Read()
                                    NbTotalTotal = RowBdd.GetValue(0) + NbTotalRécup
                                    NbOblTotal = RowBdd.GetValue(1) + NbTotalRécup  ' L'ajout de NbOblRécup provoque une erreur de calcul
                                    RowBdd.Close()
                                    RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbTotalTotal & ", NbOblitere = " & NbOblTotal & " WHERE Clef = " & IndexLa(ListBox_Dispoliste.Items.IndexOf(IndexEn(i)))
                                    RequeteBddTimbres.ExecuteNonQuery()
                                End If
                            End If
                            ' Met à jour le nombre de total de timbres NEUFS + OBLITEREs de cette année. 
                            RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbMB - NbTotalRécup & ", NbOblitere = " & NbOblitere - NbTotalRécup & " WHERE Clef = " & TimbresEn(i)
                            RequeteBddTimbres.ExecuteNonQuery()
                        End If
                    Next
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()
                Catch ex As Exception
                    ' Closing with the transaction pending cancels this year's changes.
                    BddTimbres.Close()
                End Try
            End Using
            ' The next year's Using block needs an open connection, so a fresh one is opened on
            ' the same database.
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        Next

        If Liste_Lots_Thèmes.Items.IndexOf("DISPOLISTE") = -1 Then Maj_Thématiques()
        Liste_Années.ClearSelected()
        SelMultiple = True
        ' Reselecting the saved indices from last to first, with SelMultiple set, rebuilds the
        ' user's multi-year selection.
        For j As Integer = NbAnnées To 0 Step -1
            Liste_Années.SelectedIndex = AnnéeIndex(j)
        Next
        SelMultiple = False

        Bouton_D_Click(Nothing, Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TabControl_Fiche_Click(sender As Object, e As EventArgs) Handles TabControl_Fiche.Click
        ' Sert à contourner le problème de la sélection de plusieurs items dans le TabControl pour obtenir toutes les vignettes sélectionnées de suite.
        My.Computer.Keyboard.SendKeys("{TAB}")

        ' On any tab but the first, the tab control and the info group get fixed widths of 615 and
        ' 614. On the first tab they stretch to the form width minus 26 minus the tab control's
        ' left position, and the group stays 1 pixel narrower.
        If TabControl_Fiche.SelectedIndex <> 0 Then TabControl_Fiche.Width = 615 : GroupBox_Info.Width = 614 Else TabControl_Fiche.Width = Me.Size.Width - 26 - TabControl_Fiche.Location.X : GroupBox_Info.Width = TabControl_Fiche.Width - 1
    End Sub

    Private Sub ListBox_Pays_Lots_MouseEnter(sender As Object, e As EventArgs) Handles ListBox_Pays_Lots.MouseEnter
        ' Agrandit la ListBox_Pays_Lots afin de ne pas la cacher avec le scroll down de ListBox_Années
        If CheckBox_LongPays.Checked Then ListBox_Pays_Lots.Width = 240
    End Sub

    Private Sub ListBox_Années_MouseEnter(sender As Object, e As EventArgs) Handles ListBox_Années.MouseEnter, ListBox_Recherches.MouseEnter
        ' Agrandit la ListBox_Années afin de ne pas la cacher avec le scroll down de ListBox_Pays_Lots
        If CheckBox_LongPays.Checked Then ListBox_Pays_Lots.Width = 170
    End Sub

    ''' <summary>
    ''' Same flow for mint copies: all but one of the NbTbrTotal - NbOblitere mint copies move, and
    ''' NbOblitere never changes on either row. Example: a total of 5 with 1 used gives 4 mint and 3
    ''' to move; the stamp row becomes 2 total and 1 used, and the dispoliste row gets 3 total and 0
    ''' used, or gains 3 in its total.
    ''' </summary>
    Private Sub DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.Click
        ' Déplace le nombre de timbres neufs vers la dispoliste à partir du 2ème exemplaire
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True : AlbumsModif = True
        Dim NbAnnées As Object = Liste_Années.SelectedItems.Count - 1
        Dim AnnéeIndex(NbAnnées) As Integer
        Liste_Années.SelectedIndices.CopyTo(AnnéeIndex, 0)
        For j As Integer = 0 To NbAnnées
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            Liste_Années.SelectedIndex = AnnéeIndex(j)

            Dim nbAlEn As Object = Liste_Timbres2.Items.Count - 1
            Dim TimbresEn(nbAlEn) As Object
            Dim IndexEn(nbAlEn) As Object
            Dim AlIndex(nbAlEn) As Integer
            Dim nbAlLa As Object = ListBox_Dispoliste.Items.Count - 1
            Dim IndexLa(nbAlLa) As Object
            Dim AlIndexLa(nbAlLa) As Integer
            Liste_Timbres2.Items.CopyTo(IndexEn, 0)
            For i As Integer = 0 To nbAlEn
                AlIndex(i) = i
            Next
            For i As Integer = 0 To nbAlLa
                AlIndexLa(i) = i
            Next
            For i As Integer = 0 To nbAlEn
                TimbresEn(i) = ListBox_Clés_Collection.Items(AlIndex(i))
            Next
            For i As Integer = 0 To nbAlLa
                IndexLa(i) = ListBox_Clés_Dispoliste.Items(AlIndexLa(i))
            Next

            Using BddTimbres
                Try
                    ConnectBddTimbres = BddTimbres.BeginTransaction()

                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres
                    For i As Integer = 0 To nbAlEn
                        RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = " & TimbresEn(i)
                        Dim RowBdd As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                        RowBdd.Read()
                        Dim NbMB As Integer = RowBdd.GetValue(0)
                        Dim NbOblitere As Integer = RowBdd.GetValue(1)
                        RowBdd.Close()
                        Dim NbOblRécup As Integer = 0
                        Dim NbTotalRécup As Integer = 0
                        Dim NbTotalRécup2 As Integer = NbMB - NbOblitere - 1
                        Dim NbTotalTotal As Integer
                        Dim NbOblTotal As Integer
                        ' The block runs only when at least two mint copies exist; a total of 3
                        ' with 2 used gives NbTotalRécup2 0, and the stamp is skipped.
                        If NbMB > 1 And NbTotalRécup2 > 0 Then
                            NbOblRécup = NbMB - 1
                            If Not NbTotalRécup2 > 0 Then NbTotalRécup2 = 0
                            NbTotalRécup = 0
                            If ListBox_Dispoliste.Items.IndexOf(IndexEn(i)) = -1 Then
                                ' Timbre oblitéré ou non absent de la dispoliste : on l'ajoute
                                RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, " & NbTotalRécup2 & ", " & NbTotalRécup & ", 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'DISPOLISTE', NULL, Utilisateur1, NULL, Utilisateur3 FROM Timbres WHERE Clef = " & TimbresEn(i)
                                RequeteBddTimbres.ExecuteNonQuery()
                            Else
                                RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = " & IndexLa(ListBox_Dispoliste.Items.IndexOf(IndexEn(i)))
                                RowBdd = RequeteBddTimbres.ExecuteReader
                                RowBdd.Read()
                                ' Only the total of the existing dispoliste row grows; its used
                                ' count is read and written back unchanged.
                                NbTotalTotal = RowBdd.GetValue(0) + NbTotalRécup2
                                NbOblTotal = RowBdd.GetValue(1)
                                RowBdd.Close()
                                ' Timbre neuf ou non dans la dispoliste : on actualise la dispoliste
                                RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbTotalTotal & ", NbOblitere = " & NbOblTotal & " WHERE Clef = " & IndexLa(ListBox_Dispoliste.Items.IndexOf(IndexEn(i)))
                                RequeteBddTimbres.ExecuteNonQuery()
                            End If
                            ' Met à jour le nombre de total de timbres NEUFS + OBLITEREs de cette année. 
                            RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbMB - NbTotalRécup2 & ", NbOblitere = " & NbOblitere & " WHERE Clef = " & TimbresEn(i)
                            RequeteBddTimbres.ExecuteNonQuery()
                        End If
                    Next
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()
                Catch ex As Exception
                    ' Closing with the transaction pending cancels this year's changes.
                    BddTimbres.Close()
                End Try
            End Using
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        Next

        If Liste_Lots_Thèmes.Items.IndexOf("DISPOLISTE") = -1 Then Maj_Thématiques()
        Liste_Années.ClearSelected()
        SelMultiple = True
        For j As Integer = NbAnnées To 0 Step -1
            Liste_Années.SelectedIndex = AnnéeIndex(j)
        Next
        SelMultiple = False

        Bouton_D_Click(Nothing, Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The export copies the main database file and builds a new table of ACTIVITE rows named after
    ''' the file. It then drops Timbres and Bourse from the copy and compacts it. An empty
    ''' DataGrid_Activités, checked after Bouton_ToutVoir_Click, ends the export with a message.
    ''' </summary>
    Private Sub Bouton_ExportActivités_Click(sender As Object, e As EventArgs) Handles Bouton_ExportActivités.Click
        ' Exporter les Activités vers une autre base Bddtimbres.MDB, avec 1 seule table
        Bouton_ToutVoir_Click(Nothing, Nothing)
        If DataGrid_Activités.Rows.Count = 0 Then MsgBox("Aucune Activité n'est enregistrée dans la base de données." & vbCrLf & "Opération de sauvegarde abandonnée.", MsgBoxStyle.Information, "Sauvegarder les Activités philatéliques") : Exit Sub

        SaveFileDialog1.InitialDirectory = Dossier_Appli & "\Archives\"
        ' The default name is "Activités_" plus today's short date with slashes turned into
        ' underscores, and any doubled underscore is collapsed.
        Dim NewName As String = Trim("Activités_" & FormatDateTime(Today, DateFormat.ShortDate).Replace("/", "_") & ".mdb")
        NewName = NewName.Replace("__", "_")
        SaveFileDialog1.FileName = NewName
        SaveFileDialog1.Filter = "Base de données MS Access (*.mdb)|*.mdb"
        SaveFileDialog1.Title = "Exporter vers une base de données PHILA-Collector"
        If SaveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Me.Refresh() : Exit Sub
        If SaveFileDialog1.FileName = "" Then Me.Refresh() : Exit Sub
        ' A name that does not end in .mdb loses all its dots and gets .mdb appended, e.g.
        ' "Export.v2" becomes "Exportv2.mdb".
        If Strings.Right(SaveFileDialog1.FileName, 4).ToUpper <> ".MDB" Then
            SaveFileDialog1.FileName = Path.Combine(Path.GetDirectoryName(SaveFileDialog1.FileName), Path.GetFileName(SaveFileDialog1.FileName).Replace(".", ""))
            SaveFileDialog1.FileName &= ".mdb"
        End If

        ' The main connection is released before the copy and is recreated at the end whether or
        ' not the export succeeds.
        BddTimbres.Close() : BddTimbres.Dispose()

        Try
            ' Repertoire keeps the path up to and including the last separator. Slashes become
            ' backslashes only for the search, and since that keeps the length, the position also
            ' fits the original name.
            Dim Repertoire As Object = Mid(SaveFileDialog1.FileName, 1, InStrRev(SaveFileDialog1.FileName.Replace("/", "\"), "\"))
            ' The file name is reduced to a bare table name for the SQL below, e.g. "Mes Activités
            ' (copie).mdb" gives MesActivitéscopie. The exported file is saved under this cleaned
            ' name plus .mdb, not the name typed in the dialog.
            NewName = Mid(SaveFileDialog1.FileName, InStrRev(SaveFileDialog1.FileName.Replace("/", "\"), "\") + 1, Len(SaveFileDialog1.FileName))
            NewName = NewName.Replace(".mdb", "")
            NewName = NewName.Replace(".MDB", "")
            NewName = NewName.Replace(".", "")
            NewName = NewName.Replace("'", "")
            NewName = NewName.Replace("`", "")
            NewName = NewName.Replace("[", "")
            NewName = NewName.Replace("]", "")
            NewName = NewName.Replace("&", "")
            NewName = NewName.Replace(" ", "")
            NewName = NewName.Replace("-", "_")
            NewName = NewName.Replace("(", "")
            NewName = NewName.Replace(")", "")
            NewName = NewName.Replace(",", "")
            NewName = NewName.Replace(";", "")
            NewName = NewName.Replace(":", "")
            NewName = NewName.Replace("!", "")
            Dim NomBdd As Object = Trim(NewName) & ".mdb"
            Dim Nom_Table As Object = NomBdd.ToString.Replace(".mdb", "")

            Me.Refresh()

            System.IO.File.Copy(Fichier_Bdd, Repertoire + NomBdd, True)

            BddExport = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Repertoire + NomBdd)
            BddExport.Open()
            Dim Cmd As OleDbCommand = BddExport.CreateCommand
            ' Without wildcards, LIKE 'ACTIVITE' selects the rows whose Numero is ACTIVITE; SELECT
            ' INTO builds the new table from the copy's own Timbres table.
            Dim NumActivité As String = "WHERE Numero LIKE 'ACTIVITE'"
            Cmd.CommandText = "SELECT * INTO " + Nom_Table + " FROM Timbres " + NumActivité
            Cmd.ExecuteNonQuery()
            ' Both drops share one Try, so if dropping Timbres fails, Bourse is not attempted, and
            ' any failure here is ignored.
            Try
                Cmd.CommandText = "DROP TABLE " + "Timbres"
                Cmd.ExecuteNonQuery()
                Cmd.CommandText = "DROP TABLE " + "Bourse"
                Cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            BddExport.Close() : BddExport.Dispose()
            Compacter_Bdd(Repertoire + NomBdd)
            If File.Exists(Dossier_Appli & "\Archives\" & "Compact.mdb") Then File.Delete(Dossier_Appli & "\Archives\" & "Compact.mdb")

        Catch ex As Exception
            ' BddExport is closed only if it was ever assigned, and the message lists possible
            ' causes rather than the actual exception.
            If Not IsNothing(BddExport) Then BddExport.Close()
            MsgBox("Une erreur est intervenue pendant le processus d'enregistrement des Activités." & vbCrLf & "Caractères spéciaux incompatibles avec Microsoft MS Access." & vbCrLf & "Accès impossible à l'emplacement d'enregistrement." & vbCrLf & "Autres ... contactez le support. Merci.", MsgBoxStyle.Exclamation, "Erreur d'enregistrement des Activités")
        End Try
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
    End Sub

    ''' <summary>
    ''' Letters and punctuation, including '-', '.' and ',', are rejected. Digits, spaces, Backspace
    ''' and symbols such as '+' still pass, so the Leave handler checks the value again.
    ''' </summary>
    Private Sub TextBox_Largeur_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_Largeur.KeyPress
        ' Empêche la saisie de caractères non numériques
        If Char.IsLetter(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub TextBox_Hauteur_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_Hauteur.KeyPress
        ' Empêche la saisie de caractères non numériques
        If Char.IsLetter(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Shared by both size boxes, with sender being the box that lost focus; Appelant keeps a
    ''' reference to it.
    ''' </summary>
    Private Sub TextBox_Largeur_Leave(sender As Object, e As EventArgs) Handles TextBox_Largeur.Leave, TextBox_Hauteur.Leave
        ' Vérifie le bon calibre de la valeur saisie.
        Appelant = sender
        ' An empty box is left as is. Without an image, or with text that is not a number, the box
        ' is cleared. Otherwise the value is clamped to 100–4096 px.
        If sender.Text = "" Then Exit Sub
        If IsNothing(pbNewImage.Image) Or Not IsNumeric(sender.Text) Then sender.Text = "" : Exit Sub
        ' Example: "50" becomes "100" and "5000" becomes "4096"; the second test reparses the text
        ' the first may have rewritten.
        If CDbl(sender.Text) < 100 Then sender.Text = "100"
        If CDbl(sender.Text) > 4096 Then sender.Text = "4096"
    End Sub

    ''' <summary>
    ''' Rebuilds pbNewImage at the typed width and height and reports its pixel size and its printed
    ''' size at the chosen DPI. Any error ends the handler silently.
    ''' </summary>
    Private Sub bRedimensionner_Click(sender As Object, e As EventArgs) Handles bRedimensionner.Click
        Try
            sender.Focus()
            If IsNothing(pbNewImage.Image) Then Exit Sub
            Dim TmpBitmap As New Bitmap(pbNewImage.Image)
            ' Size is built from the box texts by implicit conversion, so an empty or non-numeric
            ' box throws here and no resize happens.
            Dim SizeNew As Size = New Size(TextBox_Largeur.Text, TextBox_Hauteur.Text)
            pbNewImage.Image = ResizeImage(TmpBitmap, SizeNew)
            ' The DPI entry becomes a number once " DPI" and any '&' are removed, e.g. "300 DPI"
            ' gives 300.
            Dim DPI As Double = Trim(ComboBox_DPI.Text.Replace(" DPI", "").Replace("&", ""))
            ' Millimetres are 25.4 × pixels ÷ DPI: 1200 px at 300 DPI gives 101.6 mm.
            Label_ImgRetouchée.Text = "100 x 100 px mini. " & pbNewImage.Image.Width & " x " & pbNewImage.Image.Height & " px à " & DPI & " DPI = " & (25.4 * pbNewImage.Image.Width / DPI).ToString("F1") & " x " & (25.4 * pbNewImage.Image.Height / DPI).ToString("F1") & " mm."
            TmpBitmap.Dispose()
            ' m_OldImage receives a separate clone of the resized image, not the object shown in
            ' pbNewImage.
            m_OldImage = CType(pbNewImage.Image.Clone, Bitmap)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' On the first album tab, turning perforations on hides the page layout, disables zoom and
    ''' redraws, and turning them off restores the zoom option. On the second tab only the photos
    ''' view is redrawn. While Start is 0, only the cursor is reset.
    ''' </summary>
    Private Sub cbPerforations_CheckedChanged(sender As Object, e As EventArgs) Handles cbPerforations.CheckedChanged
        If Start = 0 Then Me.Cursor = Cursors.Default : Exit Sub
        Me.Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then
            ' Perforations are not shown together with the watermark or the grid, so those options
            ' are unchecked when both are on.
            If cbPhiligrane.CheckState = CheckState.Checked And cbPerforations.CheckState = CheckState.Checked Then cbPhiligrane.CheckState = CheckState.Unchecked
            If cbGrille.CheckState = CheckState.Checked And cbPerforations.CheckState = CheckState.Checked Then cbGrille.CheckState = CheckState.Unchecked
            If cbPerforations.Checked Then
                cbZoom.Enabled = False
                MiseEnPage.Opacity = 0
                TrackBar1.Value = TrackBar1.Maximum
                Label_Page_Multiple.Text = "L'affichage des perforations est actif (Sans mise en page)"
            Else
                cbZoom.Enabled = True
                ' When perforations go off, the label reflects zoom or, if checked, mouse-over,
                ' and the later test overrides the earlier one.
                If cbZoom.Checked Then Label_Page_Multiple.Text = "Déplacer les pochettes et les TEXTES est actif"
                If cbSouris.Checked Then Label_Page_Multiple.Text = "L'affichage du timbre au survol de la souris est actif"
            End If
            AfficheHTML()
            ' With exactly one page selected and perforations off, the page is cleared and
            ' selected again under SelMultiplePages, so its selection change fires once more.
            If ListBox_PagesAlbum.SelectedItems.Count = 1 And Not cbPerforations.Checked Then
                Ancien_Index_Page_Album = ListBox_PagesAlbum.SelectedIndex
                SelMultiplePages = True : ListBox_PagesAlbum.ClearSelected() : SelMultiplePages = False
                ListBox_PagesAlbum.SelectedIndex = Ancien_Index_Page_Album
            End If
            ' The leading 1 And does not alter the result, because True converts to -1 and 1 And
            ' -1 is 1. The preface button is enabled only with perforations off and no "-PRÉFACE-"
            ' page yet, and the text button only with a page selected.
            Bouton_Préface.Enabled = 1 And TabControl_Albums.SelectedIndex = 0 And Not cbPerforations.Checked And ListBox_PagesAlbum.Items.IndexOf("-PRÉFACE-") = -1
            Bouton_Texte.Enabled = 1 And ListBox_PagesAlbum.SelectedItems.Count > 0 And Not cbPerforations.Checked
            ListBox_PagesAlbum.Focus()
        End If
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        Me.Cursor = Cursors.Default
    End Sub

End Class
