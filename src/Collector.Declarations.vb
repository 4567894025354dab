' Holds the main form's shared state: database commands, text and key tables, registry paths,
' colours for each list view, FTP web clients, counters and flags. The constructor builds the
' designer controls, and Dispose releases the designer's components before the base form cleans
' up.
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form

    Public RequeteBddTimbres As New System.Data.OleDb.OleDbCommand
    Public RequeteBddImport As New System.Data.OleDb.OleDbCommand
    Public Champ(24) As String
    ''' <summary>
    ''' VB bounds are upper indices, so this is a 100 by 5 table, rows 0 to 99 and columns 0 to 4.
    ''' </summary>
    Public Textes(99, 4) As String
    Dim Enregistré = False, Feuilleté = False
    ReadOnly Pourcent = 100, Sauvegarde = 0
    Dim MargeX = 0, MargeY = 0
    ''' <summary>
    ''' With no As clause the elements are Object; the table is 101 by 3.
    ''' </summary>
    Public Clef_Timbre(100, 2)
    ReadOnly sRegExplorer = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\"
    ReadOnly sRegPHILA = "HKEY_CURRENT_USER\Software\PHILA-Collector\"
    ReadOnly sRegIE = "HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\PageSetup\"
    Dim TriDate2Utilisé As Boolean = True
    Dim bMouseMove = False
    Dim bZoneSelected = False
    Dim Affectation_Image = False
    Dim Pinceau As Color = Color.Black
    Dim Résolution As Double = 300
    Dim NbTimer_250 As Integer = 0
    Public Récup As Boolean = False
    Public Partager As Boolean = False
    Public Dossier_ftp = "www/dispolistes"
    Public stringUserMdp(1) As String
    Public WithEvents FtpClient As New Net.WebClient
    Public WithEvents FtpClientUpload As New Net.WebClient

    Public CancelPressed As Boolean = False
    Dim Exportation = False
    ''' <summary>
    ''' These arrays start with one slot, index 0.
    ''' </summary>
    Dim Clés_Liste_Timbres(0)
    Dim Clés_Liste_Timbres2(0)
    Dim Clés_Liste_Mancoliste(0)
    Dim Clés_Liste_Dispoliste(0)
    ReadOnly VersionLogiciel = "21.11.26.0"
    ReadOnly sLicenceValide = "<LICENCE_KEY_1>"
    ReadOnly sLicenceValide2 = "<LICENCE_KEY_2>"
    ReadOnly sLicenceValide3 = "<LICENCE_KEY_3>"
    ReadOnly sLicenceValide4 = "<LICENCE_KEY_4>"

    ReadOnly Color_Catalogue As Color = Color.FromArgb(255, 249, 205)
    ReadOnly Color_Catalogue_Exit As Color = Color.FromArgb(249, 249, 249)
    ReadOnly Color_Collection As Color = Color.FromArgb(235, 243, 243)
    ReadOnly Color_Mancoliste As Color = Color.FromArgb(255, 237, 227)
    ReadOnly Color_Dispoliste As Color = Color.FromArgb(208, 251, 205)
    Dim Clef_Select_Catalogue = 0
    Dim Clef_Select_Mancoliste = 0
    Dim Clef_Select_Dispoliste = 0
    Public AModifier As Boolean = False
    Dim NbModification As Integer = 0
    Dim NbMajAuto As Integer = 0
    Dim NbEXEMiseajour As Integer = 0

    ''' <summary>
    ''' This is 3 rows by 1 column; ReDim Preserve can only change the last dimension, so only the
    ''' column count can grow without losing data.
    ''' </summary>
    Dim TimbresAnnéeAffichée(2, 0) As String

    Public CléUSB = False
    Public NomBdd As String = "Timbres.mdb"
    Dim ImagePerso As String = ""

    ''' <summary>
    ''' InitializeComponent must run before any control on the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose, never from the finalizer, and
        ' the base form is disposed after them.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
