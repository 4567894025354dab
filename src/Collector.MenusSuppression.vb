' Removes stamps from the collection, the Mancoliste and the Dispoliste through context menus, and
' adds a few hover, click and resize handlers of the main form. A deletion starts in
' ConfirmerToolStripMenuItem2_Click. It reads the keys of the selected rows and removes those rows
' from the screen lists, highest index first. It then passes the keys to
' Menu_Supprimer_Collection, which changes the database in one transaction and reopens the shared
' BddTimbres connection. The whole-year deletions in ToolStripMenuItem22_Click and
' ToolStripMenuItem31_Click use the same transaction-then-reopen pattern. The MouseEnter handlers
' save a help text in a Texte_Temp field before showing a tooltip, and the MouseLeave handlers
' write such a field back.
Imports System.IO
Imports System.Security.Permissions
Imports System.Text
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Net.Mail
Imports Collector.Collector
Imports System.Media
Imports System.Drawing.Drawing2D
Imports System.Net.Cache
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Drawing.Printing
Imports System.Net.Sockets

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Fonctions diverses"

    ''' <summary>
    ''' Applies a deletion to the keys ClésConcernés(0) to ClésConcernés(NbClé), so NbClé is the
    ''' last index, not the count: with three keys the caller passes 2. Liste_Sélectionnée picks the
    ''' action. "C" keeps the row but zeroes its counts and value, while "M" and "D" delete the row.
    ''' Any other value runs no query but still commits and reopens the connection.
    ''' </summary>
    Private Sub Menu_Supprimer_Collection(ByRef ClésConcernés As Object, ByVal NbClé As Integer)
        ' These are reset first because the "C" update writes Champ(9), Champ(7) and Champ(8) as
        ' Valeur, NbTbrTotal and NbOblitere, so the row ends with no stamps, no used stamps and no
        ' value.
        Champ(7) = 0 : Champ(8) = 0 : Champ(9) = 0
        Dim Compteur As Object = 0

        ' on peut supprimer une collection en la mettant à 0, mais si un N/R est collectionné ???
        Using BddTimbres
            Try
                ' One transaction covers every key so the batch is kept or lost as a whole. The
                ' shared command object is bound to this connection and transaction before use,
                ' because the year deletions below rebind it too.
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                ' Inclusive loop, one key per pass.
                For Compteur = 0 To NbClé
                    Select Case Liste_Sélectionnée
                        Case "C"
                            ' Utilisateur3 is read first because only its sixth character changes,
                            ' and the rest of the text must be written back unchanged.
                            RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & ClésConcernés(Compteur)
                            Dim TempRequete As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                            ' If the key has no row, GetValue throws and the Catch below closes
                            ' the connection without Commit.
                            TempRequete.Read()
                            Dim TexteCompletNetoyé$ = TempRequete.GetValue(0).ToString
                            ' A text of five characters or fewer has no sixth position, so the Mid
                            ' statement would fail. A fixed seven-character text is used in its
                            ' place.
                            If TexteCompletNetoyé$.Length <= 5 Then TexteCompletNetoyé$ = "XXXXQ0X" ' au cas ou
                            ' The Mid statement overwrites the sixth character in place, e.g.
                            ' "ABCDE1F" becomes "ABCDE0F".
                            Mid(TexteCompletNetoyé$, 6, 1) = "0" ' on enlève le N/R s'il était collectionné !
                            ' The reader must be closed before the same connection runs the
                            ' UPDATE, because it cannot run a second command while a reader is
                            ' open.
                            TempRequete.Close()

                            ' Single quotes in the text are doubled so the SQL string literal
                            ' stays intact. The key is inserted as it is, without quotes.
                            RequeteBddTimbres.CommandText = "UPDATE Timbres SET Utilisateur3 = '" & TexteCompletNetoyé$.Replace("'", "''") &
                                "', Valeur = " & Champ(9) & ", NbTbrTotal = " & Champ(7) & ", NbOblitere = " & Champ(8) &
                                " WHERE Clef=" & ClésConcernés(Compteur)
                            RequeteBddTimbres.ExecuteNonQuery()

                        Case "M"
                            ' Mancoliste entries are deleted outright instead of being zeroed like
                            ' collection rows.
                            RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE Clef = " & ClésConcernés(Compteur)
                            RequeteBddTimbres.ExecuteNonQuery()

                        Case "D"
                            ' Same deletion as for "M". The key alone selects the row.
                            RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE Clef = " & ClésConcernés(Compteur)
                            RequeteBddTimbres.ExecuteNonQuery()
                    End Select
                Next
                ' Commit runs only after every key has been processed. Close ends the connection
                ' before End Using disposes it.
                ConnectBddTimbres.Commit() : BddTimbres.Close()
            Catch ex As Exception
                ' On any error nothing is committed, and closing the connection rolls back the
                ' pending changes of the whole batch. The exception is not reported.
                BddTimbres.Close()
            End Try
        End Using
        ' End Using has disposed BddTimbres, so a new connection to Timbres.mdb is created and
        ' opened. The later handlers call BeginTransaction on it, which needs an open connection.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
    End Sub

