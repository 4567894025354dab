' Imports a stamp collection exported by an Android app into the local Timbres database when the
' user clicks the import button. The handler downloads a zip named after the user's e-mail, unzips
' it and renames the XML to a fixed working name. It then reads every OBJECT node into parallel
' string arrays, normalising and truncating each field and dropping records that fail. After a
' backup and two confirmations, it zeroes the collection counts of every country in the file,
' clears the list rows of installed countries, and then updates, inserts or skips each record. It
' finally reopens the shared connection, reports counts and refreshes the catalogue view, and
' every exit path goes through the Timbres_Import_Annulé label that restores the UI.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ICSharpCode.SharpZipLib.Zip
Imports System.DirectoryServices.ActiveDirectory.Domain
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Import/Export avec MC Timbres"

    ''' <summary>
    ''' Runs the whole import in one pass, using GoTo jumps to a single cleanup label. It works on
    ''' form-level state: BddTimbres, Champ, CancelPressed, Liste_Pays and the two list boxes, which
    ''' serve as sets of country names during the run.
    ''' </summary>
    Private Sub Bouton_IMP_ANDROID_Click(sender As System.Object, e As System.EventArgs) Handles Bouton_IMP_ANDROID.Click
        ' NbTimbre counts records read successfully and is also the index of the next free array
        ' slot. Imp1 counts inserted rows from catalogues marked "P", and NbRejet counts records
        ' dropped by the parsing Catch.
        Dim NbTimbre As Integer, Imp1 As Integer, NbRejet As Integer

        'L'acquisition de données sur internet requière une connexion OK
        If Not IsInternetActif() Then Exit Sub

        ' The internet check above exits before this point, so it needs no cleanup. From here on
        ' these controls are re-enabled only at the cleanup label, so every later abort must jump
        ' there rather than leave the Sub.
        DataGridView_BddImages.Enabled = False
        TabPagePartager.Enabled = False

        'A la demande de l'équipe MC TImbres, l'identifiant est contrôlé...
        Dim MailAndroid As Object = TextBoxAndroidMail.Text
        ' The e-mail text is both the identity check and part of the download and extracted file
        ' names, so an empty value cancels before anything is downloaded.
        If MailAndroid = "" Then
            MsgBox("Votre E-mail d'identification MC Timbres sous Android est invalide. Veuillez renseigner votre identifiant MC Timbres ou l'adresse E-mail du compte Google de votre appareil mobile.", vbExclamation + vbOKOnly, "Import MC Timbres => PHILA-Collector")
            TextBoxAndroidMail.Focus()
            TextBoxAndroidMail.SelectAll()
            GoTo Timbres_Import_Annulé
        End If

        ' Declining here jumps to cleanup; nothing has been downloaded or changed yet.
        Dim Reponse As Object = MsgBox("L'import MC Timbres va démarrer. Au préalable, dans l'application Android, assurez-vous d'avoir exporté votre Collection. Désirez-vous poursuivre l'import des données Android dans PHILA-Collector ?", vbQuestion + vbYesNo, "Import MC Timbres => PHILA-Collector")
        If Reponse = vbNo Then GoTo Timbres_Import_Annulé
        Me.Cursor = Cursors.WaitCursor

        ' The base address is read from the registry with a built-in default. The fetched file is
        ' that base plus export_mc_timbres_, the e-mail and .zip, so the base must end with a
        ' slash.
        Dim URL$ = CStr(My.Computer.Registry.GetValue(sRegPHILA, "AdresseMCTimbres", "https://www.mobilecollections.fr/public/phila/"))
        ' Despite its name, this path is the working XML file. The extracted
        ' export_mc_timbres_<e-mail>.xml is renamed to it, and every later step reads and deletes
        ' this one path.
        Dim NomFichierZipOrigine$ = Dossier_Appli + "\Archives\import-mc-timbres.xml"
        Dim NomFichierZip$ = Dossier_Appli + "\Archives\import-mc-timbres.zip"
        Dim NomFichierXMLDestination$ = Dossier_Appli + "\Archives\export_mc_timbres_" + MailAndroid + ".xml"

        Try
            ' Files from an earlier run are removed first, because File.Move throws when its
            ' destination exists and a stale XML could otherwise be read instead.
            If File.Exists(NomFichierZipOrigine$) Then File.Delete(NomFichierZipOrigine$)
            If File.Exists(NomFichierZip$) Then File.Delete(NomFichierZip$)
            If File.Exists(NomFichierXMLDestination$) Then File.Delete(NomFichierXMLDestination$)
            ' The archive is downloaded and extracted into the Archives folder. It must contain
            ' export_mc_timbres_<e-mail>.xml, or the Move throws. Any failure in these three steps
            ' lands in the Catch and cancels with no database change.
            My.Computer.Network.DownloadFile(URL$ + "export_mc_timbres_" + MailAndroid + ".zip", Dossier_Appli + "\Archives\import-mc-timbres.zip")
            DezipImages(Dossier_Appli + "\Archives\import-mc-timbres.zip", Dossier_Appli + "\Archives\")
            File.Move(NomFichierXMLDestination$, NomFichierZipOrigine$)
        Catch ex As Exception
            MsgBox("Une erreur est survenue pendant l'acquisition de données sur Internet." & vbCrLf &
                   "- Votre connexion Internet est peut-être interrompue." & vbCrLf &
                   "- Votre E-mail d'identification MC Timbres est peut-être erroné." & vbCrLf &
                   "- Un import précédent a peut-être échoué. (Contactez le support)" & vbCrLf & vbCrLf &
                   "Veuillez essayer à nouveau dans quelques minutes.",
                   vbExclamation + vbOKOnly, "Import MC Timbres => PHILA-Collector")
            GoTo Timbres_Import_Annulé
        End Try
        ' These form-level flags are set as soon as the file is in place, before parsing, so they
        ' stay set even if the user cancels at a later prompt.
        EntréeRecherche = False : AlbumsModif = True

        'Préparation des tableaux de données d'entrée
        Dim Pays(0) As String : Pays(0) = ""
        ' Each field has its own array, and all are indexed by NbTimbre. They start with one slot
        ' and grow together after every accepted record, so index NbTimbre is always the slot
        ' being filled. The slot-0 defaults only last until the first record overwrites them.
        Dim Annee(0) As String : Annee(0) = ""
        Dim Numero(0) As String : Numero(0) = ""
        Dim X_Collection(0) As String : X_Collection(0) = "0"
        Dim X_Collectionneur(0) As String : X_Collectionneur(0) = "0"
        Dim X_MancoTimbre(0) As String : X_MancoTimbre(0) = "0"
        Dim X_MancoEcart(0) As String : X_MancoEcart(0) = "0"
        Dim X_DispoTimbre(0) As String : X_DispoTimbre(0) = "0"
        Dim X_DispoEcart(0) As String : X_DispoEcart(0) = "0"
        Dim NumeroVignette(0) As String : NumeroVignette(0) = ""
        Dim ValeurLibre(0) As String : ValeurLibre(0) = ""
        Dim Description(0) As String : Description(0) = ""
        Dim CoteNeuf(0) As String : CoteNeuf(0) = "0"
        Dim CoteOblitere(0) As String : CoteOblitere(0) = "0"
        Dim DateEmission(0) As String : DateEmission(0) = ""
        Dim DateVente(0) As String : DateVente(0) = ""
        Dim Tirage(0) As String : Tirage(0) = "0"
        Dim Couleur(0) As String : Couleur(0) = ""
        Dim Graveur(0) As String : Graveur(0) = ""
        Dim Dentelure(0) As String : Graveur(0) = ""
        Dim Utilisateur1(0) As String : Graveur(0) = ""
        Dim CatalogPerso(0) As String : CatalogPerso(0) = ""
        Dim SublevelPerso(0) As String : SublevelPerso(0) = ""
        Dim ObjectPerso(0) As String : ObjectPerso(0) = ""
        Dim ObservationCollection(0) As String : ObservationCollection(0) = ""
        Dim ObservationMancoliste(0) As String : ObservationMancoliste(0) = ""
        Dim ObservationDispoliste(0) As String : ObservationDispoliste(0) = ""
        Dim PrixMancoliste(0) As String : PrixMancoliste(0) = ""
        Dim PrixDispoliste(0) As String : PrixDispoliste(0) = ""
        Dim PrixCollection(0) As String : PrixCollection(0) = ""

        'OUVERTURE DU FICHIER XML FOURNI PAR L'APPLI ANDROID DE MC TIMBRES
        Dim DocXml As XmlDocument, root As XmlNode, nodes As XmlNodeList, nodes2 As XmlNodeList
        Dim node As XmlNode, I As Integer, NbRef, Maximum As Object
        DocXml = New XmlDocument()
        If File.Exists(NomFichierZipOrigine$) Then
            DocXml.Load(NomFichierZipOrigine$)
        Else : MsgBox("L'import d'un fichier de données MC Timbres a échoué. L'opération en cours va être interrompue.", vbExclamation + vbOKOnly, "Import MC Timbres => PHILA-Collector") : GoTo Timbres_Import_Annulé
        End If

        'LECTURE DES NOEUDS ET STOCKAGE DES DONNEES DANS DES TABLEAUX
        nodes = DocXml.SelectNodes("/OBJECTS/OBJECT")
        ' ListBox1 will hold countries missing from Liste_Pays, and ListBox2 every distinct
        ' country in the file. Both are used as sets through IndexOf and are cleared again at the
        ' end.
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ' Only OBJECT children of the root OBJECTS element are read, and NbRef is their count;
        ' anything else in the file is ignored.
        NbRef = nodes.Count
        nodes2 = DocXml.SelectNodes("/OBJECTS")
        ' T1 is the start time for the elapsed-time label of both this loop and the insertion
        ' loop, so the second loop shows the total time since parsing began.
        Dim T1 As Date = Date.Now()
        ' The progress label is shown only for files with more than 500 objects, and it is hidden
        ' after the loop.
        If NbRef > 500 Then Label_ExportMC.Visible = True
        For I = 0 To NbRef - 1

            Try
                ' The UI is refreshed on every 11th record (I = 1, 12, 23, …). CancelPressed is
                ' cleared just before DoEvents, so only a cancel registered during that pump
                ' counts. Answering Yes stops reading but keeps the records already read, which
                ' still go on to the backup and import steps.
                If I Mod 11 = 1 Then
                    CancelPressed = False : Application.DoEvents()
                    Label_ExportMC.Text = vbCrLf & "Traitement du fichier téléchargé." & vbCrLf & Str(I) & " références à importer." & vbCrLf &
                                     "(Touche « Échap » pour arrêter)"
                    Dim TTemp As TimeSpan = Date.Now.Subtract(T1)
                    ' Shows minutes and leftover seconds. After 125 s, Int(TotalMinutes) is 2 and
                    ' 125 - 60 × 2 gives 5, shown as 2 mn 5 sec.
                    Label_Compteur_Android.Text = "Import depuis " & Int(TTemp.TotalMinutes) & " mn " & Int(TTemp.TotalSeconds) - 60 * Int(TTemp.TotalMinutes) & " sec"
                    Onglets.SelectedIndex = 7
                    If CancelPressed Then
                        Reponse = MsgBox("Interrompre l'export vers MC Timbres ?", vbQuestion + vbYesNo, "Export PHILA-Collector vers MC Timbres")
                        If Reponse = vbYes Then Exit For
                    End If
                End If

                'EXTRACTION DES DONNEES des tableaux
                node = nodes.Item(I)
                ' Every text field has doubled apostrophes collapsed to one, so "l''or" becomes
                ' "l'or". The CatalogPerso, SublevelPerso and ObjectPerso markers are compared
                ' with "P" and with empty text when choosing which records to insert.
                CatalogPerso(NbTimbre) = node("CATALOG_PERSO").InnerText.Replace("''", "'")
                SublevelPerso(NbTimbre) = node("SUBLEVEL_PERSO").InnerText.Replace("''", "'")
                ObjectPerso(NbTimbre) = node("OBJECT_PERSO").InnerText.Replace("''", "'")
                ' Country names are cut to 64 characters before the set checks, so two names that
                ' differ only after character 64 count as one country.
                Pays(NbTimbre) = node("CATALOG_NAME").InnerText.Replace("''", "'") : If Pays(NbTimbre).Length > 64 Then Pays(NbTimbre) = Pays(NbTimbre).Substring(0, 64)
                ' A country enters ListBox1 only if all of these hold: it is not yet listed, it is
                ' not in Liste_Pays, it is not MANCOLISTE or DISPOLISTE, and it is not from a
                ' catalogue marked "P". ListBox1 then decides which records may be inserted and is
                ' listed to the user at the end.
                If ListBox1.Items.IndexOf(Pays(NbTimbre)) = -1 And Liste_Pays.Items.IndexOf(Pays(NbTimbre)) = -1 And Pays(NbTimbre) <> "MANCOLISTE" And Pays(NbTimbre) <> "DISPOLISTE" Then
                    If CatalogPerso(NbTimbre) <> "P" Then ListBox1.Items.Add(Pays(NbTimbre))
                End If
                ' ListBox2 takes every country, including the two list names and unknown
                ' countries, and drives the count reset and the list deletions below.
                If ListBox2.Items.IndexOf(Pays(NbTimbre)) = -1 Then ListBox2.Items.Add(Pays(NbTimbre))
                Annee(NbTimbre) = node("SUBLEVEL_NAME").InnerText.Replace("''", "'")
                ' A non-numeric year, such as "1990s" or empty, becomes "9999". The lookup below
                ' also accepts 9999 as a match, and an inserted row with that year is counted in
                ' Imp3.
                If IsNumeric(Annee(NbTimbre)) = False Then Annee(NbTimbre) = "9999"
                ' The stamp number is cut to 16 characters. Together with country and year, it
                ' forms the lookup key used below.
                Numero(NbTimbre) = node("OBJECT_NAME").InnerText.Replace("''", "'") : If Numero(NbTimbre).Length > 16 Then Numero(NbTimbre) = Numero(NbTimbre).Substring(0, 16)

                ' The six quantity fields fall back to "0" when not numeric, so the CInt sums
                ' below see 0 for empty values.
                X_Collection(NbTimbre) = node("COLLECTION_T1").InnerText.Replace("''", "'") : If IsNumeric(X_Collection(NbTimbre)) = False Then X_Collection(NbTimbre) = "0"
                X_Collectionneur(NbTimbre) = node("COLLECTION_T2").InnerText.Replace("''", "'") : If IsNumeric(X_Collectionneur(NbTimbre)) = False Then X_Collectionneur(NbTimbre) = "0"
                X_MancoTimbre(NbTimbre) = node("TO_BUY_T1").InnerText.Replace("''", "'") : If IsNumeric(X_MancoTimbre(NbTimbre)) = False Then X_MancoTimbre(NbTimbre) = "0"
                X_MancoEcart(NbTimbre) = node("TO_BUY_T2").InnerText.Replace("''", "'") : If IsNumeric(X_MancoEcart(NbTimbre)) = False Then X_MancoEcart(NbTimbre) = "0"
                X_DispoTimbre(NbTimbre) = node("TO_SOLD_T1").InnerText.Replace("''", "'") : If IsNumeric(X_DispoTimbre(NbTimbre)) = False Then X_DispoTimbre(NbTimbre) = "0"
                X_DispoEcart(NbTimbre) = node("TO_SOLD_T2").InnerText.Replace("''", "'") : If IsNumeric(X_DispoEcart(NbTimbre)) = False Then X_DispoEcart(NbTimbre) = "0"

                ValeurLibre(NbTimbre) = node("OBJECT_DESC").InnerText.Replace("''", "'") : If ValeurLibre(NbTimbre).Length > 512 Then ValeurLibre(NbTimbre) = ValeurLibre(NbTimbre).Substring(0, 512)
                Description(NbTimbre) = node("PARAM_01").InnerText.Replace("''", "'") : If Description(NbTimbre).Length > 512 Then Description(NbTimbre) = Description(NbTimbre).Substring(0, 512)
                ' The dot becomes a comma before IsNumeric, so "12.50" is tested, and later passed
                ' on, as "12,50". A value that is still not numeric becomes "0".
                CoteNeuf(NbTimbre) = node("PARAM_02").InnerText.Replace("''", "'").Replace(".", ",")
                If IsNumeric(CoteNeuf(NbTimbre)) = False Then CoteNeuf(NbTimbre) = "0"
                CoteOblitere(NbTimbre) = node("PARAM_03").InnerText.Replace("''", "'").Replace(".", ",")
                If IsNumeric(CoteOblitere(NbTimbre)) = False Then CoteOblitere(NbTimbre) = "0"
                DateEmission(NbTimbre) = node("PARAM_04").InnerText.Replace("''", "'")
                ' Only the text before the first hyphen is kept. "1985-1990" gives "1985", which
                ' is not a full date, so "01/01/1985" is tried and stored. A value that is neither
                ' a date nor a year, or an empty one, ends up "".
                Dim T_Temp() As String : T_Temp = Split(DateEmission(NbTimbre), "-")
                DateEmission(NbTimbre) = T_Temp(0)
                If Not IsDate(DateEmission(NbTimbre)) Then
                    If IsDate("01/01/" + DateEmission(NbTimbre)) Then DateEmission(NbTimbre) = "01/01/" + DateEmission(NbTimbre) Else DateEmission(NbTimbre) = ""
                End If
                ' The sale date follows the same rule as the issue date: the text before any
                ' hyphen, else 1 January of that year, else empty.
                DateVente(NbTimbre) = node("PARAM_05").InnerText.Replace("''", "'")
                T_Temp = Split(DateVente(NbTimbre), "-")
                DateVente(NbTimbre) = T_Temp(0)
                If Not IsDate(DateVente(NbTimbre)) Then
                    If IsDate("01/01/" + DateVente(NbTimbre)) Then DateVente(NbTimbre) = "01/01/" + DateVente(NbTimbre) Else DateVente(NbTimbre) = ""
                End If
                ' The print run falls back to "0" when not numeric. The four text fields below are
                ' cut to 50 characters each.
                Tirage(NbTimbre) = node("PARAM_06").InnerText.Replace("''", "'") : If IsNumeric(Tirage(NbTimbre)) = False Then Tirage(NbTimbre) = "0"
                Couleur(NbTimbre) = node("PARAM_07").InnerText.Replace("''", "'") : If Couleur(NbTimbre).Length > 50 Then Couleur(NbTimbre) = Couleur(NbTimbre).Substring(0, 50)
                Graveur(NbTimbre) = node("PARAM_08").InnerText.Replace("''", "'") : If Graveur(NbTimbre).Length > 50 Then Graveur(NbTimbre) = Graveur(NbTimbre).Substring(0, 50)
                Dentelure(NbTimbre) = node("PARAM_09").InnerText.Replace("''", "'") : If Dentelure(NbTimbre).Length > 50 Then Dentelure(NbTimbre) = Dentelure(NbTimbre).Substring(0, 50)
                Utilisateur1(NbTimbre) = node("PARAM_10").InnerText.Replace("''", "'") : If Utilisateur1(NbTimbre).Length > 50 Then Utilisateur1(NbTimbre) = Utilisateur1(NbTimbre).Substring(0, 50)
                ' The collection, want-list and for-sale notes are each cut to 512 characters.
                ObservationCollection(NbTimbre) = node("OBJECT_NOTE_COLLECTION").InnerText.Replace("''", "'") : If ObservationCollection(NbTimbre).Length > 512 Then ObservationCollection(NbTimbre) = ObservationCollection(NbTimbre).Substring(0, 512)
                ObservationMancoliste(NbTimbre) = node("OBJECT_NOTE_TO_BUY").InnerText.Replace("''", "'") : If ObservationMancoliste(NbTimbre).Length > 512 Then ObservationMancoliste(NbTimbre) = ObservationMancoliste(NbTimbre).Substring(0, 512)
                ObservationDispoliste(NbTimbre) = node("OBJECT_NOTE_TO_SOLD").InnerText.Replace("''", "'") : If ObservationDispoliste(NbTimbre).Length > 512 Then ObservationDispoliste(NbTimbre) = ObservationDispoliste(NbTimbre).Substring(0, 512)
                PrixMancoliste(NbTimbre) = node("TO_BUY_PRICE").InnerText.Replace("''", "'").Replace(".", ",")
                ' CDec is used only to detect a zero price, so "0.00" becomes "0,00", converts to
                ' 0 and is stored as "0". A non-zero price keeps its comma text for GetDoubleSQL.
                If CDec(PrixMancoliste(NbTimbre)) = 0 Then PrixMancoliste(NbTimbre) = "0"
                PrixDispoliste(NbTimbre) = node("TO_SOLD_PRICE").InnerText.Replace("''", "'").Replace(".", ",")
                If CDec(PrixDispoliste(NbTimbre)) = 0 Then PrixDispoliste(NbTimbre) = "0"
                PrixCollection(NbTimbre) = node("COLLECTION_PRICE").InnerText.Replace("''", "'").Replace(".", ",")
                If CDec(PrixCollection(NbTimbre)) = 0 Then PrixCollection(NbTimbre) = "0"

                ' NbTimbre is incremented only after every field of the record has been read. A
                ' record that throws part way (a missing element, or a price CDec cannot convert)
                ' is dropped and counted by the Catch, and its half-filled slot is overwritten by the
                ' next record. Keep this increment last.
                NbTimbre = NbTimbre + 1
                ' Every array grows to NbTimbre + 1 slots, so valid records end up at 0 … NbTimbre
                ' - 1 and the last slot stays unused. An array left out here would make the next
                ' record's write go out of range, and that record would be rejected.
                ReDim Preserve NumeroVignette(NbTimbre)
                ReDim Preserve Pays(NbTimbre)
                ReDim Preserve Annee(NbTimbre)
                ReDim Preserve Numero(NbTimbre)
                ReDim Preserve X_Collection(NbTimbre)
                ReDim Preserve X_MancoTimbre(NbTimbre)
                ReDim Preserve X_DispoTimbre(NbTimbre)
                ReDim Preserve X_Collectionneur(NbTimbre)
                ReDim Preserve X_MancoEcart(NbTimbre)
                ReDim Preserve X_DispoEcart(NbTimbre)
                ReDim Preserve ValeurLibre(NbTimbre)
                ReDim Preserve Description(NbTimbre)
                ReDim Preserve CoteNeuf(NbTimbre)
                ReDim Preserve CoteOblitere(NbTimbre)
                ReDim Preserve DateEmission(NbTimbre)
                ReDim Preserve DateVente(NbTimbre)
                ReDim Preserve Tirage(NbTimbre)
                ReDim Preserve Couleur(NbTimbre)
                ReDim Preserve Graveur(NbTimbre)
                ReDim Preserve Dentelure(NbTimbre)
                ReDim Preserve Utilisateur1(NbTimbre)
                ReDim Preserve CatalogPerso(NbTimbre), SublevelPerso(NbTimbre), ObjectPerso(NbTimbre)
                ReDim Preserve ObservationCollection(NbTimbre)
                ReDim Preserve ObservationMancoliste(NbTimbre)
                ReDim Preserve ObservationDispoliste(NbTimbre)
                ReDim Preserve PrixMancoliste(NbTimbre)
                ReDim Preserve PrixDispoliste(NbTimbre)
                ReDim Preserve PrixCollection(NbTimbre)
            Catch ex As Exception
                ' The exception itself is discarded. The count appears in the final message as
                ' unreadable or incomplete references.
                NbRejet = NbRejet + 1
            End Try
        Next
        Label_ExportMC.Visible = False
        ' Calls the backup button's handler directly, before the database is touched. The next
        ' prompt tells the user how to restore that backup.
        Bouton_Sauvegarde_Click(Nothing, Nothing)
        Reponse = MsgBox("Une sauvegarde PHILA-Collector a été réalisée avec succès. Pour la restaurer, allez dans l'onglet 'Configurer' puis activez le bouton Restaurer. Désirez-vous toujours poursuivre l'import des données Android dans PHILA-Collector ?", vbQuestion + vbYesNo, "Import MC Timbres => PHILA-Collector")
        ' Declining discards the parsed arrays and the working XML, and the database stays
        ' unchanged.
        If Reponse = vbNo Then
            If File.Exists(NomFichierZipOrigine$) Then File.Delete(NomFichierZipOrigine$)
            GoTo Timbres_Import_Annulé
        End If

        ' One command object is reused for every statement below, all on the shared BddTimbres
        ' connection.
        Dim CmdPays As OleDbCommand : CmdPays = BddTimbres.CreateCommand
        Reponse = MsgBox("Confirmez-vous la suppression puis le remplacement de vos timbres en Collection avant la mise à jour de la Mancoliste et la Dispoliste des catalogues et pays concernés par l'import MC Timbres ?", vbQuestion + vbYesNo, "Import MC Timbres => PHILA-Collector")
        ' Declining this second prompt deletes the working file and falls through to cleanup
        ' without any message.
        If Reponse = vbNo Then
            If File.Exists(NomFichierZipOrigine$) Then File.Delete(NomFichierZipOrigine$)
        Else
            Dim I1 As Integer
            If ListBox2.Items.Count > 0 Then
                For I1 = 0 To ListBox2.Items.Count - 1
                    ' Sets both counts to zero on every row without a lot, for each country in the
                    ' file. A stamp owned locally but absent from the export therefore ends with
                    ' zero copies, while rows of other countries keep their counts.
                    CmdPays.CommandText = "UPDATE Timbres SET NbTbrTotal = 0, NbOblitere = 0 WHERE (Pays = " + GetStringSQL(ListBox2.Items(I1)) + ") AND (Lot IS NULL)"
                    CmdPays.ExecuteNonQuery()
                Next
            End If

            'On supprime les timbres en Mancoliste et Dispoliste des pays concernés
            Dim I2 As Integer, PaysListe As String
            For I2 = 0 To ListBox2.Items.Count - 1
                PaysListe = ListBox2.Items(I2)
                If Not Liste_Pays.Items.IndexOf(PaysListe) = -1 Then
                    ' Lot LIKE '%OLISTE' matches the MANCOLISTE and DISPOLISTE lots written by the
                    ' inserts below. Only countries present in Liste_Pays are cleared, so a rerun
                    ' replaces their list rows instead of adding to them.
                    CmdPays.CommandText = "DELETE FROM Timbres WHERE (Lot LIKE '%OLISTE') AND (Pays = " + GetStringSQL(PaysListe) + ")"
                    CmdPays.ExecuteNonQuery()
                End If
            Next

            'Comptage et vérification des données
            Dim lin As Object = 0, L1 As Object = 0, L3 As Object = 0, L2 As Object = 0, Imp2 As Object = 0, Imp3 As Object = 0
            ' lin counts updated rows, L2 records with any positive quantity, L1 and L3 inserted
            ' want-list and for-sale rows, Imp2 inserted rows outside "P" catalogues, and Imp3
            ' inserted rows with year 9999. Champ_Liste names the 25 columns read by position into
            ' Champ(0 … 24). Champ_Liste2 names the 20 insert columns, and every VALUES list below
            ' must follow its order exactly.
            Dim Champ_Liste As Object = "Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3"
            Dim Champ_Liste2 As Object = "Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero3, Lot, Utilisateur1, Valeur, Observation"
            ' A template of 25 "NULL" literals, copied into Champ before a found row is read.
            Dim Champ_Vide(24) As String
            Dim CH As Integer
            For CH = 0 To 24 : Champ_Vide(CH) = "NULL" : Next
            ProgressBar_Android.Minimum = 0 : ProgressBar_Android.Maximum = NbTimbre
            Label_ExportMC.Visible = True
            ' Only the NbTimbre accepted records are visited, skipping the spare last slot.
            ' Progress and the cancel check run on every 10th record (I = 1, 11, 21, …).
            ' Cancelling skips the remaining records but still runs the reopen and report steps
            ' below.
            For I = 0 To NbTimbre - 1

                If I Mod 10 = 1 Then
                    CancelPressed = False : ProgressBar_Android.Value = I : Application.DoEvents()
                    Label_ExportMC.Text = vbCrLf & "Import de la référence " & I + 1 & " sur " & NbTimbre & vbCrLf &
                                          Pays(I) & " / " & Annee(I) & vbCrLf & "(Touche « Échap » pour arrêter)"
                    Dim TTemp As TimeSpan = Date.Now.Subtract(T1)
                    Label_Compteur_Android.Text = "Import depuis " & Int(TTemp.TotalMinutes) & " mn " & Int(TTemp.TotalSeconds) - 60 * Int(TTemp.TotalMinutes) & " sec"
                    Onglets.SelectedIndex = 7
                    If CancelPressed Then
                        Reponse = MsgBox("Interrompre l'export vers MC Timbres ?", vbQuestion + vbYesNo, "Export PHILA-Collector vers MC Timbres") : If Reponse = vbYes Then Exit For
                    End If
                End If

                'VERIFICATION D'EXISTENCE DU TIMBRE EN COLLECTION
                Dim TimbreExistant As Boolean : TimbreExistant = False
                ' A record matches a row without a lot that has the same country and number and
                ' whose year is either the record's year or 9999. Since Val turns "9999" into
                ' 9999, a record without a valid year matches only 9999 rows.
                Dim ObjectQuery As Object = "(Pays = " + GetStringSQL(Pays(I)) + ") AND ((Annee = " + GetDoubleSQL(Val(Annee(I))) + ") OR (Annee = 9999)) AND (Numero = " + GetStringSQL(Numero(I)) + ") AND (Lot IS NULL)"
                CmdPays.CommandText = "SELECT " + Champ_Liste + " FROM Timbres WHERE " + ObjectQuery
                Dim TimbreReader As OleDbDataReader : TimbreReader = CmdPays.ExecuteReader
                ' Only the first matching row is copied into Champ. The UPDATE below reuses the
                ' same condition, so it changes every matching row.
                If TimbreReader.HasRows Then
                    TimbreReader.Read()
                    Array.Copy(Champ_Vide, Champ, 24)
                    Dim C As Integer
                    For C = 0 To 24 : Champ(C) = GetStringSQL(TimbreReader.GetValue(C).ToString()) : Next
                    ' Drops the first and last character of the year text built by GetStringSQL,
                    ' so a value wrapped as '1985' becomes 1985.
                    Champ(2) = Champ(2).Substring(1, Champ(2).Length - 2)
                    TimbreExistant = True : TimbreReader.Close()
                End If : TimbreReader.Close()

                'Variables de vérification de valeurs ou de présence d'un timbre : Collection > 0 ; Collectionneur > 0 ; Mancoliste > 0 ; Dispoliste > 0 ; Existe en BDD; N'Existe pas en BDD
                Dim X_Total As Integer = CInt(X_Collection(I)) + CInt(X_Collectionneur(I))
                ' Each quantity is the sum of its two counts, while the second count alone goes to
                ' NbOblitere. With collection counts of 3 and 2, NbTbrTotal becomes 5 and
                ' NbOblitere 2.
                Dim M_Total As Integer = CInt(X_MancoTimbre(I)) + CInt(X_MancoEcart(I))
                Dim D_Total As Integer = CInt(X_DispoTimbre(I)) + CInt(X_DispoEcart(I))

                ' A record with all six quantities at zero is neither written nor counted in L2. A
                ' record with only want-list or for-sale quantities can still update or insert a
                ' collection row, with 0 copies.
                If X_Total + M_Total + D_Total > 0 Then
                    If TimbreExistant Then
                        'Timbre existant en Collection/Collectionneur en BDD : Mise à jour de la ligne de ce timbre en base (sans DELETE puis INSERT)
                        Champ(3) = GetStringSQL(Description(I))
                        ' PARAM_01 goes to ValeurCouleur, OBJECT_DESC to Description, the
                        ' collection price to Valeur and the colour to Impression. The key columns
                        ' Numero and Annee are not rewritten.
                        Champ(4) = GetStringSQL(ValeurLibre(I))
                        Champ(5) = GetDoubleSQL(CoteNeuf(I))
                        Champ(6) = GetDoubleSQL(CoteOblitere(I))
                        Champ(7) = GetDoubleSQL(CStr(X_Total))
                        Champ(8) = GetDoubleSQL(X_Collectionneur(I))
                        Champ(9) = GetStringSQL(Pays(I))
                        Champ(10) = GetStringSQL(DateEmission(I))
                        Champ(11) = GetStringSQL(DateVente(I))
                        Champ(12) = GetDoubleSQL(Tirage(I))
                        Champ(13) = GetStringSQL(Couleur(I))
                        Champ(14) = GetStringSQL(Graveur(I))
                        Champ(15) = GetStringSQL(Dentelure(I))
                        Champ(16) = GetStringSQL(Utilisateur1(I))
                        Champ(17) = GetDoubleSQL(PrixCollection(I))
                        Champ(18) = GetStringSQL(ObservationCollection(I))
                        CmdPays.CommandText = ("UPDATE Timbres SET NbTbrTotal = " & Champ(7) & ", NbOblitere = " & Champ(8) & ", ValeurCouleur = " & Champ(3) & ", Description = " & Champ(4) & ", CoteNeuf = " & Champ(5) & ", CoteOblitere = " & Champ(6) & ", Pays = " & Champ(9) &
                                             ", DateEmission = " & Champ(10) & ", DateRetrait = " & Champ(11) & ", Tirage = " & Champ(12) & ", Impression = " & Champ(13) & ", Graveur = " & Champ(14) & ", Dentelure = " & Champ(15) & ", Utilisateur1 = " & Champ(16) & ", Valeur = " & Champ(17) & ", Observation = " & Champ(18) & " WHERE ") + ObjectQuery
                        CmdPays.ExecuteNonQuery()
                        TimbreReader.Close()
                        ' lin counts updated rows and feeds the imported total in the final
                        ' report.
                        lin = lin + 1
                    Else
                        'Création d'un timbre inexistant en BDD
                        'Clause de mise en impression de chaque timbre dans un catalogue (partiel) personnel
                        Dim I_Coll As Boolean = False
                        ' The three tests exclude each other. The first needs CatalogPerso "P",
                        ' while the other two need it empty and differ on ObjectPerso, so each
                        ' inserted row is counted once, in Imp1 or Imp2. A record from a country
                        ' in ListBox1 that is not from a "P" catalogue is not inserted, and it
                        ' shows up in the not-imported count of the report.
                        If CatalogPerso(I) = "P" Then I_Coll = True : Imp1 = Imp1 + 1 'Tous les timbres en Collection dont le catalogue créateur est de type P.
                        If ListBox1.Items.IndexOf(Pays(I)) = -1 And ObjectPerso(I) = "P" And CatalogPerso(I) = "" Then I_Coll = True : Imp2 = Imp2 + 1 'Tous les timbres issus d'un objet créé sans catalogue et sans sous-catalogue.
                        If ListBox1.Items.IndexOf(Pays(I)) = -1 And ObjectPerso(I) = "" And SublevelPerso(I) = "" And CatalogPerso(I) = "" Then I_Coll = True : Imp2 = Imp2 + 1 'Timbres issus d'un objet non personnel, d'un sous-catalogue non personnel
                        If I_Coll Then
                            Champ(1) = GetStringSQL(Numero(I))
                            If Annee(I) = "9999" Then Imp3 = Imp3 + 1
                            Champ(2) = GetDoubleSQL(Annee(I))
                            Champ(3) = GetStringSQL(Description(I))
                            Champ(4) = GetStringSQL(ValeurLibre(I))
                            Champ(5) = GetDoubleSQL(CoteNeuf(I))
                            Champ(6) = GetDoubleSQL(CoteOblitere(I))
                            Champ(7) = GetDoubleSQL(CStr(X_Total))
                            Champ(8) = GetDoubleSQL(X_Collectionneur(I))
                            Champ(9) = GetStringSQL(Pays(I))
                            Champ(10) = GetStringSQL(DateEmission(I))
                            Champ(11) = GetStringSQL(DateVente(I))
                            Champ(12) = GetDoubleSQL(Tirage(I))
                            Champ(13) = GetStringSQL(Couleur(I))
                            Champ(14) = GetStringSQL(Graveur(I))
                            Champ(15) = GetStringSQL(Dentelure(I))
                            Champ(16) = GetStringSQL(Utilisateur1(I))
                            Champ(17) = GetDoubleSQL(PrixCollection(I))
                            Champ(18) = GetStringSQL(ObservationCollection(I))

                            ' Numero3 and Lot are written as NULL, so the new row is a plain
                            ' collection row that the Lot IS NULL lookup above will find on the
                            ' next import.
                            CmdPays.CommandText = "INSERT INTO Timbres (" + Champ_Liste2 + ") VALUES (" + Champ(1) + ", " + Champ(2) + ", " + Champ(3) + ", " + Champ(4) + ", " + Champ(5) + ", " + Champ(6) + ", " + Champ(7) + ", " + Champ(8) +
                                                  ", " + Champ(9) + ", " + Champ(10) + ", " + Champ(11) + ", " + Champ(12) + ", " + Champ(13) + ", " + Champ(14) + ", " + Champ(15) + ", NULL, NULL, " + Champ(16) + "," + Champ(17) + "," + Champ(18) + ")"
                            CmdPays.ExecuteNonQuery() : TimbreReader.Close()
                        End If
                        TimbreReader.Close()
                    End If
                    ' L2 counts each record with a positive quantity, whether it was updated,
                    ' inserted or skipped. L2 minus the updated and inserted counts is therefore
                    ' the number of skipped records.
                    L2 = L2 + 1
                End If

                'Ajout du timbre dans la Mancoliste
                X_Total = CInt(X_MancoTimbre(I)) + CInt(X_MancoEcart(I))
                ' X_Total is reused for the want-list quantity, and the second count again goes to
                ' NbOblitere.
                If X_Total > 0 Then
                    'INSERTION DES TIMBRES EN MANCOLISTE
                    If ListBox1.Items.IndexOf(Pays(I)) = -1 Then
                        ' Want-list rows are written only for countries outside ListBox1:
                        ' installed countries, "P" catalogues and the two list names. They are
                        ' inserted without an existence check, after the deletion step above has
                        ' cleared the list rows of installed countries.
                        Champ(3) = GetStringSQL(Description(I))
                        Champ(4) = GetStringSQL(ValeurLibre(I))
                        Champ(5) = GetDoubleSQL(CoteNeuf(I))
                        Champ(6) = GetDoubleSQL(CoteOblitere(I))
                        Champ(7) = GetDoubleSQL(CStr(X_Total))
                        Champ(8) = GetDoubleSQL(X_MancoEcart(I))
                        Champ(9) = GetStringSQL(Pays(I))
                        Champ(10) = GetStringSQL(DateEmission(I))
                        Champ(11) = GetStringSQL(DateVente(I))
                        Champ(12) = GetDoubleSQL(Tirage(I))
                        Champ(13) = GetStringSQL(Couleur(I))
                        Champ(14) = GetStringSQL(Graveur(I))
                        Champ(15) = GetStringSQL(Dentelure(I))
                        Champ(16) = GetStringSQL(Utilisateur1(I))
                        Champ(17) = GetDoubleSQL(PrixMancoliste(I))
                        Champ(18) = GetStringSQL(ObservationMancoliste(I))
                        ' Lot 'MANCOLISTE' marks the row as a want-list entry. The year is written
                        ' as a bare number through Val, so "9999" stays 9999, and Valeur takes the
                        ' want-list price.
                        CmdPays.CommandText = "INSERT INTO Timbres (" + Champ_Liste2 + ") VALUES (" + GetStringSQL(Numero(I)) + ", " + CStr(Val(Annee(I))) + ", " + Champ(3) + ", " + Champ(4) + ", " + Champ(5) + ", " + Champ(6) + ", " + Champ(7) + ", " + Champ(8) +
                                              ", " + Champ(9) + ", " + Champ(10) + ", " + Champ(11) + ", " + Champ(12) + ", " + Champ(13) + ", " + Champ(14) + ", " + Champ(15) + ", NULL, 'MANCOLISTE', " + Champ(16) + "," + Champ(17) + "," + Champ(18) + ")"
                        CmdPays.ExecuteNonQuery()
                        L1 = L1 + 1
                    End If
                End If

                'CREATION DES ELEMENTS DE DISPONIBILITE DANS LA DISPOLISTE
                X_Total = CInt(X_DispoTimbre(I)) + CInt(X_DispoEcart(I))
                If X_Total > 0 Then
                    ' Follows the same rules as the want list, using the for-sale quantities,
                    ' price and note.
                    If ListBox1.Items.IndexOf(Pays(I)) = -1 Then
                        Champ(3) = GetStringSQL(Description(I))
                        Champ(4) = GetStringSQL(ValeurLibre(I))
                        Champ(5) = GetDoubleSQL(CoteNeuf(I))
                        Champ(6) = GetDoubleSQL(CoteOblitere(I))
                        Champ(7) = GetDoubleSQL(CStr(X_Total))
                        Champ(8) = GetDoubleSQL(X_DispoEcart(I))
                        Champ(9) = GetStringSQL(Pays(I))
                        Champ(10) = GetStringSQL(DateEmission(I))
                        Champ(11) = GetStringSQL(DateVente(I))
                        Champ(12) = GetDoubleSQL(Tirage(I))
                        Champ(13) = GetStringSQL(Couleur(I))
                        Champ(14) = GetStringSQL(Graveur(I))
                        Champ(15) = GetStringSQL(Dentelure(I))
                        Champ(16) = GetStringSQL(Utilisateur1(I))
                        Champ(17) = GetDoubleSQL(PrixDispoliste(I))
                        Champ(18) = GetStringSQL(ObservationDispoliste(I))
                        ' Lot 'DISPOLISTE' marks the row as for sale, and the second for-sale
                        ' count goes to NbOblitere.
                        CmdPays.CommandText = "INSERT INTO Timbres (" + Champ_Liste2 + ") VALUES (" + GetStringSQL(Numero(I)) + ", " + CStr(Val(Annee(I))) + ", " + Champ(3) + ", " + Champ(4) + ", " + Champ(5) + ", " + Champ(6) + ", " + Champ(7) + ", " + Champ(8) +
                                              ", " + Champ(9) + ", " + Champ(10) + ", " + Champ(11) + ", " + Champ(12) + ", " + Champ(13) + ", " + Champ(14) + ", " + Champ(15) + ", NULL, 'DISPOLISTE', " + Champ(16) + "," + Champ(17) + "," + Champ(18) + ")"
                        CmdPays.ExecuteNonQuery()
                        L3 = L3 + 1
                    End If
                End If
            Next
            Label_ExportMC.Visible = False : Label_Compteur_Android.Text = "Terminé"

            ' Replaces the shared BddTimbres with a new open connection to Timbres.mdb in the data
            ' directory, which the catalogue refresh at the end then uses.
            BddTimbres.Close()
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb") : BddTimbres.Open()

            ' The working XML is deleted after a completed or cancelled run, so the next import
            ' starts from a fresh download.
            If File.Exists(NomFichierZipOrigine$) Then File.Delete(NomFichierZipOrigine$)
            Dim NoteCat As Object = ""
            ' Notes are added in this order: "P" catalogues, installed countries, year 9999
            ' entries, rejected references, skipped references, then countries to download.
            ' Singular or plural wording is chosen by comparing each count with 1.
            If Imp1 > 1 Then NoteCat = vbLf & Imp1 & " timbres ont été créés dans un ou plusieurs catalogues personnels." & vbLf
            If Imp1 = 1 Then NoteCat = vbLf & Imp1 & " timbre a été créé dans un catalogue personnel." & vbLf
            If Imp2 = 1 Then NoteCat = NoteCat + (vbLf & Imp2 & " timbre a été créé dans un pays déjà téléchargé." & vbLf)
            If Imp2 > 1 Then NoteCat = NoteCat + (vbLf & Imp2 & " timbres ont été créés dans un ou plusieurs pays déjà téléchargés." & vbLf)

            If Imp3 = 1 Then NoteCat = NoteCat + (vbLf & Imp3 & " timbre dont l'année est NON conforme, a été archivé en 9999 dans son catalogue." & vbLf)
            If Imp3 > 1 Then NoteCat = NoteCat + (vbLf & Imp3 & " timbres dont les années sont NON conformes, ont été archivés dans leurs catalogues en 9999." & vbLf)
            If NbRejet = 1 Then NoteCat = NoteCat + (vbLf & NbRejet & " référence illisible ou incomplète du fichier MC Timbres est NON importée." & vbLf)
            If NbRejet > 1 Then NoteCat = NoteCat + (vbLf & NbRejet & " références illisibles ou incomplètes du fichier MC Timbres sont NON importées." & vbLf)

            ' The difference is minus the number of skipped records. With L2 = 10, lin = 5, Imp1 =
            ' 1 and Imp2 = 2, the sum is -2 and the message reports 2 stamps not imported; a
            ' result of -1 uses the singular line below.
            If lin + Imp2 + Imp1 - L2 < -1 Then NoteCat = NoteCat + (vbLf & L2 - lin - Imp2 - Imp1 & " timbres NON importés sont dans un ou plusieurs catalogues à télécharger dans PHILA-Collector." & vbLf)
            If lin + Imp2 + Imp1 - L2 = -1 Then NoteCat = NoteCat + (vbLf & L2 - lin - Imp2 - Imp1 & " timbre NON importé est dans un catalogue à télécharger dans PHILA-Collector." & vbLf)

            ' Lists every country collected in ListBox1, one per line, so the user can install
            ' them before importing again.
            If ListBox1.Items.Count <> 0 Then
                If ListBox1.Items.Count = 1 Then NoteCat = NoteCat + (vbLf & "Avant le prochain import MC Timbres dans PHILA-Collector, téléchargez le pays :" & vbLf)
                If ListBox1.Items.Count > 1 Then NoteCat = NoteCat + (vbLf & "Avant le prochain import MC Timbres dans PHILA-Collector, téléchargez les pays :" & vbLf)
                For I = 0 To ListBox1.Items.Count - 1 : NoteCat = NoteCat + (ListBox1.Items(I) + ControlChars.Lf) : Next
            End If

            ' Both lists are cleared here so the next run starts with empty sets.
            ProgressBar_Android.Value = 0 : ListBox1.Items.Clear() : ListBox2.Items.Clear()
            ' The Collection figure is updated plus inserted rows, out of L2. After the message,
            ' Bouton is set to "Premier" before Maj_Catalogue and Sélection_Auto refresh the
            ' display.
            MsgBox(("Le transfert des timbres en Collection, Mancoliste et Dispoliste a été réalisé avec succès. " &
                   "Vous pouvez consulter vos timbres dans l'onglet Catalogues-Collection de PHILA-Collector." & vbCrLf _
                   & vbLf & "Nb de références importées dans la Collection : " & lin + Imp2 + Imp1 & " sur " & L2 _
                   & vbCrLf & "Nb de références importées dans la Mancoliste : " & L1 _
                   & vbCrLf & "Nb de références importées dans la Dispoliste : " & L3 & vbCrLf) + NoteCat, vbOKOnly + vbInformation, "Import MC Timbres => PHILA-Collector") : Bouton = "Premier" : Maj_Catalogue() : Sélection_Auto()
        End If

' Every cancel and the normal end arrive here. The cursor and the two controls disabled at the
' start are restored.
Timbres_Import_Annulé:
        Me.Cursor = Cursors.Default
        DataGridView_BddImages.Enabled = True
        TabPagePartager.Enabled = True

    End Sub

#End Region

End Class
