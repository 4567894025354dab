' Builds the shared-data listing on the Collector form. InitListBdd first checks PingFTP and the
' offline checkbox, then downloads six text lists in turn into the Archives folder: images,
' updates, infos, virtual albums, cotes and catalogues. Each list is parsed into new rows of
' DataGridView_BddImages, and its local copy is deleted. Album and catalogue rows are checked
' against a local TELECHARGEMENTS file of code/value pairs and marked up to date, to update, or
' not imported; each mismatch adds to NbEXEMiseajour. The progress bar and percentage label
' advance between sections, and the ComboBox_Fichier entries end up carrying per-section counts.
#Region "Imports"

Imports System
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.DirectoryServices
Imports System.Net.Sockets
Imports System.Net.Mail
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports DAO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


#End Region

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Déclarations des variables"

#End Region

#Region "Méthodes"
#Region "Méthodes : Initialisation des données"
    ''' <summary>
    ''' Fills the shared-file grid and the section labels of ComboBox_Fichier. Rows are appended
    ''' after whatever the grid already holds, because nothing in this method clears it. The single
    ''' IniReader field is reused for every file, so each section closes it before the next one
    ''' opens it.
    ''' </summary>
    Private Sub InitListBdd()
        Bouton_Actualiser2.Enabled = False
        ' The seven entries are reset to their bare text on every call. The count suffixes added
        ' at L2 therefore replace the old ones instead of piling up.
        ComboBox_Fichier.Items(0) = "Lister tous les fichiers"
        ComboBox_Fichier.Items(1) = "Les albums virtuels"
        ComboBox_Fichier.Items(2) = "Les catalogues"
        ComboBox_Fichier.Items(3) = "Les cotes"
        ComboBox_Fichier.Items(4) = "Les images"
        ComboBox_Fichier.Items(5) = "Les mises à jour"
        ComboBox_Fichier.Items(6) = "Les infos, les albums en PDF"
        TextBox_Erreur.Text = ""

        RecupAccesSite()
        ' When the ping check fails, the error flag is set to "1", the button is re-enabled and
        ' offline mode is forced on. The method then leaves before L2, so the combo entries keep
        ' their bare text without counts.
        If PingFTP = False Then
            TextBox_Erreur.Text = "1"
            Bouton_Actualiser2.Enabled = True
            MsgBox("Le serveur de données partagées est inaccessible." & vbCrLf _
                 & "BELTEBEX-Collector est passé automatiquement en mode" & vbCrLf _
                 & "HORS CONNEXION.", vbExclamation, _
                        "Listing des données partagées IMPOSSIBLE")
            CheckBox_Hors_Connexion.Checked = True
            Exit Sub
        End If

        ' Offline mode also exits before L2, leaving the grid and the combo counts untouched.
        If CheckBox_Hors_Connexion.Checked Then
            MsgBox("BELTEBEX-Collector est en mode HORS CONNEXION." & vbCrLf _
                 & "Désactivez ce mode dans « Configurer / Options de démarrage »" & vbCrLf _
                 & "puis réalisez à nouveau l'actualisation des données partagées.", vbExclamation, _
                        "Listing des données partagées IMPOSSIBLE")
            Bouton_Actualiser2.Enabled = True
            Exit Sub
        End If
        ' The object is declared As Object, so Download is resolved by late binding at run time
        ' rather than checked when the code is compiled.
        Dim FtpServerFunction As Object = New PPWebFunction(Site_ftp, Dossier_ftp, stringUserMdp(0), stringUserMdp(1))
        Dim i As Integer
        ' The counters start as the string "0". If a section is skipped or its file is absent, the
        ' summary at L2 still shows "(x0)".
        Dim Nb_FICHIERS_IMAGES As Object = "0"
        Dim Nb_ALBUMS_VIRTUELS As Object = "0"
        Dim Nb_CATALOGUES As Object = "0"
        Dim Nb_COTES As Object = "0"
        ' NbEXEMiseajour is reset here because the update section sets it and the album and
        ' catalogue sections add to it.
        Me.NbEXEMiseajour = 0
        Dim Nb_INFOS As Object = "0"
        ' Deleting any leftover copy first means the File.Exists test after the download only
        ' succeeds for a file fetched by this call. Every section below follows the same pattern.
        If File.Exists(Dossier_Appli & "\Archives\IMAGES.txt") Then File.Delete(Dossier_Appli & "\Archives\IMAGES.txt")
        FtpServerFunction.Download("IMAGES.txt", Dossier_Appli & "\Archives\IMAGES.txt", False, FtpClient)
        ' After the first download, the values "1" and "2" in TextBox_Erreur both skip all parsing
        ' and reach L2 with every counter at "0". Any other value runs the six sections.
        If TextBox_Erreur.Text = "1" Then
        ElseIf TextBox_Erreur.Text = "2" Then
            GoTo L2
        Else
            ' The bar advances by 25 on each PerformStep, six times in all. Value is put back to 0
            ' at L2.
            ProgressBar_Partage.Step = 25
            ProgressBar_Partage.PerformStep()
            If File.Exists(Dossier_Appli & "\Archives\IMAGES.txt") Then
                IniReader = File.OpenText(Dossier_Appli & "\Archives\IMAGES.txt")
                Nb_FICHIERS_IMAGES = IniReader.ReadLine
                Dim Nature_Image As String = IniReader.ReadLine
                ' Val turns a non-numeric count line into 0, so the loop then adds no rows.
                For i = 1 To Val(Nb_FICHIERS_IMAGES)
                    ' C is read before RowCount grows, so it is the index of the row being
                    ' appended. With 5 rows, C = 5 and the new row is row 5.
                    Dim C As Object = DataGridView_BddImages.RowCount
                    DataGridView_BddImages.RowCount += 1
                    ' Image articles are indented by six spaces, and "IMAGES" is rewritten as
                    ' "Images" in the displayed text.
                    DataGridView_BddImages.Item(1, C).Value = "      " & IniReader.ReadLine.Replace("IMAGES", "Images") 'colonne 1 : Article
                    DataGridView_BddImages.Item(2, C).Value = IniReader.ReadLine 'colonne 2 : Album
                    DataGridView_BddImages.Item(11, C).Value = IniReader.ReadLine 'colonne 11 : Page
                    DataGridView_BddImages.Item(5, C).Value = "      " & IniReader.ReadLine 'colonne 5 : Fichier
                    Dim DateOrigine As String = IniReader.ReadLine
                    ' The one date line feeds two columns. For a line shaped like "DD/MM/YYYY
                    ' hh:mm:ss", column 6 keeps the first 16 characters, "DD/MM/YYYY hh:mm", and
                    ' column 4 keeps the first 10, "DD/MM/YYYY".
                    DataGridView_BddImages.Item(6, C).Value = Strings.Left(DateOrigine, 16) 'colonne 6 : Date / Heure
                    DataGridView_BddImages.Item(4, C).Value = Strings.Left(DateOrigine, 10) 'colonne 4 : Date de modification
                    DataGridView_BddImages.Item(7, C).Value = IniReader.ReadLine 'colonne 7 : Extension
                    DataGridView_BddImages.Item(8, C).Value = IniReader.ReadLine 'colonne 8 : Taille
                    DataGridView_BddImages.Item(9, C).Value = IniReader.ReadLine 'colonne 9 : Formule
                    ' The index is a fixed prefix, then the section tag, then the extension
                    ' column. Two images with the same extension value get the same index.
                    DataGridView_BddImages.Item(0, C).Value = "Peldenor_IMAGES_" + DataGridView_BddImages.Item(7, C).Value 'colonne 0 : Index
                    ' The ninth line of each record is consumed here so that the next iteration
                    ' starts on the next record's article line.
                    Nature_Image = IniReader.ReadLine
                Next
                IniReader.Close()
                File.Delete(Dossier_Appli & "\Archives\IMAGES.txt")
            End If
            Label_Téléchargement.Text = "25 %"
            Label_Téléchargement.Refresh()
            ProgressBar_Partage.PerformStep()

            If File.Exists(Dossier_Appli & "\Archives\MISES-A-JOUR.txt") Then File.Delete(Dossier_Appli & "\Archives\MISES-A-JOUR.txt")
            FtpServerFunction.Download("MISES-A-JOUR.txt", Dossier_Appli & "\Archives\MISES-A-JOUR.txt", False, FtpClient)
            If File.Exists(Dossier_Appli & "\Archives\MISES-A-JOUR.txt") Then
                IniReader = File.OpenText(Dossier_Appli & "\Archives\MISES-A-JOUR.txt")
                ' The header count is stored straight into the member, so its value becomes the
                ' starting total of available updates before albums and catalogues add theirs.
                Me.NbEXEMiseajour = IniReader.ReadLine
                Dim Nature_Image As Object = IniReader.ReadLine
                For i = 1 To Me.NbEXEMiseajour
                    Dim C As Object = DataGridView_BddImages.RowCount
                    DataGridView_BddImages.RowCount += 1
                    DataGridView_BddImages.Item(1, C).Value = IniReader.ReadLine 'colonne 1 : Article
                    DataGridView_BddImages.Item(2, C).Value = IniReader.ReadLine 'colonne 2 : Album
                    DataGridView_BddImages.Item(11, C).Value = IniReader.ReadLine 'colonne 11 : Page
                    DataGridView_BddImages.Item(5, C).Value = IniReader.ReadLine 'colonne 5 : Fichier
                    Dim DateOrigine As String = IniReader.ReadLine
                    DataGridView_BddImages.Item(6, C).Value = Strings.Left(DateOrigine, 16) 'colonne 6 : Date / Heure
                    DataGridView_BddImages.Item(4, C).Value = Strings.Left(DateOrigine, 10) 'colonne 4 : Date de modification
                    DataGridView_BddImages.Item(7, C).Value = IniReader.ReadLine 'colonne 7 : Extension
                    DataGridView_BddImages.Item(8, C).Value = IniReader.ReadLine 'colonne 8 : Taille
                    DataGridView_BddImages.Item(9, C).Value = IniReader.ReadLine 'colonne 9 : Formule
                    ' Unlike the images, the index for update rows embeds the article text between
                    ' the prefix and the extension.
                    DataGridView_BddImages.Item(0, C).Value = "Peldenor_" + DataGridView_BddImages.Item(1, C).Value _
                                                              + "_" + DataGridView_BddImages.Item(7, C).Value 'colonne 0 : Index
                    Dim MAJ As String
                    ' A row is marked up to date only when its file name contains the
                    ' VersionLogiciel text. Any other name is flagged for updating, but that flag
                    ' does not change the counter.
                    If InStr(DataGridView_BddImages.Item(5, C).Value, VersionLogiciel) <> 0 Then
                        MAJ = "A jour"
                    Else
                        MAJ = "A mettre à jour"
                    End If
                    DataGridView_BddImages.Item(10, C).Value = MAJ
                    Nature_Image = IniReader.ReadLine
                Next
                IniReader.Close()
                File.Delete(Dossier_Appli & "\Archives\MISES-A-JOUR.txt")
            End If
            Label_Téléchargement.Text = "50 %"
            Label_Téléchargement.Refresh()
            ProgressBar_Partage.PerformStep()

            If File.Exists(Dossier_Appli & "\Archives\INFOS.txt") Then File.Delete(Dossier_Appli & "\Archives\INFOS.txt")
            FtpServerFunction.Download("INFOS.txt", Dossier_Appli & "\Archives\INFOS.txt", False, FtpClient)
            If File.Exists(Dossier_Appli & "\Archives\INFOS.txt") Then
                IniReader = File.OpenText(Dossier_Appli & "\Archives\INFOS.txt")
                Nb_INFOS = IniReader.ReadLine
                Dim Nature_Image As Object = IniReader.ReadLine
                For i = 1 To Val(Nb_INFOS)
                    Dim C As Object = DataGridView_BddImages.RowCount
                    DataGridView_BddImages.RowCount += 1
                    DataGridView_BddImages.Item(1, C).Value = IniReader.ReadLine 'colonne 1 : Article
                    DataGridView_BddImages.Item(2, C).Value = IniReader.ReadLine 'colonne 2 : Album
                    DataGridView_BddImages.Item(11, C).Value = IniReader.ReadLine 'colonne 11 : Page
                    DataGridView_BddImages.Item(5, C).Value = IniReader.ReadLine 'colonne 5 : Fichier
                    Dim DateOrigine As String = IniReader.ReadLine
                    DataGridView_BddImages.Item(6, C).Value = Strings.Left(DateOrigine, 16) 'colonne 6 : Date / Heure
                    DataGridView_BddImages.Item(4, C).Value = Strings.Left(DateOrigine, 10) 'colonne 4 : Date de modification
                    DataGridView_BddImages.Item(7, C).Value = IniReader.ReadLine 'colonne 7 : Extension
                    DataGridView_BddImages.Item(8, C).Value = IniReader.ReadLine 'colonne 8 : Taille
                    DataGridView_BddImages.Item(9, C).Value = IniReader.ReadLine 'colonne 9 : Formule
                    ' Info rows get no status in column 10. Only updates, albums and catalogues
                    ' fill that column.
                    DataGridView_BddImages.Item(0, C).Value = "Peldenor_INFOS_" + DataGridView_BddImages.Item(7, C).Value 'colonne 0 : Index
                    Nature_Image = IniReader.ReadLine
                Next
                IniReader.Close()
                File.Delete(Dossier_Appli & "\Archives\INFOS.txt")
            End If
            Label_Téléchargement.Text = "75 %"
            Label_Téléchargement.Refresh()

            ' This file is read locally and never downloaded here. Its name depends on the
            ' selected collection index, so with no selection the index is -1 and the name ends in
            ' "--1.txt".
            Dim Fichier_Telechargements As Object = Dossier_Appli & "\Archives\TELECHARGEMENTS-" &
                                                 CheckedList_Collections.SelectedIndex & ".txt"
            ' Row 0 of the array holds the code and row 1 holds the value. Entries grow along the
            ' second dimension because ReDim Preserve can only resize the last dimension of an
            ' array.
            Dim TableauLangues(,) As Object = New Object(1, 0) {}
            Dim NbLangues As Integer = 0
            Dim LangueCourante As Integer = 0
            If File.Exists(Fichier_Telechargements) Then
                IniReader = File.OpenText(Fichier_Telechargements)
                Dim Langues As Object = IniReader.ReadLine
                ' The loop stops at the first blank line. It also stops at end of file, since the
                ' Nothing returned by ReadLine compares equal to "".
                Do While Langues <> ""
                    Dim Choix() As Object
                    Choix = Split(Langues, "/")

                    TableauLangues(0, LangueCourante) = Choix(0)
                    TableauLangues(1, LangueCourante) = Choix(1)
                    LangueCourante += 1
                    ' The array always keeps one unused column past the last entry read.
                    ReDim Preserve TableauLangues(1, LangueCourante)
                    Langues = IniReader.ReadLine
                Loop
                IniReader.Close()
                ' NbLangues is the index of the last filled column. Lines "AB/3" and "CD/4" give
                ' LangueCourante = 2 and NbLangues = 1. A missing file leaves NbLangues at 0 with
                ' one empty column; a file whose first line is blank gives -1, so the matching
                ' loops below never run.
                NbLangues = LangueCourante - 1
            End If
            ProgressBar_Partage.PerformStep()

            If File.Exists(Dossier_Appli & "\Archives\ALBUMS.txt") Then File.Delete(Dossier_Appli & "\Archives\ALBUMS.txt")
            FtpServerFunction.Download("ALBUMS.txt", Dossier_Appli & "\Archives\ALBUMS.txt", False, FtpClient)
            If File.Exists(Dossier_Appli & "\Archives\ALBUMS.txt") Then
                IniReader = File.OpenText(Dossier_Appli & "\Archives\ALBUMS.txt")
                Nb_ALBUMS_VIRTUELS = IniReader.ReadLine
                Dim Nature_Image As Object = IniReader.ReadLine
                For i = 1 To Val(Nb_ALBUMS_VIRTUELS)
                    Dim C As Object = DataGridView_BddImages.RowCount
                    DataGridView_BddImages.RowCount += 1

                    Dim Chemin_Image As String = IniReader.ReadLine

                    DataGridView_BddImages.Item(1, C).Value = Chemin_Image 'colonne 1 : Article
                    Dim Album As String = IniReader.ReadLine
                    ' Album numbers above 99 are reduced by 100 before being shown and compared,
                    ' so "104" becomes "4". A non-numeric album line makes CInt throw.
                    If CInt(Album) > 99 Then Album = CStr(CInt(Album) - 100)
                    DataGridView_BddImages.Item(2, C).Value = Album 'colonne 2 : Album
                    DataGridView_BddImages.Item(11, C).Value = IniReader.ReadLine 'colonne 11 : Page
                    DataGridView_BddImages.Item(5, C).Value = IniReader.ReadLine 'colonne 5 : Fichier
                    Dim DateOrigine As String = IniReader.ReadLine
                    DataGridView_BddImages.Item(6, C).Value = Strings.Left(DateOrigine, 16) 'colonne 6 : Date / Heure
                    DataGridView_BddImages.Item(4, C).Value = Strings.Left(DateOrigine, 10) 'colonne 4 : Date de modification
                    DataGridView_BddImages.Item(7, C).Value = IniReader.ReadLine 'colonne 7 : Extension
                    DataGridView_BddImages.Item(8, C).Value = IniReader.ReadLine 'colonne 8 : Taille
                    Chemin_Image = IniReader.ReadLine
                    DataGridView_BddImages.Item(9, C).Value = Chemin_Image 'colonne 9 : Formule
                    Dim Bouclage As Object
                    ' The formula is upper-cased and split on ", " into codes that are matched
                    ' against row 0 of TableauLangues. This means the codes in the TELECHARGEMENTS
                    ' file must be upper case to match.
                    Dim Langues() As Object = Split(Chemin_Image.ToUpper, ", ")
                    Dim B As Integer
                    Bouclage = False
                    For B = 0 To Langues.Length - 1
                        For LangueCourante = 0 To NbLangues
                            ' A matching code compares the album number, as text, with the stored
                            ' value. Equal values mean up to date; otherwise the row needs
                            ' updating and NbEXEMiseajour grows by one for that code.
                            If Langues(B) = TableauLangues(0, LangueCourante) Then
                                If Album = TableauLangues(1, LangueCourante) Then
                                    Chemin_Image = "A jour"
                                Else
                                    Chemin_Image = "A mettre à jour"
                                    NbEXEMiseajour += 1
                                End If
                                ' Setting the loop variable to NbLangues makes Next step past the
                                ' limit, ending the inner search at the first match for this code.
                                LangueCourante = NbLangues
                                Bouclage = True
                            End If
                        Next
                    Next
                    ' Only the last matched code decides an album's status. With codes "ab, cd",
                    ' table AB/3 and CD/4 and album "4", AB adds 1 to the counter but CD then sets
                    ' "A jour", so column 10 shows "A jour" while the count still rose.
                    If Bouclage = False Then Chemin_Image = "Non importé"
                    DataGridView_BddImages.Item(0, C).Value = "Peldenor_ALBUM-VIRTUEL_" + DataGridView_BddImages.Item(7, C).Value
                    'colonne 0 : Index
                    DataGridView_BddImages.Item(10, C).Value = Chemin_Image
                    Nature_Image = IniReader.ReadLine
                Next
                IniReader.Close()
                File.Delete(Dossier_Appli & "\Archives\ALBUMS.txt")
            End If
            ' The percentage texts are fixed per section: 25, 50, 75, 87, 100, then "Actualisé"
            ' after the catalogues.
            Label_Téléchargement.Text = "87 %"
            Label_Téléchargement.Refresh()
            ProgressBar_Partage.PerformStep()

            If File.Exists(Dossier_Appli & "\Archives\COTES.txt") Then File.Delete(Dossier_Appli & "\Archives\COTES.txt")
            FtpServerFunction.Download("COTES.txt", Dossier_Appli & "\Archives\COTES.txt", False, FtpClient)
            If File.Exists(Dossier_Appli & "\Archives\COTES.txt") Then
                IniReader = File.OpenText(Dossier_Appli & "\Archives\COTES.txt")
                Nb_COTES = IniReader.ReadLine
                Dim Nature_Image As Object = IniReader.ReadLine
                For i = 1 To Val(Nb_COTES)
                    Dim C As Object = DataGridView_BddImages.RowCount
                    DataGridView_BddImages.RowCount += 1
                    DataGridView_BddImages.Item(1, C).Value = IniReader.ReadLine 'colonne 1 : Article
                    DataGridView_BddImages.Item(2, C).Value = IniReader.ReadLine 'colonne 2 : Album
                    DataGridView_BddImages.Item(11, C).Value = IniReader.ReadLine 'colonne 11 : Page
                    DataGridView_BddImages.Item(5, C).Value = IniReader.ReadLine 'colonne 5 : Fichier
                    Dim DateOrigine As String = IniReader.ReadLine
                    DataGridView_BddImages.Item(6, C).Value = Strings.Left(DateOrigine, 16) 'colonne 6 : Date / Heure
                    DataGridView_BddImages.Item(4, C).Value = Strings.Left(DateOrigine, 10) 'colonne 4 : Date de modification
                    DataGridView_BddImages.Item(7, C).Value = IniReader.ReadLine 'colonne 7 : Extension
                    DataGridView_BddImages.Item(8, C).Value = IniReader.ReadLine 'colonne 8 : Taille
                    DataGridView_BddImages.Item(9, C).Value = IniReader.ReadLine 'colonne 9 : Formule
                    ' Cote rows build their index from the article and the extension, like update
                    ' rows, and leave column 10 empty.
                    DataGridView_BddImages.Item(0, C).Value = "Peldenor_" + DataGridView_BddImages.Item(1, C).Value _
                                                              + "_" + DataGridView_BddImages.Item(7, C).Value
                    'colonne 0 : Index
                    Nature_Image = IniReader.ReadLine
                Next
                IniReader.Close()
                File.Delete(Dossier_Appli & "\Archives\COTES.txt")
            End If
            Label_Téléchargement.Text = "100 %"
            Label_Téléchargement.Refresh()
            ProgressBar_Partage.PerformStep()

            If File.Exists(Dossier_Appli & "\Archives\CATALOGUES.txt") Then _
                File.Delete(Dossier_Appli & "\Archives\CATALOGUES.txt")
            FtpServerFunction.Download("CATALOGUES.txt", Dossier_Appli & "\Archives\CATALOGUES.txt", False, _
                FtpClient)
            If File.Exists(Dossier_Appli & "\Archives\CATALOGUES.txt") Then
                IniReader = File.OpenText(Dossier_Appli & "\Archives\CATALOGUES.txt")
                Nb_CATALOGUES = IniReader.ReadLine
                Dim Nature_Image As Object = IniReader.ReadLine
                For i = 1 To Val(Nb_CATALOGUES)
                    Dim C As Object = DataGridView_BddImages.RowCount
                    DataGridView_BddImages.RowCount += 1
                    Dim Chemin_Image As String = IniReader.ReadLine
                    DataGridView_BddImages.Item(1, C).Value = Chemin_Image 'colonne 1 : Article
                    Dim Album As String = IniReader.ReadLine
                    ' Catalogue album numbers get the same above-99 reduction as virtual albums,
                    ' and they are parsed and matched the same way.
                    If CInt(Album) > 99 Then Album = CStr(CInt(Album) - 100)
                    DataGridView_BddImages.Item(2, C).Value = Album 'colonne 2 : Album
                    DataGridView_BddImages.Item(11, C).Value = IniReader.ReadLine 'colonne 11 : Page
                    DataGridView_BddImages.Item(5, C).Value = IniReader.ReadLine 'colonne 5 : Fichier
                    Dim DateOrigine As String = IniReader.ReadLine
                    DataGridView_BddImages.Item(6, C).Value = Strings.Left(DateOrigine, 16) 'colonne 6 : Date / Heure
                    DataGridView_BddImages.Item(4, C).Value = Strings.Left(DateOrigine, 10) 'colonne 4 : Date de modification
                    DataGridView_BddImages.Item(7, C).Value = IniReader.ReadLine 'colonne 7 : Extension
                    DataGridView_BddImages.Item(8, C).Value = IniReader.ReadLine 'colonne 8 : Taille
                    Chemin_Image = IniReader.ReadLine 'colonne 9 : Formule
                    DataGridView_BddImages.Item(9, C).Value = Chemin_Image
                    Dim Bouclage As Object
                    Dim Langues() As Object = Split(Chemin_Image.ToUpper, ", ")
                    Dim B As Integer
                    Bouclage = False
                    For B = 0 To Langues.Length - 1
                        For LangueCourante = 0 To NbLangues
                            If Langues(B) = TableauLangues(0, LangueCourante) Then
                                If Album = TableauLangues(1, LangueCourante) Then
                                    Chemin_Image = "A jour"
                                    ' Unlike albums, catalogues also store each matched code's
                                    ' status in place of the code itself. This lets the check
                                    ' below see every code, not just the last one.
                                    Langues(B) = "A jour"
                                Else
                                    Chemin_Image = "A mettre à jour"
                                    NbEXEMiseajour += 1
                                    Langues(B) = "A mettre à jour"
                                End If
                                LangueCourante = NbLangues
                                Bouclage = True
                            End If
                        Next
                    Next
                    If Bouclage = False Then Chemin_Image = "Non importé"
                    DataGridView_BddImages.Item(0, C).Value = "Peldenor_CATALOGUE_" + DataGridView_BddImages.Item(7, C).Value
                    'colonne 0 : Index
                    If Langues.Length > 1 Then
                        For B = 0 To Langues.Length - 1
                            If Langues(B) = "A mettre à jour" Then
                                DataGridView_BddImages.Item(10, C).Value = "A mettre à jour"
                                ' Setting B to its limit ends the loop after the first outdated
                                ' code, so later codes cannot overwrite column 10.
                                B = Langues.Length - 1
                            Else
                                DataGridView_BddImages.Item(10, C).Value = Chemin_Image
                            End If
                        Next B
                    Else
                        DataGridView_BddImages.Item(10, C).Value = Chemin_Image
                    End If
                    Nature_Image = IniReader.ReadLine
                Next
                IniReader.Close()
                File.Delete(Dossier_Appli & "\Archives\CATALOGUES.txt")
            End If
            Label_Téléchargement.Text = "Actualisé"
            Label_Téléchargement.Refresh()
        End If
