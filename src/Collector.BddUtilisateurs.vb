' Handles the stamp image grid and the switching and renaming of users and collections on the main
' form. TriBDD reorders the rows of DataGridView_BddImages by the date in column 6, flipping
' between two orders on each call, and Affecter_Drapeaux refills the icons in column 3 from the
' file type and name. Selecting a collection archives the working Timbres.mdb under the previous
' index in Ancien_Bdd, copies in the archive for the new index, upgrades its field sizes and
' reopens the BddTimbres connection before reloading the lists. The rename buttons check that a
' name is unique before storing it with Ecrire_Ini, and the Start flag decides whether selection
' changes are written to the ini file.
Imports System.Drawing.Rectangle
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Security

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Gestion des timbres"

    ' Tri par date de Bdd Images
    Private Sub TriBDD()
        ' Pour toute la grille

        Dim iNbLignes As Object = DataGridView_BddImages.Rows.Count

        ' An empty grid returns here, before the selection, import button and info text are
        ' touched.
        If iNbLignes = 0 Then
            Exit Sub
        End If

        ' Rows are about to be rewritten in place, so a selection would point at different content
        ' afterwards; import is disabled and the info text is set back to the no-selection
        ' message.
        DataGridView_BddImages.ClearSelection()
        Bouton_ImportBdd.Enabled = False
        TextBox_InfoPartage.Text = "Aucun fichier à importer n'est sélectionné."

        ' Si trié par date actuel, alors trier par date inverse
        '————————————————————————————————————————————————————————————————————————

        Dim ValDate(iNbLignes - 1) As DateTime
        Dim ValDate2(iNbLignes - 1) As DateTime
        ' Valeurs takes a copy of the 12 columns of every row before any row is overwritten,
        ' because writing the sorted rows back would otherwise destroy values still to be read.
        ' Classement column 0 holds the original index and column 1 receives the sorted order.
        Dim Valeurs(iNbLignes - 1, 11) As String
        Dim Classement(iNbLignes - 1, 1) As Integer

        ' Enregistrement et classement
        '—————————————————————————————

        Dim i, j, k, l, m As Integer

        For i = 0 To iNbLignes - 1
            For j = 0 To 11
                If j <> 3 Then
                    Valeurs(i, j) = DataGridView_BddImages.Item(j, i).Value
                Else
                    ' Column 3 holds an image, so slot 3 takes the text of column 9 instead.
                    ' Column 3 is skipped when writing back, so images stay at their row position
                    ' and do not follow their row.
                    Valeurs(i, j) = DataGridView_BddImages.Item(9, i).Value
                End If
            Next j
            ' Enregistre l'index d'origine
            Classement(i, 0) = i
        Next i

        ' The file selector index is saved and set to 0 while the rows are reordered; it is put
        ' back after the grid has been rewritten.
        l = ComboBox_Fichier.SelectedIndex
        ComboBox_Fichier.SelectedIndex = 0

        ' Rend toutes les lignes visibles
        For i = 0 To DataGridView_BddImages.RowCount - 1
            ' With every row visible, the Visible test below depends only on whether column 6
            ' holds a date.
            DataGridView_BddImages.Rows(i).Visible = True
        Next i

        ' Classement des dates valides croissantes
        For i = 0 To iNbLignes - 1
            ' Insertion ranking: ValDate2 starts filled with DateTime.MinValue, and each dated row
            ' is inserted before the first slot holding an older date, so slots end up newest
            ' first and equal dates follow the ones already placed. Column 6 text is converted to
            ' a date implicitly, so text that is not a date raises an exception that this method
            ' does not catch.
            If DataGridView_BddImages.Rows(i).Visible And DataGridView_BddImages.Item(6, i).Value <> "" Then
                ValDate(i) = DataGridView_BddImages.Item(6, i).Value
                m = m + 1
                For j = 0 To iNbLignes - 1
                    If ValDate2(j) < ValDate(i) Then
                        ' Shifts slots j and below down by one to open slot j; the last slot is
                        ' dropped, which can only hold an unused MinValue because at most m of the
                        ' iNbLignes slots are filled.
                        For k = iNbLignes - 2 To j Step -1
                            ValDate2(k + 1) = ValDate2(k)
                            Classement(k + 1, 1) = Classement(k, 1)
                        Next

                        ValDate2(j) = ValDate(i)
                        Classement(j, 1) = i
                        ' Setting j to its final value makes the For loop end after this pass, so
                        ' a date is inserted only once.
                        j = iNbLignes - 1
                    End If
                Next j
            End If
        Next i

        ' Undated rows take the remaining slots after the m ranked rows, in grid order.
        For i = 0 To iNbLignes - 1
            If Not (DataGridView_BddImages.Rows(i).Visible And DataGridView_BddImages.Item(6, i).Value <> "") Then
                Classement(m, 1) = i
                m = m + 1
            End If
        Next i

        ' Remplir la grille par date croissante (Juste pour mémoire)
        '———————————————————————————————————————————————————————————

        If Not TriDate2Utilisé Then
            TriDate2Utilisé = True
            For i = 1 To iNbLignes
                DataGridView_BddImages.Item(0, i - 1).Value = Valeurs(Classement(i - 1, 1), 0)
                DataGridView_BddImages.Item(1, i - 1).Value = Valeurs(Classement(i - 1, 1), 1)
                DataGridView_BddImages.Item(2, i - 1).Value = Valeurs(Classement(i - 1, 1), 2)
                DataGridView_BddImages.Item(4, i - 1).Value = Valeurs(Classement(i - 1, 1), 4)
                DataGridView_BddImages.Item(5, i - 1).Value = Valeurs(Classement(i - 1, 1), 5)
                DataGridView_BddImages.Item(6, i - 1).Value = Valeurs(Classement(i - 1, 1), 6)
                DataGridView_BddImages.Item(7, i - 1).Value = Valeurs(Classement(i - 1, 1), 7)
                DataGridView_BddImages.Item(8, i - 1).Value = Valeurs(Classement(i - 1, 1), 8)
                DataGridView_BddImages.Item(9, i - 1).Value = Valeurs(Classement(i - 1, 1), 9)
                DataGridView_BddImages.Item(10, i - 1).Value = Valeurs(Classement(i - 1, 1), 10)
                DataGridView_BddImages.Item(11, i - 1).Value = Valeurs(Classement(i - 1, 1), 11)
            Next
            ComboBox_Fichier.SelectedIndex = l
            ' Remplir la grille par date décroissante
            '————————————————————————————————————————

        Else
            TriDate2Utilisé = False
            ' Grid row iNbLignes - i takes slot i - 1, so with 3 rows, row 0 gets slot 2 (the last
            ' undated row) and row 2 gets slot 0 (the newest date).
            For i = iNbLignes To 1 Step -1
                DataGridView_BddImages.Item(0, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 0)
                DataGridView_BddImages.Item(1, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 1)
                DataGridView_BddImages.Item(2, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 2)
                DataGridView_BddImages.Item(4, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 4)
                DataGridView_BddImages.Item(5, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 5)
                DataGridView_BddImages.Item(6, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 6)
                DataGridView_BddImages.Item(7, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 7)
                DataGridView_BddImages.Item(8, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 8)
                DataGridView_BddImages.Item(9, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 9)
                DataGridView_BddImages.Item(10, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 10)
                DataGridView_BddImages.Item(11, iNbLignes - i).Value = Valeurs(Classement(i - 1, 1), 11)
            Next
            ComboBox_Fichier.SelectedIndex = l
        End If

        For i = 0 To iNbLignes - 1
            ' Rows whose column 7 names a .mdb or .exe file get an AliceBlue background and all
            ' others are set back to white, so colours follow the moved content.
            If InStr(DataGridView_BddImages.Item(7, i).Value, ".mdb") Or InStr(DataGridView_BddImages.Item(7, i).Value, ".exe") Then
                DataGridView_BddImages.Rows(i).DefaultCellStyle.BackColor = Color.AliceBlue
            Else
                DataGridView_BddImages.Rows(i).DefaultCellStyle.BackColor = Color.White
            End If
        Next

        DataGridView_BddImages.Refresh()

        ' Scrolls to the last row when it is visible; the count check keeps an empty grid from
        ' indexing row -1.
        If (DataGridView_BddImages.Rows.Count - 1) >= 0 Then
            If DataGridView_BddImages.Rows((DataGridView_BddImages.Rows.Count - 1)).Visible Then
                DataGridView_BddImages.FirstDisplayedScrollingRowIndex = DataGridView_BddImages.Rows.Count - 1
            End If
        End If

    End Sub

    ' On réaffecte certaines images (car elles ont pu changer) mais cela est intrusif sur le temps !!!!!
    ' On utilise ici des miniatures pour aller vite.
    '——————————————————————————————————————————————————

    Private Sub Affecter_Drapeaux()

        ' Flag thumbnails are looked up in this folder under the text of column 9 followed by
        ' ".bmp".
        Dim Répertoire As String = Dossier_Appli & "\Photos\Drapeaux\"
        Dim Image_Bmp_GAB = My.Resources.Transparent
        Dim File_Bmp_Thumbnail As String

        Dim DerLign As Integer = DataGridView_BddImages.RowCount - 1
        Dim lig As Integer

        Try
            ' Rows are processed only when DerLign >= 0, so an empty grid is skipped.
            If DerLign >= 0 Then
                ' Rows are handled from last to first, and each row's column 3 is first reset to
                ' the transparent image so an icon left from an earlier call does not remain.
                For lig = DerLign To 0 Step -1
                    DataGridView_BddImages.Item(3, lig).Value = My.Resources.Transparent

                    ' Only visible rows whose column 7 contains ".mdb" look for a flag file;
                    ' hidden rows and other files fall to the generic icons below.
                    If InStr(DataGridView_BddImages.Item(7, lig).Value, ".mdb") And DataGridView_BddImages.Rows(lig).Visible Then
                        File_Bmp_Thumbnail = Répertoire & DataGridView_BddImages.Item(9, lig).Value & ".bmp"
                        If IO.File.Exists(File_Bmp_Thumbnail) Then
                            ' GetThumbnailImage returns a new 20 x 14 image that is stored in the
                            ' cell, so the image read from the stream is disposed in Finally and
                            ' the Using block closes the file.
                            Using Stream As New FileStream(File_Bmp_Thumbnail, FileMode.Open)
                                Image_Bmp_GAB = Image.FromStream(Stream)      ' Image_Bmp_GAB à été élaboré à 20 x 14
                                Try
                                    DataGridView_BddImages.Item(3, lig).Value = Image_Bmp_GAB.GetThumbnailImage(20, 14, Nothing, New System.IntPtr)
                                Finally
                                    Image_Bmp_GAB.Dispose()
                                End Try
                            End Using
                        Else
                            ' When no flag file exists, a row whose column 1 contains "ALBUM" gets
                            ' a 16 x 16 folder icon; otherwise it stays transparent.
                            If InStr(DataGridView_BddImages.Item(1, lig).Value, "ALBUM") Then
                                DataGridView_BddImages.Item(3, lig).Value = My.Resources.folder2.GetThumbnailImage(16, 16, Nothing, New System.IntPtr)
                            End If
                        End If
                    Else
                        ' These tests run in order and each can overwrite the previous one, so a
                        ' column 1 containing "DRAPEAUX" ends with the pen icon even for a .pdf
                        ' file.
                        If InStr(DataGridView_BddImages.Item(7, lig).Value, ".pdf") Then
                            DataGridView_BddImages.Item(3, lig).Value = My.Resources.pdf_rouge.GetThumbnailImage(20, 14, Nothing, New System.IntPtr)
                        End If
                        If InStr(DataGridView_BddImages.Item(7, lig).Value, ".exe") Then
                            DataGridView_BddImages.Item(3, lig).Value = My.Resources.stylo_petit.GetThumbnailImage(16, 16, Nothing, New System.IntPtr)
                        End If
                        If InStr(DataGridView_BddImages.Item(1, lig).Value, "DRAPEAUX") Then
                            DataGridView_BddImages.Item(3, lig).Value = My.Resources.stylo_petit.GetThumbnailImage(16, 16, Nothing, New System.IntPtr)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception ends the whole pass: rows not yet reached, which have lower indices,
            ' keep the image they had before.
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Gestion des utilisateurs et de la base de données"

    Private Sub CheckedList_Utilisateurs_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles CheckedList_Utilisateurs.MouseDoubleClick

        Dim Index As Integer

        ' Double-clicking checks the selected item; this handler never unchecks it.
        Index = CheckedList_Utilisateurs.SelectedIndex   ' Ligne sélectionnée
        CheckedList_Utilisateurs.SetItemChecked(Index, True) ' Coche ou décohe toutes les cases d'un seul coup

    End Sub

    Private Sub CheckedList_Utilisateurs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedList_Utilisateurs.SelectedIndexChanged

        Dim U_Index, i As Integer

        U_Index = CheckedList_Utilisateurs.SelectedIndex
        ' SelectedIndex is -1 when the selection is cleared, and nothing is changed then.
        If U_Index = -1 Then Exit Sub

        ' The first five items are unchecked, then only the selected one is checked again, so
        ' exactly one user is checked; the list must hold at least five items.
        For i = 1 To 5
            CheckedList_Utilisateurs.SetItemChecked(i - 1, False)
        Next

        CheckedList_Utilisateurs.SetItemChecked(U_Index, True)      ' Coche ou décohe toutes les cases d'un seul coup

        ' Changement de Modification utilisateur dans le titre
        '—————————————————————————————————————————————————————

        TextBox_Utilisateur.Text = CheckedList_Utilisateurs.SelectedItem

        ' The ini file is written only when Start is 1.
        If Start = 1 Then
            Ecrire_Ini()
        End If

        Me.Text = " PHILA-Collector - " & TextBox_Bdd.Text & " / " & TextBox_Utilisateur.Text
        TextBox_Utilisateur.Focus()    ' Pour que l'effet OnLostFocus se produise pour bien cliquer sur le bouton

        Label_Compte.Text = TextBox_Utilisateur.Text

    End Sub

    Private Sub CheckedList_Collections_DoubleClick(sender As Object, e As EventArgs) Handles CheckedList_Collections.DoubleClick

        Dim Index As Integer
        Index = CheckedList_Collections.SelectedIndex   ' Ligne sélectionnée
        CheckedList_Collections.SetItemChecked(Index, True) ' Coche ou décohe toutes les cases d'un seul coup

    End Sub

    Private Sub CheckedList_Collections_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedList_Collections.SelectedIndexChanged

        Dim C_Index As Integer
        Dim i As Integer

        Dim Db As DAO.DBEngine
        Dim Bd As DAO.Database
        Dim Test As Integer
        Dim TableDef As DAO.TableDef

        ' While Start is 0, a selection change only resets the cursor and loads nothing.
        If Start = 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        C_Index = CheckedList_Collections.SelectedIndex

        ' Reselecting the current collection only checks it again and puts its name in the text
        ' box for editing, with no file copy or reload.
        If C_Index = Ancien_Bdd Then    ' Sélection d'item existant
            CheckedList_Collections.SetItemChecked(C_Index, True)
            TextBox_Bdd.Text = CheckedList_Collections.SelectedItem
            TextBox_Bdd.Focus()
            TextBox_Bdd.SelectAll()
            Exit Sub
        End If

        If C_Index = -1 Then Exit Sub

        ' The list is disabled during the switch and enabled again on every exit path below, which
        ' prevents a second switch from starting while files are being copied.
        Label_Patienter2.Visible = True
        CheckedList_Collections.Enabled = False

        ListBox_Pays_Lots.SelectedIndex = -1                ' Met listBox sélection à -1
        ListBox_Années.SelectedIndex = -1                   ' Met listBox sélection à -1
        ' -1 marks that no album page, year or binder has been chosen yet in the newly loaded
        ' collection.
        Ancien_Index_Page_Album = -1
        Ancien_Index_Année_Album = -1
        Ancien_Index_Classeur_Album = -1

        ' Si aucun timbre, met l'image du timbre sur l'image type d'absence de timbre
        '————————————————————————————————————————————————————————————————————————

        PictureBox_Timbre.Image = My.Resources.phila_no_picture
        PictureBox_Timbre.ImageLocation = ""
        PictureBox_Timbre.Refresh()

        ' Initialisation des variables du cadre détail
        '—————————————————————————————————————————————

        Raz_Détails()

        ' Initialiser les ComboBox modifiables
        '—————————————————————————————————————

        ComboBox_Graveur.Items.Clear()
        ComboBox_Dessinateur.Items.Clear()
        ComboBox_Impression.Items.Clear()
        ComboBox_Dentelure.Items.Clear()
        ComboBox_Album.Items.Clear()
        ComboBox_Page.Items.Clear()

        Try

            ' The working connection is closed and a short pause is taken before the working
            ' database file is copied. The archive name uses Trim(Str(n)) because Str puts a
            ' leading space before a positive number: with Ancien_Bdd = 3 the copy is
            ' Archives\Timbres3.mdb.
            If IO.File.Exists(Fichier_Bdd) Then
                BddTimbres.Close()
                Attente_Secondes(0.2)

                ' Copie de la Bdd en cours dans le répertoire Archives
                '—————————————————————————————————————————————————————

                System.IO.File.Copy(Dossier_Appli & "\Timbres.mdb", Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb", True)

            Else
                Label_Patienter2.Visible = False
                CheckedList_Collections.Enabled = True
                Exit Sub
            End If

            ' Copie la Bdd correspondant à l'index  actuel
            '—————————————————————————————————————————————

            If IO.File.Exists(Dossier_Appli & "\Archives\Timbres" & Trim(Str(C_Index)) & ".mdb") Then
                ' The archive of the chosen index overwrites the working Timbres.mdb.
                System.IO.File.Copy(Dossier_Appli & "\Archives\Timbres" & Trim(Str(C_Index)) & ".mdb", Dossier_Appli & "\Timbres.mdb", True)
            Else
                ' An index that has no archive yet starts from the blank template Vide.mdb.
                If IO.File.Exists(Dossier_Appli & "\Archives\Vide.mdb") Then
                    System.IO.File.Copy(Dossier_Appli & "\Archives\Vide.mdb", Dossier_Appli & "\Timbres.mdb", True)
                Else
                    ' When neither the archive nor Vide.mdb exists, the switch stops and the
                    ' previous collection stays loaded.
                    TextBox_Sauve.Text = "La base de données Vide.mdb est absente. Création de cette base abandonnée."
                    ' The working file was not replaced, so the connection is reopened on it.
                    ' Setting SelectedIndex back to Ancien_Bdd raises this handler again, which
                    ' then takes the same-collection branch and returns.
                    BddTimbres.Open()
                    Label_Patienter2.Visible = False
                    CheckedList_Collections.Enabled = True
                    CheckedList_Collections.SelectedIndex = Ancien_Bdd
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If

            ' Ouvrir Timbres pour le compacter
            '—————————————————————————————————

            Db = New DAO.DBEngine
            ' A DAO engine opens the file just copied, separately from the OleDb connection, for
            ' the schema changes below.
            Bd = Db.Workspaces(0).OpenDatabase(Application.StartupPath & "\Timbres.mdb")

            Try
                ' Augmente le nombre maximal de verrous par fichier car pose pb de compact sur les gros fichiers
                Db.SetOption(DAO.SetOptionEnum.dbMaxLocksPerFile, 50000)

                TableDef = Bd.TableDefs("Timbres")

                ' A Numero size of 16 marks a database that is already upgraded; any other size
                ' alters the three columns, so later switches to that file skip the ALTER
                ' statements.
                Test = TableDef.Fields("Numero").Size

                ' Teste si mise à niveau en cours pour longueur du champs Numero: 
                If Test <> 16 Then
                    Bd.Execute("ALTER TABLE Timbres ALTER COLUMN Numero TEXT(16)")          ' Pour les noms des fichiers en long
                    Bd.Execute("ALTER TABLE Timbres ALTER COLUMN Observation MEMO")         ' Pour l'annonce des nouveautés en long
                    Bd.Execute("ALTER TABLE Timbres ALTER COLUMN Description MEMO")         ' Pour les descriptifs des timbres en long
                End If
                ' Bd is closed in both the success and the error path before the OleDb connection
                ' is opened on the same file.
                Bd.Close()
            Catch Errsysteme As Exception
                ' A failed upgrade is only reported; the switch goes on with the file as it is.
                TextBox_Sauve.Text = "La mise à jour des tailles de champs de Timbres.mdb a échoué : " & Errsysteme.Message
                Bd.Close()
            End Try

            ' Connection à la bdd timbres
            '————————————————————————————

            BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            ' The new connection replaces the one closed before the copy, and everything loaded
            ' after this point reads the newly copied collection.
            BddTimbres.Open()

            ' Initialisation de variables
            '————————————————————————————

            DataGrid_Listes.Rows.Clear()
            ListBox_Pays_Lots.Items.Clear()
            ListBox_Années.Items.Clear()
            TextBox_Résultat.Text = ""
            ComboBox_Filtrer_Recherche.SelectedIndex = 0
            ComboBox_Filtrer_Recherche.Enabled = False

            ' Remettre les compteurs à zéro
            '——————————————————————————————

            Valeur_Totale = 0
            Nb_Total_Réf = 0
            Nb_Total_Oblitérés = 0
            Prix_Total = 0
            TextBox_Résultat.Text = ""

            ' Charger la bonne bdd et effectuer le travail d'initialisation habituel
            '——————————————————————————————————————————————————————————————————————

            Maj_Catalogue()
            Effacer_Albums()
            Raz_Détails()
            Drapeau1()

            ' The first country is selected when there is one; otherwise the country choice and
            ' its flag are cleared.
            If Liste_Pays.Items.Count <> 0 Then
                Liste_Pays.SelectedIndex = 0
            Else
                Liste_Pays.SelectedIndex = -1
                Choix_Pays = ""
                PictureBox_Drapeau1.Visible = False
            End If

            ' A lot or theme is selected only when the collection has no country at all.
            If Liste_Pays.Items.Count = 0 And Liste_Lots_Thèmes.Items.Count <> 0 Then
                Liste_Lots_Thèmes.SelectedIndex = 0
            Else
                Liste_Lots_Thèmes.SelectedIndex = -1
                Choix_Lot = ""
            End If

            If Liste_Années.Items.Count <> 0 Then
                Liste_Années.SelectedIndex = 0
            Else
                Liste_Années.SelectedIndex = -1
            End If

            ' Liste_Timbres2 is preferred; only when it is empty is Liste_Timbres selected, in
            ' catalogue mode "C" and with the catalogue colour.
            If Liste_Timbres2.Items.Count <> 0 Then
                Liste_Timbres2.SelectedIndex = 0
            ElseIf Liste_Timbres.Items.Count <> 0 Then
                Liste_Sélectionnée = "C"
                Liste_Timbres.SelectedIndex = 0
                Afficher_Listes_Timbres("CATALOGUE")
                Liste_Timbres.BackColor = Color_Catalogue
            End If

            Sélection_Auto()

            ' Coche la case
            '——————————————

            For i = 1 To 10
                ' The first ten items are unchecked so that only the new collection stays checked;
                ' the list must hold at least ten items.
                CheckedList_Collections.SetItemChecked(i - 1, False)
            Next

            ' Coche ou décohe toutes les cases d'un seul coup
            CheckedList_Collections.SetItemChecked(C_Index, True)

            TextBox_Sauve.Text = CheckedList_Collections.SelectedItem & "." & vbCrLf & Fichier_Bdd
            TextBox_Bdd.Text = CheckedList_Collections.SelectedItem
            TextBox_Bdd.SelectAll()

            If Start = 1 Then
                Ecrire_Ini()
            End If

            ' Changement de Modification dans le titre
            '—————————————————————————————————————————

            Me.Text = " PHILA-Collector - " & TextBox_Bdd.Text & " / " & TextBox_Utilisateur.Text

            ' Ancien_Bdd changes only after a complete load; the next switch archives the working
            ' file under this index and the labels below use it.
            Ancien_Bdd = C_Index

            TextBox_Bdd.Focus()    ' Pour que l'effet OnLostFocus se produise pour bien cliquer sur le bouton

            ' The restore label shows the date and time of the manual export archive for this
            ' index when one exists.
            If IO.File.Exists(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb") Then
                Label_Restaurer.Text = "Restaurer la dernière archive manuelle Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb du " & FormatDateTime(IO.File.GetLastWriteTime(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.LongDate) & " à " & FormatDateTime(IO.File.GetLastWriteTime(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.ShortTime)
            Else
                Label_Restaurer.Text = "Restaurer la dernière archive manuelle de Timbres.mdb (Pas de sauvegarde disponible)"
            End If

            Label_Exporter.Text = "Copier le catalogue et la Collection dans ...\ Archives \ Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"

            ' Vider la grille BddImage pour prochain remplissage à la demande
            '————————————————————————————————————————————————————————————————

            DataGridView_BddImages.Rows.Clear()

        Catch ex As Exception
            ' After an exception the remaining steps are skipped; if it came before Ancien_Bdd was
            ' updated, the next switch still archives under the previous index.
            CheckedList_Collections.Enabled = True
        End Try

        ' This cleanup runs after a successful switch and after a caught exception alike.
        Label_Patienter2.Visible = False
        CheckedList_Collections.Enabled = True
        Me.Refresh()
        Me.Cursor = Cursors.Default

        ' These three flags are set after every switch that reaches this point, including one
        ' whose Try block failed.
        EntréeRecherche = True
        AlbumsModif = True
        GridMofif = True

    End Sub

    ' Renommer une collection
    '————————————————————————

    Private Sub Bouton_Renommer_Bdd_Click(sender As Object, e As EventArgs) Handles Bouton_Renommer_Bdd.Click

        Dim Index As Integer = CheckedList_Collections.SelectedIndex
        Dim Bdd_Temp As String = Trim(TextBox_Bdd.Text)
        Dim Trouvé As Boolean

        ' Nothing is renamed when the trimmed text equals the current name of the selected entry.
        If Bdd_Temp <> CheckedList_Collections.Items(Index) Then

            ' The new name is compared without regard to case against all ten entries, including
            ' the selected one, so a change in letter case alone is refused.
            For i = 0 To 9
                If CheckedList_Collections.Items(i).ToString.ToLower = Bdd_Temp.ToLower Then
                    Trouvé = True
                End If
            Next

            ' A name that is already used or empty is refused; an accepted name is stored in the
            ' list and then in the ini file.
            If Not Trouvé And Bdd_Temp <> "" Then
                CheckedList_Collections.Items(Index) = Bdd_Temp
                Ecrire_Ini()

                ' sBdd takes the text box value after a successful rename, and the title is
                ' rebuilt from sBdd and sUtilisateur.
                sBdd = TextBox_Bdd.Text
                Me.Text = " PHILA-Collector - " & sBdd & " / " & sUtilisateur

                TextBox_Sauve.Text = CheckedList_Collections.SelectedItem & "." & vbCrLf & Fichier_Bdd

            Else
                ' "Vide" is substituted only for display in the message; the text box then reverts
                ' to the stored name.
                If Bdd_Temp = "" Then Bdd_Temp = "Vide"
                MsgBox("Le nom de base de données < " & Bdd_Temp & " > est déjà utilisé ou est incorret." & vbCrLf & "Veuillez corriger votre saisie.", vbExclamation, "Nom de base de données déjà utilisé")
                TextBox_Bdd.Text = CheckedList_Collections.Items(Index)
            End If

        End If

        TextBox_Bdd.Focus()
        TextBox_Bdd.Refresh()
        TextBox_Bdd.SelectAll()

    End Sub

    ' Renommer un utilisateur
    '————————————————————————

    Private Sub Bouton_Renommer_Utilisateur_Click(sender As Object, e As EventArgs) Handles Bouton_Renommer_Utilisateur.Click

        Dim Index As Integer = CheckedList_Utilisateurs.SelectedIndex
        Dim Trouvé As Boolean

        ' sUtilisateur is assigned before validation. After a rejection it is set back to the name
        ' kept in the list.
        sUtilisateur = Trim(TextBox_Utilisateur.Text)
        ' Nothing changes when the trimmed name equals the selected user's current name.
        If sUtilisateur <> CheckedList_Utilisateurs.Items(Index) Then

            ' The check covers all five user entries without regard to case, the selected one
            ' included, so a change in letter case alone is refused.
            For i = 0 To 4
                If CheckedList_Utilisateurs.Items(i).ToString.ToLower = sUtilisateur.ToLower Then
                    Trouvé = True
                End If
            Next

            ' An accepted name replaces the list entry, updates the title and is saved with
            ' Ecrire_Ini.
            If Not Trouvé And sUtilisateur <> "" Then
                CheckedList_Utilisateurs.Items(Index) = sUtilisateur
                Me.Text = " PHILA-Collector - " & sBdd & " / " & sUtilisateur
                Ecrire_Ini()
            Else
                ' "Pseudo à renseigner" is used only for the message; both the text box and
                ' sUtilisateur are then reset to the name kept in the list.
                If sUtilisateur = "" Then sUtilisateur = "Pseudo à renseigner"
                MsgBox("Le nom d'utilisateur < " & sUtilisateur & " > est déjà utilisé ou est incorret." & vbCrLf & "Veuillez corriger votre saisie.", vbExclamation, "Nom d'utilisateur déjà utilisé")
                TextBox_Utilisateur.Text = CheckedList_Utilisateurs.Items(Index)
                sUtilisateur = CheckedList_Utilisateurs.Items(Index)
            End If

        End If

        ' Focus and selection return to the text box in every case, so the name can be typed again
        ' at once.
        TextBox_Utilisateur.Focus()
        TextBox_Utilisateur.Refresh()
        TextBox_Utilisateur.SelectAll()

    End Sub

#End Region

End Class
