' Event handlers of the main form for the account area, the picture-size field and an image
' filter, plus a command that copies the stamps of the selected years into MANCOLISTE rows. The
' size field's KeyPress handler reshapes Panel_Pochette and screens characters, writing its
' warning to Label_Photo, whose TextChanged handler shows the next text in bold red whenever
' En_Rouge was set beforehand. The avatar handler moves the current AVATAR-MC.JPG to
' AVATAR-SAUVE.JPG while it crops, resizes and re-saves the chosen JPG, and puts the backup back
' if the user declines. ComboBox_Répertoires_Enter fills ComboBox_Filtrer_Import_Bourse and
' ListBox_Catalogues in step, and the combo's SelectedIndexChanged handler relies on one index
' naming the same row in both. The MANCOLISTE command runs one OleDb transaction per selected year
' on the shared BddTimbres connection and reopens that connection after each year.
Imports System.Data.OleDb
Imports DAO
Imports System.IO
Imports System.IO.File

Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Déclaration des variables"

#End Region

#Region "Appel des fenêtres"

    ''' <summary>
    ''' KeyPress is raised before the typed key reaches the text, so Valider3 and the Enter branch
    ''' both see the text as it was before this key. Any exception, such as a side too large for
    ''' Integer, ends the handler without a message.
    ''' </summary>
    Private Sub ComboBox_Numero3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox_Numero3.KeyPress

        Try
            Dim Valider3 As String = Trim(ComboBox_Numero3.Text.ToLower.Replace(" ", ""))
            Dim ix
            Dim FormatValide As Boolean = True

            ' Formatage incorrect
            If InStr(Valider3, "x") = 0 OrElse Valider3.EndsWith("x") Then
                ' While the text has no x, or ends with one, the dimensions below are not read.
                ' The character filter below still runs.
                Label_Alerte_Pochette.Text = "Format 300x300 maxi"
                FormatValide = False
            Else
                Label_Alerte_Pochette.Text = ""
            End If

            ' Retourne au format d'origine
            If e.KeyChar = Chr(13) AndAlso FormatValide Then
                Dim Taille As Object
                ' Only the first two parts are read, so "300x200x5" is sized as 300x200. "x300"
                ' passes the format test but has an empty first part.
                Taille = Split(Trim(ComboBox_Numero3.Text.ToLower.Replace(" ", "")), "x")
                ' Non-numeric parts leave both sides at 0, so the proposed dimensions are put back.
                Dim Largeur As Integer = 0
                Dim Hauteur As Integer = 0
                If IsNumeric(Taille(0)) And IsNumeric(Taille(1)) Then Largeur = Taille(0) : Hauteur = Taille(1)

                ' Both sides must be larger than 3 pixels.
                If Largeur > 3 And Hauteur > 3 Then

                    ' Portrait or square: the height is fixed at 324, the width is scaled and the
                    ' panel is centred on x = 303. For example, 200x300 gives a ratio of 0.667, a
                    ' width of 216, a left edge of 303 - 108 = 195 and a top of 50.
                    If Largeur / Hauteur <= 1 Then
                        Panel_Pochette.Size = New Size(324 * (Largeur / Hauteur), 324)
                        Panel_Pochette.Location = New Point(303 - (324 * (Largeur / Hauteur)) / 2, 50)
                    Else
                        ' Landscape: the width is fixed at 324 with its left edge at 140, and the
                        ' height is scaled and centred on y = 212. For example, 300x150 gives a
                        ' height of 162 and a top of 212 - 81 = 131.
                        Panel_Pochette.Size = New Size(324, 324 * (Hauteur / Largeur))
                        Panel_Pochette.Location = New Point(140, 212 - (324 * (Hauteur / Largeur)) / 2)
                    End If
                Else
                    ComboBox_Numero3.Text = TextBox_DimensionsProposées.Text
                End If
            End If

            ' Vérifie les caractères autorisés ou interdits
            ix = 0
            ' Each of the ten characters \ / : * ? " < > | ' is replaced by Chr(0) and flagged.
            ' The warning goes to Label_Photo, whose TextChanged handler applies its style.
            If e.KeyChar = "/" Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(92) Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(58) Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(42) Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(63) Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(34) Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(60) Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(62) Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(124) Then e.KeyChar = Chr(0) : ix = 1
            If e.KeyChar = Chr(39) Then e.KeyChar = Chr(0) : ix = 1
            If ix = 1 Then Label_Photo.Text = "Caractères \ / : * ? " & Chr(34) & "< >|' interdit."

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The style is applied once per setting of the flag. When En_Rouge is True, the new text turns
    ''' bold red and the flag is cleared, so any later change reverts to regular black. A caller
    ''' wanting red text must set En_Rouge before assigning Text.
    ''' </summary>
    Private Sub Label_Photo_TextChanged(sender As Object, e As EventArgs) Handles Label_Photo.TextChanged

        If En_Rouge = True Then
            Label_Photo.Font = New Font(Label_Photo.Font, FontStyle.Bold)
            Label_Photo.ForeColor = Color.Red
            En_Rouge = False
        Else
            Label_Photo.Font = New Font(Label_Photo.Font, FontStyle.Regular)
            Label_Photo.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' An empty or blank answer, which InputBox also returns on Cancel, clears and re-enables
    ''' TextBoxAndroidMail and shows only the activation line. Otherwise the answer is de-accented
    ''' and validated, and it is saved only if it is accepted.
    ''' </summary>
    Private Sub PictureBox4_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox_Accueil.DoubleClick

        Label_ExportMC.Visible = False
        Dim EMail = InputBox("Réinitialiser l'E-mail d'identification MC Timbres ou celui de votre compte Google sur votre appareil mobile." & vbCrLf & "Saisir un E-mail ou laisser vide si vous n'utilisez pas l'application Android.", "Réinitialiser votre E-mail MC Timbres sous Android", Me.TextBoxAndroidMail.Text)
        If String.IsNullOrEmpty(Trim(EMail)) = True Then
            TextBoxAndroidMail.Enabled = True
            TextBoxAndroidMail.Text = ""
            TextBox_Compte_Utilisateur.Text = vbCrLf & "MC Timbres : Activé"
            Exit Sub
        End If

        Dim Word As String = EMail
        Dim A ' Caractères accentués
        Dim B ' Caractères sans accents
        Dim C ' Lettre accentuée prise dans la chaîne
        Dim D ' Lettre non accentuée prise dans la chaîne *

        A = "ÀÁÂÃÄÅàáâãäåÒÓÔÕÖØòóôõöøÈÉÊËèéêëÌÍÎÏìíîïÙÚÛÜùúûüÿÑñÇç"
        B = "AAAAAAaaaaaaOOOOOOooooooEEEEeeeeIIIIiiiiUUUUuuuuyNnCc"

        For i = 1 To 53
            C = Mid(A, i, 1) : D = Mid(B, i, 1)
            Word = Word.Replace(C, D) 'remplace
        Next
        ' Supprime les espaces devant et derrière.
        Word = Trim(Word)
        EMail = Word

        TextBoxAndroidMail.Text = EMail
        If InStr(TextBoxAndroidMail.Text, "@") < InStrRev(TextBoxAndroidMail.Text, ".") And (TextBoxAndroidMail.Text.Length - InStrRev(TextBoxAndroidMail.Text, ".")) < 2 _
            Or InStr(TextBoxAndroidMail.Text, "@") = 0 Or InStr(TextBoxAndroidMail.Text, ".") = 0 _
            Or InStr(Microsoft.VisualBasic.Right(TextBoxAndroidMail.Text, 5), ".") = 0 Then
            MsgBox("Votre E-mail MC Timbres sur appareil mobile est invalide. Vous pourrez renseigner votre identifiant MC Timbres ou l'adresse E-mail du compte Google de votre smartphone ou tablette au prochain démarrage.", MsgBoxStyle.Exclamation, "E-mail d'identification MC Timbres sous Android")
        Else

            ' Only an accepted address is written to eMailAndroid under sRegExplorer. The account
            ' box shows it with the activation line whatever ActiverPREMIUM returns, and a
            ' non-empty return only adds the success message.
            My.Computer.Registry.SetValue(sRegExplorer, "eMailAndroid", Me.TextBoxAndroidMail.Text)
            Dim _reponse = ActiverPREMIUM()
            If _reponse <> "" Then
                MsgBox("Votre application MC Timbres sur appareil mobile a été activée avec succès." & vbCrLf & "Votre E-mail d'identification à saisir dans MC Timbres est" & vbCrLf & "« " & TextBoxAndroidMail.Text & " »", MsgBoxStyle.Information, "Application MC Timbres sous Android")
            End If
            TextBox_Compte_Utilisateur.Text = TextBoxAndroidMail.Text
            TextBox_Compte_Utilisateur.Text += vbCrLf & "MC Timbres : Activé"
        End If

        ' This line is reached after both a refused and an accepted address, so the box is locked
        ' even after an invalid entry while still holding the cleaned text.
        TextBoxAndroidMail.Enabled = False

    End Sub

    ''' <summary>
    ''' The empty check runs before Trim, so an answer of only spaces passes and is applied as an
    ''' empty name. Names are cut to 20 characters and copied to TextBox_Utilisateur before
    ''' Bouton_Renommer_Utilisateur_Click is called.
    ''' </summary>
    Private Sub Label_Compte_Click(sender As Object, e As EventArgs) Handles Label_Compte.Click

        Dim Rep = InputBox("Saisir votre Pseudo : " & vbCrLf & "(20 caractères maximum)", "Modifier votre nom d'utilisateur PHILA-Collector", Label_Compte.Text)
        If Rep = "" Or Rep = "Pseudo à renseigner" Then Exit Sub

        Rep = Trim(Rep)
        If Rep.Length > 20 Then Rep = Mid(Rep, 1, 20)
        Label_Compte.Text = Rep
        TextBox_Utilisateur.Text = Rep
        Bouton_Renommer_Utilisateur_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' AVATAR-MC.JPG is the current avatar and AVATAR-SAUVE.JPG holds the previous one while the
    ''' user decides; AVATAR.JPG is only deleted here. Cancelling leaves FileName empty, and picking
    ''' either of the first two files exits without any change.
    ''' </summary>
    Private Sub PictureBox_Avatar_Click(sender As Object, e As EventArgs) Handles PictureBox_Avatar.Click

        Dim FichierAvatar_MC = Dossier_Appli & "\Photos\AVATAR-MC.JPG"
        Dim Fichier_NouvelAvatar = Dossier_Appli & "\Photos\AVATAR.JPG"
        Dim Fichier_AvatarSauve = Dossier_Appli & "\Photos\AVATAR-SAUVE.JPG"
        Dim Fichier_Avatar_Retenu As String

        If Exists(Fichier_NouvelAvatar) = True Then Delete(Fichier_NouvelAvatar)
        OpenFileDialog1.InitialDirectory = Dossier_Appli & "\Photos\"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Image JPG (*.jpg)|*.jpg"
        OpenFileDialog1.Title = "Affecter une image à votre Avatar :"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.ShowDialog()
        Fichier_Avatar_Retenu = OpenFileDialog1.FileName

        If Fichier_Avatar_Retenu = "" Then
            Exit Sub
        End If

        If Fichier_Avatar_Retenu = FichierAvatar_MC Then Exit Sub
        If Fichier_Avatar_Retenu = Fichier_AvatarSauve Then Exit Sub

        ' The current avatar is moved to the backup slot by a copy then a delete before the chosen
        ' file is copied over it, so a decode failure or a No answer can restore it.
        If Exists(Fichier_AvatarSauve) = True Then Delete(Fichier_AvatarSauve)
        If Exists(FichierAvatar_MC) = True Then
            Copy(FichierAvatar_MC, Fichier_AvatarSauve)
            Delete(FichierAvatar_MC)
        End If
        Copy(Fichier_Avatar_Retenu, FichierAvatar_MC)

        If Exists(FichierAvatar_MC) = True Then

            PictureBox_Avatar.Image = My.Resources.contour
            PictureBox_Avatar.BackgroundImageLayout = ImageLayout.Stretch
            Dim Taille = 160
            Dim Resol = New Size(Taille, Taille)
            Dim Forme As New FileStream(FichierAvatar_MC, FileMode.Open)
            Dim Image As Object
            Try
                ' The Bitmap copy no longer depends on the stream, which lets Forme be closed at
                ' once. On a decode error, the copied file is removed and the backup is moved
                ' back.
                Image = New Bitmap(Bitmap.FromStream(Forme))
                Forme.Close()
            Catch ex As Exception
                Forme.Close()
                Delete(FichierAvatar_MC)
                If Exists(Fichier_AvatarSauve) = True Then File.Move(Fichier_AvatarSauve, FichierAvatar_MC)
                MsgBox("Une erreur est intervenue lors de l'affichage de l'image " & vbCrLf & "...\Photos\AVATAR-MC.JPG qui semble corrompue.", MsgBoxStyle.Exclamation, "Erreur d'accès aux images")
                Exit Sub
            End Try
            Dim ImageLargeur, ImageHauteur As Integer
            ImageLargeur = Image.Width
            ImageHauteur = Image.Height
            Dim Left As Integer = 0
            Dim Top As Integer = 0

            ' This takes the centred square. A 400x300 image gives Left 50 and a 300x300 square,
            ' while a 300x400 image skips this test and gives Top 50. The halving becomes an
            ' Integer with banker's rounding, so a difference of 101 gives 50.
            If ImageLargeur >= ImageHauteur Then

                Left = ((ImageLargeur - ImageHauteur) / 2)
                ImageLargeur = ImageHauteur
            End If

            If ImageLargeur < ImageHauteur Then
                Top = ((ImageHauteur - ImageLargeur) / 2)
                ImageHauteur = ImageLargeur
            End If

            ' The square is scaled to 160x160, merged with contour_rond and saved over
            ' AVATAR-MC.JPG with setting 90. It is then reloaded as the preview behind the contour
            ' image.
            Dim Image_Rognee As Bitmap = RognerImage(Image, Left, Top, ImageLargeur, ImageHauteur)
            Dim Img As Bitmap = RedimImage(Image_Rognee, Taille, Taille)
            Dim bmp As Bitmap = Merging_Images(Img, My.Resources.contour_rond)
            SaveJPGWithCompressionSetting(bmp, FichierAvatar_MC, 90)
            Dim Forme9 As New FileStream(FichierAvatar_MC, FileMode.Open)
            Try
                PictureBox_Avatar.BackgroundImage = New Bitmap(System.Drawing.Image.FromStream(Forme9))
                Forme9.Close()
            Catch ex As Exception
                Forme9.Close()
                MsgBox("Une erreur est intervenue lors de l'affichage de l'image " & vbCrLf & "...\Photos\AVATAR-MC.JPG qui semble corrompue.", MsgBoxStyle.Exclamation, "Erreur d'accès aux images")
            End Try

            ' The file is already replaced when this question is asked. No restores the backup when
            ' one exists, and otherwise removes the new file.
            Dim Reponse = MsgBox("Remplacer votre Avatar PHILA-Collector par l'image sélectionnée ?", vbQuestion + vbYesNo, "Affecter une nouvelle image d'Avatar")
            ' On No, the preview reverts to the backup before the file swap, and with no backup
            ' the preview is cleared.
            If Reponse = vbNo Then
                If Exists(Fichier_AvatarSauve) = True Then
                    Dim Forme8 As New FileStream(Fichier_AvatarSauve, FileMode.Open)
                    Try
                        PictureBox_Avatar.BackgroundImage = New Bitmap(System.Drawing.Image.FromStream(Forme8))
                        Forme8.Close()
                    Catch ex As Exception
                        Forme8.Close()
                        MsgBox("Une erreur est intervenue lors de l'affichage de l'image " & vbCrLf & "...\Photos\AVATAR-MC.JPG qui semble corrompue.", MsgBoxStyle.Exclamation, "Erreur d'accès aux images")
                    End Try
                    If Exists(FichierAvatar_MC) = True Then
                        Delete(FichierAvatar_MC)
                        File.Move(Fichier_AvatarSauve, FichierAvatar_MC)
                    End If
                Else
                    PictureBox_Avatar.BackgroundImage = Nothing
                    Delete(FichierAvatar_MC)
                End If
            Else
                ' Yes keeps the new file, leaves the backup in place, and shows the avatar on
                ' PictureBox_Accueil with contour_rond on top.
                Dim Forme7 As New FileStream(FichierAvatar_MC, FileMode.Open)
                Try
                    PictureBox_Accueil.BackgroundImageLayout = ImageLayout.Zoom
                    PictureBox_Accueil.BackgroundImage = New Bitmap(System.Drawing.Image.FromStream(Forme7))
                    PictureBox_Accueil.Image = My.Resources.contour_rond
                    Forme7.Close()
                Catch ex As Exception
                    Forme7.Close()
                    MsgBox("Une erreur est intervenue lors de l'affichage de l'image " & vbCrLf & "...\Photos\AVATAR-MC.JPG qui semble corrompue.", MsgBoxStyle.Exclamation, "Erreur d'accès aux images")
                End Try
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' This tests only My.Computer.Network.IsAvailable, which reports whether some network
    ''' connection is up, not whether a server answers. On False it warns and resets the cursor, so
    ''' a caller that set WaitCursor is not left with it.
    ''' </summary>
    Public Function IsInternetActif() As Boolean

        Try
            If My.Computer.Network.IsAvailable = False Then
                MsgBox("Aucune connexion à Internet détectée ou le transfert FTP est bloqué. L'espace de téléchargement est actuellement inaccessible, ou votre connexion internet n'est pas activée. Windows ou un autre logiciel peut aussi bloquer l'accès FTP à Internet.", MsgBoxStyle.Exclamation, "Connexion à Internet")
                Cursor = Cursors.Default
                Return (False)
            Else
                Return (True)
            End If
        Catch ex As Exception
            Return (False)
        End Try

    End Function

