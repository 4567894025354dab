Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports ICSharpCode.SharpZipLib.Zip
Imports Microsoft.Win32
Imports Mono.Data.Sqlite

''' <summary>
''' Les serveurs de l'éditeur remplacés par cette machine : un serveur HTTP (python3 -m http.server,
''' port libre) qui sert HOSTFTP.txt et le dossier public/phila de l'application Android, et un
''' serveur FTP (tests/ServeurFTP.py, pyftpdlib, 127.0.0.1:21) qui accepte le compte du programme ;
''' tous deux servent le même dossier temporaire.
''' </summary>
Public Class ServeursLocaux
    Implements IDisposable
    ''' <summary>
    ''' Registry key of the program's own settings; Démarrer_En_Ligne writes AdresseMCTimbres and
    ''' HorsConnexion under it, and Dispose deletes those two values.
    ''' </summary>
    Public Const Clé = "HKEY_CURRENT_USER\Software\PHILA-Collector"
    ''' <summary>
    ''' One new temporary folder per fixture instance, named with a 32-hex-digit GUID; both servers
    ''' use it as their root, and Dispose deletes it recursively.
    ''' </summary>
    Public ReadOnly Racine As String = Path.Combine(Path.GetTempPath(), "PartageTests-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly PortHTTP As Integer
    Private ReadOnly Serveurs As New List(Of Process)

    Public Sub New()
        ' The export test finds its upload under www/public/phila, while the import test places
        ' its zip under public/phila, which is the folder the HTTP address set in
        ' Démarrer_En_Ligne points at.
        Directory.CreateDirectory(Path.Combine(Racine, "www", "dispolistes"))
        Directory.CreateDirectory(Path.Combine(Racine, "www", "public", "phila"))
        Directory.CreateDirectory(Path.Combine(Racine, "public", "phila"))
        ' Binding to port 0 makes the system pick a free loopback port, which is read and released
        ' at once so that http.server can bind it.
        Dim Écoute As New TcpListener(IPAddress.Loopback, 0)
        Écoute.Start()
        PortHTTP = CType(Écoute.LocalEndpoint, IPEndPoint).Port
        Écoute.Stop()
        ' Climbs four levels from the test output folder to reach the FTP server script.
        Dim Script = Path.GetFullPath(Path.Combine(Dossier, "..", "..", "..", "..", "ServeurFTP.py"))
        ' Racine is quoted so that a temporary path with spaces stays one argument; Lancer returns
        ' only once the port accepts connections, so the HTTP server is listening before the FTP
        ' server starts.
        Lancer("-m http.server " & PortHTTP & " --bind 127.0.0.1 --directory """ & Racine & """", PortHTTP)
        ' The FTP server's port is fixed at 21, and Lancer polls that port; the script receives
        ' the same root folder.
        Lancer("""" & Script & """ """ & Racine & """", 21)
        Écrire("HOSTFTP.txt", "127.0.0.1/Nouvelles du serveur local")
        Écrire("www/dispolistes/IMAGES.txt", "1", "IMAGES", "IMAGES FRANCE", "1", "2048//", "Images France 1960", "01/02/2021 10:00", "france_1960.zip", "2 Ko", "FRANCE", "-")
        Écrire("www/dispolistes/MISES-A-JOUR.txt", "0", "MISES")
        Écrire("www/dispolistes/INFOS.txt", "1", "INFOS", "INFOS GUIDE", "1", "1024//", "Guide en PDF", "03/04/2021 09:30", "guide.pdf", "1 Ko", "GUIDE", "-")
        Écrire("www/dispolistes/ALBUMS.txt", "1", "ALBUMS", "ALBUM FRANCE", "3", "4096//", "Album virtuel France", "05/06/2021 08:00", "ALBUM-FRANCE.mdb", "4 Ko", "FRANCE", "-")
        Écrire("www/dispolistes/COTES.txt", "0", "COTES")
        Écrire("www/dispolistes/CATALOGUES.txt", "1", "CATALOGUES", "CATALOGUE MONACO", "2", "4096//", "Catalogue Monaco", "07/08/2021 07:00", "MONACO.mdb", "4 Ko", "MONACO", "-")
        Écrire("www/dispolistes/VERSION.txt", "21.11.26.0")
        ' The empty base from the install's Archives folder is published next to the lists; O3
        ' then checks that no album from the server reaches Archives while in evaluation.
        File.Copy(Path.Combine(Dossier, "Archives", "Vide.mdb"), Path.Combine(Racine, "www", "dispolistes", "Peldenor_ALBUM-VIRTUEL_ALBUM-FRANCE.mdb"))
    End Sub

    ''' <summary>
    ''' Starts python3 from a fixed path, then tries a TCP connection to Port up to 100 times, 100
    ''' ms apart (about 10 s), and throws if none succeeds; the process is already in Serveurs by
    ''' then.
    ''' </summary>
    Private Sub Lancer(Arguments As String, Port As Integer)
        Dim Serveur = Process.Start(New ProcessStartInfo("/usr/bin/python3", Arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        ' Output and error are redirected and read asynchronously, so the server's logging cannot
        ' fill a pipe and stall it.
        Serveur.BeginOutputReadLine()
        Serveur.BeginErrorReadLine()
        Serveurs.Add(Serveur)
        For Essai = 1 To 100
            Try
                ' Only a successful connection ends the wait; Using closes the client as Return
                ' leaves.
                Using Client As New TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As SocketException
                ' Only a refused connection is retried; any other exception leaves the loop at
                ' once.
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("Le serveur local ne répond pas sur le port " & Port)
    End Sub

    ''' <summary>
    ''' Chemin is relative to Racine, and its folder must already exist because WriteAllText creates
    ''' none; the lines are joined with CRLF, with no newline after the last.
    ''' </summary>
    Public Sub Écrire(Chemin As String, ParamArray Lignes() As String)
        File.WriteAllText(Path.Combine(Racine, Chemin), String.Join(vbCrLf, Lignes))
    End Sub

    ''' <summary>
    ''' Kills every started server, removes the whole temporary tree, then deletes the two registry
    ''' values the tests set; passing False makes DeleteValue do nothing for a value that is absent.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Serveur In Serveurs
            Serveur.Kill()
        Next
        Directory.Delete(Racine, True)
        Using Programme = Registry.CurrentUser.OpenSubKey("Software\PHILA-Collector", True)
            Programme.DeleteValue("HorsConnexion", False)
            Programme.DeleteValue("AdresseMCTimbres", False)
        End Using
    End Sub
End Class

''' <summary>
''' IClassFixture makes xUnit build one ServeursLocaux before the first test of this class and
''' dispose it after the last, so all these tests share the same two servers while each one starts
''' its own fresh install.
''' </summary>
Public Class PartageTests
    Implements IClassFixture(Of ServeursLocaux)
    Private ReadOnly S As ServeursLocaux

    Public Sub New(Serveurs As ServeursLocaux)
        S = Serveurs
    End Sub

    ''' <summary>Installation neuve qui lit HOSTFTP.txt sur le serveur local ; Connecter décoche « Travailler hors connexion ».</summary>
    Private Function Démarrer_En_Ligne(Optional Connecter As Boolean = True) As Global.Collector.Collector
        ' Démarrer_Programme copies AdresseServeur into the AdresseHOSTFTP registry value, so
        ' setting it before the call points the program at the fixture's HOSTFTP.txt.
        AdresseServeur = "http://127.0.0.1:" & S.PortHTTP & "/HOSTFTP.txt"
        Registry.SetValue(ServeursLocaux.Clé, "AdresseMCTimbres", "http://127.0.0.1:" & S.PortHTTP & "/public/phila/")
        ' Every test starts with the offline box ticked, as on a new install; Connecter then
        ' unticks it on the UI thread.
        Registry.SetValue(ServeursLocaux.Clé, "HorsConnexion", "Checked")
        Try
            Dim Fiche = Démarrer_Programme()
            If Connecter Then SurUI(Sub() Fiche.CheckBox_Hors_Connexion.Checked = False)
            Return Fiche
        Finally
            ' The port-1 address comes back even if startup throws, so tests that call
            ' Démarrer_Programme directly reach no server.
            AdresseServeur = "http://127.0.0.1:1/HOSTFTP.txt"
        End Try
    End Function

    Private Shared Function Articles(Fiche As Global.Collector.Collector, Optional Visibles As Boolean = False) As String()
        ' Column 1 of each row, trimmed; with Visibles the Where keeps only visible rows,
        ' otherwise every row. In O2, after choosing filter index 2, all four rows still come back
        ' without Visibles but only the catalogue row with it.
        Return Fiche.DataGridView_BddImages.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible OrElse Not Visibles).Select(Function(r) Trim(r.Cells(1).Value)).ToArray
    End Function

    <Fact>
    Public Sub O1_Au_démarrage_le_programme_lit_l_hôte_et_les_nouvelles_puis_l_utilisateur_passe_en_ligne()
        ' The box is left ticked here so that the test can toggle it itself and watch the label
        ' and the registry value.
        Dim Fiche = Démarrer_En_Ligne(Connecter:=False)
        SurUI(Sub()
                  Assert.Equal("Nouvelles du serveur local", Fiche.Label1.Text)
                  Assert.Equal(Color.OrangeRed, Fiche.Label1.ForeColor)
                  Assert.Equal("ftp://127.0.0.1", Champ(Fiche, "Site_ftp"))
                  Assert.True(Champ(Fiche, "PingFTP"))
                  ' Une installation neuve travaille hors connexion tant que l'utilisateur ne décoche pas la case.
                  Assert.True(Fiche.CheckBox_Hors_Connexion.Checked)
                  ' Each toggle writes the registry value at once: unticking writes Unchecked, and
                  ' ticking writes Checked again.
                  Fiche.CheckBox_Hors_Connexion.Checked = False
                  Assert.Equal("Vérifier la mise à jour", Fiche.Label77.Text)
                  Assert.Equal("Unchecked", Registry.GetValue(ServeursLocaux.Clé, "HorsConnexion", Nothing))
                  Fiche.CheckBox_Hors_Connexion.Checked = True
                  Assert.Equal("Hors connexion", Fiche.Label77.Text)
                  Assert.Equal("Checked", Registry.GetValue(ServeursLocaux.Clé, "HorsConnexion", Nothing))
              End Sub)
    End Sub

    <Fact>
    Public Sub O2_La_liste_des_fichiers_partagés_se_filtre_se_trie_et_se_cherche()
        Dim Fiche = Démarrer_En_Ligne()
        ' La France est importée avec l'album 3 (à jour), Monaco avec l'album 1 (le serveur offre le 2).
        File.WriteAllText(Path.Combine(Dossier, "Archives", "TELECHARGEMENTS-0.txt"), "FRANCE/3" & vbCrLf & "MONACO/1" & vbCrLf)
        Try
            SurUI(Sub()
                      Assert.Equal(0, Fiche.CheckedList_Collections.SelectedIndex)
                      Fiche.Onglets.SelectedIndex = 7
                      Fiche.Bouton_Actualiser2.PerformClick()
                      Assert.Equal("La liste des fichiers téléchargeables a été mise à jour avec succès.", Fiche.TextBox_InfoPartage.Text)
                      ' Rows follow the order IMAGES, INFOS, ALBUMS, CATALOGUES; MISES-A-JOUR and
                      ' COTES, whose first line is 0, add no row.
                      Assert.Equal({"Images FRANCE", "INFOS GUIDE", "ALBUM FRANCE", "CATALOGUE MONACO"}, Articles(Fiche))
                      ' Column 10 holds the status: the album is listed at 3 and logged as
                      ' FRANCE/3, so it is up to date, while the catalogue is listed at 2 but
                      ' logged as MONACO/1, so it needs an update.
                      Assert.Equal("A jour", Fiche.DataGridView_BddImages.Item(10, 2).Value)
                      Assert.Equal("A mettre à jour", Fiche.DataGridView_BddImages.Item(10, 3).Value)
                      Assert.Equal("Lister tous les fichiers (x5)", Fiche.ComboBox_Fichier.Items(0))
                      ' The updates entry counts one file, the Monaco catalogue marked just above.
                      Assert.Equal("Les mises à jour (x1)", Fiche.ComboBox_Fichier.Items(5))

                      ' This filter only hides rows, so Visibles:=True is needed to see that the
                      ' catalogue alone remains.
                      Fiche.ComboBox_Fichier.SelectedIndex = 2
                      Assert.Equal({"CATALOGUE MONACO"}, Articles(Fiche, Visibles:=True))

                      ' Ignoring case, the guide's "Guide en PDF" holds this text; the search
                      ' result replaces the category filter, so the guide row shows although index
                      ' 2 had hidden it.
                      Fiche.TextBox_RechercherGrille.Text = "GUIDE en"
                      Fiche.Bouton_RechercheBDD.PerformClick()
                      Assert.Equal({"INFOS GUIDE"}, Articles(Fiche, Visibles:=True))

                      ' Un clic sur l'en-tête de la colonne des dates inverse l'ordre.
                      Dim Colonne = Fiche.DataGridView_BddImages.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DisplayIndex = 4).Index
                      ' Row -1 with the left button reproduces a click on the header; the dates
                      ' then run from 07/08 down to 01/02, which reverses the list order.
                      Lever(Fiche.DataGridView_BddImages, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(Colonne, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                      Assert.Equal({"CATALOGUE MONACO", "ALBUM FRANCE", "INFOS GUIDE", "Images FRANCE"}, Articles(Fiche))
                  End Sub)
        Finally
            ' Démarrer_Programme deletes only .mdb files from Archives, so this log would
            ' otherwise carry over into the next test.
            File.Delete(Path.Combine(Dossier, "Archives", "TELECHARGEMENTS-0.txt"))
        End Try
    End Sub

    <Fact>
    Public Sub O3_En_évaluation_le_téléchargement_d_un_fichier_partagé_reste_fermé()
        Dim Fiche = Démarrer_En_Ligne()
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 7
                  Assert.Equal("ALBUM FRANCE", Articles(Fiche)(2))
                  ' Selecting a cell in the album's row enables Importer before the mouse check.
                  Fiche.DataGridView_BddImages.CurrentCell = Fiche.DataGridView_BddImages.Item(1, 2)
                  Assert.True(Fiche.Bouton_ImportBdd.Enabled)
                  ' La souris qui arrive sur « Importer » le ferme : il faut une licence.
                  Lever(Fiche.Bouton_ImportBdd, "OnMouseEnter", EventArgs.Empty)
                  Assert.False(Fiche.Bouton_ImportBdd.Enabled)
                  ' A disabled button ignores PerformClick; the checks that follow confirm no
                  ' album reached Archives and Timbres stayed empty.
                  Fiche.Bouton_ImportBdd.PerformClick()
              End Sub)
        Assert.False(File.Exists(Path.Combine(Dossier, "Archives", "ALBUM-FRANCE.mdb")))
        Assert.Empty(Lignes("SELECT Clef FROM Timbres"))
    End Sub

    <Fact>
    Public Sub O4_En_évaluation_les_vérifications_de_mise_à_jour_demandent_une_licence()
        Dim Fiche = Démarrer_En_Ligne()
        SurUI(Sub()
                  ' Without a licence, a click on either label replaces its text rather than
                  ' fetching anything, as the absent VERSION.txt and CATALOGUES.txt confirm.
                  Lever(Fiche.Label77, "OnClick", EventArgs.Empty)
                  Assert.Equal("Licence nécessaire", Fiche.Label77.Text)
                  Lever(Fiche.Label79, "OnClick", EventArgs.Empty)
                  Assert.Equal("Licence nécessaire", Fiche.Label79.Text)
              End Sub)
        Assert.False(File.Exists(Path.Combine(Dossier, "Archives", "VERSION.txt")))
        Assert.False(File.Exists(Path.Combine(Dossier, "Archives", "CATALOGUES.txt")))
    End Sub

    <Fact>
    Public Sub O5_L_export_vers_l_application_Android_dépose_le_zip_sur_le_serveur_FTP()
        Dim Fiche = Démarrer_En_Ligne()
        ' On the empty base the two rows get Clef 1 and 2, so the UPDATE turns the second into a
        ' MANCOLISTE lot.
        Using Base As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
            Base.Open()
            Using Commande As New SqliteCommand("INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Utilisateur1, Utilisateur3) " &
                                                "VALUES ('1230', 1960, 'Marianne', 'bleu', 2.5, 1, 2, 1, 0, '', 'FRANCE', '1960-01-02', '1961-01-02', 1000, 'typo', 'Cottet', '13', '', ''), " &
                                                "('1230', 1960, 'Marianne', 'bleu', 2.5, 1, 1, 0, 0, '', 'FRANCE', '1960-01-02', '1961-01-02', 1000, 'typo', 'Cottet', '13', '', '')", Base)
                Commande.ExecuteNonQuery()
            End Using
            Using Commande As New SqliteCommand("UPDATE Timbres SET Lot = 'MANCOLISTE' WHERE Clef = 2", Base)
                Commande.ExecuteNonQuery()
            End Using
        End Using
        Dim Dépôt = Path.Combine(S.Racine, "www", "public", "phila", "export_phila-collector_jean.dupont@exemple.fr.zip")
        ' Yes confirms the export and Ok closes the final message; both boxes carry the export
        ' title counted below.
        Répondre(MsgBoxResult.Yes, MsgBoxResult.Ok)
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 7
                  Fiche.TextBoxAndroidMail.Text = "jean.dupont@exemple.fr"
                  Fiche.ComboBox_Filtrer_Exporter_MC.SelectedIndex = 0
                  Fiche.Bouton_EXP_ANDROID.PerformClick()
              End Sub)
        Assert.Equal(2, Vues.Where(Function(v) v.StartsWith("Export PHILA-Collector => MC Timbres")).Count)
        ' The zip is read from the server folder the FTP upload wrote to, and the check below
        ' shows no local copy remains in Archives.
        Using Zip As New ZipFile(Dépôt)
            Dim Xml = New StreamReader(Zip.GetInputStream(Zip.GetEntry("export_phila-collector_jean.dupont@exemple.fr.xml"))).ReadToEnd
            Assert.Contains("<CATALOG_NAME><![CDATA[FRANCE]]></CATALOG_NAME>", Xml)
            Assert.Contains("<OBJECT_NAME><![CDATA[1230]]></OBJECT_NAME>", Xml)
        End Using
        Assert.Empty(Directory.GetFiles(Path.Combine(Dossier, "Archives"), "export_phila-collector_*"))
        ' Sans pays choisi, l'export prend aussi tous les pays.
        File.Delete(Dépôt)
        Répondre(MsgBoxResult.Yes, MsgBoxResult.Ok)
        SurUI(Sub()
                  ' Index -1 clears the country choice; the upload is expected again at the same
                  ' path.
                  Fiche.ComboBox_Filtrer_Exporter_MC.SelectedIndex = -1
                  Fiche.Bouton_EXP_ANDROID.PerformClick()
              End Sub)
        Assert.True(File.Exists(Dépôt))
    End Sub

    <Fact>
    Public Sub O5_L_import_depuis_l_application_Android_range_collection_mancoliste_et_dispoliste()
        Dim Fiche = Démarrer_En_Ligne()
        Dim Objet = "<OBJECT><CATALOG_PERSO>P</CATALOG_PERSO><SUBLEVEL_PERSO></SUBLEVEL_PERSO><OBJECT_PERSO></OBJECT_PERSO>" &
                    "<CATALOG_NAME>MES TIMBRES</CATALOG_NAME><SUBLEVEL_NAME>1975</SUBLEVEL_NAME><OBJECT_NAME>12</OBJECT_NAME>" &
                    "<COLLECTION_T1>2</COLLECTION_T1><COLLECTION_T2>1</COLLECTION_T2><TO_BUY_T1>1</TO_BUY_T1><TO_BUY_T2></TO_BUY_T2><TO_SOLD_T1>3</TO_SOLD_T1><TO_SOLD_T2></TO_SOLD_T2>" &
                    "<OBJECT_DESC>Arphila</OBJECT_DESC><PARAM_01>rouge</PARAM_01><PARAM_02>1.50</PARAM_02><PARAM_03>0.80</PARAM_03><PARAM_04>1975-06-06</PARAM_04><PARAM_05></PARAM_05>" &
                    "<PARAM_06>500</PARAM_06><PARAM_07>héliogravure</PARAM_07><PARAM_08>Durrens</PARAM_08><PARAM_09>13</PARAM_09><PARAM_10></PARAM_10>" &
                    "<OBJECT_NOTE_COLLECTION>belle</OBJECT_NOTE_COLLECTION><OBJECT_NOTE_TO_BUY></OBJECT_NOTE_TO_BUY><OBJECT_NOTE_TO_SOLD></OBJECT_NOTE_TO_SOLD>" &
                    "<TO_BUY_PRICE>0</TO_BUY_PRICE><TO_SOLD_PRICE>2.00</TO_SOLD_PRICE><COLLECTION_PRICE>1.00</COLLECTION_PRICE></OBJECT>"
        ' The zip goes where the HTTP address for the Android files points, named after the e-mail
        ' typed below.
        Using Fichier = File.Create(Path.Combine(S.Racine, "public", "phila", "export_mc_timbres_jean.dupont@exemple.fr.zip")), Zip As New ZipOutputStream(Fichier)
            Zip.PutNextEntry(New ZipEntry("export_mc_timbres_jean.dupont@exemple.fr.xml"))
            Dim Octets = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><OBJECTS>" & Objet & "</OBJECTS>")
            Zip.Write(Octets, 0, Octets.Length)
        End Using
        ' Three Yes confirmations and a final Ok: four boxes, all with the import title.
        Répondre(MsgBoxResult.Yes, MsgBoxResult.Yes, MsgBoxResult.Yes, MsgBoxResult.Ok)
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 7
                  Fiche.TextBoxAndroidMail.Text = "jean.dupont@exemple.fr"
                  Fiche.Bouton_IMP_ANDROID.PerformClick()
              End Sub)
        Assert.Equal(4, Vues.Where(Function(v) v.StartsWith("Import MC Timbres => PHILA-Collector")).Count)
        ' One object becomes three rows: collection with 2+1=3 copies, 1 used (T2) and value 1.00;
        ' to-buy with TO_BUY_T1 1 as MANCOLISTE and value 0; to-sell with TO_SOLD_T1 3 as
        ' DISPOLISTE and value 2.00.
        Assert.Equal({"MES TIMBRES|1975|12|3|1||1", "MES TIMBRES|1975|12|1|0|MANCOLISTE|0", "MES TIMBRES|1975|12|3|0|DISPOLISTE|2"},
                     Lignes("SELECT Pays, Annee, Numero, NbTbrTotal, NbOblitere, Lot, Valeur FROM Timbres ORDER BY Clef").ToArray)
    End Sub

    <Fact>
    Public Sub O5_L_e_mail_MC_Timbres_saisi_à_l_accueil_est_vérifié_puis_gardé()
        Dim Fiche = Démarrer_En_Ligne()
        ' The address is kept under the Explorer key rather than the program's own; Avant proves
        ' that a bad entry leaves it untouched.
        Dim Avant = Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer", "eMailAndroid", Nothing)
        ' Text for the input box, then Ok for the message that rejects it, which Vues.Last holds.
        Répondre("pas-une-adresse", MsgBoxResult.Ok)
        SurUI(Sub() Lever(Fiche.PictureBox_Accueil, "OnDoubleClick", EventArgs.Empty))
        Assert.StartsWith("E-mail d'identification MC Timbres sous Android", Vues.Last)
        Assert.Equal(Avant, Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer", "eMailAndroid", Nothing))
        Répondre(" Jérôme.Dupont@exemple.fr", MsgBoxResult.Ok)
        SurUI(Sub() Lever(Fiche.PictureBox_Accueil, "OnDoubleClick", EventArgs.Empty))
        ' The leading space is dropped and é and ô are stored unaccented as e and o.
        Assert.Equal("Jerome.Dupont@exemple.fr", Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer", "eMailAndroid", Nothing))
        SurUI(Sub()
                  Assert.Equal("Jerome.Dupont@exemple.fr", Fiche.TextBoxAndroidMail.Text)
                  ' Once stored, the address fills the Android e-mail box and locks it.
                  Assert.False(Fiche.TextBoxAndroidMail.Enabled)
              End Sub)
    End Sub

End Class
