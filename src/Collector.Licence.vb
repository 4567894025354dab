Imports DAO
Imports ICSharpCode.SharpZipLib
Imports System.Security.Cryptography
Imports System.Console
Imports System.Text
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.Numerics
Imports System.IO.Ports
Imports ICSharpCode.SharpZipLib.Zip


Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only read in the registered branch of Licence; an empty value leaves the premium line off
    ''' the account box.
    ''' </summary>
    Dim sPremium As Object
    Dim sDateReg As Object
    Dim sKey As Object
    ''' <summary>
    ''' Holds the registry key as read, before the placeholder below replaces a missing value.
    ''' </summary>
    Dim sOldKey2 As Object
    Dim sMailAndroid As Object

    ''' <summary>
    ''' Rebuilds the downloads list of the selected collection so that it keeps only the names found
    ''' in the current country and theme lists, and drops any count above 99 by 100.
    ''' </summary>
    Private Sub Nettoyer_Téléchargements()

        ' Finalisation automatique de la liste des pays repris dans Téléchargements (Supprime les 0 pour les pays non retenus )
        Dim item As Object
        Dim Items2 As Object
        Dim y As Integer
        Dim Indice As Object

        Try
            ' The "--" test runs on the full path returned by GetFiles, not just the file name.
            Items2 = Directory.GetFiles(Dossier_Appli + "\Archives\", "*.txt")
            For Each item In Items2
                If InStr(item, "--") <> 0 Then
                    File.Delete(item)
                End If
            Next

            ' The suffix is the selected index of CheckedList_Collections, so index 2 reads
            ' TELECHARGEMENTS-2.txt and no selection gives TELECHARGEMENTS--1.txt.
            Dim FichierTelechargements As String = Dossier_Appli & "\Archives\TELECHARGEMENTS-" & CheckedList_Collections.SelectedIndex & ".txt"

            ' Row 0 holds the name and row 1 the count; each line read adds one column, so after y
            ' lines there are y + 1 columns and the last is never filled.
            Dim TelechargPays(1, 0) As Object
            IniReader = File.OpenText(FichierTelechargements)
            Dim Pos_Ligne As Object
            y = 0
            Pos_Ligne = IniReader.ReadLine
            ' ReadLine returns Nothing at end of file, which VB treats as equal to "", so reading
            ' stops there or at the first blank line, and later lines are not written back.
            Do Until Pos_Ligne = ""
                Dim Ligne() As Object = Split(Pos_Ligne, "/")

                TelechargPays(0, y) = Ligne(0)

                ' A count above 99 loses 100, so "FRANCE/105" keeps 5 while 99 stays 99; a line
                ' without "/" throws and the outer Catch leaves the file unchanged.
                If Val(Ligne(1)) > 99 Then
                    Ligne(1) = CStr(Val(Ligne(1)) - 100)
                End If
                TelechargPays(1, y) = Ligne(1)
                y = y + 1
                ReDim Preserve TelechargPays(1, y)
                Pos_Ligne = IniReader.ReadLine
            Loop
            Dim X = y
            IniReader.Close()

            ' Sélection des listes des pays français, étrangers et Thèmes
            ListBox1.Items.Clear()
            ' ListBox1 serves as an uppercase lookup table, so a name in the file is kept only if
            ' it is written in capitals exactly as the list item.
            If Liste_Pays.Items.Count <> 0 Then
                For Indice = 0 To Liste_Pays.Items.Count - 1
                    ListBox1.Items.Add(Liste_Pays.Items(Indice).ToString.ToUpper)
                Next
            End If

            If Liste_Lots_Thèmes.Items.Count <> 0 Then
                For Indice = 0 To Liste_Lots_Thèmes.Items.Count - 1
                    ListBox1.Items.Add(Liste_Lots_Thèmes.Items(Indice).ToString.ToUpper)
                Next
            End If
            ' When both lists are empty nothing is blanked, and the rewritten file then holds one
            ' empty line.
            If ListBox1.Items.Count <> 0 Then
                For Indice = 0 To y - 1
                    If ListBox1.Items.IndexOf(TelechargPays(0, Indice)) = -1 Then TelechargPays(0, Indice) = "" ' Effacement pays ou thème non présent (ex : GRATUIT qui n'est pas un pays)
                Next
            End If

            If File.Exists(FichierTelechargements) Then
                File.Delete(FichierTelechargements)
            End If

            Dim objStreamWriter As StreamWriter
            objStreamWriter = New StreamWriter(FichierTelechargements, True, Encoding.UTF8)

            Try
                If ListBox1.Items.Count = 0 Then
                    objStreamWriter.WriteLine("")
                Else
                    For Indice = 0 To y - 1
                        If TelechargPays(0, Indice) <> "" Then objStreamWriter.WriteLine(TelechargPays(0, Indice) + "/" + TelechargPays(1, Indice))
                    Next
                End If
                objStreamWriter.Close()
            Catch ex As Exception
                objStreamWriter.Close()
            End Try

        Catch ex As Exception
            ' Any failure while reading only closes the reader; no message is shown.
            If Not IsNothing(IniReader) Then
                IniReader.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets the registration state shown on the form; Saisie True prompts for a key when the stored
    ''' one is not accepted.
    ''' </summary>
    Private Sub Licence(Saisie As Boolean)

        Dim dateregister As Date = Date.Now
        ' The first three characters, for example "D:\", give the root of the drive holding the
        ' application.
        Dim DossierVerif = Strings.Left(Dossier_Appli, 3)

        ' Contrôle de validité de la clé saisie
        sKey = My.Computer.Registry.GetValue(sRegExplorer, "Key", Nothing) ' Lecture de la clé d'enregistrement ancien modèle
        sOldKey2 = sKey
        sMailAndroid = My.Computer.Registry.GetValue(sRegExplorer, "eMailAndroid", Nothing)
        ' The 16-character placeholder lets Substring(0, 16) run when no key is stored, and
        ' matches none of the accepted values.
        If sKey = Nothing Then sKey = "AAAAAAAAAAAAAAAA"

        If File.Exists(DossierVerif & "AUTORUN.INF") = False Then

            If (sKey.Substring(0, 16) <> sLicenceValide) And (sKey.Substring(0, 16) <> sLicenceValide2) And (sKey.Substring(0, 16) <> sLicenceValide3) And (sKey.Substring(0, 16) <> sLicenceValide4) Then

                If Saisie = True Then

                    Dim sKey1 As String
                    Dim S1 As String
                    Dim results As String = InputBox("Veuillez saisir votre licence PHILA-Collector, ou connectez vous sur https://www.licences-timbres.example pour en acquérir une." & Chr(13) & Chr(10) & "Ne rien saisir pour utiliser gratuitement cette version pendant 10 jours.",
                                                     "Enregistrement de votre licence") ' Saisir la clé d'enregistrement
                    ' An empty entry, which InputBox also returns on Cancel, leaves before the
                    ' install date and the limit date are written.
                    If results.ToString = "" Then Exit Sub
                    sKey1 = results.ToString

                    sKey1 = Trim(sKey1)

                    Dim parts() As String
                    ' Any entry with fewer than three dash-separated parts, a lowercase letter or
                    ' fewer than 23 characters becomes a 23-character placeholder that cannot
                    ' match, so "ABCD-EFGH" is rejected.
                    parts = Split(sKey1, "-")
                    ' la licence doit avoir la forme XXXX-XXXX-XXXX , si moins de 3 parties ce n'est pas une licence valide
                    If parts.Length < 3 Then
                        sKey1 = "AAAAAAAAAAAAAAAAAAAAAAA"
                    End If

                    If sKey1.ToUpper <> sKey1 Then
                        sKey1 = "AAAAAAAAAAAAAAAAAAAAAAA"
                    End If

                    If sKey1 = "" Then sKey1 = "AAAAAAAAAAAAAAAAAAAAAAA"
                    If sKey1.Length < 23 Then
                        sKey1 = "AAAAAAAAAAAAAAAAAAAAAAA"
                    End If

                    ' Only the first 16 characters are compared; the rest of the entry is stored
                    ' but never checked.
                    S1 = sKey1.Substring(0, 16)

                    If (S1 <> sLicenceValide) And (S1 <> sLicenceValide2) And (S1 <> sLicenceValide3) And (S1 <> sLicenceValide4) Then
                        MsgBox("Votre licence personnelle est invalide !" & Chr(13) & Chr(10) & "Connectez vous sur https://www.licences-timbres.example pour en acquérir une. " & Chr(13) & Chr(10) & "Vous pouvez néanmoins utiliser PHILA-Collector pendant la période d'essai de 10 jours en version d'évaluation limitée.",
                               vbOKOnly + vbInformation, "Enregistrement de votre licence")
                        Enregistré = False
                    End If

                    If (S1 = sLicenceValide) Or (S1 = sLicenceValide2) Or (S1 = sLicenceValide3) Or (S1 = sLicenceValide4) Then
                        TextBox_Evaluation.ForeColor = Color.DarkGreen
                        TextBox_Evaluation.Text = "Utilisateur enregistré"
                        Enregistré = True
                        Durée = 10
                        TextBox_Compte_Utilisateur.Font = New Font("Tahoma", 11, FontStyle.Regular)
                        TextBox_Compte_Utilisateur.ForeColor = Color.FromArgb(80, 80, 80)
                        TextBox_Compte_Utilisateur.Text = sMailAndroid
                        If sPremium <> "" Then
                            TextBox_Compte_Utilisateur.Text &= vbCrLf & "MC Timbres : Activé"
                            TextBoxAndroidMail.Enabled = False
                        End If
                        ' The key is stored and read back, so sKey holds the registry value from
                        ' here on.
                        My.Computer.Registry.SetValue(sRegExplorer, "Key", sKey1)
                        sKey = My.Computer.Registry.GetValue(sRegExplorer, "Key", Nothing) ' Lecture de la clé d'enregistrement ancien modèle

                    End If

                End If
                ' Runs after the prompt whether the entry was accepted or not, and also when
                ' Saisie is False; Nothing compares equal to "", so an unset date counts as empty.
                If sDateReg = "" Then
                    My.Computer.Registry.SetValue(sRegExplorer, "DateInstall", dateregister.ToString)


                    My.Computer.Registry.SetValue(sRegExplorer, "AncienneInstall", "1")
                End If

            Else
                TextBox_Evaluation.ForeColor = Color.DarkGreen
                TextBox_Evaluation.Text = "Utilisateur enregistré"
                Enregistré = True
            End If
        Else
            TextBox_Evaluation.ForeColor = Color.DarkGreen
            TextBox_Evaluation.Text = "Utilisateur enregistré"
            Enregistré = True
            sKey = "<USB_LICENCE_KEY>"
        End If
        ' Set on every path except the early exit on an empty entry.
        Date_Limite_Licence = "31/12/9999"
    End Sub

    ''' <summary>
    ''' Asks once before closing unless Ne_Pas_Archiver is set: Yes saves and then closes, No closes
    ''' without saving, and Cancel keeps the form open.
    ''' </summary>
    Private Sub Collector_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim ReportModif As Boolean = Bouton_Vider.Enabled
        If Ne_Pas_Archiver = False Then
            ' Str puts a space before a positive number, which Trim removes, so Ancien_Bdd 3 shows
            ' Exporter3.mdb.
            ReponseClosing = MsgBox("Souhaitez-vous réaliser une sauvegarde de votre session de travail et générer l'archive .../Archives/Exporter" & Trim(Str(Ancien_Bdd)) & ".mdb" & " avant de Quitter ?", vbExclamation + vbYesNoCancel, "Archiver la session de travail puis Quitter")
            If ReponseClosing = MsgBoxResult.Yes Then
                Bouton_Sauvegarde_Click(Nothing, Nothing)
            End If
            If ReponseClosing = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
