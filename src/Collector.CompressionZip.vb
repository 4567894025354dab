' Runs form event handlers and helpers for the collection window. One shows, on hover, what the
' selected download row will do; others build a year list and an activities grid from OleDb
' queries, pop a thumbnail over list rows, and append chosen keywords to an observation box.
' DezipImages reads an archive twice: once to count file entries for the progress bar, then to
' write each entry under the target folder. It uses EstDansDossier so that only paths resolving
' inside that folder are created. Bouton_RechActiv_Click zeroes the shared totals fields, adds
' revenue, expense and cote sums row by row, then calls Maj_Activité and Maj_BilanActivité.
Imports System.Data.OleDb
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Collector
    Inherits Form

    Private Sub Bouton_ImportBdd_MouseEnter(sender As Object, e As System.EventArgs) Handles Bouton_ImportBdd.MouseEnter, Bouton_ImportBdd.Enter
        ' InStr returns 0 when the phrase is absent, so any evaluation text lacking it takes this
        ' branch: the button is disabled and Texte_Temp3 gets the warning, while the info box text
        ' itself is left unchanged here.
        If InStr(TextBox_Evaluation.Text, "Utilisateur enregistré") = 0 Then
            TextBox_InfoPartage.Font = New Font(Label_Photo.Font, FontStyle.Bold)
            TextBox_InfoPartage.ForeColor = Color.Red
            Texte_Temp3 = "Les fonctions de téléchargement des images ou des catalogues sont réservées aux utilisateurs disposant d'une licence."
            Bouton_ImportBdd.Enabled = False
            Exit Sub
        Else
            Texte_Temp3 = TextBox_InfoPartage.Text
            TextBox_InfoPartage.Font = New Font(Label_Photo.Font, FontStyle.Regular)
            TextBox_InfoPartage.ForeColor = Color.Black
        End If
        ' The info box starts from the control's tooltip with the trailing hint about disabling
        ' tooltips removed, so a row matching none of the keywords below shows that plain tooltip.
        TextBox_InfoPartage.Text = ToolTip_Aide.GetToolTip(sender).Replace(vbCrLf + "Désactivez les info-bulles dans l'onglet Configurer.", "")

        ' An empty grid keeps the tooltip text and avoids reading CurrentCell.
        If DataGridView_BddImages.RowCount = 0 Then Exit Sub
        ' Column 1 is tested for MISE, IMAGE, COTE, CATALOGUE, then ALBUM, and the first match
        ' wins; a value containing both "MISE" and "IMAGE" gets the update message.
        If InStr(DataGridView_BddImages.Item(1, DataGridView_BddImages.CurrentCell.RowIndex).Value, "MISE") Then
            TextBox_InfoPartage.Text = "Télécharger puis installer la " + DataGridView_BddImages.Item(1, DataGridView_BddImages.CurrentCell.RowIndex).Value + " de BELTEBEX-Collector sous " + Dossier_Appli + "\Archives\*.*"
            Exit Sub
        End If
        If InStr(DataGridView_BddImages.Item(1, DataGridView_BddImages.CurrentCell.RowIndex).Value, "IMAGE") Then
            ' Column 7 supplies the name shown for the images file; the COTE, CATALOGUE and ALBUM
            ' messages take the theme or country from column 9.
            TextBox_InfoPartage.Text = "Télécharger puis déziper automatiquement le fichier IMAGES " + DataGridView_BddImages.Item(7, DataGridView_BddImages.CurrentCell.RowIndex).Value + " sous " + Dossier_Appli + "\Photos\*.*"
            Exit Sub
        End If
        If InStr(DataGridView_BddImages.Item(1, DataGridView_BddImages.CurrentCell.RowIndex).Value, "COTE") Then
            TextBox_InfoPartage.Text = "Télécharger puis mettre à jour les COTES de la thématique ou du pays " + DataGridView_BddImages.Item(9, DataGridView_BddImages.CurrentCell.RowIndex).Value + "."
            Exit Sub
        End If
        If InStr(DataGridView_BddImages.Item(1, DataGridView_BddImages.CurrentCell.RowIndex).Value, "CATALOGUE") Then
            TextBox_InfoPartage.Text = "Importer le catalogue de la thématique ou du pays " + DataGridView_BddImages.Item(9, DataGridView_BddImages.CurrentCell.RowIndex).Value + " dans l'onglet Catalogues-Collection."
            Exit Sub
        End If
        If InStr(DataGridView_BddImages.Item(1, DataGridView_BddImages.CurrentCell.RowIndex).Value, "ALBUM") Then
            TextBox_InfoPartage.Text = "Importer l'Album virtuel de la thématique ou du pays " + DataGridView_BddImages.Item(9, DataGridView_BddImages.CurrentCell.RowIndex).Value + " dans l'onglet Catalogues-Collection."
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Extracts every file entry of zipFilename into ExtractDir without overwriting files already
    ''' there, then deletes the archive; any exception ends the method quietly with the progress
    ''' display reset.
    ''' </summary>
    Public Sub DezipImages(ByVal zipFilename As String, ByVal ExtractDir As String)
        'Déziper un fichier archive.

        Try
            Dim Zipfile As ZipInputStream
            Dim stream As FileStream = Nothing

            ' A missing archive returns before the cursor or counters are touched.
            If Not File.Exists(zipFilename) Then Exit Sub
            Me.Cursor = Cursors.WaitCursor

            ' Determiner le nombre total d'éléments à déziper
            Zipfile = New ZipInputStream(New FileStream(zipFilename, FileMode.Open, FileAccess.Read))
            ' First pass: only non-directory entries add to Nb_ImagesTotal, which grows from
            ' whatever value it held on entry, so the progress maximum is that prior value plus
            ' this archive's file count.
            Dim theEntryX As ZipEntry = Zipfile.GetNextEntry()
            Do While Not theEntryX Is Nothing
                If theEntryX.IsDirectory = False Then
                    Nb_ImagesTotal += 1
                End If
                ' An error reading the next header is treated as the end of the archive, so a
                ' damaged archive counts only the entries before the damage.
                Try
                    theEntryX = Zipfile.GetNextEntry()
                Catch ex As Exception
                    theEntryX = Nothing ' Ici j'appuie exprès sur une exception.
                End Try
            Loop
            ' ZipInputStream reads forward only, so the archive is closed here and reopened from
            ' the start for the extraction pass.
            Zipfile.Close()

            Label_Téléchargement.Text = "Décompression"
            ProgressBar_Partage.Maximum = Nb_ImagesTotal
            ProgressBar_Partage.Step = 1
            ProgressBar_Partage.Value = 0
            ' With 250 file entries the bar runs 0 to 250, one PerformStep per file; nb also
            ' counts directory entries, so the label "nb sur 250" can pass 250 when the archive
            ' lists folders.
            Dim Chaine_Compteur As String = " sur " + CStr(Nb_ImagesTotal)
            Me.Cursor = Cursors.WaitCursor

            ' Commencer le dézippage
            Label_Compteur.Visible = True
            Zipfile = New ZipInputStream(New FileStream(zipFilename, FileMode.Open, FileAccess.Read))
            Dim theEntry As ZipEntry = Zipfile.GetNextEntry()
            Dim nb As Integer = 0
            Do While Not theEntry Is Nothing
                nb += 1
                Label_Compteur.Text = nb & Chaine_Compteur
                Label_Compteur.Refresh()
                ' DoEvents lets the counter label and the window repaint during the long loop, and
                ' also lets other queued UI events run mid-extraction.
                Application.DoEvents()
                If theEntry.IsDirectory = True Then
                    ' Vérifier si directory existe, sinon, il est créé.
                    If EstDansDossier(ExtractDir, ExtractDir & "\" & theEntry.Name) Then
                        Directory.CreateDirectory(ExtractDir & "\" & theEntry.Name)
                    End If
                Else
                    ProgressBar_Partage.PerformStep()
                    ' A name such as "..\x.jpg" resolves outside ExtractDir, so Autorise is False
                    ' and nothing is created for that entry.
                    Dim Autorise As Boolean = EstDansDossier(ExtractDir, ExtractDir & "\" & theEntry.Name)
                    If Autorise AndAlso Not Directory.Exists(ExtractDir & "\" & System.IO.Path.GetDirectoryName(theEntry.Name)) Then
                        Directory.CreateDirectory(ExtractDir & "\" & System.IO.Path.GetDirectoryName(theEntry.Name))
                    End If
                    ' FichierExiste is True both for rejected paths and for files already on disk;
                    ' in both cases the entry's data is still read below but discarded, and
                    ' Nb_Images counts only newly written files.
                    Dim FichierExiste As Boolean = (Not Autorise) OrElse File.Exists(ExtractDir & "\" & theEntry.Name)
                    If FichierExiste = False Then
                        stream = New FileStream(ExtractDir & "\" & theEntry.Name, FileMode.OpenOrCreate, FileAccess.Write)
                        Nb_Images += 1
                    End If

                    Dim iSize As Integer
                    Dim Donnees() As Byte
                    ReDim Donnees(4096)
                    ' Read returns 0 at the end of the current entry, which ends the copy loop for
                    ' that file.
                    iSize = Zipfile.Read(Donnees, 0, 4096)
                    Do While iSize > 0
                        If FichierExiste = False Then
                            stream.Write(Donnees, 0, iSize) ' C'est ici que les données sont stockées sur le disque.
                        End If
                        iSize = Zipfile.Read(Donnees, 0, 4096)
                    Loop
                    If FichierExiste = False Then stream.Close()
                End If
                Try
                    theEntry = Zipfile.GetNextEntry()
                Catch ex As Exception
                    theEntry = Nothing ' Ici j'appuie exprès sur une exception.
                End Try
            Loop
            If Zipfile IsNot Nothing Then
                Zipfile.Close()
            End If
            Me.Cursor = Cursors.Default
            Label_Compteur.Text = ""
            ' The archive is deleted only after a pass with no exception; on failure the Catch
            ' below leaves it on disk.
            If File.Exists(zipFilename) Then File.Delete(zipFilename)

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ProgressBar_Partage.Value = 0
            Label_Téléchargement.Text = "Téléchargement"
            Label_Compteur.Visible = False
        End Try
        ' The same reset runs after success too, so every call past the existence check ends with
        ' the bar at 0 and the label back to "Téléchargement".
        Me.Cursor = Cursors.Default
        ProgressBar_Partage.Value = 0
        Label_Téléchargement.Text = "Téléchargement"
        Label_Compteur.Visible = False
    End Sub

    ''' <summary>
    ''' Returns True when Chemin, after GetFullPath resolves "." and ".." segments, starts with
    ''' Dossier's full path plus a trailing "\". With Dossier "C:\A", "C:\A\..\B\x.jpg" becomes
    ''' "C:\B\x.jpg" and fails. The added "\" also stops "C:\AB\x" from matching "C:\A". The
    ''' comparison ignores case, as Windows paths do.
    ''' </summary>
    Private Function EstDansDossier(ByVal Dossier As String, ByVal Chemin As String) As Boolean
        Dim Base As String = System.IO.Path.GetFullPath(Dossier & "\")
        Dim Complet As String = System.IO.Path.GetFullPath(Chemin)
        Return Complet.StartsWith(Base, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Writes the file TheZipFile as one entry of a zip named by replacing ".xml" with ".zip", then
    ''' deletes the source. With DirectoryToZip "C:\D\" and TheZipFile "C:\D\cat.xml", this gives
    ''' "C:\D\cat.zip" holding entry "cat.xml". There is no Try, so any failure propagates to the
    ''' caller and leaves the source in place.
    ''' </summary>
    Public Sub CompressionFichier(ByVal DirectoryToZip As String, ByVal TheZipFile As String)
        ' Compresser un fichier XML.
        Dim fileSize As Integer
        Dim TheOutFile As New ZipOutputStream(File.Create(TheZipFile.Replace(".xml", ".zip")))
        Dim theFile As FileStream = File.OpenRead(TheZipFile)
        ' The whole file is read into memory, and its length must fit in an Integer for CInt.
        fileSize = CInt(theFile.Length)

        Dim buffer(0 To fileSize) As Byte
        theFile.Read(buffer, 0, fileSize)
        theFile.Close()
        Dim theEntry As New ZipEntry(TheZipFile.Replace(DirectoryToZip, ""))
        TheOutFile.PutNextEntry(theEntry)
        TheOutFile.Write(buffer, 0, fileSize)
        ' Finish writes the zip's central directory before Close releases the file; only after
        ' that is the source deleted.
        TheOutFile.Finish()
        TheOutFile.Close()

        ' supprimer le fichier d'origine
        File.Delete(TheZipFile)
    End Sub

    Private Sub ComboBox_Album2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox_Album2.SelectedIndexChanged
        ' While Start is 0 the handler only restores the default cursor and returns.
        If Start = 0 Then Me.Cursor = Cursors.Default : Exit Sub
        If ComboBox_Album2.SelectedIndex = -1 Then Exit Sub

        Dim Choix_Album As String = ComboBox_Album2.Text
        Dim commande As OleDbCommand = BddTimbres.CreateCommand()
        ' Lists the distinct years of the chosen album's rows, excluding rows whose Numero begins
        ' with TEXTE and years of 1800 or less, in ascending order.
        commande.CommandText = "SELECT DISTINCT Annee FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') " _
            + "And (Utilisateur2 = " + GetStringSQL(Choix_Album) + ") And (Annee > 1800) ORDER BY Annee"
        Dim ResultCommandeL As OleDbDataReader = commande.ExecuteReader()

        ListBox_Années.Items.Clear()
        ' Etablir d'abord la liste des années
        ListBox_Années.Items.Add("Toutes")
        Do While ResultCommandeL.Read()
            ' Ajouter chaque année dans la liste.
            ListBox_Années.Items.Add(ResultCommandeL.GetValue(0))
        Loop
        ResultCommandeL.Close()
        ListBox_Années.SelectedIndex = 0

        ' The count includes "Toutes": 2 items give "1 année", 5 give "4 années", and only
        ' "Toutes" leaves "Années"; GoTo 4 skips past the fallback label.
        If ListBox_Années.Items.Count = 2 Then Label54.Text = CStr(ListBox_Années.Items.Count - 1) & " année" : GoTo 4
        If ListBox_Années.Items.Count > 2 Then Label54.Text = CStr(ListBox_Années.Items.Count - 1) & " années" : GoTo 4
        Label54.Text = "Années"
4:
        ComboBox_Album2.Focus()
        ComboBox_Album2.SelectAll()
    End Sub

    Private Sub PictureBox_Vignette_MouseLeave(sender As Object, e As System.EventArgs) Handles PictureBox_Vignette.MouseLeave
        PictureBox_Vignette.Visible = False
    End Sub

    ''' <summary>
    ''' On a click in columns 0 to 2 or 19, the row's photo is shown near the pointer, falling back
    ''' to MANQUANT.JPG when the photo file is missing; any error leaves the picture hidden.
    ''' </summary>
    Private Sub DataGrid_Listes_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGrid_Listes.MouseClick

        Try
            PictureBox_Vignette.Visible = False
            ' Afficher l'image de l'article si la souris a cliqué dans la row
            If DataGrid_Listes.RowCount = 0 Then Exit Sub
            If IsNothing(DataGrid_Listes.CurrentCell) Then Exit Sub
            If DataGrid_Listes.CurrentCell.ColumnIndex > 2 And DataGrid_Listes.CurrentCell.ColumnIndex <> 19 Then Exit Sub
            ' Clicks with e.Y under 24 are ignored.
            If e.Y < 24 Then Exit Sub

            Dim Numero As String = DataGrid_Listes.Item(1, DataGrid_Listes.CurrentCell.RowIndex).Value
            Dim Image As String
            Dim ImagePays As String = DataGrid_Listes.Item(17, DataGrid_Listes.CurrentCell.RowIndex).Value
            ' The path is Dossier_Appli\Photos\<column 17>\N<column 1>.jpg.
            Image = Dossier_Appli + "\Photos\" & ImagePays & "\N" & Numero & ".jpg"
            If Not File.Exists(Image) Then
                Image = Dossier_Appli + "\Photos\MANQUANT.JPG"
            End If

            ' The picture is placed 5 pixels up and left of the click, so the pointer starts over
            ' it, and leaving it fires the MouseLeave handler that hides it again.
            PictureBox_Vignette.Top = e.Y + DataGrid_Listes.Top - 5
            PictureBox_Vignette.Left = e.X + DataGrid_Listes.Left - 5
            ' For column 19 the picture goes 305 pixels left of the click, and within 200 pixels
            ' of the grid's bottom it moves up 200 pixels more.
            If DataGrid_Listes.CurrentCell.ColumnIndex = 19 Then PictureBox_Vignette.Left = e.X - 305
            If DataGrid_Listes.Height - e.Y < 200 Then PictureBox_Vignette.Top = e.Y + DataGrid_Listes.Top - 205
            Dim Fichier As New FileStream(Image, FileMode.Open, FileAccess.Read)
            Try
                PictureBox_Vignette.Image = System.Drawing.Image.FromStream(Fichier)
                Fichier.Close()
                PictureBox_Vignette.Visible = True
            Catch ex As Exception
                Fichier.Close()
                Exit Sub
            End Try
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Appends the chosen keyword or rubric to the observation text, after returning early for the
    ''' two "Ajouter" entries.
    ''' </summary>
    Private Sub ComboBox_Thème_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles ComboBox_Thème.SelectedValueChanged, ComboBox_Rubrique.SelectedValueChanged
        If sender.Text = "Ajouter un mot-clé" Or sender.Text = "Ajouter une rubrique" Then Exit Sub
        ' Each Replace is a single pass, so three spaces shrink to two rather than to one.
        RichTextBox_Observation.Text = RichTextBox_Observation.Text.Replace("  ", " ")
        RichTextBox_Observation.Text = RichTextBox_Observation.Text.Replace(" .", ".")
        ' A trailing ", " is turned into a final period before the new word is added.
        If Microsoft.VisualBasic.Right(RichTextBox_Observation.Text, 2) = ", " Then RichTextBox_Observation.Text = Microsoft.VisualBasic.Left(RichTextBox_Observation.Text, RichTextBox_Observation.Text.Length - 2) + "."
        ' Empty text plus "Faune" gives "Thèmes et Mots-Clés : Faune."; adding "Flore" next goes
        ' through the following branch and gives "Thèmes et Mots-Clés : Faune. Flore.".
        If RichTextBox_Observation.Text = "" Then
            RichTextBox_Observation.Text += "Thèmes et Mots-Clés : " + sender.Text + "."
        ElseIf RichTextBox_Observation.Text <> "" Then
            RichTextBox_Observation.Text += " " + sender.Text + "."
        Else
            If InStr(RichTextBox_Observation.Text, "Thèmes et Mots-Clés :") And Microsoft.VisualBasic.Right(RichTextBox_Observation.Text, 1) = "." Then
                RichTextBox_Observation.Text = Microsoft.VisualBasic.Left(RichTextBox_Observation.Text, RichTextBox_Observation.Text.Length - 1)
                RichTextBox_Observation.Text += ", " + sender.Text + "."
            End If
            If InStr(RichTextBox_Observation.Text, "Thèmes et Mots-Clés :") And Microsoft.VisualBasic.Right(RichTextBox_Observation.Text, 2) = ", " Then
                RichTextBox_Observation.Text = Microsoft.VisualBasic.Left(RichTextBox_Observation.Text, RichTextBox_Observation.Text.Length - 2)
                RichTextBox_Observation.Text += ". " + sender.Text + "."
            End If
            If InStr(RichTextBox_Observation.Text, "Thèmes et Mots-Clés :") And Microsoft.VisualBasic.Right(RichTextBox_Observation.Text, 1) = "," Then
                RichTextBox_Observation.Text = Microsoft.VisualBasic.Left(RichTextBox_Observation.Text, RichTextBox_Observation.Text.Length - 1)
                RichTextBox_Observation.Text += ". " + sender.Text + "."
            End If
            If InStr(RichTextBox_Observation.Text, "Thèmes et Mots-Clés : ") And Microsoft.VisualBasic.Right(RichTextBox_Observation.Text, 1) <> "." Then
                RichTextBox_Observation.Text += ". " + sender.Text + "."
            End If
        End If
        ' Text over 512 characters keeps its first 511 plus a period, 512 in all.
        If RichTextBox_Observation.Text.Length > 512 Then RichTextBox_Observation.Text = Microsoft.VisualBasic.Left(RichTextBox_Observation.Text, 511) + "."
        ' Resetting to item 0 raises this event again when the index changes; the checks at the
        ' top end that call when item 0 is one of the "Ajouter" entries.
        sender.SelectedIndex = 0
    End Sub


    Private Sub TextBox_SaisieRechActiv_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_SaisieRechActiv.KeyPress
        ' Enter runs the search with Nothing arguments, which the click handler does not read;
        ' focus then returns to the box, since the search focuses the grid.
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        Bouton_RechActiv_Click(Nothing, Nothing)
        TextBox_SaisieRechActiv.Focus()
    End Sub

    Private Sub Bouton_RechActiv_Click(sender As System.Object, e As System.EventArgs) Handles Bouton_RechActiv.Click
        ' Liste des Activités
        Dim Commande As OleDbCommand = BddTimbres.CreateCommand()
        ' Asterisks are dropped and the text is wrapped in % for a contains match; empty input
        ' gives "%%", which matches any non-null value.
        Dim Recherche As String = "%" & TextBox_SaisieRechActiv.Text.Replace("*", "") & "%"
        ' AND binds tighter than OR, so Annee = 1002 is repeated in each OR group; the result is
        ' the Annee 1002 rows where any of the four columns contains the text.
        Commande.CommandText = "SELECT Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, Observation, DateEmission FROM Timbres " _
            & "WHERE (Annee = 1002) AND (DateEmission LIKE ?) OR " _
            & "(Annee = 1002) AND (ValeurCouleur LIKE ?) OR " _
            & "(Annee = 1002) AND (Description LIKE ?) OR " _
            & "(Annee = 1002) AND (Observation LIKE ?) " _
            & "ORDER BY DateEmission"
        ' OleDb placeholders are positional, so the same value is added four times, once per "?"
        ' in order.
        For i As Integer = 1 To 4
            Commande.Parameters.AddWithValue("?", Recherche)
        Next
        Dim ResultCommandeL As OleDbDataReader = Commande.ExecuteReader()

        DataGrid_Activités.Rows.Clear()
        Dim ecart As Integer = 0
        Valeur_Totale = 0
        Nb_Total_Réf = 0
        Nb_Total_Oblitérés = 0
        Revenus_Totaux = 0
        Dépenses_Totales = 0
        Cote_Achats = 0
        Cote_Ventes = 0

        DataGrid_Activités.ColumnCount = 7
        Do While ResultCommandeL.Read()
            ' The grid grows by one row per record read.
            DataGrid_Activités.RowCount = ecart + 1

            DataGrid_Activités.Item(0, ecart).Value = ResultCommandeL.GetValue(0) 'Clef
            DataGrid_Activités.Item(1, ecart).Value = Microsoft.VisualBasic.Left(ResultCommandeL.GetValue(8), 10)
            DataGrid_Activités.Item(1, ecart).ReadOnly = False
            DataGrid_Activités.Item(2, ecart).Value = ResultCommandeL.GetValue(3)
            If IsDBNull(DataGrid_Activités.Item(2, ecart).Value) Then DataGrid_Activités.Item(2, ecart).Value = ""
            DataGrid_Activités.Item(2, ecart).ReadOnly = False
            DataGrid_Activités.Item(3, ecart).Value = ResultCommandeL.GetValue(4)
            If IsDBNull(DataGrid_Activités.Item(3, ecart).Value) Then DataGrid_Activités.Item(3, ecart).Value = ""
            DataGrid_Activités.Item(3, ecart).ReadOnly = False
            DataGrid_Activités.Item(4, ecart).Value = ResultCommandeL.GetValue(7)
            If IsDBNull(DataGrid_Activités.Item(4, ecart).Value) Then DataGrid_Activités.Item(4, ecart).Value = ""
            DataGrid_Activités.Item(4, ecart).ReadOnly = False
            ' A null cote becomes 0, formatted with 2 decimals, negatives in parentheses and
            ' grouped digits.
            DataGrid_Activités.Item(5, ecart).Value = FormatCurrency(If(IsDBNull(ResultCommandeL.GetValue(5)), 0, ResultCommandeL.GetValue(5)), 2, , TriState.True, TriState.True)
            DataGrid_Activités.Item(5, ecart).ReadOnly = False
            ' Totals add the formatted cell back through implicit conversion: a "Dépense" row with
            ' 12.50 and 20 adds 12.50 to Dépenses_Totales and 20 to Cote_Achats; a type containing
            ' both words counts in both.
            If InStr(DataGrid_Activités.Item(2, ecart).Value, "Revenu") Then Revenus_Totaux += DataGrid_Activités.Item(5, ecart).Value
            If InStr(DataGrid_Activités.Item(2, ecart).Value, "Dépense") Then Dépenses_Totales += DataGrid_Activités.Item(5, ecart).Value

            DataGrid_Activités.Item(6, ecart).Value = FormatCurrency(If(IsDBNull(ResultCommandeL.GetValue(6)), 0, ResultCommandeL.GetValue(6)), 2, , TriState.True, TriState.True)
            DataGrid_Activités.Item(6, ecart).ReadOnly = False
            If InStr(DataGrid_Activités.Item(2, ecart).Value, "Dépense") Then Cote_Achats += DataGrid_Activités.Item(6, ecart).Value
            If InStr(DataGrid_Activités.Item(2, ecart).Value, "Revenu") Then Cote_Ventes += DataGrid_Activités.Item(6, ecart).Value

            ecart += 1
        Loop

        ResultCommandeL.Close()
        DataGrid_Activités.Focus()
        ' These two updates run after the reader is closed and all sums are rebuilt.
        Maj_Activité()
        Maj_BilanActivité()
        ' AModifier is cleared after the grid is reloaded.
        AModifier = False
    End Sub

End Class
