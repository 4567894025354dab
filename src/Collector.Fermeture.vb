' Handles shutdown of the main form and the refresh of the catalogue tab. On close, it either
' recovers a database or runs the normal save. Recovery happens when the tabs are disabled outside
' tab 7: it copies the first archive that opens over Timbres.mdb, or falls back to Vide.mdb. The
' normal save compacts the database into the archive, saves notes and collections, and writes
' display settings to the registry. Setting Durée to -1 makes both tab Enter handlers send the
' user back to tab 0. Entering the catalogue after a grid change reloads either an imported
' country or lot, or the previous selection through MiseAJourFiche.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.DirectoryServices
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Déclaration des variables"

    ''' <summary>
    ''' Both are reset to "" once the import branch of TabPageCatalogue_Enter has run, so the next
    ''' entry after a grid change takes the MiseAJourFiche branch instead.
    ''' </summary>
    Private PaysImport, LotImport As Object

#End Region

#Region "Contrôles"

#End Region

#Region "SAUVEGARDE DE LA BASE"

    ''' <summary>
    ''' Each recovery path ends with Exit Sub, so recovery never compacts, saves settings or writes
    ''' the INI file; only the normal path below does.
    ''' </summary>
    Private Sub Catalogue_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        '22/11/2020 RESTAURATION DE LA SAUVEGARDE AUTOMATIQUE
        Try
            ' Both sides are always evaluated (And, not AndAlso); recovery runs only when the tabs
            ' are disabled and the selected tab is not 7.
            If Onglets.Enabled = False And Onglets.SelectedIndex <> 7 Then

                ' The connection must be closed before Timbres.mdb is overwritten by File.Copy
                ' below.
                BddTimbres.Close()
                Label_ExportMC.Visible = False
                ' Str puts a leading space before a positive number and Trim removes it, so
                ' Ancien_Bdd = 3 gives "...\Archives\Timbres3.mdb".
                Dim Sauvegarde_Existe As String = Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb"
                Dim Sauvegarde_Lisible As Boolean = False

                If File.Exists(Sauvegarde_Existe) Then
                    Try
                        'On ne peut pas utiliser le mot de passe dans File.Copy.... pour tester si la sauvegarde est OK, on ouvre la base
                        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb")
                        ' Opening the archive is the only readability test here; any failure skips
                        ' the copy and falls through to the manual backup.
                        BddTimbres.Open()
                        BddTimbres.Close()
                        ' Set before the copy, so an archive that opened but failed to copy is
                        ' still kept by the deletion test below.
                        Sauvegarde_Lisible = True
                        File.Copy(Sauvegarde_Existe, Dossier_Appli & "\Timbres.mdb", True)
                        MsgBox("Connexion à la sauvegarde Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb " & vbCrLf & "du " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.LongDate) & " à " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.ShortTime) & " réussie." & vbCrLf & "Relancez PHILA-Collector pour la récupérer.", MsgBoxStyle.Exclamation, "RESTAURATION DE LA SAUVEGARDE AUTOMATIQUE")
                        ' Leaves at once so nothing later rewrites the restored file before the
                        ' restart the message asks for.
                        Exit Sub
                    Catch ex As Exception
                    End Try
                End If

                ' Reached when the archive is absent, cannot be opened, or could not be copied;
                ' File.GetLastWriteTime does not throw for a missing file, so the message still
                ' shows, with a default date.
                MsgBox("La connexion à la sauvegarde Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb " & vbCrLf & "du " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.LongDate) & " à " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.ShortTime) & " a échoué." & vbCrLf & "PHILA-Collector va récupérer une sauvegarde manuelle.", MsgBoxStyle.Exclamation, "RESTAURATION DE LA SAUVEGARDE AUTOMATIQUE")

                ' After this, only the Exporter copy or Vide.mdb can replace Timbres.mdb. An archive
                ' that could be opened is kept.
                If File.Exists(Sauvegarde_Existe) And Not Sauvegarde_Lisible Then File.Delete(Sauvegarde_Existe)

                Dim Fichier_Sauvegarde As String
                ' The manual backup uses the same numbering as the automatic one, e.g.
                ' Exporter3.mdb for Ancien_Bdd = 3.
                Fichier_Sauvegarde = Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"
                Dim Exporter_Lisible As Boolean = False

                Try
                    'On ne peut pas utiliser le mot de passe dans File.Copy.... pour tester si la sauvegarde est OK, on ouvre la base
                    BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb")
                    ' Opening a missing file also throws, so an absent Exporter file lands in the
                    ' same handler as an unreadable one.
                    BddTimbres.Open()
                    BddTimbres.Close()
                    Exporter_Lisible = True
                    ' The copy comes after the readability flag, so a copy failure still reports
                    ' no conforming backup but keeps the file.
                    File.Copy(Fichier_Sauvegarde, Dossier_Appli & "\Timbres.mdb", True)
                    MsgBox("Connexion à la sauvegarde Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb " & vbCrLf & "du " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.LongDate) & " à " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.ShortTime) & " réussie." & vbCrLf & "Relancez PHILA-Collector pour la récupérer.", MsgBoxStyle.Exclamation, "RESTAURATION DE LA SAUVEGARDE MANUELLE")
                Catch ex As Exception
                    ' Fallback order is fixed: automatic archive, then Exporter copy, then the
                    ' empty Vide.mdb template.
                    MsgBox("Aucune sauvegarde manuelle conforme" & vbCrLf & "Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb n'a été trouvée." & vbCrLf & "PHILA-Collector redémarrera avec une base vide.", MsgBoxStyle.Exclamation, "RESTAURATION IMPOSSIBLE")
                    If File.Exists(Fichier_Sauvegarde) And Not Exporter_Lisible Then File.Delete(Fichier_Sauvegarde)
                    ' Without Vide.mdb, Timbres.mdb is left as it was and only a warning is shown.
                    If File.Exists(Dossier_Appli & "\Archives\Vide.mdb") Then
                        File.Copy(Dossier_Appli & "\Archives\Vide.mdb", Dossier_Appli & "\Timbres.mdb", True)
                    Else
                        MsgBox("La base de données Vide.mdb est ABSENTE." & vbCrLf & " Réinstallez la mise à jour de PHILA-Collector" & vbCrLf & "ou contactez support@editeur.example", MsgBoxStyle.Exclamation, "RESTAURATION IMPOSSIBLE")
                    End If
                End Try
                ' Ends recovery mode; the settings and collections below are never saved in this
                ' state.
                Exit Sub
            End If

            Dim Clic As Boolean = Bouton_Vider.Enabled

            ' Offers to save pending edits only from tab 1 and only when at least one of the four
            ' lists has a selection.
            If Onglets.SelectedIndex = 1 And (Liste_Timbres.SelectedItems.Count <> 0 Or Liste_Timbres2.SelectedItems.Count <> 0 Or ListBox_Mancoliste.SelectedItems.Count <> 0 Or ListBox_Dispoliste.SelectedItems.Count <> 0) Then EnregistrerOuiNon()

            ' A negative Durée makes the Aide and Catalogue Enter handlers redirect to tab 0, so
            ' switching to tab 0 and disabling the pages keeps the user out while shutdown work
            ' runs.
            Durée = -1
            Onglets.SelectedIndex = 0
            TabPageCatalogue.Enabled = False
            TabPageRecherches.Enabled = False
            TabPageBudget.Enabled = False
            TabPageAlbums.Enabled = False
            TabPageAide.Enabled = False
            TabPagePartager.Enabled = False
            TabPageRetoucher.Enabled = False
            TabPageImport.Enabled = False
            Panel_Accueil.Enabled = False
            Cursor = Cursors.WaitCursor
            ' Hiding the control box blocks a second close request; Refresh paints the wait cursor
            ' and disabled pages before the long steps start.
            Me.ControlBox = False
            Refresh()

            ' Both recovery routines are skipped when perforation display is on.
            If cbPerforations.Checked = False Then
                Récup_POCHETTES()
                Récup_TEXTES()
            End If

            MiseEnPage.Close()

            ' With no connection there is nothing to compact, and every later save, registry
            ' values included, is skipped.
            If IsNothing(BddTimbres) Then Exit Sub
            BddTimbres.Close()
            Label_Quitter.Visible = True
            ' Compaction is expected to leave Archives\Compact.mdb, which then becomes the
            ' automatic archive read by the recovery branch on a later close.
            Compacter_Bdd(Fichier_Bdd)

            If File.Exists(Dossier_Appli & "\Archives\Compact.mdb") Then
                ' File.Move throws if the target exists, so the old archive is deleted first.
                If File.Exists(Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb") Then File.Delete(Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb")
                File.Move(Dossier_Appli & "\Archives\Compact.mdb", Dossier_Appli & "\Archives\Timbres" & Trim(Str(Ancien_Bdd)) & ".mdb")
            End If

            Try
                ' Notes are saved only over an existing file; a failed save is ignored so the rest
                ' of the shutdown continues.
                If File.Exists(Dossier_Appli & "\Aide\Notes.rtf") Then RichTextBox.SaveFile(Dossier_Appli & "\Aide\Notes.rtf", RichTextBoxStreamType.RichText)
            Catch ex As Exception
            End Try

            '23/12/2020 MODIF : Concaténation de toutes les variables d'état des éléments d'affichage pour les stocker dans la clé unique EtatAlbum
            Dim EtatAlbum As String = cbGrille.CheckState & _
                                      cbZoom.CheckState & _
                                      cbNumerotation.CheckState & _
                                      cbEncadrement.CheckState & _
                                      cbFondNoir.CheckState & _
                                      cbPhotos.CheckState & _
                                      cbTextes.CheckState & _
                                      cbCadre.CheckState & _
                                      cbCadreExt.CheckState & _
                                      cbTitre.CheckState & _
                                      cbPage.CheckState & _
                                      cbPhiligrane.CheckState & _
                                      cbEnCollection.CheckState & _
                                      cB_Valeur_Couleur.CheckState & _
                                      cbPerforations.CheckState & _
                                      cbEnNoirEtBlanc.CheckState

            ' EtatAlbum above joins the numeric values of 16 CheckStates (0, 1 or 2 each) into one
            ' 16-digit string. S2 pads the brush size to two digits, so 7 becomes "07" and 12
            ' stays "12", keeping that field fixed-width in EtatRetoucher.
            Dim S2 As String

            If TrackBar_Pinceau.Value < 10 Then
                S2 = "0" & TrackBar_Pinceau.Value
            Else
                ' The integer is converted implicitly to its decimal string.
                S2 = TrackBar_Pinceau.Value
            End If

            '31/12/2020 MODIF : Concaténation de toutes les variables d'état des checkboxes d'affichage des Taux pour les stocker dans la clé unique ValeursTaux
            Dim ValeursTaux = ComboBox_TauxNeufCollec.Text & "/" & ComboBox_TauxOblitCollec.Text & "/" & ComboBox_TauxNeufDispo.Text & "/" & ComboBox_TauxOblitDispo.Text

            '31/12/2020 MODIF : Concaténation de toutes les variables d'état des éléments d'affichage pour les stocker dans la clé unique EtatRetoucher
            Dim EtatRetoucher As String = tbTolerance.Text & "-" & tbMarge.Text & "-" & S2 & "-" & tbCompression.Value & "-" & ComboBox_DPI.Text.Replace("&", "")

            '23/12/2020 ENREGISTREMENT DANS REGISTRY DES CLES MODIFIEES
            My.Computer.Registry.SetValue(sRegPHILA, "Loupe", CheckBox_Loupe.CheckState)
            ' Each CheckState is stored as its own registry value, unlike the combined EtatAlbum
            ' string.
            My.Computer.Registry.SetValue(sRegPHILA, "LongPays", CheckBox_LongPays.CheckState)
            My.Computer.Registry.SetValue(sRegPHILA, "InfoBulles", CheckBox_InfoBulles.CheckState)
            My.Computer.Registry.SetValue(sRegPHILA, "RetoucheAuto", CheckBox_RetAuto.CheckState)
            My.Computer.Registry.SetValue(sRegPHILA, "LumContCoul", ComboBoxRet.Text)
            '23/12/2020 ENREGISTREMENT DANS REGISTRY D'UNE CLE UNIQUE STOCKANT EtatAlbum
            My.Computer.Registry.SetValue(sRegPHILA, "EtatAlbum", EtatAlbum)
            '31/12/2020 ENREGISTREMENT DANS REGISTRY D'UNE CLE UNIQUE STOCKANT EtatRetoucher
            My.Computer.Registry.SetValue(sRegPHILA, "EtatRetoucher", EtatRetoucher)
            '14/01/2021 ENREGISTREMENT DANS REGISTRY D'UNE CLE UNIQUE STOCKANT EtatTauxCollec
            My.Computer.Registry.SetValue(sRegPHILA, "EtatTauxCollec", CheckBox_TauxCollec.CheckState)
            '14/01/2021 ENREGISTREMENT DANS REGISTRY D'UNE CLE UNIQUE STOCKANT EtatTauxDispo
            My.Computer.Registry.SetValue(sRegPHILA, "EtatTauxDispo", CheckBox_TauxDispo.CheckState)
            '31/12/2020 ENREGISTREMENT DANS REGISTRY D'UNE CLE UNIQUE STOCKANT ValeursTaux
            My.Computer.Registry.SetValue(sRegPHILA, "ValeursTaux", ValeursTaux)
            My.Computer.Registry.SetValue(sRegPHILA, "MajAuto", CheckBox_Maj_Auto.CheckState)
            My.Computer.Registry.SetValue(sRegPHILA, "ValeurCouleurHaut", ValeurCouleurHaut)
            ' No selection gives SelectedIndex -1, stored as "0"; other indexes, such as "11",
            ' pass through unchanged.
            My.Computer.Registry.SetValue(sRegPHILA, "Echelle", ComboBox_Echelles.SelectedIndex.ToString.Replace("-1", "0"))
            My.Computer.Registry.SetValue(sRegPHILA, "Photos", CheckBox_Rech_Photos.CheckState)
            My.Computer.Registry.SetValue(sRegPHILA, "HorsConnexion", CheckBox_Hors_Connexion.CheckState)
            My.Computer.Registry.SetValue(sRegPHILA, "PoliceAlbums", ComboBox_Polices.Text)
            My.Computer.Registry.SetValue(sRegPHILA, "OffsetPerforations", OffsetXPerfo.ToString)

            '28/05/2020 NE SAUVEGARDE LES PARAMETRES DES PAGES SI IL Y EN A
            If IsNothing(MargeLeft) = False Then
                ' Page margins, header and footer are written only when MargeLeft has been
                ' assigned; otherwise the sRegIE values are left untouched.
                My.Computer.Registry.SetValue(sRegIE, "margin_left", MargeLeft)
                My.Computer.Registry.SetValue(sRegIE, "margin_right", MargeRight)
                My.Computer.Registry.SetValue(sRegIE, "margin_top", MargeTop)
                My.Computer.Registry.SetValue(sRegIE, "margin_bottom", MargeBottom)
                My.Computer.Registry.SetValue(sRegIE, "footer", Footer)
                My.Computer.Registry.SetValue(sRegIE, "header", Header)
            End If

            ' sKey needs at least 16 characters; a shorter key makes Substring throw, and the
            ' outer handler then skips every later save.
            If sKey.Substring(0, 16) <> sLicenceValide4 And TextBoxAndroidMail.Text <> "" Then My.Computer.Registry.SetValue(sRegExplorer, "eMailAndroid", TextBoxAndroidMail.Text)
            Dim eMailPartage = My.Computer.Registry.GetValue(sRegExplorer, "eMailPartage", Nothing)
            ' When the Android address box is empty, the stored eMailPartage value fills both the
            ' registry value and the box.
            If eMailPartage <> "" And TextBoxAndroidMail.Text = "" Then
                My.Computer.Registry.SetValue(sRegExplorer, "eMailAndroid", eMailPartage)
                TextBoxAndroidMail.Text = eMailPartage
            End If

            'ON SAUVEGARDE LES COLLECTIONS DE TIMBRES DANS TIMBRES.INI
            If File.Exists(Dossier_Appli & "\Archives\Timbres.ini") = True And CheckedList_Collections.SelectedIndex <> -1 Then
                ' A copy of the current INI file is kept before Ecrire_Ini rewrites it, and only
                ' when a collection is selected.
                File.Copy(Dossier_Appli & "\Archives\Timbres.ini", Dossier_Appli & "\Archives\Copie Timbres.ini", True)
                Ecrire_Ini()
            End If

            '28/05/2020 ON SAUVEGARDE LES NOTES SI IL Y EN A
            If File.Exists(Dossier_Appli & "\Aide\Notes.rtf") = True Then
                ' Keeps a second copy of the notes next to the archives.
                File.Copy(Dossier_Appli & "\Aide\Notes.rtf", Dossier_Appli & "\Archives\Copie Notes.rtf", True)
            End If
        Catch ex As Exception
            ' Any failure stops the remaining steps at that point; earlier steps, such as
            ' compaction, are not undone.
            MsgBox("Les paramètres et les collections n'ont pas pu être entièrement enregistrés." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "FERMETURE DE PHILA-Collector")
        End Try

    End Sub

