' Handles three jobs on the stamp database: it files the selected stamp into an album page, shows
' hover help for the apply and export buttons, and exports the current search to a standalone
' Access file. The apply and export handlers both use the shared BddTimbres connection. Each
' closes it around its own database work and then opens a fresh connection to the DataDirectory
' Timbres.mdb, so later code finds it open. The export copies Fichier_Bdd and rebuilds the copy
' from the WHERE part of RequeteSQL. It then blanks chosen columns and compacts the copy with DAO
' through a temporary Archives\Compact.mdb. The export hover handler saves TextBox_Résultat into
' Texte_Temp2 and the leave handler puts it back, so the two must run as a pair.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Security.Cryptography
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the page, album name and the two sheet numbers into the Timbres row of the selected
    ''' stamp. It then reloads the album page list when the album on show belongs to the selected
    ''' country or lot, and adds any new name to the combos. Only when sender is not Nothing is the
    ''' change passed to Modifier_Recherche, so code can call this handler with Nothing to skip that
    ''' step.
    ''' </summary>
    Private Sub Bouton_Appliquer_Click(sender As Object, e As EventArgs) Handles Bouton_Appliquer.Click
        '*********************************************************************************************
        ' Applique le Nom de l'Album sélectionné ou saisi !
        '*********************************************************************************************
        Dim x As Object
        ' The prompt texts are stripped so an untouched combo gives an empty string, not the
        ' prompt: "A définir" becomes "".
        Dim Page_Album As String = ComboBox_Page.Text.Replace("A définir", "")
        Dim Feuille_Album2 As String = TextBox_Numero2.Text
        Dim Feuille_Album3 As String = ComboBox_Numero3.Text
        Dim NomAlbum As String = ComboBox_Album.Text.Replace("Sélectionner ou saisir au clavier.", "")
        ' Liste_Timbres and ListBox_Clés_Timbres are parallel lists, so the key of the stamp is
        ' read at the same index.
        Dim SelectIndex As Integer = Liste_Timbres.SelectedIndex
        Dim TimbreCléTemp As Object
        Dim PageTemp As String
        Dim Echec As Boolean = False

        ' With no stamp selected, only the hint is shown and nothing is written.
        If SelectIndex = -1 Then
            Label_Photo.Text = "Il faut sélectionner un timbre avant de pouvoir le classer dans un Album"
        Else
            EntréeRecherche = False
            '---------------------------------------------------------------------------------------------------
            TimbreCléTemp = ListBox_Clés_Timbres.Items(SelectIndex)
            '---------------------------------------------------------------------------------------------------
            ' Pour la mancoliste et la dispoliste, on change la clé du timbre à modifier
            If ComboBox_Lots.Text = "MANCOLISTE" Then
                ' In MANCOLISTE or DISPOLISTE mode, both the index and the key come from that
                ' mode's own pair of parallel lists instead of Liste_Timbres.
                SelectIndex = ListBox_Mancoliste.SelectedIndex
                TimbreCléTemp = ListBox_Clés_Mancoliste.Items(SelectIndex)
            End If
            If ComboBox_Lots.Text = "DISPOLISTE" Then
                SelectIndex = ListBox_Dispoliste.SelectedIndex
                TimbreCléTemp = ListBox_Clés_Dispoliste.Items(SelectIndex)
            End If
            '---------------------------------------------------------------------------------------------------
            Champ(10) = GetStringSQL(Trim(Page_Album.Replace("'", "")))
            ' Each Champ slot holds an SQL literal built by GetStringSQL and is concatenated
            ' straight into the UPDATE below. Apostrophes are removed from the page and both
            ' numbers first, but the album name is passed on as typed.
            Champ(11) = GetStringSQL(Trim(NomAlbum))
            Champ(17) = GetStringSQL(Trim(Feuille_Album2.Replace("'", "")))
            Champ(18) = GetStringSQL(Trim(Feuille_Album3.Replace("'", "")))
            '---------------------------------------------------------------------------------------------------
            Using BddTimbres
                ' The UPDATE runs in its own transaction, and Commit is reached only if
                ' ExecuteNonQuery succeeds. Any exception sets Echec, and the user is warned only
                ' after the connection is rebuilt.
                Try
                    ConnectBddTimbres = BddTimbres.BeginTransaction
                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres
                    ' Str$ puts a leading space before a non-negative key, which the SQL parser
                    ' ignores.
                    RequeteBddTimbres.CommandText = "UPDATE Timbres SET Page = " & Champ(10) & ", Utilisateur2 = " & Champ(11) & ", Numero2 = " & Champ(17) & ", Numero3 = " & Champ(18) & " WHERE Clef = " & Str$(TimbreCléTemp)
                    RequeteBddTimbres.ExecuteNonQuery()
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()
                Catch ex As Exception
                    Echec = True
                    BddTimbres.Close()
                End Try
            End Using
            '---------------------------------------------------------------------------------------------------
            ' Evite le verrou d'accès à la base de données suite au Using et Close ci-dessus pour la mise à jour 
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            ' The Using block disposes BddTimbres when it ends, so a new connection to the same
            ' file is created and opened here on both success and failure, before any later query.
            BddTimbres.Open()
            '---------------------------------------------------------------------------------------------------
            If Echec Then
                MsgBox("La mise à jour de l'Album n'a pas pu être enregistrée.", MsgBoxStyle.Exclamation, "Erreur d'enregistrement")
                ' On failure the handler stops before refreshing the album view or changing the
                ' combos.
                Exit Sub
            End If
            ' Si Album incomplet alors on le rafraichit !
            If ListBox_PaysAlbum.SelectedItem = Liste_Pays.SelectedItem Or _
               ListBox_PaysAlbum.SelectedItem = Liste_Lots_Thèmes.SelectedItem Then
                '---------------------------------------------------------------------------------------------------
                ' Mise à jour des pages de l'Album affiché
                PageTemp = ListBox_PagesAlbum.SelectedItem

                ' Clearing the year selection, the page list and the browser before the query
                ' means a failed or empty result leaves a blank album view.
                ListBox_AnnéesAlbum.ClearSelected()
                ListBox_PagesAlbum.Items.Clear()
                WebBrowser_Pages.Navigate(New System.Uri("about:blank"))
                ' This local command hides the shared RequeteBddTimbres only inside this If block.
                ' The call to Modifier_Recherche further down therefore still receives the UPDATE
                ' text.
                Dim RequeteBddTimbres = BddTimbres.CreateCommand
                '---------------------------------------------------------------------------------------------------
                If Liste_Pays.SelectedIndex <> -1 Then
                    ' Pages for a country come only from rows with no Lot. Both queries skip rows
                    ' whose Numero starts with TEXTE and rows whose page is "A définir".
                    RequeteBddTimbres.CommandText = "SELECT DISTINCT Page FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Pays = " + GetStringSQL(Liste_Pays.SelectedItem) + ") And (Lot Is NULL) And (Page <> " + GetStringSQL("A définir") + ") ORDER BY Page"
                End If
                ' When both a country and a lot are selected, this assignment comes second, so the
                ' lot query is the one that runs.
                If Liste_Lots_Thèmes.SelectedIndex <> -1 Then
                    RequeteBddTimbres.CommandText = "SELECT DISTINCT Page FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Lot = " + GetStringSQL(Liste_Lots_Thèmes.SelectedItem) + ") And (Page <> " + GetStringSQL("A définir") + ") ORDER BY Page"
                End If
                Dim Tbl_Page As OleDbDataReader = RequeteBddTimbres.ExecuteReader()
                Do While Tbl_Page.Read = True
                    ' Null pages are skipped. Each page is stripped of apostrophes and formatted
                    ' by GetStringPage before it is listed.
                    If Not IsDBNull(Tbl_Page.GetValue(0)) Then ListBox_PagesAlbum.Items.Add(GetStringPage(Tbl_Page.GetString(0).ToString.Replace("'", "")))
                Loop
                Tbl_Page.Close()

                TabControl_Albums.SelectedIndex = 0
                ' The selection is restored by count: with one page it is selected; with none the
                ' browser and both labels are blanked; with several the page shown before
                ' (PageTemp) is reselected, or the first one if none was shown.
                If ListBox_PagesAlbum.Items.Count = 1 Then
                    ListBox_PagesAlbum.SelectedIndex = 0
                Else
                    If ListBox_PagesAlbum.Items.Count = 0 Then
                        WebBrowser_Pages.Navigate(New System.Uri("about:blank"))
                        Label_Page.Text = ""
                        Label_Page_Multiple.Text = ""
                    Else
                        If Not IsNothing(PageTemp) Then
                            ListBox_PagesAlbum.SelectedItem = PageTemp
                        Else
                            ListBox_PagesAlbum.SelectedIndex = 0 ' Pour éliminer les msgbox inutiles !
                        End If
                    End If
                End If
            End If
            '---------------------------------------------------------------------------------------------------
            If ComboBox_Album.Items.IndexOf(NomAlbum) = -1 And NomAlbum <> "" Then ComboBox_Album.Items.Add(NomAlbum)
            ' A page name not yet offered is added to ListBox3. ComboBox_Page is then rebuilt from
            ' ListBox3 with trimmed texts, so the combo follows ListBox3's order.
            If ComboBox_Page.Items.IndexOf(Page_Album) = -1 And Page_Album <> "" Then
                ListBox3.Items.Add(GetStringPage(Page_Album))
                ComboBox_Page.Items.Clear()
                For x = 0 To ListBox3.Items.Count - 1
                    ComboBox_Page.Items.Add(Trim(ListBox3.Items(x)))
                Next x
            End If
            '---------------------------------------------------------------------------------------------------
            If Not IsNothing(sender) Then
                ' Receives the key, the UPDATE text and the sender's name. Clearing AModifier and
                ' calling Surligner_Composant_Actif afterwards resets the highlight of the edited
                ' control.
                Modifier_Recherche(TimbreCléTemp, RequeteBddTimbres.CommandText, sender.name, 0, 0)
                AModifier = False
                Surligner_Composant_Actif()
            End If
            '---------------------------------------------------------------------------------------------------
        End If
    End Sub

    ''' <summary>
    ''' Picks the hint text from Catal_Collec: with 0 it looks at Liste_Timbres, with 1 at
    ''' Liste_Timbres2. The first two tests exit early. After that, each later test that matches
    ''' overwrites the text, so the last match wins. For example, with Catal_Collec = 0 and only a
    ''' year selected, the message set at 144 is shown.
    ''' </summary>
    Private Sub Bouton_Appliquer_MouseEnter(sender As Object, e As EventArgs)
        If (Catal_Collec = 0 And Liste_Années.SelectedIndex = -1 And Liste_Timbres.SelectedIndex = -1) Then
            Label_Photo.Text = "Applique le Nom de l'Album au Pays ou la Thématique sélectionné."
            Exit Sub
        End If
        If (Catal_Collec = 1 And Liste_Années.SelectedIndex = -1 And Liste_Timbres2.SelectedIndex = -1) Then
            Label_Photo.Text = "Applique le Nom de l'Album au Pays ou la Thématique sélectionnée."
            Exit Sub
        End If
        If Liste_Timbres.SelectedIndex <> -1 Or Liste_Timbres2.SelectedIndex <> -1 Then
            Label_Photo.Text = "Applique le n° de Page ET le Nom de l'Album à la Sélection de Timbre(s)."
        End If
        If (Catal_Collec = 0 And Liste_Timbres.SelectedIndex = -1 And Liste_Années.SelectedIndex <> -1) Then
            Label_Photo.Text = "Applique le Nom de l'Album Sélectionné ou Saisi à la Sélection d'Année(s)."
        End If
        If (Catal_Collec = 1 And Liste_Timbres2.SelectedIndex = -1 And Liste_Années.SelectedIndex <> -1) Then
            Label_Photo.Text = "Applique le Nom de l'Album Sélectionné ou Saisi à la Sélection d'Année(s)."
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no cell is selected. Otherwise it moves to column 7 of the current row,
    ''' then sends F2 before Ctrl+A so the cell is in edit mode before its content is selected.
    ''' </summary>
    Private Sub ModifierLePrixDAchatUnitaireToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModifierLePrixDAchatUnitaireToolStripMenuItem.Click
        If DataGrid_Listes.SelectedCells.Count = 0 Then Exit Sub
        DataGrid_Listes.CurrentCell = DataGrid_Listes.Item(7, DataGrid_Listes.CurrentCell.RowIndex)
        System.Windows.Forms.SendKeys.Send("{F2}")
        System.Windows.Forms.SendKeys.Send("^A")
    End Sub

    ''' <summary>
    ''' Exports the current search to a new Access file. It builds a default name, asks for the
    ''' path, copies the whole database and keeps only the search result as a table named after the
    ''' file. It then asks whether to keep personal and virtual-album data, compacts the file, and
    ''' reopens BddTimbres.
    ''' </summary>
    Private Sub Bouton_Exportmdb_Click(sender As Object, e As EventArgs) Handles Bouton_Exportmdb.Click
        ' Exporte la recherche en cours vers une base de données MS Access !
        ' ---------------------------------------------------------------------------------------------------------------------------
        Dim Nom_Pays_Lots As Object
        Dim Nom_Année As String
        ' ---------------------------------------------------------------------------------------------------------------------------
        If ListBox_Pays_Lots.Items.Count = 0 Then Exit Sub ' Base de données complètement vide !
        ' ---------------------------------------------------------------------------------------------------------------------------
        Nom_Pays_Lots = ListBox_Pays_Lots.SelectedItem
        ' When a name is typed in an enabled ComboBox_Album2, it takes priority over the selected
        ' country or lot.
        If IsNothing(Nom_Pays_Lots) Then Nom_Pays_Lots = "Tous Pays" ' Pout tous les pays depuis le menu Prix Achat à Définir sur catal/albums
        If ComboBox_Album2.Enabled = True And ComboBox_Album2.Text <> "" Then Nom_Pays_Lots = ComboBox_Album2.Text ' Si le nom de l'album est inscrit dans la combo album2
        ' ---------------------------------------------------------------------------------------------------------------------------
        Dim Nom_Recherche_Actuelle As String ' Numéro de la recherche en cours (ex : 01.1872_1926)

        SaveFileDialog1.InitialDirectory = Dossier_Appli & "\Archives\"
        ' ListBox_Années must have a selected item here. "Toutes" becomes an empty year.
        Nom_Année = ListBox_Années.SelectedItem.ToString.Replace("Toutes", "")
        ' Example: "Grande Bretagne" with "Toutes" gives "Grande_Bretagne" + "_" + "" + "_" +
        ' date. The next line collapses the doubled underscore, and the slashes of the short date
        ' become underscores.
        Nom_Recherche_Actuelle = Trim(Nom_Pays_Lots.ToString.Replace("'", "").Replace(" ", "_").Replace(",", "").Replace(";", "") + "_" + Nom_Année + "_" + FormatDateTime(Today, DateFormat.ShortDate).Replace("/", "_") + ".mdb")
        Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("__", "_")
        SaveFileDialog1.FileName = Nom_Recherche_Actuelle
        SaveFileDialog1.Filter = "Base de données MS Access (*.mdb)|*.mdb"
        SaveFileDialog1.Title = "Exporter vers une base de données PHILA-Collector"

        ' A cancelled dialog or an empty name only repaints the form.
        If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Me.Refresh()
        Else
            If SaveFileDialog1.FileName = "" Then
                Me.Refresh()
            Else
                ' For a name without the .mdb extension, every dot in the file name is removed
                ' before ".mdb" is appended.
                If Microsoft.VisualBasic.Right(SaveFileDialog1.FileName, 4).ToUpper() <> ".MDB" Then
                    SaveFileDialog1.FileName = Path.Combine(Path.GetDirectoryName(SaveFileDialog1.FileName), Path.GetFileName(SaveFileDialog1.FileName).Replace(".", ""))
                    SaveFileDialog1.FileName += ".mdb"
                End If

                ' The main connection is closed and disposed before Fichier_Bdd is copied, so the
                ' copy is not blocked by an open handle. It is reopened after the Try, whatever
                ' the outcome.
                BddTimbres.Close()
                BddTimbres.Dispose()

                Try
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    ' Sauvegarde la base de données evec le nom proposé par l'utilisateur
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    Dim Dossier As Object = Mid$(SaveFileDialog1.FileName, 1, InStrRev(SaveFileDialog1.FileName.Replace("/", "\"), "\"))
                    Nom_Recherche_Actuelle = Mid$(SaveFileDialog1.FileName, InStrRev(SaveFileDialog1.FileName.Replace("/", "\"), "\") + 1, Len(SaveFileDialog1.FileName))
                    ' The file name also becomes the table name, which is used unquoted in SELECT
                    ' INTO, UPDATE and DELETE. Characters the Jet SQL would reject are therefore
                    ' removed, and hyphens become underscores. Example: "France (1950-1960).mdb"
                    ' ends as "France1950_1960".
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace(".mdb", "")
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace(".MDB", "")
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace(".", "")
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("'", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("`", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("[", "") ' MS Access et Window (86à ???)
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("]", "") ' MS Access et Window (86à ???)
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("&", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace(" ", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("-", "_") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("(", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace(")", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace(",", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace(";", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace(":", "") ' MS Access
                    Nom_Recherche_Actuelle = Nom_Recherche_Actuelle.Replace("!", "") ' MS Access
                    ' The copy is written under this cleaned name, which can differ from the one
                    ' chosen in the dialog. In the example above the file becomes
                    ' France1950_1960.mdb in the same folder.
                    Dim Nom_Fichier As Object = Trim(Nom_Recherche_Actuelle) + ".mdb"
                    Dim Nom_Onglet As Object = Nom_Fichier.ToString.Replace(".mdb", "")

                    Me.Refresh()

                    ' The whole database is copied, overwriting any existing file, and the tables
                    ' are then reduced inside the copy.
                    System.IO.File.Copy(Fichier_Bdd, Dossier + Nom_Fichier, True)

                    ' ---------------------------------------------------------------------------------------------------------------------------
                    '  Traite la nouvelle BDD
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    BddExport = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Dossier + Nom_Fichier)
                    BddExport.Open()
                    Dim RequeteBddTimbresExport = BddExport.CreateCommand
                    Dim MaRequete_SQL As String = RequeteSQL.ToString
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    ' Analyse du nouveau critère pour intégrer les pays seuls 
                    ' et les années seules dans les bases de données exportées
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    If ListBox_Recherches.SelectedIndex = 39 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                        MaRequete_SQL = RequeteSQL.Replace("(Annee > 1800) ORDER BY Pays, Numero, Clef", "((Annee > 1800) OR (Annee = 1000))")
                    End If
                    If ListBox_Recherches.SelectedIndex = 39 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                        MaRequete_SQL = RequeteSQL.Replace("(Annee > 1800) ORDER BY Annee, Numero, Clef", "((Annee > 1800) OR (Annee = 1001))")
                    End If
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    Dim x As Object = InStr(1, MaRequete_SQL, "WHERE", CompareMethod.Binary)
                    MaRequete_SQL = Mid$(MaRequete_SQL, x, 1024)
                    ' SELECT INTO creates the new table from the matching Timbres rows, so it must
                    ' run before Timbres is dropped below.
                    RequeteBddTimbresExport.CommandText = "SELECT * INTO " + Nom_Onglet + " FROM Timbres " + MaRequete_SQL
                    RequeteBddTimbresExport.ExecuteNonQuery()

                    ' ---------------------------------------------------------------------------------------------------------------------------
                    ' Purge des tables Timbres et Bourse 
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    Try
                        ' Dropping Timbres and Bourse leaves the new table in their place. Errors
                        ' are swallowed, and if dropping Timbres fails, Bourse is not attempted.
                        RequeteBddTimbresExport.CommandText = "DROP TABLE Timbres"
                        RequeteBddTimbresExport.ExecuteNonQuery()
                        RequeteBddTimbresExport.CommandText = "DROP TABLE Bourse"
                        RequeteBddTimbresExport.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    ' Nettoyage de la BDD Export : Neutralisation des champs moins pertinents pour la consultation des bases de données
                    ' Par exemple : Valeur, NbTbrTotal, NbOblitere, Utilisateur3, Observations sans mot-clés
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    Dim Reponse As MsgBoxResult = MsgBoxResult.No
                    ' Answering No sets Valeur, NbTbrTotal and NbOblitere to 0 and clears
                    ' Utilisateur3 on every row with a nonzero Clef. Observation is then cleared
                    ' except where it holds the keywords marker or the row is a TEXTE row.
                    Reponse = MsgBox("Le processus de sauvegarde en cours permet de conserver ou de supprimer les données associées à votre collection." +
                                         Chr(13) + Chr(10) + "Il s'agit des quantités, des valeurs d'achat, des observations sans mot-clé et de la qualité des timbres." +
                                         Chr(13) + Chr(10) + "Désirez-vous conserver vos données personnelles ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Conserver les données personnelles de la Collection ?")
                    If Reponse = MsgBoxResult.No Then
                        RequeteBddTimbresExport.CommandText = "UPDATE " + Nom_Onglet + " SET Valeur = 0, NbTbrTotal = 0, NbOblitere = 0, Utilisateur3 = Null WHERE Clef <> 0"
                        RequeteBddTimbresExport.ExecuteNonQuery()
                        RequeteBddTimbresExport.CommandText = "UPDATE " + Nom_Onglet + " SET Observation = Null WHERE Observation NOT LIKE '%Thèmes et Mots-Clés%' AND Numero NOT LIKE '%TEXTE%'"
                        RequeteBddTimbresExport.ExecuteNonQuery()
                    End If
                    ' ---------------------------------------------------------------------------------------------------------------------------
                    Reponse = MsgBoxResult.No
                    ' Reponse is reset to No so that when the question is not asked
                    ' (ListBox_Années index other than 0), the virtual-album data is removed
                    ' without asking.
                    If ListBox_Années.SelectedIndex = 0 Then ' Quels que soient les critères de recherches, si ceux-ci incluent l'ab partiel, alors on le traite comme une annnnée classique ...
                        Reponse = MsgBox("Le processus de sauvegarde en cours permet de conserver ou de supprimer les données associées à l'Album virtuel." +
                                         Chr(13) + Chr(10) + "Il s'agit des positions des pochettes, des numéros de page, des noms des albums et des TEXTES." +
                                         Chr(13) + Chr(10) + "Désirez-vous conserver les données de l'Album virtuel ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Conserver les données de l'Album virtuel ?")
                    End If
                    If Reponse = MsgBoxResult.No Then
                        ' Clears the virtual-album columns Numero2, Page and Utilisateur2 and
                        ' deletes the TEXTE rows.
                        RequeteBddTimbresExport.CommandText = "UPDATE " + Nom_Onglet + " SET Numero2 = Null, Page = Null, Utilisateur2 = Null WHERE Clef <> 0"
                        RequeteBddTimbresExport.ExecuteNonQuery()
                        RequeteBddTimbresExport.CommandText = "DELETE * FROM " + Nom_Onglet + " WHERE Numero LIKE '%TEXTE%'"
                        RequeteBddTimbresExport.ExecuteNonQuery()
                        ' ---------------------------------------------------------------------------------------------------------------------------
                    End If
                    ' The export connection is closed and disposed before compaction, because
                    ' Compacter_Bdd deletes and replaces this file.
                    BddExport.Close()
                    BddExport.Dispose()
                    Compacter_Bdd(Dossier + Nom_Fichier)

                    ' Removes the intermediate Compact.mdb left in Archives by Compacter_Bdd.
                    If System.IO.File.Exists(Dossier_Appli & "\Archives\Compact.mdb") Then System.IO.File.Delete(Dossier_Appli & "\Archives\Compact.mdb")

                Catch ex As Exception
                    ' On any failure, the export connection is closed if it was created and one
                    ' general message is shown. The copied file stays on disk in whatever state it
                    ' reached.
                    If Not IsNothing(BddExport) Then BddExport.Close()
                    MsgBox("Une erreur est intervenue pendant le processus d'enregistrement de la recherche." + Chr(13) + Chr(10) + "Caractères spéciaux incompatibles avec Microsoft MS Access." + Chr(13) + Chr(10) + "Accès impossible à l'emplacement d'enregistrement." + Chr(13) + Chr(10) + "Autres ... contactez le support. Merci.", MsgBoxStyle.Exclamation, "Erreur d'enregistrement de la recheche")
                End Try
                '---------------------------------------------------------------------------------------------------
                BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                BddTimbres.Open()
                '---------------------------------------------------------------------------------------------------
            End If
        End If
    End Sub
    ' ---------------------------------------------------------------------------------------------------------------------------
    Private Sub Compacter_Bdd(ByVal Bdd_Source As String)
        ' Compacts Bdd_Source with DAO into Archives\Compact.mdb, deletes the source, and copies
        ' the compacted file back under the original name. Every exception is swallowed, so the
        ' caller is never told about a failure. It closes and disposes BddTimbres but does not
        ' reopen it, so callers must do that.
        Try
            Dim BddTemp As DAO.DBEngine

            BddTimbres.Close()
            BddTimbres.Dispose()

            ' Creating Compact.mdb
            If System.IO.File.Exists(Dossier_Appli & "\Archives\Compact.mdb") Then System.IO.File.Delete(Dossier_Appli & "\Archives\Compact.mdb")
            Me.Refresh()

            BddTemp = New DAO.DBEngine
            ' Missing.Value leaves the optional locale, options and password arguments at their
            ' defaults.
            BddTemp.CompactDatabase(Bdd_Source, Dossier_Appli & "\Archives\Compact.mdb", Missing.Value, Missing.Value, Missing.Value)
            System.IO.File.Delete(Bdd_Source)
            System.IO.File.Copy(Dossier_Appli & "\Archives\Compact.mdb", Bdd_Source, True)

            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the result text in Texte_Temp2 before changing it. The export button is disabled when
    ''' no search is selected or the grid is empty, and this handler never re-enables it. The hint
    ''' names the album or the country/lot, the period and the search.
    ''' </summary>
    Private Sub Bouton_Exportmdb_MouseEnter(sender As Object, e As EventArgs) Handles Bouton_Exportmdb.MouseEnter
        Texte_Temp2 = TextBox_Résultat.Text
        Dim Nom_Pays_Lots As Object
        Dim AnnéePlus As String
        Dim AnneeMax As String
        Dim AlbumVirtuel As String
        ' -----------------------------------------------------------------------
        If ListBox_Recherches.SelectedIndex = -1 Then
            Bouton_Exportmdb.Enabled = False
            Exit Sub
        Else
            If DataGrid_Listes.Rows.Count = 0 Then Bouton_Exportmdb.Enabled = False
        End If
        ' -----------------------------------------------------------------------
        If Choix_Pays_Lots2 = "" Then Exit Sub

        Nom_Pays_Lots = CStr(ListBox_Années.SelectedItem)
        '--------------------------------------------------------------------------------------------------------------------
        ' CODE modifié afin de bloquer l'ajout de la période depuis ... jusqu'à car trop de bugs dans les codes en présence d'
        ' albums virtuels et d'années décalées pour quelques pays et non à d'autres dans le cadre des thématiques.
        ' Je peux malgré tout text_changed la variable AnneeMax si besoin est depuis le niveau 1
        '--------------------------------------------------------------------------------------------------------------------
        If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
            '------------------------------------------------------------------------------------------------------------------
            ' S'il ne reste qu'une année ou l'album partiel, je ne conserve que l'année de début ...
            '------------------------------------------------------------------------------------------------------------------
        Else
            ' With several years selected, the latest one is found by string comparison starting
            ' from "1800", which orders four-digit years correctly. Example: "1950", "1958",
            ' "1962" selected, with "1950" as SelectedItem, gives "1950 à 1962".
            AnneeMax = "1800"
            For Each AnnéePlus In ListBox_Années.SelectedItems
                If AnnéePlus > AnneeMax Then AnneeMax = AnnéePlus
            Next
            Nom_Pays_Lots = CStr(ListBox_Années.SelectedItem) + " à " + AnneeMax
        End If
        '------------------------------------------------------------------------------------------------------------------
        AlbumVirtuel = ComboBox_Album2.Text
        ' For the search at index 15 the label uses the ComboBox_Album2 text. Otherwise it uses
        ' the ListBox_Pays_Lots selection, provided Choix_Pays_Lots2 is in Liste_Pays or
        ' Liste_Lots_Thèmes; if it is in neither, the text is left unchanged. Right with Length -
        ' 5 drops the first five characters of the search label, so "12 - X" shows as "X".
        If ListBox_Recherches.SelectedIndex = 15 Then
            TextBox_Résultat.Text = ("" + Chr(13) + Chr(10) + "Exporter le résultat de la dernière recherche effectuée " + Chr(13) + Chr(10) + "SANS appliquer le filtre sélectionné " + Chr(13) + Chr(10) + "« " + AlbumVirtuel + " / " + Nom_Pays_Lots + " / " + Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) + " »" + Chr(13) + Chr(10) + "dans une base de données MS Access sous le dossier " + Dossier_Appli & "\Archives\")
            Exit Sub
        End If
        If Not Liste_Pays.Items.IndexOf(Choix_Pays_Lots2) = -1 Then
            TextBox_Résultat.Text = ("" + Chr(13) + Chr(10) + "Exporter le résultat de la dernière recherche effectuée " + Chr(13) + Chr(10) + "SANS appliquer le filtre sélectionné " + Chr(13) + Chr(10) + "« " + CStr(ListBox_Pays_Lots.SelectedItem) + " / " + Nom_Pays_Lots + " / " + Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) + " »" + Chr(13) + Chr(10) + "dans une base de données MS Access sous le dossier " + Dossier_Appli & "\Archives\")
            Exit Sub
        End If
        If Not Liste_Lots_Thèmes.Items.IndexOf(Choix_Pays_Lots2) = -1 Then
            TextBox_Résultat.Text = ("" + Chr(13) + Chr(10) + "Exporter le résultat de la dernière recherche effectuée " + Chr(13) + Chr(10) + "SANS appliquer le filtre sélectionné " + Chr(13) + Chr(10) + "« " + CStr(ListBox_Pays_Lots.SelectedItem) + " / " + Nom_Pays_Lots + " / " + Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) + " »" + Chr(13) + Chr(10) + "dans une base de données MS Access sous le dossier " + Dossier_Appli & "\Archives\")
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Restores the text saved on MouseEnter, undoing the hint.
    ''' </summary>
    Private Sub Bouton_Exportmdb_MouseLeave(sender As Object, e As EventArgs) Handles Bouton_Exportmdb.MouseLeave
        TextBox_Résultat.Text = Texte_Temp2
    End Sub


End Class
