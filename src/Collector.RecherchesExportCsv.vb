' Handles menu, button and mouse events of the collection form: it changes the case of the active
' control's selected text, deletes the displayed front or back stamp photo with its miniature,
' marks stamps that have images in the Timbres database, and exports the search grid as
' §-separated text. Export depends on a MouseEnter on the export button having run first. That
' handler saves TextBox_Résultat into Texte_Temp2 before it overwrites the box with a description
' of the filter, and the Click handler then writes those saved lines as the file header. The
' marking routine walks the selected years one at a time and reselects each one alone. It updates
' each year in its own transaction on BddTimbres and reopens the connection afterwards. Shared
' form state such as Fichier_Photo, Choix_Pays and Dossier_Appli drives the file paths throughout.
Imports System.IO
Imports System.Text
Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox_ContextMenuStrip6_Click(sender As Object, e As EventArgs) Handles ComboBox_ContextMenuStrip6.Click
        Dim ctl As Object

        Dim sl As String
        ctl = ActiveControl
        'Change en majuscules les mots en surbrillance
        If InStr(ctl.name, "CheckBox_") > 0 Then Exit Sub
        If ctl.Text = "" Then Exit Sub
        sl = ctl.SelectedText
        If sl = "" Then Exit Sub
        ' String.Replace changes every occurrence of the selected text in the whole value, not
        ' only the highlighted one, e.g. selecting "de" in "de la de" gives "DE la DE".
        ctl.Text = ctl.Text.Replace(sl, sl.ToUpper)
        ctl.Text = Trim(ctl.Text)

    End Sub

    Private Sub ComboBox_ContextMenuStrip7_Click(sender As Object, e As EventArgs) Handles ComboBox_ContextMenuStrip7.Click
        Dim ctl As Object

        Dim sl As String
        ctl = ActiveControl
        'Change en minuscules les mots en surbrillance
        If InStr(ctl.name, "CheckBox_") > 0 Then Exit Sub
        If ctl.Text = "" Then Exit Sub
        sl = ctl.SelectedText
        If sl = "" Then Exit Sub
        ' The space appended here is removed again by the Trim on the next line, so the result
        ' ends like the uppercase handler's.
        ctl.Text = ctl.Text.Replace(sl, sl.ToLower) + " "
        ctl.Text = Trim(ctl.Text)

    End Sub

    Private Sub ToolStripMenuItem39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem39.Click
        'effacer la photo affichée

        If InStr(Fichier_Photo, "MANQUANT") <> 0 Then Exit Sub

        Try
            ' The front photo is deleted first, and Mise_A_Jour_Image_Perso is called with "X"
            ' only when no "-D.jpg" back image remains beside it.
            If File.Exists(Fichier_Photo) = True Then File.Delete(Fichier_Photo)
            If File.Exists(Fichier_Photo.Replace(".jpg", "-D.jpg")) = False Then Mise_A_Jour_Image_Perso("X")

            Dim MinFile As String
            ' The miniature path is the photo path lowercased with "photos" replaced by
            ' "miniatures", e.g. "...\Photos\FR\N12.jpg" becomes "...\miniatures\fr\n12.jpg".
            MinFile = Fichier_Photo.ToLower.Replace("photos", "miniatures")
            If File.Exists(MinFile) = True Then File.Delete(MinFile)
        Catch ex As Exception
            MsgBox("Une erreur d'accès au fichier à supprimer est intervenue." & vbCrLf & "La suppression est annulée.", vbExclamation, "Erreur d'accès aux fichiers")
        End Try

        ' Fichier_JPG points to the placeholder image before the display is refreshed. CptDos 0
        ' selects the front side for Bouton_Image1_Click, and Catal_Collec is reset before the
        ' stamp list handler runs again.
        Fichier_JPG = Dossier_Appli + "\Photos\MANQUANT.JPG"
        Label_Photo.Text = Fichier_Photo & " manquante"

        CptDos = 0
        Bouton_Image1_Click(Nothing, Nothing)
        Catal_Collec = 0
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)

        ' Only the front-photo deletion sets AlbumsModif.
        AlbumsModif = True

    End Sub

    Private Sub ToolStripMenuItem42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem42.Click
        'effacer la photo du dos affichée

        If InStr(Fichier_PhotoDos, "MANQUANT") <> 0 Then Exit Sub

        Try
            If File.Exists(Fichier_PhotoDos) = True Then File.Delete(Fichier_PhotoDos)
            ' The check looks at the front photo here, since the back one was just deleted: the
            ' personal-image update runs only when neither image is left.
            If File.Exists(Fichier_Photo) = False Then Mise_A_Jour_Image_Perso("X")
            Dim MinFile As String
            MinFile = Fichier_PhotoDos.ToLower.Replace("photos", "miniatures")
            If File.Exists(MinFile) = True Then File.Delete(MinFile)
        Catch ex As Exception
            MsgBox("Une erreur d'accès au fichier à supprimer est intervenue." & vbCrLf & "La suppression est annulée.", vbExclamation, "Erreur d'accès aux fichiers")
        End Try

        Fichier_JPG = Dossier_Appli + "\Photos\MANQUANT-D.JPG"
        Label_Photo.Text = Fichier_PhotoDos & " manquante"

        ' CptDos 1 selects the back side, mirroring the front handler.
        CptDos = 1
        Bouton_Image2_Click(Nothing, Nothing)
        Catal_Collec = 0
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    Private Sub MarquerLesImagesCommepersonnellesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MarquerLesImagesCommepersonnellesToolStripMenuItem.Click

        Dim Utilisateur, Dossier, FileT, FileD As String
        Dim j, k, k1, NbTbr As Integer
        Dim NbAnnees, NbTimbres As Object
        Dim TableauTbr(), ListeTbr() As Object
        Dim CleTbr() As Integer

        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor

        ' Image files are looked for in Photos/<country>/ under the application folder, with names
        ' built from the Numero column below.
        Dossier = Dossier_Appli + "/Photos/" + Choix_Pays + "/"

        NbAnnees = Liste_Années.SelectedItems.Count - 1
        ' Both arrays get one slot per selected year. The indices saved in CleTbrTemp serve both
        ' to select each year alone and to restore the whole selection at the end.
        Dim Annee(NbAnnees), CleTbrTemp(NbAnnees) As Object

        Liste_Années.SelectedItems.CopyTo(Annee, 0)
        Liste_Années.SelectedIndices.CopyTo(CleTbrTemp, 0)

        For j = 0 To NbAnnees

            ' SelMultipleAnnées is True only around ClearSelected. The stamp lists read just below
            ' are taken after year j alone has been selected.
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            Liste_Années.SelectedIndex = CleTbrTemp(j)

            NbTimbres = Liste_Timbres.Items.Count - 1
            ReDim TableauTbr(NbTimbres), ListeTbr(NbTimbres), CleTbr(NbTimbres)
            Liste_Timbres.Items.CopyTo(ListeTbr, 0)

            For k1 = 0 To NbTimbres
                CleTbr(k1) = k1
            Next k1

            ' CleTbr holds 0..NbTimbres, so TableauTbr(k) is simply the key at position k in
            ' ListBox_Clés_Timbres.
            For k = 0 To NbTimbres
                TableauTbr(k) = ListBox_Clés_Timbres.Items(CleTbr(k))
            Next k

            ' The Using block disposes BddTimbres at its end, which is why a new connection is
            ' opened after each year. All updates of one year share one transaction.
            Using BddTimbres
                Try
                    'Démarrage de la transaction
                    ConnectBddTimbres = BddTimbres.BeginTransaction()
                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres

                    ' With no country chosen, or with a lot chosen, no row is changed, but the
                    ' empty transaction is still committed.
                    If Choix_Pays <> "" And Choix_Lot = "" Then

                        'intégrer la clef et les paramètres modifiables du timbre dans la table de la base de données
                        For l As Integer = 0 To UBound(TableauTbr)

                            RequeteBddTimbres.CommandText = "SELECT Utilisateur3, NbTbrTotal, Numero FROM Timbres " _
                                   & "WHERE Clef=" & TableauTbr(l)
                            ' The result of Read is not checked, so a key with no row makes
                            ' GetValue throw and sends the whole year to the Catch.
                            Dim LectBddTimbres As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                            LectBddTimbres.Read()
                            Utilisateur = LectBddTimbres.GetValue(0).ToString
                            NbTbr = LectBddTimbres.GetValue(1)
                            ' Both image names come from the Numero column, e.g. Numero 245 gives
                            ' N245.jpg and N245-D.jpg.
                            FileT = "N" & LectBddTimbres.GetValue(2).ToString & ".jpg"
                            FileD = "N" & LectBddTimbres.GetValue(2).ToString & "-D.jpg"
                            LectBddTimbres.Close()

                            ' A row is changed only when NbTbrTotal is positive and at least one
                            ' of its two image files exists.
                            If NbTbr > 0 And (File.Exists(Dossier + FileT) = True Or File.Exists(Dossier + FileD) = True) Then

                                ' Utilisateur3 is brought to seven characters with "P" as the
                                ' seventh. Five or fewer characters become "XXXXQ0P", six get "P"
                                ' appended, and seven have their last character overwritten, e.g.
                                ' "ABCDEFG" becomes "ABCDEFP". Longer values are written back
                                ' unchanged.
                                If Utilisateur.Length <= 5 Then Utilisateur = "XXXXQ0P"
                                If Utilisateur.Length = 6 Then Utilisateur = Utilisateur & "P"
                                If Utilisateur.Length = 7 Then Mid(Utilisateur, 7, 1) = "P"

                                ' The update runs inside the year's transaction, and only the new
                                ' value is passed as a parameter.
                                Using CmdMaj As New OleDbCommand("UPDATE Timbres SET Utilisateur3 = ? WHERE Clef=" & TableauTbr(l), BddTimbres, ConnectBddTimbres)
                                    CmdMaj.Parameters.AddWithValue("@Utilisateur3", Utilisateur)
                                    CmdMaj.ExecuteNonQuery()
                                End Using

                            End If

                        Next l

                    End If

                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()
                Catch ex As Exception
                    ' Closing without Commit rolls back this year's updates. An error is shown,
                    ' and the next year is still processed.
                    BddTimbres.Close()
                    MsgBox("Une erreur est intervenue pendant le traitement de l'année " & CStr(Annee(j)) & "." & vbCrLf & "Les modifications de cette année sont annulées.", vbExclamation, "Erreur de mise à jour")
                End Try
            End Using

            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()

        Next j

        ' The original multi-year selection is rebuilt from the saved indices, with SelMultiple
        ' True only while they are set.
        Liste_Années.ClearSelected()
        SelMultiple = True
        For j = NbAnnees To 0 Step -1
            Liste_Années.SelectedIndex = CleTbrTemp(j)
        Next j
        SelMultiple = False

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Bouton_Exportcsv_Click(sender As Object, e As EventArgs) Handles Bouton_Exportcsv.Click
        'Exporter ce fichier au format .txt séparateur § pour visualiser dans un tableur comme Excel
        'en ajoutant en première ligne les noms des différents champs

        If ListBox_Pays_Lots.Items.Count = 0 Then Exit Sub

        Dim i As Integer
        Dim j As Object
        Dim CollectionE As Object
        Dim Année_Fichier As Object
        Dim Ligne_Csv As String
        Dim baseName, V As Object
        Dim Zc, Zp As String
        Dim Tablo() As String
        Dim StreamWriteurCsv As System.IO.StreamWriter = Nothing

        If DataGrid_Listes.Rows.Count = 0 Then
            Bouton_Exportcsv.Enabled = False
            Exit Sub

        End If

        ' With search 15 an album name is required; without one nothing is exported.
        If ComboBox_Album2.Text = "" And ListBox_Recherches.SelectedIndex = 15 Then Exit Sub

        CollectionE = ListBox_Pays_Lots.SelectedItem

        If IsNothing(CollectionE) Then CollectionE = "Tous Pays"

        ' An enabled, filled album box overrides the country or lot as the collection name in the
        ' default file name.
        If ComboBox_Album2.Enabled = True And ComboBox_Album2.Text <> "" Then CollectionE = ComboBox_Album2.Text

        SaveFileDialog1.InitialDirectory = Dossier_Appli & "\Archives\"

        Année_Fichier = ListBox_Années.SelectedItem.ToString.Replace("Toutes", "")
        ' The default name joins collection, year and short date with "_". Quotes, commas and
        ' semicolons are removed, spaces become underscores, and the date's "/" become "_".
        Zc = Trim(CollectionE.ToString.Replace("'", "").Replace(" ", "_").Replace(",", "").Replace(";", "") + "_" + Année_Fichier + "_" + FormatDateTime(Today, DateFormat.ShortDate).Replace("/", "_") + ".txt")
        ' When "Toutes" leaves the year empty, the adjacent underscores collapse here, e.g.
        ' "Tous_Pays__" becomes "Tous_Pays_".
        Zc = Zc.Replace("__", "_")
        SaveFileDialog1.FileName = Zc
        SaveFileDialog1.Filter = "Fichiers Texte (*.txt)|*.txt"
        SaveFileDialog1.Title = "Exporter vers un fichier Texte BELTEBEX-Collector"

        If SaveFileDialog1.ShowDialog <> DialogResult.OK Then
            Refresh()
            Exit Sub
        End If
        If SaveFileDialog1.FileName = "" Then
            Refresh()
            Exit Sub
        End If

        If Microsoft.VisualBasic.Right(SaveFileDialog1.FileName, 4).ToUpper <> ".TXT" Then
            ' Every dot in the file name is removed, so "C:\Archives\liste.csv" becomes
            ' "C:\Archives\listecsv.txt".
            SaveFileDialog1.FileName = Path.Combine(Path.GetDirectoryName(SaveFileDialog1.FileName), Path.GetFileName(SaveFileDialog1.FileName).Replace(".", ""))
            SaveFileDialog1.FileName += ".txt"

        End If

        ' Zp keeps the folder with its trailing "\". Zc is the bare file name cleaned below, e.g.
        ' "Tous Pays-2.txt" becomes "Tous_Pays_2".
        ' Sous Mono, le chemin rendu par la boîte de dialogue est séparé par des « / ».
        SaveFileDialog1.FileName = SaveFileDialog1.FileName.Replace("/", "\")
        Zp = Microsoft.VisualBasic.Mid(SaveFileDialog1.FileName, 1, InStrRev(SaveFileDialog1.FileName, "\"))
        Zc = Microsoft.VisualBasic.Mid(SaveFileDialog1.FileName, InStrRev(SaveFileDialog1.FileName, "\") + 1, Len(SaveFileDialog1.FileName))
        Zc = Zc.Replace(".txt", "")
        Zc = Zc.Replace(".TXT", "")
        Zc = Zc.Replace(".", "")
        Zc = Zc.Replace("'", "")
        Zc = Zc.Replace("`", "")
        Zc = Zc.Replace("[", "")
        Zc = Zc.Replace("]", "")
        Zc = Zc.Replace("&", "")
        Zc = Zc.Replace(" ", "_")
        Zc = Zc.Replace("-", "_")
        Zc = Zc.Replace("(", "")
        Zc = Zc.Replace(")", "")
        Zc = Zc.Replace(",", "")
        Zc = Zc.Replace(";", "")
        Zc = Zc.Replace(":", "")
        Zc = Zc.Replace("!", "")
        Zc = Zc.Replace("\", "")
        Zc = Zc.Replace("/", "")
        Zc = Zc.Replace(":", "")
        Zc = Zc.Replace("*", "")
        Zc = Zc.Replace("?", "")
        Zc = Zc.Replace("""", "")
        Zc = Zc.Replace("<", "")
        Zc = Zc.Replace(">", "")
        Zc = Zc.Replace("|", "")
        Zc = Zc.Replace(",", "")
        Zc = Zc.Replace(";", "")
        Zc = Zc.Replace("!", "")
        Zc = Zc.Replace("'", "")
        ' Replace is case-sensitive, so only ".txt" and ".TXT" are stripped before the dots are
        ' removed. The cleaned name always gets a lowercase ".txt" back.
        baseName = Trim(Zc) + ".txt"
        Try

            ' False overwrites any existing file of that name.
            StreamWriteurCsv = New System.IO.StreamWriter(Zp + baseName, False, Encoding.UTF8)

            Me.Cursor = Cursors.WaitCursor
            Exportation = True

            ' Search controls and export buttons stay disabled until after the Try, where they are
            ' re-enabled whether the export succeeded or not.
            DataGrid_Listes.Enabled = False
            ListBox_Pays_Lots.Enabled = False
            ListBox_Années.Enabled = False
            ListBox_Recherches.Enabled = False
            Bouton_Exportmdb.Enabled = False
            Bouton_Exportxls.Enabled = False
            Bouton_Exportcsv.Enabled = False
            Bouton_ImpRecherche.Enabled = False
            DataGrid_Listes.Enabled = False
            DataGrid_Listes.Visible = False

            ' Texte_Temp2 holds the result text saved by the MouseEnter handler. Element 0 is
            ' skipped, element 1 gets the filter text as an extra line, and empty lines are not
            ' written. With fewer than two lines, Tablo(1) throws and the Catch ends the export.
            Tablo = Split(Texte_Temp2, vbCrLf)
            j = Tablo.Length
            Tablo(1) = Tablo(1) & vbCrLf & ComboBox_Filtrer_Recherche.Text & vbCrLf
            For i = 1 To j - 1
                If Tablo(i).ToString <> "" Then StreamWriteurCsv.WriteLine(Tablo(i))
            Next i
            StreamWriteurCsv.WriteLine("")
            ' The heading starts with Pays and Thématique, which the data rows take from columns
            ' 17 and 20.
            Ligne_Csv = "Pays§Thématique§"
            ' Columns 1 through ColumnCount - 8 follow, e.g. 22 columns give 1 to 14. Column 18
            ' closes the row without a trailing separator.
            For V = 1 To DataGrid_Listes.ColumnCount - 8
                Ligne_Csv = Ligne_Csv & CStr(DataGrid_Listes.Columns.Item(V).HeaderText) & "§"
            Next V
            Ligne_Csv = Ligne_Csv & DataGrid_Listes.Columns.Item(18).HeaderText
            StreamWriteurCsv.WriteLine(Ligne_Csv)

            ' Only rows left visible by the current filter are written.
            For i = 0 To DataGrid_Listes.RowCount - 1
                If DataGrid_Listes.Rows(i).Visible = True Then
                    Ligne_Csv = DataGrid_Listes.Item(17, i).Value.ToString & "§" & DataGrid_Listes.Item(20, i).Value.ToString & "§"
                    For V = 1 To DataGrid_Listes.ColumnCount - 8
                        ' § and line breaks inside cells become spaces, so each record stays on
                        ' one line with a fixed field count. Columns 17 and 20 are written as they
                        ' are.
                        Ligne_Csv = Ligne_Csv & DataGrid_Listes.Item(V, i).Value.ToString.Replace("§", " ").Replace(vbCrLf, " ").Replace(vbLf, " ") & "§"
                    Next V

                    StreamWriteurCsv.WriteLine(Ligne_Csv & DataGrid_Listes.Item(18, i).Value.ToString.Replace("§", " ").Replace(vbCrLf, " ").Replace(vbLf, " "))

                End If

            Next i

            StreamWriteurCsv.Flush()
            StreamWriteurCsv.Close()

        Catch ex As Exception
            If StreamWriteurCsv IsNot Nothing Then StreamWriteurCsv.Close()
            MsgBox("Le fichier « " & baseName & " » est inaccessible ou ouvert dans une autre application." & vbCrLf & "Export abandonné.", vbExclamation, "Erreur d'accès au fichier")
        End Try

        Me.Cursor = Cursors.Default
        Label_ExportXLS2.Visible = False

        ListBox_Pays_Lots.Enabled = True
        ListBox_Années.Enabled = True
        ListBox_Recherches.Enabled = True
        Bouton_Exportmdb.Enabled = True
        Bouton_Exportxls.Enabled = True
        Bouton_Exportcsv.Enabled = True
        Bouton_ImpRecherche.Enabled = True
        DataGrid_Listes.Enabled = True

        DataGrid_Listes.Visible = True

    End Sub

    Private Sub Bouton_Exportcsv_MouseEnter(sender As Object, e As EventArgs) Handles Bouton_Exportcsv.MouseEnter

        Dim annes As Object
        Dim fil, Année_Max As String

        ' The current result text is saved before the description below replaces it, and the
        ' export Click later writes these saved lines as its header.
        Texte_Temp2 = TextBox_Résultat.Text

        'afficher le filtre à utiliser

        If ListBox_Recherches.SelectedIndex = -1 Then
            Bouton_Exportcsv.Enabled = False
            Exit Sub
        End If

        If DataGrid_Listes.Rows.Count = 0 Then Bouton_Exportcsv.Enabled = False

        If Choix_Pays_Lots2 = "" Then Exit Sub

        annes = CStr(ListBox_Années.SelectedItem)

        ' A single year, or index 0, is shown as it is. Otherwise the lowest selected item is
        ' paired with the highest value found.
        If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
            'ok
        Else
            ' Years are compared as strings starting from "1800", which matches numeric order for
            ' four-digit years, e.g. "1950", "1960", "1952" give "1960".
            Année_Max = "1800"
            For Each i As String In ListBox_Années.SelectedItems
                If i > Année_Max Then Année_Max = i
            Next i
            annes = CStr(ListBox_Années.SelectedItem) & " à " & Année_Max
        End If
        fil = ComboBox_Album2.Text
        ' Right drops the first five characters of the search label. For search 15 the album name
        ' takes the place of the country or lot, and no folder is named.
        If ListBox_Recherches.SelectedIndex = 15 Then 'X vignettes d'un album
            TextBox_Résultat.Text = vbCrLf & "Exporter le résultat de la dernière recherche effectuée, " & vbCrLf _
                & "EN appliquant le filtre sélectionné " & vbCrLf _
                & "« " & fil & " / " & ListBox_Années.SelectedItem & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) & " »" & vbCrLf _
                & "dans un fichier TEXTE au format CSV (Séparateur ""§"")."
            Exit Sub
        End If
        ' Both branches write the same text, for a name found among countries or among lots and
        ' themes. A name in neither list leaves the saved result text in place.
        If Liste_Pays.Items.IndexOf(Choix_Pays_Lots2) <> -1 Then
            TextBox_Résultat.Text = vbCrLf & "Exporter le résultat de la dernière recherche effectuée " & vbCrLf _
                & "EN appliquant le filtre sélectionné " & vbCrLf _
                & "« " & ListBox_Pays_Lots.SelectedItem & " / " & annes & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) & " »" & vbCrLf _
                & "dans un fichier TEXTE au format CSV (Séparateur ""§"") sous le dossier " & Dossier_Appli & "\Archives\"
        End If
        If Liste_Lots_Thèmes.Items.IndexOf(Choix_Pays_Lots2) <> -1 Then
            TextBox_Résultat.Text = vbCrLf & "Exporter le résultat de la dernière recherche effectuée " & vbCrLf _
                & "EN appliquant le filtre sélectionné " & vbCrLf _
                & "« " & ListBox_Pays_Lots.SelectedItem & " / " & annes & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5) & " »" & vbCrLf _
                & "dans un fichier TEXTE au format CSV (Séparateur ""§"") sous le dossier " & Dossier_Appli & "\Archives\"
        End If

    End Sub

    Private Sub Label89_Click(sender As Object, e As EventArgs) Handles TextBox_DimensionsProposées.Click, Label89.Click
        'afficher la proposition de dimensions en surbrillance

        If TextBox_DimensionsProposées.Text <> "" Then
            ComboBox_Numero3.Text = TextBox_DimensionsProposées.Text
            ' The Leave handler is called directly so the combo box processes the copied value as
            ' if the user had left it. Focus and SelectAll then let the user overwrite it.
            ComboBox_Numero3_Leave(Nothing, Nothing)
            ComboBox_Numero3.Focus()
            ComboBox_Numero3.SelectAll()
        End If

    End Sub

End Class