#End Region

#Region "ONGLET AIDE ENTER"

    Private Sub TabPageAide_Enter(sender As Object, e As EventArgs) Handles TabPageAide.Enter

        ' A closing form (Durée < 0) goes to tab 0; a disabled grid sends the user to tab 2
        ' instead.
        If Durée < 0 Then
            Onglets.SelectedIndex = 0
        ElseIf DataGrid_Listes.Enabled = False Then
            Onglets.SelectedIndex = 2
        End If

    End Sub

#End Region

#Region "ONGLET CATALOGUE ENTER"

    Private Sub TabPageCatalogue_Enter(sender As Object, e As EventArgs) Handles TabPageCatalogue.Enter

        If Durée < 0 Then
            Onglets.SelectedIndex = 0
            Exit Sub
        End If

        If DataGrid_Listes.Enabled = False Then
            Onglets.SelectedIndex = 2
            Exit Sub
        End If

        ' Only at 1024 px or wider with the first sheet shown: a 1200-wide form with the tab
        ' control at X = 300 gives a width of 874 and a group box of 873.
        If Me.Size.Width >= 1024 Then
            If TabControl_Fiche.SelectedIndex = 0 Then
                TabControl_Fiche.Width = Me.Size.Width - 26 - TabControl_Fiche.Location.X
                GroupBox_Info.Width = TabControl_Fiche.Width - 1
            End If
        End If

        ' GridMofif is cleared at the end in every case, so each grid change triggers one reload
        ' only.
        If GridMofif = True Then

            If PaysImport <> "" Then
                Bouton = "Confirmer"
                Maj_Catalogue()
                ' A country without a lot reloads that country, its year and its stamp from the
                ' current Choix values.
                If Choix_Pays <> "" And Choix_Lot = "" Then
                    Select_Pays()
                    Select_Année()
                    Select_Timbre()
                End If
                ' A lot selects the first year and the first stamp, which requires both lists to
                ' hold at least one item.
                If Choix_Lot <> "" Then
                    Select_Lot()
                    Choix_Année = Liste_Années.Items(0)
                    Select_Année()
                    Choix_Référence = Liste_Timbres.Items(0)
                    Select_Timbre()
                End If
                PaysImport = ""
                LotImport = ""
            Else
                MiseAJourFiche()
                EntréeRecherche = False
                AlbumsModif = True
            End If
        End If
        GridMofif = False

    End Sub

