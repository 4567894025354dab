' Handles the picture display, list switching and small interface behaviours of the Collector
' window. Afficher_Timbre shows the front or back photo according to CptDos, which the two image
' buttons set before calling it. It loads the file through a memory copy, gives the same bitmap to
' three picture boxes, and works out physical sizes from pixels and DPI. Afficher_Listes_Timbres
' moves the display between Collection, Mancoliste, Dispoliste and catalogue modes, setting
' Catal_Collec and re-running the catalogue selection handler. Ecrire_Ini saves the list
' selections to Timbres.ini. The remaining handlers manage hover frames, tooltips, the magnifier,
' keystroke filtering and a pixel crop helper.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Imports System.DirectoryServices
Imports System.Net.Dns
Imports System.Security
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32.Registry

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one value per line to Archives\Timbres.ini in the application folder, then refreshes
    ''' "Copie Timbres.ini" from it. It only overwrites an ini that already exists and never creates
    ''' one. Any exception is caught and discarded, so on failure the method returns without a
    ''' message.
    ''' </summary>
    Private Sub Ecrire_Ini()

        Try
            ' The list reads below run only when the ini exists. Items(0..9) needs at least ten
            ' collection entries and Items(0..4) at least five user entries; with fewer, the
            ' indexer throws before the writer is opened and the file stays as it was.
            If Not System.IO.File.Exists(Dossier_Appli & "\Archives\Timbres.ini") Then Exit Sub
            Dim Fichier_Ini As String = ""
            Fichier_Ini = Dossier_Appli & "\Archives\Timbres.ini"
            Dim writer1 As StreamWriter

            Dim s As Object = ""
            Dim i As Integer = 0
            s = s + CheckedList_Collections.SelectedItem + vbCrLf
            For i = 0 To 9
                s = s + CheckedList_Collections.Items(i) + vbCrLf
            Next
            s = s + CheckedList_Utilisateurs.SelectedItem + vbCrLf
            For i = 0 To 4
                s = s + CheckedList_Utilisateurs.Items(i) + vbCrLf
            Next
            ' Str puts a leading space before non-negative numbers, and Trim removes it, so index
            ' 3 is written as "3". An empty selection is written as "-1".
            s = s + Trim(Str(Liste_Pays.SelectedIndex)) + vbCrLf
            s = s + Trim(Str(Liste_Lots_Thèmes.SelectedIndex)) + vbCrLf
            s = s + Trim(Str(Liste_Années.SelectedIndex)) + vbCrLf
            s = s + Trim(Str(Liste_Timbres2.SelectedIndex)) + vbCrLf
            ' The country, lot/theme and year indexes are written a second time. This time they
            ' are followed by the Liste_Timbres index, whereas the first group ended with the
            ' Liste_Timbres2 index. Code that reads the file depends on this fixed line order.
            s = s + Trim(Str(Liste_Pays.SelectedIndex)) + vbCrLf
            s = s + Trim(Str(Liste_Lots_Thèmes.SelectedIndex)) + vbCrLf
            s = s + Trim(Str(Liste_Années.SelectedIndex)) + vbCrLf
            s = s + Trim(Str(Liste_Timbres.SelectedIndex)) + vbCrLf
            ' StreamWriter on an existing path truncates it, so the whole file is replaced by the
            ' lines built above.
            If System.IO.File.Exists(Fichier_Ini) Then
                writer1 = New StreamWriter(Fichier_Ini)
            Else
                Exit Sub
            End If
            writer1.WriteLine(s)
            writer1.Close()
            ' The copy overwrites any earlier backup (overwrite = True) and runs only after a
            ' successful write.
            If System.IO.File.Exists(Dossier_Appli & "\Archives\Timbres.ini") Then
                File.Copy(Dossier_Appli & "\Archives\Timbres.ini", Dossier_Appli & "\Archives\Copie Timbres.ini", True)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clears only this frame; entering another frame's area clears the other two.
    ''' </summary>
    Private Sub PictureBox_Mise_A_Jour_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Mise_A_Jour.MouseLeave

        PictureBox_Mise_A_Jour.Image = Nothing

    End Sub

    ''' <summary>
    ''' The labels and small picture share the handler, so hovering anywhere in the group shows the
    ''' grey frame. The other two frames are blanked so that only one frame is highlighted at a
    ''' time.
    ''' </summary>
    Private Sub PictureBox_Mise_A_Jour_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Mise_A_Jour.MouseEnter, Label74.MouseEnter, Label77.MouseEnter, PictureBox5.MouseEnter

        PictureBox_Mise_A_Jour.Image = My.Resources.Cadre_gris
        PictureBox_Catalogues.Image = Nothing
        PictureBox_Evaluation.Image = Nothing

    End Sub

    Private Sub PictureBox_Catalogues_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Catalogues.MouseEnter, Label76.MouseEnter, Label79.MouseEnter, PictureBox6.MouseEnter

        PictureBox_Catalogues.Image = My.Resources.Cadre_gris
        PictureBox_Mise_A_Jour.Image = Nothing
        PictureBox_Evaluation.Image = Nothing

    End Sub

    Private Sub PictureBox_Catalogues_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Catalogues.MouseLeave

        PictureBox_Catalogues.Image = Nothing

    End Sub

    ''' <summary>
    ''' The accueil picture and both text boxes run the same handler, so clicking any of them acts
    ''' like clicking the evaluation frame.
    ''' </summary>
    Private Sub PictureBox_Evaluation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Evaluation.Click, PictureBox_Accueil.Click, TextBox_Evaluation.Click, TextBox_Compte_Utilisateur.Click

        Label_ExportMC.Visible = False

        ' The exact caption "Utilisateur enregistré" suppresses the licence call and the catalogue
        ' reload; any other text, including an empty one, triggers both.
        If TextBox_Evaluation.Text <> "Utilisateur enregistré" Then
            Licence(True)
            PictureBox_Evaluation.Focus()

            Catalogue_Load(Nothing, Nothing)
        End If

    End Sub

    Private Sub PictureBox_Evaluation_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Evaluation.MouseEnter, PictureBox_Accueil.MouseEnter, TextBox_Evaluation.MouseEnter, TextBox_Compte_Utilisateur.MouseEnter

        PictureBox_Evaluation.Image = My.Resources.Cadre_gris
        PictureBox_Catalogues.Image = Nothing
        PictureBox_Mise_A_Jour.Image = Nothing

    End Sub

    Private Sub PictureBox_Evaluation_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Evaluation.MouseLeave

        PictureBox_Evaluation.Image = Nothing
    End Sub

    Private Sub Label_Admin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label_Admin.Click
        GroupBox_Admin.Visible = True
    End Sub

    ''' <summary>
    ''' Saves the tooltip choice under the sRegPHILA registry key as the strings "Checked" or
    ''' "Unchecked" and switches ToolTip_Aide to match.
    ''' </summary>
    Private Sub CheckBox_InfoBulles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_InfoBulles.Click

        ' While Start is 0 the click only resets the cursor, so no registry value is written and
        ' the tooltip state is left alone.
        If Start = 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' An indeterminate check state matches neither branch, so nothing is saved and the tooltip
        ' state does not change.
        If CheckBox_InfoBulles.CheckState = CheckState.Checked Then
            My.Computer.Registry.SetValue(sRegPHILA, "InfoBulles", "Checked")
            CheckBox_InfoBulles.CheckState = CheckState.Checked
            ToolTip_Aide.Active = True
        Else
            If CheckBox_InfoBulles.CheckState = CheckState.Unchecked Then
                My.Computer.Registry.SetValue(sRegPHILA, "InfoBulles", "Unchecked")
                ToolTip_Aide.Active = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' CptDos = 0 selects the front image in Afficher_Timbre and 1 the back. The Lavender colour
    ''' marks the active button.
    ''' </summary>
    Private Sub Bouton_Image1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Image1.Click

        CptDos = 0
        Bouton_Image1.BackColor = Color.Lavender
        Bouton_Image2.BackColor = Color.White
        Afficher_Timbre(ImagePerso)

    End Sub

    Private Sub Bouton_Image2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Image2.Click

        CptDos = 1
        Bouton_Image1.BackColor = Color.White
        Bouton_Image2.BackColor = Color.Lavender
        Afficher_Timbre(ImagePerso)

    End Sub

    ''' <summary>
    ''' Chooses Fichier_Photo_Temp: the real front or back path when that file exists, otherwise the
    ''' MANQUANT.JPG or MANQUANT-D.JPG placeholder in the Photos folder. The bitmap is loaded into
    ''' ImageOriginale and the size labels are filled. If anything escapes the inner handler, the
    ''' outer catch resets the image boxes and clears the selections.
    ''' </summary>
    Private Sub Afficher_Timbre(ByVal Perso As String)

        Dim ImageOk As Boolean, ImageDos As Boolean
        Dim ImageSize As Long
        ImageSize = 0
        Try
            ' The F/D badges show which sides have a file on disk; the red variants mark a missing
            ' side whatever CptDos is.
            If System.IO.File.Exists(Fichier_Photo) Then
                Bouton_Image1.BackgroundImage = My.Resources.F
                ImageOk = True
            Else
                Bouton_Image1.BackgroundImage = My.Resources.Frouge
            End If

            If System.IO.File.Exists(Fichier_PhotoDos) Then
                Bouton_Image2.BackgroundImage = My.Resources.D
                ImageDos = True
            Else
                Bouton_Image2.BackgroundImage = My.Resources.Drouge
            End If

            If CptDos = 0 Then
                If ImageOk Then
                    Fichier_Photo_Temp = Fichier_Photo
                    If Fichier_Photo <> "" Then
                        Label_Photo.Text = Fichier_Photo
                    End If
                Else
                    Fichier_Photo_Temp = Dossier_Appli + "\Photos\MANQUANT.JPG"
                    If Fichier_Photo <> "" Then
                        Label_Photo.Text = Fichier_Photo & " manquante."
                    End If
                End If
            Else
                If ImageDos Then
                    Fichier_Photo_Temp = Fichier_PhotoDos
                    Label_Photo.Text = Fichier_PhotoDos
                Else
                    Fichier_Photo_Temp = Dossier_Appli + "\Photos\MANQUANT-D.JPG"
                    If Fichier_Photo <> "" Then
                        Label_Photo.Text = Fichier_PhotoDos & " manquante."
                    End If
                End If
            End If

            ' With no front or back path at all, the generic no-picture resource is shown and no
            ' file is opened.
            If Fichier_Photo = "" And Fichier_PhotoDos = "" Then
                PictureBox_Timbre.Image = My.Resources.phila_no_picture
                PictureBox_Timbre.ImageLocation = ""
                PictureBox_Timbre.Refresh()
                Exit Sub
            End If

            If Fichier_Photo_Temp.ToString = "" Then Exit Sub
            ' An unopenable path, for example a missing placeholder, throws here and goes to the
            ' outer catch, not to the inner one.
            Dim file As New FileStream(Fichier_Photo_Temp, IO.FileMode.Open, IO.FileAccess.Read)

            Try
                ' Image.FromStream needs its stream to stay alive for the whole life of the image.
                ' Copying into a MemoryStream lets the file be closed at once, so it is not held
                ' locked and can be deleted later.
                Dim Flux As New MemoryStream()
                file.CopyTo(Flux)
                Flux.Position = 0
                ImageOriginale = Bitmap.FromStream(Flux)
                ImageSize = file.Length
                file.Close()
            Catch ex As Exception
                ' A file that opens but cannot be decoded is treated as corrupt. A message is
                ' shown, the placeholder for the current side is displayed, and the failed file is
                ' deleted. ImageSize then stays 0.
                file.Close()
                MsgBox("Une erreur est intervenue avec l'image affichée ou sélectionnée." & vbCrLf &
                       Fichier_Photo_Temp & " semble corrompue et va être supprimée.", MsgBoxStyle.Exclamation, "Erreur d'accès aux images")

                If CptDos = 0 And ImageOk Then Fichier_Photo_Temp = Dossier_Appli + "\Photos\MANQUANT.JPG"
                If CptDos = 1 And ImageDos Then Fichier_Photo_Temp = Dossier_Appli + "\Photos\MANQUANT-D.JPG"

                ImageOriginale = Bitmap.FromFile(Fichier_Photo_Temp.Replace("\", "/"))
                If CptDos = 0 And System.IO.File.Exists(Fichier_Photo) Then IO.File.Delete(Fichier_Photo)
                If CptDos = 1 And System.IO.File.Exists(Fichier_PhotoDos) Then IO.File.Delete(Fichier_PhotoDos)
            End Try

            ' One bitmap object is shared by the three picture boxes, so disposing ImageOriginale
            ' affects all of them.
            PictureBox_Timbre.Image = ImageOriginale
            PictureBox_Timbre.ImageLocation = Fichier_Photo_Temp.Replace("\", "/")
            PictureBox_Pochette.Image = ImageOriginale
            PictureBox_Gestion_Catalogue.Image = ImageOriginale

            LargeurOriginale = ImageOriginale.Width
            HauteurOriginale = ImageOriginale.Height

            Dim Hor, Ver, Dpi As Integer
            Hor = PictureBox_Timbre.Image.Width
            Ver = PictureBox_Timbre.Image.Height
            Dpi = CInt(PictureBox_Timbre.Image.HorizontalResolution)
            Dim larg, haut
            ' Millimetres = pixels × 25.4 / DPI, rounded, plus 4 mm. For example, 600 px at 300
            ' DPI gives 50.8, which rounds to 51, for a suggested width of 55.
            larg = 4 + Math.Round(Hor * 25.4 / Dpi)
            haut = 4 + Math.Round(Ver * 25.4 / Dpi)
            ' Only a real photo (path not containing "manquant") fills the suggested dimensions
            ' and the resolution label. Perso only switches the wording of the label to "Image
            ' personnelle".
            If InStr(Fichier_Photo_Temp.ToLower, "manquant") = 0 Then
                Label_Résolution.Text = "(Avec JPG à " & Math.Ceiling(PictureBox_Pochette.Image.HorizontalResolution) & " DPI)"
                TextBox_DimensionsProposées.Text = larg & "x" & haut
                If Perso <> "" Then
                    Label_DimScan.Text = "Image personnelle de " & Hor & " x " & Ver & " px à " & Dpi & " DPI = " & (25.4 * Hor / Dpi).ToString("F1") &
                                         " x " & (25.4 * Ver / Dpi).ToString("F1") & " mm - " & Format(ImageSize / 1024, "### ###.0") & " Ko."
                Else
                    Label_DimScan.Text = "Image de " & Hor & " x " & Ver & " px à " & Dpi & " DPI = " & (25.4 * Hor / Dpi).ToString("F1") &
                                         " x " & (25.4 * Ver / Dpi).ToString("F1") & " mm - " & Format(ImageSize / 1024, "### ###.0") & " Ko."
                End If
            Else
                ' For a placeholder, the scan label describes pbImage instead, and only when
                ' pbImage holds an image.
                Label_Résolution.Text = ""
                If Not IsNothing(pbImage.Image) Then
                    Hor = pbImage.Image.Width
                    Ver = pbImage.Image.Height
                    Dpi = CInt(pbImage.Image.HorizontalResolution)
                    Label_DimScan.Text = "Image de " & Hor & " x " & Ver & " px à " & Dpi & " DPI = " & (25.4 * Hor / Dpi).ToString("F1") &
                                         " x " & (25.4 * Ver / Dpi).ToString("F1") & " mm - " & Format(ImageSize / 1024, "### ###.0") & " Ko."
                End If
            End If

            Label_Alerte_Pochette.Text = ""
            ImageLocationTemp = PictureBox_Timbre.ImageLocation
        Catch Err As Exception
            ' Fallback reset: it disposes the working bitmaps, puts the transparent resource in
            ' every image box, clears the list selection and blanks both web browsers.
            If IsNothing(Fichier_Photo_Temp) Then Exit Sub
            ListBox_AnnéesAlbum.Enabled = True
            ListBox_AnnéesAlbum.ClearSelected()
            Label_Afficher_Albums.Visible = False
            If Not IsNothing(ImageOriginale) Then ImageOriginale.Dispose()
            If Not IsNothing(ImportImage) Then ImportImage.Dispose()
            If Not IsNothing(ImageOriginaleRecadree) Then ImageOriginaleRecadree.Dispose()
            PictureBox_Timbre.Image = My.Resources.Transparent
            PictureBox_Gestion_Catalogue.Image = My.Resources.Transparent
            PictureBox_Pochette.Image = My.Resources.Transparent
            pbImage.Image = My.Resources.Transparent
            Liste_Timbres.ClearSelected()
            WebBrowser_Photos.Navigate(New Uri("about:blank"))
            WebBrowser_Timbre.Navigate(New Uri("about:blank"))
        End Try

    End Sub

    ''' <summary>
    ''' Liste is "C", "M", "D" or "CATALOGUE"; any other value only reaches the final BringToFront.
    ''' The three list modes set Catal_Collec to 1, and the catalogue mode sets it to 0.
    ''' </summary>
    Private Sub Afficher_Listes_Timbres(ByVal Liste As String)

        Select Case Liste
            Case "C"                                                    'Collection
                Catal_Collec = 1
                Liste_Timbres2.BackColor = Color_Collection
                ListBox_Mancoliste.BackColor = Color.White
                ListBox_Dispoliste.BackColor = Color.White
                Bouton_C.BackColor = Color_Collection
                Bouton_M.BackColor = Color.White
                Bouton_D.BackColor = Color.White
                Label_Collec_Manco_Dispo.Text = Liste_Timbres2.Items.Count & " en Collection"
                Label_Collec_Manco_Dispo.ForeColor = Color.DodgerBlue
                Label34.Text = "Observations"
                Liste_Timbres2.BringToFront()
                ' With nothing selected in the list, the details are cleared through Raz_Détails.
                ' Otherwise the catalogue list takes the Exit colour to show that focus is on the
                ' collection side.
                If Liste_Timbres2.SelectedIndex = -1 Then
                    Raz_Détails()
                    Liste_Timbres.BackColor = Color_Catalogue
                Else
                    Liste_Timbres.BackColor = Color_Catalogue_Exit
                End If
                Panel_Pochette2.Enabled = True
                TextBox_Numero2.BackColor = Color.Ivory
                ' Re-runs the catalogue selection handler with no sender, so the details and
                ' images are refreshed for the newly shown list.
                Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
                Set_Bouton_Fiche(True, True, True)
                ' Panel_Images is enabled here only when something is selected; none of the
                ' branches disables it.
                If Liste_Timbres.SelectedItems.Count <> 0 Or Liste_Timbres2.SelectedItems.Count <> 0 Then Panel_Images.Enabled = True

            Case "M"                                                    'Manco
                Catal_Collec = 1
                ListBox_Mancoliste.BackColor = Color_Mancoliste
                Liste_Timbres2.BackColor = Color.White
                ListBox_Dispoliste.BackColor = Color.White
                Bouton_C.BackColor = Color.White
                Bouton_M.BackColor = Color_Mancoliste
                Bouton_D.BackColor = Color.White
                Label_Collec_Manco_Dispo.Text = ListBox_Mancoliste.Items.Count & " en Mancoliste"
                Label_Collec_Manco_Dispo.ForeColor = Color.Crimson
                Label34.Text = "Note aux vendeurs"
                ListBox_Mancoliste.BringToFront()
                If ListBox_Mancoliste.SelectedIndex = -1 Then
                    Raz_Détails()
                Else
                    Liste_Timbres.BackColor = Color_Catalogue_Exit
                End If
                Panel_Pochette2.Enabled = True
                TextBox_Numero2.BackColor = Color.Ivory
                Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
                ' The Mancoliste and Dispoliste modes pass False as the second flag to
                ' Set_Bouton_Fiche, while the Collection and catalogue modes pass True.
                Set_Bouton_Fiche(True, False, True)
                If Liste_Timbres.SelectedItems.Count <> 0 Or ListBox_Mancoliste.SelectedItems.Count <> 0 Then Panel_Images.Enabled = True

            Case "D"                                                'Dispo
                Catal_Collec = 1
                ListBox_Dispoliste.BackColor = Color_Dispoliste
                Liste_Timbres2.BackColor = Color.White
                ListBox_Mancoliste.BackColor = Color.White
                Bouton_C.BackColor = Color.White
                Bouton_M.BackColor = Color.White
                Bouton_D.BackColor = Color_Dispoliste
                Label_Collec_Manco_Dispo.Text = ListBox_Dispoliste.Items.Count & " en Dispoliste"
                Label_Collec_Manco_Dispo.ForeColor = Color.DarkGreen
                Label34.Text = "Note aux acheteurs"
                ListBox_Dispoliste.BringToFront()
                If ListBox_Dispoliste.SelectedIndex = -1 Then
                    Raz_Détails()
                Else
                    Liste_Timbres.BackColor = Color_Catalogue_Exit
                End If
                Panel_Pochette2.Enabled = True
                TextBox_Numero2.BackColor = Color.Ivory
                Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
                Set_Bouton_Fiche(True, False, True)
                If Liste_Timbres.SelectedItems.Count <> 0 Or ListBox_Dispoliste.SelectedItems.Count <> 0 Then Panel_Images.Enabled = True

            Case "CATALOGUE"                                        ' Catalogue
                ' When the catalogue list is empty, the count "0" has its zero removed, so the box
                ' shows an empty string instead of 0. Non-empty counts are left unchanged.
                If Val(Liste_Timbres.Items.Count) = 0 Then
                    TextBox_Nb_Timbres.Text = Liste_Timbres.Items.Count.ToString.Replace("0", "")
                End If
                Catal_Collec = 0
                ' ListBox_Clés_Timbres is indexed in step with Liste_Timbres. The selected row's
                ' key is converted with CInt and looked up among the collection keys to choose the
                ' Collection or Catalogue caption and colour.
                If Liste_Timbres.SelectedItem <> Nothing Then
                    Dim Index As Integer = CInt(ListBox_Clés_Timbres.Items(Liste_Timbres.SelectedIndex))
                    If ListBox_Clés_Collection.Items.IndexOf(Index) <> -1 Then
                        Label_Catal_Collec.ForeColor = Color.DodgerBlue
                        Label_Catal_Collec.Text = "Collection"
                        Liste_Timbres.BackColor = Color_Catalogue_Exit
                    Else
                        Label_Catal_Collec.ForeColor = Color.Maroon
                        Label_Catal_Collec.Text = "Catalogue"
                        Liste_Timbres.BackColor = Color_Catalogue
                    End If
                    Panel_Pochette2.Enabled = True
                    TextBox_Numero2.BackColor = Color.Ivory
                End If
                Label34.Text = "Observations"
                Panel_Collection.Visible = True
                Panel_Mancoliste.Visible = False
                Panel_Dispoliste.Visible = False
                Set_Bouton_Fiche(True, True, True)
                If Liste_Timbres.SelectedItems.Count <> 0 Then Panel_Images.Enabled = True

        End Select

        ' Runs after every case, so the management picture box ends up above the list that was
        ' just brought forward.
        PictureBox_Gestion_Catalogue.BringToFront()

    End Sub

    Private Sub Bouton_Editer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Editer.Click

        ' Tab index 6 is the page reached for editing; reordering the tabs would change which page
        ' opens.
        Onglets.SelectedIndex = 6

    End Sub

    ''' <summary>
    ''' Drops the characters that Windows forbids in file names, plus comma, semicolon and
    ''' exclamation mark, by replacing each with the null character. ComboBox_Page and
    ''' TextBox_Numero2 also reject the apostrophe.
    ''' </summary>
    Private Sub TextBox_Numero_Timbre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_Numero_Timbre.KeyPress, TextBox_Numero2.KeyPress, ComboBox_Page.KeyPress, ComboBox_Lots.KeyPress, ComboBox_Pays.KeyPress

        Dim Point As Object = 0
        If e.KeyChar = "/" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = "\" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = ":" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = "*" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = "?" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = """" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = "<" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = ">" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = "|" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = "," Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = ";" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        If e.KeyChar = "!" Then
            e.KeyChar = Nothing
            Point = 1
        End If
        ' Sender.Name is resolved at run time (Option Strict Off). Point = 1 means a key was
        ' blocked, and the matching list of forbidden characters is then shown in Label_Photo; the
        ' message is not cleared here.
        If sender.Name = "ComboBox_Page" Or sender.Name = "TextBox_Numero2" Then
            If e.KeyChar = "'" Then
                e.KeyChar = Nothing
                Point = 1
            End If
            If Point = 1 Then Label_Photo.Text = "Caractères \ / : * ? ""< > | ' , ; ! interdits."
        Else
            If Point = 1 Then Label_Photo.Text = "Caractères \ / : * ? ""< > | , ; ! interdits."
        End If

    End Sub

    ''' <summary>
    ''' CptLoupe toggles between 0 (normal) and 1 (magnifier). In magnifier mode Panel_Zoom is shown
    ''' in front of Panel_Zoom2 and the picture cursor becomes a cross.
    ''' </summary>
    Private Sub Bouton_Loupe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Loupe.Click

        If CptLoupe = 0 Then
            Bouton_Loupe.BackColor = Color.Lavender
            CheckBox_Loupe.Checked = True
            Panel_Zoom.BringToFront()
            Panel_Zoom.Visible = True
            Panel_Zoom2.Visible = False
            CptLoupe = 1
            PictureBox_Timbre.Cursor = Cursors.Cross
        Else
            Bouton_Loupe.BackColor = Color.White
            CheckBox_Loupe.Checked = False
            CptLoupe = 0
            PictureBox_Timbre.Cursor = Cursors.Hand
            Panel_Zoom.SendToBack()
            Panel_Zoom.Visible = False
            Panel_Zoom2.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Records the press point in pbImage client pixels as m_X1/m_Y1 and sets bMouseMove.
    ''' </summary>
    Private Sub PbImage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbImage.MouseDown

        m_X1 = e.X
        m_Y1 = e.Y
        bMouseMove = True

    End Sub

    ''' <summary>
    ''' Copies the source rectangle that starts at (xPixelDep, yPixelDep) and measures xPixelTotal ×
    ''' yPixelTotal into a new bitmap of that size. For example, source 800×600 with (100, 50, 200,
    ''' 150) returns 200×150 holding source columns 100–299 and rows 50–199. The caller owns the
    ''' result, and the source is not disposed.
    ''' </summary>
    Public Shared Function RognerImage(ByVal ImaSource As System.Drawing.Bitmap, ByVal xPixelDep As Integer, ByVal yPixelDep As Integer, ByVal xPixelTotal As Integer, ByVal yPixelTotal As Integer) As Bitmap
        ' A new Bitmap is 32-bit ARGB and starts fully transparent, so any part of the rectangle
        ' outside the source stays transparent.
        Dim ImaDestination As New System.Drawing.Bitmap(xPixelTotal, yPixelTotal)
        Dim GrDestination As System.Drawing.Graphics
        Dim Rectangle As Rectangle
        GrDestination = System.Drawing.Graphics.FromImage(ImaDestination)
        Rectangle = New Rectangle(0, 0, xPixelTotal, yPixelTotal)
        ' GraphicsUnit.Pixel makes the source rectangle count in pixels, and the explicit
        ' destination rectangle prevents any rescaling based on DPI.
        GrDestination.DrawImage(ImaSource, Rectangle, xPixelDep, yPixelDep, xPixelTotal, yPixelTotal, System.Drawing.GraphicsUnit.Pixel)
        GrDestination.Dispose()
        Return ImaDestination
    End Function

End Class
