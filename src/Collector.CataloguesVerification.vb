' Checks whether the catalogue and album data published on a shared FTP server is newer than what
' the user has downloaded for the selected collection, and also handles the copy, paste and clear
' commands of a shared text context menu. The check downloads two index files into the Archives
' folder and reads a per-collection archive of names and versions, creating it first if needed. It
' then matches the entries by name and builds a summary. The summary is shown in message boxes
' when the check is started by a click, or in status labels when the check is started with a
' Nothing sender. The context-menu handlers share the control stored in Appelant, which is set
' when the menu opens.
Imports System.IO
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports DAO
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Net
Imports ICSharpCode.SharpZipLib.Core
Imports System.Drawing.Printing
Imports System.IO.File

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each guard ends the routine by setting Label77 and Label79 to a status text: no licence, no
    ''' network, server unreachable or offline mode. Only when all guards pass does it download and
    ''' compare. A Nothing sender marks a silent call: message boxes are skipped and only the status
    ''' labels change.
    ''' </summary>
    Private Sub VérifierCataloguesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click, PictureBox_Catalogues.Click, Label76.Click, Label79.Click
        Label_ExportMC.Visible = False
        ' Unregistered copies never contact the server; both status labels say a licence is
        ' needed.
        If Enregistré = False Then
            Label77.Text = "Licence nécessaire"
            Label79.Text = "Licence nécessaire"
        Else

            If Not My.Computer.Network.IsAvailable Then
                ' Message boxes appear only for a real click. A call with a Nothing sender just
                ' updates the labels below.
                If Not IsNothing(sender) Then
                    If PingPhila = True Then MsgBox("Votre connexion Internet n'est pas active." & vbCrLf &
                    "Essayez à nouveau dans quelques minutes après avoir rétabli votre accès au réseau et à Internet.", vbExclamation, "Vérification des Catalogues")
                    If PingFTP = False Then MsgBox("Le serveur de données partagées est inaccessible." & vbCrLf &
                    "PHILA-Collector est passé automatiquement en mode" & vbCrLf &
                    "HORS CONNEXION.", vbExclamation, "Vérification des Catalogues IMPOSSIBLE")
                End If
                Label77.Text = "Internet nécessaire"
                Label79.Text = "Internet nécessaire"
            Else

                ' RecupAccesSite runs before PingFTP is read, so the connectivity flag reflects
                ' this attempt rather than an older one.
                RecupAccesSite()
                If PingFTP = False Then
                    If Not IsNothing(sender) Then
                        MsgBox("Le serveur de données partagées est inaccessible." & vbCrLf &
                        "PHILA-Collector est passé automatiquement en mode" & vbCrLf &
                        "HORS CONNEXION.", vbExclamation, "Vérification des Catalogues IMPOSSIBLE")
                    End If
                    PictureBox_Evaluation.Focus()
                    CheckBox_Hors_Connexion.Checked = True
                    Label77.ForeColor = Color.OrangeRed
                    Label77.Text = "Hors connexion"
                Else
                    If CheckBox_Hors_Connexion.Checked = True Then
                        MsgBox("PHILA-Collector est en mode HORS CONNEXION." & vbCrLf &
                        "Désactivez ce mode dans « Configurer / Options de démarrage »" & vbCrLf &
                        "puis réalisez à nouveau la vérification des mises à jour.", vbExclamation, "Vérification des Catalogues IMPOSSIBLE")
                    Else
                        Label_Patienter.Visible = True
                        Refresh()


                        Dim ftp_CATALOGUES As String = Dossier_Appli + "\Archives\" + "CATALOGUES.txt"
                        Dim ftp_ALBUMS As String = Dossier_Appli + "\Archives\" + "ALBUMS.txt"
                        ' The archive name carries the selected collection index. For example,
                        ' index 2 gives TELECHARGEMENTS-2.txt, so each collection keeps its own
                        ' download versions.
                        Dim Archive_TELECHARGEMENTS As String = Dossier_Appli + "\Archives\" + "TELECHARGEMENTS-" +
                        CStr(CheckedList_Collections.SelectedIndex) + ".txt"
                        ' Comm is declared As Object, so Download is bound at run time. Any
                        ' failure inside it lands in the Catch block below.
                        Dim Comm As Object = New PPWebFunction(Site_ftp, Dossier_ftp, stringUserMdp(0), stringUserMdp(1))
                        Try
                            ' Old copies are deleted first so that a failed download cannot leave
                            ' stale index files to be parsed.
                            If System.IO.File.Exists(ftp_CATALOGUES) = True Then System.IO.File.Delete(ftp_CATALOGUES)
                            If System.IO.File.Exists(ftp_ALBUMS) = True Then System.IO.File.Delete(ftp_ALBUMS)
                            Comm.Download("CATALOGUES.txt", ftp_CATALOGUES, False, FtpClient)
                            Comm.Download("ALBUMS.txt", ftp_ALBUMS, False, FtpClient)

                            'Ajoute dans l'Archive d'identification des téléchargements pour cette collection.
                            If System.IO.File.Exists(Archive_TELECHARGEMENTS) = False Then
                                ' The first check for a collection seeds the archive from the
                                ' country list and the lot/theme list. Each name is upper-cased
                                ' and given version 0, so any published version other than 0
                                ' counts as an update.
                                Dim MyStreamW As New StreamWriter(Archive_TELECHARGEMENTS, True, System.Text.Encoding.UTF8)
                                Dim Nb_Pays
                                Dim Nb_Lots
                                Dim valeurFinaleW

                                ' CInt throws on a non-numeric count, which sends control to the
                                ' Catch handler. A count of 0 writes no lines for that list.
                                Nb_Pays = CInt(TextBox_Nb_Pays.Text)
                                If Nb_Pays > 0 Then
                                    For ind As Integer = 0 To Nb_Pays - 1
                                        valeurFinaleW = Liste_Pays.Items(ind).ToString.ToUpper + "/0"
                                        MyStreamW.WriteLine(valeurFinaleW)
                                    Next
                                End If
                                Nb_Lots = CInt(TextBox_Nb_Lots.Text)
                                If Nb_Lots > 0 Then
                                    For ind As Integer = 0 To Nb_Lots - 1
                                        valeurFinaleW = Liste_Lots_Thèmes.Items(ind).ToString.ToUpper + "/0"
                                        MyStreamW.WriteLine(valeurFinaleW)
                                    Next
                                End If
                                MyStreamW.Close()
                            End If


                            ' Row 0 of the archive array holds a name and row 1 holds its version.
                            ' Row 0 of the catalogue array holds the name list, row 1 the version
                            ' reduced by 100 and row 2 the raw version.
                            Dim stringDeuxDimensionsTelechargements(,) As Object
                            Dim stringDeuxDimensionsCat(,) As Object
                            ReDim stringDeuxDimensionsTelechargements(1, 0)
                            ReDim stringDeuxDimensionsCat(2, 0)
                            IniReader = System.IO.File.OpenText(Archive_TELECHARGEMENTS)
                            Dim Idx As Integer = 0
                            Dim value
                            value = IniReader.ReadLine
                            ' Reading stops at the first empty line or at end of file, since a
                            ' Nothing line also compares equal to "". Each line must contain a "/"
                            ' or stringArray(1) is out of range.
                            While value <> ""
                                Dim stringArray() As Object = Strings.Split(CStr(value), "/")
                                stringDeuxDimensionsTelechargements(0, Idx) = stringArray(0)
                                ' Versions of 100 or more are reduced by 100 before storing. For
                                ' example, "/104" is stored as "4", so the comparison ignores the
                                ' hundreds marker.
                                If Val(stringArray(1)) > 99 Then stringArray(1) = CStr(Val(stringArray(1)) - 100)
                                stringDeuxDimensionsTelechargements(1, Idx) = stringArray(1)
                                Idx = Idx + 1
                                ' The array always ends with one empty slot, so NbrPaysLus rather
                                ' than the upper bound gives the real entry count.
                                ReDim Preserve stringDeuxDimensionsTelechargements(1, Idx)
                                value = IniReader.ReadLine
                            End While
                            Dim NbrPaysLus = Idx
                            IniReader.Close()
                            IniReader = System.IO.File.OpenText(ftp_CATALOGUES)
                            Idx = 0
                            value = IniReader.ReadLine
                            ' The first line of CATALOGUES.txt is the record count. Each record
                            ' then takes nine lines: the third line is read as the version and the
                            ' ninth as the comma-separated names.
                            Dim ValKey = CInt(value) - 1
                            For Idx = 0 To ValKey
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                ' The unreduced value is kept in row 2 so the "new catalogue" test
                                ' further down can still see the +100 marker.
                                stringDeuxDimensionsCat(2, Idx) = value
                                If Val(value) > 99 Then value = CStr(Val(value) - 100)
                                stringDeuxDimensionsCat(1, Idx) = value
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                stringDeuxDimensionsCat(0, Idx) = value.ToString.ToUpper
                                ReDim Preserve stringDeuxDimensionsCat(2, Idx + 1)
                            Next
                            ' After the For loop Idx equals the record count. For example, 5
                            ' records leave Idx = 5, so the last used index is 4. A count of 0
                            ' gives -1.
                            Dim NbrCollectionLuesPrerequis = Idx - 1
                            IniReader.Close()

                            IniReader = System.IO.File.OpenText(ftp_ALBUMS)
                            Idx = 0
                            value = IniReader.ReadLine
                            Dim ValKey2 = CInt(value) - 1
                            For Idx = 0 To ValKey2
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                ' Album records use the same nine-line layout and are appended
                                ' right after the catalogue records in the same array.
                                stringDeuxDimensionsCat(2, NbrCollectionLuesPrerequis + 1 + Idx) = value
                                If Val(value) > 99 Then value = CStr(Val(value) - 100)
                                stringDeuxDimensionsCat(1, NbrCollectionLuesPrerequis + 1 + Idx) = value
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                value = IniReader.ReadLine
                                stringDeuxDimensionsCat(0, NbrCollectionLuesPrerequis + 1 + Idx) = value.ToString.ToUpper
                                ReDim Preserve stringDeuxDimensionsCat(2, NbrCollectionLuesPrerequis + 1 + Idx + 1)
                            Next
                            ' The loop leaves Idx equal to the album count. With 5 catalogues and
                            ' 3 albums this gives 4 + 3 = 7, the last index of the combined list
                            ' 0..7.
                            NbrCollectionLuesPrerequis = NbrCollectionLuesPrerequis + Idx
                            IniReader.Close()
                            ' recherche des mises à jour
                            Dim stringAffich As Object
                            Dim Majdispo As Boolean = False
                            NbMajAuto = 0
                            stringAffich = ""
                            ' Each archived name is compared with every name in every catalogue or
                            ' album entry, where an entry may list several names separated by ",
                            ' ". A name match with a different reduced version counts one update.
                            ' For example, FRANCE/0 against "FRANCE, MONACO" at version 103
                            ' (stored as 3) counts one. A name that appears in several entries can
                            ' be counted more than once.
                            For Idx = 0 To NbrPaysLus - 1
                                For Idx1 = 0 To CInt(NbrCollectionLuesPrerequis)
                                    Dim W = 0
                                    Dim stringArray() As Object = Strings.Split(CStr(stringDeuxDimensionsCat(0, Idx1).ToUpper), ", ")
                                    Dim Ub = stringArray.Length - 1
                                    For W = 0 To Ub
                                        If stringArray(W) = stringDeuxDimensionsTelechargements(0, Idx) Then
                                            If stringDeuxDimensionsCat(1, Idx1) <> stringDeuxDimensionsTelechargements(1, Idx) Then
                                                Majdispo = True
                                                stringAffich = stringAffich + stringArray(W) + vbLf
                                                NbMajAuto += 1
                                            End If
                                        End If
                                    Next

                                Next
                            Next
                            If Majdispo = True Then
                                ' When updates exist, the text from the first pass is replaced by
                                ' a heading followed by the same list of names, built by the same
                                ' matching loops.
                                stringAffich = "Une mise à jour des catalogues est disponible pour :" + vbLf
                                For Idx = 0 To NbrPaysLus - 1
                                    For Idx1 = 0 To CInt(NbrCollectionLuesPrerequis)
                                        Dim W = 0
                                        Dim stringArray() As Object = Strings.Split(CStr(stringDeuxDimensionsCat(0, Idx1).ToUpper), ", ")
                                        Dim Ub = stringArray.Length - 1
                                        For W = 0 To Ub
                                            If stringArray(W) = stringDeuxDimensionsTelechargements(0, Idx) Then
                                                If stringDeuxDimensionsCat(1, Idx1) <> stringDeuxDimensionsTelechargements(1, Idx) Then
                                                    stringAffich = stringAffich + stringArray(W) + vbLf
                                                End If
                                            End If
                                        Next

                                    Next
                                Next
                            Else
                                stringAffich = stringAffich + vbLf & "Aucune mise à jour des catalogues téléchargés n'est disponible." & vbLf
                            End If
                            Majdispo = False
                            ' Any entry whose raw version is 100 or more is listed under the
                            ' new-catalogue heading, whatever its match with the archive.
                            For idx = 0 To NbrCollectionLuesPrerequis
                                If Val(stringDeuxDimensionsCat(2, idx)) >= 100 Then Majdispo = True
                            Next
                            If Majdispo = True Then
                                stringAffich = stringAffich + vbLf + "Les nouveaux catalogues de moins de 6 mois :" + vbLf
                                For idx = 0 To NbrCollectionLuesPrerequis
                                    If Val(stringDeuxDimensionsCat(2, idx)) >= 100 Then
                                        Majdispo = True
                                        stringAffich = stringAffich + stringDeuxDimensionsCat(0, idx) + vbLf
                                    End If
                                Next
                            Else
                                stringAffich = stringAffich + vbLf + "Aucun nouveau Catalogue de moins d'un an !" + vbLf
                            End If

                            Label_Patienter.Visible = False
                            If Not IsNothing(sender) Then
                                Dim Reponse As MsgBoxResult
                                ' A summary longer than 51 characters is shown in full. Otherwise
                                ' a generic "no update" message is shown instead. Either way the
                                ' user may jump to the downloads list.
                                If stringAffich.ToString.Length > 51 Then
                                    Reponse = MsgBox(stringAffich + vbCrLf + "Désirez-vous afficher la liste des téléchargements ?", vbYesNo Or vbInformation, "Liste des mises à jour")
                                Else
                                    Reponse = MsgBox("Aucune mise à jour des catalogues n'est disponible." & vbCrLf &
                                    "Désirez-vous afficher la liste des téléchargements ?", vbYesNo Or vbInformation, "Liste des mises à jour disponibles")
                                End If
                                If Reponse = VB.MsgBoxResult.Yes Then
                                    ' Tab page 7 is selected and refreshed before
                                    ' Bouton_Actualiser2_Click runs with Nothing arguments to fill
                                    ' the downloads list.
                                    Onglets.SelectedIndex = 7
                                    TabPagePartager.Refresh() : Refresh()
                                    Bouton_Actualiser2_Click(Nothing, Nothing)
                                End If
                            Else
                                ' In a silent call, the update count alone sets Label79:
                                ' orange-red text with singular or plural wording, or grey
                                ' "Catalogues à jour" when nothing differs.
                                If NbMajAuto <> 0 Then
                                    Label79.ForeColor = Color.OrangeRed
                                    If NbMajAuto = 1 Then Label79.Text = "1 mise à jour disponible"
                                    If NbMajAuto > 1 Then Label79.Text = CStr(NbMajAuto) + " mises à jour disponibles"
                                Else Label79.ForeColor = Color.FromArgb(80, 80, 80) : Label79.Text = "Catalogues à jour"
                                End If
                            End If
                            PictureBox_Evaluation.Focus()

                        Catch ex As Exception
                            ' IniReader may still be open if parsing failed mid-file. It is closed
                            ' before the temporary downloads are removed.
                            If IniReader IsNot Nothing Then IniReader.Close()
                            Label_Patienter.Visible = False
                            MsgBox("Une erreur est survenue pendant l'acquisition de données sur Internet." & vbCrLf &
                            "Vérifiez votre connexion à Internet, réessayez dans quelques minutes.", vbExclamation, "Vérification des Catalogues")
                            If System.IO.File.Exists(ftp_ALBUMS) = True Then System.IO.File.Delete(ftp_ALBUMS)
                            If System.IO.File.Exists(ftp_CATALOGUES) = True Then System.IO.File.Delete(ftp_CATALOGUES)
                            PictureBox_Evaluation.Focus()
                        End Try
                        ' This runs after both success and failure, so the downloaded index files
                        ' never outlive the check. The per-collection TELECHARGEMENTS archive is
                        ' kept.
                        If System.IO.File.Exists(ftp_ALBUMS) = True Then System.IO.File.Delete(ftp_ALBUMS)
                        If System.IO.File.Exists(ftp_CATALOGUES) = True Then System.IO.File.Delete(ftp_CATALOGUES)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appelant is the control captured when the context menu opened. This item empties its text.
    ''' </summary>
    Private Sub ComboBox_ContextMenuStrip5_Click(sender As Object, e As EventArgs) Handles ComboBox_ContextMenuStrip5.Click
        Appelant.Text = ""
    End Sub

    ''' <summary>
    ''' The clipboard text replaces the current selection, or is inserted at the caret when nothing
    ''' is selected. Without text on the clipboard only a warning is shown.
    ''' </summary>
    Private Sub ComboBox_ContextMenuStrip4_Click(sender As Object, e As EventArgs) Handles ComboBox_ContextMenuStrip4.Click
        If Clipboard.ContainsText = True Then
            Appelant.SelectedText = Clipboard.GetText
        Else
            MsgBox("Le presse papier ne contient pas de texte !", vbExclamation, "COLLER UNE IMAGE / DU TEXTE")
        End If
    End Sub
    ''' <summary>
    ''' Copying is skipped for an empty control and for Liste_Timbres. Without a selection the whole
    ''' text is copied.
    ''' </summary>
    Private Sub ComboBox_ContextMenuStrip3_Click(sender As Object, e As EventArgs) Handles ComboBox_ContextMenuStrip3.Click
        If Appelant.Text = "" Then Exit Sub
        If Appelant.name = "Liste_Timbres" Then Exit Sub
        If Appelant.SelectedText = "" Then
            My.Computer.Clipboard.SetText(Appelant.Text)
        Else
            My.Computer.Clipboard.SetText(Appelant.SelectedText)
        End If
    End Sub
    ''' <summary>
    ''' The menu is opened on whatever control has focus, which is recorded in Appelant for the
    ''' click handlers above. Items 2, 6 and 7 are re-enabled first, then narrowed by control name.
    ''' The first matching rule exits.
    ''' </summary>
    Private Sub ComboBox_ContextMenuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ComboBox_ContextMenuStrip.Opening
        Appelant = ActiveControl
        ComboBox_ContextMenuStrip.Enabled = True
        ComboBox_ContextMenuStrip2.Enabled = True
        ComboBox_ContextMenuStrip6.Enabled = True
        ComboBox_ContextMenuStrip7.Enabled = True
        ComboBox_ContextMenuStrip2.Select()

        ' InStr returns a position, so any name containing "List", or the TabControl_Fiche
        ' control, disables every item except ComboBox_ContextMenuStrip itself.
        If InStr(Appelant.name, "List") Or Appelant.name = "TabControl_Fiche" Then
            ComboBox_ContextMenuStrip2.Enabled = False
            ComboBox_ContextMenuStrip3.Enabled = False
            ComboBox_ContextMenuStrip4.Enabled = False
            ComboBox_ContextMenuStrip5.Enabled = False
            ComboBox_ContextMenuStrip6.Enabled = False
            ComboBox_ContextMenuStrip7.Enabled = False
            Exit Sub
        End If
        ' The three series checkboxes lose items 3, 4 and 5, which work on text. Every other
        ' control gets them back.
        If Appelant.Name = "CheckBox_Série" Or Appelant.Name = "CheckBox_SérieManco" Or Appelant.Name = "CheckBox_SérieDispo" Then
            ComboBox_ContextMenuStrip3.Enabled = False
            ComboBox_ContextMenuStrip4.Enabled = False
            ComboBox_ContextMenuStrip5.Enabled = False
        Else
            ComboBox_ContextMenuStrip3.Enabled = True
            ComboBox_ContextMenuStrip4.Enabled = True
            ComboBox_ContextMenuStrip5.Enabled = True
        End If
        ' For the year box and the lots combo, item 2 is disabled unless Liste_Timbres is
        ' currently shown in the catalogue colour.
        If (Appelant.Name = "TextBox_Année" Or Appelant.Name = "ComboBox_Lots") And Liste_Timbres.BackColor <> Color_Catalogue Then
            ComboBox_ContextMenuStrip2.Enabled = False
            Exit Sub
        End If
        ' These four fields keep the first item enabled, disable item 2 and move the menu
        ' selection to item 3.
        If Appelant.Name = "ComboBox_Thème" Or Appelant.Name = "ComboBox_Rubrique" Or Appelant.Name = "ComboBox_Pays" Or Appelant.Name = "TextBox_Numero_Timbre" Then
            ComboBox_ContextMenuStrip.Enabled = True
            ComboBox_ContextMenuStrip2.Enabled = False
            ComboBox_ContextMenuStrip3.Select()
            Exit Sub
        End If
    End Sub

End Class