#End Region

#Region "MISE A JOUR DE LA FICHE"

    ''' <summary>
    ''' Selections are read before any reload so they can be reapplied after Maj_Catalogue.
    ''' </summary>
    Private Sub MiseAJourFiche()

        Dim SelectPays = Liste_Pays.SelectedItem
        Dim SelectLot = Liste_Lots_Thèmes.SelectedItem
        Dim SelectAnnee = Liste_Années.SelectedItem
        Dim SelectTimbre = Liste_Timbres.SelectedItem

        EntréeRecherche = False
        AlbumsModif = True

        ' The connection must already be open for BeginTransaction; any failure only closes it.
        ' End Using disposes it, which is why a new connection is created afterwards.
        Using BddTimbres

            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                ' Removes entries with a total of zero from lots whose name ends in OLISTE, e.g. a
                ' lot named MANCOLISTE or DISPOLISTE.
                RequeteBddTimbres.CommandText = "DELETE * FROM Timbres WHERE (NbTbrTotal = 0) AND (Lot LIKE '%OLISTE')"
                RequeteBddTimbres.ExecuteNonQuery()
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close()
            End Try

        End Using

        ' Reopens Timbres.mdb because the previous object was disposed by the Using block.
        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        Try
            Maj_Catalogue()
            Bouton = "Confirmer"
            ' The country path is used only when no lot is selected; otherwise the lot is
            ' reloaded.
            If SelectPays <> "" And SelectLot = "" Then
                Choix_Pays = SelectPays
                Select_Pays()
                Liste_Pays.SelectedItem = SelectPays
            ElseIf SelectLot <> "" Then
                Choix_Lot = SelectLot
                Select_Lot()
            End If
            ' Year and stamp are restored on both paths; an exception is swallowed, leaving the
            ' lists as Maj_Catalogue filled them.
            Choix_Année = SelectAnnee
            Select_Année()
            Choix_Référence = SelectTimbre
            Select_Timbre()
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
