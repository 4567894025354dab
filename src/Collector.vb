' Declares a Windows Forms window's controls as Friend WithEvents fields, then a region of
' class-level fields that hold the window's working state. No logic runs here: event handlers
' attach to the control fields through Handles clauses, and the state fields persist between
' handler calls for the life of one form instance, so a value one handler stores is what the next
' handler reads. Database access is held as OleDb connections beside transaction fields, and image
' state as GDI+ Bitmap, Graphics and geometry fields. Several fields have no declared type. No
' field has an initializer, so each starts at its type's default value until code assigns it.
Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports System.Drawing
Imports ICSharpCode.SharpZipLib.Zip
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets other code in the same assembly reach each control directly, and WithEvents lets
    ''' methods bind to the control's events with Handles clauses. Assigning a new object to such a
    ''' field detaches those handlers from the old control and attaches them to the new one.
    ''' Assigning Nothing leaves the handlers bound to no object, so they stop firing.
    ''' </summary>
    Friend WithEvents Label40 As Label
    Friend WithEvents TextBox_DateRetrait As TextBox
    Friend WithEvents Label41 As Label
    Friend WithEvents TextBox_DateEmission As TextBox
    Friend WithEvents Label42 As Label
    ''' <summary>
    ''' A ContextMenuStrip appears when it is assigned to a control's ContextMenuStrip property or
    ''' is shown from code. Giving each item declared after it its own field lets a separate Click
    ''' handler be bound to each item.
    ''' </summary>
    Friend WithEvents Menu_Collection_Timbre As ContextMenuStrip
    Friend WithEvents ToolStripMenu_Neuf2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenu_Oblitéré2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenu_AjoutNeuf2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenu_AjoutOblitéré2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenu_Manquant2 As ToolStripMenuItem
    Friend WithEvents ComboBox_Dentelure As ComboBox
    Friend WithEvents ComboBox_Impression As ComboBox
    Friend WithEvents ComboBox_Graveur As ComboBox
    ''' <summary>
    ''' The chosen file is read from FileName after ShowDialog returns DialogResult.OK. On Cancel,
    ''' FileName keeps whatever value it held before the dialog opened.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    ''' <summary>
    ''' In a ListBox, SelectedIndex is -1 when nothing is selected. In a multiple-selection mode it
    ''' reports only the lowest index in SelectedIndices, so code that handles several rows must
    ''' read the whole collection.
    ''' </summary>
    Friend WithEvents ListBox_Pays_Lots As ListBox
    Friend WithEvents ListBox_Années As ListBox
    Friend WithEvents ListBox_Recherches As ListBox
    Friend WithEvents TextBox_Résultat As TextBox
    Friend WithEvents Bouton_Rechercher As Button
    Friend WithEvents DataGrid_Listes As DataGridView
    Friend WithEvents TabPageAlbums As TabPage
    Friend WithEvents cbPhotos As CheckBox
    Friend WithEvents cbNumerotation As CheckBox
    Friend WithEvents Bouton_ImpPage As Button
    Friend WithEvents cbEncadrement As CheckBox
    Friend WithEvents ListBox_PagesAlbum As ListBox
    Friend WithEvents ListBox_PaysAlbum As ListBox
    Friend WithEvents cbFondNoir As CheckBox
    ''' <summary>
    ''' A TrackBar's Value is an Integer that must lie between Minimum and Maximum. Setting it
    ''' outside that range throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents Label61 As Label
    Friend WithEvents Label60 As Label
    Friend WithEvents cbCadre As CheckBox
    ''' <summary>
    ''' A TabControl raises SelectedIndexChanged whenever the visible page changes. Its
    ''' SelectedIndex is -1 only while it holds no pages.
    ''' </summary>
    Friend WithEvents TabControl_Albums As TabControl
    Friend WithEvents TabPageAlbumVirtuel As TabPage
    ''' <summary>
    ''' The WebBrowser control hosts the Internet Explorer engine and navigates asynchronously. The
    ''' loaded document can be relied on only after the DocumentCompleted event has fired, not right
    ''' after Navigate returns.
    ''' </summary>
    Friend WithEvents WebBrowser_Pages As WebBrowser
    Friend WithEvents TabPagePhotos As TabPage
    Friend WithEvents WebBrowser_Photos As WebBrowser
    Friend WithEvents ListBox_AnnéesAlbum As ListBox
    Friend WithEvents Onglets As TabControl
    Friend WithEvents TabPageImport As TabPage
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBox_Dessinateur As ComboBox
    Friend WithEvents WebCDCollector As WebBrowser
    Friend WithEvents Menu_Grille_Timbre As ContextMenuStrip
    Friend WithEvents ToolStripGrille_Afficher As ToolStripMenuItem
    Friend WithEvents ToolStripGrille_AjoutNeuf As ToolStripMenuItem
    Friend WithEvents ToolStripGrille_AjoutOblit As ToolStripMenuItem
    Friend WithEvents cbGrille As CheckBox
    Friend WithEvents ComboBox_Cadre As ComboBox
    Friend WithEvents Bouton_Texte As Button
    Friend WithEvents cbTextes As CheckBox
    Friend WithEvents Label14 As Label
    Friend WithEvents TabPageBudget As TabPage
    Friend WithEvents DataGrid_Activités As DataGridView
    Friend WithEvents ComboBox_Activités As ComboBox
    ''' <summary>
    ''' MonthCalendar exposes the chosen range as SelectionStart and SelectionEnd. The two are equal
    ''' when a single day is picked.
    ''' </summary>
    Friend WithEvents Calendrier As MonthCalendar
    Friend WithEvents ComboBox_Produits As ComboBox
    Friend WithEvents TextBox_CoteActivité As TextBox
    Friend WithEvents TextBox_Prix As TextBox
    Friend WithEvents Bouton_SupprActivité As Button
    Friend WithEvents Bouton_AjoutActivité As Button
    Friend WithEvents Bouton_ModActivité As Button
    Friend WithEvents TextBox_ObsActivité As TextBox
    Friend WithEvents Bouton_ToutVoir As Button
    Friend WithEvents Bouton_Revenus As Button
    Friend WithEvents Bouton_Dépenses As Button
    Friend WithEvents ComboBox_Album2 As ComboBox
    Friend WithEvents ToolStripMenu_Tous As ToolStripMenuItem
    ''' <summary>
    ''' Inside this class, the bare name RichTextBox refers to this field. The fully qualified type
    ''' name keeps the declaration from depending on how that name resolves.
    ''' </summary>
    Friend WithEvents RichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents Bouton_Effacer As Button
    Friend WithEvents Bouton_Enregistrer As Button
    Friend WithEvents TabPageRecherches As TabPage
    Friend WithEvents TabPageAide As TabPage
    Friend WithEvents Label29 As Label
    Friend WithEvents Label64 As Label
    Friend WithEvents Label63 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label65 As Label
    Friend WithEvents Label66 As Label
    Friend WithEvents ComboBox_NbTotal2 As ComboBox
    Friend WithEvents TrackBar_Durée As TrackBar
    Friend WithEvents Bouton_Pleinecran As Button
    Friend WithEvents TabControl_Bdd As TabControl
    Friend WithEvents Base As TabPage
    Friend WithEvents Collections As TabPage
    Friend WithEvents ProgressBar_Import As ProgressBar
    Friend WithEvents Bouton_ImportAccess As Button
    Friend WithEvents Bouton_Vider As Button
    Friend WithEvents Bouton_Restaurer As Button
    Friend WithEvents Bouton_Sauvegarde As Button
    Friend WithEvents TextBox_Sauve As TextBox
    ''' <summary>
    ''' A CheckedListBox keeps ticked entries in CheckedItems, separate from the highlighted
    ''' SelectedItem. ItemCheck fires before the state changes, so inside that event CheckedItems
    ''' does not yet include the new tick; the new state is in the event's NewValue.
    ''' </summary>
    Friend WithEvents CheckedList_Collections As CheckedListBox
    Friend WithEvents Bouton_Renommer_Bdd As Button
    Friend WithEvents CheckedList_Utilisateurs As CheckedListBox
    Friend WithEvents TextBox_Bdd As TextBox
    Friend WithEvents TextBox_Utilisateur As TextBox
    Friend WithEvents Bouton_Renommer_Utilisateur As Button
    Friend WithEvents TabControl_Configuration As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents ComboBox_Polices As ComboBox
    ''' <summary>
    ''' DirectoryEntry comes from System.DirectoryServices, so the project must reference that
    ''' assembly for this declaration to compile.
    ''' </summary>
    Friend WithEvents DirectoryEntry1 As System.DirectoryServices.DirectoryEntry
    ''' <summary>
    ''' One ToolTip component serves many controls. The text for each control is registered with
    ''' SetToolTip, and the Active property switches all of those tips on or off at once.
    ''' </summary>
    Friend WithEvents ToolTip_Aide As ToolTip
    Friend WithEvents CheckBox_InfoBulles As CheckBox
    Friend WithEvents Label_Page As Label
    Friend WithEvents TabPageRetoucher As TabPage
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents lbFileName As Label
    Friend WithEvents Label_ImgRetouchée As Label
    Friend WithEvents pbImage As PictureBox
    Friend WithEvents pbNewImage As PictureBox
    Friend WithEvents bSelectImage As Button
    Friend WithEvents bSave As Button
    Friend WithEvents tbMarge As ComboBox
    Friend WithEvents tbTolerance As ComboBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents tbRotation As TrackBar
    Friend WithEvents bRecadrer As Button
    Friend WithEvents bNoicir As Button
    Friend WithEvents b90 As Button
    Friend WithEvents tbCompression As TrackBar
    Friend WithEvents TrackBar_Pinceau As TrackBar
    Friend WithEvents Label_DimScan As Label
    Friend WithEvents Bouton_Scanner As Button
    Friend WithEvents Réglages_ImageRet As TrackBar
    Friend WithEvents ComboBoxRet As ComboBox
    Friend WithEvents cbPhiligrane As CheckBox
    Friend WithEvents Bouton_Choix_Philigrane As Button
    Friend WithEvents ComboBox_TauxOblitCollec As ComboBox
    Friend WithEvents ComboBox_TauxNeufCollec As ComboBox
    Friend WithEvents CheckBox_TauxCollec As CheckBox
    Friend WithEvents ComboBox_TauxOblitDispo As ComboBox
    Friend WithEvents ComboBox_TauxNeufDispo As ComboBox
    Friend WithEvents CheckBox_TauxDispo As CheckBox
    Friend WithEvents CopierImageToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' What Text returns depends on TextMaskFormat, which decides whether mask literals and prompt
    ''' characters are included in the value read back.
    ''' </summary>
    Friend WithEvents MaskedTextBox_Motdepasse As MaskedTextBox
    Friend WithEvents TextBox_Pseudo As TextBox
    Friend WithEvents WebBrowser_PHILAWEB As WebBrowser
    Friend WithEvents Label_Admin As Label
    Friend WithEvents PictureBox_Accueil As PictureBox
    Friend WithEvents TextBox_Compte_Utilisateur As TextBox
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents PictureBox7 As PictureBox
    Friend WithEvents PictureBox8 As PictureBox
    Friend WithEvents PictureBox9 As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox_Mise_A_Jour As PictureBox
    Friend WithEvents PictureBox_Catalogues As PictureBox
    Friend WithEvents TextBox_Evaluation As TextBox
    Friend WithEvents PictureBox_Evaluation As PictureBox
    Friend WithEvents PictureBox10 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox12 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox13 As PictureBox
    Friend WithEvents PictureBox11 As PictureBox
    Friend WithEvents PictureBox15 As PictureBox
    Friend WithEvents Label44 As Label
    Friend WithEvents TextBox_Aide As TextBox
    Friend WithEvents TextBox_Images As TextBox
    Friend WithEvents TextBox_Install As TextBox
    Friend WithEvents Label47 As Label
    Friend WithEvents Label_Logiciel As Label
    Friend WithEvents Label_Quitter As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents Label49 As Label
    Friend WithEvents Label76 As Label
    Friend WithEvents Label74 As Label
    Friend WithEvents Label79 As Label
    Friend WithEvents Label77 As Label
    Friend WithEvents CheckBox_TauxManco As CheckBox
    Friend WithEvents ComboBox_TauxNeufManco As ComboBox
    Friend WithEvents ComboBox_TauxOblitManco As ComboBox
    Friend WithEvents Label_Pourcent_Collection As Label
    Friend WithEvents PictureBox_Gestion_Catalogue As PictureBox
    Friend WithEvents TextBox_Valeur As TextBox
    Friend WithEvents TextBox_Valeur_Sauve As TextBox
    Friend WithEvents TextBox_Qualité_Sauve As TextBox
    Friend WithEvents TextBox_Valeur_Sauve2 As TextBox
    Friend WithEvents TextBox_Qualité_Sauve2 As TextBox
    Friend WithEvents TextBox_Valeur_Sauve1 As TextBox
    Friend WithEvents TextBox_Qualité_Sauve1 As TextBox
    Friend WithEvents Label_Pourcent_Dispoliste As Label
    Friend WithEvents Label_Pourcent_Mancoliste As Label
    Friend WithEvents CheckBox_Vendre As CheckBox
    Friend WithEvents CheckBox_Acheter As CheckBox
    Friend WithEvents CheckBox_Série As CheckBox
    Friend WithEvents Label_CoteAnnée_Collection As Label
    Friend WithEvents Label_CoteTot_Année As Label
    Friend WithEvents Label_CoteMoyAnnée_Collection As Label
    Friend WithEvents Label_EtatPays2 As Label
    Friend WithEvents Label_EtatPays As Label
    Friend WithEvents Label_NeufOblitérés As Label
    Friend WithEvents Label_Collection As Label
    Friend WithEvents Bouton_Statistiques As Button
    Friend WithEvents Label84 As Label
    Friend WithEvents Label92 As Label
    Friend WithEvents PictureBox17 As PictureBox
    Friend WithEvents Label_Titre_Pays As Label
    Friend WithEvents Label_Nb_Images As Label
    Friend WithEvents Label_NbTimbres_Pays As Label
    Friend WithEvents PictureBox23 As PictureBox
    Friend WithEvents Label_Titre_Année As Label
    Friend WithEvents Label_Catal_Collec As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents CheckBox_SérieDispo As CheckBox
    Friend WithEvents Label22 As Label
    Friend WithEvents CheckBox_SérieManco As CheckBox
    Friend WithEvents PictureBox24 As PictureBox
    Friend WithEvents Label_NbMancoDispo As Label
    Friend WithEvents PictureBox16 As PictureBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Panel_Pochette As Panel
    Friend WithEvents TextBox_DimensionsProposées As TextBox
    Friend WithEvents Label97 As Label
    Friend WithEvents Panel_Pochette2 As Panel
    Friend WithEvents Label_ExportXLS2 As Label
    Friend WithEvents PictureBox25 As PictureBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Label_Poids As Label
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents PictureBox27 As PictureBox
    Friend WithEvents Label_Téléchargement As Label
    Friend WithEvents Bouton_Notes_Perso As Button
    Friend WithEvents GroupBox_Admin As GroupBox
    Friend WithEvents Panel_Internet_Info As Panel
    Friend WithEvents Bouton_ExportActivités As Button
    Friend WithEvents Label_Car_Activités As Label
    Friend WithEvents bRedimensionner As Button
    Friend WithEvents TextBox_Largeur As TextBox
    Friend WithEvents TextBox_Hauteur As TextBox
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' ColorDialog.Color holds the chosen colour after ShowDialog returns OK. The dialog opens
    ''' preselected on whatever Color was set before it was shown.
    ''' </summary>
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents Bouton_Color_Select As Button
    Friend WithEvents Bouton_Pipette As Button
    Friend WithEvents Label_Page_Multiple As Label
    Friend WithEvents cbEnNoirEtBlanc As CheckBox
    Friend WithEvents cbPerforations As CheckBox
    Friend WithEvents Picture_Plus As PictureBox
    Friend WithEvents Picture_Moins As PictureBox
    Friend WithEvents CheckBox_Texte_Exact As CheckBox
    ''' <summary>
    ''' These column objects index a row's Cells directly, as do a column's position or its Name
    ''' string. A column field keeps pointing at the same column object even if the user reorders
    ''' the columns on screen.
    ''' </summary>
    Friend WithEvents Clef As DataGridViewTextBoxColumn
    Friend WithEvents Numero_Timbre As DataGridViewTextBoxColumn
    Friend WithEvents Année As DataGridViewTextBoxColumn
    Friend WithEvents ValeurCouleur As DataGridViewTextBoxColumn
    Friend WithEvents Description As DataGridViewTextBoxColumn
    Friend WithEvents CoteNeuf As DataGridViewTextBoxColumn
    Friend WithEvents CoteOblitere As DataGridViewTextBoxColumn
    Friend WithEvents Prix As DataGridViewTextBoxColumn
    Friend WithEvents Page As DataGridViewTextBoxColumn
    Friend WithEvents Position As DataGridViewTextBoxColumn
    Friend WithEvents Pochette As DataGridViewTextBoxColumn
    Friend WithEvents NombreTotal As DataGridViewTextBoxColumn
    Friend WithEvents NombreOblitere As DataGridViewTextBoxColumn
    Friend WithEvents Valeur As DataGridViewTextBoxColumn
    Friend WithEvents Série As DataGridViewTextBoxColumn
    Friend WithEvents Achat As DataGridViewTextBoxColumn
    Friend WithEvents Vente As DataGridViewTextBoxColumn
    Friend WithEvents Pays As DataGridViewTextBoxColumn
    Friend WithEvents OBS As DataGridViewTextBoxColumn
    ''' <summary>
    ''' A DataGridViewImageColumn cell expects an Image or Icon value. A cell whose value is Nothing
    ''' shows the column's placeholder image unless the cell style's NullValue is changed.
    ''' </summary>
    Friend WithEvents Photo_Rechercher As DataGridViewImageColumn
    Friend WithEvents Lot As DataGridViewTextBoxColumn
    Friend WithEvents Panel_Resizing As Panel
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As DataGridViewTextBoxColumn
    Friend WithEvents Drapeau As DataGridViewImageColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents CatalogsXML As DataGridViewTextBoxColumn

#Region "Dimension des variables"
    ''' <summary>
    ''' A command run on an OleDbConnection that is not Open throws InvalidOperationException. The
    ''' connection stays open until Close or Dispose is called on it.
    ''' </summary>
    Public BddTimbres As System.Data.OleDb.OleDbConnection                          'Connexion Access
    Public BddImport As System.Data.OleDb.OleDbConnection                           'Connexion Access secondaire
    Public BddExport As System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' An OleDbTransaction is bound to the connection that began it. While it is pending, each
    ''' command on that connection must have its Transaction property set to it, or the Execute
    ''' methods throw InvalidOperationException. After Commit or Rollback, the field still
    ''' references the finished transaction, which cannot be reused.
    ''' </summary>
    Public ConnectBddTimbres As System.Data.OleDb.OleDbTransaction                  'Transaction pour connexion Access
    ''' <summary>
    ''' A transaction begun on one connection cannot be attached to commands on another, so each
    ''' transaction field here can serve only the connection that created it.
    ''' </summary>
    Public ConnectBddImport As System.Data.OleDb.OleDbTransaction                   'Transaction pour connexion Access2
    ''' <summary>
    ''' A StreamReader keeps its file open until Close or Dispose is called. ReadLine returns
    ''' Nothing once the end of the stream is reached, which is the usual loop exit.
    ''' </summary>
    Private IniReader As StreamReader
    Private Start As Integer                                                        'Position initiale pour découpage en mots
    Public CptAgrandir As Integer
    Public CptAgrandir1 As Integer
    Public CptTextes As Integer                                                     'Numéro du texte saisi
    Public CptChamp As Integer
    Public CptDos As Integer
    Public CptLoupe As Integer
    ''' <summary>
    ''' These folder and file path strings start as Nothing. Path.Combine throws
    ''' ArgumentNullException for a Nothing argument, so each must be assigned before it is combined
    ''' into a path.
    ''' </summary>
    Public Dossier_Appli As String
    Public Dossier_Photo As String
    Public Dossier_JPG As String
    Public Dossier_Import_Retoucher As String
    Private Fichier_Drapeau1 As String
    Private Fichier_Bdd As String
    Private Fichier_Photo As String
    Private Fichier_Photo_Sauve As String
    Private Fichier_PhotoDos As String
    Private Fichier_Photo_Temp As String
    Private Fichier_InfoGénérales As String
    Private Fichier_JPG As String
    Private Bdd_Access As String
    Private Table_Access As String
    Private Absence_Bdd As String
    Private RequeteSQL As String
    Private Bouton As String
    Public Choix_Pays As String                                                     'Pays sélectionné
    Public Pays_Images As String
    ''' <summary>
    ''' Index fields start at 0, which is also the first valid list position. A value never assigned
    ''' therefore looks the same as a real selection of the first entry, whereas ListBox and
    ''' ComboBox themselves use -1 for no selection.
    ''' </summary>
    Private Index_Pays As Integer                                                   'Index du pays sélectionné
    Public Choix_Lot As String                                                      'Lot sélectionné
    ''' <summary>
    ''' A ReadOnly field can be assigned only in its declaration or in a constructor of this class.
    ''' With no initializer here, any value it holds must come from a constructor.
    ''' </summary>
    Private ReadOnly Saisie_Lot As String
    Public Choix_Lot_Pays As String                                                 'Pays sélectionné (pour les lots)
    Public Choix_Pays_Lots As String
    Public Choix_Pays_Lots2 As String                                               'Pays sélectionné (pour les recherches par année et par lot)
    Private Recherche_Année As String
    Private Index_Pays_Lots As Integer
    Private Index_Lot As Integer
    Private Index_Année As Integer                                                  'Index de l'année sélectionnée
    Private Choix_Année As String                                                   'Année sélectionnée
    Private Index_Référence As Integer                                              'Index du timbre sélectionné
    Public Choix_Référence As String                                                'Timbre sélectionné
    ''' <summary>
    ''' Keys are held as Double, whose whole numbers are exact only up to 2^53
    ''' (9,007,199,254,740,992). Below that, equality between keys is exact; a key of
    ''' 9,007,199,254,740,993 would round to a neighbouring value.
    ''' </summary>
    Public Clef_Select As Double                                                    'Clé unique du timbre sélectionné
    Public Clef_Lue As Double                                                       'Clé unique lue
    Public Clef_Lue2 As Double
    Public ClefDeplacement As Double
    ''' <summary>
    ''' With no As clause this field is typed Object. It starts as Nothing, accepts a value of any
    ''' type, and arithmetic or comparison on it is resolved at run time from whatever it currently
    ''' holds.
    ''' </summary>
    Public Clef_Max
    Public Choix_Texte As String                                                    'Texte saisi
    ''' <summary>
    ''' Counts and totals from here on are Double. Adding 1 stays exact for whole numbers up to
    ''' 2^53. Sums of decimal amounts collect binary rounding, so 0.1 + 0.2 gives
    ''' 0.30000000000000004 rather than 0.3.
    ''' </summary>
    Private Nb_Total_Réf As Double
    Private Nb_Timbres_Pays As Double
    Private Nb_Total_Oblitérés As Double
    Private Nb_Total_OblitérésThématiques As Double
    Private Nb_Total_Timbres As Double
    Private Nb_Total_TimbresThématiques As Double
    Private Nb_TbrPays_Select As Double
    Private ValeurTbrPays_Select As Double
    Private PrixTbrPays_Select As Double
    Private Valeur_Totale As Double
    Private Prix_Total As Double
    Private Dépenses_Totales As Double
    Private Revenus_Totaux As Double
    Private Cote_Achats As Double
    Private Cote_Ventes As Double
    Public Erreur As Integer
    ''' <summary>
    ''' Each Boolean flag starts False when the form is created. It keeps its value across event
    ''' handlers until code changes it.
    ''' </summary>
    Private Clic_Recherche As Boolean
    Private GridMofif As Boolean
    Private AlbumsModif As Boolean
    Private AlbumsModif2 As Boolean
    Private Bouton_PrecVuiv1 As Boolean
    Private RetoucheModif As Boolean
    Private SelMultiple As Boolean
    Private GenMANCO As Boolean
    Private GenDISPO As Boolean
    Private SelMultipleAnnées As Boolean
    Private SelMultiplePages As Boolean
    Private SelMultiplePages2 As Boolean
    Private EntréeRecherche As Boolean
    ''' <summary>
    ''' A Bitmap wraps unmanaged GDI+ memory. Assigning a new Bitmap to one of these fields does not
    ''' release the previous one, which stays allocated until it is disposed or finalized.
    ''' </summary>
    Private ImportImage As Bitmap                                                   'Image importée
    Private ImageOriginale As Bitmap                                                'Image d'origine
    Private ImageOriginaleRecadree As Bitmap
    Public LCadre As Integer
    Public HCadre As Integer
    Public Nb_Images As Integer                                                     'Nombre d'images dans le chemin indiqué
    Public Nb_ImagesTotal As Integer
    ''' <summary>
    ''' Option Explicit On requires every variable to be declared but not typed. These fields have
    ''' no As clause, so they are Object, start as Nothing, and have their operations resolved at
    ''' run time.
    ''' </summary>
    Private sMajAuto
    Private sHorsConnexion
    Private sAncienInstall
    Private sLCadre
    Private sHCadre
    Private sLumContCoulReg
    Private sRetoucheReg
    Private sLoupeReg
    Private sBullesReg
    Private sEchelle
    Private sTauxCollec
    Private sTauxDispo
    Private sValeursTaux
    Private sPhotosReg
    Private sEtatRetoucher
    Private sEtatAlbum
    Private sLongPays
    Private Ancien_Bdd As Integer
    Private CoulTexte As String
    Public Copie_Temp As String
    Public Texte_Temp2 As String
    Public Texte_Temp3 As String
    Public Texte_Temp5 As String
    Public Texte_Temp6 As String
    Public Texte_Temp7 As String
    Public TexteAlbum_Temp As String
    Public TEXTE_Album As String
    Public SéparateurMonétaire As String
    Private Xsouris As Integer
    Private Ysouris As Integer
    Private LargeurOriginale As Integer
    Private HauteurOriginale As Integer
    Private LgDébut As Integer
    Private LgDébut1 As Integer
    Private LZoneCopie As Integer
    Private HZoneCopie As Integer
    Private HtDébut As Integer
    Private HtDébut1 As Integer
    ''' <summary>
    ''' These scale factors are Double, so a scaled coordinate is usually fractional. Converting it
    ''' back with CInt rounds halves to even: CInt(2.5) is 2 and CInt(3.5) is 4.
    ''' </summary>
    Private CoeffX As Double
    Private CoeffY As Double
    Private CoeffXY As Double
    ''' <summary>
    ''' RectangleF stores Single coordinates. Rectangle.Round, Truncate and Ceiling turn it into
    ''' whole pixels and can differ by one pixel per edge: an X of 10.6 becomes 11, 10 and 11
    ''' respectively.
    ''' </summary>
    Private ZoneCopie As RectangleF
    ''' <summary>
    ''' Point is a structure, so assigning PointT1 to PointT2 copies the coordinates. Changing one
    ''' afterwards does not affect the other.
    ''' </summary>
    Private PointT1 As Point
    Private PointT2 As Point
    Private NbTimer_3s As Integer
    Private ReadOnly sRegBELTEBEX
    Private Return_CoteTotale As Double
    Private Return_CoteAnnée As Double
    Private Return_NbTbrTotal As Integer
    Private IM As Image
    ''' <summary>
    ''' A Graphics object draws onto the surface it was created from and holds a native handle that
    ''' Dispose releases. It is no longer usable once the image it draws on has been disposed.
    ''' </summary>
    Private Graphe As Graphics
    Private PleinEcranUtilisé As Boolean
    Public Ancien_Index_Pays_Album As Integer
    Public Ancien_Index_Page_Album As Integer
    Public Ancien_Index_Année_Album As Integer
    Public Ancien_Index_Classeur_Album As Integer
    Public Ancien_Index_Recherche As Integer
    Public Ancien_Index_TabPageAlbums As Integer
    Private NbSansImage As Integer
    Private Scanner As Integer
    ''' <summary>
    ''' These four coordinates are untyped Object fields. Until assigned they are Nothing, which
    ''' late-bound arithmetic treats as 0, so Nothing + 5 yields 5.
    ''' </summary>
    Private m_X1
    Private m_Y1
    Private m_X2
    Private m_Y2
    Private m_OldImage As Bitmap
    Private m_ImageAvantRéglage As Bitmap
    Private m_ImageSansHorizontales As Bitmap
    Private nZoomEcran As Double
    Public StatusMEP As String
    Public DeplacerWeb As Boolean
    Public Host_Name_ftp As String
    Public Site_ftp As String
    Public SauvePaysLotAlbum As String
    Private Appelant
    Private TauxCollecNeuf As Double
    Private TauxCollecOblit As Double
    Private TauxDispoNeuf As Double
    Private TauxDispoOblit As Double
    Private MargeLeft As String
    Private MargeRight As String
    Private MargeTop As String
    Private MargeBottom As String
    Private Footer As String
    Private Header As String
    Private Durée As Double
    Private Liste_Sélectionnée As String
    ''' <summary>
    ''' Point is a structure, so reading PointAlbum into a local variable copies it. Changing that
    ''' local's X or Y leaves the field unchanged.
    ''' </summary>
    Public PointAlbum As Point
    Private Text_TextBox_CoteNeuf As String
    Private Text_TextBox_CoteOblitere As String
    Private En_Rouge As Boolean
    ''' <summary>
    ''' MsgBoxResult members run from Ok = 1 to No = 7. Until assigned, this field holds 0, which
    ''' matches no button.
    ''' </summary>
    Private Reponse10mn As MsgBoxResult
    Private ValeurCouleurHaut As Integer
    Private ImageLocationTemp As String
    Public Composant_Actif As String
    Private ModeEditionGrid As Boolean
    Private ColonneEditionGrid As Integer
    Private Ancienne_Recherche As Integer
    Public Date_Limite_Licence As String
    Public Ne_Pas_Archiver As Boolean
    ''' <summary>
    ''' Single keeps about seven significant digits, so a value such as 96.123456 is stored only
    ''' approximately.
    ''' </summary>
    Private RésolutionImageCopy As Single
    Public PingFTP As Boolean
    Public PingBeltebex As Boolean
    ''' <summary>
    ''' Declared with empty parentheses and no size, so it is Nothing until it is assigned or
    ''' ReDim'd. Reading Length or an element before then throws NullReferenceException, and ReDim
    ''' without Preserve discards any existing values.
    ''' </summary>
    Private IndexFeuilletés() As Integer
    Private OffsetXPerfo As Double
    ''' <summary>
    ''' Like Reponse10mn, this starts at 0, a value no MsgBoxResult member uses, until a message box
    ''' result is stored in it.
    ''' </summary>
    Private ReponseClosing As MsgBoxResult
    Private Entrée_Retoucher As Boolean
    Private SortieSurManquant As Boolean
#End Region
End Class
