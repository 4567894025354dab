' Event handlers for a stamp-collection form that browses a catalogue kept in the Timbres table,
' using Label_Photo as the status line for hints, refusals and results. Hovering the delete and
' add buttons only writes explanatory text to that label. The image handler copies a chosen JPG
' over the current stamp's front or back photo and deletes the matching thumbnail. The add handler
' picks one of three ways to add, based on the selection. Two routines copy catalogue rows into a
' theme inside a transaction, report failure to the handler through the shared Erreur field and
' reopen the shared BddTimbres connection afterwards.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    '// DECLARATIONS pour l'utilisation de la Base de Données TIMBRES ////////////////////////////////////////////////////////////////////////////////////////////////////////


    '// variables de surlignage de la liste de timbres sélectionnée et de bascule de la couleur du texte des boutons de bordure de l'image


    '////////////////////////////////////////////////////////////////////////////////////////////////////////////// B O U T O N S   T O O L T I P S
    Private Sub Bouton_Supprimer_MouseEnter(sender As Object, e As EventArgs) Handles Bouton_Supprimer.MouseEnter
        ' Sets the shared En_Rouge flag before any hint is written, whichever branch runs below.
        En_Rouge = True

        ' The parentheses group the three Or tests, so a deletion from a personal list needs the
        ' stamp list to be off the catalogue colour and at least one of the three lists to have a
        ' selection. VB And/Or do not short-circuit, so every operand is evaluated.
        If Liste_Timbres.BackColor <> Color_Catalogue And (Liste_Timbres2.SelectedItems.Count <> 0 Or ListBox_Mancoliste.SelectedItems.Count <> 0 Or ListBox_Dispoliste.SelectedItems.Count <> 0) Then
            ' Only the codes C, M and D set a message; any other value leaves Label_Photo as it
            ' was.
            Select Case Liste_Sélectionnée
                Case "C"
                    Label_Photo.Text = "Supprimer la sélection de timbres de la Collection après confirmation."

                Case "M"
                    Label_Photo.Text = "Supprimer la sélection de timbres de la Mancoliste après confirmation."

                Case "D"
                    Label_Photo.Text = "Supprimer la sélection de timbres de la Dispoliste après confirmation."
            End Select
        Else
            ' Years selected with no stamp selected means a whole-year deletion, which this button
            ' does not offer, so the hint points to the year list's menu.
            If Liste_Années.SelectedItems.Count > 0 And Liste_Timbres.SelectedItems.Count = 0 Then
                Label_Photo.Text = "Pour supprimer la sélection d'année(s) complète(s), utilisez le menu contextuel de la liste des années."
            Else
                If Liste_Pays.SelectedItems.Count > 0 Then
                    Label_Photo.Text = "ATENTION : Supprimer la sélection de timbre(s) du catalogue " + Liste_Pays.SelectedItem + ", en Collection, en Mancoliste et en Dispoliste après confirmation."
                End If
                ' The two tests are independent: with both a country and a theme selected, the
                ' theme message overwrites the country one.
                If Liste_Lots_Thèmes.SelectedItems.Count > 0 Then
                    Label_Photo.Text = "ATENTION : Supprimer la sélection de timbre(s) de la thématique " + Liste_Lots_Thèmes.SelectedItem + " et en Collection après confirmation."
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Bound to both the context-menu item and the button, so both paths run the same replace,
    ''' delete-thumbnail and refresh sequence.
    ''' </summary>
    Private Sub Bouton_Photo_Click(sender As Object, e As EventArgs) Handles Picture_ContextMenuStrip4.Click, Bouton_Chemin_Image.Click         '// Affecter une image au timbre sélectionné
        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////// OPEN IMAGE WITH DIALOG BOX

        If Dossier_JPG = "" Then
            ' With no remembered folder, browsing starts in the application's Photos folder.
            OpenFileDialog1.InitialDirectory = Dossier_Appli + "\Photos\"
        Else
            OpenFileDialog1.InitialDirectory = Dossier_JPG
        End If

        ' Clearing the name first lets a cancelled dialog be detected by the empty FileName tested
        ' below, since the dialog result itself is not checked.
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Images au format JPG (*.jpg)|*.jpg"
        OpenFileDialog1.Title = "Importer une image de timbre"
        OpenFileDialog1.ShowDialog()

        Dim Nom_Image As Object = OpenFileDialog1.FileName
        If Nom_Image = "" Then
            Exit Sub
        End If

        ' Example: "D:\Scans\x.jpg" has its last backslash at position 9, so Mid(…, 1, 9) keeps
        ' "D:\Scans\" for the next browse.
        Dossier_JPG = Mid(Nom_Image, 1, InStrRev(Nom_Image, "\")) '// Return the directory name with the trailing backslash
        OpenFileDialog1.Dispose()

        Affectation_Image = True
        ' CptDos zero targets Fichier_Photo, any other value Fichier_PhotoDos; this path drives
        ' the confirmation and the thumbnail deletion.
        If CptDos = 0 Then
            Fichier_Photo_Temp = Fichier_Photo
        Else
            Fichier_Photo_Temp = Fichier_PhotoDos
        End If

        Dim Vignette_Existe As String
        ' Confirmation is asked only when the target already exists; answering No leaves every
        ' file untouched, although Affectation_Image is already True.
        If File.Exists(Fichier_Photo_Temp) Then
            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////// CHECK IMAGE AVAILABLE
            Dim Response = MsgBox("Remplacer l'image du timbre par votre sélection ?",
                MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question,
                "Remplacer une image existante")

            If Response = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' The thumbnail path is the lowercased photo path with every "photos" replaced, e.g.
        ' "…\Photos\France\12.jpg" becomes "…\miniatures\france\12.jpg"; deleting it keeps no
        ' thumbnail of the replaced image.
        Vignette_Existe = Fichier_Photo_Temp.ToLower.Replace("photos", "miniatures")
        If File.Exists(Vignette_Existe) Then
            File.Delete(Vignette_Existe)
        End If

        '// Enregistrer l'image sélectionnée et afficher le résultat
        Try
            If CptDos = 0 Then
                ' Picking either placeholder image MANQUANT.JPG or MANQUANT-D.JPG from the Photos
                ' folder copies nothing; it deletes the stamp's own photo and flags it as missing.
                If Nom_Image <> Dossier_Appli + "\Photos\MANQUANT.JPG" And Nom_Image <> Dossier_Appli + "\Photos\MANQUANT-D.JPG" Then
                    ' Everything before the last backslash is the folder, e.g.
                    ' "C:\App\Photos\France\12.jpg" gives "C:\App\Photos\France"; it is created so
                    ' File.Copy has a destination.
                    Dim Chemin_Nom_Fichier = InStrRev(Fichier_Photo, "\")
                    Dim Chemin As Object = Strings.Left(Fichier_Photo, Chemin_Nom_Fichier - 1)
                    If Not Directory.Exists(CStr(Chemin)) Then
                        Directory.CreateDirectory(CStr(Chemin))
                    End If

                    ' When source and target are the same file (ignoring case), the copy is
                    ' skipped, since File.Copy onto itself throws.
                    If Nom_Image.ToString.ToLower = Fichier_Photo.ToString.ToLower Then
                    Else
                        File.Copy(Nom_Image, Fichier_Photo, True)
                    End If
                    ' Normal attributes clear a read-only flag carried over from the source, so a
                    ' later replacement or deletion of this file is not refused.
                    File.SetAttributes(Fichier_Photo, FileAttributes.Normal)
                Else
                    If File.Exists(Fichier_Photo) Then
                        File.Delete(Fichier_Photo)
                    End If
                    Label_Photo.Text = Fichier_Photo + " manquante."
                    ' The red background on the first image button marks the front photo as
                    ' missing.
                    Bouton_Image1.BackgroundImage = My.Resources.Frouge
                End If
            Else
                ' The back image is named from Fichier_JPG rather than Fichier_PhotoDos, and
                ' nothing happens unless the name contains ".jpg" in any case.
                If InStr(Fichier_JPG.ToLower, ".jpg") Then
                    Dim Fichier_JPG_Dos As String = ""
                    If InStr(Fichier_JPG.ToLower, ".jpg") Then
                        ' The Replace is case-sensitive, e.g. "12.jpg" becomes "12-D.jpg".
                        Fichier_JPG_Dos = Fichier_JPG.Replace(".jpg", "-D.jpg")
                    End If

                    If Nom_Image <> Dossier_Appli + "\Photos\MANQUANT.JPG" And Nom_Image <> Dossier_Appli + "\Photos\MANQUANT-D.JPG" Then
                        Dim Chemin_Nom_Fichier As Object = InStrRev(Fichier_JPG_Dos, "\")
                        Dim Chemin As Object = Strings.Left(Fichier_JPG_Dos, Chemin_Nom_Fichier - 1)

                        If Not Directory.Exists(CStr(Chemin)) Then
                            Directory.CreateDirectory(CStr(Chemin))
                        End If

                        If Nom_Image.ToString.ToLower = Fichier_JPG_Dos.ToString.ToLower Then
                        Else
                            File.Copy(Nom_Image, Fichier_JPG_Dos, True)
                        End If
                        File.SetAttributes(Fichier_JPG_Dos, FileAttributes.Normal)
                    Else
                        If File.Exists(Fichier_JPG_Dos) Then
                            File.Delete(Fichier_JPG_Dos)
                        End If
                        Label_Photo.Text = Fichier_JPG_Dos + " manquante."
                        ' Orange-red text on the second image button marks the back photo as
                        ' missing.
                        Bouton_Image2.ForeColor = Color.OrangeRed
                    End If
                End If
            End If

            ' Runs only when every file step succeeded; an exception jumps past the refresh and
            ' ImagePerso keeps its previous value.
            Mise_A_Jour_Image_Perso("P")
            Afficher_Timbre("P")
            ImagePerso = "P"
        Catch exp As Exception
            ' Any file failure (directory, copy, delete, attributes) ends here with one message;
            ' files already changed stay changed.
            MsgBox("Une erreur d'accès aux fichiers est intervenue." + ControlChars.CrLf + "Affectation d'image abandonnée.", MsgBoxStyle.Information Or MsgBoxStyle.ApplicationModal, "Affectation d'une image")
        End Try
        ' Set even after a file error, but not after a cancel or a refusal, which leave earlier.
        AlbumsModif = True
    End Sub


    Private Sub Bouton_Ajouter_Click(sender As Object, e As EventArgs) Handles Bouton_Ajouter.Click
        Dim ChoixPays = Trim(ComboBox_Pays.Text)
        Dim ChoixLot = Trim(ComboBox_Lots.Text)

        ' A theme may not share a name with a country in Liste_Pays: typing "France" as theme
        ' while "France" is a listed country stops here before anything is written.
        If Liste_Pays.Items.IndexOf(ChoixLot) <> -1 Then
            En_Rouge = True
            Label_Photo.ForeColor = Color.DarkRed
            Label_Photo.Font = New Font(Label_Photo.Font, FontStyle.Bold)
            Label_Photo.Text = "Il est impossible de définir une « Thématique » et un « Pays » de même nom. Modifiez le nom de la « Thématique »."
            Exit Sub
        End If

        Dim ChoixAnnée = Trim(TextBox_Année.Text)
        Dim ChoixNumero = Trim(TextBox_Numero_Timbre.Text)
        Dim Fichier_Temp = CStr(Liste_Timbres.SelectedItem)

        ' Reset before dispatch; the two copy routines set it to 1 on a database failure and the
        ' test below then skips the refresh.
        Erreur = 0
        EntréeRecherche = False
        AlbumsModif = True

        Dim Items() As Object
        Dim Nombre_Items As Object = Liste_Timbres.SelectedItems.Count - 1
        ReDim Items(Nombre_Items)
        Dim Index_Liste As Integer
        For Index_Liste = 0 To Nombre_Items
            Items(Index_Liste) = Liste_Timbres.SelectedItems(Index_Liste)
        Next

        Dim Index As Integer = Liste_Timbres.SelectedIndex  ' positionner l'index sur le premier élément sélectionné

        '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////// SAVE TIMBRE INFO

        If Liste_Timbres.SelectedItems.Count = 1 Then
            Ajout_Dans_Lot()
        ElseIf Liste_Timbres.SelectedItems.Count > 1 Then 'création de valeurs à partir d'une sélection dans la liste
            Créer_Timbres_Thématique(ChoixPays, ChoixLot, ChoixAnnée)
        Else
            If Liste_Années.SelectedIndex <> -1 And Liste_Pays.SelectedIndex <> -1 And ChoixLot <> "" Then 'création d'une année dans un thème
                Créer_Année_Thématique(ChoixPays, ChoixLot, ChoixAnnée)
            Else
                Ajout_Dans_Lot()
            End If
        End If

        If Erreur = 1 Then
            Surligner_Composant_Actif()
        Else
            Try
                ' The new stamp's photo path swaps the previous country for the new one, e.g.
                ' Photos\France\12.jpg becomes Photos\Monaco\12.jpg; an existing target is not
                ' overwritten and any failure is ignored so the refresh still runs.
                Dim Fichier_Photo_Lot = Fichier_Photo.Replace(Choix_Pays, ChoixPays)
                If Choix_Pays <> ChoixPays Then
                    If Not Directory.Exists(Dossier_Appli + "\Photos\" + ChoixPays) Then
                        Directory.CreateDirectory(Dossier_Appli + "\Photos\" + ChoixPays)
                    End If
                    If Not File.Exists(Fichier_Photo_Lot) Then
                        File.Copy(Fichier_Photo, Fichier_Photo_Lot)
                    End If
                End If
            Catch exp As Exception
            End Try

            ' The catalogue is refreshed before the selection below, which looks the entered
            ' values up in the lists.
            Maj_Catalogue()
            Choix_Pays = ChoixPays
            Choix_Lot = ChoixLot
            Choix_Référence = ChoixNumero
            ' A country without a theme selects the country; every other case, including both
            ' empty, selects in the theme list.
            If Choix_Pays <> "" And Choix_Lot = "" Then
                Liste_Pays.SelectedItem = Choix_Pays
            Else
                Liste_Lots_Thèmes.SelectedItem = Choix_Lot
            End If
            Choix_Année = ChoixAnnée
            ' Years are held in the list as Double, so the text year is converted; a year not in
            ' the list gives index -1, which clears the selection.
            Liste_Années.SelectedIndex = Liste_Années.Items.IndexOf(CDbl(Choix_Année))
            Dim Compteur As Integer = 0
            Dim Début_Timbre As String = ""
            ' Finds the first item equal to the number and how many match. With matches at 4, 5
            ' and 6, the selection goes to 4 + 3 - 1 = 6, the last one, which assumes the matches
            ' are adjacent. Without a match (a whole year copied, no number), nothing is selected.
            For Index_Items As Integer = 0 To Liste_Timbres.Items.Count - 1
                If Liste_Timbres.Items(Index_Items) = ChoixNumero Then
                    If Début_Timbre = "" Then
                        Début_Timbre = CStr(Index_Items)
                    End If
                    Compteur += 1
                End If
            Next
            ' A list holding a single stamp is selected whether or not its number matched.
            If Liste_Timbres.Items.Count = 1 Then
                Liste_Timbres.SelectedIndex = 0
            ElseIf Début_Timbre <> "" Then
                Liste_Timbres.SelectedIndex = CDbl(Début_Timbre) + Compteur - 1
            End If

            ' The photo is shown only when the file exists, so a stamp without image keeps the
            ' current display.
            If File.Exists(Fichier_Photo) Then
                Mise_A_Jour_Image_Perso("P")
                Afficher_Timbre("P")
                ImagePerso = "P"
            End If

            Surligner_Composant_Actif()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Copies every stamp shown for the selected year into the theme, skipping those already
    ''' present there.
    ''' </summary>
    Private Sub Créer_Année_Thématique(ByVal NomPays As String, ByVal NomThématique As String, ByVal AnnéeThématique As String)
        Me.Cursor = Cursors.WaitCursor

        ' An empty stamp list gives -1, so the arrays are empty, the loop never runs and an empty
        ' transaction is committed.
        Dim ListeTemp As Object = Liste_Timbres.Items.Count - 1

        'ET POUR LES ANNEES VALIDES
        Dim ListeNumero(ListeTemp)
        ' Numbers come from Liste_Timbres and keys from ListBox_Clés_Timbres by position, so both
        ' lists must hold the same stamps in the same order.
        Dim ListeClef(ListeTemp)
        Liste_Timbres.Items.CopyTo(ListeNumero, 0)
        ListBox_Clés_Timbres.Items.CopyTo(ListeClef, 0)

        ' Using disposes the shared connection at End Using, which is why a new one is opened
        ' after the block.
        Using BddTimbres
            Try
                ' All inserts share one transaction. A failure jumps to the Catch, where Close
                ' discards the uncommitted transaction. Either every missing stamp is added or
                ' none is, and the failure is shown.
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                For Index_Items As Integer = 0 To ListeTemp
                    RequeteBddTimbres.Parameters.Clear()
                    ' OleDb binds ? placeholders by position, not by name, so the AddWithValue
                    ' calls must stay in Pays, Lot, Annee, Numero order.
                    RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Pays = ?) AND (Lot = ?) AND (Annee = ?) AND (Numero = ?)"
                    RequeteBddTimbres.Parameters.AddWithValue("@Pays", NomPays)
                    RequeteBddTimbres.Parameters.AddWithValue("@Lot", NomThématique)
                    RequeteBddTimbres.Parameters.AddWithValue("@Annee", CDbl(AnnéeThématique))
                    RequeteBddTimbres.Parameters.AddWithValue("@Numero", CStr(ListeNumero(Index_Items)))
                    Dim DataReader_Temp As OleDbDataReader = RequeteBddTimbres.ExecuteReader()
                    DataReader_Temp.Read()
                    RequeteBddTimbres.Parameters.Clear()

                    If Not DataReader_Temp.HasRows Then
                        DataReader_Temp.Close()
                        ' INSERT … SELECT clones the catalogue row with this key into the theme:
                        ' counts and value are set to 0, Numero2, Page and Utilisateur2 are NULL,
                        ' and Utilisateur3 gets a fixed literal. Pays comes from the source row.
                        RequeteBddTimbres.CommandText =
                            "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, " +
                            "Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, " +
                            "Utilisateur1, Utilisateur2, Utilisateur3) Select Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, 0, 0, 0, " +
                            "Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, " + GetStringSQL(NomThématique) +
                            ", NULL, Utilisateur1, NULL, 'XXXXQ0X' FROM Timbres WHERE Clef = " + CStr(ListeClef(Index_Items))
                        RequeteBddTimbres.ExecuteNonQuery()
                    End If
                    ' Also closes the reader when no insert ran, so the next loop's command does
                    ' not find an open reader on the connection.
                    DataReader_Temp.Close()

                Next Index_Items
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch exp As Exception
                BddTimbres.Close()
                ' Read by Bouton_Ajouter_Click to skip the refresh and reselection.
                Erreur = 1
                MsgBox("Les timbres n'ont pas été enregistrés." & vbCrLf & exp.Message, MsgBoxStyle.Exclamation, "Erreur d'accès à la base de données")
            End Try
        End Using

        ' A fresh connection replaces the disposed one, because the form's other database code
        ' uses BddTimbres.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies only the selected stamps into the theme. Numbers come from the selected items, and
    ''' each key comes from ListBox_Clés_Timbres at the same index. Selected indices 2 and 5 take
    ''' keys at items 2 and 5.
    ''' </summary>
    Private Sub Créer_Timbres_Thématique(ByVal NomPays As String, ByVal NomThématique As String, ByVal AnnéeThématique As String)
        Me.Cursor = Cursors.WaitCursor

        Dim ListeTemp As Object = Liste_Timbres.SelectedItems.Count - 1

        'ET POUR LES ANNEES VALIDES
        Dim ListeNumero(ListeTemp)
        Dim ListeClef(Liste_Timbres.SelectedItems.Count - 1)
        Dim ListeSelect(ListeTemp) As Integer

        ' Here ListeClef receives the displayed numbers and ListeNumero the keys, the reverse of
        ' Créer_Année_Thématique.
        Liste_Timbres.SelectedItems.CopyTo(ListeClef, 0)
        Liste_Timbres.SelectedIndices.CopyTo(ListeSelect, 0)
        For Index_Items As Integer = 0 To ListeTemp
            ListeNumero(Index_Items) = ListBox_Clés_Timbres.Items(ListeSelect(Index_Items))
        Next Index_Items

        Using BddTimbres
            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                For Index_Items As Integer = 0 To ListeTemp
                    ' The duplicate check runs only with exactly one country selected; otherwise
                    ' every selected stamp is inserted even if the theme already holds it.
                    If Liste_Pays.SelectedItems.Count = 1 Then
                        RequeteBddTimbres.Parameters.Clear()
                        RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Pays = ?) AND (Lot = ?) AND (Annee = ?) AND (Numero = ?)"
                        RequeteBddTimbres.Parameters.AddWithValue("@Pays", NomPays)
                        RequeteBddTimbres.Parameters.AddWithValue("@Lot", NomThématique)
                        RequeteBddTimbres.Parameters.AddWithValue("@Annee", CDbl(AnnéeThématique))
                        RequeteBddTimbres.Parameters.AddWithValue("@Numero", CStr(ListeClef(Index_Items)))
                        Dim DataReader_Temp As OleDbDataReader = RequeteBddTimbres.ExecuteReader()
                        DataReader_Temp.Read()
                        RequeteBddTimbres.Parameters.Clear()

                        If Not DataReader_Temp.HasRows Then
                            DataReader_Temp.Close()
                            RequeteBddTimbres.CommandText =
                                "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, " +
                                "Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, " +
                                "Utilisateur1, Utilisateur2, Utilisateur3) Select Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, 0, 0, 0, " +
                                "Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, " + GetStringSQL(NomThématique) +
                                ", NULL, Utilisateur1, NULL, 'XXXXQ0X' FROM Timbres WHERE Clef = " + CStr(ListeNumero(Index_Items))
                            RequeteBddTimbres.ExecuteNonQuery()
                        End If
                        DataReader_Temp.Close()
                    Else
                        RequeteBddTimbres.CommandText =
                            "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, " +
                            "Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, " +
                            "Utilisateur1, Utilisateur2, Utilisateur3) Select Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, 0, 0, 0, " +
                            "Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, " + GetStringSQL(NomThématique) +
                            ", NULL, Utilisateur1, NULL, 'XXXXQ0X' FROM Timbres WHERE Clef = " + CStr(ListeNumero(Index_Items))
                        RequeteBddTimbres.ExecuteNonQuery()
                    End If
                Next Index_Items
                ' As in Créer_Année_Thématique, the inserts commit together or a failure discards
                ' them all when Close ends the transaction.
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch exp As Exception
                BddTimbres.Close()
                Erreur = 1
                MsgBox("Les timbres n'ont pas été enregistrés." & vbCrLf & exp.Message, MsgBoxStyle.Exclamation, "Erreur d'accès à la base de données")
            End Try
        End Using

        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Bouton_Ajouter_MouseEnter(sender As Object, e As EventArgs) Handles Bouton_Ajouter.MouseEnter
        ' Records the control that has focus, not the button, for Surligner_Composant_Actif.
        Composant_Actif = Me.ActiveControl.Name
        Label_Photo.Text = ToolTip_Aide.GetToolTip(Bouton_Ajouter).Replace(vbCrLf + "Désactivez les info-bulles dans l'onglet Configurer.", "")

        ' Case-insensitive: "Dispoliste" also disables the button, and nothing in this handler
        ' enables it again.
        If ComboBox_Lots.Text.ToUpper = "DISPOLISTE" Then
            Bouton_Ajouter.Enabled = False
            Label_Photo.Text = "Utiliser les menus contextuels réservés à la DISPOLISTE pour y affecter des timbres."
        Else
            Label_Photo.Text = "Créer un nouveau timbre "
            ' Builds e.g. "Créer un nouveau timbre France / 1960 / 12 dans le catalogue France."
            ' for country France, year 1960, number 12 and no theme.
            If ComboBox_Pays.Text <> "" Then Label_Photo.Text += ComboBox_Pays.Text
            If TextBox_Année.Text <> "" Then Label_Photo.Text += " / " + TextBox_Année.Text
            If TextBox_Numero_Timbre.Text <> "" Then Label_Photo.Text += " / " + TextBox_Numero_Timbre.Text
            If ComboBox_Pays.Text <> "" And ComboBox_Lots.Text = "" Then Label_Photo.Text += " dans le catalogue " + ComboBox_Pays.Text + "."
            If ComboBox_Pays.Text <> "" And ComboBox_Lots.Text <> "" Then Label_Photo.Text += " dans la thématique " + ComboBox_Lots.Text + "."

            ' These cases override the text above, tested in order with the first match winning;
            ' the first two need several selected stamps, the last two depend on whether
            ' Choix_Référence is set.
            If Liste_Lots_Thèmes.SelectedIndex <> -1 And ComboBox_Lots.Text <> "" And Choix_Année <> "" And Liste_Timbres.SelectedItems.Count > 1 Then
                Label_Photo.Text = "Créer la sélection de timbre(s) dans la thématique " + ComboBox_Lots.Text + "."
            ElseIf Liste_Pays.SelectedIndex <> -1 And ComboBox_Lots.Text = "" And Choix_Année <> "" And Liste_Timbres.SelectedItems.Count > 1 Then
                Label_Photo.Text = "Créer la sélection de timbre(s) dans le catalogue " + ComboBox_Pays.Text + "."
            ElseIf Liste_Pays.SelectedIndex <> -1 And ComboBox_Lots.Text <> "" And Choix_Année <> "" And Choix_Référence <> "" Then
                Label_Photo.Text = "Créer la sélection de timbre(s) dans la thématique " + ComboBox_Lots.Text + " sans doublon."
            ElseIf Liste_Pays.SelectedIndex <> -1 And ComboBox_Lots.Text <> "" And Choix_Année <> "" And Choix_Référence = "" Then
                Label_Photo.Text = "Créer la 1ère année sélectionnée (" + Choix_Année + ") dans la thématique " + ComboBox_Lots.Text + " sans doublon."
            End If

        End If
    End Sub

End Class
