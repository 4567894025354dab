' Declares a Windows Forms form as a partial class, holding the controls for editing texts, their
' style, colour and alignment. The constructor builds those controls through InitializeComponent.
' Dispose releases the designer's component container before the base form cleans up.
Imports System.Drawing.Drawing2D
#Disable Warning IDE1006 ' Styles de nommage
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MiseEnPage
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods in the partial class attach through Handles clauses; each
    ''' field stays Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents Label9 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents TextBox_LHTexte As TextBox
    Friend WithEvents Liste_Textes As ListBox
    Friend WithEvents Liste_Timbres_Page As ListBox
    Friend WithEvents PictureAlignHaut As PictureBox
    Friend WithEvents TextBox_XYTexte As TextBox
    Friend WithEvents Bouton_ModTexte As Button
    Friend WithEvents TextBox_Prochain As TextBox
    Friend WithEvents PictureAlignGauche As PictureBox
    Friend WithEvents PictureHaut As PictureBox
    Friend WithEvents PictureGauche As PictureBox
    Friend WithEvents PictureDroite As PictureBox
    Friend WithEvents PictureBas As PictureBox
    Friend WithEvents PictureAlignDroite As PictureBox
    Friend WithEvents PictureAlignBas As PictureBox
    Friend WithEvents ComboBox_Pas As ComboBox
    Friend WithEvents ComboBox_Taille As ComboBox
    Friend WithEvents TextBox_Texte As TextBox
    Friend WithEvents cbSouligné As CheckBox
    Friend WithEvents cbItalique As CheckBox
    Friend WithEvents cbGras As CheckBox
    Friend WithEvents ListBox_Couleur As ListBox
    Friend WithEvents Bouton_AjoutTexte As Button
    Friend WithEvents Bouton_SupTexte As Button
    Friend WithEvents Bouton_CopieTexte As Button
    Friend WithEvents PictureAlignCentre As PictureBox
    Friend WithEvents PictureAlignVertical As PictureBox
    Friend WithEvents Label_ErreurTexte As Label
    Friend WithEvents PictureBox_Possession As PictureBox
    Friend WithEvents cbDroite As CheckBox
    Friend WithEvents cbCentre As CheckBox
    Friend WithEvents cbGauche As CheckBox

    ''' <summary>
    ''' Starts as Nothing, since only this declaration is shown.
    ''' </summary>
    Private Page_Suivante As String

    ''' <summary>
    ''' InitializeComponent must run first, or any access to the control fields would hit Nothing.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even when releasing the container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose, not from finalization, and
            ' only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
#Enable Warning IDE1006 ' Styles de nommage
