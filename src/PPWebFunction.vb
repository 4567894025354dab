Imports System.Net

''' <summary>
''' Accès aux fichiers partagés du serveur FTP : Site (ftp://hôte), Dossier (ex. www/dispolistes),
''' avec l'utilisateur et le mot de passe du compte. Le transfert passe par le WebClient fourni,
''' dont Collector suit la progression (DownloadProgressChanged, DownloadFileCompleted).
''' </summary>
Public Class PPWebFunction
    Private ReadOnly Site As String
    Private ReadOnly Dossier As String
    Private ReadOnly Utilisateur As String
    Private ReadOnly MotDePasse As String

    Public Sub New(Site As String, Dossier As String, Utilisateur As String, MotDePasse As String)
        Me.Site = Site
        Me.Dossier = Dossier
        Me.Utilisateur = Utilisateur
        Me.MotDePasse = MotDePasse
    End Sub

    ''' <summary>
    ''' Télécharge Fichier (relatif au dossier du site) vers Destination, en tâche de fond si
    ''' Asynchrone. Un échec au départ met "1" dans TextBox_Erreur de Collector et renvoie False.
    ''' </summary>
    Public Function Download(Fichier As String, Destination As String, Asynchrone As Boolean, Client As WebClient) As Boolean
        Try
            Client.Credentials = New NetworkCredential(Utilisateur, MotDePasse)
            Dim Adresse As New Uri(Site & "/" & Dossier & "/" & Fichier)
            If Asynchrone Then
                Client.DownloadFileAsync(Adresse, Destination)
            Else
                Client.DownloadFile(Adresse, Destination)
            End If
            Return True
        Catch ex As Exception
            Collector.TextBox_Erreur.Text = "1"
            Return False
        End Try
    End Function

End Class
