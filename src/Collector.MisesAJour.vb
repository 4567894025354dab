Imports System.Data.OleDb
Imports System.Net
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Imports System.Runtime.InteropServices


Partial Public Class Collector

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds three CDATA elements in the fixed order CATALOG_REF, SUBLEVEL_REF, OBJECT_REF and
    ''' joins them with no enclosing root element, so the caller must supply one.
    ''' </summary>
    Function CreerXmlObject(ByVal sCATALOG_REF As String, ByVal sSUBLEVEL_REF As String, ByVal sOBJECT_REF As String) As String
        CreerXmlObject = CreerXmlTag("CATALOG_REF", sCATALOG_REF)
        CreerXmlObject = CreerXmlObject + CreerXmlTag("SUBLEVEL_REF", sSUBLEVEL_REF)
        CreerXmlObject = CreerXmlObject + CreerXmlTag("OBJECT_REF", sOBJECT_REF)
    End Function


    Public Function CreerXmlTag(ByVal TagName As String, ByVal TagValue As String) As String
        ' The value is wrapped in a CDATA section, so characters such as < and & are kept without
        ' escaping. For example ("A", "x<y") gives <A><![CDATA[x<y]]></A>.
        CreerXmlTag = "<" & TagName & "><![CDATA[" & TagValue & "]]></" & TagName & ">"
    End Function


    ''' <summary>
    ''' The replacements run in order over the whole string. Separators and punctuation become
    ''' underscores, and the listed lowercase accented letters lose their accents. Uppercase
    ''' accented letters are not in the table and pass through unchanged. For example "Côte
    ''' d'Ivoire." becomes "Côte_d_Ivoire.", then "Cote_d_Ivoire.", then "Cote_d_Ivoire_".
    ''' </summary>
    Public Function Replace_all_characters(ByVal sText As String) As String
        sText = Replace(sText, " ", "_")
        sText = Replace(sText, "&", "_")
        sText = Replace(sText, "'", "_")
        sText = Replace(sText, ",", "_")
        sText = Replace(sText, "°", "_")
        sText = Replace(sText, "-", "_")
        sText = Replace(sText, "ç", "c")
        sText = Replace(sText, "é", "e")
        sText = Replace(sText, "è", "e")
        sText = Replace(sText, "ê", "e")
        sText = Replace(sText, "ë", "e")
        sText = Replace(sText, "â", "a")
        sText = Replace(sText, "à", "a")
        sText = Replace(sText, "ä", "a")
        sText = Replace(sText, "û", "u")
        sText = Replace(sText, "ü", "u")
        sText = Replace(sText, "ô", "o")
        sText = Replace(sText, "ï", "i")
        sText = Replace(sText, "î", "i")
        sText = Replace(sText, "ÿ", "y")

        ' Only a final dot is turned into an underscore, and dots elsewhere stay. The length test
        ' keeps Mid from being called on an empty string.
        If Len(sText) > 0 AndAlso Mid(sText, Len(sText), 1) = "." Then
            sText = Mid(sText, 1, Len(sText) - 1) & "_"
        End If

        Replace_all_characters = sText
    End Function

    Private Sub RecupAccesSite()
        'Récupération des paramètres de connexion au site ApplicationConfigFile
        Try
            ' Nothing is refreshed when offline mode is set and the last FTP ping succeeded.
            If sHorsConnexion = "Checked" And PingFTP = True Then Exit Sub

            ' The credentials are decrypted only on the first call. Later calls find
            ' stringUserMdp(0) already set and reuse both values.
            If IsNothing(stringUserMdp(0)) Then
                stringUserMdp(0) = "<ENCRYPTED_FTP_USER>"
                stringUserMdp(1) = "<ENCRYPTED_FTP_PASSWORD>"
                Label_Compteur.Text = ""
                Dim key As String = "<RC4_KEY>"

                stringUserMdp(0) = RC4DecryptNew(stringUserMdp(0), key)
                stringUserMdp(1) = RC4DecryptNew(stringUserMdp(1), key)
            End If

            ' PingPhila records general network availability, and the update check reads it to
            ' choose its warning.
            PingPhila = My.Computer.Network.IsAvailable

            ' An older copy is removed first, so a failed download cannot leave stale host data to
            ' be parsed below.
            If File.Exists(Dossier_Appli & "\Archives\HOSTFTP.txt") Then
                File.Delete(Dossier_Appli & "\Archives\HOSTFTP.txt")
            End If

            If PingPhila = True Then
                ' The download address is read from the registry value AdresseHOSTFTP under
                ' sRegPHILA, and a built-in default is used when that value is absent.
                My.Computer.Network.DownloadFile(CStr(My.Computer.Registry.GetValue(sRegPHILA, "AdresseHOSTFTP", "https://updates.example/dispolistes/HOSTFTP.txt")), Dossier_Appli & "\Archives\HOSTFTP.txt", "", True)
            Else
                ' Without a network, IsInternetActif is called only when Start equals 1.
                If Start = 1 Then IsInternetActif()
            End If

            If File.Exists(Dossier_Appli & "\Archives\HOSTFTP.txt") Then
                Dim objReader As StreamReader = File.OpenText(Dossier_Appli & "\Archives\HOSTFTP.txt")
                Dim TheFile_HOSTFTP = objReader.ReadToEnd()
                ' The file is split on "/". Part 0 becomes the FTP host, and part 1 is a message
                ' for Label1. For example "host/Texte" gives Host_Name_ftp "host" and the label
                ' "Texte". Any text after a second slash is ignored.
                Dim Temp2() = Split(TheFile_HOSTFTP, "/")
                objReader.Close()
                Host_Name_ftp = Temp2(0)

                Site_ftp = "ftp://" & Host_Name_ftp

                ' The label turns orange-red only when the message differs from what it already
                ' shows, and CRLF is converted to LF for display.
                If Temp2(1) <> Label1.Text Then
                    Label1.Text = Temp2(1).replace(vbCrLf, vbLf)
                    Label1.ForeColor = Color.OrangeRed
                End If
                ' The file is deleted once it has been read, so no host data persists between
                ' calls.
                File.Delete(Dossier_Appli & "\Archives\HOSTFTP.txt")
            End If

            ' PingFTP is what the callers test to choose between online and offline, with a 1500
            ' ms timeout. If no host file was read, the previous Host_Name_ftp is pinged.
            PingFTP = My.Computer.Network.Ping(Host_Name_ftp, 1500)
        Catch ex As Exception
            '' Je ne sais pas pourquoi il passe dans si sous Windows 7 Outil des mises à jour 
            '' donc je courcircuite le message d'erreur
        End Try
    End Sub

    ''' <summary>
    ''' Set by RecupAccesSite and read by the update check to decide whether to report a missing
    ''' Internet connection.
    ''' </summary>
    Public PingPhila As Boolean

    ''' <summary>
    ''' Handles clicks on four controls. When it is called with a Nothing sender, no message boxes
    ''' appear and the result is shown only in Label77. The checks run in order: licence, network,
    ''' server reachability, offline mode, then the version comparison.
    ''' </summary>
    Private Sub VérifierLesMisesÀJourToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click, PictureBox_Mise_A_Jour.Click, Label74.Click, Label77.Click
        'Vérification des mises à jour sur  ApplicationConfigFile
        Label_ExportMC.Visible = False

        ' Without registration the check stops before any network access.
        If Enregistré = False Then
            Label77.ForeColor = Color.FromArgb(80, 80, 80)
            Label77.Text = "Licence nécessaire"
            Label79.Text = "Licence nécessaire"
            Exit Sub
        End If

        If CheckBox_Hors_Connexion.Checked = True Then
            Label77.Text = "Hors connexion"
        Else
            Label77.Text = "Vérifier la mise à jour"
        End If

        Label79.Text = "Vérifier les mises à jour"

        ' Without a network, messages appear only for a real click. The server message depends on
        ' PingFTP from the last RecupAccesSite call.
        If My.Computer.Network.IsAvailable = False Then
            If Not IsNothing(sender) Then
                If PingPhila = False Then
                    MsgBox("Votre connexion Internet n'est pas active." & vbCrLf &
                           "Essayez à nouveau dans quelques minutes après avoir rétabli votre accès au réseau et à Internet.",
                          MsgBoxStyle.Exclamation, "Vérification de la version")
                End If
                If PingFTP = False Then
                    MsgBox("Le serveur de données partagées est inaccessible." & vbCrLf &
                       "PHILA-Collector est passé automatiquement en mode" & vbCrLf &
                        "HORS CONNEXION.",
                       MsgBoxStyle.Exclamation, "Vérification de la version IMPOSSIBLE")

                End If

                Label77.Text = "Internet nécessaire"
                Label79.Text = "Internet nécessaire"
            End If
            PictureBox_Evaluation.Focus()
        Else
            ' Refreshes the host, the credentials and PingFTP before they are used below.
            RecupAccesSite()
            If PingFTP = False Then
                If Not IsNothing(sender) Then
                    MsgBox("Le serveur de données partagées est inaccessible." & vbCrLf &
                           "PHILA-Collector est passé automatiquement en mode" & vbCrLf &
                            "HORS CONNEXION.",
                           MsgBoxStyle.Exclamation, "Vérification de la version IMPOSSIBLE")
                End If
                PictureBox_Evaluation.Focus()
                ' An unreachable server switches the form to offline mode by checking this box.
                CheckBox_Hors_Connexion.Checked = True
                Label77.ForeColor = Color.OrangeRed
                Label77.Text = "Hors connexion"
            Else
                ' Offline mode chosen by the user blocks the check even though the server
                ' answered.
                If CheckBox_Hors_Connexion.Checked = True Then
                    MsgBox("PHILA-Collector est en mode HORS CONNEXION." & vbCrLf &
                                   "Désactivez ce mode dans « Configurer / Options de démarrage »" & vbCrLf &
                                   "puis réalisez à nouveau la vérification de la version.",
                                   MsgBoxStyle.Exclamation, "Vérification de la version IMPOSSIBLE")
                Else
                    Dim StringLocalVersion As String
                    Dim StringGitHubVersion As String
                    Label_Patienter.Visible = True
                    ' Refresh paints the waiting label before the download blocks the interface.
                    Refresh()
                    StringLocalVersion = Dossier_Appli & "\Archives\VERSION.txt"
                    ' Built from the site, folder and credentials prepared by RecupAccesSite.
                    ' Because it is declared As Object, its methods are bound late.
                    Dim PPWeb As Object = New PPWebFunction(Site_ftp, Dossier_ftp, stringUserMdp(0), stringUserMdp(1))
                    Try
                        ' Deleting first means the File.Exists test below can only see a file
                        ' produced by this download.
                        If File.Exists(StringLocalVersion) Then File.Delete(StringLocalVersion)
                        PPWeb.Download("VERSION.txt", StringLocalVersion, False, FtpClient)
                    Catch ex As Exception
                        MsgBox("Une erreur est survenue pendant l'acquisition de données sur Internet." & vbCrLf &
                               "Vérifiez votre connexion à Internet, réessayez dans quelques minutes.",
                               MsgBoxStyle.Exclamation, "Vérification de la version")
                        Label_Patienter.Visible = False
                        If File.Exists(StringLocalVersion) Then File.Delete(StringLocalVersion)
                        Exit Sub
                    End Try
                    Label_Patienter.Visible = False
                    If File.Exists(StringLocalVersion) Then
                        ' Il s'agit du numéro de version (date de compilation du projet)
                        StringGitHubVersion = File.ReadAllText(StringLocalVersion)
                        ' The versions are compared as exact strings, so any difference, older or
                        ' newer, is reported as an available update.
                        If VersionLogiciel = StringGitHubVersion Then
                            If Not IsNothing(sender) Then
                                MsgBox("Aucune nouvelle version de PHILA-Collector n'est disponible." & vbCrLf &
                                   "Votre logiciel est à jour en v" & VersionLogiciel, MsgBoxStyle.Exclamation, "Vérification de la version")
                            End If
                            PictureBox_Evaluation.Focus()
                            Label77.ForeColor = Color.FromArgb(80, 80, 80)
                            Label77.Text = "Logiciel à jour"
                        Else
                            If File.Exists(StringLocalVersion) Then File.Delete(StringLocalVersion)
                            If Not IsNothing(sender) Then
                                Dim Msg As Object
                                Msg = MsgBox("Une mise à jour de PHILA-Collector est disponible." & vbCrLf &
                                    "Téléchargez et installez la mise à jour v" & StringGitHubVersion & "." & vbCrLf & vbCrLf &
                                    "Désirez-vous mettre à jour PHILA-Collector ?",
                                    MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Vérification de la version")
                                ' Yes switches to tab 7 and selects entry 5 of ComboBox_Fichier.
                                ' This method downloads nothing itself.
                                If Msg = vbYes Then
                                    Onglets.SelectedIndex = 7 : Refresh()
                                    ComboBox_Fichier.SelectedIndex = 5
                                End If
                            Else
                                ' A silent check reports the new version only in Label77.
                                Label77.ForeColor = Color.OrangeRed
                                Label77.Text = "Version " & StringGitHubVersion & " disponible"
                            End If
                        End If
                    Else
                        ' Reached when the download raised no error but left no file.
                        MsgBox("L'import d'un fichier de données a échoué." & vbCrLf & "L'opération en cours doit être interrompue.", MsgBoxStyle.Exclamation, "Vérification de la version")
                        If File.Exists(StringLocalVersion) Then File.Delete(StringLocalVersion)
                        PictureBox_Evaluation.Focus()
                    End If
                    ' Final cleanup, so the version file never outlives the check.
                    If File.Exists(StringLocalVersion) Then File.Delete(StringLocalVersion)
                End If
            End If
        End If

    End Sub

End Class