' Both the normal path and the error-flag "2" path converge here to reset the bar and write the
' counts.
L2:
        DataGridView_BddImages.ClearSelection()
        ProgressBar_Partage.Value = 0
        ' The counts shown are the header values read from each file, not the number of rows
        ' actually added.
        ComboBox_Fichier.Items(4) = ComboBox_Fichier.Items(4) & " (x" & Nb_FICHIERS_IMAGES & ")"
        ComboBox_Fichier.Items(5) = ComboBox_Fichier.Items(5) & " (x" & Me.NbEXEMiseajour & ")"
        ComboBox_Fichier.Items(6) = ComboBox_Fichier.Items(6) & " (x" & Nb_INFOS & ")"
        ComboBox_Fichier.Items(1) = ComboBox_Fichier.Items(1) & " (x" & Nb_ALBUMS_VIRTUELS & ")"
        ' Here + concatenates because both operands hold strings.
        ComboBox_Fichier.Items(3) = ComboBox_Fichier.Items(3) + " (x" + Nb_COTES + ")"
        ComboBox_Fichier.Items(2) = ComboBox_Fichier.Items(2) & " (x" & Nb_CATALOGUES & ")"
        ' The total is 1 plus the image, info, cote, catalogue and album counts; the update count
        ' is not included. For 3, 2, 0, 1 and 4, the text becomes "(x11)".
        ComboBox_Fichier.Items(0) = ComboBox_Fichier.Items(0) & " (x" &
                                    Trim(Val(1) + Val(Nb_FICHIERS_IMAGES) + Val(Nb_INFOS) + Val(Nb_COTES) + _
                                         Val(Nb_CATALOGUES) + Val(Nb_ALBUMS_VIRTUELS)) & ")"
        ' Any positive total writes the orange-red notice on Label77. A zero total writes the grey
        ' text on Label79 instead, leaving Label77 unchanged.
        If Me.NbEXEMiseajour > 0 Then
            Me.Label77.ForeColor = Color.OrangeRed
            Me.Label77.Text = "1 mise à jour disponible"
        Else
            Me.Label79.ForeColor = Color.FromArgb(80, 80, 80)
            Me.Label79.Text = "Catalogues à jour"
        End If

        'les actualisations de données partagées ont été réalisées.
        Bouton_Actualiser2.Enabled = True
        ' The button is re-enabled only on this path and on the two early exits above.
        Exit Sub

    End Sub
#End Region
#End Region

End Class
