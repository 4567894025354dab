' Saves edits made on a stamp record form, and can also rename a whole country catalogue when no
' stamp key is selected. The click handler first checks that the country and theme names differ.
' It then reads the record key from whichever list is active and, for a country rename, updates
' the Jet database and moves the photo folder. Next it calls Modifier, renames or copies the front
' and back photo files to match a new country or reference, and rebuilds or reselects the lists.
' The shared Choix_* fields hold the values from before the click, and Erreur stops the sequence
' after a failed step. Surligner_Composant_Actif then returns focus to the control named in
' Composant_Actif.
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    Private Sub Bouton_Modifier_Click(sender As Object, e As EventArgs) _
        Handles Bouton_Modifier.Click


        ' Set when country, lot, year or reference differs from the stored Choix_* values; True
        ' means the catalogue lists are rebuilt, False means only the current stamp is reselected.
        Dim A_Modifier As Boolean

        ' With both the country list and the theme list empty there is nothing to edit.
        If Liste_Pays.Items.Count = 0 And Liste_Lots_Thèmes.Items.Count = 0 Then
            Exit Sub
        End If
        If Liste_Pays.SelectedItems.Count = 0 And Liste_Lots_Thèmes.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' Trimmed text held as Object, so the comparisons below are late-bound; if both combos are
        ' empty, "" = "" is True and the handler stops with the same-name message.
        Dim Pays As Object = Trim(ComboBox_Pays.Text)
        Dim Lot As Object = Trim(ComboBox_Lots.Text)

        If Pays = Lot Then
            En_Rouge = True
            Label_Photo.ForeColor = Color.DarkRed
            Label_Photo.Font = New Font(Label_Photo.Font, FontStyle.Bold)
            Label_Photo.Text = "Il est impossible de définir une « Thématique » et un « Pays » avec le même nom. Modifiez le nom de la « Thématique »."
            Exit Sub
        End If

        ' Snapshot taken before any rename so the old folder and country text stay available for
        ' the SQL WHERE clause and for the photo path replacements.
        Dim Ancien_Pays As Object = Choix_Pays
        Dim Année As Object = TextBox_Année.Text
        Dim Référence As Object = TextBox_Numero_Timbre.Text
        ' A key of 0 means no stamp record was found in the active list, and the block below then
        ' treats the click as a country rename.
        Dim Clef As Object = 0
        ' Colour captured at click time, so the later test decides whether the catalogue view is
        ' redisplayed after the lists are rebuilt.
        Dim Couleur_Ref As Color = Liste_Timbres.BackColor

        Bouton_Modifier.BackColor = Color.White

        EntréeRecherche = False

        AlbumsModif = True

        ' Each ListBox_Clés_* list holds the record keys at the same index as the titles shown in
        ' its visible list, so the selected index maps to the key.
        Select Case Liste_Sélectionnée
            Case "C"
                If Liste_Timbres2.SelectedIndex <> -1 Then
                    Clef = ListBox_Clés_Collection.Items(Liste_Timbres2.SelectedIndex)
                End If
            Case "M"
                If ListBox_Mancoliste.SelectedIndex <> -1 Then
                    Clef = ListBox_Clés_Mancoliste.Items(ListBox_Mancoliste.SelectedIndex)
                End If
            Case "D"
                If ListBox_Dispoliste.SelectedIndex <> -1 Then
                    Clef = ListBox_Clés_Dispoliste.Items(ListBox_Dispoliste.SelectedIndex)
                End If
        End Select

        ' Runs last, so a selection in the catalogue-coloured stamp list overrides any key taken
        ' from the collection, mancoliste or dispoliste lists.
        If Liste_Timbres.SelectedIndex <> -1 And Liste_Timbres.BackColor = Color_Catalogue Then
            Clef = ListBox_Clés_Timbres.Items(Liste_Timbres.SelectedIndex)
        End If

        ' Reset so that only a failure during this click stops the steps after the database update
        ' and after Modifier.
        Erreur = 0


        '*************************************
        ' On vérifie que « PAYS » ne correspond pas déjà à un catalogue existant
        '*************************************
        If Clef = 0 Then
            ' Renaming needs a selected country; without one the handler ends silently.
            If Liste_Pays.SelectedItem Is Nothing Then Exit Sub
            ' Refused if the new name is already in the list; leaving the name unchanged also hits
            ' this, because the selected country is found in its own list.
            If Liste_Pays.Items.IndexOf(Pays) <> -1 Then

                En_Rouge = True
                Label_Photo.ForeColor = Color.DarkRed
                Label_Photo.Font = New Font(Label_Photo.Font, FontStyle.Bold)
                Label_Photo.Text = "Impossible de renommer « " + Liste_Pays.SelectedItem.ToString + " » vers « " + Pays + " » qui existe déjà."
                Exit Sub

            Else
                Dim Réponse As MsgBoxResult
                Réponse = MsgBox("Le pays « " + Liste_Pays.SelectedItem.ToString + " » va être renommé vers « " + Pays + " »" + vbNewLine +
                                 "Confirmez cette modification.", MsgBoxStyle.Critical + vbOKCancel, "Renommer un Catalogue de timbres")
                If Réponse = MsgBoxResult.Cancel Then Exit Sub

                ' The Using block disposes BddTimbres on exit, so the connection is recreated and
                ' reopened below before any later command uses it.
                Using BddTimbres
                    Try
                        ConnectBddTimbres = BddTimbres.BeginTransaction
                        RequeteBddTimbres.Connection = BddTimbres
                        RequeteBddTimbres.Transaction = ConnectBddTimbres
                        ' Moves only rows whose Lot is NULL or ends in OLISTE (for example
                        ' MANCOLISTE and DISPOLISTE); stamps filed under other theme lots keep
                        ' their old country.
                        RequeteBddTimbres.CommandText = "UPDATE Timbres " +
                                 "SET Pays = " + GetStringPays(Pays) +
                                 " WHERE ((Pays = " + GetStringPays(Ancien_Pays) + ") AND (Lot IS NULL))" +
                                 " OR ((Pays = " + GetStringPays(Ancien_Pays) + ") AND (Lot LIKE '%OLISTE'))"
                        RequeteBddTimbres.ExecuteNonQuery()
                        ConnectBddTimbres.Commit()
                        BddTimbres.Close()

                    Catch ex As Exception
                        BddTimbres.Close()
                        Erreur = 1
                        MsgBox("Le pays « " & Ancien_Pays & " » n'a pas pu être renommé vers « " & Pays & " »." & vbNewLine &
                               ex.Message, MsgBoxStyle.Critical, "Renommer un Catalogue de timbres")
                    End Try
                End Using
                ' Recreated whether or not the update failed, so later code always has an open
                ' connection.
                BddTimbres = New OleDb.OleDbConnection _
                    ("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                BddTimbres.Open()
                ' A failed update stops here, before the photo folder is moved.
                If Erreur = 1 Then Exit Sub
            End If

            AModifier = False

            Try
                ' Directory.Move throws if the target folder already exists; the catch only shows
                ' a message, and the handler still goes on to update Choix_Pays and the lists.
                If Directory.Exists(Dossier_Appli & "\Photos\" & Ancien_Pays) Then
                    Directory.Move(Dossier_Appli & "\Photos\" & Ancien_Pays, Dossier_Appli & "\Photos\" & Pays)
                End If

            Catch ex As Exception
                MsgBox("Le déplacement des images du pays « " + Liste_Pays.SelectedItem.ToString + " » vers le dossier .../Photos/" + Pays + "/ a été interrompu car le dossier cible existe déjà. " + vbNewLine +
                       "Le processus a été abandonné.", MsgBoxStyle.Critical, "Renommer un dossier d'images de timbres")
            End Try

            ' Set before Maj_Catalogue so the rebuilt country list contains the new name, which is
            ' then selected.
            Choix_Pays = Pays
            Maj_Catalogue()
            Liste_Pays.SelectedItem = Pays

        End If

        '********************
        ' DETERMINATION DU PAYS POUR LA MODIFICATION
        '********************

        If Ancien_Pays = "" And Choix_Lot <> "" Then
            Dim RetreiveData As OleDb.OleDbCommand
            Dim Données As OleDb.OleDbDataReader
            RetreiveData = BddTimbres.CreateCommand
            RetreiveData.CommandText = "SELECT Pays FROM Timbres WHERE Clef = " & Clef
            Données = RetreiveData.ExecuteReader
            ' If no row matches the key, Ancien_Pays stays empty.
            Données.Read()
            If Données.HasRows Then
                Ancien_Pays = Données.GetValue(0)
            End If
            Données.Close()
        End If

        ' Captured before Modifier so these values can be written back into the combos at the end.
        Dim Dessinateur = ComboBox_Dessinateur.Text
        Dim Graveur = ComboBox_Graveur.Text

        ' Saves the record for this key; if Erreur is 1 afterwards, no photo file is touched and
        ' the lists are left as they are.
        Modifier(Clef)

        If Erreur = 1 Then Exit Sub


        ' Reads the selected theme; with a country-only selection the item is Nothing, which
        ' compares equal to "".
        Choix_Lot = Liste_Lots_Thèmes.SelectedItem
        If Choix_Lot <> "" Then Choix_Pays = Pays
        '*************
        ' Rename le fichier photo avec le nouveau pays
        '*************
        Try
            ' Photos are copied, not moved: for example, ...\Photos\France\N12.jpg becomes
            ' ...\Photos\Monaco\N12.jpg, and Replace changes every occurrence of the old country
            ' text in the path.
            If Ancien_Pays <> Pays Then
                Dim PhotoAd As Object = Fichier_Photo.Replace(Ancien_Pays, Pays)
                ' File.Copy needs the destination folder to exist.
                If Not Directory.Exists(Dossier_Appli & "\Photos\" & Pays) Then Directory.CreateDirectory(Dossier_Appli & "\Photos\" & Pays)
                ' Deleting an existing target first keeps File.Copy from failing on an existing
                ' file.
                If IO.File.Exists(PhotoAd) And IO.File.Exists(Fichier_Photo) Then IO.File.Delete(PhotoAd)
                If Not IO.File.Exists(PhotoAd) And IO.File.Exists(Fichier_Photo) Then IO.File.Copy(Fichier_Photo, PhotoAd)

                Dim PhotoDosAd As Object = Fichier_PhotoDos.Replace(Ancien_Pays, Pays)
                If IO.File.Exists(PhotoDosAd) And IO.File.Exists(Fichier_PhotoDos) Then IO.File.Delete(PhotoDosAd)
                If Not IO.File.Exists(PhotoDosAd) And IO.File.Exists(Fichier_PhotoDos) Then IO.File.Copy(Fichier_PhotoDos, PhotoDosAd)

            End If
            ' Front photos end in \N<reference>. and back photos in \N<reference>-, so with
            ' reference 12 changed to 12A, ...\N12.jpg becomes ...\N12A.jpg.
            If Choix_Référence <> Référence And Choix_Référence <> "" Then
                Dim NouvelleAdresse As Object = Fichier_Photo.Replace("\N" & Choix_Référence & ".", "\N" & Référence & ".")
                Dim NouvelleAdresseDos As Object
                If IO.File.Exists(Fichier_Photo) Then
                    ' A case-only change such as 12a to 12A gives the same path under Windows'
                    ' case-insensitive names, so the file goes through a temporary Renommer.jpg in
                    ' the same folder and is then renamed to the new name.
                    If NouvelleAdresse.ToString.ToLower = Fichier_Photo.ToString.ToLower Then
                        Dim NomFichier As String = Mid(NouvelleAdresse, InStrRev(NouvelleAdresse, "\") + 1)
                        Dim FichierTemporaire As String = NouvelleAdresse.ToString.Substring(0, InStrRev(NouvelleAdresse, "\")).Replace("\n", "\N") + "Renommer.jpg"
                        My.Computer.FileSystem.RenameFile(Fichier_Photo, "Renommer.jpg")
                        My.Computer.FileSystem.RenameFile(FichierTemporaire, NomFichier)
                    Else
                        ' Any file already at the new name is deleted so File.Move does not throw.
                        If IO.File.Exists(NouvelleAdresse) Then IO.File.Delete(NouvelleAdresse)
                        IO.File.Move(Fichier_Photo, NouvelleAdresse)
                    End If
                End If

                ' Same rename for the back photo, whose reference is followed by a hyphen instead
                ' of a dot.
                NouvelleAdresseDos = Fichier_PhotoDos.Replace("\N" & Choix_Référence & "-", "\N" & Référence & "-")
                If IO.File.Exists(Fichier_PhotoDos) Then
                    If NouvelleAdresseDos.ToString.ToLower = Fichier_PhotoDos.ToString.ToLower Then
                        Dim NomFichierDos As String = Mid(NouvelleAdresseDos, InStrRev(NouvelleAdresse, "\") + 1)
                        Dim FichierTemporaireDos As String = NouvelleAdresseDos.ToString.Substring(0, InStrRev(NouvelleAdresseDos, "\")).Replace("\n", "\N").Replace("-d.", "-D.") + "Renommer.jpg"
                        My.Computer.FileSystem.RenameFile(Fichier_PhotoDos, "Renommer.jpg")
                        My.Computer.FileSystem.RenameFile(FichierTemporaireDos, NomFichierDos)
                    Else
                        If IO.File.Exists(NouvelleAdresseDos) Then IO.File.Delete(NouvelleAdresseDos)
                        IO.File.Move(Fichier_PhotoDos, NouvelleAdresseDos)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any file error lands here after the record is already saved; only the image renaming
            ' is abandoned.
            MsgBox("Une erreur est intervenue sur une image de timbre de PHILA-Collector." + vbNewLine +
                   "Elle ne peut être renommée. Vérifiez qu'elle n'est pas utilisée par un autre logiciel.", MsgBoxStyle.Exclamation, "Erreur d'accès aux fichiers")
        End Try
        '*************
        ' Définit A_Modifier comme TRUE pour mise à jour de la liste si modification
        '*************
        If Choix_Pays <> Pays Then A_Modifier = True
        ' A country rename above already set Choix_Pays to Pays, so that comparison alone does not
        ' trigger a rebuild in that case.
        If Choix_Lot <> Lot Then A_Modifier = True
        If Choix_Année <> Année Then A_Modifier = True
        If Choix_Référence <> Référence Then A_Modifier = True


        '*************
        ' Modification de la listview sans modification de la liste des catalogues. Uniquement si modif propriété
        '***************
        If A_Modifier = True Then


            ' Stored before Maj_Catalogue so the rebuild and the reselection use the new values.
            Choix_Pays = Pays
            Choix_Lot = Lot
            Choix_Année = Année
            Choix_Référence = Référence

            Maj_Catalogue()
            ' Stamp filed under a country: the year list holds Double values, so CDbl is used for
            ' the lookup, and a non-numeric or empty year makes CDbl throw.
            If Pays <> "" And Lot = "" Then
                Liste_Pays.SelectedItem = Pays
                Liste_Années.SelectedIndex = Liste_Années.Items.IndexOf(CDbl(Année))
                ' IndexOf returns -1 when the key is not in the rebuilt list, which leaves no
                ' stamp selected.
                Liste_Timbres.SelectedIndex = ListBox_Clés_Timbres.Items.IndexOf(Clef)
                If Couleur_Ref = Color_Catalogue Then Afficher_Listes_Timbres("CATALOGUE")
            Else
                ' Theme lots are reselected by key in the stamp list, while MANCOLISTE and
                ' DISPOLISTE entries are reselected by their reference text in their own list.
                If Lot <> "MANCOLISTE" And Lot <> "DISPOLISTE" Then
                    Liste_Lots_Thèmes.SelectedItem = Lot
                    Liste_Années.SelectedIndex = Liste_Années.Items.IndexOf(CDbl(Année))
                    Liste_Timbres.SelectedIndex = ListBox_Clés_Timbres.Items.IndexOf(Clef)
                    If Couleur_Ref = Color_Catalogue Then Afficher_Listes_Timbres("CATALOGUE")
                Else
                    Liste_Lots_Thèmes.SelectedItem = Lot
                    Liste_Années.SelectedIndex = Liste_Années.Items.IndexOf(CDbl(Année))
                    If Lot = "MANCOLISTE" Then ListBox_Mancoliste.SelectedItem = Référence
                    If Lot = "DISPOLISTE" Then ListBox_Dispoliste.SelectedItem = Référence
                End If
            End If
        Else
            ' Without a change the lists are not rebuilt; only the edited stamp is selected again.
            If Pays <> "" And Lot = "" Then
                Liste_Timbres.SelectedIndex = ListBox_Clés_Timbres.Items.IndexOf(Clef)
            End If

            ' For a country stamp Lot is empty, so this assignment also runs and sets the same
            ' index again.
            If Lot <> "MANCOLISTE" And Lot <> "DISPOLISTE" Then
                Liste_Timbres.SelectedIndex = ListBox_Clés_Timbres.Items.IndexOf(Clef)
            Else
                If Lot = "MANCOLISTE" Then ListBox_Mancoliste.SelectedItem = Référence
                If Lot = "DISPOLISTE" Then ListBox_Dispoliste.SelectedItem = Référence
            End If
        End If
        '*************************
        ' Remise à sa valeur initiale du GRAVEUR ET DU DESSINATEUR qui a été remis à zéro 
        ' par la fonction Modifer
        '**************************
        ComboBox_Graveur.Text = Graveur
        ComboBox_Dessinateur.Text = Dessinateur

        ' Focus returns to the control that was being edited before the click.
        Surligner_Composant_Actif()

    End Sub
    ''' <summary>
    ''' Matches the Composant_Actif string against control names on the currently shown tab (0
    ''' general, 1 quantities and values, 2 album placement), then focuses that control and selects
    ''' its text; a name not listed for that tab changes nothing.
    ''' </summary>
    Private Sub Surligner_Composant_Actif()

        If TabControl_Fiche.SelectedIndex = 0 Then
            If Composant_Actif = "RichTextBox_Observation" Then
                RichTextBox_Observation.Focus()
                RichTextBox_Observation.SelectAll()
                ' Editing the observation box also fixes its height and that of TextBox1 at these
                ' sizes.
                RichTextBox_Observation.Height = 43
                TextBox1.Height = 45
            End If
            If Composant_Actif = "TextBox_Description" Then
                TextBox_Description.Focus()
                TextBox_Description.SelectAll()
            End If
            If Composant_Actif = "TextBox_ValeurCouleur" Then
                TextBox_ValeurCouleur.Focus()
                TextBox_ValeurCouleur.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Dentelure" Then
                ComboBox_Dentelure.Focus()
                ComboBox_Dentelure.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Impression" Then
                ComboBox_Impression.Focus()
                ComboBox_Impression.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Dessinateur" Then
                ComboBox_Dessinateur.Focus()
                ComboBox_Dessinateur.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Graveur" Then
                ComboBox_Graveur.Focus()
                ComboBox_Graveur.SelectAll()
            End If
            If Composant_Actif = "TextBox_Tirage" Then
                TextBox_Tirage.Focus()
                TextBox_Tirage.SelectAll()
            End If
            If Composant_Actif = "TextBox_DateRetrait" Then
                TextBox_DateRetrait.Focus()
                TextBox_DateRetrait.SelectAll()
            End If
            If Composant_Actif = "TextBox_DateEmission" Then
                TextBox_DateEmission.Focus()
                TextBox_DateEmission.SelectAll()
            End If
            If Composant_Actif = "TextBox_CoteNeuf" Then
                TextBox_CoteNeuf.Focus()
                TextBox_CoteNeuf.SelectAll()
            End If
            If Composant_Actif = "TextBox_CoteOblitere" Then
                TextBox_CoteOblitere.Focus()
                TextBox_CoteOblitere.SelectAll()
            End If
            If Composant_Actif = "TextBox_Année" Then
                TextBox_Année.Focus()
                TextBox_Année.SelectAll()
            End If
            If Composant_Actif = "TextBox_Numero_Timbre" Then
                TextBox_Numero_Timbre.Focus()
                TextBox_Numero_Timbre.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Lots" Then
                ComboBox_Lots.Focus()
                ComboBox_Lots.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Pays" Then
                ComboBox_Pays.Focus()
                ComboBox_Pays.SelectAll()
            End If
        End If
        If TabControl_Fiche.SelectedIndex = 1 Then

            If Composant_Actif = "ComboBox_NbNeuf" Then
                ComboBox_NbNeuf.Focus()
                ComboBox_NbNeuf.SelectAll()
            End If
            If Composant_Actif = "ComboBox_NbNeuf1" Then
                ComboBox_NbNeuf1.Focus()
                ComboBox_NbNeuf1.SelectAll()
            End If
            If Composant_Actif = "ComboBox_NbNeuf2" Then
                ComboBox_NbNeuf2.Focus()
                ComboBox_NbNeuf2.SelectAll()
            End If
            If Composant_Actif = "ComboBox_NbOblitere" Then
                ComboBox_NbOblitere.Focus()
                ComboBox_NbOblitere.SelectAll()
            End If
            If Composant_Actif = "ComboBox_NbOblitere1" Then
                ComboBox_NbOblitere1.Focus()
                ComboBox_NbOblitere1.SelectAll()
            End If
            If Composant_Actif = "ComboBox_NbOblitere2" Then
                ComboBox_NbOblitere2.Focus()
                ComboBox_NbOblitere2.SelectAll()
            End If
            If Composant_Actif = "TextBox_Valeur" Then
                TextBox_Valeur.Focus()
                TextBox_Valeur.SelectAll()
            End If
            If Composant_Actif = "TextBox_Valeur1" Then
                TextBox_Valeur1.Focus()
                TextBox_Valeur1.SelectAll()
            End If
            If Composant_Actif = "TextBox_Valeur2" Then
                TextBox_Valeur2.Focus()
                TextBox_Valeur2.SelectAll()
            End If
            If Composant_Actif = "ComboBox_QualitéDispo" Then
                ComboBox_QualitéDispo.Focus()
                ComboBox_QualitéDispo.SelectAll()
            End If
            If Composant_Actif = "ComboBox_QualitéManco" Then
                ComboBox_QualitéManco.Focus()
                ComboBox_QualitéManco.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Qualité" Then
                ComboBox_Qualité.Focus()
                ComboBox_Qualité.SelectAll()
            End If
        End If
        If TabControl_Fiche.SelectedIndex = 2 Then
            If Composant_Actif = "TextBox_Numero2" Then
                TextBox_Numero2.Focus()
                TextBox_Numero2.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Numero3" Then
                ComboBox_Numero3.Focus()
                ComboBox_Numero3.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Page" Then
                ComboBox_Page.Focus()
                ComboBox_Page.SelectAll()
            End If
            If Composant_Actif = "ComboBox_Album" Then
                ComboBox_Album.Focus()
                ComboBox_Album.SelectAll()
            End If
        End If
    End Sub

End Class
