' Runs the whole startup of the main form. It stops the program when the install folder is
' incomplete, then works out the licence or evaluation state from the registry. It restores the
' saved interface preferences and reads Timbres.ini, copying the backup over it once if it is bad,
' to choose the collection and user. On the first full run it adjusts the Timbres.mdb columns
' through DAO and opens the shared OleDb connection, fills the lookup combo boxes and sets a
' French number culture. Class fields such as Start, Ancien_Bdd, sBdd, sUtilisateur, Enregistré
' and BddTimbres carry the results to the rest of the form. Most failures are caught and ignored,
' and the outer Catch reports a database problem.
Imports System.ComponentModel
Imports System.Threading
Imports System.Globalization
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Imports DAO
Imports System.Net.Mail
Imports System.Net.NetworkInformation


Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form's Load handler. The Start field changes how far it runs: once a full run has set
    ''' Start to 1, a later call refreshes settings, the ini selections and the path text boxes,
    ''' then returns before any database work.
    ''' </summary>
    Public Sub Catalogue_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dossier_Appli = System.Windows.Forms.Application.StartupPath
        Label_Logiciel.Text = "PHILA-Collector v" & VersionLogiciel
        Me.Cursor = Cursors.WaitCursor
        ' Takes the drive root of the startup path, for example "D:\Apps\Collector" gives "D:\".
        ' The Scripting drive lookup below uses it.
        Dim Lecteur As String = Microsoft.VisualBasic.Left(Dossier_Appli, 3)
        ' Both timers are stopped before any checks, so their Tick handlers do not run while
        ' startup is still in progress.
        Timer_3s.Stop()
        Timer_025.Stop()
        ' Because the test uses And, startup is refused here only when both the database and the
        ' ini file are missing. If only the ini is missing, the ini loop handles it later. If only
        ' the database is missing, the File.Exists(Fichier_Bdd) branch handles it.
        If System.IO.File.Exists(Dossier_Appli & "\Timbres.mdb") = False And System.IO.File.Exists(Dossier_Appli & "\Archives\Timbres.ini") = False Then
            ' TopMost and Activate bring the form to the front so the message box is not hidden
            ' behind other windows.
            Me.TopMost = True : Me.Activate()
            MsgBox("Les fichiers de base de données et d'initialisation sont absents de cette installation ou mise à jour !" & vbcrlf & _
                      "Quittez le logiciel et installez la version LITE ou FULL téléchargeable sur le site https://www.timbres-app.example." & vbcrlf & _
                      "Confirmez l'arrêt en cliquant sur Ok.", MsgBoxStyle.Exclamation, "Installation non conforme")
            ' End terminates the process at once, so nothing after the message runs.
            Me.Close() : End
        End If
        If System.IO.Directory.Exists(Dossier_Appli & "\Photos") = False Then
            Me.TopMost = True : Me.Activate()
            MsgBox("Le sous-dossier « Photos » est absent de cette installation ou mise à jour ou a été déplacé!" & vbcrlf & _
                      "Quittez le logiciel et installez la version LITE ou FULL téléchargeable sur le site https://www.timbres-app.example." & vbcrlf & _
                      "Confirmez l'arrêt en cliquant sur Ok.", MsgBoxStyle.Exclamation, "Installation non conforme")
            Me.Close() : End
        End If
        Dim lecture As Integer
        ' Holds the first 25 lines of Timbres.ini. Index 0 is the current collection, 1 to 10 are
        ' the collection names, 11 is the current user, 12 to 16 are the user names, and 21 to 24
        ' are saved list positions.
        Dim tableau(24) As String
        AlbumsModif = True : EntréeRecherche = True
        Try

            ' The install date is read once before Licence(False) and again just after it. The
            ' evaluation count below therefore uses the value present once Licence has run.
            sDateReg = My.Computer.Registry.GetValue(sRegExplorer, "DateInstall", Nothing)
            sAncienInstall = My.Computer.Registry.GetValue(sRegExplorer, "AncienneInstall", Nothing)
            My.Computer.Registry.SetValue(sRegPHILA, "InstallPHILA", Dossier_Appli)

            Licence(False)

            sDateReg = My.Computer.Registry.GetValue(sRegExplorer, "DateInstall", Nothing)

            TextBox_Compte_Utilisateur.Text = ""
            ' The block runs only when the licence limit is a real date or the literal "INCONNUE".
            ' Any other value skips the expiry handling.
            If IsDate(Date_Limite_Licence) = True Or Date_Limite_Licence = "INCONNUE" Then
                Dim NbreJours As Integer = 0
                If Date_Limite_Licence = "INCONNUE" Then
                    NbreJours = 0
                Else
                    ' Days left until the licence limit. With today as 1 March and a limit of 8
                    ' March this gives 7, which shows the orange warning. A limit of 28 February
                    ' gives -1, which also takes the expired branch below.
                    NbreJours = DateDiff(DateInterval.Day, Today, CDate(Date_Limite_Licence))
                End If
                ' The warning starts 10 days before the limit. "INCONNUE" always counts as 0 days,
                ' so it always gets both the warning and the expired handling.
                If NbreJours <= 10 Then
                    TextBox_Evaluation.ForeColor = Color.Orange
                    Onglets.Visible = True : Onglets.SelectedIndex = 0
                    TextBox_Compte_Utilisateur.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
                    TextBox_Compte_Utilisateur.Text = "La licence expire le " & Date_Limite_Licence
                End If

                ' When the licence is expired, the stored key, the MCTimbres value and the Android
                ' e-mail are blanked in the registry. The account tab is then shown so a new
                ' licence can be entered.
                If NbreJours <= 0 Then
                    Enregistré = False
                    TextBox_Compte_Utilisateur.Text = "Saisir une nouvelle licence"
                    TextBox_Evaluation.ForeColor = Color.OrangeRed
                    TextBox_Evaluation.Text = "Licence expirée"
                    If Date_Limite_Licence = "INCONNUE" Then
                        TextBox_Evaluation.Text = "Evaluation expirée"
                    End If

                    Onglets.Visible = True : Onglets.SelectedIndex = 0
                    My.Computer.Registry.SetValue(sRegExplorer, "Key", "")
                    My.Computer.Registry.SetValue(sRegExplorer, "MCTimbres", "")
                    My.Computer.Registry.SetValue(sRegExplorer, "eMailAndroid", "")
                    TextBoxAndroidMail.Text = "" : sMailAndroid = ""
                    Onglets.Visible = True : Onglets.SelectedIndex = 0
                    Durée = -1
                End If
            End If
            ' Evaluation days are 10 minus the days since the install date. Installed 5 days ago
            ' gives 5, which shows "Valide encore 5 jours". Installed 9 days ago gives 1, which
            ' shows "Expire aujourd'hui". Installed 11 days ago gives -1, which ends startup here.
            ' If sDateReg is not a date, CDate throws and control jumps to the empty Catch, so the
            ' code resumes at the path set-up.
            If Enregistré = False Then
                Durée = 10 - DateDiff(DateInterval.Day, CDate(sDateReg), Now)

                ' A value of exactly 1 counts as the last day. Only negative values end startup.
                If Durée <= 1 Then
                    If Durée < 0 Then
                        Me.BackColor = Color.White
                        Me.Cursor = Cursors.Default
                        TextBox_Compte_Utilisateur.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
                        TextBox_Evaluation.ForeColor = Color.OrangeRed
                        If IsDate(Date_Limite_Licence) = True Then
                            TextBox_Evaluation.Text = "Licence expirée"
                            TextBox_Compte_Utilisateur.Text = "Saisir une nouvelle licence" & vbCrLf & "Internet nécessaire"
                        Else
                            TextBox_Evaluation.Text = "Evaluation expirée"
                            TextBox_Compte_Utilisateur.Text = "Saisir votre licence"
                        End If
                        Onglets.Visible = True : Onglets.SelectedIndex = 0
                        ' Writes AncienneInstall as "1" before leaving, so the registry records
                        ' that an expired evaluation or licence was met.
                        My.Computer.Registry.SetValue(sRegExplorer, "AncienneInstall", "1")
                        ' Leaves before settings, the ini file and the database are loaded, so
                        ' only the account tab is usable.
                        Exit Sub
                    Else
                        TextBox_Compte_Utilisateur.Text = "Expire aujourd'hui" & vbCrLf & "Saisir votre licence"
                    End If
                Else
                    TextBox_Evaluation.Text = ("Période d'évaluation")
                    TextBox_Compte_Utilisateur.Text = "Valide encore " & Durée & " jours"
                End If
            End If
            '******************************************************************************************************************
            'CLE PREMIUM
            '******************************************************************************************************************
            sPremium = My.Computer.Registry.GetValue(sRegExplorer, "MCTimbres", Nothing)
            ' The account text gets the Android e-mail and an activation line only when both the
            ' MCTimbres registry value and the e-mail are present. The e-mail box is then locked
            ' against edits.
            If sPremium <> "" And sMailAndroid <> "" Then
                If TextBox_Compte_Utilisateur.Text = "" Then
                    TextBox_Compte_Utilisateur.Text = sMailAndroid
                Else
                    TextBox_Compte_Utilisateur.Text &= vbCrLf & sMailAndroid
                End If
                TextBox_Compte_Utilisateur.Text &= vbCrLf & "MC Timbres : Activé"
                TextBoxAndroidMail.Enabled = False
            End If
            TextBoxAndroidMail.Text = sMailAndroid
            ' Without the MCTimbres value, the e-mail is still appended to the account text, but
            ' the e-mail box stays editable.
            If sPremium = "" And sMailAndroid <> "" Then
                If TextBox_Compte_Utilisateur.Text = "" Then
                    TextBox_Compte_Utilisateur.Text = sMailAndroid
                Else
                    TextBox_Compte_Utilisateur.Text &= vbCrLf & sMailAndroid
                End If
            End If

            '******************************************************************************************************************

            Dim FSO As Object = CreateObject("Scripting.FileSystemObject")

            ' The Scripting runtime reports DriveType 1 for removable drives, so CléUSB becomes
            ' True when the program runs from such a drive. It is never reset to False here.
            If FSO.GetDrive(Lecteur).DriveType = 1 Then
                CléUSB = True
            End If

            Me.Activate()

            Fichier_InfoGénérales = "file:///" & Dossier_Appli & "\Aide\Infos.html"
            ' Calls the info button handler directly with null arguments so the local help page
            ' opens at start.
            Call Bouton_Info_Timbres_Click(Nothing, Nothing)

            Call RecupAccesSite()

            ' Unless both PingPhila and PingFTP are True after RecupAccesSite, the embedded
            ' browser is blanked and the form switches to offline mode.
            If PingPhila = True And PingFTP = True Then
            Else
                WebBrowser_PHILAWEB.Navigate(New System.Uri("about:blank"))
                CheckBox_Hors_Connexion.Checked = True
                Label77.ForeColor = Color.OrangeRed
                Label77.Text = "Hors connexion"
            End If
            ' Any exception in this settings block, such as a bad index or a non-numeric rate,
            ' silently skips the remaining settings. The ini reading still follows.
            Try
                '*** COMBO BOX DE SELECTION DES LARGEURS ET HAUTEURS DES CADRES
                sLCadre = My.Computer.Registry.GetValue(sRegPHILA, "LCadre", "180")
                sHCadre = My.Computer.Registry.GetValue(sRegPHILA, "HCadre", "260")
                ' The saved width and height are joined as "LxH" to pick a preset. The defaults
                ' "180x260" select index 4. An unknown pair such as "175x255" is kept in LCadre
                ' and HCadre and typed into the combo as free text.
                Select Case sLCadre & "x" & sHCadre
                    Case "150x210"
                        ComboBox_Cadre.SelectedIndex = 0
                    Case "155x230"
                        ComboBox_Cadre.SelectedIndex = 1
                    Case "160x240"
                        ComboBox_Cadre.SelectedIndex = 2
                    Case "170x250"
                        ComboBox_Cadre.SelectedIndex = 3
                    Case "180x260"
                        ComboBox_Cadre.SelectedIndex = 4
                    Case "182x259"
                        ComboBox_Cadre.SelectedIndex = 5
                    Case "190x270"
                        ComboBox_Cadre.SelectedIndex = 6
                    Case "194x251"
                        ComboBox_Cadre.SelectedIndex = 7
                    Case "200x280"
                        ComboBox_Cadre.SelectedIndex = 8
                    Case "205x260"
                        ComboBox_Cadre.SelectedIndex = 9
                    Case "Aucun"
                        ComboBox_Cadre.SelectedIndex = 10
                    Case Else
                        LCadre = sLCadre
                        HCadre = sHCadre
                        ComboBox_Cadre.Text = sLCadre.ToString & "x" & sHCadre.ToString

                End Select

                '*** GESTION DES PARAMETRES REGISTRES DES AJUSTEMENTS DE MARGE D'IMPRESSION DU NAVIGATEUR INTERNET
                MargeLeft = My.Computer.Registry.GetValue(sRegIE, "margin_left", Nothing)
                MargeRight = My.Computer.Registry.GetValue(sRegIE, "margin_right", Nothing)
                MargeTop = My.Computer.Registry.GetValue(sRegIE, "margin_top", Nothing)
                MargeBottom = My.Computer.Registry.GetValue(sRegIE, "margin_bottom", Nothing)
                Footer = My.Computer.Registry.GetValue(sRegIE, "footer", Nothing)
                Header = My.Computer.Registry.GetValue(sRegIE, "header", Nothing)

                '*** SYNCHRONISATION DES DONNEES REGTISTRES ENREGISTREES AVEC LES PARAMETRES D'USAGE DU LOGICIEL
                sPhotosReg = My.Computer.Registry.GetValue(sRegPHILA, "Photos", "Checked")
                sLoupeReg = My.Computer.Registry.GetValue(sRegPHILA, "Loupe", Nothing)
                sBullesReg = My.Computer.Registry.GetValue(sRegPHILA, "InfoBulles", Nothing)
                sRetoucheReg = My.Computer.Registry.GetValue(sRegPHILA, "RetoucheAuto", Nothing)
                sLumContCoulReg = My.Computer.Registry.GetValue(sRegPHILA, "LumContCoul", Nothing)
                sLongPays = My.Computer.Registry.GetValue(sRegPHILA, "LongPays", Nothing)
                sEtatAlbum = My.Computer.Registry.GetValue(sRegPHILA, "EtatAlbum", Nothing)
                sEtatRetoucher = My.Computer.Registry.GetValue(sRegPHILA, "EtatRetoucher", Nothing)
                sTauxCollec = My.Computer.Registry.GetValue(sRegPHILA, "EtatTauxCollec", Nothing)
                sTauxDispo = My.Computer.Registry.GetValue(sRegPHILA, "EtatTauxDispo", Nothing)
                sValeursTaux = My.Computer.Registry.GetValue(sRegPHILA, "ValeursTaux", Nothing)
                sMajAuto = My.Computer.Registry.GetValue(sRegPHILA, "MajAuto", "Checked")
                sHorsConnexion = My.Computer.Registry.GetValue(sRegPHILA, "HorsConnexion", "Checked")

                ' A stored 1 swaps the alignment picture to the ALIGNBAS image. Any other value
                ' keeps the designer image.
                ValeurCouleurHaut = My.Computer.Registry.GetValue(sRegPHILA, "ValeurCouleurHaut", Nothing)
                If ValeurCouleurHaut = 1 Then
                     PictureAlignHautBas.Image = My.Resources.ALIGNBAS
                End If


                ' Falls back to 1.32 when the registry has no OffsetPerforations value.
                OffsetXPerfo = My.Computer.Registry.GetValue(sRegPHILA, "OffsetPerforations", 1.32)

                ' CStr of a missing value gives "", so a missing Loupe setting takes the unchecked
                ' branch. CptLoupe is set to 1 only when the saved state is "Checked".
                If CStr(sLoupeReg) = "Checked" Then
                    CheckBox_Loupe.Checked = True
                    Bouton_Loupe.BackColor = Color.Lavender
                    CptLoupe = 1
                End If
                If CStr(sLoupeReg) = "Unchecked" Or CStr(sLoupeReg) = "" Then
                    CheckBox_Loupe.Checked = False
                    Bouton_Loupe.BackColor = Color.White
                End If
                If CStr(sRetoucheReg) = "Checked" Then
                    CheckBox_RetAuto.Checked = True
                End If

                If CStr(sLumContCoulReg) <> "" Then
                    ComboBoxRet.Text = sLumContCoulReg
                End If

                If CStr(sLongPays) = "Checked" Then
                    CheckBox_LongPays.Checked = True
                End If

                ' When InfoBulles is absent, neither branch runs, and the checkbox and tooltip
                ' keep their designer state.
                If CStr(sBullesReg) = "Checked" Then
                    CheckBox_InfoBulles.Checked = True
                    ToolTip_Aide.Active = True
                End If
                If CStr(sBullesReg) = "Unchecked" Then
                    CheckBox_InfoBulles.Checked = False
                    ToolTip_Aide.Active = False
                End If
                If CStr(sTauxCollec) = "Checked" Then
                    CheckBox_TauxCollec.Checked = True
                End If
                If CStr(sTauxDispo) = "Checked" Then
                    CheckBox_TauxDispo.Checked = True
                End If

                ' When no MajAuto value exists, the default "Checked" applies, so automatic update
                ' checks are on.
                If CStr(sMajAuto) = "Checked" Then
                    CheckBox_Maj_Auto.Checked = True
                End If
                If CStr(sMajAuto) = "Unchecked" Then
                    CheckBox_Maj_Auto.Checked = False
                End If

                ' This runs after the connectivity check. A stored "Checked" sets the offline
                ' state; any other value clears it only when both pings succeeded.
                If CStr(sHorsConnexion) = "Checked" Then
                    CheckBox_Hors_Connexion.Checked = True
                ElseIf PingPhila = True And PingFTP = True Then
                    CheckBox_Hors_Connexion.Checked = False
                End If

                ' Only an explicit "Unchecked" clears photo search. Any other value leaves the
                ' designer state.
                If CStr(sPhotosReg) = "Unchecked" Then
                    CheckBox_Rech_Photos.Checked = False
                End If

                '*** GESTION DES DONNEES DE L'ONGLET AFFICHAGE DE LA MISE EN PAGE GRACE AUX CHIFFRES DE LA CHAINE STOCKEE
                If sEtatAlbum <> "" Then
                    Dim longueur As Integer = sEtatAlbum.ToString.Length
                    If longueur > 0 Then cbGrille.CheckState = Mid(sEtatAlbum, 1, 1)
                    If longueur > 1 Then cbZoom.CheckState = Mid(sEtatAlbum, 2, 1)
                    If longueur > 2 Then cbNumerotation.CheckState = Mid(sEtatAlbum, 3, 1)
                    If longueur > 3 Then cbEncadrement.CheckState = Mid(sEtatAlbum, 4, 1)
                    If longueur > 4 Then cbFondNoir.CheckState = Mid(sEtatAlbum, 5, 1)
                    If longueur > 5 Then cbPhotos.CheckState = Mid(sEtatAlbum, 6, 1)
                    If longueur > 6 Then cbTextes.CheckState = Mid(sEtatAlbum, 7, 1)
                    If longueur > 7 Then cbCadre.CheckState = Mid(sEtatAlbum, 8, 1)
                    If longueur > 8 Then cbCadreExt.CheckState = Mid(sEtatAlbum, 9, 1)
                    ' This runs whatever the string length. An unchecked outer-frame box forces
                    ' the frame combo to index 10, overriding the size preset chosen above.
                    If cbCadreExt.Checked = False Then ComboBox_Cadre.SelectedIndex = 10
                    If longueur > 9 Then cbTitre.CheckState = Mid(sEtatAlbum, 10, 1)
                    If longueur > 10 Then cbPage.CheckState = Mid(sEtatAlbum, 11, 1)
                    If longueur > 11 Then cbPhiligrane.CheckState = Mid(sEtatAlbum, 12, 1)
                    If longueur > 12 Then cbEnCollection.CheckState = Mid(sEtatAlbum, 13, 1)
                    If longueur > 13 Then cB_Valeur_Couleur.CheckState = Mid(sEtatAlbum, 14, 1)
                    If longueur > 14 Then cbPerforations.CheckState = Mid(sEtatAlbum, 15, 1)
                    If longueur > 15 Then cbEnNoirEtBlanc.CheckState = Mid(sEtatAlbum, 16, 1)
                    ' Once a saved layout is restored, a fixed set of layout controls is enabled
                    ' and the rest are locked, along with the frame combo.
                    AlbumsModif = True
                    cbGrille.Enabled = False
                    cbPhiligrane.Enabled = False
                    Bouton_Choix_Philigrane.Enabled = False
                    cbZoom.Enabled = False
                    cbSouris.Enabled = True
                    cbNumerotation.Enabled = True
                    cbEncadrement.Enabled = True
                    cbFondNoir.Enabled = True
                    cbPhotos.Enabled = True
                    cbTextes.Enabled = False
                    cbCadre.Enabled = True
                    cbCadreExt.Enabled = False
                    cbTitre.Enabled = False
                    cbPage.Enabled = False
                    cbEnCollection.Enabled = True
                    cB_Valeur_Couleur.Enabled = False
                    PictureAlignHautBas.Enabled = False
                    cbPerforations.Enabled = False
                    cbEnNoirEtBlanc.Enabled = True
                    ComboBox_Cadre.Enabled = False
                End If

                '*** SYNCHRONISATION DES CHAMPS DE SAISIE DE L'ONGLET RETOUCHER LA PHOTO DES TIMBRES DU CATALOGUE
                If sEtatRetoucher <> "" Then
                    tbTolerance.Text = Mid(sEtatRetoucher, 1, 2)
                    tbMarge.Text = Mid(sEtatRetoucher, 4, 4)
                    TrackBar_Pinceau.Value = Val(Mid(sEtatRetoucher, 9, 2))
                    tbCompression.Value = Val(Mid(sEtatRetoucher, 12, 2))
                    ComboBox_DPI.Text = Microsoft.VisualBasic.Right(sEtatRetoucher, sEtatRetoucher.ToString.Length - 14)
                End If

                '*** GESTION DES DONNEES DES TAUX POUR LE CALCUL DES COTES DE COLLECTION
                If sValeursTaux <> "" Then
                    ' Expects four rates separated by "/", in the order collection new, collection
                    ' used, available new, available used. Fewer than four parts throws and skips
                    ' the font and scale settings.
                    Dim Taux As Object = Split(sValeursTaux, "/")
                    ComboBox_TauxNeufCollec.Text = Taux(0)
                    ComboBox_TauxOblitCollec.Text = Taux(1)
                    ComboBox_TauxNeufDispo.Text = Taux(2)
                    ComboBox_TauxOblitDispo.Text = Taux(3)
                End If
                ' Turns a rate label into a fraction, so "à 70%" becomes "70" and then 0.7. This
                ' parse runs under the culture in force at start, before the French number format
                ' is set further down.
                TauxCollecNeuf = CDbl(ComboBox_TauxNeufCollec.Text.Replace("à ", "").Replace("%", "")) / 100
                TauxCollecOblit = CDbl(ComboBox_TauxOblitCollec.Text.Replace("à ", "").Replace("%", "")) / 100
                TauxDispoNeuf = CDbl(ComboBox_TauxNeufDispo.Text.Replace("à ", "").Replace("%", "")) / 100
                TauxDispoOblit = CDbl(ComboBox_TauxOblitDispo.Text.Replace("à ", "").Replace("%", "")) / 100

                '*** GESTION DES PARAMETRES DE LA POLICE DE TEXTE UTILISEE POUR LES INFORMATIONS LITTERALES DU CATALOGUE
                sPoliceTextes = My.Computer.Registry.GetValue(sRegPHILA, "PoliceAlbums", "Verdana")
                ComboBox_Polices.Text = sPoliceTextes

                '*** GESTION DES ECHELLES DE CONVERSIONS  DES MESURES DE LA FICHE DES TIMBRES
                sEchelle = My.Computer.Registry.GetValue(sRegPHILA, "Echelle", "1")

                ' The stored scale is used as an item index. The default "1" selects the second
                ' entry.
                ComboBox_Echelles.Text = ComboBox_Echelles.Items(sEchelle)
            Catch ex As Exception
            End Try
            ' Reads the ini file until a good first line is found. A blank collection name
            ' triggers a single restore from "Copie Timbres.ini" and then a re-read. A good read
            ' jumps to Suite. The loop never runs if the file is absent.
            Dim Copie_Restaurée As Boolean = False
            While File.Exists(Dossier_Appli & "\Archives\Timbres.ini")
                IniReader = File.OpenText(Dossier_Appli & "\Archives\Timbres.ini")
                ' Exactly 25 lines are read. ReadLine returns Nothing past the end of file, so a
                ' short file leaves Nothing in the later slots.
                For lecture = 0 To 24
                    tableau(lecture) = IniReader.ReadLine()
                Next
                IniReader.Close()
                sBdd = tableau(0)
                sUtilisateur = tableau(11)
                ' In VB, a String compared with Nothing is also equal to "", so both tests catch
                ' an empty or missing first line.
                If sBdd = "" Or sBdd = Nothing Then
                    Me.TopMost = True
                    IniReader.Close()
                    If Copie_Restaurée = False Then
                        MsgBox("Le fichier d'initialisation est non conforme !" & vbcrlf & _
                       "PHILA-Collector va poursuivre le démarrage à partir d'une sauvegarde.", MsgBoxStyle.Exclamation, "Fichier d'initialisation non conforme")
                    End If
                    Me.TopMost = False
                    ' The backup is copied over Timbres.ini only once per start, because Copie_Restaurée
                    ' blocks a second copy.
                    If File.Exists(Dossier_Appli & "\Archives\Copie Timbres.ini") = True And Copie_Restaurée = False Then
                        File.Copy(Dossier_Appli & "\Archives\Copie Timbres.ini", Dossier_Appli & "\Archives\Timbres.ini", True)
                        Copie_Restaurée = True
                    Else
                        MsgBox("Le fichier d'initialisation et sa sauvegarde sont absents ou non conformes !" & vbcrlf & _
                                  "PHILA-Collector ne peut pas démarrer et doit être fermé." & vbcrlf & _
                                  "Confirmez l'arrêt en cliquant sur Ok." & vbcrlf & _
                                  "Contactez le support ou le forum.", MsgBoxStyle.Exclamation, "Fichier absent ou non conforme")
                        Me.Close() : End
                        GoTo Suite
                    End If
                Else
                    For lecture = 1 To 10
                        CheckedList_Collections.Items(lecture - 1) = (tableau(lecture))
                        If sBdd = CheckedList_Collections.Items(lecture - 1) Then
                            CheckedList_Collections.SetItemChecked(lecture - 1, True)
                            CheckedList_Collections.SetSelected(lecture - 1, True)
                            Ancien_Bdd = lecture - 1
                        End If
                    Next
                    TextBox_Bdd.Text = CheckedList_Collections.SelectedItem
                    IniReader.Close()
                    For lecture = 0 To 4
                        CheckedList_Utilisateurs.Items(lecture) = (tableau(lecture + 12))
                        If sUtilisateur = CheckedList_Utilisateurs.Items(lecture) Then
                            CheckedList_Utilisateurs.SetItemChecked(lecture, True)
                            CheckedList_Utilisateurs.SetSelected(lecture, True)
                        End If
                    Next
                    ' If the saved user matches none of the five names, the first user becomes
                    ' current.
                    If CheckedList_Utilisateurs.CheckedItems.Count = 0 Then
                        sUtilisateur = CheckedList_Utilisateurs.Items(0)
                        CheckedList_Utilisateurs.SetItemChecked(0, True)
                        CheckedList_Utilisateurs.SetSelected(0, True)
                    End If
                    GoTo Suite
                End If
            End While
            ' Reached only when Timbres.ini does not exist, because a good read always jumps to
            ' Suite and a bad one either loops or ends.
            Me.TopMost = True
            MsgBox("Le fichier d'initialisation est absent ou non conforme !" & vbcrlf & _
                      "PHILA-Collector ne peut pas démarrer et doit être fermé." & vbcrlf & _
                      "Confirmez l'arrêt en cliquant sur Ok." & vbcrlf & _
                      "Contactez le support ou le forum.", MsgBoxStyle.Exclamation, "Fichier absent ou non conforme")
            Me.TopMost = False
            Me.Close() : End
Suite:
            ' The export file name is appended to the label only before the first full start, so a
            ' later run does not repeat it. Str(2) gives " 2", and Trim removes the space to form
            ' "Exporter2.mdb".
            If Start <> 1 Then Label_Exporter.Text &= "Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"
            If File.Exists(Dossier_Appli & "\Archives\" & "Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb") Then
                ' Shows the date and time of the manual archive for the current collection, taken
                ' from the file's last write time.
                Label_Restaurer.Text = "Restaurer la dernière archive manuelle " & "Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb" & " du " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\" & "Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.LongDate) & " à " & FormatDateTime(File.GetLastWriteTime(Dossier_Appli & "\Archives\" & "Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb"), DateFormat.ShortTime)
            Else
                Label_Restaurer.Text = "Restaurer la dernière archive manuelle de Timbres.mdb (Pas de sauvegarde disponible)"
            End If

            ' The window title shows the collection and user only when both are known.
            If sBdd = Nothing Or sUtilisateur = Nothing Then
                Me.Text = " PHILA-Collector - Collection de timbres."
            Else
                Me.Text = " PHILA-Collector - " + sBdd + " / " + sUtilisateur
            End If
            Try
                ' On the first run with no notes file, the current RichTextBox content is saved as
                ' Notes.rtf. On later runs the file is loaded into the box instead.
                If File.Exists(Dossier_Appli & "\Aide\Notes.rtf") = False Then
                    RichTextBox.SaveFile(Dossier_Appli & "\Aide\Notes.rtf")
                Else
                    RichTextBox.LoadFile(Dossier_Appli & "\Aide\Notes.rtf")
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        ' These paths are set even after an exception in the block above, so the path boxes are
        ' always filled.
        Fichier_Bdd = Dossier_Appli & "\Timbres.mdb"
        TextBox_Install.Text = Dossier_Appli & "\"
        TextBox_Images.Text = Dossier_Appli & "\Photos\"
        TextBox_Aide.Text = Dossier_Appli & "\Archives\"

        ' After the first full start, the database and image set-up below is skipped.
        If Start = 1 Then
            Exit Sub
        End If
        Try
            ' Recreates the perforations image from the embedded resource as a JPEG when the file
            ' is missing from Photos.
            If File.Exists(Dossier_Appli & "\Photos\PERFORATIONS.JPG") = False Then
                Dim Image As Bitmap = My.Resources.perforations
                Image.Save(Dossier_Appli.Replace("\", "/") & "/Photos/PERFORATIONS.JPG", Imaging.ImageFormat.Jpeg)
            End If

            If File.Exists(Fichier_Bdd) Then
                TextBox_Sauve.Text = Fichier_Bdd
                ' The database is opened through DAO first to read and alter the table definition.
                ' It is closed again before the OleDb connection below is opened.
                Dim DAO As DAO.DBEngine = New DAO.DBEngineClass
                Dim db As DAO.Database = DAO.Workspaces(0).OpenDatabase(Application.StartupPath & "\Timbres.mdb")
                Try
                    ' Raises the per-file lock limit for this DAO engine to 100000 before the
                    ' ALTER statements run.
                    DAO.SetOption(SetOptionEnum.dbMaxLocksPerFile, 100000)
                    '*** FORCER LES TAILLES ADEQUATES DES CHAMPS DE LA TABLE TIMBRE
                    Dim Table_Timbres As TableDef = db.TableDefs("Timbres")
                    Dim Taille_Numero As Integer = Table_Timbres.Fields("Numero").Size()

                    ' If Numero is not 16 characters wide, three column changes are applied. After
                    ' that Size returns 16, so later starts skip them.
                    If Taille_Numero <> 16 Then
                        db.Execute("ALTER TABLE Timbres ALTER COLUMN Numero TEXT(16)")
                        db.Execute("ALTER TABLE Timbres ALTER COLUMN Observation MEMO")
                        db.Execute("ALTER TABLE Timbres ALTER COLUMN Description MEMO")
                    End If
                    db.Close()
                Catch ex As Exception
                    ' A failed alteration is reported in the save text box and startup continues
                    ' with the existing schema.
                    TextBox_Sauve.Text = "La mise à jour des tailles de champs de Timbres.mdb a échoué : " & ex.Message
                    db.Close()
                End Try

                ' Opens the shared Jet connection held in BddTimbres, which the queries below use.
                ' |DataDirectory| is resolved by ADO.NET to the application's data directory.
                BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                BddTimbres.Open()

                Try
                    Maj_Catalogue()

                    Liste_Pays.SelectedIndex = tableau(21)
                    Liste_Lots_Thèmes.SelectedIndex = tableau(22)
                    Liste_Années.SelectedIndex = tableau(23)
                    Liste_Timbres.SelectedIndex = tableau(24)
                    ' "-1" means no stamp was selected, so the reference is cleared instead of
                    ' read from the list.
                    If tableau(24) <> "-1" Then
                        Choix_Référence = Liste_Timbres.Items(tableau(24))
                    Else
                        Choix_Référence = ""
                    End If
                Catch ex As Exception

                End Try

                Panel_Collection.Visible = True
                TabControl_Fiche.SelectedIndex = 1

                CptDos = 0 'Initialise l'indexage de la liste des photos du dossier Images du catalogue
                Bouton_Image1.BackColor = Color.Lavender


                ' Fills the printing combo with every distinct non-empty value in the table.
                ' IndexOf keeps values already in the combo from being added twice.
                Dim CmdImpression As OleDbCommand = BddTimbres.CreateCommand
                CmdImpression.CommandText = "SELECT DISTINCT Impression FROM Timbres WHERE (Impression Is Not NULL) And (Impression <> '') ORDER BY Impression"
                Dim ReadImpression As OleDbDataReader = CmdImpression.ExecuteReader
                While ReadImpression.Read
                    If IsDBNull(ReadImpression.GetValue(0)) = False And ComboBox_Impression.Items.IndexOf(ReadImpression.GetValue(0)) = -1 Then
                        ComboBox_Impression.Items.Add(ReadImpression.GetValue(0))
                    End If
                End While
                ReadImpression.Close()

                Dim CmdGraveur As OleDbCommand = BddTimbres.CreateCommand
                ' The engraver, designer and perforation lists are limited to the current
                ' Choix_Pays, unlike the printing list above.
                CmdGraveur.CommandText = "SELECT DISTINCT Graveur FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Graveur IS NOT NULL) AND (Graveur <> '') ORDER BY Graveur"
                Dim ReadGraveur As OleDbDataReader = CmdGraveur.ExecuteReader
                While ReadGraveur.Read
                    If IsDBNull(ReadGraveur.GetValue(0)) = False And ComboBox_Graveur.Items.IndexOf(ReadGraveur.GetValue(0)) = -1 Then
                        ComboBox_Graveur.Items.Add(ReadGraveur.GetValue(0))
                    End If
                End While
                ReadGraveur.Close()

                Dim CmdDessiné As OleDbCommand = BddTimbres.CreateCommand
                ' The designer combo is filled from the Utilisateur1 column.
                CmdDessiné.CommandText = "SELECT DISTINCT Utilisateur1 FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Utilisateur1 IS NOT NULL) AND (Utilisateur1 <> '') ORDER BY Utilisateur1"
                Dim ReadDessiné As OleDbDataReader = CmdDessiné.ExecuteReader
                While ReadDessiné.Read
                    If IsDBNull(ReadDessiné.GetValue(0)) = False And ComboBox_Dessinateur.Items.IndexOf(ReadDessiné.GetValue(0)) = -1 Then
                        ComboBox_Dessinateur.Items.Add(ReadDessiné.GetValue(0))
                    End If
                End While
                ReadDessiné.Close()

                Dim CmdDentelure As OleDbCommand = BddTimbres.CreateCommand
                CmdDentelure.CommandText = "SELECT DISTINCT Dentelure FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Dentelure IS NOT NULL) AND (Dentelure <> '') ORDER BY Dentelure"
                Dim ReadDentelure As OleDbDataReader = CmdDentelure.ExecuteReader
                While ReadDentelure.Read
                    If IsDBNull(ReadDentelure.GetValue(0)) = False And ComboBox_Dentelure.Items.IndexOf(ReadDentelure.GetValue(0)) = -1 Then
                        ComboBox_Dentelure.Items.Add(ReadDentelure.GetValue(0))
                    End If
                End While
                ReadDentelure.Close()

                ComboBox_Album.Text = "Sélectionner ou saisir au clavier."

                Bouton_Rechercher.Enabled = False : Bouton_Sauvegarde.Enabled = True : Bouton_Vider.Enabled = False
                ' Start becomes 1 only when this database branch has completed, which makes later
                ' calls stop after the path set-up.
                Start = 1
            Else
                ' With no database, the tabs are disabled and Absence_Bdd is set to "Oui". Start
                ' is left unchanged.
                Label_Photo.Text = "La base de données des timbres est ABSENTE."

                Onglets.SelectedIndex = 0
                Me.TopMost = True : Me.Activate()
                MsgBox("La mise à jour a été effectuée dans un mauvais dossier ou la base de données Timbres.mdb est ABSENTE. Réinstallez ou replacez Timbres.mdb dans le dossier d'installation.",
                       MsgBoxStyle.Exclamation, "Installation de la mise à jour non conforme")
                Absence_Bdd = "Oui"
                Onglets.Enabled = False

            End If

            Me.Cursor = Cursors.Default

            ' From here on, the thread formats and parses numbers the French way with a space
            ' group separator, so 1234.5 displays as "1 234,5".
            Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("fr-FR")
            Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = ","
            Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyGroupSeparator = " "
            Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","
            Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = " "

            ' If either default placeholder image is missing, the program ends.
            If File.Exists(Dossier_Appli & "\Photos\MANQUANT.JPG") = False Or File.Exists(Dossier_Appli & "\Photos\MANQUANT-D.JPG") = False Then
                Me.TopMost = True : Me.Activate()
                MsgBox("Les images par défaut MANQUANT.JPG ou MANQUANT-D.JPG sont absentes. Le démarrage de PHILA-Collector va s'interrompre. Restaurez les images du dossier /Photos/*.*",
                       MsgBoxStyle.Exclamation, " Images de PHILA-Collector absentes")
                Me.Close() : End
            End If

            ' Nettoyer_Téléchargements runs on every full start, before the optional update
            ' checks.
            Nettoyer_Téléchargements()

            ' Calls the update and catalogue menu handlers directly when automatic updates are
            ' enabled.
            If sMajAuto = "Checked" Then
                Call VérifierLesMisesÀJourToolStripMenuItem_Click(Nothing, Nothing)
                Call VérifierCataloguesToolStripMenuItem_Click(Nothing, Nothing)
            End If
            If File.Exists(Dossier_Appli & "\Photos\AVATAR-MC.JPG") Then
                ' The stream must stay open while the image is decoded. Copying it into a new
                ' Bitmap gives an image that no longer depends on the stream, which is then
                ' closed.
                Dim Avatar As New System.IO.FileStream(Dossier_Appli & "\Photos\AVATAR-MC.JPG", IO.FileMode.Open)
                Try
                    PictureBox_Accueil.BackgroundImageLayout = ImageLayout.Zoom
                    PictureBox_Accueil.BackgroundImage = New Bitmap(System.Drawing.Image.FromStream(Avatar))
                    PictureBox_Accueil.Image = My.Resources.contour_rond
                    PictureBox_Avatar.Image = My.Resources.contour
                    PictureBox_Avatar.BackgroundImageLayout = ImageLayout.Stretch
                    PictureBox_Avatar.BackgroundImage = New Bitmap(PictureBox_Accueil.BackgroundImage)
                Catch ex As Exception
                    Avatar.Close()
                    MsgBox("Une erreur est intervenue lors de l'affichage de l'image " & vbCrLf &
                        "...\Photos\AVATAR-MC.JPG qui semble corrompue.", MsgBoxStyle.Exclamation, "Erreur d'accès aux images")
                End Try
                Avatar.Close()
            End If
            ' Any AVATAR-SAUVE.JPG left in Photos is deleted at startup.
            If File.Exists(Dossier_Appli & "\Photos\AVATAR-SAUVE.JPG") Then
                File.Delete(Dossier_Appli & "\Photos\AVATAR-SAUVE.JPG")
            End If

            OpenFileDialog1.InitialDirectory = Dossier_Appli & "\Archives\"
            SaveFileDialog1.InitialDirectory = Dossier_Appli & "\Photos\"
            ' Both points put the layout window 5 px right of the album tabs' left edge and 147 px
            ' above their bottom, converted to screen coordinates with the form position.
            MiseEnPage.Location = New System.Drawing.Point(TabControl_Albums.Location.X + Me.Location.X + 5, TabControl_Albums.Location.Y + TabControl_Albums.Height + Me.Location.Y - 147)
            PointAlbum = New System.Drawing.Point(TabControl_Albums.Location.X + Me.Location.X + 5, TabControl_Albums.Location.Y + TabControl_Albums.Height + Me.Location.Y - 147)

            Try
                ' The presence of Compact.mdb is taken as a sign that the last automatic
                ' compaction failed, and the user may delete it.
                If System.IO.File.Exists(Dossier_Appli & "\Archives\Compact.mdb") Then
                    Dim reply As MsgBoxResult
                    reply = MsgBox("Une erreur de compression de fichier s'est produite lors de la dernière sauvegarde automatique de la base de données." & _
                                    vbCrLf & "Contactez le support pour réaliser un diagnostic." & vbCrLf & "Supprimer ../Archives/Compact.mdb et redémarrer si possible ?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo _
                                    , "Erreur de compression de la base de données")
                    If reply = MsgBoxResult.Yes Then
                        System.IO.File.Delete(Dossier_Appli & "\Archives\Compact.mdb")
                    End If
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

            ' When Timbres.ldb, the lock file Jet keeps beside an open database, is absent, the
            ' message says the database could not be opened. Otherwise it says the format is not
            ' recognised or the database is corrupt.
            Onglets.Enabled = False
            If File.Exists(Dossier_Appli & "\Timbres.ldb") = False Then
                Label_ExportMC.Text = vbCrLf & "Ouverture de la base de données impossible !" & vbCrLf &
                "PHILA-Collector n'arrive pas à accéder à la base de données." & vbCrLf &
                "Quittez pour essayer de récupérer une sauvegarde."
                Label_ExportMC.Visible = True
            Else
                Label_ExportMC.Text = vbCrLf & "Connexion à la base de données impossible !" & vbCrLf &
                "Son format n'est pas reconnu ou la base est corrompue." & vbCrLf &
                "Quittez pour essayer de récupérer une sauvegarde."
                Label_ExportMC.Visible = True
            End If
        End Try
    End Sub
End Class
