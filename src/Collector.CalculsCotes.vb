' Works against the Timbres database through the shared BddTimbres connection. It writes a
' one-character flag into a stamp's Utilisateur3 field. It totals counts, quotes and values for a
' chosen year of a country or theme and shows them in labels. It moves album photos whose number
' matches no stamp into a temporary folder, then lists duplicated stamp numbers. Other handlers
' set context-menu availability from photo files, make the mouse-over and zoom checkboxes exclude
' each other, and swap help text into an info box; Mise_A_Jour_Image_Perso reopens BddTimbres,
' which the other queries then use.
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.ComponentModel

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the 7th character of the selected stamp's Utilisateur3 text to the first character of
    ''' XPerso, inside a transaction, then replaces the shared connection with a newly opened one.
    ''' </summary>
    Private Sub Mise_A_Jour_Image_Perso(ByVal XPerso As String) ' XPerso : Caractère 7
        ' Only acts while list "C" is selected; any other list leaves the record untouched.
        If Liste_Sélectionnée <> "C" Then Exit Sub
        ' Vérification efficace, y compris si la désignation contient une apostrophe " ' "
        Dim Clef As String = ListBox_Clés_Timbres.Items(Liste_Timbres.SelectedIndex).ToString ' identification du timbre modifié

        ' The Using block disposes BddTimbres when it ends, whether or not the update succeeded,
        ' which is why a new connection is built after End Using.
        Using BddTimbres
            Try
                Dim Return_Utilisateur3 As OleDb.OleDbDataReader ' Déclaration d'une variable de retour de requête

                ' Both the SELECT and the UPDATE are tied to this transaction through the shared
                ' RequeteBddTimbres command, and only the Commit below makes the change permanent.
                ConnectBddTimbres = BddTimbres.BeginTransaction ' Début d'une transaction
                RequeteBddTimbres.Connection = BddTimbres ' Connexion de la requete à la base
                RequeteBddTimbres.Transaction = ConnectBddTimbres ' Les instructions ci-dessous font parties de la transaction

                ' Recherche de la donnée à modifier
                RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & Clef
                Return_Utilisateur3 = RequeteBddTimbres.ExecuteReader
                ' Read moves to the first matching row; GetValue(0) below then reads its
                ' Utilisateur3 value.
                Return_Utilisateur3.Read()

                Dim RtUtil3 As String = Return_Utilisateur3.GetValue(0).ToString
                ' Values of five characters or fewer are replaced whole by a seven-character
                ' default, and a six-character value is padded with "X". For example "ABCDEF"
                ' becomes "ABCDEFX", and with XPerso "P" it becomes "ABCDEFP".
                If RtUtil3.Length <= 5 Then RtUtil3 = "XXXXQ0X"
                If RtUtil3.Length = 6 Then RtUtil3 &= "X"
                ' Mid as a statement overwrites one character in place. Characters after position
                ' 7 are kept.
                Mid(RtUtil3, 7, 1) = XPerso
                ' The reader must be closed before the same command can run the UPDATE.
                Return_Utilisateur3.Close()

                ' Lancement nouvelle requete SQL avec mise à jour pondérateur
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET Utilisateur3 = '" & RtUtil3.Replace("'", "''") & "' WHERE Clef = " & Clef
                RequeteBddTimbres.ExecuteNonQuery()

                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch ex As Exception
                ' Any error is caught here and only the connection is closed; the reopen after End
                ' Using still runs.
                BddTimbres.Close()
            End Try
        End Using

        ' Réactivation de la connexion
        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        ' Later queries in the other methods rely on this reopened BddTimbres.
        BddTimbres.Open()

    End Sub

    ''' <summary>
    ''' Decides which picture menu entries can be used, from the catalogue state, the selected stamp
    ''' and the stamp's photo files on disk.
    ''' </summary>
    Private Sub Picture_ContextMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Picture_ContextMenuStrip.Opening
        ' B_Paint is never changed, so the three items below depend only on whether the files
        ' exist.
        Dim B_Paint As Boolean = True
        Picture_ContextMenuStrip.Enabled = True

        ' The whole menu is disabled when Catal_Collec is 1 or no stamp is selected.
        If Catal_Collec = 1 Then Picture_ContextMenuStrip.Enabled = False
        If Liste_Timbres.SelectedItem = "" Then Picture_ContextMenuStrip.Enabled = False

        ' The second photo is found by lower-casing the path and inserting "-D" before ".jpg",
        ' e.g. "Photos\FR\123.JPG" gives "photos\fr\123-D.jpg". Windows file names ignore case, so
        ' this still finds the file.
        Picture_ContextMenuStrip3.Enabled = B_Paint And (IO.File.Exists(Fichier_Photo) Or IO.File.Exists(Fichier_Photo.ToLower.Replace(".jpg", "-D.jpg")))
        ToolStripMenuItem37.Enabled = B_Paint And IO.File.Exists(Fichier_Photo)
        ToolStripMenuItem40.Enabled = B_Paint And IO.File.Exists(Fichier_Photo.ToLower.Replace(".jpg", "-D.jpg"))

    End Sub

    ''' <summary>
    ''' Every figure is computed by SQL aggregates over Timbres. When a country is chosen it is
    ''' restricted to rows with no Lot, and when a theme is chosen, to rows of that Lot.
    ''' </summary>
    Private Sub CalculsCotes()
        ' Récupère la somme des côtes d'une liste
        Dim SommeCoteNeufMystère As Object  ' Déclaration d'une variable de retour de requête
        Dim Lot_Choisi, Pays_Choisi As String
        Dim Année_Choisie As Integer
        Dim SqlCoteNeuf, SqlCoteTot, SommeValoMystère, SqlCoteAnnée, Count_SqlNbTbrTotal, SqlNbOblitere As OleDb.OleDbCommand ' Déclaration d'une variable de commande SQL
        Dim NbOblitere As Integer

        SqlCoteNeuf = BddTimbres.CreateCommand
        SqlCoteTot = BddTimbres.CreateCommand
        SommeValoMystère = BddTimbres.CreateCommand
        Count_SqlNbTbrTotal = BddTimbres.CreateCommand
        SqlCoteAnnée = BddTimbres.CreateCommand
        SqlNbOblitere = BddTimbres.CreateCommand

        Pays_Choisi = Liste_Pays.SelectedItem
        Lot_Choisi = Liste_Lots_Thèmes.SelectedItem

        ' With no year selected, SelectedItem is Nothing and CInt gives 0, which takes the branch
        ' below.
        Année_Choisie = CInt(Liste_Années.SelectedItem)

        If Année_Choisie = 0 Then
            Label_Titre_Année.Text = "Aucune année sélectionnée."
        Else

            ' Récupère la somme des côtes d'un pays
            If Pays_Choisi <> "" Then

                ' When both a country and a theme are selected, the theme block further down runs
                ' last, so its queries replace these.
                SqlCoteTot.CommandText = "SELECT SUM(NbTbrTotal) FROM Timbres WHERE (Pays = " + GetStringSQL(Pays_Choisi) _
                + ") AND (Lot IS NULL) AND (Annee = " + CType(Année_Choisie, String) + ")"

                SqlNbOblitere.CommandText = "SELECT SUM(NbOblitere) FROM Timbres WHERE (Pays = " + GetStringSQL(Pays_Choisi) _
                + ") AND (Lot IS NULL) AND (Annee = " + CType(Année_Choisie, String) + ")"

                SqlCoteNeuf.CommandText = "SELECT SUM(CoteNeuf) FROM Timbres WHERE (Pays = " + GetStringSQL(Pays_Choisi) _
                + ") AND (Lot IS NULL) AND (Annee = " + CType(Année_Choisie, String) + ")" ' Calcul de la cote totale N**

                ' Each row is valued at the mint quote for its unused copies plus the used quote
                ' for its used copies. For example, CoteNeuf 2, CoteOblitere 0.5, NbTbrTotal 3 and
                ' NbOblitere 1 give 2*2 + 0.5*1 = 4.5. A row with a Null in any of these columns
                ' yields Null and SUM skips it.
                SqlCoteAnnée.CommandText = "SELECT SUM(CoteNeuf*(NbTbrTotal-NbOblitere)+CoteOblitere*NbOblitere) FROM Timbres WHERE (Pays = " + GetStringSQL(Pays_Choisi) _
                + ") AND (Lot IS NULL) AND (Annee = " + CType(Année_Choisie, String) + ")"

                SommeValoMystère.CommandText = "SELECT SUM(Valeur) FROM Timbres WHERE (Pays = " + GetStringSQL(Pays_Choisi) _
                + ") AND (Lot IS NULL) AND (Annee = " + CType(Année_Choisie, String) + ")"

                Count_SqlNbTbrTotal.CommandText = "SELECT COUNT(Clef) FROM Timbres WHERE (Pays = " + GetStringSQL(Pays_Choisi) _
                + ") AND (Lot IS NULL) AND (Annee = " + CType(Année_Choisie, String) + ")"
            End If

            ' Récupère la somme des côtes d'un thème
            If Lot_Choisi <> "" Then

                SqlCoteTot.CommandText = "SELECT SUM(NbTbrTotal) FROM Timbres WHERE (Lot = " + GetStringSQL(Lot_Choisi) _
                + ") AND (Annee = " + CType(Année_Choisie, String) + ")"

                SqlNbOblitere.CommandText = "SELECT SUM(NbOblitere) FROM Timbres WHERE (Lot = " + GetStringSQL(Lot_Choisi) _
                + ") AND (Annee = " + CType(Année_Choisie, String) + ")"

                SqlCoteNeuf.CommandText = "SELECT SUM(CoteNeuf) FROM Timbres WHERE (Lot = " + GetStringSQL(Lot_Choisi) _
                + ") AND (Annee = " + CType(Année_Choisie, String) + ")" ' Calcul de la cote totale N**

                SqlCoteAnnée.CommandText = "SELECT SUM(CoteNeuf*(NbTbrTotal-NbOblitere)+CoteOblitere*NbOblitere) FROM Timbres WHERE (Lot = " + GetStringSQL(Lot_Choisi) _
                + ") AND (Annee = " + CType(Année_Choisie, String) + ")"

                SommeValoMystère.CommandText = "SELECT SUM(Valeur) FROM Timbres WHERE (Lot = " + GetStringSQL(Lot_Choisi) _
                + ") AND (Annee = " + CType(Année_Choisie, String) + ")"

                Count_SqlNbTbrTotal.CommandText = "SELECT COUNT(Clef) FROM Timbres WHERE (Lot = " + GetStringSQL(Lot_Choisi) _
                + ") AND (Annee = " + CType(Année_Choisie, String) + ")"

            End If

            ' SUM returns DBNull when no row matches, so each scalar is first tested and then run
            ' again to read its value, falling back to 0.
            If Not IsDBNull(SqlCoteTot.ExecuteScalar) Then  'Rattrappage bug année nulle. 
                Return_NbTbrTotal = CInt(SqlCoteTot.ExecuteScalar)
            Else
                Return_NbTbrTotal = 0
            End If

            If Not IsDBNull(SqlNbOblitere.ExecuteScalar) Then  'Rattrappage bug année nulle. 
                NbOblitere = CInt(SqlNbOblitere.ExecuteScalar)
            Else
                NbOblitere = 0
            End If
            If Not IsDBNull(SqlCoteNeuf.ExecuteScalar) Then  'Rattrappage bug année nulle. 
                Return_CoteTotale = CDbl(SqlCoteNeuf.ExecuteScalar) ' affichage de la cote totale N**
            Else
                Return_CoteTotale = 0 ' affichage de la cote totale N**
            End If
            If Not IsDBNull(SqlCoteAnnée.ExecuteScalar) Then  'Rattrappage bug année nulle. 
                Return_CoteAnnée = CDbl(SqlCoteAnnée.ExecuteScalar)
            Else
                Return_CoteAnnée = 0
            End If

            If Not IsDBNull(SommeValoMystère.ExecuteScalar) Then
                SommeCoteNeufMystère = SommeValoMystère.ExecuteScalar
            Else
                SommeCoteNeufMystère = 0
            End If

            Dim Query_Count As Integer, NbTimbre As String

            ' COUNT never returns Null, so no DBNull test is needed here. It counts catalogue
            ' rows, while Return_NbTbrTotal sums owned copies: five listed stamps may hold three
            ' owned copies.
            Query_Count = CType(Count_SqlNbTbrTotal.ExecuteScalar, Integer)

            ' The singular wording is used only for exactly one stamp.
            If Query_Count = 1 Then NbTimbre = " timbre référencé" Else NbTimbre = " timbres référencés"

            Label_Titre_Année.Text = "Année sélectionnée, " & CType(Année_Choisie, String) & ", " & CType(Query_Count, String) & NbTimbre
            ' FormatCurrency shows two decimals, puts negatives in parentheses and groups
            ' thousands.
            Label_CoteTot_Année.Text = "Cote totale N** de l'année " & CType(Année_Choisie, String) & " : " & FormatCurrency(Return_CoteTotale, 2, TriState.UseDefault, TriState.True, TriState.True) & "."
            Label_NbTimbres_Année.Text = "Je possède " & CType(Return_NbTbrTotal, String) & " timbre(s) dont " & CType(Return_NbTbrTotal - CInt(NbOblitere), String) & " neuf(s) et " & CType(NbOblitere, String) & " oblitéré(s),"
            Label_CoteAnnée_Collection.Text = "coté(s) à " & FormatCurrency(Return_CoteAnnée, 2, TriState.UseDefault, TriState.True, TriState.True) _
                & ", valorisé(s) à " & FormatCurrency(SommeCoteNeufMystère, 2, TriState.UseDefault, TriState.True, TriState.True) & "."
            ' The average is only shown when there are copies and a positive total value. For
            ' example 12.00 over 4 copies shows 3.00, and with one copy the label reads as a
            ' single value.
            If Return_NbTbrTotal > 0 And SommeCoteNeufMystère > 0 Then
                If Return_NbTbrTotal > 1 Then
                    Label_CoteMoyAnnée_Collection.Text = "Valeur moyenne de chaque timbre : " & FormatCurrency(SommeCoteNeufMystère / Return_NbTbrTotal, 2, TriState.UseDefault, TriState.True, TriState.True) & "."
                Else
                    Label_CoteMoyAnnée_Collection.Text = "Valeur du timbre : " & FormatCurrency(SommeCoteNeufMystère / Return_NbTbrTotal, 2, TriState.UseDefault, TriState.True, TriState.True) & "."
                End If
            Else
                Label_CoteMoyAnnée_Collection.Text = ""
            End If

        End If

    End Sub

    ''' <summary>
    ''' Keeps the mouse-over option and zoom as opposites, then redraws the HTML view of the current
    ''' album tab.
    ''' </summary>
    Private Sub CbSouris_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSouris.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        ' Empêche le zoom lors d'un survol de la souris
        If cbSouris.CheckState = CheckState.Checked Then
            cbZoom.CheckState = CheckState.Unchecked
            Label_Page_Multiple.Text = "L'affichage du timbre au survol de la souris est actif"
        Else
            cbZoom.CheckState = CheckState.Checked
        End If
        ' On tabs other than the first, a disabled zoom box stops the redraw.
        If TabControl_Albums.SelectedIndex > 0 Then
            If cbZoom.Enabled = False Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If
        ' While Start is 0 the redraw is skipped. Each early exit restores the cursor first.
        If Start = 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Tabs 0, 1 and 2 each have their own HTML renderer; any other index redraws nothing.
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        If TabControl_Albums.SelectedIndex = 2 Then AfficheHTMLTimbre()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' For the selected album, moves photo files whose number has no matching stamp into
    ''' Photos\Temp-&lt;album&gt;, then reports stamp numbers that appear more than once for that
    ''' country.
    ''' </summary>
    Private Sub Bouton_Img_NA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Img_NA.Click
        If ListBox_Pays_Lots.SelectedItem = "" Then Exit Sub
        Dim Query_Album As OleDb.OleDbCommand  ' Déclaration d'une variable de commande SQL
        Dim Retour_Album As OleDb.OleDbDataReader  ' Déclaration d'une variable de retour de requête
        Dim NomAlbum, Dossier_Temp As Object

        NomAlbum = ListBox_Pays_Lots.SelectedItem
        Dossier_Temp = "Temp-" & NomAlbum

        ' Création du dossier temporaire s'il n'existe pas.
        If Not Directory.Exists(Dossier_Appli & "\Photos\" & Dossier_Temp) Then Directory.CreateDirectory(Dossier_Appli & "\Photos\" & Dossier_Temp)

        Dim FileInfo As New System.IO.DirectoryInfo(Dossier_Appli + "\Photos\" & NomAlbum)
        Dim FileCount2 As Object = 0
        Dim Query_2 As OleDb.OleDbCommand  ' Déclaration d'une variable de commande SQL
        Dim Return_2 As OleDb.OleDbDataReader  ' Déclaration d'une variable de retour de requête

        ' FileCount2 stays 0 when the album folder is missing, so the method stops before
        ' scanning.
        If Directory.Exists(Dossier_Appli & "\Photos\" & NomAlbum) Then FileCount2 = FileInfo.GetFiles.Length
        If FileCount2 = 0 Then
            MsgBox("Aucun fichier à traiter")
            Exit Sub
        End If
        MsgBox(FileCount2 & " fichier(s) à traiter")

        For Each foundFile In My.Computer.FileSystem.GetFiles(Dossier_Appli + "\Photos\" & NomAlbum)
            My.Application.DoEvents()
            Dim FileName As String
            Dim NomFichier, NumPhoto As String
            Dim nba As String ' Position du dernier "\" dans le chemin

            FileName = foundFile

            ' nba holds the position of the last backslash, found after forward slashes are turned
            ' into backslashes.
            nba = InStrRev(FileName.Replace("/", "\"), "\")
            FileName = Microsoft.VisualBasic.Right(FileName, FileName.ToString.Length - nba - 1)
            NomFichier = FileName
            ' "-D.jpg" is removed before ".jpg", so "12-D.jpg" gives "12" rather than "12-D"; both
            ' photos of a stamp map to the same number.
            NumPhoto = FileName.ToString.Replace("-D.jpg", "").Replace(".jpg", "").Replace(".JPG", "") ', retirer l'extension du fichier

            ' Requete 1 : récupérer la clef
            Query_Album = BddTimbres.CreateCommand
            ' Requete du catalogue initial
            If Liste_Pays.Items.IndexOf(NomAlbum) <> -1 Then
                Query_Album.CommandText = "SELECT Clef FROM Timbres WHERE (Pays = " + GetStringSQL(CType(NomAlbum, String)) _
                + ") AND (Lot is NULL) AND (Numero = " + GetStringSQL(NumPhoto) + ")"
            End If
            ' Requete du catalogue induit
            If Liste_Lots_Thèmes.Items.IndexOf(NomAlbum) <> -1 Then
                ' If the album name is in both the country and theme lists, this theme query
                ' replaces the country one.
                Query_Album.CommandText = "SELECT Clef FROM Timbres WHERE (Lot = " + GetStringSQL(CType(NomAlbum, String)) _
                    + ") AND (Numero = " + GetStringSQL(NumPhoto) + ")"
            End If

            Retour_Album = Query_Album.ExecuteReader

            ' A file is moved only when no row matches its number; matched files stay in the album
            ' folder.
            If Not Retour_Album.HasRows Then ' si NumPhoto n'existe pas dans le Pays ou le lot, transferer la photo vers le dossier temp.
                IO.File.Move(foundFile, Dossier_Appli & "\Photos\" & Dossier_Temp & "\" & NomFichier)
            End If

            ' Each reader is closed before the next loop pass creates a new command on the same
            ' connection.
            Retour_Album.Close()
            Application.DoEvents()
        Next foundFile

        Query_2 = BddTimbres.CreateCommand

        ' The duplicate check only covers the country catalogue (Lot is NULL), even when the album
        ' is a theme.
        Query_2.CommandText = "SELECT DISTINCT Numero FROM Timbres WHERE (Pays = " + GetStringSQL(CType(NomAlbum, String)) _
        + ") AND (Lot is NULL)"

        Return_2 = Query_2.ExecuteReader

        Dim NumPhoto2 As Object = ""
        Dim Count_Query As Object

        Do While Return_2.Read
            ' GetString requires Numero to be stored as text.
            Dim NumDouble As Object = Return_2.GetString(0)

            Dim Count_Query_2 As OleDb.OleDbCommand ' Déclaration d'une variable de commande SQL
            Count_Query_2 = BddTimbres.CreateCommand

            Count_Query_2.CommandText = "SELECT COUNT(Clef) FROM Timbres WHERE (Pays = " + GetStringSQL(CType(NomAlbum, String)) _
            + ") AND (Lot is NULL) AND (Numero = " + GetStringSQL(CType(NumDouble, String)) + ")"

            Count_Query = Count_Query_2.ExecuteScalar

            ' Numbers found more than once are appended with " / " before each, e.g. "12" twice
            ' and "15" twice give " / 12 / 15".
            If Count_Query > 1 Then
                NumPhoto2 = NumPhoto2 & " / " & NumDouble
            End If

        Loop

        MsgBox("Numéro(s) en double : " & NumPhoto2)
        Return_2.Close()

    End Sub

    ''' <summary>
    ''' Runs on MouseEnter despite its name. It saves the current info text in Texte_Temp3 before
    ''' showing the help message.
    ''' </summary>
    Private Sub TextBox_eMailAndroid_Enter(sender As System.Object, e As System.EventArgs) Handles TextBoxAndroidMail.MouseEnter
        Texte_Temp3 = TextBox_InfoPartage.Text
        TextBox_InfoPartage.Text = "Saisir l'E-mail d'identification MC Timbres sous Android, ou celui du compte Google de votre smartphone ou tablette."
    End Sub

End Class