#End Region

#Region "Contextuel"

#Region "Contextuel Dispoliste"

#Region "Contextuel Liste_Timbres2"
#End Region

#End Region

#End Region

    ''' <summary>
    ''' Shared handler for four menu items. On the tab with index 3 it only calls SupprActivité. If
    ''' Liste_Timbres shows the catalogue colour and the sender is ConfirmerToolStripMenuItem, it
    ''' hands over to Bouton_Confirmer_Click. Otherwise it takes the list from the sender name, or
    ''' from the current Liste_Sélectionnée, removes the selected entries from the screen, deletes
    ''' them in the database and rebuilds the display.
    ''' </summary>
    Private Sub ConfirmerToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmerToolStripMenuItem.Click, ConfirmerToolStripMenuItem2.Click, ToolStripMenuItem23.Click, ToolStripMenuItem27.Click
        ' ici la suppression des timbres dans la Collection, la Mancoliste ou la Dispoliste (bouton droit)
        If Onglets.SelectedIndex = 3 Then SupprActivité() : Exit Sub
        EntréeRecherche = True
        AlbumsModif = True
        ' The wait cursor is set only after the activities-tab exit, and it is reset at the end of
        ' the method.
        Me.Cursor = Cursors.WaitCursor
        If Liste_Timbres.BackColor = Color_Catalogue And sender.name <> "ToolStripMenuItem23" And sender.name <> "ToolStripMenuItem27" And sender.name <> "ConfirmerToolStripMenuItem2" Then
            Bouton_Confirmer_Click(Nothing, Nothing)
        Else
            ' ConfirmerToolStripMenuItem and ConfirmerToolStripMenuItem2 set no list here, so for
            ' them Liste_Sélectionnée keeps its current value.
            If sender.name = "ConfirmerToolStripMenuItem1" Then Liste_Sélectionnée = "C"
            If sender.name = "ToolStripMenuItem23" Then Liste_Sélectionnée = "M"
            If sender.name = "ToolStripMenuItem27" Then Liste_Sélectionnée = "D"

            ' si on supprime un timbre de collection
            Select Case Liste_Sélectionnée
                Case "C"
                    If Liste_Timbres2.Items.Count = 0 Then Exit Select ' si en recherche, la liste est vide
                    ' NbClé and NbIndices are last indices (count - 1). With nothing selected they
                    ' are -1, which gives empty arrays and loops that do not run.
                    Dim NbClé% = Liste_Timbres2.SelectedIndices.Count - 1
                    Dim NbIndices% = Liste_Timbres.SelectedIndices.Count - 1
                    Dim ClésConcernés(NbClé%) As Object
                    Dim IndicesConcernés(NbIndices%) As Integer
                    Dim Indices_Timbres2(NbClé%) As Integer
                    ' The selected index minus one, as text, with -1 and -2 mapped to "0". Index 4
                    ' gives "3", index 0 gives "0", and no selection (-1) gives "0".
                    Dim ANNEEchoisie = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0).Replace("-2", 0)
                    Dim Libellé_Année = Liste_Années.SelectedItem
                    ' Same mapping for Liste_Timbres2. It is used at the end to reselect the entry
                    ' just above the first one removed.
                    Dim Index_Timbres2 = (Liste_Timbres2.SelectedIndex - 1).ToString.Replace("-1", 0).Replace("-2", 0)

                    ' en multi-sélection, boucler avec suppressions et Dim de dates services et Catal
                    ' attention : Menu_Supprimer_Collection() rend complètement vides Liste_Années et Liste_Timbres
                    ' car appelle TimbresEnCollection depuis Changer_Valeurs_Catalogue() qui rend Liste_Timbres et Liste_Années vides
                    ' car les recherches font intervenir ces fichiers Access (rend vide la liste de collections car 0 timbre en collection)
                    ' il a donc fallu tout retravailler pour conserver les données avant modifications

                    SelMultiple = True

                    ' The indices are copied before any removal because RemoveAt changes
                    ' SelectedIndices.
                    Liste_Timbres.SelectedIndices.CopyTo(IndicesConcernés, 0)
                    Liste_Timbres2.SelectedIndices.CopyTo(Indices_Timbres2, 0)
                    For II% = NbClé To 0 Step -1
                        ' The key is taken from Clés_Liste_Timbres2 at the selected row's
                        ' position, so that list must stay aligned with Liste_Timbres2.
                        ClésConcernés(II%) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices.Item(II%))
                    Next II%
                    ' Removal runs from the highest selected index down so that lower positions do
                    ' not shift. With rows 2 and 5 selected, row 5 goes first and 2 still points
                    ' at the right row. ListBox_Clés_Collection is trimmed at the same positions
                    ' so it stays parallel.
                    For III% = NbClé To 0 Step -1
                        Liste_Timbres2.Items.RemoveAt(Indices_Timbres2(III%))
                        ListBox_Clés_Collection.Items.RemoveAt(Indices_Timbres2(III%))
                    Next
                    SelMultiple = False

                    ' The database is changed only after the screen lists are trimmed. The rebuild
                    ' calls that follow then run on the reopened connection.
                    Menu_Supprimer_Collection(ClésConcernés, NbClé%)
                    Bouton_C_Click(Nothing, Nothing)
                    Bouton = "Modifier"
                    Select_Année()
                    ' If the year now has no collection row, each copied Liste_Timbres index is
                    ' set in turn, from the highest down, so the last one set is the lowest.
                    ' Otherwise the row above the first removed one is selected.
                    If Liste_Timbres2.Items.Count = 0 Then
                        For IV% = NbIndices% To 0 Step -1
                            Liste_Timbres.SelectedIndex = IndicesConcernés(IV%)
                        Next
                    Else
                        ' Index_Timbres2 is text, and it is converted back to an integer by this
                        ' assignment.
                        Liste_Timbres2.SelectedIndex = Index_Timbres2
                    End If

                ' semblable si suppression d'un timbre de mancoliste
                Case "M"
                    If ListBox_Mancoliste.Items.Count = 0 Then Exit Select ' si en recherche, la liste est vide
                    ' Same steps as the collection case, applied to ListBox_Mancoliste,
                    ' Clés_Liste_Mancoliste and ListBox_Clés_Mancoliste.
                    Dim NbClé% = ListBox_Mancoliste.SelectedIndices.Count - 1
                    Dim ClésConcernés(NbClé%) As Object
                    Dim IndicesEnCollection(NbClé%) As Integer
                    Dim NbIndices% = Liste_Timbres.SelectedIndices.Count - 1
                    Dim IndicesConcernés(NbIndices%) As Integer
                    Liste_Timbres.SelectedIndices.CopyTo(IndicesConcernés, 0)
                    Dim ANNEEchoisie = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0).Replace("-2", 0)
                    Dim Libellé_Année = Liste_Années.SelectedItem
                    Dim Index_Mancoliste = (ListBox_Mancoliste.SelectedIndex - 1).ToString.Replace("-1", 0).Replace("-2", 0)

                    SelMultiple = True ' pour déterminer si sélection multiple
                    ' Positions are copied before any removal, for the same reason as in the
                    ' collection case.
                    ListBox_Mancoliste.SelectedIndices.CopyTo(IndicesEnCollection, 0)
                    For II% = NbClé To 0 Step -1
                        ClésConcernés(II%) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices.Item(II%))
                    Next II%
                    For III% = NbClé To 0 Step -1
                        ' Highest position first, keeping ListBox_Clés_Mancoliste parallel to
                        ' ListBox_Mancoliste.
                        ListBox_Mancoliste.Items.RemoveAt(IndicesEnCollection(III%))
                        ListBox_Clés_Mancoliste.Items.RemoveAt(IndicesEnCollection(III%))
                    Next
                    SelMultiple = False

                    Menu_Supprimer_Collection(ClésConcernés, NbClé%)
                    ' Unlike the collection case, the catalogue is refreshed and the lot or
                    ' country is selected again before the year is reopened.
                    Maj_Catalogue()
                    Bouton = "Confirmer"
                    ' InStr returns the position of "OLISTE", or 0 when absent. Combined with True
                    ' by And, the result is non-zero only when the text is found, as in MANCOLISTE
                    ' or DISPOLISTE.
                    If Choix_Lot <> "" And InStr(Choix_Lot, "OLISTE") Then Select_Lot() Else Select_Pays()
                    ' The year label saved before the rebuild is restored, so Select_Année reopens
                    ' the same year.
                    Choix_Année = Libellé_Année
                    Select_Année()
                    If ListBox_Mancoliste.Items.Count <> 0 Then
                        ' Index_Mancoliste, the row above the first removed one, is reused. It is
                        ' text and is converted for both the Items lookup and SelectedIndex.
                        Choix_Référence = ListBox_Mancoliste.Items.Item(Index_Mancoliste)
                        ListBox_Mancoliste.SelectedIndex = Index_Mancoliste
                    Else
                        For IV% = NbIndices% To 0 Step -1
                            ' With an empty Mancoliste, index 0 of Liste_Timbres is selected, once
                            ' per previously selected stamp.
                            Liste_Timbres.SelectedIndex = 0
                        Next
                    End If
                ' Same steps as the Mancoliste case, applied to ListBox_Dispoliste,
                ' Clés_Liste_Dispoliste and ListBox_Clés_Dispoliste.
                Case "D"
                    ' pareil pour la dispoliste
                    If ListBox_Dispoliste.Items.Count = 0 Then Exit Select ' si en recherche, la liste est vide
                    Dim NbClé% = ListBox_Dispoliste.SelectedIndices.Count - 1
                    Dim ClésConcernés(NbClé%) As Object
                    Dim IndicesEnCollection(NbClé%) As Integer
                    Dim NbIndices% = Liste_Timbres.SelectedIndices.Count - 1
                    Dim IndicesConcernés(NbIndices%) As Integer
                    Liste_Timbres.SelectedIndices.CopyTo(IndicesConcernés, 0)
                    Dim ANNEEchoisie = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0).Replace("-2", 0)
                    Dim Libellé_Année = Liste_Années.SelectedItem
                    Dim Index_Dispoliste = (ListBox_Dispoliste.SelectedIndex - 1).ToString.Replace("-1", 0).Replace("-2", 0)

                    SelMultiple = True
                    ListBox_Dispoliste.SelectedIndices.CopyTo(IndicesEnCollection, 0)
                    For II% = NbClé To 0 Step -1
                        ClésConcernés(II%) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices.Item(II%))
                    Next II%
                    For III% = NbClé To 0 Step -1
                        ListBox_Dispoliste.Items.RemoveAt(IndicesEnCollection(III%))
                        ListBox_Clés_Dispoliste.Items.RemoveAt(IndicesEnCollection(III%))
                    Next
                    SelMultiple = False
                    Menu_Supprimer_Collection(ClésConcernés, NbClé%)
                    Maj_Catalogue()
                    Bouton = "Confirmer"

                    If Choix_Lot <> "" And InStr(Choix_Lot, "OLISTE") Then Select_Lot() Else Select_Pays()
                    Choix_Année = Libellé_Année
                    Select_Année()
                    If ListBox_Dispoliste.Items.Count <> 0 Then
                        Choix_Référence = ListBox_Dispoliste.Items.Item(Index_Dispoliste)
                        ListBox_Dispoliste.SelectedIndex = Index_Dispoliste
                    Else
                        For IV% = NbIndices% To 0 Step -1
                            Liste_Timbres.SelectedIndex = 0
                        Next
                    End If
            End Select
        End If
        Me.Cursor = Cursors.Default
    End Sub

#Region "Suppression et modification de timbres dans la livraison"

    ''' <summary>
    ''' Save a Bitmap to file with a specific compression level.
    ''' </summary>
    ''' <param name="image">The Bitmap to be saved.</param>
    ''' <param name="szFileName">The file that will be written.</param>
    ''' <param name="lCompression">The compression for the JPEG, 0L-100L.</param>
    ''' <returns>True iff it succeeded without error.</returns>
    Public Function SaveJPGWithCompressionSetting(ByVal image As Bitmap, ByVal szFileName As String, ByVal lCompression As Long) As Boolean
        Try
            ' A single encoder parameter carries the JPEG quality, passed as a Long.
            Dim eps As New Imaging.EncoderParameters(1)
            eps.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, lCompression)
            Dim ici As Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
            ' Backslashes are turned into forward slashes before saving. Any exception here or in
            ' GetEncoderInfo makes the function return False.
            image.Save(szFileName.Replace("\", "/"), ici, eps)
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the image codec with the given mime type
    ''' </summary>
    Private Function GetEncoderInfo(ByVal mimeType As String) As Imaging.ImageCodecInfo
        ' Get image codecs for all image formats
        Dim codecs As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageEncoders()
        ' Find the correct image codec
        Dim Compteur0%
        For Compteur0% = 0 To codecs.Length
            ' The first encoder whose MimeType equals mimeType is returned, e.g. "image/jpeg" for
            ' the JPEG encoder.
            If codecs(Compteur0%).MimeType = mimeType Then Return codecs(Compteur0%)
        Next
        Return Nothing
    End Function

#End Region

#Region "MouseLeave"

    ''' <summary>
    ''' Restores the Bourse help text saved in Texte_Temp3 by Bouton_RechercheBDD_MouseEnter. When
    ''' Texte_Temp3 is empty the box is left unchanged.
    ''' </summary>
    Private Sub Bouton_ImportBdd_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_ImportBdd.MouseLeave, ComboBox_Fichier.MouseLeave, Bouton_RechercheBDD.MouseLeave, TextBox_RechercherGrille.MouseLeave, Bouton_Actualiser2.MouseLeave, DataGridView_BddImages.MouseLeave
        If Texte_Temp3 <> "" Then TextBox_InfoPartage.Text = Texte_Temp3
    End Sub

    ''' <summary>
    ''' Writes Texte_Temp7 back into the help box whenever one of these controls is left, even if it
    ''' is empty.
    ''' </summary>
    Private Sub TextBox_eMailAndroid_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Filtrer_Exporter_MC.MouseLeave, Bouton_EXP_ANDROID.MouseLeave, Bouton_IMP_ANDROID.MouseLeave, Label_Compte.MouseLeave, PictureBox_Avatar.MouseLeave, TextBoxAndroidMail.MouseLeave, ComboBox_Filtrer_Import_Bourse.MouseLeave
        TextBox_InfoPartage.Text = Texte_Temp7
    End Sub

#End Region

#Region "Click"

#Region "Collector"

    Private Sub Bouton_Info_Timbres_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Info_Timbres.Click
        Bouton_Effacer.Enabled = False : Bouton_Enregistrer.Enabled = False
        ' The notes are saved before the info page is shown, so edits are kept. Effacer and
        ' Enregistrer are disabled because they act on the notes. Catalogue_Load calls this with
        ' Nothing before the notes are read from Notes.rtf: the still-empty box is not saved then.
        If sender IsNot Nothing Then RichTextBox.SaveFile(Dossier_Appli & "\Aide\Notes.rtf", RichTextBoxStreamType.RichText)
        ' The browser is brought to the front and shows the general information page.
        WebCDCollector.BringToFront()
        WebCDCollector.Navigate(New Uri(Fichier_InfoGénérales))
    End Sub

    ''' <summary>
    ''' Shows the personal notes editor. It enables the buttons that act on the notes, blanks the
    ''' browser and loads Notes.rtf.
    ''' </summary>
    Private Sub Bouton_Notes_Perso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Notes_Perso.Click
        Bouton_Effacer.Enabled = True : Bouton_Enregistrer.Enabled = True
        WebCDCollector.Navigate(New Uri("about:blank")) ' vide WebBrowser pour ne pas voir page Infos Timbres en Tooltip
        RichTextBox.BringToFront()
        Try
            ' A missing or unreadable Notes.rtf is ignored, so the editor still opens.
            RichTextBox.LoadFile(Dossier_Appli & "\Aide\Notes.rtf")
        Catch ex As Exception
            ' nécessaire
        End Try
    End Sub

#End Region

#Region "Timbromanie"

#End Region

#Region "Activités"

    ''' <summary>
    ''' Saves the help text in Texte_Temp6, then shows the hovered control's tooltip with the line
    ''' about disabling tooltips removed. Bouton_ModActivité_MouseLeave puts the saved text back.
    ''' </summary>
    Private Sub Bouton_ModActivité_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_ToutVoir.MouseEnter, Bouton_SupprActivité.MouseEnter, Bouton_RechActiv.MouseEnter, Bouton_ModActivité.MouseEnter, Bouton_ImpBudget.MouseEnter, DataGrid_Activités.MouseEnter, Bouton_ExportActivités.MouseEnter, Bouton_Revenus.MouseEnter, Bouton_Dépenses.MouseEnter, Bouton_AjoutActivité.MouseEnter
        Texte_Temp6 = TextBox_Aide_Activités.Text
        TextBox_Aide_Activités.Text = vbCrLf & ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        ' Hovering the search button also moves focus to the search box and selects its text,
        ' ready for typing.
        If sender.name = "Bouton_RechActiv" Then TextBox_SaisieRechActiv.Focus() : TextBox_SaisieRechActiv.SelectAll()
    End Sub

    Private Sub Bouton_ModActivité_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_ToutVoir.MouseLeave, Bouton_SupprActivité.MouseLeave, Bouton_RechActiv.MouseLeave, Bouton_ModActivité.MouseLeave, Bouton_ImpBudget.MouseLeave, DataGrid_Activités.MouseLeave, Bouton_ExportActivités.MouseLeave, Bouton_Revenus.MouseLeave, Bouton_Dépenses.MouseLeave, Bouton_AjoutActivité.MouseLeave
        ' Restores the text saved by the matching MouseEnter.
        TextBox_Aide_Activités.Text = Texte_Temp6
    End Sub

#End Region

#Region "Onglet Logiciel ou Aides Internet"

    ''' <summary>
    ''' Shows the options panel. ComboBox_Cadre is enabled only on the first tab of
    ''' TabControl_Albums.
    ''' </summary>
    Private Sub Bouton_Retouche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Retouche.Click
        Panel_Options.Visible = True
        If TabControl_Albums.SelectedIndex = 0 Then ComboBox_Cadre.Enabled = True Else ComboBox_Cadre.Enabled = False
    End Sub

    Private Sub Bouton_LOGI_Collector_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Effacer.MouseLeave, Bouton_Enregistrer.MouseLeave, Bouton_Notes_Perso.MouseLeave, Bouton_Info_Timbres.MouseLeave, Bouton_LOGI_Collector.MouseLeave, Bouton_MC_Timbres.MouseLeave
        ' Puts back the Label_Aides_Internet text saved by Bouton_LOGI_Collector_MouseEnter.
        Label_Aides_Internet.Text = Texte_Temp5
    End Sub

    ''' <summary>
    ''' Same save-and-show as the activity buttons, using Texte_Temp5 and Label_Aides_Internet.
    ''' </summary>
    Private Sub Bouton_LOGI_Collector_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Effacer.MouseEnter, Bouton_Enregistrer.MouseEnter, Bouton_Notes_Perso.MouseEnter, Bouton_Info_Timbres.MouseEnter, Bouton_LOGI_Collector.MouseEnter, Bouton_MC_Timbres.MouseEnter
        Texte_Temp5 = Label_Aides_Internet.Text
        Label_Aides_Internet.Text = ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
    End Sub

#End Region

#Region "Onglet Bourse"

    ''' <summary>
    ''' Also handles Enter, so keyboard focus shows the same help. The font and colour are reset to
    ''' regular black before the tooltip text is shown.
    ''' </summary>
    Private Sub Bouton_RechercheBDD_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_RechercheBDD.MouseEnter, TextBox_RechercherGrille.MouseEnter, Bouton_RechercheBDD.Enter, ComboBox_Fichier.Enter, ComboBox_Fichier.MouseEnter
        Texte_Temp3 = TextBox_InfoPartage.Text
        TextBox_InfoPartage.Font = New Font(Label_Photo.Font, FontStyle.Regular) : TextBox_InfoPartage.ForeColor = Color.Black
        TextBox_InfoPartage.Text = ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
    End Sub

#End Region

#Region "Onglet Recherches"

    Private Sub RichTextBox_Observation_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox_Observation.LinkClicked
        Try
            ' lance votre navigateur internet avec le lien passé en paramètre
            Dim sURL = e.LinkText
            If InStr(sURL.ToLower, "https://") = 0 And InStr(sURL.ToLower, "http://") = 0 Then sURL = "https://" + sURL
            ' The URL is opened with its default handler. Any failure, such as a malformed link,
            ' is ignored.
            Process.Start(sURL)
        Catch ex As Exception
            ' nécessaire
        End Try
    End Sub

#End Region

#Region "Menu MouseEnter"

    ''' <summary>
    ''' Warns in red, through En_Rouge and Label_Photo, before the whole-year Mancoliste deletion. A
    ''' single selected year is named from Choix_Année, and several selected years are counted.
    ''' </summary>
    Private Sub ToolStripMenuItem22_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem22.MouseEnter
        En_Rouge = True
        If Liste_Années.SelectedItems.Count = 1 Then
            Label_Photo.Text = "ATTENTION : Supprimer l'année complète" & Str(Choix_Année) & " de la Mancoliste après confirmation."
        Else
            Label_Photo.Text = "ATTENTION : Supprimer " & Liste_Années.SelectedItems.Count & " années complètes de la Mancoliste après confirmation."
        End If
    End Sub

    ''' <summary>
    ''' Same red warning as ToolStripMenuItem22_MouseEnter, for the Dispoliste.
    ''' </summary>
    Private Sub ToolStripMenuItem31_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem31.MouseEnter
        En_Rouge = True
        If Liste_Années.SelectedItems.Count = 1 Then
            Label_Photo.Text = "ATTENTION : Supprimer l'année complète" & Str(Choix_Année) & " de la Dispoliste après confirmation."
        Else
            Label_Photo.Text = "ATTENTION : Supprimer " & Liste_Années.SelectedItems.Count & " années complètes de la Dispoliste après confirmation."
        End If
    End Sub

#End Region

#Region "Menu Clic ou Double Clic"

    ''' <summary>
    ''' Deletes every Mancoliste row of each selected year in one transaction, then reopens
    ''' BddTimbres and rebuilds the view. Nothing is deleted unless Choix_Lot is "MANCOLISTE".
    ''' </summary>
    Private Sub ToolStripMenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem22.Click
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True : AlbumsModif = True

        Dim NbClé% = Liste_Années.SelectedItems.Count - 1
        Dim Compteur0
        Dim TableauSélection(NbClé%) As Object
        Dim IndicesSélection(NbClé%) As Object
        ' Only -1 is mapped to "0" here. Index 0 gives "0" and index 5 gives "4", so after the
        ' rebuild the year above the first selected one is reopened.
        Dim ANNEEchoisie = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0)

        ' récupération des sélections multiples
        Liste_Années.SelectedItems.CopyTo(TableauSélection, 0)
        Liste_Années.SelectedIndices.CopyTo(IndicesSélection, 0)

        Using BddTimbres
            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                For Compteur0 = 0 To NbClé%
                    ' The year value goes into the SQL unquoted. Each selected year runs one
                    ' DELETE limited to the MANCOLISTE lot.
                    If Choix_Lot = "MANCOLISTE" Then RequeteBddTimbres.CommandText = "DELETE From Timbres WHERE (Annee = " & TableauSélection(Compteur0) & ") AND (Lot = 'MANCOLISTE')"
                    If Choix_Lot = "MANCOLISTE" Then RequeteBddTimbres.ExecuteNonQuery()
                Next
                ConnectBddTimbres.Commit() : BddTimbres.Close()
            Catch ex As Exception
                ' A failure closes the connection without Commit, so no year of the batch is
                ' deleted.
                BddTimbres.Close() : Exit Try
            End Try
        End Using
        ' Reopened because End Using disposed the previous connection.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        ' The whole line is under the first If, so the refresh runs only for the MANCOLISTE lot. A
        ' year is reselected only when the rebuilt year list is not empty.
        If Choix_Lot = "MANCOLISTE" Then Maj_Thématiques() : Bouton = "Confirmer" : Select_Lot() : If Liste_Années.Items.Count > 0 Then Choix_Année = Liste_Années.Items.Item(ANNEEchoisie) : Select_Année() ' (lot) MANCOLISTE
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same steps as ToolStripMenuItem22_Click, limited to the DISPOLISTE lot in both the DELETE
    ''' and the refresh.
    ''' </summary>
    Private Sub ToolStripMenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem31.Click
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True : AlbumsModif = True

        Dim NbClé% = Liste_Années.SelectedItems.Count - 1
        Dim Compteur0
        Dim TableauSélection(NbClé%) As Object
        Dim IndicesSélection(NbClé%) As Object
        Dim ANNEEchoisie = (Liste_Années.SelectedIndex - 1).ToString.Replace("-1", 0)

        ' récupération des sélections multiples
        Liste_Années.SelectedItems.CopyTo(TableauSélection, 0)
        Liste_Années.SelectedIndices.CopyTo(IndicesSélection, 0)

        Using BddTimbres
            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                For Compteur0 = 0 To NbClé%
                    ' One DELETE per selected year, restricted to rows whose Lot is DISPOLISTE.
                    If Choix_Lot = "DISPOLISTE" Then RequeteBddTimbres.CommandText = "DELETE From Timbres WHERE (Annee = " & TableauSélection(Compteur0) & ") AND (Lot = 'DISPOLISTE')"
                    If Choix_Lot = "DISPOLISTE" Then RequeteBddTimbres.ExecuteNonQuery()
                Next
                ConnectBddTimbres.Commit() : BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close() : Exit Try
            End Try
        End Using
        ' End Using disposed BddTimbres, so a fresh open connection is created for the refresh and
        ' for later handlers.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        If Choix_Lot = "DISPOLISTE" Then Maj_Thématiques() : Bouton = "Confirmer" : Select_Lot() : If Liste_Années.Items.Count > 0 Then Choix_Année = Liste_Années.Items.Item(ANNEEchoisie) : Select_Année() ' (lot) DISPOLISTE
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "Autres"

#Region "Tab_Recherches"

    ''' <summary>
    ''' Nothing changes at a form width of 1240 or less, so the columns keep whatever state they
    ''' had.
    ''' </summary>
    Private Sub TabPageRecherches_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPageRecherches.SizeChanged
        ' rend la colonne 4 visible si l'utilisateur désire redimensionner son écran de recherches
        If Me.Size.Width > 1240 Then
            ' The grid follows the form width minus 34. For example, a form 1500 wide gives a grid
            ' 1466 wide. The column widths are taken from that new width.
            Me.DataGrid_Listes.Size = New Size(Me.Size.Width - 34, Me.DataGrid_Listes.Height)
            Me.DataGrid_Listes.Columns(4).Visible = True
            ' Columns 4 and 18 each get 100 plus half of the grid width above 1210. A grid 1466
            ' wide adds 128, so each column is 228 wide. CInt rounds halves to even, so a grid
            ' 1467 wide also gives 228.
            Me.DataGrid_Listes.Columns(4).Width = CInt(100 + (DataGrid_Listes.Width - 1210) / 2)
            Me.DataGrid_Listes.Columns(18).Visible = True
            Me.DataGrid_Listes.Columns(18).Width = CInt(100 + (DataGrid_Listes.Width - 1210) / 2)
            ' The grid's left edge is placed 12 to the right of the Onglets control.
            Me.DataGrid_Listes.Location = New Point(Me.Onglets.Location.X + 12, Me.DataGrid_Listes.Location.Y)
        End If
    End Sub

    Private Sub Bouton_ImpRecherche_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_ImpRecherche.MouseEnter
        ' Saves the TextBox_Résultat text in Texte_Temp2 before showing the print button's tooltip
        ' there.
        Texte_Temp2 = TextBox_Résultat.Text
        TextBox_Résultat.Text = vbCrLf & ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
    End Sub

#End Region

#End Region

#End Region

End Class
