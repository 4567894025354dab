Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Net.WebRequestMethods
Imports File = System.IO.File
Imports ICSharpCode.SharpZipLib.GZip

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    'ces variables sont globales aux subs de la classe

    Private Sub Bouton_ImportBdd_Click(sender As Object, e As EventArgs) Handles Bouton_ImportBdd.Click
        ' The Catch block restores the tabs, the grid, the cursor and Bdd_Access, so an exception
        ' part-way through an import does not leave the form disabled.
        Try
            ' In offline mode the grid is cleared and the sub stops before any download is
            ' attempted.
            If CheckBox_Hors_Connexion.Checked = True Then
                DataGridView_BddImages.Rows.Clear()
                DataGridView_BddImages.Refresh()
                MsgBox("PHILA-Collector est en mode HORS CONNEXION." _
                       & vbCrLf & "Désactivez ce mode dans « Configurer / Options de démarrage »" _
                       & vbCrLf & "puis réalisez à nouveau l'actualisation des données partagées.", vbExclamation, "Listing des données partagées IMPOSSIBLE")
                Exit Sub
            Else
                ' Erreur and TextBox_Erreur are reset before each import; RecupererCarnet sets
                ' Erreur to 1 on failure, and the branches below read TextBox_Erreur equal to "1"
                ' as a cancelled or failed import.
                Erreur = 0
                TextBox_Erreur.Text = "0"
                ' With no rows there is no current row to read, so the sub stops before the grid
                ' is hidden and the tabs disabled.
                If DataGridView_BddImages.Rows.Count = 0 Then
                    Exit Sub
                End If

                DataGridView_BddImages.Visible = False
                Onglets.Enabled = False

                ' Column 9 of the current row is kept upper-cased in PaysImport and raw in A1; A1
                ' is later split on ", " so one row can name several countries or lots. A2 (column
                ' 2) becomes the value stored for each name, and A3 is the row later marked "A
                ' jour".
                PaysImport = DataGridView_BddImages.Item(9, DataGridView_BddImages.CurrentCell.RowIndex).Value.ToString.ToUpper
                Dim A1 As Object = DataGridView_BddImages.Item(9, DataGridView_BddImages.CurrentCell.RowIndex).Value
                Dim A2 As Object = DataGridView_BddImages.Item(2, DataGridView_BddImages.CurrentCell.RowIndex).Value
                Dim A3 As Object = DataGridView_BddImages.CurrentCell.RowIndex

                'récupération de la ligne recherchée
                Dim Test2 As Object = 0
                Dim y As Integer
                Dim Pays() As String
                ReDim Pays(0)
                Pays(0) = ""

                Label_Téléchargement.Text = "Importer"

                DataGridView_BddImages.Visible = False

                ' The first slash-separated part of column 11 is divided by 1048576, and the bar
                ' gets ten steps per unit plus one, e.g. 5242880 gives 5 and a Maximum of 51. A
                ' non-numeric first part throws and lands in the Catch block.
                Dim tempo() As String = Split(DataGridView_BddImages.Item(11, DataGridView_BddImages.CurrentCell.RowIndex).Value, "/")
                Dim EspaceDisqueMo As Double = tempo(0) / 1048576
                ProgressBar_Partage.Maximum = Int(EspaceDisqueMo * 10) + 1

                ' RecupererCarnet downloads the selected file into the Archives folder, waits for
                ' Label_Compteur to read "Terminé" and sets Bdd_Access to the local path; the text
                ' of that path then decides which of the branches below runs.
                Call RecupererCarnet()
                Label_Téléchargement.Text = "Terminé"
                ' Erreur is 1 when the grid had no rows or RecupererCarnet caught an exception, so
                ' the UI is restored and nothing is imported.
                If Erreur = 1 Then
                    Onglets.Enabled = True
                    DataGridView_BddImages.Visible = True
                    Exit Sub
                End If
                'Import du catalogue de timbres
                If InStr(Bdd_Access, ".mdb") And InStr(Bdd_Access, "COTES") = 0 Then
                    ' Repainting and pumping messages before the long import keeps the form from
                    ' looking frozen while the Access import runs.
                    Me.Refresh()
                    DataGridView_BddImages.Refresh()
                    ComboBox_Fichier.Refresh()
                    Bouton_Actualiser2.Refresh()
                    My.Application.DoEvents()
                    Me.Cursor = Cursors.WaitCursor

                    ' The Access import is called directly with no sender or event arguments;
                    ' afterwards TextBox_Erreur reading "1" means it was cancelled or failed.
                    Bouton_ImportAccess_Click(Nothing, Nothing)
                    Texte_Temp3 = ""
                    If TextBox_Erreur.Text <> "1" Then
                        TextBox_InfoPartage.Text = "L'Album virtuel ou le catalogue a été ajouté à la base de données des timbres avec succès. Vous pouvez le consulter dans l'onglet 'Catalogues-Collection'."
                        TextBox_Erreur.Text = ""
                        'ajoute le nouveau Pays au fichier texte des téléchargements
                        Dim NomFichier = Dossier_Appli & "\Archives\TELECHARGEMENTS-" & CheckedList_Collections.SelectedIndex & ".txt"
                        ' Pays_Lots is a two-row table, with the name in row 0 and the value in
                        ' row 1; names sit in the second index because ReDim Preserve can only
                        ' resize the last dimension.
                        Dim Pays_Lots(,) As Object
                        Dim Total As Object = 0
                        ReDim Pays_Lots(1, 0)
                        ' A missing file is seeded with every entry of Liste_Pays followed by
                        ' every entry of Liste_Lots_Thèmes, each with value 0; the counts come
                        ' from TextBox_Nb_Pays and TextBox_Nb_Lots, and CInt throws on text that
                        ' is not numeric.
                        If System.IO.File.Exists(NomFichier) = False Then
                            '*****-Importer un Pays, TELECHARGEMENT-x est créé (le pointeur d'écriture est en mode ajouter (True (écriture à la suite des données existantes dans le fichier))
                            Using Écrire As New StreamWriter(NomFichier, True, System.Text.Encoding.UTF8)

                            Dim Nb_Pays = CInt(TextBox_Nb_Pays.Text)
                            If Nb_Pays > 0 Then
                                For y = 0 To Nb_Pays - 1
                                    Dim LS As Object = Liste_Pays.Items.Item(y).ToString.ToUpper & "/0"
                                    Écrire.WriteLine(LS)
                                    ' Growing the table after each entry keeps one spare empty
                                    ' column at the end, so n entries occupy n+1 columns.
                                    Pays_Lots(0, y) = Liste_Pays.Items.Item(y).ToString.ToUpper
                                    Pays_Lots(1, y) = "0"
                                    ReDim Preserve Pays_Lots(1, y + 1)
                                Next
                            End If

                            Dim Nb_Lots = CInt(TextBox_Nb_Lots.Text)
                            If Nb_Lots > 0 Then
                                For y = 0 To Nb_Lots - 1
                                    Dim LS As String = Liste_Lots_Thèmes.Items.Item(y).ToString.ToUpper & "/0"
                                    Écrire.WriteLine(LS)
                                    Dim tempo1() As String = Split(LS, "/")
                                    ' Lots are placed after the countries at index Nb_Pays + y;
                                    ' splitting the written line only recovers the upper-cased
                                    ' name and "0".
                                    Pays_Lots(0, Nb_Pays + y) = tempo1(0)
                                    Pays_Lots(1, Nb_Pays + y) = tempo1(1)
                                    ReDim Preserve Pays_Lots(1, Nb_Pays + y + 1)
                                Next
                            End If

                            ' Total counts the filled columns; the spare column at index Total
                            ' stays empty.
                            Total = Nb_Pays + Nb_Lots
                            End Using
                        Else
                            '*****-Importer un Pays, TELECHARGEMENT-x est mis à jour.
                            IniReader = File.OpenText(NomFichier)
                            Dim n As Integer = 0
                            Dim Ligne = IniReader.ReadLine
                            While Ligne <> ""
                                Dim tempo1() As String = Split(Ligne, "/")
                                Pays_Lots(0, n) = tempo1(0)
                                Pays_Lots(1, n) = tempo1(1)
                                n += 1
                                ReDim Preserve Pays_Lots(1, n)
                                Ligne = IniReader.ReadLine
                            End While
                            Total = n
                            IniReader.Close()
                        End If

                        ' Doubled apostrophes are reduced to single ones before splitting on ", ",
                        ' e.g. "FRANCE, MONACO" gives two names.
                        Pays = Split(A1.ToString.Replace("''", "'"), ", ")

                        y = 0
                        Dim Durée As Integer = Pays.Length - 1
                        ' Each name already present in the table gets A2 as its new value and is
                        ' blanked in Pays so the next loop does not append it again. The
                        ' comparison is case-sensitive against upper-case table names. An A2 above
                        ' 99 loses 100, e.g. 105 is stored as "5".
                        For y = 0 To Durée
                            Dim Boucle As Integer = Total - 1
                            For w As Integer = 0 To Boucle
                                If Pays(y).ToUpper = Pays_Lots(0, w) Then
                                    Pays_Lots(0, w) = Pays(y).ToUpper
                                    If CInt(A2) > 99 Then A2 = CStr(CInt(A2) - 100)
                                    Pays_Lots(1, w) = A2
                                    Pays(y) = ""
                                End If
                            Next
                        Next
                        ' Names left unmatched are appended from index Total on, with Test2
                        ' counting them, e.g. Total 4 and two new names fill columns 4 and 5,
                        ' leaving Test2 at 2.
                        Durée = Pays.Length - 1
                        y = 0
                        While y <= Durée
                            If Pays(y) <> "" Then
                                'redimensionnement: on ajoute une valeur à la fin du tableau.
                                ReDim Preserve Pays_Lots(1, Total + Test2)
                                Pays_Lots(0, Total + Test2) = Pays(y).ToUpper 'ajoute le Pays
                                If CInt(A2) > 99 Then A2 = CStr(CInt(A2) - 100)
                                Pays_Lots(1, Total + Test2) = A2 'ajoute un timbre au Pays
                                Test2 = Test2 + 1

                            End If
                            y = y + 1
                        End While
                        'fin ajout d'un Pays

                        'supprime le fichier TELECHARGEMENTS-x
                        File.Delete(NomFichier)
                        'Création du fichier TELECHARGEMENTS-x avec écriture à partir du début du fichier, détruisant tout le contenu s'il existe.
                        Dim Écrire2 As New StreamWriter(NomFichier, True, System.Text.Encoding.UTF8)

                        ' The file was deleted just before, so it is rewritten in full from the
                        ' table; columns with an empty name are not written.
                        For y = 0 To Total + Test2 - 1
                            If Pays_Lots(0, y) <> "" Then 'évite le bug dans le cas d'un marquage d'un thème sans images
                                Écrire2.WriteLine(Pays_Lots(0, y) & "/" & Pays_Lots(1, y))
                            End If
                        Next
                        Écrire2.Close()
                    Else
                        ' A failed or cancelled Access import skips the downloads-file and counter
                        ' updates and goes straight to the common exit at L2.
                        TextBox_InfoPartage.Text = "Vous avez annulé l'import ou une erreur est intervenue pendant l'accès à Internet."
                        GoTo L2
                    End If

                    Texte_Temp3 = TextBox_InfoPartage.Text
                    ' NbMajAuto drops by the number of names in the row and rises by the number
                    ' that were new, e.g. 5 pending with a row of 3 names, one of them new, gives
                    ' 5 - 3 + 1 = 3. Label79 then shows the singular text, the plural text, or the
                    ' up-to-date text in grey.
                    DataGridView_BddImages.Item(10, A3).Value = "A jour"
                    NbMajAuto = (NbMajAuto - Pays.Length) + Test2
                    If NbMajAuto <> 0 Then
                        Label79.ForeColor = Color.OrangeRed
                        If NbMajAuto = 1 Then
                            Label79.Text = "1 mise à jour disponible"
                        End If
                        If NbMajAuto > 1 Then
                            Label79.Text = NbMajAuto & " mises à jour disponibles"
                        End If
                    Else
                        Label79.ForeColor = Color.FromArgb(80, 80, 80)
                        Label79.Text = "Catalogues à jour"
                    End If
                    ' Item 5 of ComboBox_Fichier shows the NbEXEMiseajour count as text; the
                    ' number is replaced by one less before the counter itself is decremented, so
                    ' text and counter stay in step.
                    ComboBox_Fichier.Items(5) = ComboBox_Fichier.Items(5).ToString.Replace(NbEXEMiseajour, NbEXEMiseajour - 1)
                    NbEXEMiseajour -= 1
                    Maj_Catalogue()
                    ' The selection is pointed at the imported country so the catalogue view can
                    ' show what was just added.
                    Choix_Pays = PaysImport
                    Choix_Lot = LotImport
                    DataGridView_BddImages.Visible = True
                    DataGridView_BddImages.Refresh()
                    Me.Cursor = Cursors.Default
                    ' Clearing Bdd_Access stops the later text tests from matching, so only this
                    ' branch handles the file.
                    Bdd_Access = ""
                    GridMofif = True

                End If
                'Import des cotes
                If InStr(Bdd_Access, "COTES") <> 0 Then
                    Bouton_ImportAccess_Click(Nothing, Nothing)
                    Texte_Temp3 = ""
                    If TextBox_Erreur.Text <> "1" Then
                        TextBox_InfoPartage.Text = "La mise à jour des cotes des timbres a été effectuée avec succès."
                        TextBox_Erreur.Text = ""
                    Else
                        TextBox_InfoPartage.Text = "Vous avez annulé l'import ou une erreur est intervenue pendant l'accès à Internet."
                        GoTo L2
                    End If

                    Texte_Temp3 = TextBox_InfoPartage.Text
                    Maj_Catalogue()
                    Sélection_Auto()

                    DataGridView_BddImages.Visible = True
                    DataGridView_BddImages.Refresh()
                    Me.Cursor = Cursors.Default
                    Bdd_Access = ""
                    ' This branch returns directly and does not pass through the code at L2.
                    Exit Sub
                End If
                'import zip d'images
                If InStr(Bdd_Access, ".zip") <> 0 Then
                    ' The image counters are reset before extraction and read afterwards to build
                    ' the message. Images go to Photos under the folder named by column 9, and the
                    ' archive is read from Archives under the column 7 file name.
                    Nb_Images = 0
                    Nb_ImagesTotal = 0
                    Pays_Images = DataGridView_BddImages.Item(9, DataGridView_BddImages.CurrentCell.RowIndex).Value
                    DezipImages(Dossier_Appli + "\Archives\" + DataGridView_BddImages.Item(7, DataGridView_BddImages.CurrentCell.RowIndex).Value, Dossier_Appli & "\Photos\" & Pays_Images & "\")
                    Texte_Temp3 = ""
                    If Nb_Images > 0 Then
                        TextBox_InfoPartage.Text = Trim(Str(Nb_Images)) & " nouvelles images sur " & Trim(Str(Nb_ImagesTotal)) & " ont été enregistrées sous " & Dossier_Appli & "\Photos\Nom du Pays\*.*  avec succès." & vbNewLine & "Vos images personnelles ont été conservées. Le zip importé a été supprimé avec succès."
                    Else
                        TextBox_InfoPartage.Text = "Aucune nouvelle image n'a été enregistrée sous " & Dossier_Appli & "\Photos\Nom du Pays\*.*" & vbNewLine & "Vos images personnelles ont été conservées. Le zip importé a été supprimé avec succès."
                    End If
                    PaysImport = Pays_Images
                    Choix_Pays = Pays_Images
                    Choix_Lot = ""
                    DataGridView_BddImages.Refresh()
                    Texte_Temp3 = TextBox_InfoPartage.Text
                    Onglets.Enabled = True
                    GridMofif = True
                    Bdd_Access = ""
                    Me.Cursor = Cursors.Default
                End If
                'Lance l'installation d'une mise à jour au besoin
                If InStr(Bdd_Access, ".exe") <> 0 Then
                    ' For an executable, Ne_Pas_Archiver is set, then the downloaded file is
                    ' started as a process and the form closes; if the file is not on disk,
                    ' control goes to L2.
                    Ne_Pas_Archiver = True
                    Texte_Temp3 = ""
                    If TextBox_Erreur.Text = "1" Then
                        TextBox_InfoPartage.Text = "Vous avez annulé l'import ou une erreur est intervenue pendant l'accès à Internet."
                        MsgBox("Vous avez annulé l'import ou une erreur est intervenue pendant l'accès à Internet.", vbInformation, "Annulation d'un import")
                        TextBox_Erreur.Text = ""
                        Me.Cursor = Cursors.Default
                        GoTo L2
                    Else
                        Texte_Temp3 = TextBox_InfoPartage.Text
                        Me.Cursor = Cursors.Default

                        If InStr(DataGridView_BddImages.Item(7, DataGridView_BddImages.CurrentCell.RowIndex).Value, "exe") <> 0 Then
                            Dim nomfichier
                            nomfichier = Dossier_Appli + "\Archives\" + DataGridView_BddImages.Item(7, DataGridView_BddImages.CurrentCell.RowIndex).Value
                            If System.IO.File.Exists(nomfichier) = False Then GoTo L2
                            Onglets.Enabled = True
                            Application.DoEvents()
                            Process.Start(nomfichier)
                            Me.Close()
                        End If
                        Bdd_Access = ""
                    End If
                End If
                'Lance le PDF ou Acrobate Reader dans l'onglet Internet ou avec le navigateur Internet associé au pdf
                If InStr(Bdd_Access, ".pdf") <> 0 Then
                    ' The browser control is cleared to a blank page before the PDF choice is
                    ' offered.
                    WebCDCollector.BringToFront()
                    WebCDCollector.Navigate(New Uri("about:blank"))

                    'efface puis affiche le message.
                    Texte_Temp3 = ""
                    If TextBox_Erreur.Text = "1" Then

                        TextBox_InfoPartage.Text = "Vous avez annulé l'import ou une erreur est intervenue pendant l'accès à Internet."
                        MsgBox("Vous avez annulé l'import ou une erreur est intervenue pendant l'accès à Internet.", vbInformation, "Annulation d'un import")
                        TextBox_Erreur.Text = ""
                        Me.Cursor = Cursors.Default
                    Else
                        If InStr(DataGridView_BddImages.Item(7, DataGridView_BddImages.CurrentCell.RowIndex).Value, "pdf") <> 0 Then
                            TextBox_InfoPartage.Text = "Le fichier a été enregistré sous " & Dossier_Appli & "\Archives\*.*  avec succès." & vbNewLine & "Vous pourrez le lire à l'aide d'Acrobat Reader dans l'Explorateur Windows."
                            Texte_Temp3 = TextBox_InfoPartage.Text
                        End If

                        ' Yes opens the local file in tab 5 through a file URI; any other answer
                        ' navigates the same control to Fichier_InfoGénérales.
                        Select Case MsgBox("Désirez-vous afficher le PDF dans l'onglet 'Internet' de PHILA-Collector ou dans le navigateur Internet par défaut ?", MsgBoxStyle.YesNo, "Import et affichage d'un PDF")
                            Case MsgBoxResult.Yes
                                Dim nomfichier = Dossier_Appli + "\Archives\" + DataGridView_BddImages.Item(7, DataGridView_BddImages.CurrentCell.RowIndex).Value
                                If System.IO.File.Exists(nomfichier) = False Then GoTo L2
                                Onglets.SelectedIndex = 5
                                WebCDCollector.BringToFront()
                                WebCDCollector.Navigate(New Uri("File:///" + nomfichier))
                                Me.Cursor = Cursors.Default
                            Case Else
                                WebCDCollector.BringToFront()
                                WebCDCollector.Navigate(New Uri(Fichier_InfoGénérales))
                        End Select


                        Bdd_Access = ""

                    End If
                End If

' Common exit: the tabs, grid and cursor are restored, Bdd_Access is cleared, and the status text
' is kept in Texte_Temp3, the same field the MouseEnter handler saves into before it shows help
' text.
L2:
                Onglets.Enabled = True
                DataGridView_BddImages.Visible = True
                Label_ExportMC.Visible = False
                Texte_Temp3 = TextBox_InfoPartage.Text
                Me.Cursor = Cursors.Default
                Bdd_Access = ""
            End If


        Catch ex As Exception
            Onglets.Enabled = True
            DataGridView_BddImages.Visible = True
            Label_ExportMC.Visible = False
            Bdd_Access = ""
            Me.Cursor = Cursors.Default
            MsgBox("L'import n'a pas pu être terminé." & vbCrLf & ex.Message, vbExclamation, "Erreur pendant l'import")
        End Try

    End Sub

    ''' <summary>
    ''' Downloads the file named by the current grid row into the Archives folder, blocks until
    ''' Label_Compteur reads "Terminé", then publishes the local path in Bdd_Access. Any failure is
    ''' reported through Erreur = 1 rather than an exception.
    ''' </summary>
    Private Sub RecupererCarnet()
        Try
            Dim Dossier1 = Dossier_Appli & "\Archives\"
            Dim NomComplet = ""
            Dim Nom = ""
            Label_Compteur.Text = ""
            ' The downloader is built from the FTP site, the FTP folder, and the two stringUserMdp
            ' entries.
            Dim Démarre = New PPWebFunction(Site_ftp, CStr(Dossier_ftp), stringUserMdp(0), stringUserMdp(1))
            Dim Test0 = 0

            Test0 = DataGridView_BddImages.Rows.Count
            If Test0 > 0 Then
                ' Column 0 gives the remote name and column 7 the local file name; both stay empty
                ' when no cell is selected.
                If DataGridView_BddImages.SelectedCells.Count <> 0 Then NomComplet = DataGridView_BddImages.Item(0, DataGridView_BddImages.CurrentCell.RowIndex).Value
                If DataGridView_BddImages.SelectedCells.Count <> 0 Then Nom = DataGridView_BddImages.Item(7, DataGridView_BddImages.CurrentCell.RowIndex).Value
                ' The return value of Download is not used; success is judged only by
                ' TextBox_Erreur. The wait loop has no timeout and ends only when Label_Compteur's
                ' text becomes "Terminé", pumping messages while keeping the wait cursor and tab 7
                ' in front.
                Dim Retour = Démarre.Download(NomComplet, Dossier1 + Nom, True, FtpClient)
                If TextBox_Erreur.Text <> "1" Then
                    While Label_Compteur.Text <> "Terminé"
                        Application.DoEvents()
                        Me.Cursor = Cursors.WaitCursor
                        If Onglets.SelectedIndex <> 7 Then Onglets.SelectedIndex = 7
                    End While
                    Bdd_Access = Dossier1 + Nom
                    ' Choix_Lot is the local file name without ".mdb"; for other extensions it is
                    ' the name unchanged.
                    Choix_Lot = Nom.replace(".mdb", "")
                End If
            Else
                ' An empty grid is reported through Erreur so the caller restores the UI and
                ' stops.
                Erreur = 1
            End If

            Démarre = Nothing
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Any exception also sets Erreur, so the caller treats it the same way as an empty
            ' grid.
            TextBox_InfoPartage.Text = "Une erreur s'est produite lors de l'accès au fichier. Recommencez l'import SVP."
            Erreur = 1
        End Try

    End Sub

    Private Sub Bouton_Actualiser_MouseEnter(sender As Object, e As EventArgs) Handles Bouton_Actualiser2.MouseEnter, Bouton_Actualiser2.Enter
        ' Without "Utilisateur enregistré" in TextBox_Evaluation, the import button is disabled
        ' and a licence notice is shown; nothing here re-enables it. Otherwise the current text is
        ' saved in Texte_Temp3 and the control's tooltip is shown, without the sentence about
        ' disabling tooltips.
        If InStr(TextBox_Evaluation.Text,"Utilisateur enregistré")=0
            TextBox_InfoPartage.Text = "Les fonctions de téléchargement des images ou des catalogues sont réservées aux utilisateurs disposant d'une licence !"
            Bouton_ImportBdd.Enabled=False
        Else
            Texte_Temp3 = TextBox_InfoPartage.Text
            TextBox_InfoPartage.Font = New Font(Label_Photo.Font, FontStyle.Regular)
            TextBox_InfoPartage.ForeColor = Color.Black
            TextBox_InfoPartage.Text = ToolTip_Aide.GetToolTip(DirectCast(sender, Control)).Replace(vbNewLine & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        End If
    End Sub

End Class
