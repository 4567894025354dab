Imports System.IO
Imports System.Text

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows upload progress as kilobytes with one decimal and drives the bar in tenths of whole
    ''' kilobytes. For example, 2560 bytes sent gives 2.5, so the label reads 2,5 or 2.5 Ko
    ''' depending on the culture, and the bar value is Int(2.5) * 10 = 20.
    ''' </summary>
    Public Sub FtpClientUpload_UploadProgressChanged(ByVal sender As Object, ByVal e As System.Net.UploadProgressChangedEventArgs) Handles FtpClientUpload.UploadProgressChanged
        Try
            Dim i = e.BytesSent / 1024
            Me.Label_Compteur_Android.Text = FormatNumber(i, 1, TriState.True) & " Ko"
            ' The maximum is raised before Value is set, because a Value above Maximum throws.
            If Int(i) * 10 > Me.ProgressBar_Android.Maximum Then Me.ProgressBar_Android.Maximum = Int(i) * 10
            Me.ProgressBar_Android.Value = Int(i) * 10
        Catch
            ' Any exception while updating the label or bar is reported as a transfer error, and
            ' the upload is not stopped.
            MsgBox("Une erreur est survenue pendant le transfert des données vers Internet. Veuillez essayer à nouveau dans quelques minutes.", MsgBoxStyle.Exclamation, "Import MC Timbres => PHILA-Collector")
        End Try
    End Sub

    ''' <summary>
    ''' A cancelled upload and a failed upload both get the failure message. Only a clean completion
    ''' shows the success text with the Android identifier.
    ''' </summary>
    Private Sub FtpClientUpload_FinUploadProgress(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles FtpClientUpload.UploadFileCompleted
        Try
            If e.Cancelled OrElse e.Error IsNot Nothing Then
                MsgBox("Une erreur est survenue pendant le transfert des données vers Internet. Veuillez essayer à nouveau dans quelques minutes.", MsgBoxStyle.Exclamation, "Export PHILA-Collector => MC Timbres")
            Else
                MsgBox("L'export des timbres de la Collection, de la Mancoliste et de la Dispoliste a été réalisé avec succès. Vous pouvez le télécharger dans l'application Android MC Timbres à l'aide du menu Import PHILA-Collector et l'identifiant « " & Me.TextBoxAndroidMail.Text & " »", MsgBoxStyle.Information, "Export PHILA-Collector => MC Timbres")
            End If
            ' This reset runs on both outcomes, so the counter, bar and buttons return to their
            ' idle state whatever the result.
            Me.Label_Compteur_Android.Text = "Terminé"
            Me.ProgressBar_Android.Value = 0
            Me.Bouton_Actualiser2.Enabled = True
            Me.Bouton_IMP_ANDROID.Enabled = True
            Me.Bouton_EXP_ANDROID.Enabled = True
            Me.Bouton_ImportBdd.Enabled = False
            Me.DataGridView_BddImages.Visible = True
        Catch
            MsgBox("Une erreur est survenue pendant le transfert des données vers Internet. Veuillez essayer à nouveau dans quelques minutes.", MsgBoxStyle.Exclamation, "Export MC Timbres => PHILA-Collector")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the displayed picture to the clipboard and records the resolution of the matching
    ''' file on disk in RésolutionImageCopy.
    ''' </summary>
    Private Sub CopierImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopierImageToolStripMenuItem.Click
        Dim X

        Dim Fichier As String = ""
        ' CptDos selects the file. Any value other than 0 or 1 leaves Fichier empty, so
        ' File.Exists is false and the resolution stays 0.0.
        If CptDos = 0 Then Fichier = Fichier_Photo
        If CptDos = 1 Then Fichier = Fichier_PhotoDos

        ' Reset first, so a missing file leaves 0.0 rather than the last copied value.
        Me.RésolutionImageCopy = 0.0
        If File.Exists(Fichier) Then
            ' The Finally closes the stream even when Image.FromStream throws. The exception still
            ' leaves this method, so nothing is copied in that case.
            Dim fs As New FileStream(Fichier, FileMode.Open)
            Try
                X = Image.FromStream(fs)
                Me.RésolutionImageCopy = X.HorizontalResolution
                X.Dispose()
            Finally
                fs.Close()
            End Try
        End If

        ' The clipboard receives the PictureBox image, not the file read above.
        My.Computer.Clipboard.SetImage(Me.PictureBox_Timbre.Image)

    End Sub

    ''' <summary>
    ''' A match shows only Bouton_Img_NA and leaves GroupBox_Admin as it was. Any other pseudo or
    ''' password hides both controls.
    ''' </summary>
    Private Sub MaskedTextBox_Motdepasse_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedTextBox_Motdepasse.Leave
        ' The program keeps only a salted PBKDF2 digest of the administrator password, not the password.
        If Me.TextBox_Pseudo.Text = "admin" AndAlso Convert.ToBase64String(New System.Security.Cryptography.Rfc2898DeriveBytes(Me.MaskedTextBox_Motdepasse.Text, System.Text.Encoding.UTF8.GetBytes("PHILA-Collector admin"), 100000).GetBytes(32)) = "bbP/BloTwB4viypwGY8vDU7TizYloZaAK+Mehkmrppk=" Then
            Me.Bouton_Img_NA.Visible = True
        Else
            Me.Bouton_Img_NA.Visible = False
            Me.GroupBox_Admin.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the Android mail as the user account and marks it activated. It stores the code and
    ''' the mail in the registry under sRegExplorer, caches the mail in sMailAndroid and returns the
    ''' code. Having no As clause, the function returns Object.
    ''' </summary>
    Private Function ActiverPREMIUM()
        Dim a As String = "PH" & "123456"
        Me.TextBox_Compte_Utilisateur.Text = Me.TextBoxAndroidMail.Text
        Me.TextBox_Compte_Utilisateur.Text &= vbNewLine & "MC Timbres : Activé"
        My.Computer.Registry.SetValue(sRegExplorer, "MCTimbres", a)
        My.Computer.Registry.SetValue(sRegExplorer, "eMailAndroid", Me.TextBoxAndroidMail.Text)
        Me.sMailAndroid = Me.TextBoxAndroidMail.Text

        Return a

    End Function

    ' fonctions globales de cryptage / encodage
    ' =========================================

    Function RC4EncryptNew(ByVal text As String, ByVal encryptkey As String) As String

        ' Encrypts with RC4 over UTF-8 bytes and returns uppercase hex, two characters per byte.
        ' For example, "AB" gives 4 hex characters, while an accented letter takes two bytes and
        ' so 4 characters.
        Dim T_AudivDataBytes As Byte() = Encoding.UTF8.GetBytes(text)

        Dim T_AudivKeyBytes As Byte() = Encoding.UTF8.GetBytes(encryptkey)

        ' ===== Initialisation

        Dim sbox(255) As Integer  ' Table /S/-Box (RC4-S-table)

        Dim key(255) As Integer ' Table de clé (RC4-key-table)

        ' RC4InitializeNew fills both tables. It must run before the loop, since the keystream
        ' depends on the permuted sbox.
        Call RC4InitializeNew(T_AudivKeyBytes, key, sbox)

        ' ===== Encryptage RC4

        Dim i As Integer = 0  ' compteur #1

        Dim j As Integer = 0  ' compteur #2

        Dim intDataByte As Integer

        Dim byteCrypto As Byte

        Dim objSB As New StringBuilder

        For intLoop As Integer = 0 To T_AudivDataBytes.Length - 1

            ' Each pass swaps sbox(i) and sbox(j) and then reads the keystream byte at sbox(i) +
            ' sbox(j) modulo 256. This is the same sequence RC4DecryptNew produces for the same
            ' key.
            i = (i + 1) Mod 256

            j = (j + sbox(i)) Mod 256

            intDataByte = sbox(i)

            sbox(i) = sbox(j)

            sbox(j) = intDataByte

            intDataByte = sbox((sbox(i) + sbox(j)) Mod 256)

            byteCrypto = CByte(CInt(T_AudivDataBytes(intLoop))) Xor CByte(intDataByte)

            ' X2 keeps leading zeros, so the value 10 becomes "0A". This fixed width lets
            ' RC4DecryptNew split the text into pairs.
            objSB.Append(byteCrypto.ToString("X2"))

        Next

        Return objSB.ToString

    End Function

    ' utilisé dans RC4EncryptNew() et RC4DecryptNew()

    ' GROUP : FONCTIONS GLOBALES
    Private Sub RC4InitializeNew(ByVal keyBytes() As Byte, ByRef key() As Integer, ByRef sbox() As Integer)

        ' Builds the RC4 key table and permuted S-box in place in the caller's arrays. Any
        ' exception is shown in a message box and not rethrown, so callers go on with the tables
        ' as they stand.
        Try

            Dim lngLoop As Integer

            ' S-box = du nombre 0 à 255

            For lngLoop = 0 To 255

                ' Repeats the key bytes cyclically. A 3-byte key fills positions 0, 1, 2, 0, 1, 2
                ' and so on.
                key(lngLoop) = keyBytes(lngLoop Mod keyBytes.Length)

                sbox(lngLoop) = lngLoop

            Next

            Dim j As Integer = 0 ' compteur #2
            ' matrice de permutation
            For lngLoop = 0 To 255

                ' Each swap depends on the running j, so the same key always yields the same
                ' permutation. That is why encryption and decryption agree.
                j = (j + sbox(lngLoop) + key(lngLoop)) Mod 256

                Dim intDataByte As Integer = sbox(lngLoop)
                sbox(lngLoop) = sbox(j)
                sbox(j) = intDataByte

            Next

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Message d'exception de RC4InitializeNew()")

        End Try
    End Sub


    ''' <summary>
    ''' Reverses RC4EncryptNew: hex pairs become bytes, then the same key gives the same keystream
    ''' and XOR restores the UTF-8 text.
    ''' </summary>
    Function RC4DecryptNew(ByVal hexText As String, ByVal encryptkey As String) As String

        Try

            Dim keyBytes() As Byte = Encoding.UTF8.GetBytes(encryptkey)

            Dim byteData(hexText.Length / 2 - 1) As Byte

            For intLoop As Integer = 0 To byteData.Length - 1

                ' Base 16 parsing accepts upper or lower case. A pair that is not hex throws and
                ' is handled by the Catch.
                byteData(intLoop) = Convert.ToByte(hexText.Substring(intLoop * 2, 2), 16)

            Next

            ' ===== Initialisation

            Dim sbox(255) As Integer ' Table /S/-Box (RC4-S-table)
            Dim key(255) As Integer ' Table de clé (RC4-key-table)

            Call RC4InitializeNew(keyBytes, key, sbox)

            '===== Decryption RC4

            Dim i As Integer = 0 ' compteur #1
            Dim j As Integer = 0 ' compteur #2
            Dim byteCrypto() As Byte = New Byte(byteData.Length - 1) {} 'Tableau de byte

            For intLoop As Integer = 0 To byteData.Length - 1

                i = (i + 1) Mod 256
                j = (j + sbox(i)) Mod 256

                Dim intDataByte As Integer = sbox(i)
                sbox(i) = sbox(j)
                sbox(j) = intDataByte

                intDataByte = sbox((sbox(i) + sbox(j)) Mod 256)

                byteCrypto(intLoop) = CByte(byteData(intLoop) Xor CByte(intDataByte))

            Next

            ' Décoder les données
            ' ===================

            Return Encoding.UTF8.GetString(byteCrypto)

        Catch ex As Exception

            ' Every failure returns an empty string, so callers cannot tell a failure from an
            ' empty plaintext.
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Writes the visible rows of dgv as an HTML table to Liste.html in Dossier_Appli, overwriting
    ''' any earlier file, and returns that path.
    ''' </summary>
    Function GenerateHtmlChercher(ByVal sTitre1 As String, ByVal dgv As DataGridView)

        Dim Pays

        Dim FichierTmp = Dossier_Appli & "\Liste.html"
        Dim objWrite As New System.IO.StreamWriter(FichierTmp, False, System.Text.Encoding.UTF8)
        Try

        objWrite.WriteLine("<head><meta charset='utf-8'><HTML><body bgcolor=white>")
        objWrite.WriteLine("<font face=arial,helvetica size=2 color=black>") 'Ecriture d'une ligne

        ' The first line of the title is never written. Each later line is written with "<br>"
        ' appended.
        Dim LignesTitres As String() = Split(sTitre1.Replace("Toutes", "Toutes les années"), vbNewLine)
        Dim nb = LignesTitres.Length()
        For tt As Integer = 1 To nb - 1
            LignesTitres(tt) = LignesTitres(tt) & "<br>"
        Next
        ' A one-line title has no index 1, so this throws. The Finally still closes the file.
        LignesTitres(1) = "<b>" & LignesTitres(1) & Me.ComboBox_Filtrer_Recherche.Text & ".</b><br><br>" ' Ajout de la source de filtrage
        For T As Integer = 1 To nb - 1
            objWrite.WriteLine(LignesTitres(T))
        Next

        objWrite.WriteLine("</font><br>")

        ' The arrays are indexed by grid column. Only columns 1, 2, 3, 5, 6, 7, 11 and 12 are
        ' output, so column 0 and every other column are left out. Widths are Largeur * 5 pixels,
        ' so 20 becomes 100px and 80 becomes 400px.
        Dim Largeur(20), Padding(20), LargeurTableau As Integer
        Dim Affichage(20) As Boolean
        Dim i, j As Integer

        Pays = Microsoft.VisualBasic.Left(Me.ListBox_Pays_Lots.SelectedItem, 5)

        Affichage(1) = True   ' N°
        Affichage(2) = True  ' Pays
        Affichage(3) = True   ' Denomination
        Affichage(4) = False   ' Sous camescale / abcd
        Affichage(5) = True ' Type
        Affichage(6) = True ' Cota
        Affichage(7) = True ' Maury
        Affichage(11) = True ' Nb N**
        Affichage(12) = True ' Nb Obl.

        Largeur(1) = 20 : Padding(1) = 16
        Largeur(2) = 10 : Padding(2) = 4
        Largeur(3) = 80 : Padding(3) = 50
        Largeur(5) = 20 : Padding(5) = 12
        Largeur(6) = 20 : Padding(6) = 8
        Largeur(7) = 20 : Padding(7) = 8
        Largeur(11) = 8 : Padding(11) = 5
        Largeur(12) = 8 : Padding(12) = 5

        LargeurTableau = 760
        objWrite.WriteLine("<TABLE border=0 cellspacing=0 cellpadding=1 width= " & LargeurTableau & "px>")
        objWrite.WriteLine("<TR>")
        For j = 0 To dgv.ColumnCount - 1
            If Affichage(j) = True Then
                Dim a = CStr(Largeur(j) * 5) & "px"
                Dim reponse As String = "<TD height=16px width=" + a + " bgcolor=#DDDDDD"
                ' Columns from 5 on are right-aligned for amounts and counts.
                If j >= 5 Then reponse &= " align='right' "
                reponse &= "><b> <font face=arial,helvetica size=2 color=black>" + dgv.Columns(j).HeaderText.Replace("Nb N**", "N**").Replace("Nb Obl.", "Obl") + "</font></b></TD>"
                objWrite.WriteLine(reponse)
            End If
        Next
        objWrite.WriteLine("</TR>")
        Dim Couleur = "#FFFFFF"

        For i = 0 To dgv.RowCount - 1
            ' Rows hidden by a filter are skipped, so the page matches what the grid shows.
            If dgv.Rows(i).Visible Then
                objWrite.WriteLine("<TR>")

                For j = 0 To dgv.ColumnCount - 1
                    If Affichage(j) = True Then
                        Dim a = CStr(Largeur(j) * 5) & "px"
                        Dim reponse As String = "<TD width=" + a + " bgcolor=" + Couleur
                        If j >= 5 Then reponse &= " align='right' "

                        ' This writes "" back into the grid cell itself, not only into the output.
                        If IsDBNull(dgv(j, i).Value) Then dgv(j, i).Value = ""
                        reponse &= "> <font face=arial,helvetica size=2 color=black>"
                        ' Padding is the maximum number of characters kept per cell. For example,
                        ' a 60-character denomination is cut to 50.
                        Dim TexteFinal As String = Microsoft.VisualBasic.Left(dgv(j, i).Value, Padding(j))
                        ' Non-empty values in columns 5 to 7 replace the truncated text with
                        ' culture currency at two decimals.
                        If (j = 5 Or j = 6 Or j = 7) AndAlso CStr(dgv(j, i).Value) <> "" Then TexteFinal = FormatCurrency(CStr(dgv(j, i).Value), 2)
                        If j = 11 Then TexteFinal = Microsoft.VisualBasic.Left(dgv(j, i).Value, Padding(j))
                        objWrite.WriteLine(reponse + TexteFinal + "</font></TD>")
                    End If
                Next
                objWrite.WriteLine("</TR>")
            End If
        Next
        objWrite.WriteLine("</TABLE></HTML></head>")
        objWrite.Flush() ' Vider le tampon d'écriture
        Finally
        ' Closing in Finally releases the file even when a write throws, so a later call can
        ' overwrite it.
        objWrite.Close() ' Fermer le fichier
        End Try

        Return FichierTmp

    End Function


End Class
