' Exports the stamp records of the Timbres table to an XML file, then uploads it over FTP as a
' ZIP. Collection rows (Lot empty), MANCOLISTE rows and DISPOLISTE rows are covered. The single
' click handler first gathers the distinct Pays/Annee/Numero keys, then runs three queries per key
' and writes one merged OBJECT element for each. When one country is chosen, personal recto/verso
' pictures are copied or shrunk into a temporary folder and zipped with the XML; otherwise only
' the XML is compressed. Controls are locked during the work and restored in the outer Finally,
' and the exported files are deleted once the status label reads "Terminé".
#Region " Déclarations "

Option Explicit On
Option Compare Binary
Option Infer Off

Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip

#End Region

Partial Public Class Collector
    Inherits Form

#Region " Fenêtre principale "

    ''' <summary>
    ''' Returns at once, with no control disabled, when IsInternetActif reports no connection. From
    ''' then on every path ends in the outer Finally, including the empty e-mail case, an early
    ''' Escape, the "nothing to export" case and any exception, and that Finally re-enables the grid
    ''' and the share tab. The inner Try around the StreamWriter only guarantees the XML handle is
    ''' released. It does not catch errors, so an exception still reaches the outer Finally and then
    ''' the caller.
    ''' </summary>
    Private Sub Bouton_EXP_ANDROID_Click(sender As Object, e As EventArgs) Handles Bouton_EXP_ANDROID.Click

        Dim Catalogue As String
        ' Starts False as a local and is set only in the reference loop, from
        ' ComboBox_Filtrer_Import_Bourse. It later chooses the picture test per reference, the
        ' photo query (Utilisateur3 LIKE '%P%') and the temporary folder name.
        Dim flagCatalogue As Boolean
        Dim Heure_En_Cours As DateTime
        Dim Duree_Du_Traitement As TimeSpan
        Dim Chaine_Min, Chaine_Sec As String
        Dim i As Integer
        ' Declared As Object but used as a counter. After the first query it holds the number of
        ' distinct keys read. It then serves as the progress maximum, the loop bound and part of
        ' the empty-export test.
        Dim j As Object
        ' Counts every picture file placed in the temporary folder, recto and verso alike. A value
        ' above zero makes the ZIP step walk the picture folders, and the value is shown in the
        ' confirmation message.
        Dim k As Integer
        ' Holds NbTbrTotal of the MANCOLISTE row for the current key, which is always above zero
        ' because the query requires it, or 0 when there is none. It is added to NbTbrLot_Collect
        ' to decide whether the DISPOLISTE branch must still write the descriptive tags.
        Dim Aucune_Mancoliste As Integer
        ' Set to 1 when the current key has a DISPOLISTE row and to 0 otherwise. After the loop it
        ' reflects only the last key processed.
        Dim Aucune_Dispoliste As Integer
        Dim EMAIL_sauve_windows As Object
        Dim Chemin_Fichier_export As Object
        Dim requete_sql As Object
        Dim requete_comptage As String
        Dim Index_Pays As Integer
        Dim Catalogue_sauve_windows As Object
        ' NbTbrTotal of the collection row (Lot IS NULL) for the current key, or 0. A non-zero
        ' value tells the two later branches that CATALOG_NAME, OBJECT_DESC and the PARAM tags are
        ' already written for this OBJECT.
        Dim NbTbrLot_Collect As Integer
        ' These Val_ strings are reused by all three branches. Each one is overwritten before it
        ' is written, so no value carries over from a previous key.
        Dim Val_Pays, Val_Annee, Val_Numero, T1, T2, Val_Description, Val_ValeurCouleur, Val_CoteNeuf As String
        Dim Val_CoteOblitere, Val_DateEmission, Val_DateRetrait, Val_Tirage, Val_Impression, Val_Graveur, Val_Dentelure, Val_Utilisateur As String
        Dim Note_coll, Prix_collectionneur, Valeur_A_Acheter_T1, Valeur_A_Acheter_T2, Note_A_Acheter, Prix_a_acheter As String
        Dim Valeur_A_Vendre_T1, Valeur_A_Vendre_T2, Note_A_Vendre, Prix_A_Vendre As String
        Dim Val_Img_Nom_Fichier, Val_Img_Nom_Fichier_2, Val_Img_Perso, Val_Img_Perso_2 As String
        ' Rebuilt per reference for the picture tags and again per photo row in the ZIP step. Both
        ' variables follow the pattern Dossier_Appli\Photos\<pays>\N<numero>.jpg and the same name
        ' ending in -D.jpg.
        Dim Chemin_nIMG, Chemin_dIMG As String

        'Test de la connexion Internet
        If Not IsInternetActif() Then
            ' Leaving here happens before the Try, so nothing is locked and the Finally that
            ' resets the UI does not run.
            Exit Sub
        End If

        'Verrouillage de la datagrid et des boutons de partage
        DataGridView_BddImages.Enabled = False
        TabPagePartager.Enabled = False

        'Vérification de l'adresse E_mail
        EMAIL_sauve_windows = TextBoxAndroidMail.Text
        Try
        ' Only the exact empty string is refused. Any other text, including spaces, goes to Case
        ' Else.
        Select Case EMAIL_sauve_windows
            Case ""
                MsgBox("Votre E-mail d'identification MC Timbres sous Android est invalide." _
                  & " Veuillez renseigner votre identifiant MC Timbres" _
                  & " ou l'adresse E-mail du compte Google de votre appareil mobile.",
                    vbExclamation, "Export PHILA-Collector => MC Timbres")
                ' After focusing the box the Select ends and the outer Finally still runs, so the
                ' controls disabled above are enabled again.
                TextBoxAndroidMail.Focus()
            Case Else
                Me.Cursor = Cursors.WaitCursor
                'Test présence de Collection, Mancoliste ou Dispoliste (Si aucune fiche législation n'existe)
                If Liste_Pays.Items.Count = 0 And Is_Manco_Or_Dispo_InBdd() = False Then     'Aucune Dispoliste
                    MsgBox("Aucune Collection, Mancoliste ou Dispoliste n'est présente." & vbCrLf _
                           & "L'export en cours doit être abandonné.", vbExclamation + vbOKOnly, "Export PHILA-Collector => MC Timbres")
                Else
                    'Destruction du fichier XML s'il existe
                    Chemin_Fichier_export = Dossier_Appli + "\Archives\export_phila-collector_" + EMAIL_sauve_windows + ".xml"

                    ' Removing both files matters because the writer below opens in append mode. A
                    ' file left by an earlier export would otherwise come before the new
                    ' declaration and make the document invalid.
                    If File.Exists(CStr(Chemin_Fichier_export)) = True Then
                        File.Delete(CStr(Chemin_Fichier_export))
                    End If
                    'Destruction du fichier ZIP s'il existe
                    If File.Exists(Chemin_Fichier_export.ToString.Replace(".xml", ".zip")) = True Then
                        File.Delete(Chemin_Fichier_export.ToString.Replace(".xml", ".zip"))
                    End If

                    'Création du fichier XML
                    Dim Fichier_Xml As StreamWriter = New StreamWriter(CStr(Chemin_Fichier_export), True, Encoding.UTF8)
                    Try
                    ' The header is written before any query, so even an export with no references
                    ' produces a complete OBJECTS document once the closing tag is written after
                    ' the loop.
                    Fichier_Xml.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                    Fichier_Xml.WriteLine("<OBJECTS>")
                    Fichier_Xml.WriteLine("<VERSIONXML><![CDATA[1.0]]></VERSIONXML>")
                    Fichier_Xml.WriteLine("<VERSIONPHILA><![CDATA[" + VersionLogiciel + "]]></VERSIONPHILA>")
                    ' An empty sPremium writes EMAIL and PSEUDO as empty CDATA sections. Any other
                    ' value writes the e-mail text and TextBox_Utilisateur.Text unchanged inside
                    ' CDATA.
                    If sPremium = "" Then       'Version Gratuite
                        Fichier_Xml.WriteLine("<EMAIL><![CDATA[]]></EMAIL>")
                        Fichier_Xml.WriteLine("<PSEUDO><![CDATA[]]></PSEUDO>")
                    Else                        'Version Premium
                        Fichier_Xml.WriteLine("<EMAIL><![CDATA[" + EMAIL_sauve_windows + "]]></EMAIL>")
                        Fichier_Xml.WriteLine("<PSEUDO><![CDATA[" & TextBox_Utilisateur.Text & "]]></PSEUDO>")
                    End If

                    'Barre de progression Export Catalogue
                    Me.Cursor = Cursors.WaitCursor
                    'Comptage des enregistrements à traiter
                    Dim Cmd_TIMBRES As OleDbCommand = BddTimbres.CreateCommand()
                    ' DISTINCT merges the collection, MANCOLISTE and DISPOLISTE rows of the same
                    ' stamp into one key. The per-key queries in the loop then pick the three
                    ' kinds of row apart again.
                    requete_sql = "SELECT DISTINCT Pays, Annee, Numero FROM Timbres "
                    ' SelectedIndex above 0 means one country is filtered. Index 0, and -1 when
                    ' nothing is selected, both fall to Case Else and export every country.
                    Index_Pays = ComboBox_Filtrer_Exporter_MC.SelectedIndex
                    Select Case Index_Pays
                        Case Is > 0      'Un Pays est sélectionné
                            ' RequeteSQL is not a local of this method; it is assigned and
                            ' executed right away each time. LIKE '%OLISTE' keeps rows whose Lot
                            ' ends with that text, so both list kinds are included, next to rows
                            ' with no Lot.
                            RequeteSQL = requete_sql + "WHERE (Pays = " + GetStringSQL(ComboBox_Filtrer_Exporter_MC.Text) + ") AND (NbTbrTotal > 0) AND ((Lot IS NULL) OR (Lot LIKE'%OLISTE')) ORDER BY Pays, Annee, Numero"
                        Case Else                           'Tous les Pays
                            RequeteSQL = requete_sql + "WHERE (NbTbrTotal > 0) AND ((Lot IS NULL) OR (Lot LIKE '%OLISTE')) ORDER BY Pays, Annee, Numero"
                    End Select

                    ' Rows come ordered by Pays, Annee and Numero, so the XML objects and the
                    ' progress label follow that order.
                    Cmd_TIMBRES.CommandText = RequeteSQL
                    Dim Data_Reader_TIMBRES As OleDbDataReader = Cmd_TIMBRES.ExecuteReader
                    ' The keys are stored in the second dimension because ReDim Preserve can only
                    ' grow the last one. After each row one empty column is added. For example,
                    ' two rows leave j = 2 and columns 0 and 1 filled, with column 2 empty and
                    ' never read.
                    Dim Tableau_Catalogue(,) As String = New String(2, 0) {}

                    j = 0
                    'Chargement du tableau des objets à traiter
                    While Data_Reader_TIMBRES.Read
                        Tableau_Catalogue(0, j) = Data_Reader_TIMBRES.GetValue(0) 'Catalogue ou pays
                        Tableau_Catalogue(1, j) = Data_Reader_TIMBRES.GetValue(1) 'Année
                        Tableau_Catalogue(2, j) = Data_Reader_TIMBRES.GetValue(2) 'N° d'objet
                        j += 1
                        ReDim Preserve Tableau_Catalogue(2, j)
                    End While
                    ' Closed before the loop so that the per-key queries can reuse the same
                    ' command and connection.
                    Data_Reader_TIMBRES.Close()

                    'Export du catalogue
                    ProgressBar_Android.Maximum = j
                    ProgressBar_Android.Minimum = 0
                    ProgressBar_Android.Refresh()

                    Label_ExportMC.Visible = True
                    Heure_En_Cours = Date.Now
                    Catalogue_sauve_windows = ""

                    ' Each pass writes exactly one OBJECT element, even when none of the three
                    ' queries finds a row. That can happen because the per-key queries are
                    ' stricter than the key query (for example Lot IS NULL rather than a LIKE).
                    For i = 0 To j - 1
                        Dim Photos_Propre As String
                        Dim j_catalogue As Integer
                        Dim Numero_Catalogue, Numero_Catalogue_avec_Val As String
                        Dim TableauCatalogue() As String
                        Dim NV As Object

                        ' The UI is refreshed only when i Mod 7 = 1, that is for i = 1, 8, 15 and
                        ' so on, so the first reference never updates the label. Escape is only
                        ' noticed at these points.
                        If i Mod 7 = 1 Then
                            Label_ExportMC.Text = vbCrLf & "Traitement de la référence " & CStr(i + 1) _
                            & " sur " & j & vbCrLf & Tableau_Catalogue(0, i) & " / " _
                            & Tableau_Catalogue(1, i) & vbCrLf & "(Touche « Échap » pour arrêter)"
                            ProgressBar_Android.Value = i
                            ' CancelPressed is cleared just before DoEvents, so only an Escape
                            ' handled during this DoEvents call counts as a cancel request.
                            CancelPressed = False
                            Duree_Du_Traitement = Date.Now.Subtract(Heure_En_Cours)
                            ' Whole minutes and the remaining seconds are both derived from the
                            ' same TimeSpan. For example, 125 elapsed seconds give TotalMinutes
                            ' 2.08, so Int gives 2, and 125 - 120 = 5, shown as "2 mn 5 sec".
                            Chaine_Min = CStr(Int(Duree_Du_Traitement.TotalMinutes))
                            Chaine_Sec = CStr(Int(Duree_Du_Traitement.TotalSeconds) - (60 * Int(Duree_Du_Traitement.TotalMinutes)))
                            Label_Compteur_Android.Text = "En cours depuis " & Chaine_Min & " mn " & Chaine_Sec & " sec"
                            ' Forces the tab that holds the progress controls into view on every
                            ' refresh.
                            Onglets.SelectedIndex = 7
                            Application.DoEvents()

                            'Arrêt par la touche Echap
                            If CancelPressed Then
                                Dim Msg As Object = MsgBox("Interrompre la préparation des données à exporter vers MC Timbres ?",
                                             vbQuestion + vbYesNo, "Export PHILA-Collector vers MC Timbres")
                                ' Exit For leaves the loop with the objects written so far. The
                                ' method then closes the file and carries on to the upload steps
                                ' with that partial XML, because j still holds the full key count.
                                If Msg = vbYes Then Exit For
                            End If
                        End If
                        ' Cleared per reference so the picture test cannot reuse the Utilisateur3
                        ' value of the previous key.
                        Photos_Propre = ""
                        Catalogue = Tableau_Catalogue(0, i)

                        ' The position found in ComboBox_Filtrer_Import_Bourse is used as an index
                        ' into ListBox_Catalogues. Both lists must therefore hold matching entries
                        ' in the same order, otherwise the wrong name is taken or the index is out
                        ' of range.
                        j_catalogue = ComboBox_Filtrer_Import_Bourse.Items.IndexOf(Catalogue)

                        If j_catalogue <> -1 Then
                            Catalogue_sauve_windows = ListBox_Catalogues.Items.Item(j_catalogue)
                            ' flagCatalogue is never reset to False in this method. Once one
                            ' reference matches, every following reference and the ZIP steps below
                            ' take the catalogue branch.
                            flagCatalogue = True
                        Else
                            Catalogue_sauve_windows = Catalogue
                        End If

                        ' The key is built as "<catalogue>/<annee>/<numero>", lower-cased and
                        ' passed through Replace_all_characters, then split back on "/". Before
                        ' that call, "France", 1950 and "850" give "france/1950/850", and
                        ' CreerXmlObject then receives "france", "france_1950" and
                        ' "france_1950_850". Only the first three split parts are used.
                        Numero_Catalogue = (Catalogue_sauve_windows & "/" _
                                        & Tableau_Catalogue(1, i))
                        Numero_Catalogue_avec_Val = Numero_Catalogue & "/" & Tableau_Catalogue(2, i)
                        Numero_Catalogue_avec_Val = Replace_all_characters(Numero_Catalogue_avec_Val.ToLower)

                        TableauCatalogue = Split(Numero_Catalogue_avec_Val, "/")
                        NV = CreerXmlObject(TableauCatalogue(0), TableauCatalogue(0) & "_" & TableauCatalogue(1),
                                             TableauCatalogue(0) & "_" & TableauCatalogue(1) & "_" & TableauCatalogue(2))

                        ' NV is written right after the OBJECT opening tag, ahead of every field
                        ' tag for this reference.
                        Fichier_Xml.WriteLine("<OBJECT>")
                        Fichier_Xml.WriteLine(NV)
                        '------ MAIN = Coll

                        requete_sql = "Select NbTbrTotal, NbOblitere, Pays, Annee, Numero, Description, ValeurCouleur, CoteNeuf," _
                            & " CoteOblitere, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Utilisateur1, Observation," _
                            & " Valeur, Utilisateur3 FROM Timbres "
                        ' Annee is concatenated without quotes, so the year read into
                        ' Tableau_Catalogue above must be numeric. Pays and Numero go through GetStringSQL.
                        RequeteSQL = requete_sql + "WHERE (Pays = " + GetStringSQL(Tableau_Catalogue(0, i)) _
                            + ") And (Annee = " + Tableau_Catalogue(1, i) _
                            + ") And (Numero = " + GetStringSQL(Tableau_Catalogue(2, i)) _
                            + ") And (NbTbrTotal > 0) And (Lot Is NULL)"

                        ' Read is called once, so when several rows match the same key only the
                        ' first one is exported.
                        Cmd_TIMBRES.CommandText = RequeteSQL
                        Data_Reader_TIMBRES = Cmd_TIMBRES.ExecuteReader
                        Data_Reader_TIMBRES.Read()

                        If Data_Reader_TIMBRES.HasRows Then
                            ' The query requires NbTbrTotal > 0, so this is positive whenever a
                            ' collection row exists. The later branches rely on that to tell "row
                            ' found" from "no row".
                            NbTbrLot_Collect = CInt(Data_Reader_TIMBRES.GetValue(0))
                            ' Photos_Propre keeps the Utilisateur3 of the last of the three
                            ' queries that found a row. For the "P" picture test below, a sale-list row
                            ' overrides a want-list row, which overrides the collection row.
                            Photos_Propre = Data_Reader_TIMBRES.GetValue(18).ToString
                            'Création du noeud collection ou pas ====> Utilisation de l'exposition pour les officielles et les mancolistes
                            Val_Pays = CreerXmlTag("CATALOG_NAME", CStr(Data_Reader_TIMBRES.GetValue(2)))      'Pays
                            Val_Annee = CreerXmlTag("SUBLEVEL_NAME", CStr(Data_Reader_TIMBRES.GetValue(3)))    'Année
                            Val_Numero = CreerXmlTag("OBJECT_NAME", CStr(Data_Reader_TIMBRES.GetValue(4)))     'Numéro d'objet
                            ' T1 is NbTbrTotal minus NbOblitere and T2 is NbOblitere. For example,
                            ' a total of 5 with 2 used stamps gives COLLECTION_T1 = 3 and
                            ' COLLECTION_T2 = 2. The subtraction works on the Object values
                            ' through late binding.
                            T1 = CreerXmlTag("COLLECTION_T1", CStr(Data_Reader_TIMBRES.GetValue(0) - Data_Reader_TIMBRES.GetValue(1)))     '    Exposition (Quantité Collectée - Quantité collectée Oblitérée)
                            T2 = CreerXmlTag("COLLECTION_T2", CStr(Data_Reader_TIMBRES.GetValue(1)))           '    Exposition oblitérée (Quantité collectée Oblitérée)
                            Val_Description = CreerXmlTag("OBJECT_DESC", Data_Reader_TIMBRES.GetValue(5).ToString)
                            Val_ValeurCouleur = CreerXmlTag("PARAM_01", Data_Reader_TIMBRES.GetValue(6).ToString)                  'ValeurCouleur
                            Val_CoteNeuf = CreerXmlTag("PARAM_02", Data_Reader_TIMBRES.GetValue(7).ToString)      'CoteNeuf
                            Val_CoteOblitere = CreerXmlTag("PARAM_03", Data_Reader_TIMBRES.GetValue(8).ToString)  'CoteOblitere
                            ' A value that IsDate cannot parse, including an empty or NULL column
                            ' turned into "", produces an empty PARAM_04 tag instead of a
                            ' conversion error. The same rule applies to DateRetrait just below.
                            If IsDate(Data_Reader_TIMBRES.GetValue(9).ToString) Then
                                Val_DateEmission = CreerXmlTag("PARAM_04", CDate(Data_Reader_TIMBRES.GetValue(9).ToString))        'DateEmission
                            Else
                                Val_DateEmission = CreerXmlTag("PARAM_04", "")
                            End If
                            If IsDate(Data_Reader_TIMBRES.GetValue(10).ToString) Then
                                Val_DateRetrait = CreerXmlTag("PARAM_05", CDate(Data_Reader_TIMBRES.GetValue(10).ToString))        'DateRetrait
                            Else
                                Val_DateRetrait = CreerXmlTag("PARAM_05", "")
                            End If
                            Val_Tirage = CreerXmlTag("PARAM_06", Data_Reader_TIMBRES.GetValue(11).ToString)                        'Tirage
                            Val_Impression = CreerXmlTag("PARAM_07", Data_Reader_TIMBRES.GetValue(12).ToString)                    'Impression
                            Val_Graveur = CreerXmlTag("PARAM_08", Data_Reader_TIMBRES.GetValue(13).ToString)                       'Graveur
                            Val_Dentelure = CreerXmlTag("PARAM_09", Data_Reader_TIMBRES.GetValue(14).ToString)                     'Dentelure
                            Val_Utilisateur = CreerXmlTag("PARAM_10", Data_Reader_TIMBRES.GetValue(15).ToString)                   'Utilisateur1
                            Note_coll = CreerXmlTag("OBJECT_NOTE_COLLECTION", Data_Reader_TIMBRES.GetValue(16).ToString)           'Observation
                            Prix_collectionneur = CreerXmlTag("COLLECTION_PRICE", Data_Reader_TIMBRES.GetValue(17).ToString)       'Valeur

                            ' Writing order: the name tags, then the two quantities, then the
                            ' descriptive PARAM tags, then the note and the price. The other two
                            ' branches reuse the same descriptive tag order.
                            Fichier_Xml.WriteLine(Val_Pays)
                            Fichier_Xml.WriteLine(Val_Annee)
                            Fichier_Xml.WriteLine(Val_Numero)
                            Fichier_Xml.WriteLine(T1)
                            Fichier_Xml.WriteLine(T2)
                            Fichier_Xml.WriteLine(Val_Description)          'Description
                            Fichier_Xml.WriteLine(Val_ValeurCouleur)        'ValeurCouleur
                            Fichier_Xml.WriteLine(Val_CoteNeuf)             'CoteNeuf
                            Fichier_Xml.WriteLine(Val_CoteOblitere)         'CoteOblitere
                            Fichier_Xml.WriteLine(Val_DateEmission)         'DateEmission
                            Fichier_Xml.WriteLine(Val_DateRetrait)          'DateRetrait
                            Fichier_Xml.WriteLine(Val_Tirage)               'Tirage
                            Fichier_Xml.WriteLine(Val_Impression)           'Impression
                            Fichier_Xml.WriteLine(Val_Graveur)              'Graveur
                            Fichier_Xml.WriteLine(Val_Dentelure)            'Dentelure
                            Fichier_Xml.WriteLine(Val_Utilisateur)          'Utilisateur1
                            Fichier_Xml.WriteLine(Note_coll)                'Observation
                            Fichier_Xml.WriteLine(Prix_collectionneur)      'Valeur
                        Else
                            ' Setting 0 here lets the MANCOLISTE branch know it must write the
                            ' descriptive tags itself.
                            NbTbrLot_Collect = 0
                        End If

                        ' The collection reader has to be closed before the next ExecuteReader on
                        ' the same command.
                        Data_Reader_TIMBRES.Close()
                        '------ I    ===>  MANCOLISTE sur version Android compatible : Pays - Année - Numéro
                        'Préparation à la transmission
                        requete_sql = "Select NbTbrTotal, NbOblitere, Pays, Annee, Numero, Description, ValeurCouleur, CoteNeuf," _
                            & " CoteOblitere, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Utilisateur1, Observation," _
                            & " Valeur, Utilisateur3 FROM Timbres "
                        ' Same column list as the collection query, but with the exact Lot =
                        ' 'MANCOLISTE' and the quantity test.
                        RequeteSQL = requete_sql + "WHERE (Pays = " + GetStringSQL(Tableau_Catalogue(0, i)) _
                            + ") And (Annee = " + Tableau_Catalogue(1, i) _
                            + ") And (Numero = " + GetStringSQL(Tableau_Catalogue(2, i)) + ") And (Lot = 'MANCOLISTE') AND (NbTbrTotal > 0)"

                        Cmd_TIMBRES.CommandText = RequeteSQL
                        Data_Reader_TIMBRES = Cmd_TIMBRES.ExecuteReader
                        Data_Reader_TIMBRES.Read()

                        If Data_Reader_TIMBRES.HasRows Then
                            ' Stores the positive NbTbrTotal of the MANCOLISTE row so the
                            ' DISPOLISTE branch can see that a row exists.
                            Aucune_Mancoliste = CInt(Data_Reader_TIMBRES.GetValue(0))
                            Photos_Propre = Data_Reader_TIMBRES.GetValue(18).ToString
                            'Acquisition a Acheter des données de la table Timbres
                            'Création du noeud à acheter ou pas
                            If NbTbrLot_Collect = 0 Then
                                Val_Pays = CreerXmlTag("CATALOG_NAME", CStr(Data_Reader_TIMBRES.GetValue(2)))         'Pays
                                Val_Annee = CreerXmlTag("SUBLEVEL_NAME", CStr(Data_Reader_TIMBRES.GetValue(3)))       'Année
                                Val_Numero = CreerXmlTag("OBJECT_NAME", CStr(Data_Reader_TIMBRES.GetValue(4)))        'Numéro d'objet
                                Val_Description = CreerXmlTag("OBJECT_DESC", Data_Reader_TIMBRES.GetValue(5).ToString)
                                Val_ValeurCouleur = CreerXmlTag("PARAM_01", Data_Reader_TIMBRES.GetValue(6).ToString)   'ValeurCouleur
                                Val_CoteNeuf = CreerXmlTag("PARAM_02", Data_Reader_TIMBRES.GetValue(7).ToString)           'CoteNeuf
                                Val_CoteOblitere = CreerXmlTag("PARAM_03", Data_Reader_TIMBRES.GetValue(8).ToString)       'CoteOblitere
                                If IsDate(Data_Reader_TIMBRES.GetValue(9).ToString) Then
                                    Val_DateEmission = CreerXmlTag("PARAM_04", CDate(Data_Reader_TIMBRES.GetValue(9).ToString))        'DateEmission
                                Else
                                    Val_DateEmission = CreerXmlTag("PARAM_04", "")
                                End If
                                If IsDate(Data_Reader_TIMBRES.GetValue(10).ToString) Then
                                    Val_DateRetrait = CreerXmlTag("PARAM_05", CDate(Data_Reader_TIMBRES.GetValue(10).ToString))        'DateRetrait
                                Else
                                    Val_DateRetrait = CreerXmlTag("PARAM_05", "")
                                End If
                                Val_Tirage = CreerXmlTag("PARAM_06", Data_Reader_TIMBRES.GetValue(11).ToString)            'Tirage
                                Val_Impression = CreerXmlTag("PARAM_07", Data_Reader_TIMBRES.GetValue(12).ToString)     'Impression
                                Val_Graveur = CreerXmlTag("PARAM_08", Data_Reader_TIMBRES.GetValue(13).ToString)        'Graveur
                                Val_Dentelure = CreerXmlTag("PARAM_09", Data_Reader_TIMBRES.GetValue(14).ToString)      'Dentelure
                                Val_Utilisateur = CreerXmlTag("PARAM_10", Data_Reader_TIMBRES.GetValue(15).ToString)    'Utilisateur1

                                Fichier_Xml.WriteLine(Val_Pays)                 'Pays
                                Fichier_Xml.WriteLine(Val_Annee)                'Année
                                Fichier_Xml.WriteLine(Val_Numero)               'Numéro
                                Fichier_Xml.WriteLine(Val_Description)          'Description
                                Fichier_Xml.WriteLine(Val_ValeurCouleur)        'ValeurCouleur
                                Fichier_Xml.WriteLine(Val_CoteNeuf)             'CoteNeuf
                                Fichier_Xml.WriteLine(Val_CoteOblitere)         'CoteOblitere
                                Fichier_Xml.WriteLine(Val_DateEmission)         'DateEmission
                                Fichier_Xml.WriteLine(Val_DateRetrait)          'DateRetrait
                                Fichier_Xml.WriteLine(Val_Tirage)               'Tirage
                                Fichier_Xml.WriteLine(Val_Impression)           'Impression
                                Fichier_Xml.WriteLine(Val_Graveur)              'Graveur
                                Fichier_Xml.WriteLine(Val_Dentelure)            'Dentelure
                                Fichier_Xml.WriteLine(Val_Utilisateur)          'Utilisateur1
                            End If

                            ' Written whenever a MANCOLISTE row exists, whether or not the
                            ' descriptive tags came from the collection row. Quantities use the
                            ' same split: T1 = total minus used, T2 = used.
                            Valeur_A_Acheter_T1 = CreerXmlTag("TO_BUY_T1", CStr(Data_Reader_TIMBRES.GetValue(0) - Data_Reader_TIMBRES.GetValue(1)))      'A acheter T1
                            Valeur_A_Acheter_T2 = CreerXmlTag("TO_BUY_T2", CStr(Data_Reader_TIMBRES.GetValue(1)))       'A acheter T2
                            Note_A_Acheter = CreerXmlTag("OBJECT_NOTE_TO_BUY", Data_Reader_TIMBRES.GetValue(16).ToString) 'Observation
                            Prix_a_acheter = CreerXmlTag("TO_BUY_PRICE", Data_Reader_TIMBRES.GetValue(17).ToString)   'Valeur

                            Fichier_Xml.WriteLine(Valeur_A_Acheter_T1)      'A acheter T1
                            Fichier_Xml.WriteLine(Valeur_A_Acheter_T2)      'A acheter T2
                            Fichier_Xml.WriteLine(Note_A_Acheter)           'Observation
                            Fichier_Xml.WriteLine(Prix_a_acheter)           'Valeur
                        Else
                            ' Reset per key so the sum tested in the DISPOLISTE branch never uses
                            ' an earlier key's quantity.
                            Aucune_Mancoliste = 0
                        End If

                        ' The MANCOLISTE reader is closed here; the DISPOLISTE reader opened next
                        ' stays open until the end of the picture step.
                        Data_Reader_TIMBRES.Close()

                        '------ II    ===>  DISPOLISTE sur version Android compatible : Pays - Année - Numéro
                        'Préparation à la transmission
                        requete_sql = "SELECT NbTbrTotal, NbOblitere, Pays, Annee, Numero, Description, ValeurCouleur, CoteNeuf," _
                            & " CoteOblitere, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Utilisateur1, Observation," _
                            & " Valeur, Utilisateur3 FROM Timbres "
                        ' Same columns again, restricted to Lot = 'DISPOLISTE' with a positive
                        ' quantity.
                        RequeteSQL = requete_sql + "WHERE (Pays = " + GetStringSQL(Tableau_Catalogue(0, i)) _
                            + ") AND (Annee = " + Tableau_Catalogue(1, i) _
                            + ") AND (Numero = " + GetStringSQL(Tableau_Catalogue(2, i)) + ") AND (Lot = 'DISPOLISTE') AND (NbTbrTotal > 0)"

                        Cmd_TIMBRES.CommandText = RequeteSQL
                        Data_Reader_TIMBRES = Cmd_TIMBRES.ExecuteReader
                        Data_Reader_TIMBRES.Read()

                        If Data_Reader_TIMBRES.HasRows Then
                            ' This overrides the Utilisateur3 value from the earlier branches, so
                            ' a DISPOLISTE row decides the "P" picture test whenever one exists.
                            Photos_Propre = Data_Reader_TIMBRES.GetValue(18).ToString

                            ' Each term is either 0 or a positive NbTbrTotal, so the sum is 0 only
                            ' when neither earlier query found a row. For example, collection 0
                            ' and MANCOLISTE 3 give 3, so the descriptive tags are skipped here.
                            If Aucune_Mancoliste + NbTbrLot_Collect = 0 Then
                                '------------------------------Création du noeud Dispoliste. Si aucune création de noeud à acheter : Mancoliste ou collection------
                                Val_Pays = CreerXmlTag("CATALOG_NAME", CStr(Data_Reader_TIMBRES.GetValue(2)))          'Pays
                                Val_Annee = CreerXmlTag("SUBLEVEL_NAME", CStr(Data_Reader_TIMBRES.GetValue(3)))        'Année
                                Val_Numero = CreerXmlTag("OBJECT_NAME", CStr(Data_Reader_TIMBRES.GetValue(4)))         'Numéro d'objet
                                Val_Description = CreerXmlTag("OBJECT_DESC", Data_Reader_TIMBRES.GetValue(5).ToString)
                                Val_ValeurCouleur = CreerXmlTag("PARAM_01", Data_Reader_TIMBRES.GetValue(6).ToString)   'ValeurCouleur
                                Val_CoteNeuf = CreerXmlTag("PARAM_02", Data_Reader_TIMBRES.GetValue(7).ToString)           'CoteNeuf
                                Val_CoteOblitere = CreerXmlTag("PARAM_03", Data_Reader_TIMBRES.GetValue(8).ToString)       'CoteOblitere
                                If IsDate(Data_Reader_TIMBRES.GetValue(9).ToString) Then
                                    Val_DateEmission = CreerXmlTag("PARAM_04", CDate(Data_Reader_TIMBRES.GetValue(9).ToString))        'DateEmission
                                Else
                                    Val_DateEmission = CreerXmlTag("PARAM_04", "")
                                End If
                                If IsDate(Data_Reader_TIMBRES.GetValue(10).ToString) Then
                                    Val_DateRetrait = CreerXmlTag("PARAM_05", CDate(Data_Reader_TIMBRES.GetValue(10).ToString))        'DateRetrait
                                Else
                                    Val_DateRetrait = CreerXmlTag("PARAM_05", "")
                                End If
                                Val_Tirage = CreerXmlTag("PARAM_06", Data_Reader_TIMBRES.GetValue(11).ToString)            'Tirage
                                Val_Impression = CreerXmlTag("PARAM_07", Data_Reader_TIMBRES.GetValue(12).ToString)     'Impression
                                Val_Graveur = CreerXmlTag("PARAM_08", Data_Reader_TIMBRES.GetValue(13).ToString)        'Graveur
                                Val_Dentelure = CreerXmlTag("PARAM_09", Data_Reader_TIMBRES.GetValue(14).ToString)      'Dentelure
                                Val_Utilisateur = CreerXmlTag("PARAM_10", Data_Reader_TIMBRES.GetValue(15).ToString)    'Utilisateur1

                                Fichier_Xml.WriteLine(Val_Pays)                    'Pays
                                Fichier_Xml.WriteLine(Val_Annee)                   'Année
                                Fichier_Xml.WriteLine(Val_Numero)                  'Numéro
                                Fichier_Xml.WriteLine(Val_Description)             'Description
                                Fichier_Xml.WriteLine(Val_ValeurCouleur)           'ValeurCouleur
                                Fichier_Xml.WriteLine(Val_CoteNeuf)                'CoteNeuf
                                Fichier_Xml.WriteLine(Val_CoteOblitere)            'CoteOblitere
                                Fichier_Xml.WriteLine(Val_DateEmission)            'DateEmission
                                Fichier_Xml.WriteLine(Val_DateRetrait)             'DateRetrait
                                Fichier_Xml.WriteLine(Val_Tirage)                  'Tirage
                                Fichier_Xml.WriteLine(Val_Impression)              'Impression
                                Fichier_Xml.WriteLine(Val_Graveur)                 'Graveur
                                Fichier_Xml.WriteLine(Val_Dentelure)               'Dentelure
                                Fichier_Xml.WriteLine(Val_Utilisateur)             'Utilisateur1
                            End If

                            ' The TO_SOLD tags use the same arithmetic as the other branches. For
                            ' example, a total of 4 with 1 used gives TO_SOLD_T1 = 3 and
                            ' TO_SOLD_T2 = 1.
                            Valeur_A_Vendre_T1 = CreerXmlTag("TO_SOLD_T1", CStr(Data_Reader_TIMBRES.GetValue(0) - Data_Reader_TIMBRES.GetValue(1)))    '           à vendre T1
                            Valeur_A_Vendre_T2 = CreerXmlTag("TO_SOLD_T2", CStr(Data_Reader_TIMBRES.GetValue(1)))     '           à vendre T2
                            Note_A_Vendre = CreerXmlTag("OBJECT_NOTE_TO_SOLD", Data_Reader_TIMBRES.GetValue(16).ToString)  ' Observation
                            Prix_A_Vendre = CreerXmlTag("TO_SOLD_PRICE", Data_Reader_TIMBRES.GetValue(17).ToString)         ' Valeur

                            Fichier_Xml.WriteLine(Valeur_A_Vendre_T1)       '           à vendre T1
                            Fichier_Xml.WriteLine(Valeur_A_Vendre_T2)       '           à vendre T2
                            Fichier_Xml.WriteLine(Note_A_Vendre)            ' Observation
                            Fichier_Xml.WriteLine(Prix_A_Vendre)            ' Valeur
                            Aucune_Dispoliste = 1
                        Else
                            Aucune_Dispoliste = 0
                        End If

                        ' Picture tags are added only when one country is filtered. The paths come
                        ' from the raw Pays and Numero of the key. For example, "France" and "850"
                        ' give ...\Photos\France\N850.jpg for the recto and N850-D.jpg for the
                        ' verso.
                        If Index_Pays > 0 Then
                            Dim PE As String = Tableau_Catalogue(2, i) 'Prefixe et numéro
                            Dim PA As String = Tableau_Catalogue(0, i) 'Catalogue ou Pays
                            Dim F1 As String = "N" & PE & ".jpg"
                            Dim F2 As String = "N" & PE & "-D.jpg"
                            Chemin_nIMG = Dossier_Appli & "\Photos\" & PA & "\" & F1
                            Chemin_dIMG = Dossier_Appli & "\Photos\" & PA & "\" & F2

                            ' All four tags are cleared per reference, so a picture found for one
                            ' key is never written into the next object.
                            Val_Img_Nom_Fichier = ""
                            Val_Img_Nom_Fichier_2 = ""
                            Val_Img_Perso = ""
                            Val_Img_Perso_2 = ""
                            ' Without a catalogue match the file's existence is enough. With a
                            ' match, the seventh character of Photos_Propre must also be "P". Mid
                            ' returns "" when the string is shorter than seven characters, so the
                            ' test then fails without an error.
                            If flagCatalogue = False Then
                                If File.Exists(Chemin_nIMG) Then
                                    Val_Img_Nom_Fichier = CreerXmlTag("OBJ_PICTURE_FILENAME", F1)    'Image personnalisée recto
                                    Val_Img_Perso = CreerXmlTag("OBJ_PICTURE_PERSO", "P")            'Image personnalisée
                                End If
                                If File.Exists(Chemin_dIMG) Then
                                    Val_Img_Nom_Fichier_2 = CreerXmlTag("OBJ_PICTURE_FILENAME_2", F2)    'Image personnalisée verso
                                    Val_Img_Perso_2 = CreerXmlTag("OBJ_PICTURE_PERSO_2", "P")            'Image personnalisée
                                End If
                            Else
                                ' Any exception in the catalogue picture test is swallowed, and
                                ' the object is then written without picture tags.
                                Try
                                    If Mid(Photos_Propre, 7, 1) = "P" Then
                                        If File.Exists(Chemin_nIMG) Then
                                            Val_Img_Nom_Fichier = CreerXmlTag("OBJ_PICTURE_FILENAME", F1)    'Image personnalisée recto
                                            Val_Img_Perso = CreerXmlTag("OBJ_PICTURE_PERSO", "P")            'Image personnalisée
                                        End If
                                        If File.Exists(Chemin_dIMG) Then
                                            Val_Img_Nom_Fichier_2 = CreerXmlTag("OBJ_PICTURE_FILENAME_2", F2)    'Image personnalisée verso
                                            Val_Img_Perso_2 = CreerXmlTag("OBJ_PICTURE_PERSO_2", "P")            'Image personnalisée
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            End If

                            ' Each tag is written only when it was set, so an object can carry a
                            ' recto without a verso, or the reverse.
                            If Val_Img_Nom_Fichier <> "" Then Fichier_Xml.WriteLine(Val_Img_Nom_Fichier)      'Image perso
                            If Val_Img_Perso <> "" Then Fichier_Xml.WriteLine(Val_Img_Perso)
                            If Val_Img_Nom_Fichier_2 <> "" Then Fichier_Xml.WriteLine(Val_Img_Nom_Fichier_2)   'Image perso 2
                            If Val_Img_Perso_2 <> "" Then Fichier_Xml.WriteLine(Val_Img_Perso_2)
                        End If

                        ' Closes the DISPOLISTE reader, which was still open during the picture
                        ' step, before the next key's query.
                        Data_Reader_TIMBRES.Close()

                        ' WriteLine after vbCrLf leaves a blank line between objects.
                        Fichier_Xml.WriteLine("</OBJECT>" & vbCrLf)
                    Next

                    ' Cleared here so that a pending Escape does not interrupt the picture loop
                    ' later.
                    CancelPressed = False
                    Label_ExportMC.Visible = False
                    Fichier_Xml.WriteLine("</OBJECTS>")
                    ' The file must be closed before its length is measured and before it is
                    ' copied into the temporary folder.
                    Fichier_Xml.Close()

                    ' j is the full key count, so this sum is 0 only when the key query returned
                    ' nothing. The loop then never ran and both other terms are still 0. In that
                    ' case the message is shown and the XML and ZIP files are removed.
                    If j + Aucune_Dispoliste + Aucune_Mancoliste = 0 Then
                        MsgBox("Aucune Collection, Mancoliste ou Dispoliste n'est définie pour le pays « " _
                               & ComboBox_Filtrer_Exporter_MC.Text & " »" & vbCrLf _
                               & "L'export en cours va être arrêté.", vbExclamation, "Export PHILA-Collector => MC Timbres")
                        If File.Exists(CStr(Chemin_Fichier_export)) = True Then
                            File.Delete(CStr(Chemin_Fichier_export))
                        End If
                        'Destruction du fichier ZIP s'il existe
                        If File.Exists(Chemin_Fichier_export.ToString.Replace(".xml", ".zip")) = True Then
                            File.Delete(Chemin_Fichier_export.ToString.Replace(".xml", ".zip"))
                        End If
                    Else
                        'Transfert du flux XML sur internet
                        Dim Fic As FileInfo = New FileInfo(CStr(Chemin_Fichier_export))
                        ' The size in kilobytes is a Double that CInt rounds to the nearest even
                        ' integer on a tie. For example, 2560 bytes give 2.5, which becomes 2, and
                        ' 3584 bytes give 3.5, which becomes 4.
                        Dim Ko As Object = Fic.Length / 1024

                        'Barre de progression Téléchargement Internet sans image perso
                        ProgressBar_Android.Minimum = 0
                        ProgressBar_Android.Maximum = CInt(Ko)
                        ProgressBar_Android.Value = 0
                        ' The lowercased combo text becomes the folder and entry prefix. With a
                        ' catalogue match it is replaced below by whatever
                        ' Catalogue_sauve_windows held after the last reference.
                        Dim Catalogue_Web As String = Replace_all_characters(ComboBox_Filtrer_Exporter_MC.Text.ToLower)

                        Dim catalogue_min, catalogue2_min As String
                        Dim Dossier_temp As String
                        ' The lower-case combo text is used both as the Pays value in the photo
                        ' queries and as the Photos subfolder. The unchanged text is shown only in
                        ' the progress label.
                        catalogue_min = ComboBox_Filtrer_Exporter_MC.Text.ToLower
                        catalogue2_min = ComboBox_Filtrer_Exporter_MC.Text

                        'Ce catalogue est non officiel
                        If flagCatalogue = True Then
                            Catalogue_Web = CStr(Catalogue_sauve_windows)
                        End If
                        ' For example, with Catalogue_Web "france" the pictures go under
                        ' ...\Archives\Temp_france\france. The XML copy sits one level higher, in
                        ' Temp_france.
                        Dossier_temp = Dossier_Appli & "\Archives\Temp_" & Catalogue_Web & "\" & Catalogue_Web

                        'Suppression et Création d'un Dossier temporaire pour compactage avec image perso
                        If Directory.Exists(Dossier_Appli & "\Archives\Temp_" & Catalogue_Web) = True Then Directory.Delete(Dossier_Appli & "\Archives\Temp_" & Catalogue_Web, True)

                        ' A filtered country leads to a ZIP that can include pictures. Exporting
                        ' all countries uploads only the compressed XML from the Else branch.
                        If Index_Pays > 0 Then

                            Directory.CreateDirectory(Dossier_temp)
                            ' The XML is copied, not moved, so the original in Archives still
                            ' exists and is removed by the cleanup after the upload.
                            File.Copy(CStr(Chemin_Fichier_export), CStr(Dossier_Appli + "\Archives\Temp_" + Catalogue_Web _
                                    + "\export_phila-collector_" + EMAIL_sauve_windows + ".xml"), True)

                            ' Left empty when no picture step runs, so the cleanup's
                            ' Directory.Exists test on it is then False.
                            Dim chemin_temp As String = ""

                            'Cas pour export selon version avec images et formats
                            'Ajout des dossiers image pour compression en une seule opération
                            'Les images sont redimensionnées uniquement si leur taille est supérieure à 32 Ko
                            If j > 0 And Index_Pays > 0 Then
                                Dim Dossier_Image As String
                                Dim requete_photo As String
                                ' With a catalogue match, only rows whose Utilisateur3 contains
                                ' "P" are searched for pictures; otherwise every qualifying row is
                                ' searched. Numbers starting with TEXTE are excluded in both
                                ' cases.
                                If flagCatalogue = True Then
                                    requete_photo = "SELECT DISTINCT Pays, Annee, Numero FROM Timbres " _
                                                    + "WHERE (NbTbrTotal > 0) AND (Pays = " + GetStringSQL(catalogue_min) _
                                                    + ") AND (Utilisateur3 LIKE '%P%') AND ((Lot IS NULL) OR (Lot LIKE '%OLISTE%')) AND (Numero NOT LIKE 'TEXTE%')"
                                    requete_comptage = "SELECT COUNT(*) FROM Timbres " _
                                                       + "WHERE (NbTbrTotal > 0) AND (Pays = " + GetStringSQL(catalogue_min) _
                                                       + ") AND (Utilisateur3 LIKE '%P%') AND ((Lot IS NULL) OR (Lot LIKE '%OLISTE%')) AND (Numero NOT LIKE 'TEXTE%')"
                                Else
                                    requete_photo = "SELECT DISTINCT Pays, Annee, Numero FROM Timbres " _
                                                    + "WHERE (NbTbrTotal > 0) AND (Pays = " + GetStringSQL(catalogue_min) _
                                                    + ") AND ((Lot IS NULL) OR (Lot LIKE '%OLISTE%')) AND (Numero NOT LIKE 'TEXTE%')"
                                    requete_comptage = "SELECT COUNT(*) FROM Timbres " _
                                                       + "WHERE (NbTbrTotal > 0) AND (Pays = " + GetStringSQL(catalogue_min) _
                                                       + ") AND ((Lot IS NULL) OR (Lot LIKE '%OLISTE%')) AND (Numero NOT LIKE 'TEXTE%')"
                                End If

                                Cmd_TIMBRES.CommandText = requete_comptage
                                ' The count comes from the same WHERE clause without DISTINCT and
                                ' only sets the progress maximum. The reader below returns the
                                ' distinct keys.
                                Dim Tbr_count As Integer = Cmd_TIMBRES.ExecuteScalar
                                ProgressBar_Android.Maximum = Tbr_count
                                Cmd_TIMBRES.CommandText = requete_photo
                                Data_Reader_TIMBRES = Cmd_TIMBRES.ExecuteReader

                                ProgressBar_Android.Minimum = 0
                                ProgressBar_Android.Value = 0
                                Dim Compteur_IMG As Integer = 0
                                Label_ExportMC.Visible = True

                                chemin_temp = Dossier_Appli & "\Archives\Temp_" & Catalogue_Web & "\"
                                ' Column 2 is Numero and column 1 is Annee. The year groups the
                                ' pictures into one subfolder per year.
                                Do While Data_Reader_TIMBRES.Read()
                                    Dim Pr As String = CStr(Data_Reader_TIMBRES.GetValue(2)) 'Préfixe et N° objet
                                    Dim AN As String = Data_Reader_TIMBRES.GetValue(1).ToString 'Année
                                    Chemin_nIMG = Dossier_Appli & "\Photos\" & catalogue_min & "\N" & Pr & ".jpg" 'Recto
                                    Chemin_dIMG = Dossier_Appli & "\Photos\" & catalogue_min & "\N" & Pr & "-D.jpg" 'Verso

                                    If File.Exists(Chemin_nIMG) Then
                                        ' For example, Catalogue_Web "france" and Annee 1950 give
                                        ' ...\Temp_france\france\france_1950. CreateDirectory does
                                        ' nothing when the folder already exists.
                                        Dossier_Image = Dossier_temp & "\" & Catalogue_Web & "_" & AN
                                        Directory.CreateDirectory(Dossier_Image)
                                        ' The file name is taken after the last backslash. A Mid
                                        ' length longer than what remains just stops at the end of
                                        ' the string, so ...\N850.jpg gives "N850.jpg".
                                        Dim nImage As String = Mid(Chemin_nIMG, InStrRev(Chemin_nIMG, "\") + 1, Chemin_nIMG.Length - InStrRev(Chemin_nIMG, "\") + 1)
                                        Dim Flux_Image As FileStream = New FileStream(Chemin_nIMG, FileMode.Open, FileAccess.Read)
                                        Dim Bmp As Bitmap = CType(Image.FromStream(Flux_Image), Bitmap)
                                        Dim lg As Long = Flux_Image.Length
                                        ' Files over 32768 bytes are redrawn by RedimImage with
                                        ' 320 and 320 and saved as JPEG. Smaller files are copied
                                        ' unchanged after the bitmap and stream are released.
                                        If lg > 32768 Then
                                            Dim Bmp_Redim As Bitmap = CType(RedimImage(Bmp, 320, 320), Bitmap)
                                            Bmp_Redim.Save(Dossier_Image & "\" & nImage, ImageFormat.Jpeg)
                                            Bmp_Redim.Dispose()
                                            Bmp.Dispose()
                                            Flux_Image.Close()
                                        Else
                                            Bmp.Dispose()
                                            Flux_Image.Close()
                                            File.Copy(Chemin_nIMG, Dossier_Image & "\" & nImage, True)
                                        End If
                                        ' k counts every picture file, while Compteur_IMG counts
                                        ' recto files only and drives the progress bar and the
                                        ' label.
                                        k += 1
                                        Compteur_IMG += 1
                                        ' Updates on recto counts 1, 4, 7 and so on. The Escape
                                        ' check follows the same pattern as in the reference loop.
                                        If Compteur_IMG Mod 3 = 1 Then

                                            Label_ExportMC.Text = vbCrLf & "Création de l'image personnelle " _
                                    & vbCrLf & catalogue2_min & " / " _
                                    & nImage & " en 240 x 240 px" & vbCrLf _
                                    & "(Touche « Échap » pour arrêter)"

                                            ProgressBar_Android.Value = Compteur_IMG
                                            CancelPressed = False
                                            Duree_Du_Traitement = Date.Now.Subtract(Heure_En_Cours)
                                            Chaine_Min = CStr(Int(Duree_Du_Traitement.TotalMinutes))
                                            Chaine_Sec = CStr(Int(Duree_Du_Traitement.TotalSeconds) - (60 * Int(Duree_Du_Traitement.TotalMinutes)))
                                            Label_Compteur_Android.Text = "En cours depuis " & Chaine_Min & " mn " & Chaine_Sec & " sec"
                                            Onglets.SelectedIndex = 7
                                            Application.DoEvents()

                                            'Arrêt par la touche Echap
                                            If CancelPressed Then
                                                Dim Msg As Object = MsgBox("Interrompre le compactage des images" & vbCrLf _
                                                     & "personnelles en 240 x 240 px ?",
                                                     vbQuestion + vbYesNo, "Compactage des images personnelles")
                                                ' Exit Do stops copying, but the pictures already in
                                                ' the temporary folder are still zipped and
                                                ' uploaded.
                                                If Msg = vbYes Then Exit Do
                                            End If
                                        End If
                                    End If

                                    If File.Exists(Chemin_dIMG) Then
                                        Dossier_Image = Dossier_temp & "\" & Catalogue_Web & "_" & AN
                                        Directory.CreateDirectory(Dossier_Image)
                                        Dim dImage As String = Mid(Chemin_dIMG, InStrRev(Chemin_dIMG, "\") + 1, Chemin_dIMG.Length - InStrRev(Chemin_dIMG, "\") + 1)
                                        Dim Img As FileInfo = New FileInfo(Chemin_dIMG)
                                        ' Here the size comes from FileInfo, so the file is opened
                                        ' only when it has to be resized.
                                        If Img.Length > 32768 Then
                                            Dim Flux_Image As FileStream = New FileStream(Chemin_dIMG, FileMode.Open, FileAccess.Read)
                                            Dim Bmp As Bitmap = CType(Image.FromStream(Flux_Image), Bitmap)
                                            Dim Bmp_Redim As Bitmap = CType(RedimImage(Bmp, 320, 320), Bitmap)
                                            Bmp_Redim.Save(Dossier_Image & "\" & dImage, ImageFormat.Jpeg)
                                            Bmp_Redim.Dispose()
                                            Bmp.Dispose()
                                            Flux_Image.Close()
                                        Else
                                            File.Copy(Chemin_dIMG, Dossier_Image & "\" & dImage, True)
                                        End If
                                        k += 1
                                    End If
                                Loop
                                ' The photo reader must be closed before any later command, and is
                                ' closed here once the loop ends, whether it finished or was
                                ' cancelled.
                                Data_Reader_TIMBRES.Close()

                                CancelPressed = False
                                Label_ExportMC.Visible = False
                                'Création d'un fichier zip
                                Dim ZipFic As String = CStr(Dossier_Appli & "\Archives\export_phila-collector_" + EMAIL_sauve_windows + ".zip")
                                Try
                                    If File.Exists(ZipFic) Then File.Delete(ZipFic)

                                Catch ex As Exception
                                End Try

                                Dim ZipFileS As ZipOutputStream = New ZipOutputStream(File.Create(ZipFic))

                                Dim Ch As String = CStr(chemin_temp + "export_phila-collector_" + EMAIL_sauve_windows + ".xml")
                                ' Removing chemin_temp leaves just the file name, so the XML sits
                                ' at the root of the archive.
                                Dim C_xml As String = Ch.Replace(chemin_temp, "")

                                Dim TFile As FileStream = File.OpenRead(Ch)
                                Dim Tlg As Long = TFile.Length
                                ' A VB array bound is the last index, so the buffer has one spare
                                ' byte. Only Tlg bytes are read and written.
                                Dim TabO() As Byte = New Byte(CInt(Tlg)) {}
                                TFile.Read(TabO, 0, CInt(Tlg))
                                TFile.Close()

                                Dim TEntry As ZipEntry = New ZipEntry(C_xml)
                                ZipFileS.PutNextEntry(TEntry)
                                ZipFileS.Write(TabO, 0, CInt(Tlg))

                                ' Only the year folders directly under Dossier_temp and their
                                ' files are walked. Entry names are relative to chemin_temp, for
                                ' example france\france_1950\N850.jpg.
                                If k > 0 Then
                                    'Parcours du tableau des dossiers images
                                    Dim DossierImg() As String = Directory.GetDirectories(Dossier_temp)
                                    Dim Index_Dossier, Index_Fichier As Integer
                                    For Index_Dossier = 0 To UBound(DossierImg)
                                        Dim fichierImg() As String = Directory.GetFiles(DossierImg(Index_Dossier))
                                        For Index_Fichier = 0 To UBound(fichierImg)
                                            Dim fFile As FileStream = File.OpenRead(fichierImg(Index_Fichier))
                                            Tlg = fFile.Length
                                            Dim Octets_Image() As Byte = New Byte(CInt(Tlg)) {}
                                            fFile.Read(Octets_Image, 0, CInt(Tlg))
                                            fFile.Close()
                                            fichierImg(Index_Fichier) = fichierImg(Index_Fichier).Replace(chemin_temp, "")
                                            TEntry = New ZipEntry(fichierImg(Index_Fichier))
                                            ZipFileS.PutNextEntry(TEntry)
                                            ZipFileS.Write(Octets_Image, 0, CInt(Tlg))
                                        Next
                                    Next
                                End If

                                ' Finish completes the archive and Close ends the stream, so the
                                ' file is complete before FileLen reads its size.
                                ZipFileS.Finish()
                                ZipFileS.Close()

                                'Transfert du fichier et du dossier temporaire sur Internet
                                Try
                                    ' Above 1048576 bytes the size is shown in Mo with two
                                    ' decimals, otherwise in whole Ko. For example, 3000 bytes
                                    ' give about 2.93, shown as "3 Ko".
                                    Dim lgF As Object = FileLen(ZipFic)
                                    Dim Mo As String

                                    If lgF > 1048576 Then
                                        Mo = FormatNumber(lgF / 1048576, 2) & " Mo"
                                    Else
                                        Mo = FormatNumber(lgF / 1024, 0) & " Ko"
                                    End If
                                    ' The dialog offers only Yes and No, so Case Else is the Yes
                                    ' answer.
                                    Select Case MsgBox("L'export de " & Mo & " et " & k.ToString & " image(s) vers Internet va démarrer et remplacera le précédent." _
                                              & " Il pourra être importé dans l'application Android MC Timbres avec " _
                                              & "l'identifiant « " & TextBoxAndroidMail.Text & " »" _
                                              & vbCrLf & "Poursuivre l'export vers MC Timbres ?",
                                        vbQuestion + vbYesNo, "Export PHILA-Collector => MC Timbres")
                                        Case MsgBoxResult.No               'Export vers internet non souhaité
                                            Label_Compteur_Android.Text = "Terminé"
                                        Case Else                           'Export vers Internet Oui
                                            Label_Compteur_Android.Text = "Téléchargement"

                                            ' Reachability is checked before the offline checkbox.
                                            ' An unreachable server sets "Terminé" so the ZIP is
                                            ' deleted. Offline mode leaves the label unchanged.
                                            If PingFTP = False Then
                                                MsgBox("L'espace de téléchargement est actuellement inaccessible." & vbCrLf _
                                                       & "PHILA-Collector est passé automatiquement en mode" & vbCrLf _
                                                       & "HORS CONNEXION.", vbExclamation, "Export PHILA-Collector => MC Timbres IMPOSSIBLE")
                                                Label_Compteur_Android.Text = "Terminé"
                                            ElseIf CheckBox_Hors_Connexion.Checked = True Then
                                                MsgBox("PHILA-Collector est en mode HORS CONNEXION." & vbCrLf _
                                                       & "Désactivez ce mode dans « Configurer / Options de démarrage »" & vbCrLf _
                                                       & "puis réalisez à nouveau l'export vers MC Timbres.", vbExclamation, "Export PHILA-Collector => MC Timbres IMPOSSIBLE")
                                            Else
                                            ' The login comes from stringUserMdp(0) and
                                            ' stringUserMdp(1). The remote file name uses the same
                                            ' e-mail pattern, so a new export replaces the
                                            ' previous one, as the dialog states.
                                            FtpClientUpload.Credentials = New NetworkCredential(stringUserMdp(0), stringUserMdp(1))
                                            FtpClientUpload.UploadFileAsync(New Uri(CStr(Site_ftp + "/www/public/phila/export_phila-collector_" + EMAIL_sauve_windows + ".zip")), ZipFic)

                                            ' Busy-waits while pumping messages, keeping the wait
                                            ' cursor and the progress tab shown. Nothing inside
                                            ' this loop changes the label, so it ends only when
                                            ' the label text becomes "Terminé".
                                            Do While Label_Compteur_Android.Text <> "Terminé"
                                                Application.DoEvents()
                                                Me.Cursor = Cursors.WaitCursor
                                                If Onglets.SelectedIndex <> 7 Then Onglets.SelectedIndex = 7
                                            Loop
                                            End If
                                    End Select

                                    ' After the Select the label reads "Terminé" except in offline
                                    ' mode, because No and an unreachable server set it and the
                                    ' upload waits for it. The ZIP is therefore
                                    ' deleted unless an exception skipped this line.
                                    If Label_Compteur_Android.Text = "Terminé" And File.Exists(ZipFic) Then
                                        File.Delete(ZipFic)
                                    End If

                                Catch ex As Exception
                                End Try
                            End If

                            'Suppression du fichier xml et du dossier temporaire
                            Try
                                ' This cleanup runs whatever the label says, so the XML and
                                ' temporary folders are removed here even when the ZIP was kept.
                                If File.Exists(CStr(Chemin_Fichier_export)) Then File.Delete(CStr(Chemin_Fichier_export))
                                If Directory.Exists(chemin_temp) Then Directory.Delete(chemin_temp, True)
                                If Directory.Exists(Dossier_Appli & "\Archives\Temp_" & Catalogue_Web) Then Directory.Delete(Dossier_Appli & "\Archives\Temp_" & Catalogue_Web, True)
                            Catch ex As Exception

                            End Try
                        Else
                            ' Set before the dialog, so only the No answer, an unreachable server
                            ' or a finished upload turn it into "Terminé" and allow the deletions
                            ' below.
                            Label_Compteur_Android.Text = "Téléchargement"
                            'Pas d'image sur export sans image perso. On envoie uniquement le fichier xml
                            Dim lgF As Object = FileLen(CStr(Chemin_Fichier_export))
                            Dim Mo As String

                            If lgF > 1048576 Then
                                Mo = FormatNumber(lgF / 1048576, 2) & " Mo"
                            Else
                                Mo = FormatNumber(lgF / 1024, 0) & " Ko"
                            End If
                            Select Case MsgBox("L'export de " & Mo _
                                      & " vers Internet va démarrer et remplacera le précédent." _
                                      & " Il pourra être importé dans l'application Android MC Timbres avec " _
                                      & "l'identifiant « " & TextBoxAndroidMail.Text & " »" & vbCrLf & "Poursuivre l'export vers " _
                                      & "MC Timbres ?",
                                vbQuestion + vbYesNo, "Export PHILA-Collector => MC Timbres")
                                Case MsgBoxResult.No               'Export vers internet non souhaité
                                    Label_Compteur_Android.Text = "Terminé"
                                Case Else                           'Export vers Internet Oui
                                    ' The same reachability and offline checks also guard the
                                    ' upload with pictures.
                                    If PingFTP = False Then
                                        MsgBox("L'espace de téléchargement est actuellement inaccessible." & vbCrLf _
                                               & "PHILA-Collector est passé automatiquement en mode" & vbCrLf _
                                               & "HORS CONNEXION.", vbExclamation, "Export PHILA-Collector => MC Timbres IMPOSSIBLE")
                                        Label_Compteur_Android.Text = "Terminé"
                                    Else
                                        ' In offline mode the label stays "Téléchargement", so the
                                        ' cleanup below keeps the XML file on disk.
                                        If CheckBox_Hors_Connexion.Checked = True Then
                                            MsgBox("PHILA-Collector est en mode HORS CONNEXION." & vbCrLf _
                                                   & "Désactivez ce mode dans « Configurer / Options de démarrage »" & vbCrLf _
                                                   & "puis réalisez à nouveau l'export vers MC Timbres.", vbExclamation, "Export PHILA-Collector => MC Timbres IMPOSSIBLE")
                                        Else
                                            'Compression du fichier xml quelle que soit la compression
                                            CompressionFichier(Dossier_Appli & "\Archives\", CStr(Chemin_Fichier_export))

                                            'Envoi du fichier xml au format ZIP quelle que soit la version
                                            FtpClientUpload.Credentials = New NetworkCredential(stringUserMdp(0), stringUserMdp(1))
                                            ' The upload source is the ".zip" path derived from
                                            ' the XML path, so it depends on CompressionFichier
                                            ' having written the archive there.
                                            FtpClientUpload.UploadFileAsync(New Uri(CStr(Site_ftp + "/www/public/phila/export_phila-collector_" + EMAIL_sauve_windows + ".zip")),
                                                                            Chemin_Fichier_export.ToString.Replace(".xml", ".zip"))
                                            ' Same wait as in the picture branch: it loops until
                                            ' the label text becomes "Terminé".
                                            Do While Label_Compteur_Android.Text <> "Terminé"
                                                Application.DoEvents()
                                                Me.Cursor = Cursors.WaitCursor
                                                If Onglets.SelectedIndex <> 7 Then Onglets.SelectedIndex = 7
                                            Loop
                                        End If
                                    End If
                            End Select

                            Try
                                ' The XML and the ZIP are both kept when the label did not reach
                                ' "Terminé". Delete errors are swallowed.
                                If Label_Compteur_Android.Text = "Terminé" Then
                                    'Suppression du fichier xml
                                    If File.Exists(CStr(Chemin_Fichier_export)) = True Then
                                        File.Delete(CStr(Chemin_Fichier_export))
                                    End If
                                    'Destruction du fichier ZIP s'il existe
                                    If File.Exists(Chemin_Fichier_export.ToString.Replace(".xml", ".zip")) = True Then
                                        File.Delete(Chemin_Fichier_export.ToString.Replace(".xml", ".zip"))
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    Finally
                        ' Dispose after the earlier Close has no further effect; it matters when
                        ' an exception skipped that Close.
                        Fichier_Xml.Dispose()
                    End Try
                End If
        End Select
        Finally

        ' Runs on every path after the Try, including the empty e-mail case and the "nothing to
        ' export" case.
        Me.Cursor = Cursors.Default
        TabPagePartager.Enabled = True
        DataGridView_BddImages.Enabled = True
        ' This overwrites "Terminé" or "Téléchargement", so those states used by the deletion
        ' tests only matter inside this method.
        Label_Compteur_Android.Text = "Export terminé"
        ' The progress bar is cleared and the error text box is emptied at the end of every export
        ' attempt.
        ProgressBar_Android.Value = 0
        TextBox_Erreur.Text = ""
        End Try
    End Sub

#End Region


End Class