#Region "Formulaire de Recherche d'images"

    ''' <summary>
    ''' ComboBox_Répertoires_Enter fills ListBox_Catalogues in step with this combo, so the same
    ''' index selects the matching entry. Index 0 pairs "Tous les objets" with "*".
    ''' </summary>
    Private Sub ComboBox_Filtrer_Import_Bourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Filtrer_Import_Bourse.SelectedIndexChanged

        If ComboBox_Filtrer_Import_Bourse.SelectedIndex = -1 Then Exit Sub
        If ListBox_Catalogues.Items.Count = 0 Then Exit Sub
        ListBox_Catalogues.SelectedIndex = ComboBox_Filtrer_Import_Bourse.SelectedIndex

    End Sub

    ''' <summary>
    ''' Despite its name, this takes a Boolean rather than event arguments. True, Start = 0 or an
    ''' empty grid leave both lists untouched. Otherwise both lists are rebuilt with a header entry
    ''' followed by one entry per usable row, which keeps their indices aligned.
    ''' </summary>
    Private Sub ComboBox_Répertoires_Enter(ByVal Replace As Boolean)

        If Replace = True Then Exit Sub
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        Dim Registres As Integer
        Registres = DataGridView_BddImages.Rows.Count
        If Registres = 0 Then Exit Sub

        ComboBox_Filtrer_Import_Bourse.Items.Clear()
        ListBox_Catalogues.Items.Clear()

        ComboBox_Filtrer_Import_Bourse.Items.Add("Tous les objets")
        ListBox_Catalogues.Items.Add("*")

        ' Rows are read bottom-up, so the last row is listed first, and duplicates are kept.
        ' Column 11 needs at least two slashes and a non-empty middle part: "a/b/c" adds "c" to
        ' the combo and "b" to the list, while "a//c" and "a/b" are skipped.
        For i = Registres - 1 To 0 Step -1

            If IsNothing(DataGridView_BddImages(11, i).Value) = True Then Continue For

            If InStr(DataGridView_BddImages(11, i).Value, "/") = 0 Then Continue For
            Dim Cible As String = DataGridView_BddImages(11, i).Value
            Dim AfterSplit() As String
            AfterSplit = Split(Cible, "/")
            If AfterSplit.Length < 3 OrElse AfterSplit(1) = "" Then Continue For
            ComboBox_Filtrer_Import_Bourse.Items.Add(AfterSplit(2))
            ListBox_Catalogues.Items.Add(AfterSplit(1))

        Next

    End Sub

    ''' <summary>
    ''' For each selected year, stamps absent from ListBox_Mancoliste get new MANCOLISTE rows and
    ''' stamps already present have their counts raised. Each year is its own transaction, so a
    ''' failure discards only that year.
    ''' </summary>
    Private Sub ToolStripMenuItem32_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem32.Click

        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Cursor = Cursors.WaitCursor

        EntréeRecherche = True
        AlbumsModif = True

        '----------------------------------------------------------------------------------------

        ' Copie les années sélectionnées
        Dim index1 As Object, index2() As Integer
        ' The selected indices are copied first because the loop clears the selection and selects
        ' one year at a time.
        index1 = Liste_Années.SelectedItems.Count - 1
        ReDim index2(index1)
        Liste_Années.SelectedIndices.CopyTo(index2, 0)

        For I1 As Integer = 0 To index1

            ' SelMultipleAnnées is True only while the selection is cleared. The lists below are
            ' then read as they stand after the single year is selected.
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            Liste_Années.SelectedIndex = index2(I1)

            '-------------------------------------------------------------------------------------

            ' Teste si le timbre existe déjà dans la collection
            Dim TbrMancoliste As Object
            Dim L() As Object
            TbrMancoliste = Liste_Timbres.Items.Count - 1
            ReDim L(TbrMancoliste)

            Dim L1() As Object, L3() As Integer
            ReDim L1(TbrMancoliste)
            ReDim L3(TbrMancoliste)

            Dim nbTimbresMancos As Object
            nbTimbresMancos = ListBox_Mancoliste.Items.Count - 1

            Dim nbTotal = 1
            Dim nbFautés = 0

            ' L1 holds the stamp texts and L holds the keys at the same positions in
            ' ListBox_Clés_Timbres. L3 is the identity mapping, so L(i) is the key of L1(i).
            Liste_Timbres.Items.CopyTo(L1, 0) _
        : For IX = 0 To TbrMancoliste : L3(IX) = IX : Next
            For IX = 0 To TbrMancoliste
                L(IX) = ListBox_Clés_Timbres.Items(L3(IX))
            Next
            ' End Using disposes BddTimbres, so a new connection has to be opened after each year.
            Using BddTimbres

                Try

                    ConnectBddTimbres = BddTimbres.BeginTransaction
                    ' Start the Local Transaction

                    RequeteBddTimbres.Connection = BddTimbres
                    ' Assign transaction object for a pending local transaction

                    RequeteBddTimbres.Transaction = ConnectBddTimbres

                    ' Insertion des données
                    Dim Z As Object : Z = 0
                    For IxB = 0 To TbrMancoliste
                        Dim found As Integer
                        found = ListBox_Mancoliste.Items.IndexOf(L1(IxB))
                        ' Membership is tested by display text, not by key.
                        If found = -1 Then

                            ' Sauvegarde pour la Collection Neuf
                            RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef=" & CLng(L(IxB))
                            Dim Reader1 As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                            Reader1.Read()
                            Dim Transfert_Coll = Reader1.GetValue(0).ToString
                            Reader1.Close()
                            ' An Utilisateur3 of five characters or fewer is replaced by the
                            ' default code before Mid overwrites the sixth character. For example,
                            ' "XXXXQ0X" becomes "XXXXQ2X".
                            If Transfert_Coll.Length <= 5 Then Transfert_Coll = "XXXXQ0X"
                            Mid(Transfert_Coll, 6, 1) = "2"

                            ' The source row is copied with NbTbrTotal 1, NbOblitere 0, Valeur 0
                            ' and Lot 'MANCOLISTE', and with Numero2, Page and Utilisateur2 set to
                            ' NULL. CLng makes the key a numeric literal.
                            RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) Select Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, " & nbTotal & ", " & nbFautés & ", 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, '" & ("MANCOLISTE") & "', NULL, Utilisateur1, NULL, '" & Transfert_Coll.Replace("'", "''") & "' FROM Timbres WHERE Clef = " & CLng(L(IxB))
                            RequeteBddTimbres.ExecuteNonQuery()
                            Z = Z + 1
                        Else
                            Dim found1 As Object : found1 = ListBox_Mancoliste.Items.IndexOf(L1(IxB))
                            If found1 <> -1 Then
                                ' ListBox_Clés_Mancoliste runs parallel to ListBox_Mancoliste, so
                                ' the found index gives the key of the existing row.
                                Dim Clef = ListBox_Clés_Mancoliste.Items(found1)
                                RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Clef = " & CLng(Clef)
                                Dim Reader As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                                Dim NbTbrTot, NbTbrObli
                                Dim Transfert_Coll As String
                                Reader.Read()
                                ' With nbTotal 1 and nbFautés 0, the total rises by one and
                                ' NbOblitere is unchanged. For example, 3 and 1 become 4 and 1,
                                ' and the sixth code character becomes "5".
                                NbTbrTot = Reader.GetValue(0) + nbTotal + nbFautés
                                NbTbrObli = Reader.GetValue(1) + nbFautés
                                Transfert_Coll = Reader.GetValue(2).ToString
                                Reader.Close()

                                If Transfert_Coll.Length <= 5 Then Transfert_Coll = "XXXXQ0X"
                                If NbTbrObli = 0 Then Mid(Transfert_Coll, 6, 1) = "2"
                                If NbTbrObli > 0 Then Mid(Transfert_Coll, 6, 1) = "5"

                                RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbTbrTot & ", NbOblitere = " & NbTbrObli & ", Utilisateur3 = '" & Transfert_Coll.Replace("'", "''") & "' WHERE Clef = " & CLng(Clef)
                                RequeteBddTimbres.ExecuteNonQuery()
                            End If
                        End If
                    Next
                    ' The commit happens only after every stamp of the year. On an exception the
                    ' connection is closed without a commit, which rolls the pending transaction
                    ' back.
                    ConnectBddTimbres.Commit()

                    BddTimbres.Close()

                Catch ex As Exception

                    BddTimbres.Close()
                    MsgBox("Une erreur est intervenue lors de l'enregistrement de l'année sélectionnée. Les modifications de cette année n'ont pas été enregistrées." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Erreur d'accès à la base de données")

                End Try

            End Using

            ' A new connection is opened for the next year and for later code, because the Using
            ' block disposed the old one.
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()

        Next

        ' The original selection is restored in reverse order while SelMultiple is True, then
        ' Bouton_M_Click is called.
        Liste_Années.ClearSelected()
        SelMultiple = True
        For I2 As Integer = index1 To 0 Step -1
            Liste_Années.SelectedIndex = index2(I2)
        Next
        SelMultiple = False
        Bouton_M_Click(Nothing, Nothing)

        '---------------------------------
        Cursor = Cursors.Default
        '---------------------------------

    End Sub

#End Region

End Class
