Partial Class Collector
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabPageCatalogue As System.Windows.Forms.TabPage
    Friend WithEvents Liste_Timbres As System.Windows.Forms.ListBox
    Friend WithEvents Liste_Années As System.Windows.Forms.ListBox
    Friend WithEvents Liste_Pays As System.Windows.Forms.ListBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Année As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TextBox_CoteOblitere As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_CoteNeuf As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_ValeurCouleur As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox_Timbre As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox_Description As System.Windows.Forms.TextBox
    Friend WithEvents Bouton_Supprimer As System.Windows.Forms.Button
    Friend WithEvents Bouton_Ajouter As System.Windows.Forms.Button
    Friend WithEvents Bouton_Modifier As System.Windows.Forms.Button
    Friend WithEvents TextBox_Numero_Timbre As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_Nb_Pays As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_Nb_Années As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_Nb_Lots As System.Windows.Forms.TextBox
    Friend WithEvents Liste_Lots_Thèmes As System.Windows.Forms.ListBox
    Friend WithEvents TextBox_Nb_Timbres As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox_Pays As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Lots As System.Windows.Forms.ComboBox
    Friend WithEvents Menu_Catalogue_Timbre As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenu_Neuf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenu_Oblitéré As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenu_AjoutNeuf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenu_AjoutOblitéré As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Catalogue_Année As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenu_AnnéeNeuf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenu_AnnéeOblitéré As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Tirage As System.Windows.Forms.TextBox

    'Requis par le Concepteur Windows Form
    'Il peut être modifié à l'aide du Concepteur Windows Form.
    'Ne le modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip_Aide = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer_3s = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_025 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.DirectoryEntry1 = New System.DirectoryServices.DirectoryEntry()
        Me.Label_ExportMC = New System.Windows.Forms.Label()
        Me.Bouton_Pleinecran = New System.Windows.Forms.Button()
        Me.WebBrowser_Diaporama = New System.Windows.Forms.WebBrowser()
        Me.Onglets = New System.Windows.Forms.TabControl()
        Me.TabPageAccueil = New System.Windows.Forms.TabPage()
        Me.TabPageCatalogue = New System.Windows.Forms.TabPage()
        Me.TabPageRecherches = New System.Windows.Forms.TabPage()
        Me.TabPageBudget = New System.Windows.Forms.TabPage()
        Me.TabPageAlbums = New System.Windows.Forms.TabPage()
        Me.TabPageAide = New System.Windows.Forms.TabPage()
        Me.TabPageRetoucher = New System.Windows.Forms.TabPage()
        Me.TabPagePartager = New System.Windows.Forms.TabPage()
        Me.TabPageImport = New System.Windows.Forms.TabPage()
        Me.Panel_Accueil = New System.Windows.Forms.Panel()
        Me.Label_Logiciel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox_Accueil = New System.Windows.Forms.PictureBox()
        Me.TextBox_Evaluation = New System.Windows.Forms.TextBox()
        Me.TextBox_Compte_Utilisateur = New System.Windows.Forms.TextBox()
        Me.PictureBox_Evaluation = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.PictureBox_Mise_A_Jour = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.PictureBox_Catalogues = New System.Windows.Forms.PictureBox()
        Me.Label_Patienter = New System.Windows.Forms.Label()
        Me.Label_Quitter = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        Me.PictureBox15 = New System.Windows.Forms.PictureBox()
        Me.Label_Admin = New System.Windows.Forms.Label()
        Me.GroupBox_Admin = New System.Windows.Forms.GroupBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TextBox_Pseudo = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.MaskedTextBox_Motdepasse = New System.Windows.Forms.MaskedTextBox()
        Me.Bouton_Img_NA = New System.Windows.Forms.Button()
        Me.WebBrowser_PHILAWEB = New System.Windows.Forms.WebBrowser()
        Me.Label_Pays = New System.Windows.Forms.Label()
        Me.TextBox_Nb_Pays = New System.Windows.Forms.TextBox()
        Me.Liste_Pays = New System.Windows.Forms.ListBox()
        Me.Label_Thématiques = New System.Windows.Forms.Label()
        Me.TextBox_Nb_Lots = New System.Windows.Forms.TextBox()
        Me.Liste_Lots_Thèmes = New System.Windows.Forms.ListBox()
        Me.Label_Années = New System.Windows.Forms.Label()
        Me.TextBox_Nb_Années = New System.Windows.Forms.TextBox()
        Me.Liste_Années = New System.Windows.Forms.ListBox()
        Me.Label_Timbres = New System.Windows.Forms.Label()
        Me.TextBox_Nb_Timbres = New System.Windows.Forms.TextBox()
        Me.Liste_Timbres = New System.Windows.Forms.ListBox()
        Me.Label_Catal_Collec = New System.Windows.Forms.Label()
        Me.Panel_CMD = New System.Windows.Forms.Panel()
        Me.Bouton_C = New System.Windows.Forms.Button()
        Me.Bouton_M = New System.Windows.Forms.Button()
        Me.Bouton_D = New System.Windows.Forms.Button()
        Me.Label_Collec_Manco_Dispo = New System.Windows.Forms.Label()
        Me.Liste_Timbres2 = New System.Windows.Forms.ListBox()
        Me.ListBox_Mancoliste = New System.Windows.Forms.ListBox()
        Me.ListBox_Dispoliste = New System.Windows.Forms.ListBox()
        Me.Bouton_Ajouter = New System.Windows.Forms.Button()
        Me.Bouton_Modifier = New System.Windows.Forms.Button()
        Me.Bouton_Supprimer = New System.Windows.Forms.Button()
        Me.ListBox_Clés_Timbres = New System.Windows.Forms.ListBox()
        Me.ListBox_Clés_Collection = New System.Windows.Forms.ListBox()
        Me.ListBox_Clés_Mancoliste = New System.Windows.Forms.ListBox()
        Me.ListBox_Clés_Dispoliste = New System.Windows.Forms.ListBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.ListBox_Articles_Obs32 = New System.Windows.Forms.ListBox()
        Me.Label_Photo = New System.Windows.Forms.Label()
        Me.TabControl_Fiche = New System.Windows.Forms.TabControl()
        Me.TabPage_Fiche = New System.Windows.Forms.TabPage()
        Me.TabPage_Gérer = New System.Windows.Forms.TabPage()
        Me.TabPage_Album = New System.Windows.Forms.TabPage()
        Me.GroupBox_Info = New System.Windows.Forms.GroupBox()
        Me.Panel_Zoom = New System.Windows.Forms.Panel()
        Me.PictureBox_Zoom = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Timbre = New System.Windows.Forms.PictureBox()
        Me.Panel_Images = New System.Windows.Forms.Panel()
        Me.Bouton_Image1 = New System.Windows.Forms.Button()
        Me.Bouton_Image2 = New System.Windows.Forms.Button()
        Me.Bouton_Loupe = New System.Windows.Forms.Button()
        Me.Bouton_Editer = New System.Windows.Forms.Button()
        Me.Bouton_Chemin_Image = New System.Windows.Forms.Button()
        Me.Panel_Zoom2 = New System.Windows.Forms.Panel()
        Me.PictureBox21 = New System.Windows.Forms.PictureBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ComboBox_Pays = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBox_Lots = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox_Année = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox_Numero_Timbre = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBox_ValeurCouleur = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TextBox_CoteNeuf = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TextBox_CoteOblitere = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TextBox_Tirage = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TextBox_DateEmission = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TextBox_DateRetrait = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.ComboBox_Dentelure = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboBox_Impression = New System.Windows.Forms.ComboBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.ComboBox_Graveur = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox_Dessinateur = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label_Car_Desc = New System.Windows.Forms.Label()
        Me.TextBox_Description = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.ComboBox_Thème = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Rubrique = New System.Windows.Forms.ComboBox()
        Me.Label_Car_Obs = New System.Windows.Forms.Label()
        Me.RichTextBox_Observation = New System.Windows.Forms.RichTextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PictureBox16 = New System.Windows.Forms.PictureBox()
        Me.Label_Collection = New System.Windows.Forms.Label()
        Me.Label_NeufOblitérés = New System.Windows.Forms.Label()
        Me.Label_EtatTousPays = New System.Windows.Forms.Label()
        Me.Label_NeufOblitérésThématiques = New System.Windows.Forms.Label()
        Me.Label_EtatTousThématiques = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.PictureBox17 = New System.Windows.Forms.PictureBox()
        Me.Label_Titre_Pays = New System.Windows.Forms.Label()
        Me.Label_EtatPays = New System.Windows.Forms.Label()
        Me.Label_Nb_Images = New System.Windows.Forms.Label()
        Me.Label_NbTimbres_Pays = New System.Windows.Forms.Label()
        Me.Label_EtatPays2 = New System.Windows.Forms.Label()
        Me.Label_NbMancoDispo = New System.Windows.Forms.Label()
        Me.PictureBox_Drapeau1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.PictureBox23 = New System.Windows.Forms.PictureBox()
        Me.Label_Titre_Année = New System.Windows.Forms.Label()
        Me.Label_CoteTot_Année = New System.Windows.Forms.Label()
        Me.Label_NbTimbres_Année = New System.Windows.Forms.Label()
        Me.Label_CoteAnnée_Collection = New System.Windows.Forms.Label()
        Me.Label_CoteMoyAnnée_Collection = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.PictureBox24 = New System.Windows.Forms.PictureBox()
        Me.Bouton_Statistiques = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Bouton_Précédent = New System.Windows.Forms.Button()
        Me.Bouton_Suivant = New System.Windows.Forms.Button()
        Me.PictureBox_Possession = New System.Windows.Forms.PictureBox()
        Me.PictureBox25 = New System.Windows.Forms.PictureBox()
        Me.PictureBox27 = New System.Windows.Forms.PictureBox()
        Me.Label_Gérer_Timbre = New System.Windows.Forms.Label()
        Me.PictureBox_Gestion_Catalogue = New System.Windows.Forms.PictureBox()
        Me.Panel_Collection = New System.Windows.Forms.Panel()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.ComboBox_NbNeuf = New System.Windows.Forms.ComboBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.ComboBox_NbOblitere = New System.Windows.Forms.ComboBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.ComboBox_NbTotal = New System.Windows.Forms.ComboBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.ComboBox_Qualité = New System.Windows.Forms.ComboBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.TextBox_Valeur = New System.Windows.Forms.TextBox()
        Me.Label_Pourcent_Collection = New System.Windows.Forms.Label()
        Me.Label_Qté_Collection = New System.Windows.Forms.Label()
        Me.CheckBox_Série = New System.Windows.Forms.CheckBox()
        Me.CheckBox_TauxCollec = New System.Windows.Forms.CheckBox()
        Me.ComboBox_TauxNeufCollec = New System.Windows.Forms.ComboBox()
        Me.ComboBox_TauxOblitCollec = New System.Windows.Forms.ComboBox()
        Me.Bouton_Valider_Collection = New System.Windows.Forms.Button()
        Me.TextBox_Valeur_Sauve = New System.Windows.Forms.TextBox()
        Me.TextBox_Qualité_Sauve = New System.Windows.Forms.TextBox()
        Me.Panel_Mancoliste = New System.Windows.Forms.Panel()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.ComboBox_NbNeuf1 = New System.Windows.Forms.ComboBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.ComboBox_NbOblitere1 = New System.Windows.Forms.ComboBox()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.ComboBox_NbTotal1 = New System.Windows.Forms.ComboBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.ComboBox_QualitéManco = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBox_Valeur1 = New System.Windows.Forms.TextBox()
        Me.Label_Pourcent_Mancoliste = New System.Windows.Forms.Label()
        Me.Label_Qté_Mancoliste = New System.Windows.Forms.Label()
        Me.CheckBox_SérieManco = New System.Windows.Forms.CheckBox()
        Me.CheckBox_TauxManco = New System.Windows.Forms.CheckBox()
        Me.ComboBox_TauxNeufManco = New System.Windows.Forms.ComboBox()
        Me.ComboBox_TauxOblitManco = New System.Windows.Forms.ComboBox()
        Me.Bouton_Valider_Mancoliste = New System.Windows.Forms.Button()
        Me.TextBox_Valeur_Sauve1 = New System.Windows.Forms.TextBox()
        Me.TextBox_Qualité_Sauve1 = New System.Windows.Forms.TextBox()
        Me.Panel_Dispoliste = New System.Windows.Forms.Panel()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ComboBox_NbNeuf2 = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.ComboBox_NbOblitere2 = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ComboBox_NbTotal2 = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ComboBox_QualitéDispo = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox_Valeur2 = New System.Windows.Forms.TextBox()
        Me.Label_Pourcent_Dispoliste = New System.Windows.Forms.Label()
        Me.Label_Qté_Dispoliste = New System.Windows.Forms.Label()
        Me.CheckBox_SérieDispo = New System.Windows.Forms.CheckBox()
        Me.CheckBox_TauxDispo = New System.Windows.Forms.CheckBox()
        Me.ComboBox_TauxNeufDispo = New System.Windows.Forms.ComboBox()
        Me.ComboBox_TauxOblitDispo = New System.Windows.Forms.ComboBox()
        Me.Bouton_Valider_Dispoliste = New System.Windows.Forms.Button()
        Me.TextBox_Valeur_Sauve2 = New System.Windows.Forms.TextBox()
        Me.TextBox_Qualité_Sauve2 = New System.Windows.Forms.TextBox()
        Me.CheckBox_Acheter = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Vendre = New System.Windows.Forms.CheckBox()
        Me.Bouton_Précédent1 = New System.Windows.Forms.Button()
        Me.Bouton_Suivant1 = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ComboBox_Album = New System.Windows.Forms.ComboBox()
        Me.Bouton_Appliquer = New System.Windows.Forms.Button()
        Me.Panel_Pochette2 = New System.Windows.Forms.Panel()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.ComboBox_Page = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.TextBox_Numero2 = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.ComboBox_Numero3 = New System.Windows.Forms.ComboBox()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.TextBox_DimensionsProposées = New System.Windows.Forms.TextBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label_Alerte_Pochette = New System.Windows.Forms.Label()
        Me.Label_Résolution = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel_Pochette = New System.Windows.Forms.Panel()
        Me.PictureBox_Pochette = New System.Windows.Forms.PictureBox()
        Me.Bouton_Précédent2 = New System.Windows.Forms.Button()
        Me.Bouton_Suivant2 = New System.Windows.Forms.Button()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.ListBox_Pays_Lots = New System.Windows.Forms.ListBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.ListBox_Années = New System.Windows.Forms.ListBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.ListBox_Recherches = New System.Windows.Forms.ListBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.ComboBox_Texte_Saisi = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Album2 = New System.Windows.Forms.ComboBox()
        Me.CheckBox_Texte_Exact = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Rechercher = New System.Windows.Forms.CheckBox()
        Me.Bouton_Rechercher = New System.Windows.Forms.Button()
        Me.ComboBox_Filtrer_Recherche = New System.Windows.Forms.ComboBox()
        Me.Bouton_Exportmdb = New System.Windows.Forms.Button()
        Me.Bouton_Exportxls = New System.Windows.Forms.Button()
        Me.Bouton_Exportcsv = New System.Windows.Forms.Button()
        Me.Bouton_ImpRecherche = New System.Windows.Forms.Button()
        Me.Label_ExportXLS2 = New System.Windows.Forms.Label()
        Me.TextBox_Résultat = New System.Windows.Forms.TextBox()
        Me.PictureBox_Vignette = New System.Windows.Forms.PictureBox()
        Me.DataGrid_Listes = New System.Windows.Forms.DataGridView()
        Me.Clef = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Numero_Timbre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Année = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValeurCouleur = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CoteNeuf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CoteOblitere = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Prix = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Page = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Position = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Pochette = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NombreTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NombreOblitere = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Valeur = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Série = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Achat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Vente = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Pays = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OBS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Photo_Rechercher = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Lot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGrid_Activités = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Calendrier = New System.Windows.Forms.MonthCalendar()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.ComboBox_Activités = New System.Windows.Forms.ComboBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.ComboBox_Produits = New System.Windows.Forms.ComboBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.TextBox_Prix = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.TextBox_CoteActivité = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label_Car_Activités = New System.Windows.Forms.Label()
        Me.TextBox_ObsActivité = New System.Windows.Forms.TextBox()
        Me.Bouton_AjoutActivité = New System.Windows.Forms.Button()
        Me.Bouton_ModActivité = New System.Windows.Forms.Button()
        Me.Bouton_SupprActivité = New System.Windows.Forms.Button()
        Me.Bouton_ToutVoir = New System.Windows.Forms.Button()
        Me.Bouton_Revenus = New System.Windows.Forms.Button()
        Me.Bouton_Dépenses = New System.Windows.Forms.Button()
        Me.Bouton_ImpBudget = New System.Windows.Forms.Button()
        Me.Bouton_ExportActivités = New System.Windows.Forms.Button()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.TextBox_SaisieRechActiv = New System.Windows.Forms.TextBox()
        Me.Bouton_RechActiv = New System.Windows.Forms.Button()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.TextBox_Aide_Activités = New System.Windows.Forms.TextBox()
        Me.Panel_Options = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cbNumerotation = New System.Windows.Forms.CheckBox()
        Me.cbEncadrement = New System.Windows.Forms.CheckBox()
        Me.cbFondNoir = New System.Windows.Forms.CheckBox()
        Me.cbPhotos = New System.Windows.Forms.CheckBox()
        Me.cbTextes = New System.Windows.Forms.CheckBox()
        Me.cbGrille = New System.Windows.Forms.CheckBox()
        Me.cbZoom = New System.Windows.Forms.CheckBox()
        Me.cbSouris = New System.Windows.Forms.CheckBox()
        Me.cbEnCollection = New System.Windows.Forms.CheckBox()
        Me.cbEnNoirEtBlanc = New System.Windows.Forms.CheckBox()
        Me.cB_Valeur_Couleur = New System.Windows.Forms.CheckBox()
        Me.PictureAlignHautBas = New System.Windows.Forms.PictureBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.cbCadre = New System.Windows.Forms.CheckBox()
        Me.cbCadreExt = New System.Windows.Forms.CheckBox()
        Me.ComboBox_Cadre = New System.Windows.Forms.ComboBox()
        Me.cbTitre = New System.Windows.Forms.CheckBox()
        Me.cbPage = New System.Windows.Forms.CheckBox()
        Me.cbPerforations = New System.Windows.Forms.CheckBox()
        Me.Picture_Moins = New System.Windows.Forms.PictureBox()
        Me.Picture_Plus = New System.Windows.Forms.PictureBox()
        Me.cbPhiligrane = New System.Windows.Forms.CheckBox()
        Me.Bouton_Choix_Philigrane = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.TabControl_Albums = New System.Windows.Forms.TabControl()
        Me.TabPageAlbumVirtuel = New System.Windows.Forms.TabPage()
        Me.TabPagePhotos = New System.Windows.Forms.TabPage()
        Me.TabPage_Timbre = New System.Windows.Forms.TabPage()
        Me.TabPage_Afficher = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.WebBrowser_Pages = New System.Windows.Forms.WebBrowser()
        Me.Panel_Année_Album = New System.Windows.Forms.Panel()
        Me.WebBrowser_Photos = New System.Windows.Forms.WebBrowser()
        Me.WebBrowser_Timbre = New System.Windows.Forms.WebBrowser()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.WebBrowser_Aperçu = New System.Windows.Forms.WebBrowser()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Panel_Sélections = New System.Windows.Forms.Panel()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.ListBox_PaysAlbum = New System.Windows.Forms.ListBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.ListBox_AnnéesAlbum = New System.Windows.Forms.ListBox()
        Me.Label_Afficher_Albums = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.TextBox_NbPages = New System.Windows.Forms.TextBox()
        Me.ListBox_PagesAlbum = New System.Windows.Forms.ListBox()
        Me.Label_Page = New System.Windows.Forms.Label()
        Me.Label_Page_Multiple = New System.Windows.Forms.Label()
        Me.Bouton_Texte = New System.Windows.Forms.Button()
        Me.Bouton_Préface = New System.Windows.Forms.Button()
        Me.Bouton_ImpPage = New System.Windows.Forms.Button()
        Me.Bouton_Feuilleter = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.TrackBar_Durée = New System.Windows.Forms.TrackBar()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Bouton_Retouche = New System.Windows.Forms.Button()
        Me.Bouton_Info_Timbres = New System.Windows.Forms.Button()
        Me.Bouton_Notes_Perso = New System.Windows.Forms.Button()
        Me.Bouton_Enregistrer = New System.Windows.Forms.Button()
        Me.Bouton_Effacer = New System.Windows.Forms.Button()
        Me.Bouton_LOGI_Collector = New System.Windows.Forms.Button()
        Me.Bouton_MC_Timbres = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.PictureBox28 = New System.Windows.Forms.PictureBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.PictureBox29 = New System.Windows.Forms.PictureBox()
        Me.Label_Aides_Internet = New System.Windows.Forms.Label()
        Me.RichTextBox = New System.Windows.Forms.RichTextBox()
        Me.WebCDCollector = New System.Windows.Forms.WebBrowser()
        Me.bSelectImage = New System.Windows.Forms.Button()
        Me.Bouton_Scanner = New System.Windows.Forms.Button()
        Me.bSave = New System.Windows.Forms.Button()
        Me.ComboBox_DPI = New System.Windows.Forms.ComboBox()
        Me.Label_Poids = New System.Windows.Forms.Label()
        Me.lbFileName = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.tbRotation = New System.Windows.Forms.TrackBar()
        Me.b90 = New System.Windows.Forms.Button()
        Me.bRecadrer = New System.Windows.Forms.Button()
        Me.tbMarge = New System.Windows.Forms.ComboBox()
        Me.bNoicir = New System.Windows.Forms.Button()
        Me.tbTolerance = New System.Windows.Forms.ComboBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.tbCompression = New System.Windows.Forms.TrackBar()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.TrackBar_Pinceau = New System.Windows.Forms.TrackBar()
        Me.Bouton_Color_Select = New System.Windows.Forms.Button()
        Me.Bouton_Pipette = New System.Windows.Forms.Button()
        Me.CheckBox_RetAuto = New System.Windows.Forms.CheckBox()
        Me.ComboBoxRet = New System.Windows.Forms.ComboBox()
        Me.Réglages_ImageRet = New System.Windows.Forms.TrackBar()
        Me.Panel_Resizing = New System.Windows.Forms.Panel()
        Me.TextBox_Largeur = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.TextBox_Hauteur = New System.Windows.Forms.TextBox()
        Me.bRedimensionner = New System.Windows.Forms.Button()
        Me.Label_DimScan = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pbImage = New System.Windows.Forms.PictureBox()
        Me.Label_ImgRetouchée = New System.Windows.Forms.Label()
        Me.pbNewImage = New System.Windows.Forms.PictureBox()
        Me.ComboBox_Fichier = New System.Windows.Forms.ComboBox()
        Me.TextBox_RechercherGrille = New System.Windows.Forms.TextBox()
        Me.Bouton_RechercheBDD = New System.Windows.Forms.Button()
        Me.Bouton_Actualiser2 = New System.Windows.Forms.Button()
        Me.Bouton_ImportBdd = New System.Windows.Forms.Button()
        Me.ProgressBar_Partage = New System.Windows.Forms.ProgressBar()
        Me.Label_Compteur = New System.Windows.Forms.Label()
        Me.DataGridView_BddImages = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Drapeau = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CatalogsXML = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextBox_InfoPartage = New System.Windows.Forms.Label()
        Me.Label_Téléchargement = New System.Windows.Forms.Label()
        Me.TextBox_Erreur = New System.Windows.Forms.TextBox()
        Me.Panel_Internet_Info = New System.Windows.Forms.Panel()
        Me.PictureBox_Avatar = New System.Windows.Forms.PictureBox()
        Me.Label_Compte = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TextBoxAndroidMail = New System.Windows.Forms.TextBox()
        Me.ComboBox_Filtrer_Exporter_MC = New System.Windows.Forms.ComboBox()
        Me.Bouton_EXP_ANDROID = New System.Windows.Forms.Button()
        Me.ComboBox_Filtrer_Import_Bourse = New System.Windows.Forms.ComboBox()
        Me.ListBox_Catalogues = New System.Windows.Forms.ListBox()
        Me.Bouton_IMP_ANDROID = New System.Windows.Forms.Button()
        Me.ProgressBar_Android = New System.Windows.Forms.ProgressBar()
        Me.Label_Compteur_Android = New System.Windows.Forms.Label()
        Me.TabControl_Bdd = New System.Windows.Forms.TabControl()
        Me.Base = New System.Windows.Forms.TabPage()
        Me.Collections = New System.Windows.Forms.TabPage()
        Me.Bouton_Sauvegarde = New System.Windows.Forms.Button()
        Me.Label_Exporter = New System.Windows.Forms.Label()
        Me.Bouton_Restaurer = New System.Windows.Forms.Button()
        Me.Label_Restaurer = New System.Windows.Forms.Label()
        Me.Bouton_Vider = New System.Windows.Forms.Button()
        Me.Bouton_ImportAccess = New System.Windows.Forms.Button()
        Me.Label_Compteur2 = New System.Windows.Forms.Label()
        Me.ProgressBar_Import = New System.Windows.Forms.ProgressBar()
        Me.TextBox_Sauve = New System.Windows.Forms.TextBox()
        Me.CheckedList_Collections = New System.Windows.Forms.CheckedListBox()
        Me.TextBox_Bdd = New System.Windows.Forms.TextBox()
        Me.Bouton_Renommer_Bdd = New System.Windows.Forms.Button()
        Me.CheckedList_Utilisateurs = New System.Windows.Forms.CheckedListBox()
        Me.TextBox_Utilisateur = New System.Windows.Forms.TextBox()
        Me.Bouton_Renommer_Utilisateur = New System.Windows.Forms.Button()
        Me.Label_Patienter2 = New System.Windows.Forms.Label()
        Me.TabControl_Configuration = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CheckBox_InfoBulles = New System.Windows.Forms.CheckBox()
        Me.CheckBox_LongPays = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Maj_Auto = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Hors_Connexion = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Loupe = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Rech_Photos = New System.Windows.Forms.CheckBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.ComboBox_Polices = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.ComboBox_Echelles = New System.Windows.Forms.ComboBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.TextBox_Install = New System.Windows.Forms.TextBox()
        Me.TextBox_Images = New System.Windows.Forms.TextBox()
        Me.TextBox_Aide = New System.Windows.Forms.TextBox()
        Me.Menu_Catalogue_Timbre = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Titre_Timbre = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenu_Neuf = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_Oblitéré = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_AjoutNeuf = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_AjoutOblitéré = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenu_Tous = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_Rien = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulerToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerDeLaCollectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulerToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Collection_Timbre = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Titre_Timbre2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenu_Neuf2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_Oblitéré2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_AjoutNeuf2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_AjoutOblitéré2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnleverUnTimbreNeufNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoustraireUnTimbreOblitéréOblToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AffecterLesPrixÀLaCollectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBox2 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnnulerToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem43 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_Inverser = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenu_Manquant2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulerToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Catalogue_Année = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Titre_Année = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenu_AnnéeNeuf = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenu_AnnéeOblitéré = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DANSLADISPOLISTEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjouterUnNeufNEnDispolisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarquerLesImagesCommepersonnellesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulerToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulerToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DANSLESCATALOGUESToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulerToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DANSLADISPOLISTEToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Grille_Timbre = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripGrille_Afficher = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripGrille_AjoutNeuf = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripGrille_AjoutOblit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModifierLePrixDAchatUnitaireToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripGrille_NeufTous = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripGrille_OblitTous = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripGrille_SoustraireNeufTous = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripGrille_SoustraireOblitTous = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem36 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.AnnulerToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Picture_ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Picture_ContextMenuStrip4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Picture_ContextMenuStrip2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopierImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Picture_ContextMenuStrip3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem38 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem41 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem42 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Picture_ContextMenuStrip1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulerToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ComboBox_ContextMenuStrip1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_ContextMenuStrip2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_ContextMenuStrip3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_ContextMenuStrip4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_ContextMenuStrip5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_ContextMenuStrip6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_ContextMenuStrip7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bouton_ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AnnulerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfirmerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn2 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn3 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn4 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn5 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn6 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn7 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn8 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn9 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Onglets.SuspendLayout()
        Me.TabPageAccueil.SuspendLayout()
        Me.TabPageCatalogue.SuspendLayout()
        Me.TabPageRecherches.SuspendLayout()
        Me.TabPageBudget.SuspendLayout()
        Me.TabPageAlbums.SuspendLayout()
        Me.TabPageAide.SuspendLayout()
        Me.TabPageRetoucher.SuspendLayout()
        Me.TabPagePartager.SuspendLayout()
        Me.TabPageImport.SuspendLayout()
        Me.Panel_Accueil.SuspendLayout()
        CType(Me.PictureBox_Accueil, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Evaluation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Mise_A_Jour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Catalogues, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_Admin.SuspendLayout()
        Me.Panel_CMD.SuspendLayout()
        Me.TabControl_Fiche.SuspendLayout()
        Me.TabPage_Fiche.SuspendLayout()
        Me.TabPage_Gérer.SuspendLayout()
        Me.TabPage_Album.SuspendLayout()
        Me.GroupBox_Info.SuspendLayout()
        Me.Panel_Zoom.SuspendLayout()
        CType(Me.PictureBox_Zoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Timbre, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Images.SuspendLayout()
        Me.Panel_Zoom2.SuspendLayout()
        CType(Me.PictureBox21, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Drapeau1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        CType(Me.PictureBox23, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PictureBox24, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        CType(Me.PictureBox_Possession, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Gestion_Catalogue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Collection.SuspendLayout()
        Me.Panel_Mancoliste.SuspendLayout()
        Me.Panel_Dispoliste.SuspendLayout()
        Me.Panel_Pochette2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel_Pochette.SuspendLayout()
        CType(Me.PictureBox_Pochette, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Vignette, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid_Listes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid_Activités, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Options.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureAlignHautBas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox11.SuspendLayout()
        CType(Me.Picture_Moins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture_Plus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox12.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl_Albums.SuspendLayout()
        Me.TabPageAlbumVirtuel.SuspendLayout()
        Me.TabPagePhotos.SuspendLayout()
        Me.TabPage_Timbre.SuspendLayout()
        Me.TabPage_Afficher.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel_Année_Album.SuspendLayout()
        Me.Panel_Sélections.SuspendLayout()
        CType(Me.TrackBar_Durée, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox28, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        CType(Me.PictureBox29, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.tbRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbCompression, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar_Pinceau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Réglages_ImageRet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Resizing.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNewImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView_BddImages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Internet_Info.SuspendLayout()
        CType(Me.PictureBox_Avatar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl_Bdd.SuspendLayout()
        Me.Base.SuspendLayout()
        Me.Collections.SuspendLayout()
        Me.TabControl_Configuration.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Menu_Catalogue_Timbre.SuspendLayout()
        Me.Menu_Collection_Timbre.SuspendLayout()
        Me.Menu_Catalogue_Année.SuspendLayout()
        Me.Menu_Grille_Timbre.SuspendLayout()
        Me.Picture_ContextMenuStrip.SuspendLayout()
        Me.ComboBox_ContextMenuStrip.SuspendLayout()
        Me.Bouton_ContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip_Aide
        '
        '
        'Timer_3s
        '
        Me.Timer_3s.Interval = 3000
        '
        'Timer_025
        '
        Me.Timer_025.Interval = 250
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = ""
        '
        'SaveFileDialog1
        '
        '
        'ColorDialog1
        '
        '
        'DirectoryEntry1
        '
        '
        'Label_ExportMC
        '
        Me.Label_ExportMC.Location = New System.Drawing.Point(340, 300)
        Me.Label_ExportMC.Name = "Label_ExportMC"
        Me.Label_ExportMC.Size = New System.Drawing.Size(580, 110)
        Me.Label_ExportMC.TabIndex = 0
        Me.Label_ExportMC.BackColor = System.Drawing.Color.LightYellow
        Me.Label_ExportMC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label_ExportMC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label_ExportMC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label_ExportMC.Visible = False
        '
        'Bouton_Pleinecran
        '
        Me.Bouton_Pleinecran.Location = New System.Drawing.Point(8, 30)
        Me.Bouton_Pleinecran.Name = "Bouton_Pleinecran"
        Me.Bouton_Pleinecran.Size = New System.Drawing.Size(32, 32)
        Me.Bouton_Pleinecran.TabIndex = 1
        Me.Bouton_Pleinecran.BackgroundImage = Global.Collector.My.Resources.Resources.ic_7
        Me.Bouton_Pleinecran.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Bouton_Pleinecran.UseVisualStyleBackColor = True
        Me.Bouton_Pleinecran.Visible = False
        '
        'WebBrowser_Diaporama
        '
        Me.WebBrowser_Diaporama.Location = New System.Drawing.Point(4, 26)
        Me.WebBrowser_Diaporama.Name = "WebBrowser_Diaporama"
        Me.WebBrowser_Diaporama.Size = New System.Drawing.Size(841, 700)
        Me.WebBrowser_Diaporama.TabIndex = 2
        Me.WebBrowser_Diaporama.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser_Diaporama.Visible = False
        '
        'Onglets
        '
        Me.Onglets.Controls.Add(Me.TabPageAccueil)
        Me.Onglets.Controls.Add(Me.TabPageCatalogue)
        Me.Onglets.Controls.Add(Me.TabPageRecherches)
        Me.Onglets.Controls.Add(Me.TabPageBudget)
        Me.Onglets.Controls.Add(Me.TabPageAlbums)
        Me.Onglets.Controls.Add(Me.TabPageAide)
        Me.Onglets.Controls.Add(Me.TabPageRetoucher)
        Me.Onglets.Controls.Add(Me.TabPagePartager)
        Me.Onglets.Controls.Add(Me.TabPageImport)
        Me.Onglets.Location = New System.Drawing.Point(0, 0)
        Me.Onglets.Name = "Onglets"
        Me.Onglets.Size = New System.Drawing.Size(1264, 761)
        Me.Onglets.TabIndex = 3
        Me.Onglets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        'TabPageAccueil
        '
        Me.TabPageAccueil.Controls.Add(Me.Panel_Accueil)
        Me.TabPageAccueil.Location = New System.Drawing.Point(4, 22)
        Me.TabPageAccueil.Name = "TabPageAccueil"
        Me.TabPageAccueil.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAccueil.Size = New System.Drawing.Size(1256, 735)
        Me.TabPageAccueil.TabIndex = 0
        Me.TabPageAccueil.Text = "Accueil"
        Me.TabPageAccueil.UseVisualStyleBackColor = True
        '
        'TabPageCatalogue
        '
        Me.TabPageCatalogue.Controls.Add(Me.Label_Pays)
        Me.TabPageCatalogue.Controls.Add(Me.TextBox_Nb_Pays)
        Me.TabPageCatalogue.Controls.Add(Me.Liste_Pays)
        Me.TabPageCatalogue.Controls.Add(Me.Label_Thématiques)
        Me.TabPageCatalogue.Controls.Add(Me.TextBox_Nb_Lots)
        Me.TabPageCatalogue.Controls.Add(Me.Liste_Lots_Thèmes)
        Me.TabPageCatalogue.Controls.Add(Me.Label_Années)
        Me.TabPageCatalogue.Controls.Add(Me.TextBox_Nb_Années)
        Me.TabPageCatalogue.Controls.Add(Me.Liste_Années)
        Me.TabPageCatalogue.Controls.Add(Me.Label_Timbres)
        Me.TabPageCatalogue.Controls.Add(Me.TextBox_Nb_Timbres)
        Me.TabPageCatalogue.Controls.Add(Me.Liste_Timbres)
        Me.TabPageCatalogue.Controls.Add(Me.Label_Catal_Collec)
        Me.TabPageCatalogue.Controls.Add(Me.Panel_CMD)
        Me.TabPageCatalogue.Controls.Add(Me.Label_Collec_Manco_Dispo)
        Me.TabPageCatalogue.Controls.Add(Me.Liste_Timbres2)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox_Mancoliste)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox_Dispoliste)
        Me.TabPageCatalogue.Controls.Add(Me.Bouton_Ajouter)
        Me.TabPageCatalogue.Controls.Add(Me.Bouton_Modifier)
        Me.TabPageCatalogue.Controls.Add(Me.Bouton_Supprimer)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox_Clés_Timbres)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox_Clés_Collection)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox_Clés_Mancoliste)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox_Clés_Dispoliste)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox1)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox2)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox3)
        Me.TabPageCatalogue.Controls.Add(Me.ListBox_Articles_Obs32)
        Me.TabPageCatalogue.Controls.Add(Me.Label_Photo)
        Me.TabPageCatalogue.Controls.Add(Me.TabControl_Fiche)
        Me.TabPageCatalogue.Location = New System.Drawing.Point(4, 22)
        Me.TabPageCatalogue.Name = "TabPageCatalogue"
        Me.TabPageCatalogue.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCatalogue.Size = New System.Drawing.Size(1256, 735)
        Me.TabPageCatalogue.TabIndex = 1
        Me.TabPageCatalogue.Text = "Catalogue"
        Me.TabPageCatalogue.UseVisualStyleBackColor = True
        '
        'TabPageRecherches
        '
        Me.TabPageRecherches.Controls.Add(Me.Label53)
        Me.TabPageRecherches.Controls.Add(Me.ListBox_Pays_Lots)
        Me.TabPageRecherches.Controls.Add(Me.Label54)
        Me.TabPageRecherches.Controls.Add(Me.ListBox_Années)
        Me.TabPageRecherches.Controls.Add(Me.Label55)
        Me.TabPageRecherches.Controls.Add(Me.ListBox_Recherches)
        Me.TabPageRecherches.Controls.Add(Me.Label78)
        Me.TabPageRecherches.Controls.Add(Me.ComboBox_Texte_Saisi)
        Me.TabPageRecherches.Controls.Add(Me.ComboBox_Album2)
        Me.TabPageRecherches.Controls.Add(Me.CheckBox_Texte_Exact)
        Me.TabPageRecherches.Controls.Add(Me.CheckBox_Rechercher)
        Me.TabPageRecherches.Controls.Add(Me.Bouton_Rechercher)
        Me.TabPageRecherches.Controls.Add(Me.ComboBox_Filtrer_Recherche)
        Me.TabPageRecherches.Controls.Add(Me.Bouton_Exportmdb)
        Me.TabPageRecherches.Controls.Add(Me.Bouton_Exportxls)
        Me.TabPageRecherches.Controls.Add(Me.Bouton_Exportcsv)
        Me.TabPageRecherches.Controls.Add(Me.Bouton_ImpRecherche)
        Me.TabPageRecherches.Controls.Add(Me.Label_ExportXLS2)
        Me.TabPageRecherches.Controls.Add(Me.TextBox_Résultat)
        Me.TabPageRecherches.Controls.Add(Me.PictureBox_Vignette)
        Me.TabPageRecherches.Controls.Add(Me.DataGrid_Listes)
        Me.TabPageRecherches.Location = New System.Drawing.Point(4, 22)
        Me.TabPageRecherches.Name = "TabPageRecherches"
        Me.TabPageRecherches.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageRecherches.Size = New System.Drawing.Size(1256, 735)
        Me.TabPageRecherches.TabIndex = 2
        Me.TabPageRecherches.Text = "Recherches"
        Me.TabPageRecherches.UseVisualStyleBackColor = True
        '
        'TabPageBudget
        '
        Me.TabPageBudget.Controls.Add(Me.DataGrid_Activités)
        Me.TabPageBudget.Controls.Add(Me.Label29)
        Me.TabPageBudget.Controls.Add(Me.Calendrier)
        Me.TabPageBudget.Controls.Add(Me.Label63)
        Me.TabPageBudget.Controls.Add(Me.ComboBox_Activités)
        Me.TabPageBudget.Controls.Add(Me.Label64)
        Me.TabPageBudget.Controls.Add(Me.ComboBox_Produits)
        Me.TabPageBudget.Controls.Add(Me.Label65)
        Me.TabPageBudget.Controls.Add(Me.TextBox_Prix)
        Me.TabPageBudget.Controls.Add(Me.Label66)
        Me.TabPageBudget.Controls.Add(Me.TextBox_CoteActivité)
        Me.TabPageBudget.Controls.Add(Me.Label15)
        Me.TabPageBudget.Controls.Add(Me.Label_Car_Activités)
        Me.TabPageBudget.Controls.Add(Me.TextBox_ObsActivité)
        Me.TabPageBudget.Controls.Add(Me.Bouton_AjoutActivité)
        Me.TabPageBudget.Controls.Add(Me.Bouton_ModActivité)
        Me.TabPageBudget.Controls.Add(Me.Bouton_SupprActivité)
        Me.TabPageBudget.Controls.Add(Me.Bouton_ToutVoir)
        Me.TabPageBudget.Controls.Add(Me.Bouton_Revenus)
        Me.TabPageBudget.Controls.Add(Me.Bouton_Dépenses)
        Me.TabPageBudget.Controls.Add(Me.Bouton_ImpBudget)
        Me.TabPageBudget.Controls.Add(Me.Bouton_ExportActivités)
        Me.TabPageBudget.Controls.Add(Me.Label56)
        Me.TabPageBudget.Controls.Add(Me.TextBox_SaisieRechActiv)
        Me.TabPageBudget.Controls.Add(Me.Bouton_RechActiv)
        Me.TabPageBudget.Controls.Add(Me.Label57)
        Me.TabPageBudget.Controls.Add(Me.TextBox_Aide_Activités)
        Me.TabPageBudget.Location = New System.Drawing.Point(4, 22)
        Me.TabPageBudget.Name = "TabPageBudget"
        Me.TabPageBudget.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageBudget.Size = New System.Drawing.Size(1256, 735)
        Me.TabPageBudget.TabIndex = 3
        Me.TabPageBudget.Text = "Budget"
        Me.TabPageBudget.UseVisualStyleBackColor = True
        '
        'TabPageAlbums
        '
        Me.TabPageAlbums.Controls.Add(Me.Panel_Options)
        Me.TabPageAlbums.Controls.Add(Me.TabControl_Albums)
        Me.TabPageAlbums.Controls.Add(Me.Panel_Sélections)
        Me.TabPageAlbums.Controls.Add(Me.Bouton_Retouche)
        Me.TabPageAlbums.Location = New System.Drawing.Point(4, 22)
        Me.TabPageAlbums.Name = "TabPageAlbums"
        Me.TabPageAlbums.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAlbums.Size = New System.Drawing.Size(1256, 735)
        Me.TabPageAlbums.TabIndex = 4
        Me.TabPageAlbums.Text = "Albums"
        Me.TabPageAlbums.UseVisualStyleBackColor = True
        '
        'TabPageAide
        '
        Me.TabPageAide.Controls.Add(Me.Bouton_Info_Timbres)
        Me.TabPageAide.Controls.Add(Me.Bouton_Notes_Perso)
        Me.TabPageAide.Controls.Add(Me.Bouton_Enregistrer)
        Me.TabPageAide.Controls.Add(Me.Bouton_Effacer)
        Me.TabPageAide.Controls.Add(Me.Bouton_LOGI_Collector)
        Me.TabPageAide.Controls.Add(Me.Bouton_MC_Timbres)
        Me.TabPageAide.Controls.Add(Me.GroupBox5)
        Me.TabPageAide.Controls.Add(Me.GroupBox10)
        Me.TabPageAide.Controls.Add(Me.Label_Aides_Internet)
        Me.TabPageAide.Controls.Add(Me.RichTextBox)
        Me.TabPageAide.Controls.Add(Me.WebCDCollector)
        Me.TabPageAide.Location = New System.Drawing.Point(4, 22)
        Me.TabPageAide.Name = "TabPageAide"
        Me.TabPageAide.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAide.Size = New System.Drawing.Size(1256, 735)
        Me.TabPageAide.TabIndex = 5
        Me.TabPageAide.Text = "Aides Internet"
        Me.TabPageAide.UseVisualStyleBackColor = True
        '
        'TabPageRetoucher
        '
        Me.TabPageRetoucher.Controls.Add(Me.bSelectImage)
        Me.TabPageRetoucher.Controls.Add(Me.Bouton_Scanner)
        Me.TabPageRetoucher.Controls.Add(Me.bSave)
        Me.TabPageRetoucher.Controls.Add(Me.ComboBox_DPI)
        Me.TabPageRetoucher.Controls.Add(Me.Label_Poids)
        Me.TabPageRetoucher.Controls.Add(Me.lbFileName)
        Me.TabPageRetoucher.Controls.Add(Me.GroupBox3)
        Me.TabPageRetoucher.Controls.Add(Me.bRecadrer)
        Me.TabPageRetoucher.Controls.Add(Me.tbMarge)
        Me.TabPageRetoucher.Controls.Add(Me.bNoicir)
        Me.TabPageRetoucher.Controls.Add(Me.tbTolerance)
        Me.TabPageRetoucher.Controls.Add(Me.Label70)
        Me.TabPageRetoucher.Controls.Add(Me.tbCompression)
        Me.TabPageRetoucher.Controls.Add(Me.Label71)
        Me.TabPageRetoucher.Controls.Add(Me.TrackBar_Pinceau)
        Me.TabPageRetoucher.Controls.Add(Me.Bouton_Color_Select)
        Me.TabPageRetoucher.Controls.Add(Me.Bouton_Pipette)
        Me.TabPageRetoucher.Controls.Add(Me.CheckBox_RetAuto)
        Me.TabPageRetoucher.Controls.Add(Me.ComboBoxRet)
        Me.TabPageRetoucher.Controls.Add(Me.Réglages_ImageRet)
        Me.TabPageRetoucher.Controls.Add(Me.Panel_Resizing)
        Me.TabPageRetoucher.Controls.Add(Me.Label_DimScan)
        Me.TabPageRetoucher.Controls.Add(Me.SplitContainer1)
        Me.TabPageRetoucher.Location = New System.Drawing.Point(4, 22)
        Me.TabPageRetoucher.Name = "TabPageRetoucher"
        Me.TabPageRetoucher.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageRetoucher.Size = New System.Drawing.Size(1256, 735)
        Me.TabPageRetoucher.TabIndex = 6
        Me.TabPageRetoucher.Text = "Retoucher"
        Me.TabPageRetoucher.UseVisualStyleBackColor = True
        '
        'TabPagePartager
        '
        Me.TabPagePartager.Controls.Add(Me.ComboBox_Fichier)
        Me.TabPagePartager.Controls.Add(Me.TextBox_RechercherGrille)
        Me.TabPagePartager.Controls.Add(Me.Bouton_RechercheBDD)
        Me.TabPagePartager.Controls.Add(Me.Bouton_Actualiser2)
        Me.TabPagePartager.Controls.Add(Me.Bouton_ImportBdd)
        Me.TabPagePartager.Controls.Add(Me.ProgressBar_Partage)
        Me.TabPagePartager.Controls.Add(Me.Label_Compteur)
        Me.TabPagePartager.Controls.Add(Me.DataGridView_BddImages)
        Me.TabPagePartager.Controls.Add(Me.TextBox_InfoPartage)
        Me.TabPagePartager.Controls.Add(Me.Label_Téléchargement)
        Me.TabPagePartager.Controls.Add(Me.TextBox_Erreur)
        Me.TabPagePartager.Controls.Add(Me.Panel_Internet_Info)
        Me.TabPagePartager.Location = New System.Drawing.Point(4, 22)
        Me.TabPagePartager.Name = "TabPagePartager"
        Me.TabPagePartager.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePartager.Size = New System.Drawing.Size(1256, 735)
        Me.TabPagePartager.TabIndex = 7
        Me.TabPagePartager.Text = "Partager"
        Me.TabPagePartager.UseVisualStyleBackColor = True
        '
        'TabPageImport
        '
        Me.TabPageImport.Controls.Add(Me.TabControl_Bdd)
        Me.TabPageImport.Controls.Add(Me.TabControl_Configuration)
        Me.TabPageImport.Location = New System.Drawing.Point(4, 22)
        Me.TabPageImport.Name = "TabPageImport"
        Me.TabPageImport.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageImport.Size = New System.Drawing.Size(1256, 735)
        Me.TabPageImport.TabIndex = 8
        Me.TabPageImport.Text = "Configurer"
        Me.TabPageImport.UseVisualStyleBackColor = True
        '
        'Panel_Accueil
        '
        Me.Panel_Accueil.Controls.Add(Me.Label_Logiciel)
        Me.Panel_Accueil.Controls.Add(Me.Label9)
        Me.Panel_Accueil.Controls.Add(Me.Label1)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox_Accueil)
        Me.Panel_Accueil.Controls.Add(Me.TextBox_Evaluation)
        Me.Panel_Accueil.Controls.Add(Me.TextBox_Compte_Utilisateur)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox_Evaluation)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox5)
        Me.Panel_Accueil.Controls.Add(Me.Label74)
        Me.Panel_Accueil.Controls.Add(Me.Label77)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox_Mise_A_Jour)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox6)
        Me.Panel_Accueil.Controls.Add(Me.Label76)
        Me.Panel_Accueil.Controls.Add(Me.Label79)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox_Catalogues)
        Me.Panel_Accueil.Controls.Add(Me.Label_Patienter)
        Me.Panel_Accueil.Controls.Add(Me.Label_Quitter)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox1)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox2)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox3)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox7)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox8)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox9)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox10)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox11)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox12)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox13)
        Me.Panel_Accueil.Controls.Add(Me.PictureBox15)
        Me.Panel_Accueil.Controls.Add(Me.Label_Admin)
        Me.Panel_Accueil.Controls.Add(Me.GroupBox_Admin)
        Me.Panel_Accueil.Controls.Add(Me.WebBrowser_PHILAWEB)
        Me.Panel_Accueil.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Accueil.Name = "Panel_Accueil"
        Me.Panel_Accueil.Size = New System.Drawing.Size(1256, 735)
        Me.Panel_Accueil.TabIndex = 0
        '
        'Label_Logiciel
        '
        Me.Label_Logiciel.Location = New System.Drawing.Point(20, 16)
        Me.Label_Logiciel.Name = "Label_Logiciel"
        Me.Label_Logiciel.Size = New System.Drawing.Size(420, 28)
        Me.Label_Logiciel.TabIndex = 0
        Me.Label_Logiciel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(20, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(420, 18)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Gestion de collections de timbres"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(420, 40)
        Me.Label1.TabIndex = 2
        '
        'PictureBox_Accueil
        '
        Me.PictureBox_Accueil.Location = New System.Drawing.Point(20, 118)
        Me.PictureBox_Accueil.Name = "PictureBox_Accueil"
        Me.PictureBox_Accueil.Size = New System.Drawing.Size(110, 110)
        Me.PictureBox_Accueil.TabIndex = 3
        Me.PictureBox_Accueil.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox_Accueil.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Accueil.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'TextBox_Evaluation
        '
        Me.TextBox_Evaluation.Location = New System.Drawing.Point(150, 122)
        Me.TextBox_Evaluation.Name = "TextBox_Evaluation"
        Me.TextBox_Evaluation.Size = New System.Drawing.Size(280, 22)
        Me.TextBox_Evaluation.TabIndex = 4
        Me.TextBox_Evaluation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_Evaluation.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TextBox_Evaluation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TextBox_Evaluation.ReadOnly = True
        '
        'TextBox_Compte_Utilisateur
        '
        Me.TextBox_Compte_Utilisateur.Location = New System.Drawing.Point(150, 150)
        Me.TextBox_Compte_Utilisateur.Name = "TextBox_Compte_Utilisateur"
        Me.TextBox_Compte_Utilisateur.Size = New System.Drawing.Size(280, 70)
        Me.TextBox_Compte_Utilisateur.TabIndex = 5
        Me.TextBox_Compte_Utilisateur.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_Compte_Utilisateur.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TextBox_Compte_Utilisateur.Multiline = True
        Me.TextBox_Compte_Utilisateur.ReadOnly = True
        '
        'PictureBox_Evaluation
        '
        Me.PictureBox_Evaluation.Location = New System.Drawing.Point(144, 114)
        Me.PictureBox_Evaluation.Name = "PictureBox_Evaluation"
        Me.PictureBox_Evaluation.Size = New System.Drawing.Size(294, 112)
        Me.PictureBox_Evaluation.TabIndex = 6
        Me.PictureBox_Evaluation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(26, 252)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(40, 40)
        Me.PictureBox5.TabIndex = 7
        Me.PictureBox5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(74, 252)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(340, 18)
        Me.Label74.TabIndex = 8
        Me.Label74.Text = "Mise à jour du logiciel"
        Me.Label74.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'Label77
        '
        Me.Label77.Location = New System.Drawing.Point(74, 272)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(340, 18)
        Me.Label77.TabIndex = 9
        Me.Label77.Text = "Vérifier la mise à jour"
        Me.Label77.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'PictureBox_Mise_A_Jour
        '
        Me.PictureBox_Mise_A_Jour.Location = New System.Drawing.Point(20, 246)
        Me.PictureBox_Mise_A_Jour.Name = "PictureBox_Mise_A_Jour"
        Me.PictureBox_Mise_A_Jour.Size = New System.Drawing.Size(410, 52)
        Me.PictureBox_Mise_A_Jour.TabIndex = 10
        Me.PictureBox_Mise_A_Jour.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PictureBox6
        '
        Me.PictureBox6.Location = New System.Drawing.Point(26, 312)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(40, 40)
        Me.PictureBox6.TabIndex = 11
        Me.PictureBox6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(74, 312)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(340, 18)
        Me.Label76.TabIndex = 12
        Me.Label76.Text = "Mise à jour des catalogues"
        Me.Label76.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(74, 332)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(340, 18)
        Me.Label79.TabIndex = 13
        Me.Label79.Text = "Vérifier les mises à jour"
        Me.Label79.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'PictureBox_Catalogues
        '
        Me.PictureBox_Catalogues.Location = New System.Drawing.Point(20, 306)
        Me.PictureBox_Catalogues.Name = "PictureBox_Catalogues"
        Me.PictureBox_Catalogues.Size = New System.Drawing.Size(410, 52)
        Me.PictureBox_Catalogues.TabIndex = 14
        Me.PictureBox_Catalogues.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Label_Patienter
        '
        Me.Label_Patienter.Location = New System.Drawing.Point(20, 366)
        Me.Label_Patienter.Name = "Label_Patienter"
        Me.Label_Patienter.Size = New System.Drawing.Size(410, 20)
        Me.Label_Patienter.TabIndex = 15
        Me.Label_Patienter.Text = "Veuillez patienter ..."
        Me.Label_Patienter.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label_Patienter.Visible = False
        '
        'Label_Quitter
        '
        Me.Label_Quitter.Location = New System.Drawing.Point(20, 392)
        Me.Label_Quitter.Name = "Label_Quitter"
        Me.Label_Quitter.Size = New System.Drawing.Size(410, 24)
        Me.Label_Quitter.TabIndex = 16
        Me.Label_Quitter.Text = "Fermeture de PHILA-Collector en cours, veuillez patienter ..."
        Me.Label_Quitter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label_Quitter.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label_Quitter.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(20, 430)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(57, 430)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox2.TabIndex = 18
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(94, 430)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox3.TabIndex = 19
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox7
        '
        Me.PictureBox7.Location = New System.Drawing.Point(131, 430)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox7.TabIndex = 20
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox8
        '
        Me.PictureBox8.Location = New System.Drawing.Point(168, 430)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox8.TabIndex = 21
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox9
        '
        Me.PictureBox9.Location = New System.Drawing.Point(205, 430)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox9.TabIndex = 22
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox10
        '
        Me.PictureBox10.Location = New System.Drawing.Point(242, 430)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox10.TabIndex = 23
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox11
        '
        Me.PictureBox11.Location = New System.Drawing.Point(279, 430)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox11.TabIndex = 24
        Me.PictureBox11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox12
        '
        Me.PictureBox12.Location = New System.Drawing.Point(316, 430)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox12.TabIndex = 25
        Me.PictureBox12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox13
        '
        Me.PictureBox13.Location = New System.Drawing.Point(353, 430)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox13.TabIndex = 26
        Me.PictureBox13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox15
        '
        Me.PictureBox15.Location = New System.Drawing.Point(390, 430)
        Me.PictureBox15.Name = "PictureBox15"
        Me.PictureBox15.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox15.TabIndex = 27
        Me.PictureBox15.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label_Admin
        '
        Me.Label_Admin.Location = New System.Drawing.Point(20, 690)
        Me.Label_Admin.Name = "Label_Admin"
        Me.Label_Admin.Size = New System.Drawing.Size(60, 18)
        Me.Label_Admin.TabIndex = 28
        Me.Label_Admin.Text = "Admin"
        Me.Label_Admin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label_Admin.ForeColor = System.Drawing.Color.Gray
        '
        'GroupBox_Admin
        '
        Me.GroupBox_Admin.Controls.Add(Me.Label44)
        Me.GroupBox_Admin.Controls.Add(Me.TextBox_Pseudo)
        Me.GroupBox_Admin.Controls.Add(Me.Label47)
        Me.GroupBox_Admin.Controls.Add(Me.MaskedTextBox_Motdepasse)
        Me.GroupBox_Admin.Controls.Add(Me.Bouton_Img_NA)
        Me.GroupBox_Admin.Location = New System.Drawing.Point(20, 480)
        Me.GroupBox_Admin.Name = "GroupBox_Admin"
        Me.GroupBox_Admin.Size = New System.Drawing.Size(410, 110)
        Me.GroupBox_Admin.TabIndex = 29
        Me.GroupBox_Admin.Text = "Administration"
        Me.GroupBox_Admin.Visible = False
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(10, 22)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(90, 18)
        Me.Label44.TabIndex = 0
        Me.Label44.Text = "Pseudo"
        '
        'TextBox_Pseudo
        '
        Me.TextBox_Pseudo.Location = New System.Drawing.Point(110, 20)
        Me.TextBox_Pseudo.Name = "TextBox_Pseudo"
        Me.TextBox_Pseudo.Size = New System.Drawing.Size(180, 20)
        Me.TextBox_Pseudo.TabIndex = 1
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(10, 48)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(90, 18)
        Me.Label47.TabIndex = 2
        Me.Label47.Text = "Mot de passe"
        '
        'MaskedTextBox_Motdepasse
        '
        Me.MaskedTextBox_Motdepasse.Location = New System.Drawing.Point(110, 46)
        Me.MaskedTextBox_Motdepasse.Name = "MaskedTextBox_Motdepasse"
        Me.MaskedTextBox_Motdepasse.Size = New System.Drawing.Size(180, 20)
        Me.MaskedTextBox_Motdepasse.TabIndex = 3
        Me.MaskedTextBox_Motdepasse.UseSystemPasswordChar = True
        '
        'Bouton_Img_NA
        '
        Me.Bouton_Img_NA.Location = New System.Drawing.Point(10, 74)
        Me.Bouton_Img_NA.Name = "Bouton_Img_NA"
        Me.Bouton_Img_NA.Size = New System.Drawing.Size(280, 26)
        Me.Bouton_Img_NA.TabIndex = 4
        Me.Bouton_Img_NA.Text = "Déplacer les images sans timbre"
        Me.Bouton_Img_NA.UseVisualStyleBackColor = True
        Me.Bouton_Img_NA.Visible = False
        '
        'WebBrowser_PHILAWEB
        '
        Me.WebBrowser_PHILAWEB.Location = New System.Drawing.Point(450, 16)
        Me.WebBrowser_PHILAWEB.Name = "WebBrowser_PHILAWEB"
        Me.WebBrowser_PHILAWEB.Size = New System.Drawing.Size(790, 700)
        Me.WebBrowser_PHILAWEB.TabIndex = 30
        Me.WebBrowser_PHILAWEB.MinimumSize = New System.Drawing.Size(20, 20)
        '
        'Label_Pays
        '
        Me.Label_Pays.Location = New System.Drawing.Point(6, 6)
        Me.Label_Pays.Name = "Label_Pays"
        Me.Label_Pays.Size = New System.Drawing.Size(110, 16)
        Me.Label_Pays.TabIndex = 0
        Me.Label_Pays.Text = "Pays"
        '
        'TextBox_Nb_Pays
        '
        Me.TextBox_Nb_Pays.Location = New System.Drawing.Point(116, 4)
        Me.TextBox_Nb_Pays.Name = "TextBox_Nb_Pays"
        Me.TextBox_Nb_Pays.Size = New System.Drawing.Size(45, 20)
        Me.TextBox_Nb_Pays.TabIndex = 1
        Me.TextBox_Nb_Pays.ReadOnly = True
        '
        'Liste_Pays
        '
        Me.Liste_Pays.Location = New System.Drawing.Point(6, 26)
        Me.Liste_Pays.Name = "Liste_Pays"
        Me.Liste_Pays.Size = New System.Drawing.Size(155, 212)
        Me.Liste_Pays.TabIndex = 2
        Me.Liste_Pays.IntegralHeight = False
        Me.ToolTip_Aide.SetToolTip(Me.Liste_Pays, "Pays du catalogue : choisissez un pays pour afficher ses années." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Thématiques
        '
        Me.Label_Thématiques.Location = New System.Drawing.Point(6, 244)
        Me.Label_Thématiques.Name = "Label_Thématiques"
        Me.Label_Thématiques.Size = New System.Drawing.Size(110, 16)
        Me.Label_Thématiques.TabIndex = 3
        Me.Label_Thématiques.Text = "Thématiques"
        '
        'TextBox_Nb_Lots
        '
        Me.TextBox_Nb_Lots.Location = New System.Drawing.Point(116, 242)
        Me.TextBox_Nb_Lots.Name = "TextBox_Nb_Lots"
        Me.TextBox_Nb_Lots.Size = New System.Drawing.Size(45, 20)
        Me.TextBox_Nb_Lots.TabIndex = 4
        Me.TextBox_Nb_Lots.ReadOnly = True
        '
        'Liste_Lots_Thèmes
        '
        Me.Liste_Lots_Thèmes.Location = New System.Drawing.Point(6, 264)
        Me.Liste_Lots_Thèmes.Name = "Liste_Lots_Thèmes"
        Me.Liste_Lots_Thèmes.Size = New System.Drawing.Size(155, 150)
        Me.Liste_Lots_Thèmes.TabIndex = 5
        Me.Liste_Lots_Thèmes.IntegralHeight = False
        Me.ToolTip_Aide.SetToolTip(Me.Liste_Lots_Thèmes, "Thématiques, MANCOLISTE et DISPOLISTE : choisissez une thématique pour afficher ses années." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Années
        '
        Me.Label_Années.Location = New System.Drawing.Point(6, 420)
        Me.Label_Années.Name = "Label_Années"
        Me.Label_Années.Size = New System.Drawing.Size(110, 16)
        Me.Label_Années.TabIndex = 6
        Me.Label_Années.Text = "Années"
        '
        'TextBox_Nb_Années
        '
        Me.TextBox_Nb_Années.Location = New System.Drawing.Point(116, 418)
        Me.TextBox_Nb_Années.Name = "TextBox_Nb_Années"
        Me.TextBox_Nb_Années.Size = New System.Drawing.Size(45, 20)
        Me.TextBox_Nb_Années.TabIndex = 7
        Me.TextBox_Nb_Années.ReadOnly = True
        '
        'Liste_Années
        '
        Me.Liste_Années.Location = New System.Drawing.Point(6, 440)
        Me.Liste_Années.Name = "Liste_Années"
        Me.Liste_Années.Size = New System.Drawing.Size(155, 210)
        Me.Liste_Années.TabIndex = 8
        Me.Liste_Années.ContextMenuStrip = Me.Menu_Catalogue_Année
        Me.Liste_Années.IntegralHeight = False
        Me.Liste_Années.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ToolTip_Aide.SetToolTip(Me.Liste_Années, "Années du pays ou de la thématique. Clic droit : actions sur les années sélectionnées." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Timbres
        '
        Me.Label_Timbres.Location = New System.Drawing.Point(167, 6)
        Me.Label_Timbres.Name = "Label_Timbres"
        Me.Label_Timbres.Size = New System.Drawing.Size(75, 16)
        Me.Label_Timbres.TabIndex = 9
        Me.Label_Timbres.Text = "Timbres"
        '
        'TextBox_Nb_Timbres
        '
        Me.TextBox_Nb_Timbres.Location = New System.Drawing.Point(242, 4)
        Me.TextBox_Nb_Timbres.Name = "TextBox_Nb_Timbres"
        Me.TextBox_Nb_Timbres.Size = New System.Drawing.Size(45, 20)
        Me.TextBox_Nb_Timbres.TabIndex = 10
        Me.TextBox_Nb_Timbres.ReadOnly = True
        '
        'Liste_Timbres
        '
        Me.Liste_Timbres.Location = New System.Drawing.Point(167, 26)
        Me.Liste_Timbres.Name = "Liste_Timbres"
        Me.Liste_Timbres.Size = New System.Drawing.Size(120, 624)
        Me.Liste_Timbres.TabIndex = 11
        Me.Liste_Timbres.ContextMenuStrip = Me.Menu_Catalogue_Timbre
        Me.Liste_Timbres.IntegralHeight = False
        Me.Liste_Timbres.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ToolTip_Aide.SetToolTip(Me.Liste_Timbres, "Timbres du catalogue de l'année. Clic droit : collection, mancoliste, dispoliste." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Catal_Collec
        '
        Me.Label_Catal_Collec.Location = New System.Drawing.Point(167, 692)
        Me.Label_Catal_Collec.Name = "Label_Catal_Collec"
        Me.Label_Catal_Collec.Size = New System.Drawing.Size(120, 18)
        Me.Label_Catal_Collec.TabIndex = 12
        Me.Label_Catal_Collec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Panel_CMD
        '
        Me.Panel_CMD.Controls.Add(Me.Bouton_C)
        Me.Panel_CMD.Controls.Add(Me.Bouton_M)
        Me.Panel_CMD.Controls.Add(Me.Bouton_D)
        Me.Panel_CMD.Location = New System.Drawing.Point(293, 2)
        Me.Panel_CMD.Name = "Panel_CMD"
        Me.Panel_CMD.Size = New System.Drawing.Size(120, 24)
        Me.Panel_CMD.TabIndex = 13
        '
        'Bouton_C
        '
        Me.Bouton_C.Location = New System.Drawing.Point(0, 0)
        Me.Bouton_C.Name = "Bouton_C"
        Me.Bouton_C.Size = New System.Drawing.Size(40, 24)
        Me.Bouton_C.TabIndex = 0
        Me.Bouton_C.Text = "C"
        Me.Bouton_C.UseVisualStyleBackColor = False
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_C, "Afficher la liste de la Collection." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_M
        '
        Me.Bouton_M.Location = New System.Drawing.Point(40, 0)
        Me.Bouton_M.Name = "Bouton_M"
        Me.Bouton_M.Size = New System.Drawing.Size(40, 24)
        Me.Bouton_M.TabIndex = 1
        Me.Bouton_M.Text = "M"
        Me.Bouton_M.UseVisualStyleBackColor = False
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_M, "Afficher la MANCOLISTE." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_D
        '
        Me.Bouton_D.Location = New System.Drawing.Point(80, 0)
        Me.Bouton_D.Name = "Bouton_D"
        Me.Bouton_D.Size = New System.Drawing.Size(40, 24)
        Me.Bouton_D.TabIndex = 2
        Me.Bouton_D.Text = "D"
        Me.Bouton_D.UseVisualStyleBackColor = False
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_D, "Afficher la DISPOLISTE." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Collec_Manco_Dispo
        '
        Me.Label_Collec_Manco_Dispo.Location = New System.Drawing.Point(293, 28)
        Me.Label_Collec_Manco_Dispo.Name = "Label_Collec_Manco_Dispo"
        Me.Label_Collec_Manco_Dispo.Size = New System.Drawing.Size(120, 16)
        Me.Label_Collec_Manco_Dispo.TabIndex = 14
        '
        'Liste_Timbres2
        '
        Me.Liste_Timbres2.Location = New System.Drawing.Point(293, 46)
        Me.Liste_Timbres2.Name = "Liste_Timbres2"
        Me.Liste_Timbres2.Size = New System.Drawing.Size(120, 604)
        Me.Liste_Timbres2.TabIndex = 15
        Me.Liste_Timbres2.ContextMenuStrip = Me.Menu_Collection_Timbre
        Me.Liste_Timbres2.IntegralHeight = False
        Me.Liste_Timbres2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ToolTip_Aide.SetToolTip(Me.Liste_Timbres2, "Timbres de la Collection. Clic droit : quantités, qualité, valeur." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ListBox_Mancoliste
        '
        Me.ListBox_Mancoliste.Location = New System.Drawing.Point(293, 46)
        Me.ListBox_Mancoliste.Name = "ListBox_Mancoliste"
        Me.ListBox_Mancoliste.Size = New System.Drawing.Size(120, 604)
        Me.ListBox_Mancoliste.TabIndex = 16
        Me.ListBox_Mancoliste.ContextMenuStrip = Me.Menu_Collection_Timbre
        Me.ListBox_Mancoliste.IntegralHeight = False
        Me.ListBox_Mancoliste.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ToolTip_Aide.SetToolTip(Me.ListBox_Mancoliste, "Timbres de la MANCOLISTE (timbres recherchés). Clic droit : quantités, qualité, valeur." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ListBox_Dispoliste
        '
        Me.ListBox_Dispoliste.Location = New System.Drawing.Point(293, 46)
        Me.ListBox_Dispoliste.Name = "ListBox_Dispoliste"
        Me.ListBox_Dispoliste.Size = New System.Drawing.Size(120, 604)
        Me.ListBox_Dispoliste.TabIndex = 17
        Me.ListBox_Dispoliste.ContextMenuStrip = Me.Menu_Collection_Timbre
        Me.ListBox_Dispoliste.IntegralHeight = False
        Me.ListBox_Dispoliste.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ToolTip_Aide.SetToolTip(Me.ListBox_Dispoliste, "Timbres de la DISPOLISTE (timbres à céder). Clic droit : quantités, qualité, valeur." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Ajouter
        '
        Me.Bouton_Ajouter.Location = New System.Drawing.Point(167, 656)
        Me.Bouton_Ajouter.Name = "Bouton_Ajouter"
        Me.Bouton_Ajouter.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Ajouter.TabIndex = 18
        Me.Bouton_Ajouter.Text = "Ajouter"
        Me.Bouton_Ajouter.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Ajouter, "Ajouter le timbre saisi dans la fiche au catalogue." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Modifier
        '
        Me.Bouton_Modifier.Location = New System.Drawing.Point(293, 656)
        Me.Bouton_Modifier.Name = "Bouton_Modifier"
        Me.Bouton_Modifier.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Modifier.TabIndex = 19
        Me.Bouton_Modifier.Text = "Modifier"
        Me.Bouton_Modifier.UseVisualStyleBackColor = True
        '
        'Bouton_Supprimer
        '
        Me.Bouton_Supprimer.Location = New System.Drawing.Point(293, 688)
        Me.Bouton_Supprimer.Name = "Bouton_Supprimer"
        Me.Bouton_Supprimer.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Supprimer.TabIndex = 20
        Me.Bouton_Supprimer.Text = "Supprimer"
        Me.Bouton_Supprimer.UseVisualStyleBackColor = True
        '
        'ListBox_Clés_Timbres
        '
        Me.ListBox_Clés_Timbres.Location = New System.Drawing.Point(6, 700)
        Me.ListBox_Clés_Timbres.Name = "ListBox_Clés_Timbres"
        Me.ListBox_Clés_Timbres.Size = New System.Drawing.Size(18, 20)
        Me.ListBox_Clés_Timbres.TabIndex = 21
        Me.ListBox_Clés_Timbres.Visible = False
        '
        'ListBox_Clés_Collection
        '
        Me.ListBox_Clés_Collection.Location = New System.Drawing.Point(26, 700)
        Me.ListBox_Clés_Collection.Name = "ListBox_Clés_Collection"
        Me.ListBox_Clés_Collection.Size = New System.Drawing.Size(18, 20)
        Me.ListBox_Clés_Collection.TabIndex = 22
        Me.ListBox_Clés_Collection.Visible = False
        '
        'ListBox_Clés_Mancoliste
        '
        Me.ListBox_Clés_Mancoliste.Location = New System.Drawing.Point(46, 700)
        Me.ListBox_Clés_Mancoliste.Name = "ListBox_Clés_Mancoliste"
        Me.ListBox_Clés_Mancoliste.Size = New System.Drawing.Size(18, 20)
        Me.ListBox_Clés_Mancoliste.TabIndex = 23
        Me.ListBox_Clés_Mancoliste.Visible = False
        '
        'ListBox_Clés_Dispoliste
        '
        Me.ListBox_Clés_Dispoliste.Location = New System.Drawing.Point(66, 700)
        Me.ListBox_Clés_Dispoliste.Name = "ListBox_Clés_Dispoliste"
        Me.ListBox_Clés_Dispoliste.Size = New System.Drawing.Size(18, 20)
        Me.ListBox_Clés_Dispoliste.TabIndex = 24
        Me.ListBox_Clés_Dispoliste.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(86, 700)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(18, 20)
        Me.ListBox1.TabIndex = 25
        Me.ListBox1.Visible = False
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(106, 700)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(18, 20)
        Me.ListBox2.TabIndex = 26
        Me.ListBox2.Visible = False
        '
        'ListBox3
        '
        Me.ListBox3.Location = New System.Drawing.Point(126, 700)
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.Size = New System.Drawing.Size(18, 20)
        Me.ListBox3.TabIndex = 27
        Me.ListBox3.Visible = False
        '
        'ListBox_Articles_Obs32
        '
        Me.ListBox_Articles_Obs32.Location = New System.Drawing.Point(146, 700)
        Me.ListBox_Articles_Obs32.Name = "ListBox_Articles_Obs32"
        Me.ListBox_Articles_Obs32.Size = New System.Drawing.Size(18, 20)
        Me.ListBox_Articles_Obs32.TabIndex = 28
        Me.ListBox_Articles_Obs32.Visible = False
        '
        'Label_Photo
        '
        Me.Label_Photo.Location = New System.Drawing.Point(420, 674)
        Me.Label_Photo.Name = "Label_Photo"
        Me.Label_Photo.Size = New System.Drawing.Size(830, 58)
        Me.Label_Photo.TabIndex = 29
        '
        'TabControl_Fiche
        '
        Me.TabControl_Fiche.Controls.Add(Me.TabPage_Fiche)
        Me.TabControl_Fiche.Controls.Add(Me.TabPage_Gérer)
        Me.TabControl_Fiche.Controls.Add(Me.TabPage_Album)
        Me.TabControl_Fiche.Location = New System.Drawing.Point(420, 6)
        Me.TabControl_Fiche.Name = "TabControl_Fiche"
        Me.TabControl_Fiche.Size = New System.Drawing.Size(834, 664)
        Me.TabControl_Fiche.TabIndex = 30
        Me.TabControl_Fiche.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        '
        'TabPage_Fiche
        '
        Me.TabPage_Fiche.Controls.Add(Me.GroupBox_Info)
        Me.TabPage_Fiche.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Fiche.Name = "TabPage_Fiche"
        Me.TabPage_Fiche.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Fiche.Size = New System.Drawing.Size(826, 638)
        Me.TabPage_Fiche.TabIndex = 0
        Me.TabPage_Fiche.Text = "Fiche"
        Me.TabPage_Fiche.UseVisualStyleBackColor = True
        '
        'TabPage_Gérer
        '
        Me.TabPage_Gérer.Controls.Add(Me.Label_Gérer_Timbre)
        Me.TabPage_Gérer.Controls.Add(Me.PictureBox_Gestion_Catalogue)
        Me.TabPage_Gérer.Controls.Add(Me.Panel_Collection)
        Me.TabPage_Gérer.Controls.Add(Me.Panel_Mancoliste)
        Me.TabPage_Gérer.Controls.Add(Me.Panel_Dispoliste)
        Me.TabPage_Gérer.Controls.Add(Me.Bouton_Précédent1)
        Me.TabPage_Gérer.Controls.Add(Me.Bouton_Suivant1)
        Me.TabPage_Gérer.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Gérer.Name = "TabPage_Gérer"
        Me.TabPage_Gérer.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Gérer.Size = New System.Drawing.Size(826, 638)
        Me.TabPage_Gérer.TabIndex = 1
        Me.TabPage_Gérer.Text = "Gérer"
        Me.TabPage_Gérer.UseVisualStyleBackColor = True
        '
        'TabPage_Album
        '
        Me.TabPage_Album.Controls.Add(Me.Label28)
        Me.TabPage_Album.Controls.Add(Me.ComboBox_Album)
        Me.TabPage_Album.Controls.Add(Me.Bouton_Appliquer)
        Me.TabPage_Album.Controls.Add(Me.Panel_Pochette2)
        Me.TabPage_Album.Controls.Add(Me.Panel2)
        Me.TabPage_Album.Controls.Add(Me.Bouton_Précédent2)
        Me.TabPage_Album.Controls.Add(Me.Bouton_Suivant2)
        Me.TabPage_Album.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Album.Name = "TabPage_Album"
        Me.TabPage_Album.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Album.Size = New System.Drawing.Size(826, 638)
        Me.TabPage_Album.TabIndex = 2
        Me.TabPage_Album.Text = "Album"
        Me.TabPage_Album.UseVisualStyleBackColor = True
        '
        'GroupBox_Info
        '
        Me.GroupBox_Info.Controls.Add(Me.Panel_Zoom)
        Me.GroupBox_Info.Controls.Add(Me.PictureBox_Timbre)
        Me.GroupBox_Info.Controls.Add(Me.Panel_Images)
        Me.GroupBox_Info.Controls.Add(Me.Panel_Zoom2)
        Me.GroupBox_Info.Controls.Add(Me.Label18)
        Me.GroupBox_Info.Controls.Add(Me.ComboBox_Pays)
        Me.GroupBox_Info.Controls.Add(Me.Label17)
        Me.GroupBox_Info.Controls.Add(Me.ComboBox_Lots)
        Me.GroupBox_Info.Controls.Add(Me.Label16)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_Année)
        Me.GroupBox_Info.Controls.Add(Me.Label24)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_Numero_Timbre)
        Me.GroupBox_Info.Controls.Add(Me.Label27)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_ValeurCouleur)
        Me.GroupBox_Info.Controls.Add(Me.Label38)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_CoteNeuf)
        Me.GroupBox_Info.Controls.Add(Me.Label37)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_CoteOblitere)
        Me.GroupBox_Info.Controls.Add(Me.Label36)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_Tirage)
        Me.GroupBox_Info.Controls.Add(Me.Label41)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_DateEmission)
        Me.GroupBox_Info.Controls.Add(Me.Label40)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_DateRetrait)
        Me.GroupBox_Info.Controls.Add(Me.Label42)
        Me.GroupBox_Info.Controls.Add(Me.ComboBox_Dentelure)
        Me.GroupBox_Info.Controls.Add(Me.Label19)
        Me.GroupBox_Info.Controls.Add(Me.ComboBox_Impression)
        Me.GroupBox_Info.Controls.Add(Me.Label84)
        Me.GroupBox_Info.Controls.Add(Me.ComboBox_Graveur)
        Me.GroupBox_Info.Controls.Add(Me.Label4)
        Me.GroupBox_Info.Controls.Add(Me.ComboBox_Dessinateur)
        Me.GroupBox_Info.Controls.Add(Me.Label26)
        Me.GroupBox_Info.Controls.Add(Me.Label_Car_Desc)
        Me.GroupBox_Info.Controls.Add(Me.TextBox_Description)
        Me.GroupBox_Info.Controls.Add(Me.TextBox2)
        Me.GroupBox_Info.Controls.Add(Me.Label34)
        Me.GroupBox_Info.Controls.Add(Me.ComboBox_Thème)
        Me.GroupBox_Info.Controls.Add(Me.ComboBox_Rubrique)
        Me.GroupBox_Info.Controls.Add(Me.Label_Car_Obs)
        Me.GroupBox_Info.Controls.Add(Me.RichTextBox_Observation)
        Me.GroupBox_Info.Controls.Add(Me.TextBox1)
        Me.GroupBox_Info.Controls.Add(Me.GroupBox2)
        Me.GroupBox_Info.Controls.Add(Me.GroupBox6)
        Me.GroupBox_Info.Controls.Add(Me.GroupBox7)
        Me.GroupBox_Info.Controls.Add(Me.GroupBox8)
        Me.GroupBox_Info.Controls.Add(Me.GroupBox9)
        Me.GroupBox_Info.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_Info.Name = "GroupBox_Info"
        Me.GroupBox_Info.Size = New System.Drawing.Size(833, 638)
        Me.GroupBox_Info.TabIndex = 0
        '
        'Panel_Zoom
        '
        Me.Panel_Zoom.Controls.Add(Me.PictureBox_Zoom)
        Me.Panel_Zoom.Location = New System.Drawing.Point(515, 15)
        Me.Panel_Zoom.Name = "Panel_Zoom"
        Me.Panel_Zoom.Size = New System.Drawing.Size(310, 190)
        Me.Panel_Zoom.TabIndex = 0
        Me.Panel_Zoom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Zoom.Visible = False
        '
        'PictureBox_Zoom
        '
        Me.PictureBox_Zoom.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Zoom.Name = "PictureBox_Zoom"
        Me.PictureBox_Zoom.Size = New System.Drawing.Size(308, 188)
        Me.PictureBox_Zoom.TabIndex = 0
        Me.PictureBox_Zoom.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        '
        'PictureBox_Timbre
        '
        Me.PictureBox_Timbre.Location = New System.Drawing.Point(15, 15)
        Me.PictureBox_Timbre.Name = "PictureBox_Timbre"
        Me.PictureBox_Timbre.WaitOnLoad = True
        Me.PictureBox_Timbre.Size = New System.Drawing.Size(489, 190)
        Me.PictureBox_Timbre.TabIndex = 1
        Me.PictureBox_Timbre.BackColor = System.Drawing.Color.Black
        Me.PictureBox_Timbre.ContextMenuStrip = Me.Picture_ContextMenuStrip
        Me.PictureBox_Timbre.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Timbre.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ToolTip_Aide.SetToolTip(Me.PictureBox_Timbre, "Photo du timbre : clic pour agrandir ou réduire. Clic droit : affecter, coller, copier ou supprimer l'image." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Panel_Images
        '
        Me.Panel_Images.Controls.Add(Me.Bouton_Image1)
        Me.Panel_Images.Controls.Add(Me.Bouton_Image2)
        Me.Panel_Images.Controls.Add(Me.Bouton_Loupe)
        Me.Panel_Images.Controls.Add(Me.Bouton_Editer)
        Me.Panel_Images.Controls.Add(Me.Bouton_Chemin_Image)
        Me.Panel_Images.Location = New System.Drawing.Point(15, 208)
        Me.Panel_Images.Name = "Panel_Images"
        Me.Panel_Images.Size = New System.Drawing.Size(489, 28)
        Me.Panel_Images.TabIndex = 2
        '
        'Bouton_Image1
        '
        Me.Bouton_Image1.Location = New System.Drawing.Point(0, 1)
        Me.Bouton_Image1.Name = "Bouton_Image1"
        Me.Bouton_Image1.Size = New System.Drawing.Size(95, 26)
        Me.Bouton_Image1.TabIndex = 0
        Me.Bouton_Image1.Text = "Recto"
        Me.Bouton_Image1.UseVisualStyleBackColor = False
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Image1, "Afficher la photo du recto." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Image2
        '
        Me.Bouton_Image2.Location = New System.Drawing.Point(98, 1)
        Me.Bouton_Image2.Name = "Bouton_Image2"
        Me.Bouton_Image2.Size = New System.Drawing.Size(95, 26)
        Me.Bouton_Image2.TabIndex = 1
        Me.Bouton_Image2.Text = "Verso"
        Me.Bouton_Image2.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Image2, "Afficher la photo du verso." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Loupe
        '
        Me.Bouton_Loupe.Location = New System.Drawing.Point(196, 1)
        Me.Bouton_Loupe.Name = "Bouton_Loupe"
        Me.Bouton_Loupe.Size = New System.Drawing.Size(95, 26)
        Me.Bouton_Loupe.TabIndex = 2
        Me.Bouton_Loupe.Text = "Loupe"
        Me.Bouton_Loupe.UseVisualStyleBackColor = False
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Loupe, "Activer ou désactiver la loupe sur la photo." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Editer
        '
        Me.Bouton_Editer.Location = New System.Drawing.Point(294, 1)
        Me.Bouton_Editer.Name = "Bouton_Editer"
        Me.Bouton_Editer.Size = New System.Drawing.Size(95, 26)
        Me.Bouton_Editer.TabIndex = 3
        Me.Bouton_Editer.Text = "Retoucher"
        Me.Bouton_Editer.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Editer, "Retoucher la photo du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Chemin_Image
        '
        Me.Bouton_Chemin_Image.Location = New System.Drawing.Point(392, 1)
        Me.Bouton_Chemin_Image.Name = "Bouton_Chemin_Image"
        Me.Bouton_Chemin_Image.Size = New System.Drawing.Size(95, 26)
        Me.Bouton_Chemin_Image.TabIndex = 4
        Me.Bouton_Chemin_Image.Text = "Affecter ..."
        Me.Bouton_Chemin_Image.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Chemin_Image, "Affecter une image au timbre sélectionné." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Panel_Zoom2
        '
        Me.Panel_Zoom2.Controls.Add(Me.PictureBox21)
        Me.Panel_Zoom2.Location = New System.Drawing.Point(15, 240)
        Me.Panel_Zoom2.Name = "Panel_Zoom2"
        Me.Panel_Zoom2.Size = New System.Drawing.Size(489, 22)
        Me.Panel_Zoom2.TabIndex = 3
        '
        'PictureBox21
        '
        Me.PictureBox21.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox21.Name = "PictureBox21"
        Me.PictureBox21.Size = New System.Drawing.Size(22, 22)
        Me.PictureBox21.TabIndex = 0
        Me.PictureBox21.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(15, 269)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(96, 16)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "Pays"
        '
        'ComboBox_Pays
        '
        Me.ComboBox_Pays.Location = New System.Drawing.Point(113, 266)
        Me.ComboBox_Pays.Name = "ComboBox_Pays"
        Me.ComboBox_Pays.Size = New System.Drawing.Size(142, 21)
        Me.ComboBox_Pays.TabIndex = 5
        Me.ComboBox_Pays.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Pays, "Pays du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(15, 294)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(96, 16)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "Thématique"
        '
        'ComboBox_Lots
        '
        Me.ComboBox_Lots.Location = New System.Drawing.Point(113, 291)
        Me.ComboBox_Lots.Name = "ComboBox_Lots"
        Me.ComboBox_Lots.Size = New System.Drawing.Size(142, 21)
        Me.ComboBox_Lots.TabIndex = 7
        Me.ComboBox_Lots.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Lots, "Thématique du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(15, 319)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 16)
        Me.Label16.TabIndex = 8
        Me.Label16.Text = "Année"
        '
        'TextBox_Année
        '
        Me.TextBox_Année.Location = New System.Drawing.Point(113, 316)
        Me.TextBox_Année.Name = "TextBox_Année"
        Me.TextBox_Année.Size = New System.Drawing.Size(142, 21)
        Me.TextBox_Année.TabIndex = 9
        Me.TextBox_Année.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_Année, "Année d'émission du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(15, 344)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(96, 16)
        Me.Label24.TabIndex = 10
        Me.Label24.Text = "Numéro"
        '
        'TextBox_Numero_Timbre
        '
        Me.TextBox_Numero_Timbre.Location = New System.Drawing.Point(113, 341)
        Me.TextBox_Numero_Timbre.Name = "TextBox_Numero_Timbre"
        Me.TextBox_Numero_Timbre.Size = New System.Drawing.Size(142, 21)
        Me.TextBox_Numero_Timbre.TabIndex = 11
        Me.TextBox_Numero_Timbre.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_Numero_Timbre, "Numéro du timbre dans le catalogue." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(15, 369)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(96, 16)
        Me.Label27.TabIndex = 12
        Me.Label27.Text = "Valeur / couleur"
        '
        'TextBox_ValeurCouleur
        '
        Me.TextBox_ValeurCouleur.Location = New System.Drawing.Point(113, 366)
        Me.TextBox_ValeurCouleur.Name = "TextBox_ValeurCouleur"
        Me.TextBox_ValeurCouleur.Size = New System.Drawing.Size(142, 21)
        Me.TextBox_ValeurCouleur.TabIndex = 13
        Me.TextBox_ValeurCouleur.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_ValeurCouleur, "Valeur faciale et couleur du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(15, 394)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(96, 16)
        Me.Label38.TabIndex = 14
        Me.Label38.Text = "Cote neuf"
        '
        'TextBox_CoteNeuf
        '
        Me.TextBox_CoteNeuf.Location = New System.Drawing.Point(113, 391)
        Me.TextBox_CoteNeuf.Name = "TextBox_CoteNeuf"
        Me.TextBox_CoteNeuf.Size = New System.Drawing.Size(142, 21)
        Me.TextBox_CoteNeuf.TabIndex = 15
        Me.TextBox_CoteNeuf.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_CoteNeuf, "Cote du timbre neuf." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(15, 419)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(96, 16)
        Me.Label37.TabIndex = 16
        Me.Label37.Text = "Cote oblitéré"
        '
        'TextBox_CoteOblitere
        '
        Me.TextBox_CoteOblitere.Location = New System.Drawing.Point(113, 416)
        Me.TextBox_CoteOblitere.Name = "TextBox_CoteOblitere"
        Me.TextBox_CoteOblitere.Size = New System.Drawing.Size(142, 21)
        Me.TextBox_CoteOblitere.TabIndex = 17
        Me.TextBox_CoteOblitere.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_CoteOblitere, "Cote du timbre oblitéré." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(265, 269)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(96, 16)
        Me.Label36.TabIndex = 18
        Me.Label36.Text = "Tirage"
        '
        'TextBox_Tirage
        '
        Me.TextBox_Tirage.Location = New System.Drawing.Point(363, 266)
        Me.TextBox_Tirage.Name = "TextBox_Tirage"
        Me.TextBox_Tirage.Size = New System.Drawing.Size(142, 21)
        Me.TextBox_Tirage.TabIndex = 19
        Me.TextBox_Tirage.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_Tirage, "Tirage du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(265, 294)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(96, 16)
        Me.Label41.TabIndex = 20
        Me.Label41.Text = "Date d'émission"
        '
        'TextBox_DateEmission
        '
        Me.TextBox_DateEmission.Location = New System.Drawing.Point(363, 291)
        Me.TextBox_DateEmission.Name = "TextBox_DateEmission"
        Me.TextBox_DateEmission.Size = New System.Drawing.Size(142, 21)
        Me.TextBox_DateEmission.TabIndex = 21
        Me.TextBox_DateEmission.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_DateEmission, "Date d'émission (jj/mm/aaaa)." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(265, 319)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(96, 16)
        Me.Label40.TabIndex = 22
        Me.Label40.Text = "Date de retrait"
        '
        'TextBox_DateRetrait
        '
        Me.TextBox_DateRetrait.Location = New System.Drawing.Point(363, 316)
        Me.TextBox_DateRetrait.Name = "TextBox_DateRetrait"
        Me.TextBox_DateRetrait.Size = New System.Drawing.Size(142, 21)
        Me.TextBox_DateRetrait.TabIndex = 23
        Me.TextBox_DateRetrait.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_DateRetrait, "Date de retrait (jj/mm/aaaa)." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(265, 344)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(96, 16)
        Me.Label42.TabIndex = 24
        Me.Label42.Text = "Dentelure"
        '
        'ComboBox_Dentelure
        '
        Me.ComboBox_Dentelure.Location = New System.Drawing.Point(363, 341)
        Me.ComboBox_Dentelure.Name = "ComboBox_Dentelure"
        Me.ComboBox_Dentelure.Size = New System.Drawing.Size(142, 21)
        Me.ComboBox_Dentelure.TabIndex = 25
        Me.ComboBox_Dentelure.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Dentelure, "Dentelure du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(265, 369)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(96, 16)
        Me.Label19.TabIndex = 26
        Me.Label19.Text = "Impression"
        '
        'ComboBox_Impression
        '
        Me.ComboBox_Impression.Location = New System.Drawing.Point(363, 366)
        Me.ComboBox_Impression.Name = "ComboBox_Impression"
        Me.ComboBox_Impression.Size = New System.Drawing.Size(142, 21)
        Me.ComboBox_Impression.TabIndex = 27
        Me.ComboBox_Impression.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Impression, "Procédé d'impression." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label84
        '
        Me.Label84.Location = New System.Drawing.Point(265, 394)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(96, 16)
        Me.Label84.TabIndex = 28
        Me.Label84.Text = "Graveur"
        '
        'ComboBox_Graveur
        '
        Me.ComboBox_Graveur.Location = New System.Drawing.Point(363, 391)
        Me.ComboBox_Graveur.Name = "ComboBox_Graveur"
        Me.ComboBox_Graveur.Size = New System.Drawing.Size(142, 21)
        Me.ComboBox_Graveur.TabIndex = 29
        Me.ComboBox_Graveur.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Graveur, "Graveur du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(265, 419)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Dessinateur"
        '
        'ComboBox_Dessinateur
        '
        Me.ComboBox_Dessinateur.Location = New System.Drawing.Point(363, 416)
        Me.ComboBox_Dessinateur.Name = "ComboBox_Dessinateur"
        Me.ComboBox_Dessinateur.Size = New System.Drawing.Size(142, 21)
        Me.ComboBox_Dessinateur.TabIndex = 31
        Me.ComboBox_Dessinateur.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Dessinateur, "Dessinateur du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(15, 444)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(200, 16)
        Me.Label26.TabIndex = 32
        Me.Label26.Text = "Description"
        '
        'Label_Car_Desc
        '
        Me.Label_Car_Desc.Location = New System.Drawing.Point(404, 444)
        Me.Label_Car_Desc.Name = "Label_Car_Desc"
        Me.Label_Car_Desc.Size = New System.Drawing.Size(100, 16)
        Me.Label_Car_Desc.TabIndex = 33
        Me.Label_Car_Desc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBox_Description
        '
        Me.TextBox_Description.Location = New System.Drawing.Point(16, 463)
        Me.TextBox_Description.Name = "TextBox_Description"
        Me.TextBox_Description.Size = New System.Drawing.Size(488, 38)
        Me.TextBox_Description.TabIndex = 34
        Me.TextBox_Description.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.TextBox_Description.Multiline = True
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_Description, "Description du timbre (512 caractères au plus)." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(15, 462)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(490, 40)
        Me.TextBox2.TabIndex = 35
        Me.TextBox2.Multiline = True
        Me.TextBox2.TabStop = False
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(15, 510)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(120, 16)
        Me.Label34.TabIndex = 36
        Me.Label34.Text = "Observations"
        '
        'ComboBox_Thème
        '
        Me.ComboBox_Thème.Items.AddRange(New Object() {"Ajouter un mot-clé", "Animaux", "Architecture", "Art", "Aviation", "Europa", "Fleurs", "Histoire", "Marine", "Musique", "Personnages célèbres", "Philatélie", "Sports", "Transports"})
        Me.ComboBox_Thème.Location = New System.Drawing.Point(140, 507)
        Me.ComboBox_Thème.Name = "ComboBox_Thème"
        Me.ComboBox_Thème.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox_Thème.TabIndex = 37
        Me.ComboBox_Thème.Text = "Ajouter un mot-clé"
        Me.ComboBox_Thème.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Thème, "Ajouter un mot-clé aux observations." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ComboBox_Rubrique
        '
        Me.ComboBox_Rubrique.Items.AddRange(New Object() {"Ajouter une rubrique", "Variété", "Erreur", "Curiosité", "Non émis", "Essai", "Épreuve", "Coin daté", "Paire", "Bande", "Premier jour"})
        Me.ComboBox_Rubrique.Location = New System.Drawing.Point(294, 507)
        Me.ComboBox_Rubrique.Name = "ComboBox_Rubrique"
        Me.ComboBox_Rubrique.Size = New System.Drawing.Size(140, 21)
        Me.ComboBox_Rubrique.TabIndex = 38
        Me.ComboBox_Rubrique.Text = "Ajouter une rubrique"
        Me.ComboBox_Rubrique.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Rubrique, "Ajouter une rubrique aux observations." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Car_Obs
        '
        Me.Label_Car_Obs.Location = New System.Drawing.Point(438, 510)
        Me.Label_Car_Obs.Name = "Label_Car_Obs"
        Me.Label_Car_Obs.Size = New System.Drawing.Size(66, 16)
        Me.Label_Car_Obs.TabIndex = 39
        Me.Label_Car_Obs.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RichTextBox_Observation
        '
        Me.RichTextBox_Observation.Location = New System.Drawing.Point(16, 533)
        Me.RichTextBox_Observation.Name = "RichTextBox_Observation"
        Me.RichTextBox_Observation.Size = New System.Drawing.Size(488, 43)
        Me.RichTextBox_Observation.TabIndex = 40
        Me.RichTextBox_Observation.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.RichTextBox_Observation, "Observations sur le timbre (512 caractères au plus)." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(15, 532)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(490, 45)
        Me.TextBox1.TabIndex = 41
        Me.TextBox1.Multiline = True
        Me.TextBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox16)
        Me.GroupBox2.Controls.Add(Me.Label_Collection)
        Me.GroupBox2.Controls.Add(Me.Label_NeufOblitérés)
        Me.GroupBox2.Controls.Add(Me.Label_EtatTousPays)
        Me.GroupBox2.Controls.Add(Me.Label_NeufOblitérésThématiques)
        Me.GroupBox2.Controls.Add(Me.Label_EtatTousThématiques)
        Me.GroupBox2.Location = New System.Drawing.Point(515, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(310, 110)
        Me.GroupBox2.TabIndex = 42
        Me.GroupBox2.Text = "Catalogues et Collection"
        '
        'PictureBox16
        '
        Me.PictureBox16.Location = New System.Drawing.Point(276, 12)
        Me.PictureBox16.Name = "PictureBox16"
        Me.PictureBox16.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox16.TabIndex = 0
        Me.PictureBox16.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label_Collection
        '
        Me.Label_Collection.Location = New System.Drawing.Point(6, 18)
        Me.Label_Collection.Name = "Label_Collection"
        Me.Label_Collection.Size = New System.Drawing.Size(268, 16)
        Me.Label_Collection.TabIndex = 1
        Me.Label_Collection.AutoEllipsis = True
        '
        'Label_NeufOblitérés
        '
        Me.Label_NeufOblitérés.Location = New System.Drawing.Point(6, 35)
        Me.Label_NeufOblitérés.Name = "Label_NeufOblitérés"
        Me.Label_NeufOblitérés.Size = New System.Drawing.Size(268, 16)
        Me.Label_NeufOblitérés.TabIndex = 2
        Me.Label_NeufOblitérés.AutoEllipsis = True
        '
        'Label_EtatTousPays
        '
        Me.Label_EtatTousPays.Location = New System.Drawing.Point(6, 52)
        Me.Label_EtatTousPays.Name = "Label_EtatTousPays"
        Me.Label_EtatTousPays.Size = New System.Drawing.Size(298, 16)
        Me.Label_EtatTousPays.TabIndex = 3
        Me.Label_EtatTousPays.AutoEllipsis = True
        '
        'Label_NeufOblitérésThématiques
        '
        Me.Label_NeufOblitérésThématiques.Location = New System.Drawing.Point(6, 69)
        Me.Label_NeufOblitérésThématiques.Name = "Label_NeufOblitérésThématiques"
        Me.Label_NeufOblitérésThématiques.Size = New System.Drawing.Size(298, 16)
        Me.Label_NeufOblitérésThématiques.TabIndex = 4
        Me.Label_NeufOblitérésThématiques.AutoEllipsis = True
        '
        'Label_EtatTousThématiques
        '
        Me.Label_EtatTousThématiques.Location = New System.Drawing.Point(6, 86)
        Me.Label_EtatTousThématiques.Name = "Label_EtatTousThématiques"
        Me.Label_EtatTousThématiques.Size = New System.Drawing.Size(298, 16)
        Me.Label_EtatTousThématiques.TabIndex = 5
        Me.Label_EtatTousThématiques.AutoEllipsis = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.PictureBox17)
        Me.GroupBox6.Controls.Add(Me.Label_Titre_Pays)
        Me.GroupBox6.Controls.Add(Me.Label_EtatPays)
        Me.GroupBox6.Controls.Add(Me.Label_Nb_Images)
        Me.GroupBox6.Controls.Add(Me.Label_NbTimbres_Pays)
        Me.GroupBox6.Controls.Add(Me.Label_EtatPays2)
        Me.GroupBox6.Controls.Add(Me.Label_NbMancoDispo)
        Me.GroupBox6.Controls.Add(Me.PictureBox_Drapeau1)
        Me.GroupBox6.Location = New System.Drawing.Point(515, 130)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(310, 126)
        Me.GroupBox6.TabIndex = 43
        Me.GroupBox6.Text = "Pays ou thématique"
        '
        'PictureBox17
        '
        Me.PictureBox17.Location = New System.Drawing.Point(276, 12)
        Me.PictureBox17.Name = "PictureBox17"
        Me.PictureBox17.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox17.TabIndex = 0
        Me.PictureBox17.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label_Titre_Pays
        '
        Me.Label_Titre_Pays.Location = New System.Drawing.Point(6, 18)
        Me.Label_Titre_Pays.Name = "Label_Titre_Pays"
        Me.Label_Titre_Pays.Size = New System.Drawing.Size(268, 16)
        Me.Label_Titre_Pays.TabIndex = 1
        Me.Label_Titre_Pays.AutoEllipsis = True
        Me.Label_Titre_Pays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label_EtatPays
        '
        Me.Label_EtatPays.Location = New System.Drawing.Point(6, 35)
        Me.Label_EtatPays.Name = "Label_EtatPays"
        Me.Label_EtatPays.Size = New System.Drawing.Size(268, 16)
        Me.Label_EtatPays.TabIndex = 2
        Me.Label_EtatPays.AutoEllipsis = True
        '
        'Label_Nb_Images
        '
        Me.Label_Nb_Images.Location = New System.Drawing.Point(6, 52)
        Me.Label_Nb_Images.Name = "Label_Nb_Images"
        Me.Label_Nb_Images.Size = New System.Drawing.Size(298, 16)
        Me.Label_Nb_Images.TabIndex = 3
        Me.Label_Nb_Images.AutoEllipsis = True
        '
        'Label_NbTimbres_Pays
        '
        Me.Label_NbTimbres_Pays.Location = New System.Drawing.Point(6, 69)
        Me.Label_NbTimbres_Pays.Name = "Label_NbTimbres_Pays"
        Me.Label_NbTimbres_Pays.Size = New System.Drawing.Size(298, 16)
        Me.Label_NbTimbres_Pays.TabIndex = 4
        Me.Label_NbTimbres_Pays.AutoEllipsis = True
        '
        'Label_EtatPays2
        '
        Me.Label_EtatPays2.Location = New System.Drawing.Point(6, 86)
        Me.Label_EtatPays2.Name = "Label_EtatPays2"
        Me.Label_EtatPays2.Size = New System.Drawing.Size(298, 16)
        Me.Label_EtatPays2.TabIndex = 5
        Me.Label_EtatPays2.AutoEllipsis = True
        '
        'Label_NbMancoDispo
        '
        Me.Label_NbMancoDispo.Location = New System.Drawing.Point(6, 103)
        Me.Label_NbMancoDispo.Name = "Label_NbMancoDispo"
        Me.Label_NbMancoDispo.Size = New System.Drawing.Size(298, 16)
        Me.Label_NbMancoDispo.TabIndex = 6
        Me.Label_NbMancoDispo.AutoEllipsis = True
        '
        'PictureBox_Drapeau1
        '
        Me.PictureBox_Drapeau1.Location = New System.Drawing.Point(240, 14)
        Me.PictureBox_Drapeau1.Name = "PictureBox_Drapeau1"
        Me.PictureBox_Drapeau1.Size = New System.Drawing.Size(32, 22)
        Me.PictureBox_Drapeau1.TabIndex = 7
        Me.PictureBox_Drapeau1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.PictureBox23)
        Me.GroupBox7.Controls.Add(Me.Label_Titre_Année)
        Me.GroupBox7.Controls.Add(Me.Label_CoteTot_Année)
        Me.GroupBox7.Controls.Add(Me.Label_NbTimbres_Année)
        Me.GroupBox7.Controls.Add(Me.Label_CoteAnnée_Collection)
        Me.GroupBox7.Controls.Add(Me.Label_CoteMoyAnnée_Collection)
        Me.GroupBox7.Location = New System.Drawing.Point(515, 261)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(310, 110)
        Me.GroupBox7.TabIndex = 44
        Me.GroupBox7.Text = "Année"
        '
        'PictureBox23
        '
        Me.PictureBox23.Location = New System.Drawing.Point(276, 12)
        Me.PictureBox23.Name = "PictureBox23"
        Me.PictureBox23.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox23.TabIndex = 0
        Me.PictureBox23.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label_Titre_Année
        '
        Me.Label_Titre_Année.Location = New System.Drawing.Point(6, 18)
        Me.Label_Titre_Année.Name = "Label_Titre_Année"
        Me.Label_Titre_Année.Size = New System.Drawing.Size(268, 16)
        Me.Label_Titre_Année.TabIndex = 1
        Me.Label_Titre_Année.AutoEllipsis = True
        Me.Label_Titre_Année.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label_CoteTot_Année
        '
        Me.Label_CoteTot_Année.Location = New System.Drawing.Point(6, 35)
        Me.Label_CoteTot_Année.Name = "Label_CoteTot_Année"
        Me.Label_CoteTot_Année.Size = New System.Drawing.Size(268, 16)
        Me.Label_CoteTot_Année.TabIndex = 2
        Me.Label_CoteTot_Année.AutoEllipsis = True
        '
        'Label_NbTimbres_Année
        '
        Me.Label_NbTimbres_Année.Location = New System.Drawing.Point(6, 52)
        Me.Label_NbTimbres_Année.Name = "Label_NbTimbres_Année"
        Me.Label_NbTimbres_Année.Size = New System.Drawing.Size(298, 16)
        Me.Label_NbTimbres_Année.TabIndex = 3
        Me.Label_NbTimbres_Année.AutoEllipsis = True
        '
        'Label_CoteAnnée_Collection
        '
        Me.Label_CoteAnnée_Collection.Location = New System.Drawing.Point(6, 69)
        Me.Label_CoteAnnée_Collection.Name = "Label_CoteAnnée_Collection"
        Me.Label_CoteAnnée_Collection.Size = New System.Drawing.Size(298, 16)
        Me.Label_CoteAnnée_Collection.TabIndex = 4
        Me.Label_CoteAnnée_Collection.AutoEllipsis = True
        '
        'Label_CoteMoyAnnée_Collection
        '
        Me.Label_CoteMoyAnnée_Collection.Location = New System.Drawing.Point(6, 86)
        Me.Label_CoteMoyAnnée_Collection.Name = "Label_CoteMoyAnnée_Collection"
        Me.Label_CoteMoyAnnée_Collection.Size = New System.Drawing.Size(298, 16)
        Me.Label_CoteMoyAnnée_Collection.TabIndex = 5
        Me.Label_CoteMoyAnnée_Collection.AutoEllipsis = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.PictureBox24)
        Me.GroupBox8.Controls.Add(Me.Bouton_Statistiques)
        Me.GroupBox8.Location = New System.Drawing.Point(515, 376)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(310, 52)
        Me.GroupBox8.TabIndex = 45
        Me.GroupBox8.Text = "Statistiques"
        '
        'PictureBox24
        '
        Me.PictureBox24.Location = New System.Drawing.Point(6, 16)
        Me.PictureBox24.Name = "PictureBox24"
        Me.PictureBox24.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox24.TabIndex = 0
        Me.PictureBox24.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Bouton_Statistiques
        '
        Me.Bouton_Statistiques.Location = New System.Drawing.Point(40, 17)
        Me.Bouton_Statistiques.Name = "Bouton_Statistiques"
        Me.Bouton_Statistiques.Size = New System.Drawing.Size(180, 28)
        Me.Bouton_Statistiques.TabIndex = 1
        Me.Bouton_Statistiques.Text = "Actualiser les statistiques"
        Me.Bouton_Statistiques.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Statistiques, "Actualiser les statistiques générales des catalogues et de la Collection de timbres." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Bouton_Précédent)
        Me.GroupBox9.Controls.Add(Me.Bouton_Suivant)
        Me.GroupBox9.Controls.Add(Me.PictureBox_Possession)
        Me.GroupBox9.Controls.Add(Me.PictureBox25)
        Me.GroupBox9.Controls.Add(Me.PictureBox27)
        Me.GroupBox9.Location = New System.Drawing.Point(515, 432)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(310, 52)
        Me.GroupBox9.TabIndex = 46
        Me.GroupBox9.Text = "Navigation"
        '
        'Bouton_Précédent
        '
        Me.Bouton_Précédent.Location = New System.Drawing.Point(6, 17)
        Me.Bouton_Précédent.Name = "Bouton_Précédent"
        Me.Bouton_Précédent.Size = New System.Drawing.Size(75, 28)
        Me.Bouton_Précédent.TabIndex = 0
        Me.Bouton_Précédent.Text = "<"
        Me.Bouton_Précédent.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Précédent, "Timbre précédent." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Suivant
        '
        Me.Bouton_Suivant.Location = New System.Drawing.Point(84, 17)
        Me.Bouton_Suivant.Name = "Bouton_Suivant"
        Me.Bouton_Suivant.Size = New System.Drawing.Size(75, 28)
        Me.Bouton_Suivant.TabIndex = 1
        Me.Bouton_Suivant.Text = ">"
        Me.Bouton_Suivant.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Suivant, "Timbre suivant." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'PictureBox_Possession
        '
        Me.PictureBox_Possession.Location = New System.Drawing.Point(168, 19)
        Me.PictureBox_Possession.Name = "PictureBox_Possession"
        Me.PictureBox_Possession.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox_Possession.TabIndex = 2
        Me.PictureBox_Possession.Image = Global.Collector.My.Resources.Resources.ic_info
        Me.PictureBox_Possession.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox25
        '
        Me.PictureBox25.Location = New System.Drawing.Point(200, 19)
        Me.PictureBox25.Name = "PictureBox25"
        Me.PictureBox25.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox25.TabIndex = 3
        Me.PictureBox25.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'PictureBox27
        '
        Me.PictureBox27.Location = New System.Drawing.Point(230, 19)
        Me.PictureBox27.Name = "PictureBox27"
        Me.PictureBox27.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox27.TabIndex = 4
        Me.PictureBox27.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label_Gérer_Timbre
        '
        Me.Label_Gérer_Timbre.Location = New System.Drawing.Point(10, 6)
        Me.Label_Gérer_Timbre.Name = "Label_Gérer_Timbre"
        Me.Label_Gérer_Timbre.Size = New System.Drawing.Size(450, 20)
        Me.Label_Gérer_Timbre.TabIndex = 0
        Me.Label_Gérer_Timbre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'PictureBox_Gestion_Catalogue
        '
        Me.PictureBox_Gestion_Catalogue.Location = New System.Drawing.Point(470, 6)
        Me.PictureBox_Gestion_Catalogue.Name = "PictureBox_Gestion_Catalogue"
        Me.PictureBox_Gestion_Catalogue.Size = New System.Drawing.Size(120, 140)
        Me.PictureBox_Gestion_Catalogue.TabIndex = 1
        Me.PictureBox_Gestion_Catalogue.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Gestion_Catalogue.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ToolTip_Aide.SetToolTip(Me.PictureBox_Gestion_Catalogue, "Photo du timbre : clic pour agrandir ou réduire." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Panel_Collection
        '
        Me.Panel_Collection.Controls.Add(Me.Label51)
        Me.Panel_Collection.Controls.Add(Me.Label85)
        Me.Panel_Collection.Controls.Add(Me.ComboBox_NbNeuf)
        Me.Panel_Collection.Controls.Add(Me.Label83)
        Me.Panel_Collection.Controls.Add(Me.ComboBox_NbOblitere)
        Me.Panel_Collection.Controls.Add(Me.Label82)
        Me.Panel_Collection.Controls.Add(Me.ComboBox_NbTotal)
        Me.Panel_Collection.Controls.Add(Me.Label80)
        Me.Panel_Collection.Controls.Add(Me.ComboBox_Qualité)
        Me.Panel_Collection.Controls.Add(Me.Label81)
        Me.Panel_Collection.Controls.Add(Me.TextBox_Valeur)
        Me.Panel_Collection.Controls.Add(Me.Label_Pourcent_Collection)
        Me.Panel_Collection.Controls.Add(Me.Label_Qté_Collection)
        Me.Panel_Collection.Controls.Add(Me.CheckBox_Série)
        Me.Panel_Collection.Controls.Add(Me.CheckBox_TauxCollec)
        Me.Panel_Collection.Controls.Add(Me.ComboBox_TauxNeufCollec)
        Me.Panel_Collection.Controls.Add(Me.ComboBox_TauxOblitCollec)
        Me.Panel_Collection.Controls.Add(Me.Bouton_Valider_Collection)
        Me.Panel_Collection.Controls.Add(Me.TextBox_Valeur_Sauve)
        Me.Panel_Collection.Controls.Add(Me.TextBox_Qualité_Sauve)
        Me.Panel_Collection.Location = New System.Drawing.Point(10, 30)
        Me.Panel_Collection.Name = "Panel_Collection"
        Me.Panel_Collection.Size = New System.Drawing.Size(450, 198)
        Me.Panel_Collection.TabIndex = 2
        Me.Panel_Collection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(6, 4)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(200, 16)
        Me.Label51.TabIndex = 0
        Me.Label51.Text = "Collection"
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label85
        '
        Me.Label85.Location = New System.Drawing.Point(6, 30)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(70, 16)
        Me.Label85.TabIndex = 1
        Me.Label85.Text = "Neufs"
        '
        'ComboBox_NbNeuf
        '
        Me.ComboBox_NbNeuf.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbNeuf.Location = New System.Drawing.Point(80, 27)
        Me.ComboBox_NbNeuf.Name = "ComboBox_NbNeuf"
        Me.ComboBox_NbNeuf.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbNeuf.TabIndex = 2
        Me.ComboBox_NbNeuf.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_NbNeuf, "Nombre de timbres neufs." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label83
        '
        Me.Label83.Location = New System.Drawing.Point(160, 30)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(70, 16)
        Me.Label83.TabIndex = 3
        Me.Label83.Text = "Oblitérés"
        '
        'ComboBox_NbOblitere
        '
        Me.ComboBox_NbOblitere.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbOblitere.Location = New System.Drawing.Point(234, 27)
        Me.ComboBox_NbOblitere.Name = "ComboBox_NbOblitere"
        Me.ComboBox_NbOblitere.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbOblitere.TabIndex = 4
        Me.ComboBox_NbOblitere.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_NbOblitere, "Nombre de timbres oblitérés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label82
        '
        Me.Label82.Location = New System.Drawing.Point(314, 30)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(40, 16)
        Me.Label82.TabIndex = 5
        Me.Label82.Text = "Total"
        '
        'ComboBox_NbTotal
        '
        Me.ComboBox_NbTotal.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbTotal.Location = New System.Drawing.Point(356, 27)
        Me.ComboBox_NbTotal.Name = "ComboBox_NbTotal"
        Me.ComboBox_NbTotal.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbTotal.TabIndex = 6
        '
        'Label80
        '
        Me.Label80.Location = New System.Drawing.Point(6, 58)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(70, 16)
        Me.Label80.TabIndex = 7
        Me.Label80.Text = "Qualité"
        '
        'ComboBox_Qualité
        '
        Me.ComboBox_Qualité.Items.AddRange(New Object() {"Qualité non précisée", "Neuf ** luxe", "Neuf **", "Neuf *", "Neuf (*) sans gomme", "Oblitéré", "Oblitéré luxe", "Oblitéré sur fragment", "Défectueux", "Second choix"})
        Me.ComboBox_Qualité.Location = New System.Drawing.Point(80, 55)
        Me.ComboBox_Qualité.Name = "ComboBox_Qualité"
        Me.ComboBox_Qualité.Size = New System.Drawing.Size(224, 21)
        Me.ComboBox_Qualité.TabIndex = 8
        Me.ComboBox_Qualité.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Qualité, "Qualité du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label81
        '
        Me.Label81.Location = New System.Drawing.Point(6, 86)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(70, 16)
        Me.Label81.TabIndex = 9
        Me.Label81.Text = "Valeur"
        '
        'TextBox_Valeur
        '
        Me.TextBox_Valeur.Location = New System.Drawing.Point(80, 83)
        Me.TextBox_Valeur.Name = "TextBox_Valeur"
        Me.TextBox_Valeur.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_Valeur.TabIndex = 10
        Me.TextBox_Valeur.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_Valeur, "Valeur ou prix d'achat du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Pourcent_Collection
        '
        Me.Label_Pourcent_Collection.Location = New System.Drawing.Point(186, 86)
        Me.Label_Pourcent_Collection.Name = "Label_Pourcent_Collection"
        Me.Label_Pourcent_Collection.Size = New System.Drawing.Size(118, 16)
        Me.Label_Pourcent_Collection.TabIndex = 11
        '
        'Label_Qté_Collection
        '
        Me.Label_Qté_Collection.Location = New System.Drawing.Point(310, 86)
        Me.Label_Qté_Collection.Name = "Label_Qté_Collection"
        Me.Label_Qté_Collection.Size = New System.Drawing.Size(130, 16)
        Me.Label_Qté_Collection.TabIndex = 12
        '
        'CheckBox_Série
        '
        Me.CheckBox_Série.Location = New System.Drawing.Point(6, 112)
        Me.CheckBox_Série.Name = "CheckBox_Série"
        Me.CheckBox_Série.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox_Série.TabIndex = 13
        Me.CheckBox_Série.Text = "Série complète"
        Me.CheckBox_Série.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.CheckBox_Série.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.CheckBox_Série, "Le timbre fait partie d'une série complète." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'CheckBox_TauxCollec
        '
        Me.CheckBox_TauxCollec.Location = New System.Drawing.Point(6, 138)
        Me.CheckBox_TauxCollec.Name = "CheckBox_TauxCollec"
        Me.CheckBox_TauxCollec.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox_TauxCollec.TabIndex = 14
        Me.CheckBox_TauxCollec.Text = "Taux de la cote"
        Me.CheckBox_TauxCollec.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.CheckBox_TauxCollec, "Calculer la valeur à partir d'un pourcentage de la cote." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ComboBox_TauxNeufCollec
        '
        Me.ComboBox_TauxNeufCollec.Items.AddRange(New Object() {"à 0%", "à 5%", "à 10%", "à 15%", "à 20%", "à 25%", "à 30%", "à 33%", "à 40%", "à 50%", "à 60%", "à 66%", "à 70%", "à 75%", "à 80%", "à 90%", "à 100%"})
        Me.ComboBox_TauxNeufCollec.Location = New System.Drawing.Point(160, 137)
        Me.ComboBox_TauxNeufCollec.Name = "ComboBox_TauxNeufCollec"
        Me.ComboBox_TauxNeufCollec.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_TauxNeufCollec.TabIndex = 15
        Me.ComboBox_TauxNeufCollec.Text = "à 100%"
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_TauxNeufCollec, "Pourcentage de la cote des timbres neufs." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ComboBox_TauxOblitCollec
        '
        Me.ComboBox_TauxOblitCollec.Items.AddRange(New Object() {"à 0%", "à 5%", "à 10%", "à 15%", "à 20%", "à 25%", "à 30%", "à 33%", "à 40%", "à 50%", "à 60%", "à 66%", "à 70%", "à 75%", "à 80%", "à 90%", "à 100%"})
        Me.ComboBox_TauxOblitCollec.Location = New System.Drawing.Point(246, 137)
        Me.ComboBox_TauxOblitCollec.Name = "ComboBox_TauxOblitCollec"
        Me.ComboBox_TauxOblitCollec.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_TauxOblitCollec.TabIndex = 16
        Me.ComboBox_TauxOblitCollec.Text = "à 100%"
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_TauxOblitCollec, "Pourcentage de la cote des timbres oblitérés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Valider_Collection
        '
        Me.Bouton_Valider_Collection.Location = New System.Drawing.Point(340, 160)
        Me.Bouton_Valider_Collection.Name = "Bouton_Valider_Collection"
        Me.Bouton_Valider_Collection.Size = New System.Drawing.Size(100, 28)
        Me.Bouton_Valider_Collection.TabIndex = 17
        Me.Bouton_Valider_Collection.Text = "Valider"
        Me.Bouton_Valider_Collection.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Valider_Collection, "Enregistrer les quantités, la qualité et la valeur du timbre en Collection." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'TextBox_Valeur_Sauve
        '
        Me.TextBox_Valeur_Sauve.Location = New System.Drawing.Point(240, 166)
        Me.TextBox_Valeur_Sauve.Name = "TextBox_Valeur_Sauve"
        Me.TextBox_Valeur_Sauve.Size = New System.Drawing.Size(30, 20)
        Me.TextBox_Valeur_Sauve.TabIndex = 18
        Me.TextBox_Valeur_Sauve.Visible = False
        '
        'TextBox_Qualité_Sauve
        '
        Me.TextBox_Qualité_Sauve.Location = New System.Drawing.Point(274, 166)
        Me.TextBox_Qualité_Sauve.Name = "TextBox_Qualité_Sauve"
        Me.TextBox_Qualité_Sauve.Size = New System.Drawing.Size(30, 20)
        Me.TextBox_Qualité_Sauve.TabIndex = 19
        Me.TextBox_Qualité_Sauve.Visible = False
        '
        'Panel_Mancoliste
        '
        Me.Panel_Mancoliste.Controls.Add(Me.Label46)
        Me.Panel_Mancoliste.Controls.Add(Me.Label88)
        Me.Panel_Mancoliste.Controls.Add(Me.ComboBox_NbNeuf1)
        Me.Panel_Mancoliste.Controls.Add(Me.Label87)
        Me.Panel_Mancoliste.Controls.Add(Me.ComboBox_NbOblitere1)
        Me.Panel_Mancoliste.Controls.Add(Me.Label86)
        Me.Panel_Mancoliste.Controls.Add(Me.ComboBox_NbTotal1)
        Me.Panel_Mancoliste.Controls.Add(Me.Label90)
        Me.Panel_Mancoliste.Controls.Add(Me.ComboBox_QualitéManco)
        Me.Panel_Mancoliste.Controls.Add(Me.Label23)
        Me.Panel_Mancoliste.Controls.Add(Me.TextBox_Valeur1)
        Me.Panel_Mancoliste.Controls.Add(Me.Label_Pourcent_Mancoliste)
        Me.Panel_Mancoliste.Controls.Add(Me.Label_Qté_Mancoliste)
        Me.Panel_Mancoliste.Controls.Add(Me.CheckBox_SérieManco)
        Me.Panel_Mancoliste.Controls.Add(Me.CheckBox_TauxManco)
        Me.Panel_Mancoliste.Controls.Add(Me.ComboBox_TauxNeufManco)
        Me.Panel_Mancoliste.Controls.Add(Me.ComboBox_TauxOblitManco)
        Me.Panel_Mancoliste.Controls.Add(Me.Bouton_Valider_Mancoliste)
        Me.Panel_Mancoliste.Controls.Add(Me.TextBox_Valeur_Sauve1)
        Me.Panel_Mancoliste.Controls.Add(Me.TextBox_Qualité_Sauve1)
        Me.Panel_Mancoliste.Controls.Add(Me.CheckBox_Acheter)
        Me.Panel_Mancoliste.Location = New System.Drawing.Point(10, 234)
        Me.Panel_Mancoliste.Name = "Panel_Mancoliste"
        Me.Panel_Mancoliste.Size = New System.Drawing.Size(450, 198)
        Me.Panel_Mancoliste.TabIndex = 3
        Me.Panel_Mancoliste.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(6, 4)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(200, 16)
        Me.Label46.TabIndex = 0
        Me.Label46.Text = "Mancoliste"
        Me.Label46.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label88
        '
        Me.Label88.Location = New System.Drawing.Point(6, 30)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(70, 16)
        Me.Label88.TabIndex = 1
        Me.Label88.Text = "Neufs"
        '
        'ComboBox_NbNeuf1
        '
        Me.ComboBox_NbNeuf1.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbNeuf1.Location = New System.Drawing.Point(80, 27)
        Me.ComboBox_NbNeuf1.Name = "ComboBox_NbNeuf1"
        Me.ComboBox_NbNeuf1.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbNeuf1.TabIndex = 2
        Me.ComboBox_NbNeuf1.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_NbNeuf1, "Nombre de timbres neufs." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label87
        '
        Me.Label87.Location = New System.Drawing.Point(160, 30)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(70, 16)
        Me.Label87.TabIndex = 3
        Me.Label87.Text = "Oblitérés"
        '
        'ComboBox_NbOblitere1
        '
        Me.ComboBox_NbOblitere1.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbOblitere1.Location = New System.Drawing.Point(234, 27)
        Me.ComboBox_NbOblitere1.Name = "ComboBox_NbOblitere1"
        Me.ComboBox_NbOblitere1.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbOblitere1.TabIndex = 4
        Me.ComboBox_NbOblitere1.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_NbOblitere1, "Nombre de timbres oblitérés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label86
        '
        Me.Label86.Location = New System.Drawing.Point(314, 30)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(40, 16)
        Me.Label86.TabIndex = 5
        Me.Label86.Text = "Total"
        '
        'ComboBox_NbTotal1
        '
        Me.ComboBox_NbTotal1.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbTotal1.Location = New System.Drawing.Point(356, 27)
        Me.ComboBox_NbTotal1.Name = "ComboBox_NbTotal1"
        Me.ComboBox_NbTotal1.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbTotal1.TabIndex = 6
        '
        'Label90
        '
        Me.Label90.Location = New System.Drawing.Point(6, 58)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(70, 16)
        Me.Label90.TabIndex = 7
        Me.Label90.Text = "Qualité"
        '
        'ComboBox_QualitéManco
        '
        Me.ComboBox_QualitéManco.Items.AddRange(New Object() {"Qualité non précisée", "Neuf ** luxe", "Neuf **", "Neuf *", "Neuf (*) sans gomme", "Oblitéré", "Oblitéré luxe", "Oblitéré sur fragment", "Défectueux", "Second choix"})
        Me.ComboBox_QualitéManco.Location = New System.Drawing.Point(80, 55)
        Me.ComboBox_QualitéManco.Name = "ComboBox_QualitéManco"
        Me.ComboBox_QualitéManco.Size = New System.Drawing.Size(224, 21)
        Me.ComboBox_QualitéManco.TabIndex = 8
        Me.ComboBox_QualitéManco.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_QualitéManco, "Qualité du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(6, 86)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(70, 16)
        Me.Label23.TabIndex = 9
        Me.Label23.Text = "Valeur"
        '
        'TextBox_Valeur1
        '
        Me.TextBox_Valeur1.Location = New System.Drawing.Point(80, 83)
        Me.TextBox_Valeur1.Name = "TextBox_Valeur1"
        Me.TextBox_Valeur1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_Valeur1.TabIndex = 10
        Me.TextBox_Valeur1.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_Valeur1, "Valeur ou prix d'achat du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Pourcent_Mancoliste
        '
        Me.Label_Pourcent_Mancoliste.Location = New System.Drawing.Point(186, 86)
        Me.Label_Pourcent_Mancoliste.Name = "Label_Pourcent_Mancoliste"
        Me.Label_Pourcent_Mancoliste.Size = New System.Drawing.Size(118, 16)
        Me.Label_Pourcent_Mancoliste.TabIndex = 11
        '
        'Label_Qté_Mancoliste
        '
        Me.Label_Qté_Mancoliste.Location = New System.Drawing.Point(310, 86)
        Me.Label_Qté_Mancoliste.Name = "Label_Qté_Mancoliste"
        Me.Label_Qté_Mancoliste.Size = New System.Drawing.Size(130, 16)
        Me.Label_Qté_Mancoliste.TabIndex = 12
        '
        'CheckBox_SérieManco
        '
        Me.CheckBox_SérieManco.Location = New System.Drawing.Point(6, 112)
        Me.CheckBox_SérieManco.Name = "CheckBox_SérieManco"
        Me.CheckBox_SérieManco.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox_SérieManco.TabIndex = 13
        Me.CheckBox_SérieManco.Text = "Série complète"
        Me.CheckBox_SérieManco.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.CheckBox_SérieManco.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.CheckBox_SérieManco, "Le timbre fait partie d'une série complète." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'CheckBox_TauxManco
        '
        Me.CheckBox_TauxManco.Location = New System.Drawing.Point(6, 138)
        Me.CheckBox_TauxManco.Name = "CheckBox_TauxManco"
        Me.CheckBox_TauxManco.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox_TauxManco.TabIndex = 14
        Me.CheckBox_TauxManco.Text = "Taux de la cote"
        Me.CheckBox_TauxManco.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.CheckBox_TauxManco, "Calculer la valeur à partir d'un pourcentage de la cote." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ComboBox_TauxNeufManco
        '
        Me.ComboBox_TauxNeufManco.Items.AddRange(New Object() {"à 0%", "à 5%", "à 10%", "à 15%", "à 20%", "à 25%", "à 30%", "à 33%", "à 40%", "à 50%", "à 60%", "à 66%", "à 70%", "à 75%", "à 80%", "à 90%", "à 100%"})
        Me.ComboBox_TauxNeufManco.Location = New System.Drawing.Point(160, 137)
        Me.ComboBox_TauxNeufManco.Name = "ComboBox_TauxNeufManco"
        Me.ComboBox_TauxNeufManco.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_TauxNeufManco.TabIndex = 15
        Me.ComboBox_TauxNeufManco.Text = "à 100%"
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_TauxNeufManco, "Pourcentage de la cote des timbres neufs." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ComboBox_TauxOblitManco
        '
        Me.ComboBox_TauxOblitManco.Items.AddRange(New Object() {"à 0%", "à 5%", "à 10%", "à 15%", "à 20%", "à 25%", "à 30%", "à 33%", "à 40%", "à 50%", "à 60%", "à 66%", "à 70%", "à 75%", "à 80%", "à 90%", "à 100%"})
        Me.ComboBox_TauxOblitManco.Location = New System.Drawing.Point(246, 137)
        Me.ComboBox_TauxOblitManco.Name = "ComboBox_TauxOblitManco"
        Me.ComboBox_TauxOblitManco.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_TauxOblitManco.TabIndex = 16
        Me.ComboBox_TauxOblitManco.Text = "à 100%"
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_TauxOblitManco, "Pourcentage de la cote des timbres oblitérés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Valider_Mancoliste
        '
        Me.Bouton_Valider_Mancoliste.Location = New System.Drawing.Point(340, 160)
        Me.Bouton_Valider_Mancoliste.Name = "Bouton_Valider_Mancoliste"
        Me.Bouton_Valider_Mancoliste.Size = New System.Drawing.Size(100, 28)
        Me.Bouton_Valider_Mancoliste.TabIndex = 17
        Me.Bouton_Valider_Mancoliste.Text = "Valider"
        Me.Bouton_Valider_Mancoliste.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Valider_Mancoliste, "Enregistrer les quantités, la qualité et la valeur du timbre en MANCOLISTE." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'TextBox_Valeur_Sauve1
        '
        Me.TextBox_Valeur_Sauve1.Location = New System.Drawing.Point(240, 166)
        Me.TextBox_Valeur_Sauve1.Name = "TextBox_Valeur_Sauve1"
        Me.TextBox_Valeur_Sauve1.Size = New System.Drawing.Size(30, 20)
        Me.TextBox_Valeur_Sauve1.TabIndex = 18
        Me.TextBox_Valeur_Sauve1.Visible = False
        '
        'TextBox_Qualité_Sauve1
        '
        Me.TextBox_Qualité_Sauve1.Location = New System.Drawing.Point(274, 166)
        Me.TextBox_Qualité_Sauve1.Name = "TextBox_Qualité_Sauve1"
        Me.TextBox_Qualité_Sauve1.Size = New System.Drawing.Size(30, 20)
        Me.TextBox_Qualité_Sauve1.TabIndex = 19
        Me.TextBox_Qualité_Sauve1.Visible = False
        '
        'Panel_Dispoliste
        '
        Me.Panel_Dispoliste.Controls.Add(Me.Label69)
        Me.Panel_Dispoliste.Controls.Add(Me.Label33)
        Me.Panel_Dispoliste.Controls.Add(Me.ComboBox_NbNeuf2)
        Me.Panel_Dispoliste.Controls.Add(Me.Label32)
        Me.Panel_Dispoliste.Controls.Add(Me.ComboBox_NbOblitere2)
        Me.Panel_Dispoliste.Controls.Add(Me.Label25)
        Me.Panel_Dispoliste.Controls.Add(Me.ComboBox_NbTotal2)
        Me.Panel_Dispoliste.Controls.Add(Me.Label20)
        Me.Panel_Dispoliste.Controls.Add(Me.ComboBox_QualitéDispo)
        Me.Panel_Dispoliste.Controls.Add(Me.Label22)
        Me.Panel_Dispoliste.Controls.Add(Me.TextBox_Valeur2)
        Me.Panel_Dispoliste.Controls.Add(Me.Label_Pourcent_Dispoliste)
        Me.Panel_Dispoliste.Controls.Add(Me.Label_Qté_Dispoliste)
        Me.Panel_Dispoliste.Controls.Add(Me.CheckBox_SérieDispo)
        Me.Panel_Dispoliste.Controls.Add(Me.CheckBox_TauxDispo)
        Me.Panel_Dispoliste.Controls.Add(Me.ComboBox_TauxNeufDispo)
        Me.Panel_Dispoliste.Controls.Add(Me.ComboBox_TauxOblitDispo)
        Me.Panel_Dispoliste.Controls.Add(Me.Bouton_Valider_Dispoliste)
        Me.Panel_Dispoliste.Controls.Add(Me.TextBox_Valeur_Sauve2)
        Me.Panel_Dispoliste.Controls.Add(Me.TextBox_Qualité_Sauve2)
        Me.Panel_Dispoliste.Controls.Add(Me.CheckBox_Vendre)
        Me.Panel_Dispoliste.Location = New System.Drawing.Point(10, 438)
        Me.Panel_Dispoliste.Name = "Panel_Dispoliste"
        Me.Panel_Dispoliste.Size = New System.Drawing.Size(450, 198)
        Me.Panel_Dispoliste.TabIndex = 4
        Me.Panel_Dispoliste.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'Label69
        '
        Me.Label69.Location = New System.Drawing.Point(6, 4)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(200, 16)
        Me.Label69.TabIndex = 0
        Me.Label69.Text = "Dispoliste"
        Me.Label69.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(6, 30)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(70, 16)
        Me.Label33.TabIndex = 1
        Me.Label33.Text = "Neufs"
        '
        'ComboBox_NbNeuf2
        '
        Me.ComboBox_NbNeuf2.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbNeuf2.Location = New System.Drawing.Point(80, 27)
        Me.ComboBox_NbNeuf2.Name = "ComboBox_NbNeuf2"
        Me.ComboBox_NbNeuf2.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbNeuf2.TabIndex = 2
        Me.ComboBox_NbNeuf2.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_NbNeuf2, "Nombre de timbres neufs." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(160, 30)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(70, 16)
        Me.Label32.TabIndex = 3
        Me.Label32.Text = "Oblitérés"
        '
        'ComboBox_NbOblitere2
        '
        Me.ComboBox_NbOblitere2.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbOblitere2.Location = New System.Drawing.Point(234, 27)
        Me.ComboBox_NbOblitere2.Name = "ComboBox_NbOblitere2"
        Me.ComboBox_NbOblitere2.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbOblitere2.TabIndex = 4
        Me.ComboBox_NbOblitere2.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_NbOblitere2, "Nombre de timbres oblitérés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(314, 30)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(40, 16)
        Me.Label25.TabIndex = 5
        Me.Label25.Text = "Total"
        '
        'ComboBox_NbTotal2
        '
        Me.ComboBox_NbTotal2.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.ComboBox_NbTotal2.Location = New System.Drawing.Point(356, 27)
        Me.ComboBox_NbTotal2.Name = "ComboBox_NbTotal2"
        Me.ComboBox_NbTotal2.Size = New System.Drawing.Size(70, 21)
        Me.ComboBox_NbTotal2.TabIndex = 6
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(6, 58)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(70, 16)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "Qualité"
        '
        'ComboBox_QualitéDispo
        '
        Me.ComboBox_QualitéDispo.Items.AddRange(New Object() {"Qualité non précisée", "Neuf ** luxe", "Neuf **", "Neuf *", "Neuf (*) sans gomme", "Oblitéré", "Oblitéré luxe", "Oblitéré sur fragment", "Défectueux", "Second choix"})
        Me.ComboBox_QualitéDispo.Location = New System.Drawing.Point(80, 55)
        Me.ComboBox_QualitéDispo.Name = "ComboBox_QualitéDispo"
        Me.ComboBox_QualitéDispo.Size = New System.Drawing.Size(224, 21)
        Me.ComboBox_QualitéDispo.TabIndex = 8
        Me.ComboBox_QualitéDispo.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_QualitéDispo, "Qualité du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(6, 86)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(70, 16)
        Me.Label22.TabIndex = 9
        Me.Label22.Text = "Valeur"
        '
        'TextBox_Valeur2
        '
        Me.TextBox_Valeur2.Location = New System.Drawing.Point(80, 83)
        Me.TextBox_Valeur2.Name = "TextBox_Valeur2"
        Me.TextBox_Valeur2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_Valeur2.TabIndex = 10
        Me.TextBox_Valeur2.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_Valeur2, "Valeur ou prix de vente du timbre." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Pourcent_Dispoliste
        '
        Me.Label_Pourcent_Dispoliste.Location = New System.Drawing.Point(186, 86)
        Me.Label_Pourcent_Dispoliste.Name = "Label_Pourcent_Dispoliste"
        Me.Label_Pourcent_Dispoliste.Size = New System.Drawing.Size(118, 16)
        Me.Label_Pourcent_Dispoliste.TabIndex = 11
        '
        'Label_Qté_Dispoliste
        '
        Me.Label_Qté_Dispoliste.Location = New System.Drawing.Point(310, 86)
        Me.Label_Qté_Dispoliste.Name = "Label_Qté_Dispoliste"
        Me.Label_Qté_Dispoliste.Size = New System.Drawing.Size(130, 16)
        Me.Label_Qté_Dispoliste.TabIndex = 12
        '
        'CheckBox_SérieDispo
        '
        Me.CheckBox_SérieDispo.Location = New System.Drawing.Point(6, 112)
        Me.CheckBox_SérieDispo.Name = "CheckBox_SérieDispo"
        Me.CheckBox_SérieDispo.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox_SérieDispo.TabIndex = 13
        Me.CheckBox_SérieDispo.Text = "Série complète"
        Me.CheckBox_SérieDispo.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.CheckBox_SérieDispo.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.CheckBox_SérieDispo, "Le timbre fait partie d'une série complète." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'CheckBox_TauxDispo
        '
        Me.CheckBox_TauxDispo.Location = New System.Drawing.Point(6, 138)
        Me.CheckBox_TauxDispo.Name = "CheckBox_TauxDispo"
        Me.CheckBox_TauxDispo.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox_TauxDispo.TabIndex = 14
        Me.CheckBox_TauxDispo.Text = "Taux de la cote"
        Me.CheckBox_TauxDispo.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.CheckBox_TauxDispo, "Calculer la valeur à partir d'un pourcentage de la cote." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ComboBox_TauxNeufDispo
        '
        Me.ComboBox_TauxNeufDispo.Items.AddRange(New Object() {"à 0%", "à 5%", "à 10%", "à 15%", "à 20%", "à 25%", "à 30%", "à 33%", "à 40%", "à 50%", "à 60%", "à 66%", "à 70%", "à 75%", "à 80%", "à 90%", "à 100%"})
        Me.ComboBox_TauxNeufDispo.Location = New System.Drawing.Point(160, 137)
        Me.ComboBox_TauxNeufDispo.Name = "ComboBox_TauxNeufDispo"
        Me.ComboBox_TauxNeufDispo.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_TauxNeufDispo.TabIndex = 15
        Me.ComboBox_TauxNeufDispo.Text = "à 100%"
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_TauxNeufDispo, "Pourcentage de la cote des timbres neufs." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ComboBox_TauxOblitDispo
        '
        Me.ComboBox_TauxOblitDispo.Items.AddRange(New Object() {"à 0%", "à 5%", "à 10%", "à 15%", "à 20%", "à 25%", "à 30%", "à 33%", "à 40%", "à 50%", "à 60%", "à 66%", "à 70%", "à 75%", "à 80%", "à 90%", "à 100%"})
        Me.ComboBox_TauxOblitDispo.Location = New System.Drawing.Point(246, 137)
        Me.ComboBox_TauxOblitDispo.Name = "ComboBox_TauxOblitDispo"
        Me.ComboBox_TauxOblitDispo.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_TauxOblitDispo.TabIndex = 16
        Me.ComboBox_TauxOblitDispo.Text = "à 100%"
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_TauxOblitDispo, "Pourcentage de la cote des timbres oblitérés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Valider_Dispoliste
        '
        Me.Bouton_Valider_Dispoliste.Location = New System.Drawing.Point(340, 160)
        Me.Bouton_Valider_Dispoliste.Name = "Bouton_Valider_Dispoliste"
        Me.Bouton_Valider_Dispoliste.Size = New System.Drawing.Size(100, 28)
        Me.Bouton_Valider_Dispoliste.TabIndex = 17
        Me.Bouton_Valider_Dispoliste.Text = "Valider"
        Me.Bouton_Valider_Dispoliste.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Valider_Dispoliste, "Enregistrer les quantités, la qualité et la valeur du timbre en DISPOLISTE." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'TextBox_Valeur_Sauve2
        '
        Me.TextBox_Valeur_Sauve2.Location = New System.Drawing.Point(240, 166)
        Me.TextBox_Valeur_Sauve2.Name = "TextBox_Valeur_Sauve2"
        Me.TextBox_Valeur_Sauve2.Size = New System.Drawing.Size(30, 20)
        Me.TextBox_Valeur_Sauve2.TabIndex = 18
        Me.TextBox_Valeur_Sauve2.Visible = False
        '
        'TextBox_Qualité_Sauve2
        '
        Me.TextBox_Qualité_Sauve2.Location = New System.Drawing.Point(274, 166)
        Me.TextBox_Qualité_Sauve2.Name = "TextBox_Qualité_Sauve2"
        Me.TextBox_Qualité_Sauve2.Size = New System.Drawing.Size(30, 20)
        Me.TextBox_Qualité_Sauve2.TabIndex = 19
        Me.TextBox_Qualité_Sauve2.Visible = False
        '
        'CheckBox_Acheter
        '
        Me.CheckBox_Acheter.Location = New System.Drawing.Point(6, 164)
        Me.CheckBox_Acheter.Name = "CheckBox_Acheter"
        Me.CheckBox_Acheter.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox_Acheter.TabIndex = 20
        Me.CheckBox_Acheter.Text = "À acheter"
        Me.CheckBox_Acheter.UseVisualStyleBackColor = True
        '
        'CheckBox_Vendre
        '
        Me.CheckBox_Vendre.Location = New System.Drawing.Point(6, 164)
        Me.CheckBox_Vendre.Name = "CheckBox_Vendre"
        Me.CheckBox_Vendre.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox_Vendre.TabIndex = 20
        Me.CheckBox_Vendre.Text = "À vendre"
        Me.CheckBox_Vendre.UseVisualStyleBackColor = True
        '
        'Bouton_Précédent1
        '
        Me.Bouton_Précédent1.Location = New System.Drawing.Point(470, 580)
        Me.Bouton_Précédent1.Name = "Bouton_Précédent1"
        Me.Bouton_Précédent1.Size = New System.Drawing.Size(60, 26)
        Me.Bouton_Précédent1.TabIndex = 5
        Me.Bouton_Précédent1.Text = "<"
        Me.Bouton_Précédent1.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Précédent1, "Timbre précédent." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Suivant1
        '
        Me.Bouton_Suivant1.Location = New System.Drawing.Point(534, 580)
        Me.Bouton_Suivant1.Name = "Bouton_Suivant1"
        Me.Bouton_Suivant1.Size = New System.Drawing.Size(60, 26)
        Me.Bouton_Suivant1.TabIndex = 6
        Me.Bouton_Suivant1.Text = ">"
        Me.Bouton_Suivant1.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Suivant1, "Timbre suivant." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(10, 14)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(60, 16)
        Me.Label28.TabIndex = 0
        Me.Label28.Text = "Album"
        '
        'ComboBox_Album
        '
        Me.ComboBox_Album.Location = New System.Drawing.Point(74, 11)
        Me.ComboBox_Album.Name = "ComboBox_Album"
        Me.ComboBox_Album.Size = New System.Drawing.Size(320, 21)
        Me.ComboBox_Album.TabIndex = 1
        Me.ComboBox_Album.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Album, "Nom de l'album : choisir dans la liste ou saisir au clavier." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Appliquer
        '
        Me.Bouton_Appliquer.Location = New System.Drawing.Point(404, 8)
        Me.Bouton_Appliquer.Name = "Bouton_Appliquer"
        Me.Bouton_Appliquer.Size = New System.Drawing.Size(110, 28)
        Me.Bouton_Appliquer.TabIndex = 2
        Me.Bouton_Appliquer.Text = "Appliquer"
        Me.Bouton_Appliquer.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Appliquer, "Classer le timbre ou les années sélectionnées dans l'album choisi." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Panel_Pochette2
        '
        Me.Panel_Pochette2.Controls.Add(Me.Label73)
        Me.Panel_Pochette2.Controls.Add(Me.ComboBox_Page)
        Me.Panel_Pochette2.Controls.Add(Me.Label43)
        Me.Panel_Pochette2.Controls.Add(Me.TextBox_Numero2)
        Me.Panel_Pochette2.Controls.Add(Me.Label39)
        Me.Panel_Pochette2.Controls.Add(Me.ComboBox_Numero3)
        Me.Panel_Pochette2.Controls.Add(Me.Label97)
        Me.Panel_Pochette2.Controls.Add(Me.TextBox_DimensionsProposées)
        Me.Panel_Pochette2.Controls.Add(Me.Label89)
        Me.Panel_Pochette2.Controls.Add(Me.Label_Alerte_Pochette)
        Me.Panel_Pochette2.Controls.Add(Me.Label_Résolution)
        Me.Panel_Pochette2.Location = New System.Drawing.Point(10, 44)
        Me.Panel_Pochette2.Name = "Panel_Pochette2"
        Me.Panel_Pochette2.Size = New System.Drawing.Size(590, 120)
        Me.Panel_Pochette2.TabIndex = 3
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(0, 6)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(120, 16)
        Me.Label73.TabIndex = 0
        Me.Label73.Text = "Page"
        '
        'ComboBox_Page
        '
        Me.ComboBox_Page.Location = New System.Drawing.Point(124, 3)
        Me.ComboBox_Page.Name = "ComboBox_Page"
        Me.ComboBox_Page.Size = New System.Drawing.Size(120, 21)
        Me.ComboBox_Page.TabIndex = 1
        Me.ComboBox_Page.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Page, "Page de l'album." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(0, 34)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(120, 16)
        Me.Label43.TabIndex = 2
        Me.Label43.Text = "Position sur la page"
        '
        'TextBox_Numero2
        '
        Me.TextBox_Numero2.Location = New System.Drawing.Point(124, 31)
        Me.TextBox_Numero2.Name = "TextBox_Numero2"
        Me.TextBox_Numero2.Size = New System.Drawing.Size(120, 20)
        Me.TextBox_Numero2.TabIndex = 3
        Me.TextBox_Numero2.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_Numero2, "Position du timbre sur la page." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(0, 62)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(120, 16)
        Me.Label39.TabIndex = 4
        Me.Label39.Text = "Pochette (L x H mm)"
        '
        'ComboBox_Numero3
        '
        Me.ComboBox_Numero3.Location = New System.Drawing.Point(124, 59)
        Me.ComboBox_Numero3.Name = "ComboBox_Numero3"
        Me.ComboBox_Numero3.Size = New System.Drawing.Size(120, 21)
        Me.ComboBox_Numero3.TabIndex = 5
        Me.ComboBox_Numero3.ContextMenuStrip = Me.ComboBox_ContextMenuStrip
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Numero3, "Dimensions de la pochette en mm (largeur x hauteur)." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label97
        '
        Me.Label97.Location = New System.Drawing.Point(260, 62)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(140, 16)
        Me.Label97.TabIndex = 6
        Me.Label97.Text = "Dimensions proposées"
        '
        'TextBox_DimensionsProposées
        '
        Me.TextBox_DimensionsProposées.Location = New System.Drawing.Point(404, 59)
        Me.TextBox_DimensionsProposées.Name = "TextBox_DimensionsProposées"
        Me.TextBox_DimensionsProposées.Size = New System.Drawing.Size(80, 20)
        Me.TextBox_DimensionsProposées.TabIndex = 7
        Me.TextBox_DimensionsProposées.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TextBox_DimensionsProposées.ReadOnly = True
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_DimensionsProposées, "Dimensions de pochette proposées d'après la photo : clic pour les appliquer." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label89
        '
        Me.Label89.Location = New System.Drawing.Point(490, 62)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(90, 16)
        Me.Label89.TabIndex = 8
        Me.Label89.Text = "Appliquer"
        Me.Label89.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label89.ForeColor = System.Drawing.Color.Blue
        Me.ToolTip_Aide.SetToolTip(Me.Label89, "Appliquer les dimensions proposées à la pochette." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Alerte_Pochette
        '
        Me.Label_Alerte_Pochette.Location = New System.Drawing.Point(124, 86)
        Me.Label_Alerte_Pochette.Name = "Label_Alerte_Pochette"
        Me.Label_Alerte_Pochette.Size = New System.Drawing.Size(250, 16)
        Me.Label_Alerte_Pochette.TabIndex = 9
        Me.Label_Alerte_Pochette.ForeColor = System.Drawing.Color.Red
        '
        'Label_Résolution
        '
        Me.Label_Résolution.Location = New System.Drawing.Point(404, 86)
        Me.Label_Résolution.Name = "Label_Résolution"
        Me.Label_Résolution.Size = New System.Drawing.Size(180, 16)
        Me.Label_Résolution.TabIndex = 10
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel_Pochette)
        Me.Panel2.Location = New System.Drawing.Point(0, 170)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(607, 430)
        Me.Panel2.TabIndex = 4
        '
        'Panel_Pochette
        '
        Me.Panel_Pochette.Controls.Add(Me.PictureBox_Pochette)
        Me.Panel_Pochette.Location = New System.Drawing.Point(140, 50)
        Me.Panel_Pochette.Name = "Panel_Pochette"
        Me.Panel_Pochette.Size = New System.Drawing.Size(324, 324)
        Me.Panel_Pochette.TabIndex = 0
        Me.Panel_Pochette.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'PictureBox_Pochette
        '
        Me.PictureBox_Pochette.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Pochette.Name = "PictureBox_Pochette"
        Me.PictureBox_Pochette.Size = New System.Drawing.Size(322, 322)
        Me.PictureBox_Pochette.TabIndex = 0
        Me.PictureBox_Pochette.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox_Pochette.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ToolTip_Aide.SetToolTip(Me.PictureBox_Pochette, "Aperçu du timbre dans sa pochette." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Précédent2
        '
        Me.Bouton_Précédent2.Location = New System.Drawing.Point(470, 604)
        Me.Bouton_Précédent2.Name = "Bouton_Précédent2"
        Me.Bouton_Précédent2.Size = New System.Drawing.Size(60, 26)
        Me.Bouton_Précédent2.TabIndex = 5
        Me.Bouton_Précédent2.Text = "<"
        Me.Bouton_Précédent2.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Précédent2, "Timbre précédent." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Suivant2
        '
        Me.Bouton_Suivant2.Location = New System.Drawing.Point(534, 604)
        Me.Bouton_Suivant2.Name = "Bouton_Suivant2"
        Me.Bouton_Suivant2.Size = New System.Drawing.Size(60, 26)
        Me.Bouton_Suivant2.TabIndex = 6
        Me.Bouton_Suivant2.Text = ">"
        Me.Bouton_Suivant2.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Suivant2, "Timbre suivant." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(12, 6)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(170, 16)
        Me.Label53.TabIndex = 0
        Me.Label53.Text = "Pays et thématiques"
        '
        'ListBox_Pays_Lots
        '
        Me.ListBox_Pays_Lots.Location = New System.Drawing.Point(12, 24)
        Me.ListBox_Pays_Lots.Name = "ListBox_Pays_Lots"
        Me.ListBox_Pays_Lots.Size = New System.Drawing.Size(170, 186)
        Me.ListBox_Pays_Lots.TabIndex = 1
        Me.ListBox_Pays_Lots.IntegralHeight = False
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(188, 6)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(90, 16)
        Me.Label54.TabIndex = 2
        Me.Label54.Text = "Années"
        '
        'ListBox_Années
        '
        Me.ListBox_Années.Location = New System.Drawing.Point(188, 24)
        Me.ListBox_Années.Name = "ListBox_Années"
        Me.ListBox_Années.Size = New System.Drawing.Size(90, 186)
        Me.ListBox_Années.TabIndex = 3
        Me.ListBox_Années.IntegralHeight = False
        Me.ListBox_Années.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(284, 6)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(300, 16)
        Me.Label55.TabIndex = 4
        Me.Label55.Text = "Recherches"
        '
        'ListBox_Recherches
        '
        Me.ListBox_Recherches.Items.AddRange(New Object() {"00 - Timbres manquants", "01 - Manquants en neuf", "02 - Manquants en oblitéré", "03 - Manquants numéros A (sauf AD)", "04 - Manquants numéros B (sauf BC)", "05 - Manquants numéros C", "06 - Manquants numéros P", "07 - Manquants numéros S", "08 - Manquants numéros T", "09 - Timbres de la DISPOLISTE", "10 - Timbres de la MANCOLISTE", "11 - Timbres en double", "12 - Timbres possédés en neuf", "13 - Timbres possédés en oblitéré", "14 - Timbres de la Collection", "15 - Timbres classés dans l'album", "16 - Numéros AD", "17 - Impression contenant ...", "18 - Numéro commençant par ...", "19 - Page de classement ...", "20 - Cote inférieure à ...", "21 - Cote supérieure à ...", "22 - Valeur supérieure à ...", "23 - Description contenant ...", "24 - Valeur / couleur contenant ...", "25 - Graveur contenant ...", "26 - Dessinateur contenant ...", "27 - Observations contenant ...", "28 - Dentelure contenant ...", "29 - Date d'émission (jj/mm/aaaa) : ...", "30 - Date de retrait (jj/mm/aaaa) : ...", "31 - Numéros « A »", "32 - Numéros B (sauf BC et BS)", "33 - Numéros C (sauf CP)", "34 - Numéros P (sauf PAP)", "35 - Numéros S", "36 - Numéros T", "37 - Timbres avec image", "38 - Timbres sans image", "39 - Tous les timbres"})
        Me.ListBox_Recherches.Location = New System.Drawing.Point(284, 24)
        Me.ListBox_Recherches.Name = "ListBox_Recherches"
        Me.ListBox_Recherches.Size = New System.Drawing.Size(300, 186)
        Me.ListBox_Recherches.TabIndex = 5
        Me.ListBox_Recherches.IntegralHeight = False
        '
        'Label78
        '
        Me.Label78.Location = New System.Drawing.Point(592, 6)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(260, 16)
        Me.Label78.TabIndex = 6
        Me.Label78.Text = "Texte, valeur ou album"
        '
        'ComboBox_Texte_Saisi
        '
        Me.ComboBox_Texte_Saisi.Items.AddRange(New Object() {"", "Animaux", "Architecture", "Art", "Aviation", "Europa", "Fleurs", "Histoire", "Marine", "Musique", "Personnages célèbres", "Philatélie", "Sports", "Transports"})
        Me.ComboBox_Texte_Saisi.Location = New System.Drawing.Point(592, 24)
        Me.ComboBox_Texte_Saisi.Name = "ComboBox_Texte_Saisi"
        Me.ComboBox_Texte_Saisi.Size = New System.Drawing.Size(260, 21)
        Me.ComboBox_Texte_Saisi.TabIndex = 7
        '
        'ComboBox_Album2
        '
        Me.ComboBox_Album2.Location = New System.Drawing.Point(592, 24)
        Me.ComboBox_Album2.Name = "ComboBox_Album2"
        Me.ComboBox_Album2.Size = New System.Drawing.Size(260, 21)
        Me.ComboBox_Album2.TabIndex = 8
        '
        'CheckBox_Texte_Exact
        '
        Me.CheckBox_Texte_Exact.Location = New System.Drawing.Point(592, 50)
        Me.CheckBox_Texte_Exact.Name = "CheckBox_Texte_Exact"
        Me.CheckBox_Texte_Exact.Size = New System.Drawing.Size(200, 20)
        Me.CheckBox_Texte_Exact.TabIndex = 9
        Me.CheckBox_Texte_Exact.Text = "Texte exact"
        Me.CheckBox_Texte_Exact.UseVisualStyleBackColor = True
        '
        'CheckBox_Rechercher
        '
        Me.CheckBox_Rechercher.Location = New System.Drawing.Point(592, 72)
        Me.CheckBox_Rechercher.Name = "CheckBox_Rechercher"
        Me.CheckBox_Rechercher.Size = New System.Drawing.Size(200, 20)
        Me.CheckBox_Rechercher.TabIndex = 10
        Me.CheckBox_Rechercher.Text = "Avec les photos"
        Me.CheckBox_Rechercher.UseVisualStyleBackColor = True
        '
        'Bouton_Rechercher
        '
        Me.Bouton_Rechercher.Location = New System.Drawing.Point(592, 96)
        Me.Bouton_Rechercher.Name = "Bouton_Rechercher"
        Me.Bouton_Rechercher.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Rechercher.TabIndex = 11
        Me.Bouton_Rechercher.Text = "Rechercher"
        Me.Bouton_Rechercher.UseVisualStyleBackColor = True
        '
        'ComboBox_Filtrer_Recherche
        '
        Me.ComboBox_Filtrer_Recherche.Items.AddRange(New Object() {"Aucun filtre : tous les timbres", "Ni neuf ni oblitéré", "Sans neuf ou sans oblitéré", "Sans neuf", "Sans oblitéré", "Neuf et oblitéré", "Neuf ou oblitéré", "Au moins un neuf", "Au moins un oblitéré", "Doubles en neuf et en oblitéré", "Doubles en neuf ou en oblitéré", "Doubles en neuf", "Doubles en oblitéré"})
        Me.ComboBox_Filtrer_Recherche.Location = New System.Drawing.Point(592, 130)
        Me.ComboBox_Filtrer_Recherche.Name = "ComboBox_Filtrer_Recherche"
        Me.ComboBox_Filtrer_Recherche.Size = New System.Drawing.Size(260, 21)
        Me.ComboBox_Filtrer_Recherche.TabIndex = 12
        Me.ComboBox_Filtrer_Recherche.Text = "Filtrer le résultat de recherche"
        '
        'Bouton_Exportmdb
        '
        Me.Bouton_Exportmdb.Location = New System.Drawing.Point(592, 158)
        Me.Bouton_Exportmdb.Name = "Bouton_Exportmdb"
        Me.Bouton_Exportmdb.Size = New System.Drawing.Size(62, 28)
        Me.Bouton_Exportmdb.TabIndex = 13
        Me.Bouton_Exportmdb.Text = ".mdb"
        Me.Bouton_Exportmdb.UseVisualStyleBackColor = True
        '
        'Bouton_Exportxls
        '
        Me.Bouton_Exportxls.Location = New System.Drawing.Point(658, 158)
        Me.Bouton_Exportxls.Name = "Bouton_Exportxls"
        Me.Bouton_Exportxls.Size = New System.Drawing.Size(62, 28)
        Me.Bouton_Exportxls.TabIndex = 14
        Me.Bouton_Exportxls.Text = "Excel"
        Me.Bouton_Exportxls.UseVisualStyleBackColor = True
        '
        'Bouton_Exportcsv
        '
        Me.Bouton_Exportcsv.Location = New System.Drawing.Point(724, 158)
        Me.Bouton_Exportcsv.Name = "Bouton_Exportcsv"
        Me.Bouton_Exportcsv.Size = New System.Drawing.Size(62, 28)
        Me.Bouton_Exportcsv.TabIndex = 15
        Me.Bouton_Exportcsv.Text = "Texte"
        Me.Bouton_Exportcsv.UseVisualStyleBackColor = True
        '
        'Bouton_ImpRecherche
        '
        Me.Bouton_ImpRecherche.Location = New System.Drawing.Point(790, 158)
        Me.Bouton_ImpRecherche.Name = "Bouton_ImpRecherche"
        Me.Bouton_ImpRecherche.Size = New System.Drawing.Size(62, 28)
        Me.Bouton_ImpRecherche.TabIndex = 16
        Me.Bouton_ImpRecherche.Text = "Imprimer"
        Me.Bouton_ImpRecherche.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_ImpRecherche, "Imprimer la liste des résultats de la recherche." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_ExportXLS2
        '
        Me.Label_ExportXLS2.Location = New System.Drawing.Point(592, 192)
        Me.Label_ExportXLS2.Name = "Label_ExportXLS2"
        Me.Label_ExportXLS2.Size = New System.Drawing.Size(260, 16)
        Me.Label_ExportXLS2.TabIndex = 17
        '
        'TextBox_Résultat
        '
        Me.TextBox_Résultat.Location = New System.Drawing.Point(860, 24)
        Me.TextBox_Résultat.Name = "TextBox_Résultat"
        Me.TextBox_Résultat.Size = New System.Drawing.Size(390, 186)
        Me.TextBox_Résultat.TabIndex = 18
        Me.TextBox_Résultat.Multiline = True
        Me.TextBox_Résultat.ReadOnly = True
        Me.TextBox_Résultat.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'PictureBox_Vignette
        '
        Me.PictureBox_Vignette.Location = New System.Drawing.Point(300, 300)
        Me.PictureBox_Vignette.Name = "PictureBox_Vignette"
        Me.PictureBox_Vignette.Size = New System.Drawing.Size(300, 200)
        Me.PictureBox_Vignette.TabIndex = 19
        Me.PictureBox_Vignette.BackColor = System.Drawing.Color.White
        Me.PictureBox_Vignette.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox_Vignette.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox_Vignette.Visible = False
        '
        'DataGrid_Listes
        '
        Me.DataGrid_Listes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Clef, Me.Numero_Timbre, Me.Année, Me.ValeurCouleur, Me.Description, Me.CoteNeuf, Me.CoteOblitere, Me.Prix, Me.Page, Me.Position, Me.Pochette, Me.NombreTotal, Me.NombreOblitere, Me.Valeur, Me.Série, Me.Achat, Me.Vente, Me.Pays, Me.OBS, Me.Photo_Rechercher, Me.Lot})
        Me.DataGrid_Listes.Location = New System.Drawing.Point(12, 214)
        Me.DataGrid_Listes.Name = "DataGrid_Listes"
        Me.DataGrid_Listes.Size = New System.Drawing.Size(1246, 515)
        Me.DataGrid_Listes.TabIndex = 20
        Me.DataGrid_Listes.AllowUserToAddRows = False
        Me.DataGrid_Listes.AllowUserToDeleteRows = False
        Me.DataGrid_Listes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid_Listes.ContextMenuStrip = Me.Menu_Grille_Timbre
        '
        'Clef
        '
        Me.Clef.HeaderText = "Clef"
        Me.Clef.Name = "Clef"
        Me.Clef.ReadOnly = True
        Me.Clef.Width = 50
        Me.Clef.Visible = False
        '
        'Numero_Timbre
        '
        Me.Numero_Timbre.HeaderText = "Numéro"
        Me.Numero_Timbre.Name = "Numero_Timbre"
        Me.Numero_Timbre.ReadOnly = True
        Me.Numero_Timbre.Width = 60
        '
        'Année
        '
        Me.Année.HeaderText = "Année"
        Me.Année.Name = "Année"
        Me.Année.ReadOnly = True
        Me.Année.Width = 50
        '
        'ValeurCouleur
        '
        Me.ValeurCouleur.HeaderText = "Valeur / Coul."
        Me.ValeurCouleur.Name = "ValeurCouleur"
        Me.ValeurCouleur.Width = 215
        '
        'Description
        '
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.Width = 100
        '
        'CoteNeuf
        '
        Me.CoteNeuf.HeaderText = "Cote N"
        Me.CoteNeuf.Name = "CoteNeuf"
        Me.CoteNeuf.Width = 60
        '
        'CoteOblitere
        '
        Me.CoteOblitere.HeaderText = "Cote Obl."
        Me.CoteOblitere.Name = "CoteOblitere"
        Me.CoteOblitere.Width = 60
        '
        'Prix
        '
        Me.Prix.HeaderText = "Prix"
        Me.Prix.Name = "Prix"
        Me.Prix.Width = 55
        '
        'Page
        '
        Me.Page.HeaderText = "Page"
        Me.Page.Name = "Page"
        Me.Page.Width = 45
        '
        'Position
        '
        Me.Position.HeaderText = "Position"
        Me.Position.Name = "Position"
        Me.Position.Width = 50
        '
        'Pochette
        '
        Me.Pochette.HeaderText = "Pochette"
        Me.Pochette.Name = "Pochette"
        Me.Pochette.Width = 60
        '
        'NombreTotal
        '
        Me.NombreTotal.HeaderText = "Nb N"
        Me.NombreTotal.Name = "NombreTotal"
        Me.NombreTotal.Width = 40
        '
        'NombreOblitere
        '
        Me.NombreOblitere.HeaderText = "Nb Obl."
        Me.NombreOblitere.Name = "NombreOblitere"
        Me.NombreOblitere.Width = 45
        '
        'Valeur
        '
        Me.Valeur.HeaderText = "Valeur"
        Me.Valeur.Name = "Valeur"
        Me.Valeur.ReadOnly = True
        Me.Valeur.Width = 60
        '
        'Série
        '
        Me.Série.HeaderText = "Série"
        Me.Série.Name = "Série"
        Me.Série.Width = 40
        '
        'Achat
        '
        Me.Achat.HeaderText = "Achat"
        Me.Achat.Name = "Achat"
        Me.Achat.ReadOnly = True
        Me.Achat.Width = 40
        '
        'Vente
        '
        Me.Vente.HeaderText = "Vente"
        Me.Vente.Name = "Vente"
        Me.Vente.Width = 40
        '
        'Pays
        '
        Me.Pays.HeaderText = "Pays"
        Me.Pays.Name = "Pays"
        Me.Pays.ReadOnly = True
        Me.Pays.Width = 80
        '
        'OBS
        '
        Me.OBS.HeaderText = "Variété / cadre"
        Me.OBS.Name = "OBS"
        Me.OBS.Width = 120
        '
        'Photo_Rechercher
        '
        Me.Photo_Rechercher.HeaderText = "Photo"
        Me.Photo_Rechercher.Name = "Photo_Rechercher"
        Me.Photo_Rechercher.ReadOnly = True
        Me.Photo_Rechercher.Width = 100
        '
        'Lot
        '
        Me.Lot.HeaderText = "Thématique"
        Me.Lot.Name = "Lot"
        Me.Lot.ReadOnly = True
        Me.Lot.Width = 80
        '
        'DataGrid_Activités
        '
        Me.DataGrid_Activités.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7})
        Me.DataGrid_Activités.Location = New System.Drawing.Point(10, 10)
        Me.DataGrid_Activités.Name = "DataGrid_Activités"
        Me.DataGrid_Activités.Size = New System.Drawing.Size(1236, 400)
        Me.DataGrid_Activités.TabIndex = 0
        Me.DataGrid_Activités.AllowUserToAddRows = False
        Me.DataGrid_Activités.AllowUserToDeleteRows = False
        Me.DataGrid_Activités.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ToolTip_Aide.SetToolTip(Me.DataGrid_Activités, "Activités philatéliques : les cellules se modifient directement." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Clef"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 50
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 90
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Activité"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 220
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Produit"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 260
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Observations"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 360
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Prix"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 90
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Cote"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 90
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(10, 418)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(200, 16)
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "Date"
        '
        'Calendrier
        '
        Me.Calendrier.Location = New System.Drawing.Point(10, 436)
        Me.Calendrier.Name = "Calendrier"
        Me.Calendrier.TabIndex = 2
        Me.Calendrier.MaxSelectionCount = 1
        '
        'Label63
        '
        Me.Label63.Location = New System.Drawing.Point(270, 421)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(90, 16)
        Me.Label63.TabIndex = 3
        Me.Label63.Text = "Activité"
        '
        'ComboBox_Activités
        '
        Me.ComboBox_Activités.Items.AddRange(New Object() {"Dépense - Achat de timbres", "Dépense - Matériel", "Dépense - Abonnement", "Revenu - Vente de timbres", "Revenu - Échange"})
        Me.ComboBox_Activités.Location = New System.Drawing.Point(364, 418)
        Me.ComboBox_Activités.Name = "ComboBox_Activités"
        Me.ComboBox_Activités.Size = New System.Drawing.Size(330, 21)
        Me.ComboBox_Activités.TabIndex = 4
        '
        'Label64
        '
        Me.Label64.Location = New System.Drawing.Point(270, 449)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(90, 16)
        Me.Label64.TabIndex = 5
        Me.Label64.Text = "Produit"
        '
        'ComboBox_Produits
        '
        Me.ComboBox_Produits.Location = New System.Drawing.Point(364, 446)
        Me.ComboBox_Produits.Name = "ComboBox_Produits"
        Me.ComboBox_Produits.Size = New System.Drawing.Size(330, 21)
        Me.ComboBox_Produits.TabIndex = 6
        '
        'Label65
        '
        Me.Label65.Location = New System.Drawing.Point(270, 477)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(90, 16)
        Me.Label65.TabIndex = 7
        Me.Label65.Text = "Prix"
        '
        'TextBox_Prix
        '
        Me.TextBox_Prix.Location = New System.Drawing.Point(364, 474)
        Me.TextBox_Prix.Name = "TextBox_Prix"
        Me.TextBox_Prix.Size = New System.Drawing.Size(120, 20)
        Me.TextBox_Prix.TabIndex = 8
        '
        'Label66
        '
        Me.Label66.Location = New System.Drawing.Point(270, 505)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(90, 16)
        Me.Label66.TabIndex = 9
        Me.Label66.Text = "Cote"
        '
        'TextBox_CoteActivité
        '
        Me.TextBox_CoteActivité.Location = New System.Drawing.Point(364, 502)
        Me.TextBox_CoteActivité.Name = "TextBox_CoteActivité"
        Me.TextBox_CoteActivité.Size = New System.Drawing.Size(120, 20)
        Me.TextBox_CoteActivité.TabIndex = 10
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(270, 533)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(90, 16)
        Me.Label15.TabIndex = 11
        Me.Label15.Text = "Observations"
        '
        'Label_Car_Activités
        '
        Me.Label_Car_Activités.Location = New System.Drawing.Point(594, 533)
        Me.Label_Car_Activités.Name = "Label_Car_Activités"
        Me.Label_Car_Activités.Size = New System.Drawing.Size(100, 16)
        Me.Label_Car_Activités.TabIndex = 12
        Me.Label_Car_Activités.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBox_ObsActivité
        '
        Me.TextBox_ObsActivité.Location = New System.Drawing.Point(270, 552)
        Me.TextBox_ObsActivité.Name = "TextBox_ObsActivité"
        Me.TextBox_ObsActivité.Size = New System.Drawing.Size(424, 80)
        Me.TextBox_ObsActivité.TabIndex = 13
        Me.TextBox_ObsActivité.Multiline = True
        '
        'Bouton_AjoutActivité
        '
        Me.Bouton_AjoutActivité.Location = New System.Drawing.Point(720, 418)
        Me.Bouton_AjoutActivité.Name = "Bouton_AjoutActivité"
        Me.Bouton_AjoutActivité.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_AjoutActivité.TabIndex = 14
        Me.Bouton_AjoutActivité.Text = "Ajouter"
        Me.Bouton_AjoutActivité.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_AjoutActivité, "Ajouter l'activité saisie." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_ModActivité
        '
        Me.Bouton_ModActivité.Location = New System.Drawing.Point(720, 450)
        Me.Bouton_ModActivité.Name = "Bouton_ModActivité"
        Me.Bouton_ModActivité.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_ModActivité.TabIndex = 15
        Me.Bouton_ModActivité.Text = "Modifier"
        Me.Bouton_ModActivité.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_ModActivité, "Modifier l'activité sélectionnée." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_SupprActivité
        '
        Me.Bouton_SupprActivité.Location = New System.Drawing.Point(720, 482)
        Me.Bouton_SupprActivité.Name = "Bouton_SupprActivité"
        Me.Bouton_SupprActivité.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_SupprActivité.TabIndex = 16
        Me.Bouton_SupprActivité.Text = "Supprimer"
        Me.Bouton_SupprActivité.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_SupprActivité, "Supprimer l'activité sélectionnée." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_ToutVoir
        '
        Me.Bouton_ToutVoir.Location = New System.Drawing.Point(850, 418)
        Me.Bouton_ToutVoir.Name = "Bouton_ToutVoir"
        Me.Bouton_ToutVoir.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_ToutVoir.TabIndex = 17
        Me.Bouton_ToutVoir.Text = "Tout voir"
        Me.Bouton_ToutVoir.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_ToutVoir, "Afficher toutes les activités." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Revenus
        '
        Me.Bouton_Revenus.Location = New System.Drawing.Point(850, 450)
        Me.Bouton_Revenus.Name = "Bouton_Revenus"
        Me.Bouton_Revenus.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Revenus.TabIndex = 18
        Me.Bouton_Revenus.Text = "Revenus"
        Me.Bouton_Revenus.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Revenus, "Afficher les revenus." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Dépenses
        '
        Me.Bouton_Dépenses.Location = New System.Drawing.Point(850, 482)
        Me.Bouton_Dépenses.Name = "Bouton_Dépenses"
        Me.Bouton_Dépenses.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Dépenses.TabIndex = 19
        Me.Bouton_Dépenses.Text = "Dépenses"
        Me.Bouton_Dépenses.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Dépenses, "Afficher les dépenses." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_ImpBudget
        '
        Me.Bouton_ImpBudget.Location = New System.Drawing.Point(980, 418)
        Me.Bouton_ImpBudget.Name = "Bouton_ImpBudget"
        Me.Bouton_ImpBudget.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_ImpBudget.TabIndex = 20
        Me.Bouton_ImpBudget.Text = "Imprimer"
        Me.Bouton_ImpBudget.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_ImpBudget, "Imprimer la liste des activités." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_ExportActivités
        '
        Me.Bouton_ExportActivités.Location = New System.Drawing.Point(980, 450)
        Me.Bouton_ExportActivités.Name = "Bouton_ExportActivités"
        Me.Bouton_ExportActivités.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_ExportActivités.TabIndex = 21
        Me.Bouton_ExportActivités.Text = "Exporter"
        Me.Bouton_ExportActivités.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_ExportActivités, "Exporter les activités dans une base .mdb." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(720, 520)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(250, 16)
        Me.Label56.TabIndex = 22
        Me.Label56.Text = "Rechercher une activité"
        '
        'TextBox_SaisieRechActiv
        '
        Me.TextBox_SaisieRechActiv.Location = New System.Drawing.Point(720, 540)
        Me.TextBox_SaisieRechActiv.Name = "TextBox_SaisieRechActiv"
        Me.TextBox_SaisieRechActiv.Size = New System.Drawing.Size(250, 20)
        Me.TextBox_SaisieRechActiv.TabIndex = 23
        '
        'Bouton_RechActiv
        '
        Me.Bouton_RechActiv.Location = New System.Drawing.Point(980, 536)
        Me.Bouton_RechActiv.Name = "Bouton_RechActiv"
        Me.Bouton_RechActiv.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_RechActiv.TabIndex = 24
        Me.Bouton_RechActiv.Text = "Rechercher"
        Me.Bouton_RechActiv.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_RechActiv, "Rechercher le texte saisi dans les activités." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(720, 572)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(250, 16)
        Me.Label57.TabIndex = 25
        Me.Label57.Text = "Bilan"
        '
        'TextBox_Aide_Activités
        '
        Me.TextBox_Aide_Activités.Location = New System.Drawing.Point(720, 590)
        Me.TextBox_Aide_Activités.Name = "TextBox_Aide_Activités"
        Me.TextBox_Aide_Activités.Size = New System.Drawing.Size(526, 140)
        Me.TextBox_Aide_Activités.TabIndex = 26
        Me.TextBox_Aide_Activités.Multiline = True
        Me.TextBox_Aide_Activités.ReadOnly = True
        Me.TextBox_Aide_Activités.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'Panel_Options
        '
        Me.Panel_Options.Controls.Add(Me.Label6)
        Me.Panel_Options.Controls.Add(Me.GroupBox4)
        Me.Panel_Options.Controls.Add(Me.GroupBox11)
        Me.Panel_Options.Controls.Add(Me.GroupBox12)
        Me.Panel_Options.Location = New System.Drawing.Point(540, 26)
        Me.Panel_Options.Name = "Panel_Options"
        Me.Panel_Options.Size = New System.Drawing.Size(296, 600)
        Me.Panel_Options.TabIndex = 0
        Me.Panel_Options.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel_Options.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Options.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(6, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(280, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Options d'affichage de l'album"
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cbNumerotation)
        Me.GroupBox4.Controls.Add(Me.cbEncadrement)
        Me.GroupBox4.Controls.Add(Me.cbFondNoir)
        Me.GroupBox4.Controls.Add(Me.cbPhotos)
        Me.GroupBox4.Controls.Add(Me.cbTextes)
        Me.GroupBox4.Controls.Add(Me.cbGrille)
        Me.GroupBox4.Controls.Add(Me.cbZoom)
        Me.GroupBox4.Controls.Add(Me.cbSouris)
        Me.GroupBox4.Controls.Add(Me.cbEnCollection)
        Me.GroupBox4.Controls.Add(Me.cbEnNoirEtBlanc)
        Me.GroupBox4.Controls.Add(Me.cB_Valeur_Couleur)
        Me.GroupBox4.Controls.Add(Me.PictureAlignHautBas)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 24)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(282, 190)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.Text = "Affichage"
        '
        'cbNumerotation
        '
        Me.cbNumerotation.Location = New System.Drawing.Point(8, 20)
        Me.cbNumerotation.Name = "cbNumerotation"
        Me.cbNumerotation.Size = New System.Drawing.Size(130, 20)
        Me.cbNumerotation.TabIndex = 0
        Me.cbNumerotation.Text = "Numérotation"
        Me.cbNumerotation.UseVisualStyleBackColor = True
        '
        'cbEncadrement
        '
        Me.cbEncadrement.Location = New System.Drawing.Point(144, 20)
        Me.cbEncadrement.Name = "cbEncadrement"
        Me.cbEncadrement.Size = New System.Drawing.Size(130, 20)
        Me.cbEncadrement.TabIndex = 1
        Me.cbEncadrement.Text = "Encadrement"
        Me.cbEncadrement.UseVisualStyleBackColor = True
        '
        'cbFondNoir
        '
        Me.cbFondNoir.Location = New System.Drawing.Point(8, 46)
        Me.cbFondNoir.Name = "cbFondNoir"
        Me.cbFondNoir.Size = New System.Drawing.Size(130, 20)
        Me.cbFondNoir.TabIndex = 2
        Me.cbFondNoir.Text = "Fond noir"
        Me.cbFondNoir.UseVisualStyleBackColor = True
        '
        'cbPhotos
        '
        Me.cbPhotos.Location = New System.Drawing.Point(144, 46)
        Me.cbPhotos.Name = "cbPhotos"
        Me.cbPhotos.Size = New System.Drawing.Size(130, 20)
        Me.cbPhotos.TabIndex = 3
        Me.cbPhotos.Text = "Photos"
        Me.cbPhotos.UseVisualStyleBackColor = True
        '
        'cbTextes
        '
        Me.cbTextes.Location = New System.Drawing.Point(8, 72)
        Me.cbTextes.Name = "cbTextes"
        Me.cbTextes.Size = New System.Drawing.Size(130, 20)
        Me.cbTextes.TabIndex = 4
        Me.cbTextes.Text = "Textes"
        Me.cbTextes.UseVisualStyleBackColor = True
        '
        'cbGrille
        '
        Me.cbGrille.Location = New System.Drawing.Point(144, 72)
        Me.cbGrille.Name = "cbGrille"
        Me.cbGrille.Size = New System.Drawing.Size(130, 20)
        Me.cbGrille.TabIndex = 5
        Me.cbGrille.Text = "Grille"
        Me.cbGrille.UseVisualStyleBackColor = True
        '
        'cbZoom
        '
        Me.cbZoom.Location = New System.Drawing.Point(8, 98)
        Me.cbZoom.Name = "cbZoom"
        Me.cbZoom.Size = New System.Drawing.Size(130, 20)
        Me.cbZoom.TabIndex = 6
        Me.cbZoom.Text = "Zoom"
        Me.cbZoom.UseVisualStyleBackColor = True
        '
        'cbSouris
        '
        Me.cbSouris.Location = New System.Drawing.Point(144, 98)
        Me.cbSouris.Name = "cbSouris"
        Me.cbSouris.Size = New System.Drawing.Size(130, 20)
        Me.cbSouris.TabIndex = 7
        Me.cbSouris.Text = "Survol de la souris"
        Me.cbSouris.UseVisualStyleBackColor = True
        '
        'cbEnCollection
        '
        Me.cbEnCollection.Location = New System.Drawing.Point(8, 124)
        Me.cbEnCollection.Name = "cbEnCollection"
        Me.cbEnCollection.Size = New System.Drawing.Size(130, 20)
        Me.cbEnCollection.TabIndex = 8
        Me.cbEnCollection.Text = "En collection"
        Me.cbEnCollection.UseVisualStyleBackColor = True
        '
        'cbEnNoirEtBlanc
        '
        Me.cbEnNoirEtBlanc.Location = New System.Drawing.Point(144, 124)
        Me.cbEnNoirEtBlanc.Name = "cbEnNoirEtBlanc"
        Me.cbEnNoirEtBlanc.Size = New System.Drawing.Size(130, 20)
        Me.cbEnNoirEtBlanc.TabIndex = 9
        Me.cbEnNoirEtBlanc.Text = "Noir et blanc"
        Me.cbEnNoirEtBlanc.UseVisualStyleBackColor = True
        '
        'cB_Valeur_Couleur
        '
        Me.cB_Valeur_Couleur.Location = New System.Drawing.Point(8, 152)
        Me.cB_Valeur_Couleur.Name = "cB_Valeur_Couleur"
        Me.cB_Valeur_Couleur.Size = New System.Drawing.Size(130, 20)
        Me.cB_Valeur_Couleur.TabIndex = 10
        Me.cB_Valeur_Couleur.Text = "Valeur / couleur"
        Me.cB_Valeur_Couleur.UseVisualStyleBackColor = True
        '
        'PictureAlignHautBas
        '
        Me.PictureAlignHautBas.Location = New System.Drawing.Point(144, 150)
        Me.PictureAlignHautBas.Name = "PictureAlignHautBas"
        Me.PictureAlignHautBas.Size = New System.Drawing.Size(24, 24)
        Me.PictureAlignHautBas.TabIndex = 11
        Me.PictureAlignHautBas.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureAlignHautBas.Image = Global.Collector.My.Resources.Resources.ALIGNHAU
        Me.PictureAlignHautBas.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.cbCadre)
        Me.GroupBox11.Controls.Add(Me.cbCadreExt)
        Me.GroupBox11.Controls.Add(Me.ComboBox_Cadre)
        Me.GroupBox11.Controls.Add(Me.cbTitre)
        Me.GroupBox11.Controls.Add(Me.cbPage)
        Me.GroupBox11.Controls.Add(Me.cbPerforations)
        Me.GroupBox11.Controls.Add(Me.Picture_Moins)
        Me.GroupBox11.Controls.Add(Me.Picture_Plus)
        Me.GroupBox11.Controls.Add(Me.cbPhiligrane)
        Me.GroupBox11.Controls.Add(Me.Bouton_Choix_Philigrane)
        Me.GroupBox11.Location = New System.Drawing.Point(6, 220)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(282, 190)
        Me.GroupBox11.TabIndex = 2
        Me.GroupBox11.Text = "Cadres et titres"
        '
        'cbCadre
        '
        Me.cbCadre.Location = New System.Drawing.Point(8, 20)
        Me.cbCadre.Name = "cbCadre"
        Me.cbCadre.Size = New System.Drawing.Size(130, 20)
        Me.cbCadre.TabIndex = 0
        Me.cbCadre.Text = "Cadre des timbres"
        Me.cbCadre.UseVisualStyleBackColor = True
        '
        'cbCadreExt
        '
        Me.cbCadreExt.Location = New System.Drawing.Point(8, 46)
        Me.cbCadreExt.Name = "cbCadreExt"
        Me.cbCadreExt.Size = New System.Drawing.Size(130, 20)
        Me.cbCadreExt.TabIndex = 1
        Me.cbCadreExt.Text = "Cadre extérieur"
        Me.cbCadreExt.UseVisualStyleBackColor = True
        '
        'ComboBox_Cadre
        '
        Me.ComboBox_Cadre.Items.AddRange(New Object() {"150x210", "155x230", "160x240", "170x250", "180x260", "182x259", "190x270", "194x251", "200x280", "205x260", "Aucun"})
        Me.ComboBox_Cadre.Location = New System.Drawing.Point(144, 45)
        Me.ComboBox_Cadre.Name = "ComboBox_Cadre"
        Me.ComboBox_Cadre.Size = New System.Drawing.Size(120, 21)
        Me.ComboBox_Cadre.TabIndex = 2
        '
        'cbTitre
        '
        Me.cbTitre.Location = New System.Drawing.Point(8, 72)
        Me.cbTitre.Name = "cbTitre"
        Me.cbTitre.Size = New System.Drawing.Size(130, 20)
        Me.cbTitre.TabIndex = 3
        Me.cbTitre.Text = "Titre"
        Me.cbTitre.UseVisualStyleBackColor = True
        '
        'cbPage
        '
        Me.cbPage.Location = New System.Drawing.Point(144, 72)
        Me.cbPage.Name = "cbPage"
        Me.cbPage.Size = New System.Drawing.Size(130, 20)
        Me.cbPage.TabIndex = 4
        Me.cbPage.Text = "N° de page"
        Me.cbPage.UseVisualStyleBackColor = True
        '
        'cbPerforations
        '
        Me.cbPerforations.Location = New System.Drawing.Point(8, 98)
        Me.cbPerforations.Name = "cbPerforations"
        Me.cbPerforations.Size = New System.Drawing.Size(130, 20)
        Me.cbPerforations.TabIndex = 5
        Me.cbPerforations.Text = "Perforations"
        Me.cbPerforations.UseVisualStyleBackColor = True
        '
        'Picture_Moins
        '
        Me.Picture_Moins.Location = New System.Drawing.Point(144, 96)
        Me.Picture_Moins.Name = "Picture_Moins"
        Me.Picture_Moins.Size = New System.Drawing.Size(24, 24)
        Me.Picture_Moins.TabIndex = 6
        Me.Picture_Moins.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Picture_Moins.Image = Global.Collector.My.Resources.Resources.ic_minus_black
        Me.Picture_Moins.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Picture_Plus
        '
        Me.Picture_Plus.Location = New System.Drawing.Point(172, 96)
        Me.Picture_Plus.Name = "Picture_Plus"
        Me.Picture_Plus.Size = New System.Drawing.Size(24, 24)
        Me.Picture_Plus.TabIndex = 7
        Me.Picture_Plus.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Picture_Plus.Image = Global.Collector.My.Resources.Resources.ic_plus_black
        Me.Picture_Plus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'cbPhiligrane
        '
        Me.cbPhiligrane.Location = New System.Drawing.Point(8, 126)
        Me.cbPhiligrane.Name = "cbPhiligrane"
        Me.cbPhiligrane.Size = New System.Drawing.Size(130, 20)
        Me.cbPhiligrane.TabIndex = 8
        Me.cbPhiligrane.Text = "Filigrane"
        Me.cbPhiligrane.UseVisualStyleBackColor = True
        '
        'Bouton_Choix_Philigrane
        '
        Me.Bouton_Choix_Philigrane.Location = New System.Drawing.Point(144, 123)
        Me.Bouton_Choix_Philigrane.Name = "Bouton_Choix_Philigrane"
        Me.Bouton_Choix_Philigrane.Size = New System.Drawing.Size(120, 26)
        Me.Bouton_Choix_Philigrane.TabIndex = 9
        Me.Bouton_Choix_Philigrane.Text = "Choisir ..."
        Me.Bouton_Choix_Philigrane.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.TrackBar1)
        Me.GroupBox12.Controls.Add(Me.Label60)
        Me.GroupBox12.Controls.Add(Me.Label14)
        Me.GroupBox12.Controls.Add(Me.Label61)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 416)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(282, 100)
        Me.GroupBox12.TabIndex = 3
        Me.GroupBox12.Text = "Zoom des pages"
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(8, 20)
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(266, 45)
        Me.TrackBar1.TabIndex = 0
        Me.TrackBar1.Maximum = 56
        Me.TrackBar1.Minimum = 20
        Me.TrackBar1.TickFrequency = 4
        Me.TrackBar1.Value = 38
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(8, 70)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(60, 16)
        Me.Label60.TabIndex = 1
        Me.Label60.Text = "Min"
        Me.Label60.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(110, 70)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 16)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Moyen"
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'Label61
        '
        Me.Label61.Location = New System.Drawing.Point(220, 70)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(50, 16)
        Me.Label61.TabIndex = 3
        Me.Label61.Text = "Max"
        Me.Label61.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'TabControl_Albums
        '
        Me.TabControl_Albums.Controls.Add(Me.TabPageAlbumVirtuel)
        Me.TabControl_Albums.Controls.Add(Me.TabPagePhotos)
        Me.TabControl_Albums.Controls.Add(Me.TabPage_Timbre)
        Me.TabControl_Albums.Controls.Add(Me.TabPage_Afficher)
        Me.TabControl_Albums.Location = New System.Drawing.Point(4, 4)
        Me.TabControl_Albums.Name = "TabControl_Albums"
        Me.TabControl_Albums.Size = New System.Drawing.Size(836, 705)
        Me.TabControl_Albums.TabIndex = 1
        '
        'TabPageAlbumVirtuel
        '
        Me.TabPageAlbumVirtuel.Controls.Add(Me.Panel1)
        Me.TabPageAlbumVirtuel.Location = New System.Drawing.Point(4, 22)
        Me.TabPageAlbumVirtuel.Name = "TabPageAlbumVirtuel"
        Me.TabPageAlbumVirtuel.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAlbumVirtuel.Size = New System.Drawing.Size(828, 679)
        Me.TabPageAlbumVirtuel.TabIndex = 0
        Me.TabPageAlbumVirtuel.Text = "Album virtuel"
        Me.TabPageAlbumVirtuel.UseVisualStyleBackColor = True
        '
        'TabPagePhotos
        '
        Me.TabPagePhotos.Controls.Add(Me.Panel_Année_Album)
        Me.TabPagePhotos.Location = New System.Drawing.Point(4, 22)
        Me.TabPagePhotos.Name = "TabPagePhotos"
        Me.TabPagePhotos.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePhotos.Size = New System.Drawing.Size(828, 679)
        Me.TabPagePhotos.TabIndex = 1
        Me.TabPagePhotos.Text = "Photos de l'année"
        Me.TabPagePhotos.UseVisualStyleBackColor = True
        '
        'TabPage_Timbre
        '
        Me.TabPage_Timbre.Controls.Add(Me.WebBrowser_Timbre)
        Me.TabPage_Timbre.Controls.Add(Me.TextBox11)
        Me.TabPage_Timbre.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Timbre.Name = "TabPage_Timbre"
        Me.TabPage_Timbre.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Timbre.Size = New System.Drawing.Size(828, 679)
        Me.TabPage_Timbre.TabIndex = 2
        Me.TabPage_Timbre.Text = "Timbres"
        Me.TabPage_Timbre.UseVisualStyleBackColor = True
        '
        'TabPage_Afficher
        '
        Me.TabPage_Afficher.Controls.Add(Me.WebBrowser_Aperçu)
        Me.TabPage_Afficher.Controls.Add(Me.TextBox3)
        Me.TabPage_Afficher.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Afficher.Name = "TabPage_Afficher"
        Me.TabPage_Afficher.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Afficher.Size = New System.Drawing.Size(828, 679)
        Me.TabPage_Afficher.TabIndex = 3
        Me.TabPage_Afficher.Text = "Aperçu"
        Me.TabPage_Afficher.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.WebBrowser_Pages)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(828, 679)
        Me.Panel1.TabIndex = 0
        '
        'WebBrowser_Pages
        '
        Me.WebBrowser_Pages.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser_Pages.Name = "WebBrowser_Pages"
        Me.WebBrowser_Pages.Size = New System.Drawing.Size(828, 679)
        Me.WebBrowser_Pages.TabIndex = 0
        Me.WebBrowser_Pages.MinimumSize = New System.Drawing.Size(20, 20)
        '
        'Panel_Année_Album
        '
        Me.Panel_Année_Album.Controls.Add(Me.WebBrowser_Photos)
        Me.Panel_Année_Album.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Année_Album.Name = "Panel_Année_Album"
        Me.Panel_Année_Album.Size = New System.Drawing.Size(828, 679)
        Me.Panel_Année_Album.TabIndex = 0
        '
        'WebBrowser_Photos
        '
        Me.WebBrowser_Photos.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser_Photos.Name = "WebBrowser_Photos"
        Me.WebBrowser_Photos.Size = New System.Drawing.Size(828, 679)
        Me.WebBrowser_Photos.TabIndex = 0
        Me.WebBrowser_Photos.MinimumSize = New System.Drawing.Size(20, 20)
        '
        'WebBrowser_Timbre
        '
        Me.WebBrowser_Timbre.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser_Timbre.Name = "WebBrowser_Timbre"
        Me.WebBrowser_Timbre.Size = New System.Drawing.Size(828, 679)
        Me.WebBrowser_Timbre.TabIndex = 0
        Me.WebBrowser_Timbre.MinimumSize = New System.Drawing.Size(20, 20)
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(0, 0)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(20, 20)
        Me.TextBox11.TabIndex = 1
        Me.TextBox11.Visible = False
        '
        'WebBrowser_Aperçu
        '
        Me.WebBrowser_Aperçu.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser_Aperçu.Name = "WebBrowser_Aperçu"
        Me.WebBrowser_Aperçu.Size = New System.Drawing.Size(828, 679)
        Me.WebBrowser_Aperçu.TabIndex = 0
        Me.WebBrowser_Aperçu.MinimumSize = New System.Drawing.Size(20, 20)
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(0, 0)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(20, 20)
        Me.TextBox3.TabIndex = 1
        Me.TextBox3.Visible = False
        '
        'Panel_Sélections
        '
        Me.Panel_Sélections.Controls.Add(Me.Label59)
        Me.Panel_Sélections.Controls.Add(Me.ListBox_PaysAlbum)
        Me.Panel_Sélections.Controls.Add(Me.Label62)
        Me.Panel_Sélections.Controls.Add(Me.ListBox_AnnéesAlbum)
        Me.Panel_Sélections.Controls.Add(Me.Label_Afficher_Albums)
        Me.Panel_Sélections.Controls.Add(Me.Label58)
        Me.Panel_Sélections.Controls.Add(Me.TextBox_NbPages)
        Me.Panel_Sélections.Controls.Add(Me.ListBox_PagesAlbum)
        Me.Panel_Sélections.Controls.Add(Me.Label_Page)
        Me.Panel_Sélections.Controls.Add(Me.Label_Page_Multiple)
        Me.Panel_Sélections.Controls.Add(Me.Bouton_Texte)
        Me.Panel_Sélections.Controls.Add(Me.Bouton_Préface)
        Me.Panel_Sélections.Controls.Add(Me.Bouton_ImpPage)
        Me.Panel_Sélections.Controls.Add(Me.Bouton_Feuilleter)
        Me.Panel_Sélections.Controls.Add(Me.Label8)
        Me.Panel_Sélections.Controls.Add(Me.Label67)
        Me.Panel_Sélections.Controls.Add(Me.TrackBar_Durée)
        Me.Panel_Sélections.Controls.Add(Me.Label68)
        Me.Panel_Sélections.Location = New System.Drawing.Point(844, 22)
        Me.Panel_Sélections.Name = "Panel_Sélections"
        Me.Panel_Sélections.Size = New System.Drawing.Size(291, 690)
        Me.Panel_Sélections.TabIndex = 2
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(4, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(283, 16)
        Me.Label59.TabIndex = 0
        Me.Label59.Text = "Pays et thématiques"
        '
        'ListBox_PaysAlbum
        '
        Me.ListBox_PaysAlbum.Location = New System.Drawing.Point(4, 18)
        Me.ListBox_PaysAlbum.Name = "ListBox_PaysAlbum"
        Me.ListBox_PaysAlbum.Size = New System.Drawing.Size(283, 150)
        Me.ListBox_PaysAlbum.TabIndex = 1
        Me.ListBox_PaysAlbum.IntegralHeight = False
        '
        'Label62
        '
        Me.Label62.Location = New System.Drawing.Point(4, 172)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(283, 16)
        Me.Label62.TabIndex = 2
        Me.Label62.Text = "Années"
        '
        'ListBox_AnnéesAlbum
        '
        Me.ListBox_AnnéesAlbum.Location = New System.Drawing.Point(4, 190)
        Me.ListBox_AnnéesAlbum.Name = "ListBox_AnnéesAlbum"
        Me.ListBox_AnnéesAlbum.Size = New System.Drawing.Size(283, 120)
        Me.ListBox_AnnéesAlbum.TabIndex = 3
        Me.ListBox_AnnéesAlbum.IntegralHeight = False
        '
        'Label_Afficher_Albums
        '
        Me.Label_Afficher_Albums.Location = New System.Drawing.Point(4, 312)
        Me.Label_Afficher_Albums.Name = "Label_Afficher_Albums"
        Me.Label_Afficher_Albums.Size = New System.Drawing.Size(283, 16)
        Me.Label_Afficher_Albums.TabIndex = 4
        Me.Label_Afficher_Albums.Text = "Choisissez une année pour l'afficher"
        Me.Label_Afficher_Albums.Visible = False
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(4, 332)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(200, 16)
        Me.Label58.TabIndex = 5
        Me.Label58.Text = "Pages"
        '
        'TextBox_NbPages
        '
        Me.TextBox_NbPages.Location = New System.Drawing.Point(237, 330)
        Me.TextBox_NbPages.Name = "TextBox_NbPages"
        Me.TextBox_NbPages.Size = New System.Drawing.Size(50, 20)
        Me.TextBox_NbPages.TabIndex = 6
        Me.TextBox_NbPages.ReadOnly = True
        '
        'ListBox_PagesAlbum
        '
        Me.ListBox_PagesAlbum.Location = New System.Drawing.Point(4, 352)
        Me.ListBox_PagesAlbum.Name = "ListBox_PagesAlbum"
        Me.ListBox_PagesAlbum.Size = New System.Drawing.Size(283, 160)
        Me.ListBox_PagesAlbum.TabIndex = 7
        Me.ListBox_PagesAlbum.IntegralHeight = False
        Me.ListBox_PagesAlbum.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'Label_Page
        '
        Me.Label_Page.Location = New System.Drawing.Point(4, 514)
        Me.Label_Page.Name = "Label_Page"
        Me.Label_Page.Size = New System.Drawing.Size(283, 16)
        Me.Label_Page.TabIndex = 8
        '
        'Label_Page_Multiple
        '
        Me.Label_Page_Multiple.Location = New System.Drawing.Point(4, 532)
        Me.Label_Page_Multiple.Name = "Label_Page_Multiple"
        Me.Label_Page_Multiple.Size = New System.Drawing.Size(283, 30)
        Me.Label_Page_Multiple.TabIndex = 9
        '
        'Bouton_Texte
        '
        Me.Bouton_Texte.Location = New System.Drawing.Point(4, 566)
        Me.Bouton_Texte.Name = "Bouton_Texte"
        Me.Bouton_Texte.Size = New System.Drawing.Size(140, 26)
        Me.Bouton_Texte.TabIndex = 10
        Me.Bouton_Texte.Text = "Textes de la page"
        Me.Bouton_Texte.UseVisualStyleBackColor = True
        '
        'Bouton_Préface
        '
        Me.Bouton_Préface.Location = New System.Drawing.Point(147, 566)
        Me.Bouton_Préface.Name = "Bouton_Préface"
        Me.Bouton_Préface.Size = New System.Drawing.Size(140, 26)
        Me.Bouton_Préface.TabIndex = 11
        Me.Bouton_Préface.Text = "Préface"
        Me.Bouton_Préface.UseVisualStyleBackColor = True
        '
        'Bouton_ImpPage
        '
        Me.Bouton_ImpPage.Location = New System.Drawing.Point(4, 596)
        Me.Bouton_ImpPage.Name = "Bouton_ImpPage"
        Me.Bouton_ImpPage.Size = New System.Drawing.Size(140, 26)
        Me.Bouton_ImpPage.TabIndex = 12
        Me.Bouton_ImpPage.Text = "Imprimer"
        Me.Bouton_ImpPage.UseVisualStyleBackColor = True
        '
        'Bouton_Feuilleter
        '
        Me.Bouton_Feuilleter.Location = New System.Drawing.Point(147, 596)
        Me.Bouton_Feuilleter.Name = "Bouton_Feuilleter"
        Me.Bouton_Feuilleter.Size = New System.Drawing.Size(140, 26)
        Me.Bouton_Feuilleter.TabIndex = 13
        Me.Bouton_Feuilleter.Text = "Feuilleter"
        Me.Bouton_Feuilleter.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(4, 626)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(283, 16)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Durée du diaporama"
        '
        'Label67
        '
        Me.Label67.Location = New System.Drawing.Point(4, 650)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(40, 16)
        Me.Label67.TabIndex = 15
        Me.Label67.Text = "Rapide"
        Me.Label67.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'TrackBar_Durée
        '
        Me.TrackBar_Durée.Location = New System.Drawing.Point(46, 644)
        Me.TrackBar_Durée.Name = "TrackBar_Durée"
        Me.TrackBar_Durée.Size = New System.Drawing.Size(190, 45)
        Me.TrackBar_Durée.TabIndex = 16
        Me.TrackBar_Durée.Maximum = 20
        Me.TrackBar_Durée.Minimum = 4
        Me.TrackBar_Durée.TickFrequency = 2
        Me.TrackBar_Durée.Value = 6
        '
        'Label68
        '
        Me.Label68.Location = New System.Drawing.Point(240, 650)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(40, 16)
        Me.Label68.TabIndex = 17
        Me.Label68.Text = "Lent"
        Me.Label68.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'Bouton_Retouche
        '
        Me.Bouton_Retouche.Location = New System.Drawing.Point(844, 0)
        Me.Bouton_Retouche.Name = "Bouton_Retouche"
        Me.Bouton_Retouche.Size = New System.Drawing.Size(22, 22)
        Me.Bouton_Retouche.TabIndex = 3
        Me.Bouton_Retouche.BackgroundImage = Global.Collector.My.Resources.Resources.ic_13
        Me.Bouton_Retouche.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Bouton_Retouche.UseVisualStyleBackColor = True
        '
        'Bouton_Info_Timbres
        '
        Me.Bouton_Info_Timbres.Location = New System.Drawing.Point(6, 6)
        Me.Bouton_Info_Timbres.Name = "Bouton_Info_Timbres"
        Me.Bouton_Info_Timbres.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Info_Timbres.TabIndex = 0
        Me.Bouton_Info_Timbres.Text = "Infos timbres"
        Me.Bouton_Info_Timbres.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Info_Timbres, "Informations générales sur les timbres." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Notes_Perso
        '
        Me.Bouton_Notes_Perso.Location = New System.Drawing.Point(130, 6)
        Me.Bouton_Notes_Perso.Name = "Bouton_Notes_Perso"
        Me.Bouton_Notes_Perso.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Notes_Perso.TabIndex = 1
        Me.Bouton_Notes_Perso.Text = "Notes personnelles"
        Me.Bouton_Notes_Perso.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Notes_Perso, "Afficher vos notes personnelles." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Enregistrer
        '
        Me.Bouton_Enregistrer.Location = New System.Drawing.Point(254, 6)
        Me.Bouton_Enregistrer.Name = "Bouton_Enregistrer"
        Me.Bouton_Enregistrer.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Enregistrer.TabIndex = 2
        Me.Bouton_Enregistrer.Text = "Enregistrer"
        Me.Bouton_Enregistrer.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Enregistrer, "Enregistrer vos notes personnelles." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Effacer
        '
        Me.Bouton_Effacer.Location = New System.Drawing.Point(378, 6)
        Me.Bouton_Effacer.Name = "Bouton_Effacer"
        Me.Bouton_Effacer.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_Effacer.TabIndex = 3
        Me.Bouton_Effacer.Text = "Effacer"
        Me.Bouton_Effacer.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Effacer, "Effacer vos notes personnelles." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_LOGI_Collector
        '
        Me.Bouton_LOGI_Collector.Location = New System.Drawing.Point(502, 6)
        Me.Bouton_LOGI_Collector.Name = "Bouton_LOGI_Collector"
        Me.Bouton_LOGI_Collector.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_LOGI_Collector.TabIndex = 4
        Me.Bouton_LOGI_Collector.Text = "PHILA-Collector"
        Me.Bouton_LOGI_Collector.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_LOGI_Collector, "Ouvrir le site Internet de PHILA-Collector." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_MC_Timbres
        '
        Me.Bouton_MC_Timbres.Location = New System.Drawing.Point(626, 6)
        Me.Bouton_MC_Timbres.Name = "Bouton_MC_Timbres"
        Me.Bouton_MC_Timbres.Size = New System.Drawing.Size(120, 28)
        Me.Bouton_MC_Timbres.TabIndex = 5
        Me.Bouton_MC_Timbres.Text = "MC Timbres"
        Me.Bouton_MC_Timbres.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_MC_Timbres, "Ouvrir le site de l'application MC Timbres." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.PictureBox28)
        Me.GroupBox5.Location = New System.Drawing.Point(880, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(180, 40)
        Me.GroupBox5.TabIndex = 7
        '
        'PictureBox28
        '
        Me.PictureBox28.Location = New System.Drawing.Point(6, 10)
        Me.PictureBox28.Name = "PictureBox28"
        Me.PictureBox28.Size = New System.Drawing.Size(168, 26)
        Me.PictureBox28.TabIndex = 0
        Me.PictureBox28.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.PictureBox29)
        Me.GroupBox10.Location = New System.Drawing.Point(1066, 0)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(180, 40)
        Me.GroupBox10.TabIndex = 8
        '
        'PictureBox29
        '
        Me.PictureBox29.Location = New System.Drawing.Point(6, 10)
        Me.PictureBox29.Name = "PictureBox29"
        Me.PictureBox29.Size = New System.Drawing.Size(168, 26)
        Me.PictureBox29.TabIndex = 0
        Me.PictureBox29.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Label_Aides_Internet
        '
        Me.Label_Aides_Internet.Location = New System.Drawing.Point(6, 42)
        Me.Label_Aides_Internet.Name = "Label_Aides_Internet"
        Me.Label_Aides_Internet.Size = New System.Drawing.Size(1244, 34)
        Me.Label_Aides_Internet.TabIndex = 9
        '
        'RichTextBox
        '
        Me.RichTextBox.Location = New System.Drawing.Point(6, 80)
        Me.RichTextBox.Name = "RichTextBox"
        Me.RichTextBox.Size = New System.Drawing.Size(1244, 650)
        Me.RichTextBox.TabIndex = 10
        '
        'WebCDCollector
        '
        Me.WebCDCollector.Location = New System.Drawing.Point(6, 80)
        Me.WebCDCollector.Name = "WebCDCollector"
        Me.WebCDCollector.Size = New System.Drawing.Size(1244, 650)
        Me.WebCDCollector.TabIndex = 11
        Me.WebCDCollector.MinimumSize = New System.Drawing.Size(20, 20)
        '
        'bSelectImage
        '
        Me.bSelectImage.Location = New System.Drawing.Point(6, 6)
        Me.bSelectImage.Name = "bSelectImage"
        Me.bSelectImage.Size = New System.Drawing.Size(120, 28)
        Me.bSelectImage.TabIndex = 0
        Me.bSelectImage.Text = "Ouvrir une image"
        Me.bSelectImage.UseVisualStyleBackColor = True
        '
        'Bouton_Scanner
        '
        Me.Bouton_Scanner.Location = New System.Drawing.Point(130, 6)
        Me.Bouton_Scanner.Name = "Bouton_Scanner"
        Me.Bouton_Scanner.Size = New System.Drawing.Size(90, 28)
        Me.Bouton_Scanner.TabIndex = 1
        Me.Bouton_Scanner.Text = "Scanner"
        Me.Bouton_Scanner.UseVisualStyleBackColor = True
        '
        'bSave
        '
        Me.bSave.Location = New System.Drawing.Point(224, 6)
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(100, 28)
        Me.bSave.TabIndex = 2
        Me.bSave.Text = "Enregistrer"
        Me.bSave.UseVisualStyleBackColor = True
        '
        'ComboBox_DPI
        '
        Me.ComboBox_DPI.Items.AddRange(New Object() {"72 DPI", "96 DPI", "150 DPI", "200 DPI", "300 DPI", "400 DPI", "600 DPI"})
        Me.ComboBox_DPI.Location = New System.Drawing.Point(330, 10)
        Me.ComboBox_DPI.Name = "ComboBox_DPI"
        Me.ComboBox_DPI.Size = New System.Drawing.Size(90, 21)
        Me.ComboBox_DPI.TabIndex = 3
        Me.ComboBox_DPI.Text = "300 DPI"
        '
        'Label_Poids
        '
        Me.Label_Poids.Location = New System.Drawing.Point(426, 13)
        Me.Label_Poids.Name = "Label_Poids"
        Me.Label_Poids.Size = New System.Drawing.Size(250, 16)
        Me.Label_Poids.TabIndex = 4
        '
        'lbFileName
        '
        Me.lbFileName.Location = New System.Drawing.Point(680, 13)
        Me.lbFileName.Name = "lbFileName"
        Me.lbFileName.Size = New System.Drawing.Size(570, 16)
        Me.lbFileName.TabIndex = 5
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.tbRotation)
        Me.GroupBox3.Controls.Add(Me.b90)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 40)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(300, 70)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.Text = "Rotation"
        '
        'tbRotation
        '
        Me.tbRotation.Location = New System.Drawing.Point(6, 18)
        Me.tbRotation.Name = "tbRotation"
        Me.tbRotation.Size = New System.Drawing.Size(220, 45)
        Me.tbRotation.TabIndex = 0
        Me.tbRotation.Maximum = 100
        Me.tbRotation.Minimum = -100
        Me.tbRotation.TickFrequency = 10
        '
        'b90
        '
        Me.b90.Location = New System.Drawing.Point(230, 22)
        Me.b90.Name = "b90"
        Me.b90.Size = New System.Drawing.Size(60, 28)
        Me.b90.TabIndex = 1
        Me.b90.Text = "90°"
        Me.b90.UseVisualStyleBackColor = True
        '
        'bRecadrer
        '
        Me.bRecadrer.Location = New System.Drawing.Point(312, 48)
        Me.bRecadrer.Name = "bRecadrer"
        Me.bRecadrer.Size = New System.Drawing.Size(90, 28)
        Me.bRecadrer.TabIndex = 7
        Me.bRecadrer.Text = "Recadrer"
        Me.bRecadrer.UseVisualStyleBackColor = True
        '
        'tbMarge
        '
        Me.tbMarge.Items.AddRange(New Object() {"00px", "05px", "10px", "15px", "20px", "25px", "30px"})
        Me.tbMarge.Location = New System.Drawing.Point(406, 52)
        Me.tbMarge.Name = "tbMarge"
        Me.tbMarge.Size = New System.Drawing.Size(70, 21)
        Me.tbMarge.TabIndex = 8
        Me.tbMarge.Text = "10px"
        '
        'bNoicir
        '
        Me.bNoicir.Location = New System.Drawing.Point(482, 48)
        Me.bNoicir.Name = "bNoicir"
        Me.bNoicir.Size = New System.Drawing.Size(120, 28)
        Me.bNoicir.TabIndex = 9
        Me.bNoicir.Text = "Noircir les bords"
        Me.bNoicir.UseVisualStyleBackColor = True
        '
        'tbTolerance
        '
        Me.tbTolerance.Items.AddRange(New Object() {"05", "10", "15", "20", "25", "30", "35", "40", "45", "50"})
        Me.tbTolerance.Location = New System.Drawing.Point(606, 52)
        Me.tbTolerance.Name = "tbTolerance"
        Me.tbTolerance.Size = New System.Drawing.Size(50, 21)
        Me.tbTolerance.TabIndex = 10
        Me.tbTolerance.Text = "20"
        '
        'Label70
        '
        Me.Label70.Location = New System.Drawing.Point(662, 40)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(150, 14)
        Me.Label70.TabIndex = 11
        Me.Label70.Text = "Compression JPG"
        '
        'tbCompression
        '
        Me.tbCompression.Location = New System.Drawing.Point(662, 56)
        Me.tbCompression.Name = "tbCompression"
        Me.tbCompression.Size = New System.Drawing.Size(150, 45)
        Me.tbCompression.TabIndex = 12
        Me.tbCompression.Maximum = 99
        Me.tbCompression.Minimum = 10
        Me.tbCompression.TickFrequency = 10
        Me.tbCompression.Value = 90
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(818, 40)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(120, 14)
        Me.Label71.TabIndex = 13
        Me.Label71.Text = "Pinceau"
        '
        'TrackBar_Pinceau
        '
        Me.TrackBar_Pinceau.Location = New System.Drawing.Point(818, 56)
        Me.TrackBar_Pinceau.Name = "TrackBar_Pinceau"
        Me.TrackBar_Pinceau.Size = New System.Drawing.Size(120, 45)
        Me.TrackBar_Pinceau.TabIndex = 14
        Me.TrackBar_Pinceau.Maximum = 30
        Me.TrackBar_Pinceau.Minimum = 1
        Me.TrackBar_Pinceau.TickFrequency = 5
        Me.TrackBar_Pinceau.Value = 10
        '
        'Bouton_Color_Select
        '
        Me.Bouton_Color_Select.Location = New System.Drawing.Point(944, 48)
        Me.Bouton_Color_Select.Name = "Bouton_Color_Select"
        Me.Bouton_Color_Select.Size = New System.Drawing.Size(80, 28)
        Me.Bouton_Color_Select.TabIndex = 15
        Me.Bouton_Color_Select.Text = "Couleur"
        Me.Bouton_Color_Select.UseVisualStyleBackColor = True
        '
        'Bouton_Pipette
        '
        Me.Bouton_Pipette.Location = New System.Drawing.Point(1028, 48)
        Me.Bouton_Pipette.Name = "Bouton_Pipette"
        Me.Bouton_Pipette.Size = New System.Drawing.Size(80, 28)
        Me.Bouton_Pipette.TabIndex = 16
        Me.Bouton_Pipette.Text = "Pipette"
        Me.Bouton_Pipette.UseVisualStyleBackColor = True
        '
        'CheckBox_RetAuto
        '
        Me.CheckBox_RetAuto.Location = New System.Drawing.Point(1112, 40)
        Me.CheckBox_RetAuto.Name = "CheckBox_RetAuto"
        Me.CheckBox_RetAuto.Size = New System.Drawing.Size(140, 36)
        Me.CheckBox_RetAuto.TabIndex = 17
        Me.CheckBox_RetAuto.Text = "Retouche automatique"
        Me.CheckBox_RetAuto.UseVisualStyleBackColor = True
        '
        'ComboBoxRet
        '
        Me.ComboBoxRet.Items.AddRange(New Object() {"Couleur", "Luminosité", "Contraste"})
        Me.ComboBoxRet.Location = New System.Drawing.Point(6, 122)
        Me.ComboBoxRet.Name = "ComboBoxRet"
        Me.ComboBoxRet.Size = New System.Drawing.Size(110, 21)
        Me.ComboBoxRet.TabIndex = 18
        Me.ComboBoxRet.Text = "Couleur"
        '
        'Réglages_ImageRet
        '
        Me.Réglages_ImageRet.Location = New System.Drawing.Point(120, 114)
        Me.Réglages_ImageRet.Name = "Réglages_ImageRet"
        Me.Réglages_ImageRet.Size = New System.Drawing.Size(250, 45)
        Me.Réglages_ImageRet.TabIndex = 19
        Me.Réglages_ImageRet.Maximum = 100
        Me.Réglages_ImageRet.Minimum = -100
        Me.Réglages_ImageRet.TickFrequency = 20
        '
        'Panel_Resizing
        '
        Me.Panel_Resizing.Controls.Add(Me.TextBox_Largeur)
        Me.Panel_Resizing.Controls.Add(Me.Label72)
        Me.Panel_Resizing.Controls.Add(Me.TextBox_Hauteur)
        Me.Panel_Resizing.Controls.Add(Me.bRedimensionner)
        Me.Panel_Resizing.Location = New System.Drawing.Point(380, 116)
        Me.Panel_Resizing.Name = "Panel_Resizing"
        Me.Panel_Resizing.Size = New System.Drawing.Size(420, 34)
        Me.Panel_Resizing.TabIndex = 20
        '
        'TextBox_Largeur
        '
        Me.TextBox_Largeur.Location = New System.Drawing.Point(0, 7)
        Me.TextBox_Largeur.Name = "TextBox_Largeur"
        Me.TextBox_Largeur.Size = New System.Drawing.Size(70, 20)
        Me.TextBox_Largeur.TabIndex = 0
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(72, 9)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(12, 16)
        Me.Label72.TabIndex = 1
        Me.Label72.Text = "x"
        '
        'TextBox_Hauteur
        '
        Me.TextBox_Hauteur.Location = New System.Drawing.Point(86, 7)
        Me.TextBox_Hauteur.Name = "TextBox_Hauteur"
        Me.TextBox_Hauteur.Size = New System.Drawing.Size(70, 20)
        Me.TextBox_Hauteur.TabIndex = 2
        '
        'bRedimensionner
        '
        Me.bRedimensionner.Location = New System.Drawing.Point(162, 3)
        Me.bRedimensionner.Name = "bRedimensionner"
        Me.bRedimensionner.Size = New System.Drawing.Size(120, 28)
        Me.bRedimensionner.TabIndex = 3
        Me.bRedimensionner.Text = "Redimensionner"
        Me.bRedimensionner.UseVisualStyleBackColor = True
        '
        'Label_DimScan
        '
        Me.Label_DimScan.Location = New System.Drawing.Point(806, 125)
        Me.Label_DimScan.Name = "Label_DimScan"
        Me.Label_DimScan.Size = New System.Drawing.Size(444, 16)
        Me.Label_DimScan.TabIndex = 21
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pbImage)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label_ImgRetouchée)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pbNewImage)
        Me.SplitContainer1.Location = New System.Drawing.Point(6, 162)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Size = New System.Drawing.Size(1244, 566)
        Me.SplitContainer1.TabIndex = 22
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.SplitterDistance = 620
        '
        'pbImage
        '
        Me.pbImage.Location = New System.Drawing.Point(0, 20)
        Me.pbImage.Name = "pbImage"
        Me.pbImage.Size = New System.Drawing.Size(618, 544)
        Me.pbImage.TabIndex = 0
        Me.pbImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbImage.WaitOnLoad = True
        '
        'Label_ImgRetouchée
        '
        Me.Label_ImgRetouchée.Location = New System.Drawing.Point(0, 2)
        Me.Label_ImgRetouchée.Name = "Label_ImgRetouchée"
        Me.Label_ImgRetouchée.Size = New System.Drawing.Size(600, 16)
        Me.Label_ImgRetouchée.TabIndex = 0
        '
        'pbNewImage
        '
        Me.pbNewImage.Location = New System.Drawing.Point(0, 20)
        Me.pbNewImage.Name = "pbNewImage"
        Me.pbNewImage.Size = New System.Drawing.Size(616, 544)
        Me.pbNewImage.TabIndex = 1
        Me.pbNewImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbNewImage.Cursor = System.Windows.Forms.Cursors.Cross
        Me.pbNewImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'ComboBox_Fichier
        '
        Me.ComboBox_Fichier.Items.AddRange(New Object() {"Lister tous les fichiers", "Les albums virtuels", "Les catalogues", "Les cotes", "Les images", "Les mises à jour", "Les infos, les albums en PDF"})
        Me.ComboBox_Fichier.Location = New System.Drawing.Point(6, 10)
        Me.ComboBox_Fichier.Name = "ComboBox_Fichier"
        Me.ComboBox_Fichier.Size = New System.Drawing.Size(300, 21)
        Me.ComboBox_Fichier.TabIndex = 0
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Fichier, "Choisir le type de fichiers partagés à afficher." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'TextBox_RechercherGrille
        '
        Me.TextBox_RechercherGrille.Location = New System.Drawing.Point(312, 10)
        Me.TextBox_RechercherGrille.Name = "TextBox_RechercherGrille"
        Me.TextBox_RechercherGrille.Size = New System.Drawing.Size(250, 20)
        Me.TextBox_RechercherGrille.TabIndex = 1
        Me.TextBox_RechercherGrille.Text = "Saisir le texte à rechercher"
        Me.ToolTip_Aide.SetToolTip(Me.TextBox_RechercherGrille, "Texte à rechercher dans la liste des fichiers partagés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_RechercheBDD
        '
        Me.Bouton_RechercheBDD.Location = New System.Drawing.Point(566, 6)
        Me.Bouton_RechercheBDD.Name = "Bouton_RechercheBDD"
        Me.Bouton_RechercheBDD.Size = New System.Drawing.Size(100, 28)
        Me.Bouton_RechercheBDD.TabIndex = 2
        Me.Bouton_RechercheBDD.Text = "Rechercher"
        Me.Bouton_RechercheBDD.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_RechercheBDD, "Rechercher le texte saisi dans la liste des fichiers partagés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_Actualiser2
        '
        Me.Bouton_Actualiser2.Location = New System.Drawing.Point(670, 6)
        Me.Bouton_Actualiser2.Name = "Bouton_Actualiser2"
        Me.Bouton_Actualiser2.Size = New System.Drawing.Size(100, 28)
        Me.Bouton_Actualiser2.TabIndex = 3
        Me.Bouton_Actualiser2.Text = "Actualiser"
        Me.Bouton_Actualiser2.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_Actualiser2, "Actualiser la liste des fichiers partagés." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_ImportBdd
        '
        Me.Bouton_ImportBdd.Location = New System.Drawing.Point(774, 6)
        Me.Bouton_ImportBdd.Name = "Bouton_ImportBdd"
        Me.Bouton_ImportBdd.Size = New System.Drawing.Size(100, 28)
        Me.Bouton_ImportBdd.TabIndex = 4
        Me.Bouton_ImportBdd.Text = "Importer"
        Me.Bouton_ImportBdd.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_ImportBdd, "Télécharger et importer le fichier sélectionné." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ProgressBar_Partage
        '
        Me.ProgressBar_Partage.Location = New System.Drawing.Point(880, 10)
        Me.ProgressBar_Partage.Name = "ProgressBar_Partage"
        Me.ProgressBar_Partage.Size = New System.Drawing.Size(220, 20)
        Me.ProgressBar_Partage.TabIndex = 5
        '
        'Label_Compteur
        '
        Me.Label_Compteur.Location = New System.Drawing.Point(1106, 13)
        Me.Label_Compteur.Name = "Label_Compteur"
        Me.Label_Compteur.Size = New System.Drawing.Size(144, 16)
        Me.Label_Compteur.TabIndex = 6
        '
        'DataGridView_BddImages
        '
        Me.DataGridView_BddImages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.Drapeau, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.Column1, Me.CatalogsXML})
        Me.DataGridView_BddImages.Location = New System.Drawing.Point(6, 40)
        Me.DataGridView_BddImages.Name = "DataGridView_BddImages"
        Me.DataGridView_BddImages.Size = New System.Drawing.Size(1244, 430)
        Me.DataGridView_BddImages.TabIndex = 7
        Me.DataGridView_BddImages.AllowUserToAddRows = False
        Me.DataGridView_BddImages.AllowUserToDeleteRows = False
        Me.DataGridView_BddImages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Index"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.Width = 60
        Me.DataGridViewTextBoxColumn16.Visible = False
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Article"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.Width = 260
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Album"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.Width = 180
        '
        'Drapeau
        '
        Me.Drapeau.HeaderText = ""
        Me.Drapeau.Name = "Drapeau"
        Me.Drapeau.Width = 30
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.Width = 80
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Fichier"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.Width = 260
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Date / heure"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.Width = 110
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Extension"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.Width = 70
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Taille"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.Width = 70
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "Formule"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.Width = 120
        '
        'Column1
        '
        Me.Column1.HeaderText = "Mise à jour"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 100
        '
        'CatalogsXML
        '
        Me.CatalogsXML.HeaderText = "Page"
        Me.CatalogsXML.Name = "CatalogsXML"
        Me.CatalogsXML.Width = 80
        '
        'TextBox_InfoPartage
        '
        Me.TextBox_InfoPartage.Location = New System.Drawing.Point(6, 478)
        Me.TextBox_InfoPartage.Name = "TextBox_InfoPartage"
        Me.TextBox_InfoPartage.Size = New System.Drawing.Size(700, 100)
        Me.TextBox_InfoPartage.TabIndex = 8
        '
        'Label_Téléchargement
        '
        Me.Label_Téléchargement.Location = New System.Drawing.Point(6, 584)
        Me.Label_Téléchargement.Name = "Label_Téléchargement"
        Me.Label_Téléchargement.Size = New System.Drawing.Size(700, 16)
        Me.Label_Téléchargement.TabIndex = 9
        '
        'TextBox_Erreur
        '
        Me.TextBox_Erreur.Location = New System.Drawing.Point(6, 604)
        Me.TextBox_Erreur.Name = "TextBox_Erreur"
        Me.TextBox_Erreur.Size = New System.Drawing.Size(30, 20)
        Me.TextBox_Erreur.TabIndex = 10
        Me.TextBox_Erreur.Visible = False
        '
        'Panel_Internet_Info
        '
        Me.Panel_Internet_Info.Controls.Add(Me.PictureBox_Avatar)
        Me.Panel_Internet_Info.Controls.Add(Me.Label_Compte)
        Me.Panel_Internet_Info.Controls.Add(Me.Label30)
        Me.Panel_Internet_Info.Controls.Add(Me.TextBoxAndroidMail)
        Me.Panel_Internet_Info.Controls.Add(Me.ComboBox_Filtrer_Exporter_MC)
        Me.Panel_Internet_Info.Controls.Add(Me.Bouton_EXP_ANDROID)
        Me.Panel_Internet_Info.Controls.Add(Me.ComboBox_Filtrer_Import_Bourse)
        Me.Panel_Internet_Info.Controls.Add(Me.ListBox_Catalogues)
        Me.Panel_Internet_Info.Controls.Add(Me.Bouton_IMP_ANDROID)
        Me.Panel_Internet_Info.Controls.Add(Me.ProgressBar_Android)
        Me.Panel_Internet_Info.Controls.Add(Me.Label_Compteur_Android)
        Me.Panel_Internet_Info.Location = New System.Drawing.Point(720, 478)
        Me.Panel_Internet_Info.Name = "Panel_Internet_Info"
        Me.Panel_Internet_Info.Size = New System.Drawing.Size(530, 250)
        Me.Panel_Internet_Info.TabIndex = 11
        Me.Panel_Internet_Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'PictureBox_Avatar
        '
        Me.PictureBox_Avatar.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox_Avatar.Name = "PictureBox_Avatar"
        Me.PictureBox_Avatar.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox_Avatar.TabIndex = 0
        Me.PictureBox_Avatar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Avatar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ToolTip_Aide.SetToolTip(Me.PictureBox_Avatar, "Avatar du compte : clic pour le changer." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label_Compte
        '
        Me.Label_Compte.Location = New System.Drawing.Point(80, 10)
        Me.Label_Compte.Name = "Label_Compte"
        Me.Label_Compte.Size = New System.Drawing.Size(440, 18)
        Me.Label_Compte.TabIndex = 1
        Me.Label_Compte.Text = "Compte MC Timbres"
        Me.Label_Compte.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ToolTip_Aide.SetToolTip(Me.Label_Compte, "Pseudo du compte." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(80, 36)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(120, 16)
        Me.Label30.TabIndex = 2
        Me.Label30.Text = "Adresse e-mail"
        '
        'TextBoxAndroidMail
        '
        Me.TextBoxAndroidMail.Location = New System.Drawing.Point(200, 33)
        Me.TextBoxAndroidMail.Name = "TextBoxAndroidMail"
        Me.TextBoxAndroidMail.Size = New System.Drawing.Size(320, 20)
        Me.TextBoxAndroidMail.TabIndex = 3
        '
        'ComboBox_Filtrer_Exporter_MC
        '
        Me.ComboBox_Filtrer_Exporter_MC.Location = New System.Drawing.Point(8, 84)
        Me.ComboBox_Filtrer_Exporter_MC.Name = "ComboBox_Filtrer_Exporter_MC"
        Me.ComboBox_Filtrer_Exporter_MC.Size = New System.Drawing.Size(300, 21)
        Me.ComboBox_Filtrer_Exporter_MC.TabIndex = 4
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Filtrer_Exporter_MC, "Pays ou thématique à exporter vers l'application." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'Bouton_EXP_ANDROID
        '
        Me.Bouton_EXP_ANDROID.Location = New System.Drawing.Point(314, 80)
        Me.Bouton_EXP_ANDROID.Name = "Bouton_EXP_ANDROID"
        Me.Bouton_EXP_ANDROID.Size = New System.Drawing.Size(206, 28)
        Me.Bouton_EXP_ANDROID.TabIndex = 5
        Me.Bouton_EXP_ANDROID.Text = "Exporter vers l'application"
        Me.Bouton_EXP_ANDROID.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_EXP_ANDROID, "Exporter la collection vers l'application MC Timbres." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ComboBox_Filtrer_Import_Bourse
        '
        Me.ComboBox_Filtrer_Import_Bourse.Location = New System.Drawing.Point(8, 120)
        Me.ComboBox_Filtrer_Import_Bourse.Name = "ComboBox_Filtrer_Import_Bourse"
        Me.ComboBox_Filtrer_Import_Bourse.Size = New System.Drawing.Size(300, 21)
        Me.ComboBox_Filtrer_Import_Bourse.TabIndex = 6
        Me.ToolTip_Aide.SetToolTip(Me.ComboBox_Filtrer_Import_Bourse, "Catalogue à importer depuis l'application." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ListBox_Catalogues
        '
        Me.ListBox_Catalogues.Location = New System.Drawing.Point(8, 146)
        Me.ListBox_Catalogues.Name = "ListBox_Catalogues"
        Me.ListBox_Catalogues.Size = New System.Drawing.Size(20, 20)
        Me.ListBox_Catalogues.TabIndex = 7
        Me.ListBox_Catalogues.Visible = False
        '
        'Bouton_IMP_ANDROID
        '
        Me.Bouton_IMP_ANDROID.Location = New System.Drawing.Point(314, 116)
        Me.Bouton_IMP_ANDROID.Name = "Bouton_IMP_ANDROID"
        Me.Bouton_IMP_ANDROID.Size = New System.Drawing.Size(206, 28)
        Me.Bouton_IMP_ANDROID.TabIndex = 8
        Me.Bouton_IMP_ANDROID.Text = "Importer depuis l'application"
        Me.Bouton_IMP_ANDROID.UseVisualStyleBackColor = True
        Me.ToolTip_Aide.SetToolTip(Me.Bouton_IMP_ANDROID, "Importer la collection depuis l'application MC Timbres." & vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.")
        '
        'ProgressBar_Android
        '
        Me.ProgressBar_Android.Location = New System.Drawing.Point(8, 160)
        Me.ProgressBar_Android.Name = "ProgressBar_Android"
        Me.ProgressBar_Android.Size = New System.Drawing.Size(512, 20)
        Me.ProgressBar_Android.TabIndex = 9
        '
        'Label_Compteur_Android
        '
        Me.Label_Compteur_Android.Location = New System.Drawing.Point(8, 186)
        Me.Label_Compteur_Android.Name = "Label_Compteur_Android"
        Me.Label_Compteur_Android.Size = New System.Drawing.Size(512, 40)
        Me.Label_Compteur_Android.TabIndex = 10
        '
        'TabControl_Bdd
        '
        Me.TabControl_Bdd.Controls.Add(Me.Base)
        Me.TabControl_Bdd.Controls.Add(Me.Collections)
        Me.TabControl_Bdd.Location = New System.Drawing.Point(6, 6)
        Me.TabControl_Bdd.Name = "TabControl_Bdd"
        Me.TabControl_Bdd.Size = New System.Drawing.Size(610, 720)
        Me.TabControl_Bdd.TabIndex = 0
        '
        'Base
        '
        Me.Base.Controls.Add(Me.Bouton_Sauvegarde)
        Me.Base.Controls.Add(Me.Label_Exporter)
        Me.Base.Controls.Add(Me.Bouton_Restaurer)
        Me.Base.Controls.Add(Me.Label_Restaurer)
        Me.Base.Controls.Add(Me.Bouton_Vider)
        Me.Base.Controls.Add(Me.Bouton_ImportAccess)
        Me.Base.Controls.Add(Me.Label_Compteur2)
        Me.Base.Controls.Add(Me.ProgressBar_Import)
        Me.Base.Controls.Add(Me.TextBox_Sauve)
        Me.Base.Location = New System.Drawing.Point(4, 22)
        Me.Base.Name = "Base"
        Me.Base.Padding = New System.Windows.Forms.Padding(3)
        Me.Base.Size = New System.Drawing.Size(602, 694)
        Me.Base.TabIndex = 0
        Me.Base.Text = "Base de données"
        Me.Base.UseVisualStyleBackColor = True
        '
        'Collections
        '
        Me.Collections.Controls.Add(Me.CheckedList_Collections)
        Me.Collections.Controls.Add(Me.TextBox_Bdd)
        Me.Collections.Controls.Add(Me.Bouton_Renommer_Bdd)
        Me.Collections.Controls.Add(Me.CheckedList_Utilisateurs)
        Me.Collections.Controls.Add(Me.TextBox_Utilisateur)
        Me.Collections.Controls.Add(Me.Bouton_Renommer_Utilisateur)
        Me.Collections.Controls.Add(Me.Label_Patienter2)
        Me.Collections.Location = New System.Drawing.Point(4, 22)
        Me.Collections.Name = "Collections"
        Me.Collections.Padding = New System.Windows.Forms.Padding(3)
        Me.Collections.Size = New System.Drawing.Size(602, 694)
        Me.Collections.TabIndex = 1
        Me.Collections.Text = "Collections"
        Me.Collections.UseVisualStyleBackColor = True
        '
        'Bouton_Sauvegarde
        '
        Me.Bouton_Sauvegarde.Location = New System.Drawing.Point(10, 10)
        Me.Bouton_Sauvegarde.Name = "Bouton_Sauvegarde"
        Me.Bouton_Sauvegarde.Size = New System.Drawing.Size(200, 28)
        Me.Bouton_Sauvegarde.TabIndex = 0
        Me.Bouton_Sauvegarde.Text = "Sauvegarder la base"
        Me.Bouton_Sauvegarde.UseVisualStyleBackColor = True
        '
        'Label_Exporter
        '
        Me.Label_Exporter.Location = New System.Drawing.Point(216, 16)
        Me.Label_Exporter.Name = "Label_Exporter"
        Me.Label_Exporter.Size = New System.Drawing.Size(380, 16)
        Me.Label_Exporter.TabIndex = 1
        Me.Label_Exporter.Text = "Archive manuelle : "
        '
        'Bouton_Restaurer
        '
        Me.Bouton_Restaurer.Location = New System.Drawing.Point(10, 46)
        Me.Bouton_Restaurer.Name = "Bouton_Restaurer"
        Me.Bouton_Restaurer.Size = New System.Drawing.Size(200, 28)
        Me.Bouton_Restaurer.TabIndex = 2
        Me.Bouton_Restaurer.Text = "Restaurer"
        Me.Bouton_Restaurer.UseVisualStyleBackColor = True
        '
        'Label_Restaurer
        '
        Me.Label_Restaurer.Location = New System.Drawing.Point(216, 46)
        Me.Label_Restaurer.Name = "Label_Restaurer"
        Me.Label_Restaurer.Size = New System.Drawing.Size(380, 32)
        Me.Label_Restaurer.TabIndex = 3
        '
        'Bouton_Vider
        '
        Me.Bouton_Vider.Location = New System.Drawing.Point(10, 84)
        Me.Bouton_Vider.Name = "Bouton_Vider"
        Me.Bouton_Vider.Size = New System.Drawing.Size(200, 28)
        Me.Bouton_Vider.TabIndex = 4
        Me.Bouton_Vider.Text = "Vider la base"
        Me.Bouton_Vider.UseVisualStyleBackColor = True
        '
        'Bouton_ImportAccess
        '
        Me.Bouton_ImportAccess.Location = New System.Drawing.Point(10, 122)
        Me.Bouton_ImportAccess.Name = "Bouton_ImportAccess"
        Me.Bouton_ImportAccess.Size = New System.Drawing.Size(200, 28)
        Me.Bouton_ImportAccess.TabIndex = 5
        Me.Bouton_ImportAccess.Text = "Importer une base Access"
        Me.Bouton_ImportAccess.UseVisualStyleBackColor = True
        '
        'Label_Compteur2
        '
        Me.Label_Compteur2.Location = New System.Drawing.Point(216, 128)
        Me.Label_Compteur2.Name = "Label_Compteur2"
        Me.Label_Compteur2.Size = New System.Drawing.Size(380, 16)
        Me.Label_Compteur2.TabIndex = 6
        '
        'ProgressBar_Import
        '
        Me.ProgressBar_Import.Location = New System.Drawing.Point(10, 160)
        Me.ProgressBar_Import.Name = "ProgressBar_Import"
        Me.ProgressBar_Import.Size = New System.Drawing.Size(586, 20)
        Me.ProgressBar_Import.TabIndex = 7
        '
        'TextBox_Sauve
        '
        Me.TextBox_Sauve.Location = New System.Drawing.Point(10, 190)
        Me.TextBox_Sauve.Name = "TextBox_Sauve"
        Me.TextBox_Sauve.Size = New System.Drawing.Size(586, 80)
        Me.TextBox_Sauve.TabIndex = 8
        Me.TextBox_Sauve.Multiline = True
        Me.TextBox_Sauve.ReadOnly = True
        '
        'CheckedList_Collections
        '
        Me.CheckedList_Collections.Items.AddRange(New Object() {"Collection 1", "Collection 2", "Collection 3", "Collection 4", "Collection 5", "Collection 6", "Collection 7", "Collection 8", "Collection 9", "Collection 10"})
        Me.CheckedList_Collections.Location = New System.Drawing.Point(10, 10)
        Me.CheckedList_Collections.Name = "CheckedList_Collections"
        Me.CheckedList_Collections.Size = New System.Drawing.Size(280, 180)
        Me.CheckedList_Collections.TabIndex = 0
        Me.CheckedList_Collections.IntegralHeight = False
        '
        'TextBox_Bdd
        '
        Me.TextBox_Bdd.Location = New System.Drawing.Point(10, 196)
        Me.TextBox_Bdd.Name = "TextBox_Bdd"
        Me.TextBox_Bdd.Size = New System.Drawing.Size(200, 20)
        Me.TextBox_Bdd.TabIndex = 1
        '
        'Bouton_Renommer_Bdd
        '
        Me.Bouton_Renommer_Bdd.Location = New System.Drawing.Point(216, 192)
        Me.Bouton_Renommer_Bdd.Name = "Bouton_Renommer_Bdd"
        Me.Bouton_Renommer_Bdd.Size = New System.Drawing.Size(90, 28)
        Me.Bouton_Renommer_Bdd.TabIndex = 2
        Me.Bouton_Renommer_Bdd.Text = "Renommer"
        Me.Bouton_Renommer_Bdd.UseVisualStyleBackColor = True
        '
        'CheckedList_Utilisateurs
        '
        Me.CheckedList_Utilisateurs.Items.AddRange(New Object() {"Utilisateur 1", "Utilisateur 2", "Utilisateur 3", "Utilisateur 4", "Utilisateur 5"})
        Me.CheckedList_Utilisateurs.Location = New System.Drawing.Point(310, 10)
        Me.CheckedList_Utilisateurs.Name = "CheckedList_Utilisateurs"
        Me.CheckedList_Utilisateurs.Size = New System.Drawing.Size(280, 100)
        Me.CheckedList_Utilisateurs.TabIndex = 3
        Me.CheckedList_Utilisateurs.IntegralHeight = False
        '
        'TextBox_Utilisateur
        '
        Me.TextBox_Utilisateur.Location = New System.Drawing.Point(310, 116)
        Me.TextBox_Utilisateur.Name = "TextBox_Utilisateur"
        Me.TextBox_Utilisateur.Size = New System.Drawing.Size(200, 20)
        Me.TextBox_Utilisateur.TabIndex = 4
        '
        'Bouton_Renommer_Utilisateur
        '
        Me.Bouton_Renommer_Utilisateur.Location = New System.Drawing.Point(516, 112)
        Me.Bouton_Renommer_Utilisateur.Name = "Bouton_Renommer_Utilisateur"
        Me.Bouton_Renommer_Utilisateur.Size = New System.Drawing.Size(80, 28)
        Me.Bouton_Renommer_Utilisateur.TabIndex = 5
        Me.Bouton_Renommer_Utilisateur.Text = "Renommer"
        Me.Bouton_Renommer_Utilisateur.UseVisualStyleBackColor = True
        '
        'Label_Patienter2
        '
        Me.Label_Patienter2.Location = New System.Drawing.Point(10, 230)
        Me.Label_Patienter2.Name = "Label_Patienter2"
        Me.Label_Patienter2.Size = New System.Drawing.Size(580, 16)
        Me.Label_Patienter2.TabIndex = 6
        Me.Label_Patienter2.Text = "Changement de collection en cours, veuillez patienter ..."
        Me.Label_Patienter2.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label_Patienter2.Visible = False
        '
        'TabControl_Configuration
        '
        Me.TabControl_Configuration.Controls.Add(Me.TabPage1)
        Me.TabControl_Configuration.Location = New System.Drawing.Point(624, 6)
        Me.TabControl_Configuration.Name = "TabControl_Configuration"
        Me.TabControl_Configuration.Size = New System.Drawing.Size(626, 720)
        Me.TabControl_Configuration.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.CheckBox_InfoBulles)
        Me.TabPage1.Controls.Add(Me.CheckBox_LongPays)
        Me.TabPage1.Controls.Add(Me.CheckBox_Maj_Auto)
        Me.TabPage1.Controls.Add(Me.CheckBox_Hors_Connexion)
        Me.TabPage1.Controls.Add(Me.CheckBox_Loupe)
        Me.TabPage1.Controls.Add(Me.CheckBox_Rech_Photos)
        Me.TabPage1.Controls.Add(Me.Label49)
        Me.TabPage1.Controls.Add(Me.ComboBox_Polices)
        Me.TabPage1.Controls.Add(Me.Label50)
        Me.TabPage1.Controls.Add(Me.ComboBox_Echelles)
        Me.TabPage1.Controls.Add(Me.Label92)
        Me.TabPage1.Controls.Add(Me.TextBox_Install)
        Me.TabPage1.Controls.Add(Me.TextBox_Images)
        Me.TabPage1.Controls.Add(Me.TextBox_Aide)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(618, 694)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Préférences"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'CheckBox_InfoBulles
        '
        Me.CheckBox_InfoBulles.Location = New System.Drawing.Point(10, 10)
        Me.CheckBox_InfoBulles.Name = "CheckBox_InfoBulles"
        Me.CheckBox_InfoBulles.Size = New System.Drawing.Size(400, 20)
        Me.CheckBox_InfoBulles.TabIndex = 0
        Me.CheckBox_InfoBulles.Text = "Afficher les info-bulles"
        Me.CheckBox_InfoBulles.UseVisualStyleBackColor = True
        Me.CheckBox_InfoBulles.Checked = True
        Me.CheckBox_InfoBulles.CheckState = System.Windows.Forms.CheckState.Checked
        '
        'CheckBox_LongPays
        '
        Me.CheckBox_LongPays.Location = New System.Drawing.Point(10, 34)
        Me.CheckBox_LongPays.Name = "CheckBox_LongPays"
        Me.CheckBox_LongPays.Size = New System.Drawing.Size(400, 20)
        Me.CheckBox_LongPays.TabIndex = 1
        Me.CheckBox_LongPays.Text = "Élargir les listes au survol"
        Me.CheckBox_LongPays.UseVisualStyleBackColor = True
        '
        'CheckBox_Maj_Auto
        '
        Me.CheckBox_Maj_Auto.Location = New System.Drawing.Point(10, 58)
        Me.CheckBox_Maj_Auto.Name = "CheckBox_Maj_Auto"
        Me.CheckBox_Maj_Auto.Size = New System.Drawing.Size(400, 20)
        Me.CheckBox_Maj_Auto.TabIndex = 2
        Me.CheckBox_Maj_Auto.Text = "Vérifier les mises à jour au démarrage"
        Me.CheckBox_Maj_Auto.UseVisualStyleBackColor = True
        '
        'CheckBox_Hors_Connexion
        '
        Me.CheckBox_Hors_Connexion.Location = New System.Drawing.Point(10, 82)
        Me.CheckBox_Hors_Connexion.Name = "CheckBox_Hors_Connexion"
        Me.CheckBox_Hors_Connexion.Size = New System.Drawing.Size(400, 20)
        Me.CheckBox_Hors_Connexion.TabIndex = 3
        Me.CheckBox_Hors_Connexion.Text = "Travailler hors connexion"
        Me.CheckBox_Hors_Connexion.UseVisualStyleBackColor = True
        '
        'CheckBox_Loupe
        '
        Me.CheckBox_Loupe.Location = New System.Drawing.Point(10, 106)
        Me.CheckBox_Loupe.Name = "CheckBox_Loupe"
        Me.CheckBox_Loupe.Size = New System.Drawing.Size(400, 20)
        Me.CheckBox_Loupe.TabIndex = 4
        Me.CheckBox_Loupe.Text = "Loupe sur les photos des timbres"
        Me.CheckBox_Loupe.UseVisualStyleBackColor = True
        '
        'CheckBox_Rech_Photos
        '
        Me.CheckBox_Rech_Photos.Location = New System.Drawing.Point(10, 130)
        Me.CheckBox_Rech_Photos.Name = "CheckBox_Rech_Photos"
        Me.CheckBox_Rech_Photos.Size = New System.Drawing.Size(400, 20)
        Me.CheckBox_Rech_Photos.TabIndex = 5
        Me.CheckBox_Rech_Photos.Text = "Photos dans les résultats de recherche"
        Me.CheckBox_Rech_Photos.UseVisualStyleBackColor = True
        Me.CheckBox_Rech_Photos.Checked = True
        Me.CheckBox_Rech_Photos.CheckState = System.Windows.Forms.CheckState.Checked
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(10, 166)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(145, 16)
        Me.Label49.TabIndex = 6
        Me.Label49.Text = "Police des albums"
        '
        'ComboBox_Polices
        '
        Me.ComboBox_Polices.Items.AddRange(New Object() {"Arial", "Comic Sans MS", "Courier New", "Georgia", "Tahoma", "Times New Roman", "Trebuchet MS", "Verdana"})
        Me.ComboBox_Polices.Location = New System.Drawing.Point(160, 163)
        Me.ComboBox_Polices.Name = "ComboBox_Polices"
        Me.ComboBox_Polices.Size = New System.Drawing.Size(220, 21)
        Me.ComboBox_Polices.TabIndex = 7
        Me.ComboBox_Polices.Text = "Verdana"
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(10, 194)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(145, 16)
        Me.Label50.TabIndex = 8
        Me.Label50.Text = "Échelle des images"
        '
        'ComboBox_Echelles
        '
        Me.ComboBox_Echelles.Items.AddRange(New Object() {"Échelle 1 (757 px)", "Échelle 2 (784 px)"})
        Me.ComboBox_Echelles.Location = New System.Drawing.Point(160, 191)
        Me.ComboBox_Echelles.Name = "ComboBox_Echelles"
        Me.ComboBox_Echelles.Size = New System.Drawing.Size(220, 21)
        Me.ComboBox_Echelles.TabIndex = 9
        '
        'Label92
        '
        Me.Label92.Location = New System.Drawing.Point(10, 230)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(300, 16)
        Me.Label92.TabIndex = 10
        Me.Label92.Text = "Dossiers : installation, photos, archives"
        Me.Label92.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'TextBox_Install
        '
        Me.TextBox_Install.Location = New System.Drawing.Point(10, 250)
        Me.TextBox_Install.Name = "TextBox_Install"
        Me.TextBox_Install.Size = New System.Drawing.Size(590, 20)
        Me.TextBox_Install.TabIndex = 11
        Me.TextBox_Install.ReadOnly = True
        '
        'TextBox_Images
        '
        Me.TextBox_Images.Location = New System.Drawing.Point(10, 274)
        Me.TextBox_Images.Name = "TextBox_Images"
        Me.TextBox_Images.Size = New System.Drawing.Size(590, 20)
        Me.TextBox_Images.TabIndex = 12
        Me.TextBox_Images.ReadOnly = True
        '
        'TextBox_Aide
        '
        Me.TextBox_Aide.Location = New System.Drawing.Point(10, 298)
        Me.TextBox_Aide.Name = "TextBox_Aide"
        Me.TextBox_Aide.Size = New System.Drawing.Size(590, 20)
        Me.TextBox_Aide.TabIndex = 13
        Me.TextBox_Aide.ReadOnly = True
        '
        'Menu_Catalogue_Timbre
        '
        Me.Menu_Catalogue_Timbre.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Titre_Timbre, Me.ToolStripSeparator1, Me.ToolStripMenu_Neuf, Me.ToolStripMenu_Oblitéré, Me.ToolStripMenu_AjoutNeuf, Me.ToolStripMenu_AjoutOblitéré, Me.ToolStripMenuItem9, Me.ToolStripMenuItem24, Me.VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem, Me.ToolStripSeparator2, Me.ToolStripMenu_Tous, Me.ToolStripMenu_Rien, Me.ToolStripSeparator3, Me.ToolStripMenuItem17, Me.SupprimerDeLaCollectionToolStripMenuItem, Me.SupprimerToolStripMenuItem1})
        Me.Menu_Catalogue_Timbre.Name = "Menu_Catalogue_Timbre"
        Me.Menu_Catalogue_Timbre.Size = New System.Drawing.Size(300, 356)
        '
        'Titre_Timbre
        '
        Me.Titre_Timbre.Name = "Titre_Timbre"
        Me.Titre_Timbre.Size = New System.Drawing.Size(300, 22)
        Me.Titre_Timbre.Text = "TIMBRE(S) DU CATALOGUE"
        Me.Titre_Timbre.Enabled = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripMenu_Neuf
        '
        Me.ToolStripMenu_Neuf.Name = "ToolStripMenu_Neuf"
        Me.ToolStripMenu_Neuf.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_Neuf.Text = "En collection : 1 neuf"
        '
        'ToolStripMenu_Oblitéré
        '
        Me.ToolStripMenu_Oblitéré.Name = "ToolStripMenu_Oblitéré"
        Me.ToolStripMenu_Oblitéré.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_Oblitéré.Text = "En collection : 1 oblitéré"
        '
        'ToolStripMenu_AjoutNeuf
        '
        Me.ToolStripMenu_AjoutNeuf.Name = "ToolStripMenu_AjoutNeuf"
        Me.ToolStripMenu_AjoutNeuf.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_AjoutNeuf.Text = "Ajouter 1 neuf à la collection"
        '
        'ToolStripMenu_AjoutOblitéré
        '
        Me.ToolStripMenu_AjoutOblitéré.Name = "ToolStripMenu_AjoutOblitéré"
        Me.ToolStripMenu_AjoutOblitéré.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_AjoutOblitéré.Text = "Ajouter 1 oblitéré à la collection"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem18, Me.ToolStripMenuItem26})
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem9.Text = "Ajouter à la MANCOLISTE"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem18.Text = "1 neuf"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem26.Text = "1 oblitéré"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1, Me.Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1})
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem24.Text = "Ajouter à la DISPOLISTE"
        '
        'Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1
        '
        Me.Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.Name = "Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1"
        Me.Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.Size = New System.Drawing.Size(300, 22)
        Me.Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1.Text = "1 neuf"
        '
        'Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1
        '
        Me.Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1.Name = "Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1"
        Me.Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1.Size = New System.Drawing.Size(300, 22)
        Me.Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1.Text = "1 oblitéré"
        '
        'VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem
        '
        Me.VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem.Name = "VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem"
        Me.VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem.Text = "Voir la fiche du timbre dans le catalogue du pays"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripMenu_Tous
        '
        Me.ToolStripMenu_Tous.Name = "ToolStripMenu_Tous"
        Me.ToolStripMenu_Tous.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_Tous.Text = "Tout sélectionner"
        '
        'ToolStripMenu_Rien
        '
        Me.ToolStripMenu_Rien.Name = "ToolStripMenu_Rien"
        Me.ToolStripMenu_Rien.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_Rien.Text = "Inverser la sélection"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem3, Me.ConfirmerToolStripMenuItem3})
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem17.Text = "Supprimer les photos du timbre"
        Me.ToolStripMenuItem17.ToolTipText = "Supprimer les photos recto et verso du timbre sélectionné après confirmation."
        '
        'AnnulerToolStripMenuItem3
        '
        Me.AnnulerToolStripMenuItem3.Name = "AnnulerToolStripMenuItem3"
        Me.AnnulerToolStripMenuItem3.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem3.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem3
        '
        Me.ConfirmerToolStripMenuItem3.Name = "ConfirmerToolStripMenuItem3"
        Me.ConfirmerToolStripMenuItem3.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem3.Text = "Confirmer"
        Me.ConfirmerToolStripMenuItem3.ToolTipText = "ATTENTION : les photos recto et verso du timbre seront supprimées définitivement."
        '
        'SupprimerDeLaCollectionToolStripMenuItem
        '
        Me.SupprimerDeLaCollectionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem1, Me.ConfirmerToolStripMenuItem1})
        Me.SupprimerDeLaCollectionToolStripMenuItem.Name = "SupprimerDeLaCollectionToolStripMenuItem"
        Me.SupprimerDeLaCollectionToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.SupprimerDeLaCollectionToolStripMenuItem.Text = "Supprimer de la collection"
        '
        'AnnulerToolStripMenuItem1
        '
        Me.AnnulerToolStripMenuItem1.Name = "AnnulerToolStripMenuItem1"
        Me.AnnulerToolStripMenuItem1.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem1.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem1
        '
        Me.ConfirmerToolStripMenuItem1.Name = "ConfirmerToolStripMenuItem1"
        Me.ConfirmerToolStripMenuItem1.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem1.Text = "Confirmer"
        '
        'SupprimerToolStripMenuItem1
        '
        Me.SupprimerToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem4, Me.ConfirmerToolStripMenuItem4})
        Me.SupprimerToolStripMenuItem1.Name = "SupprimerToolStripMenuItem1"
        Me.SupprimerToolStripMenuItem1.Size = New System.Drawing.Size(300, 22)
        Me.SupprimerToolStripMenuItem1.Text = "Supprimer du catalogue et des collections"
        '
        'AnnulerToolStripMenuItem4
        '
        Me.AnnulerToolStripMenuItem4.Name = "AnnulerToolStripMenuItem4"
        Me.AnnulerToolStripMenuItem4.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem4.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem4
        '
        Me.ConfirmerToolStripMenuItem4.Name = "ConfirmerToolStripMenuItem4"
        Me.ConfirmerToolStripMenuItem4.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem4.Text = "Confirmer"
        '
        'Menu_Collection_Timbre
        '
        Me.Menu_Collection_Timbre.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Titre_Timbre2, Me.ToolStripSeparator4, Me.ToolStripMenu_Neuf2, Me.ToolStripMenu_Oblitéré2, Me.ToolStripMenu_AjoutNeuf2, Me.ToolStripMenu_AjoutOblitéré2, Me.EnleverUnTimbreNeufNToolStripMenuItem, Me.SoustraireUnTimbreOblitéréOblToolStripMenuItem, Me.ToolStripMenuItem12, Me.AffecterLesPrixÀLaCollectionToolStripMenuItem, Me.ToolStripMenuItem43, Me.ToolStripSeparator5, Me.ToolStripMenuItem8, Me.ToolStripMenu_Inverser, Me.ToolStripSeparator6, Me.ToolStripMenu_Manquant2})
        Me.Menu_Collection_Timbre.Name = "Menu_Collection_Timbre"
        Me.Menu_Collection_Timbre.Size = New System.Drawing.Size(300, 356)
        '
        'Titre_Timbre2
        '
        Me.Titre_Timbre2.Name = "Titre_Timbre2"
        Me.Titre_Timbre2.Size = New System.Drawing.Size(300, 22)
        Me.Titre_Timbre2.Text = "TIMBRE(S) DE LA LISTE"
        Me.Titre_Timbre2.Enabled = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripMenu_Neuf2
        '
        Me.ToolStripMenu_Neuf2.Name = "ToolStripMenu_Neuf2"
        Me.ToolStripMenu_Neuf2.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_Neuf2.Text = "Quantité : 1 neuf"
        '
        'ToolStripMenu_Oblitéré2
        '
        Me.ToolStripMenu_Oblitéré2.Name = "ToolStripMenu_Oblitéré2"
        Me.ToolStripMenu_Oblitéré2.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_Oblitéré2.Text = "Quantité : 1 oblitéré"
        '
        'ToolStripMenu_AjoutNeuf2
        '
        Me.ToolStripMenu_AjoutNeuf2.Name = "ToolStripMenu_AjoutNeuf2"
        Me.ToolStripMenu_AjoutNeuf2.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_AjoutNeuf2.Text = "Ajouter 1 neuf"
        '
        'ToolStripMenu_AjoutOblitéré2
        '
        Me.ToolStripMenu_AjoutOblitéré2.Name = "ToolStripMenu_AjoutOblitéré2"
        Me.ToolStripMenu_AjoutOblitéré2.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_AjoutOblitéré2.Text = "Ajouter 1 oblitéré"
        '
        'EnleverUnTimbreNeufNToolStripMenuItem
        '
        Me.EnleverUnTimbreNeufNToolStripMenuItem.Name = "EnleverUnTimbreNeufNToolStripMenuItem"
        Me.EnleverUnTimbreNeufNToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.EnleverUnTimbreNeufNToolStripMenuItem.Text = "Enlever 1 neuf"
        '
        'SoustraireUnTimbreOblitéréOblToolStripMenuItem
        '
        Me.SoustraireUnTimbreOblitéréOblToolStripMenuItem.Name = "SoustraireUnTimbreOblitéréOblToolStripMenuItem"
        Me.SoustraireUnTimbreOblitéréOblToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.SoustraireUnTimbreOblitéréOblToolStripMenuItem.Text = "Enlever 1 oblitéré"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16})
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem12.Text = "Qualité"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem13.Text = "Neuf **"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem14.Text = "Neuf *"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem15.Text = "Oblitéré"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem16.Text = "Défectueux"
        '
        'AffecterLesPrixÀLaCollectionToolStripMenuItem
        '
        Me.AffecterLesPrixÀLaCollectionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox2, Me.ToolStripSeparator7, Me.AnnulerToolStripMenuItem10, Me.ConfirmerToolStripMenuItem10})
        Me.AffecterLesPrixÀLaCollectionToolStripMenuItem.Name = "AffecterLesPrixÀLaCollectionToolStripMenuItem"
        Me.AffecterLesPrixÀLaCollectionToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.AffecterLesPrixÀLaCollectionToolStripMenuItem.Text = "Affecter une valeur aux timbres"
        '
        'ToolStripComboBox2
        '
        Me.ToolStripComboBox2.Items.AddRange(New Object() {"À la valeur faciale", "À 100 % de la cote", "À 90 % de la cote", "À 75 % de la cote", "À 66,7 % de la cote", "À 50 % de la cote", "À 33,3 % de la cote", "À 25 % de la cote", "À 10 % de la cote", "À 0 % de la cote"})
        Me.ToolStripComboBox2.DropDownWidth = 180
        Me.ToolStripComboBox2.Name = "ToolStripComboBox2"
        Me.ToolStripComboBox2.Size = New System.Drawing.Size(180, 23)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(296, 6)
        '
        'AnnulerToolStripMenuItem10
        '
        Me.AnnulerToolStripMenuItem10.Name = "AnnulerToolStripMenuItem10"
        Me.AnnulerToolStripMenuItem10.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem10.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem10
        '
        Me.ConfirmerToolStripMenuItem10.Name = "ConfirmerToolStripMenuItem10"
        Me.ConfirmerToolStripMenuItem10.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem10.Text = "Confirmer"
        '
        'ToolStripMenuItem43
        '
        Me.ToolStripMenuItem43.Name = "ToolStripMenuItem43"
        Me.ToolStripMenuItem43.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem43.Text = "Voir la fiche du timbre dans le catalogue du pays"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem8.Text = "Tout sélectionner"
        '
        'ToolStripMenu_Inverser
        '
        Me.ToolStripMenu_Inverser.Name = "ToolStripMenu_Inverser"
        Me.ToolStripMenu_Inverser.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_Inverser.Text = "Inverser la sélection"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripMenu_Manquant2
        '
        Me.ToolStripMenu_Manquant2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5, Me.ToolStripMenuItem19, Me.ToolStripMenuItem25})
        Me.ToolStripMenu_Manquant2.Name = "ToolStripMenu_Manquant2"
        Me.ToolStripMenu_Manquant2.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_Manquant2.Text = "Retirer les timbres de la liste"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem2, Me.ConfirmerToolStripMenuItem2})
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem5.Text = "de la Collection"
        '
        'AnnulerToolStripMenuItem2
        '
        Me.AnnulerToolStripMenuItem2.Name = "AnnulerToolStripMenuItem2"
        Me.AnnulerToolStripMenuItem2.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem2.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem2
        '
        Me.ConfirmerToolStripMenuItem2.Name = "ConfirmerToolStripMenuItem2"
        Me.ConfirmerToolStripMenuItem2.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem2.Text = "Confirmer"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem23})
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem19.Text = "de la MANCOLISTE"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem23.Text = "Confirmer"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem27})
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem25.Text = "de la DISPOLISTE"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem27.Text = "Confirmer"
        '
        'Menu_Catalogue_Année
        '
        Me.Menu_Catalogue_Année.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Titre_Année, Me.ToolStripSeparator8, Me.ToolStripMenu_AnnéeNeuf, Me.ToolStripMenu_AnnéeOblitéré, Me.ToolStripMenuItem3, Me.ToolStripMenuItem11, Me.DANSLADISPOLISTEToolStripMenuItem, Me.ToolStripMenuItem29, Me.MarquerLesImagesCommepersonnellesToolStripMenuItem, Me.ToolStripSeparator9, Me.ToolStripMenuItem2, Me.ToolStripMenuItem30, Me.ToolStripMenuItem10, Me.SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem, Me.DANSLESCATALOGUESToolStripMenuItem})
        Me.Menu_Catalogue_Année.Name = "Menu_Catalogue_Année"
        Me.Menu_Catalogue_Année.Size = New System.Drawing.Size(300, 334)
        '
        'Titre_Année
        '
        Me.Titre_Année.Name = "Titre_Année"
        Me.Titre_Année.Size = New System.Drawing.Size(300, 22)
        Me.Titre_Année.Text = "ANNÉE(S) SÉLECTIONNÉE(S)"
        Me.Titre_Année.Enabled = False
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripMenu_AnnéeNeuf
        '
        Me.ToolStripMenu_AnnéeNeuf.Name = "ToolStripMenu_AnnéeNeuf"
        Me.ToolStripMenu_AnnéeNeuf.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_AnnéeNeuf.Text = "Toute l'année en collection : 1 neuf"
        '
        'ToolStripMenu_AnnéeOblitéré
        '
        Me.ToolStripMenu_AnnéeOblitéré.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem6})
        Me.ToolStripMenu_AnnéeOblitéré.Name = "ToolStripMenu_AnnéeOblitéré"
        Me.ToolStripMenu_AnnéeOblitéré.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenu_AnnéeOblitéré.Text = "Toute l'année en collection : 1 oblitéré"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem6.Text = "Confirmer"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem20, Me.ToolStripMenuItem7})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem3.Text = "Manquants de l'année vers la MANCOLISTE"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem20.Text = "Manquants en neuf"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem7.Text = "Manquants en oblitéré"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem32, Me.ToolStripMenuItem33})
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem11.Text = "MANCOLISTE : toute l'année"
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem32.Text = "+ 1 neuf"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem33.Text = "+ 1 oblitéré"
        '
        'DANSLADISPOLISTEToolStripMenuItem
        '
        Me.DANSLADISPOLISTEToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem21, Me.DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem, Me.DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem})
        Me.DANSLADISPOLISTEToolStripMenuItem.Name = "DANSLADISPOLISTEToolStripMenuItem"
        Me.DANSLADISPOLISTEToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.DANSLADISPOLISTEToolStripMenuItem.Text = "Déplacer les doubles dans la DISPOLISTE"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem21.Text = "Tous les doubles"
        '
        'DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem
        '
        Me.DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.Name = "DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem"
        Me.DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem.Text = "Doubles neufs"
        '
        'DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem
        '
        Me.DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem.Name = "DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem"
        Me.DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem.Text = "Doubles oblitérés"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AjouterUnNeufNEnDispolisteToolStripMenuItem, Me.ToolStripMenuItem28})
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem29.Text = "DISPOLISTE : toute l'année"
        '
        'AjouterUnNeufNEnDispolisteToolStripMenuItem
        '
        Me.AjouterUnNeufNEnDispolisteToolStripMenuItem.Name = "AjouterUnNeufNEnDispolisteToolStripMenuItem"
        Me.AjouterUnNeufNEnDispolisteToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.AjouterUnNeufNEnDispolisteToolStripMenuItem.Text = "+ 1 neuf"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        Me.ToolStripMenuItem28.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem28.Text = "+ 1 oblitéré"
        '
        'MarquerLesImagesCommepersonnellesToolStripMenuItem
        '
        Me.MarquerLesImagesCommepersonnellesToolStripMenuItem.Name = "MarquerLesImagesCommepersonnellesToolStripMenuItem"
        Me.MarquerLesImagesCommepersonnellesToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.MarquerLesImagesCommepersonnellesToolStripMenuItem.Text = "Marquer les images comme personnelles"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem22})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem2.Text = "Supprimer les années de la MANCOLISTE"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem22.Text = "Confirmer"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem31})
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem30.Text = "Supprimer les années de la DISPOLISTE"
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem31.Text = "Confirmer"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem6, Me.ConfirmerToolStripMenuItem6})
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem10.Text = "Supprimer les années de la Collection"
        '
        'AnnulerToolStripMenuItem6
        '
        Me.AnnulerToolStripMenuItem6.Name = "AnnulerToolStripMenuItem6"
        Me.AnnulerToolStripMenuItem6.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem6.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem6
        '
        Me.ConfirmerToolStripMenuItem6.Name = "ConfirmerToolStripMenuItem6"
        Me.ConfirmerToolStripMenuItem6.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem6.Text = "Confirmer"
        '
        'SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem
        '
        Me.SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem5, Me.ConfirmerToolStripMenuItem5})
        Me.SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem.Name = "SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem"
        Me.SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem.Text = "Supprimer les années du catalogue et des collections"
        '
        'AnnulerToolStripMenuItem5
        '
        Me.AnnulerToolStripMenuItem5.Name = "AnnulerToolStripMenuItem5"
        Me.AnnulerToolStripMenuItem5.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem5.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem5
        '
        Me.ConfirmerToolStripMenuItem5.Name = "ConfirmerToolStripMenuItem5"
        Me.ConfirmerToolStripMenuItem5.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem5.Text = "Confirmer"
        '
        'DANSLESCATALOGUESToolStripMenuItem
        '
        Me.DANSLESCATALOGUESToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem7, Me.ConfirmerToolStripMenuItem7, Me.DANSLADISPOLISTEToolStripMenuItem1})
        Me.DANSLESCATALOGUESToolStripMenuItem.Name = "DANSLESCATALOGUESToolStripMenuItem"
        Me.DANSLESCATALOGUESToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.DANSLESCATALOGUESToolStripMenuItem.Text = "Dupliquer dans les catalogues"
        '
        'AnnulerToolStripMenuItem7
        '
        Me.AnnulerToolStripMenuItem7.Name = "AnnulerToolStripMenuItem7"
        Me.AnnulerToolStripMenuItem7.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem7.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem7
        '
        Me.ConfirmerToolStripMenuItem7.Name = "ConfirmerToolStripMenuItem7"
        Me.ConfirmerToolStripMenuItem7.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem7.Text = "Confirmer"
        '
        'DANSLADISPOLISTEToolStripMenuItem1
        '
        Me.DANSLADISPOLISTEToolStripMenuItem1.Name = "DANSLADISPOLISTEToolStripMenuItem1"
        Me.DANSLADISPOLISTEToolStripMenuItem1.Size = New System.Drawing.Size(300, 22)
        Me.DANSLADISPOLISTEToolStripMenuItem1.Text = "Dans la DISPOLISTE"
        '
        'Menu_Grille_Timbre
        '
        Me.Menu_Grille_Timbre.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripGrille_Afficher, Me.ToolStripGrille_AjoutNeuf, Me.ToolStripGrille_AjoutOblit, Me.ModifierLePrixDAchatUnitaireToolStripMenuItem, Me.ToolStripSeparator10, Me.ToolStripGrille_NeufTous, Me.ToolStripGrille_OblitTous, Me.ToolStripSeparator11, Me.ToolStripGrille_SoustraireNeufTous, Me.ToolStripGrille_SoustraireOblitTous, Me.ToolStripMenuItem36})
        Me.Menu_Grille_Timbre.Name = "Menu_Grille_Timbre"
        Me.Menu_Grille_Timbre.Size = New System.Drawing.Size(300, 246)
        '
        'ToolStripGrille_Afficher
        '
        Me.ToolStripGrille_Afficher.Name = "ToolStripGrille_Afficher"
        Me.ToolStripGrille_Afficher.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripGrille_Afficher.Text = "Afficher la fiche du timbre"
        '
        'ToolStripGrille_AjoutNeuf
        '
        Me.ToolStripGrille_AjoutNeuf.Name = "ToolStripGrille_AjoutNeuf"
        Me.ToolStripGrille_AjoutNeuf.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripGrille_AjoutNeuf.Text = "Ajouter 1 neuf"
        '
        'ToolStripGrille_AjoutOblit
        '
        Me.ToolStripGrille_AjoutOblit.Name = "ToolStripGrille_AjoutOblit"
        Me.ToolStripGrille_AjoutOblit.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripGrille_AjoutOblit.Text = "Ajouter 1 oblitéré"
        '
        'ModifierLePrixDAchatUnitaireToolStripMenuItem
        '
        Me.ModifierLePrixDAchatUnitaireToolStripMenuItem.Name = "ModifierLePrixDAchatUnitaireToolStripMenuItem"
        Me.ModifierLePrixDAchatUnitaireToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.ModifierLePrixDAchatUnitaireToolStripMenuItem.Text = "Modifier le prix d'achat unitaire"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripGrille_NeufTous
        '
        Me.ToolStripGrille_NeufTous.Name = "ToolStripGrille_NeufTous"
        Me.ToolStripGrille_NeufTous.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripGrille_NeufTous.Text = "Ajouter 1 neuf à tous les timbres affichés"
        '
        'ToolStripGrille_OblitTous
        '
        Me.ToolStripGrille_OblitTous.Name = "ToolStripGrille_OblitTous"
        Me.ToolStripGrille_OblitTous.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripGrille_OblitTous.Text = "Ajouter 1 oblitéré à tous les timbres affichés"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(296, 6)
        '
        'ToolStripGrille_SoustraireNeufTous
        '
        Me.ToolStripGrille_SoustraireNeufTous.Name = "ToolStripGrille_SoustraireNeufTous"
        Me.ToolStripGrille_SoustraireNeufTous.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripGrille_SoustraireNeufTous.Text = "Enlever 1 neuf à tous les timbres affichés"
        '
        'ToolStripGrille_SoustraireOblitTous
        '
        Me.ToolStripGrille_SoustraireOblitTous.Name = "ToolStripGrille_SoustraireOblitTous"
        Me.ToolStripGrille_SoustraireOblitTous.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripGrille_SoustraireOblitTous.Text = "Enlever 1 oblitéré à tous les timbres affichés"
        '
        'ToolStripMenuItem36
        '
        Me.ToolStripMenuItem36.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox1, Me.AnnulerToolStripMenuItem9, Me.ConfirmerToolStripMenuItem9})
        Me.ToolStripMenuItem36.Name = "ToolStripMenuItem36"
        Me.ToolStripMenuItem36.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem36.Text = "Affecter une valeur aux timbres affichés"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.Items.AddRange(New Object() {"À la valeur faciale", "À 100 % de la cote", "À 90 % de la cote", "À 75 % de la cote", "À 66,7 % de la cote", "À 50 % de la cote", "À 33,3 % de la cote", "À 25 % de la cote", "À 10 % de la cote", "À 0 % de la cote"})
        Me.ToolStripComboBox1.DropDownWidth = 180
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(180, 23)
        '
        'AnnulerToolStripMenuItem9
        '
        Me.AnnulerToolStripMenuItem9.Name = "AnnulerToolStripMenuItem9"
        Me.AnnulerToolStripMenuItem9.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem9.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem9
        '
        Me.ConfirmerToolStripMenuItem9.Name = "ConfirmerToolStripMenuItem9"
        Me.ConfirmerToolStripMenuItem9.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem9.Text = "Confirmer"
        '
        'Picture_ContextMenuStrip
        '
        Me.Picture_ContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Picture_ContextMenuStrip4, Me.Picture_ContextMenuStrip2, Me.CopierImageToolStripMenuItem, Me.Picture_ContextMenuStrip3})
        Me.Picture_ContextMenuStrip.Name = "Picture_ContextMenuStrip"
        Me.Picture_ContextMenuStrip.Size = New System.Drawing.Size(300, 92)
        '
        'Picture_ContextMenuStrip4
        '
        Me.Picture_ContextMenuStrip4.Name = "Picture_ContextMenuStrip4"
        Me.Picture_ContextMenuStrip4.Size = New System.Drawing.Size(300, 22)
        Me.Picture_ContextMenuStrip4.Text = "Affecter une image au timbre ..."
        '
        'Picture_ContextMenuStrip2
        '
        Me.Picture_ContextMenuStrip2.Name = "Picture_ContextMenuStrip2"
        Me.Picture_ContextMenuStrip2.Size = New System.Drawing.Size(300, 22)
        Me.Picture_ContextMenuStrip2.Text = "Coller l'image du presse-papiers"
        '
        'CopierImageToolStripMenuItem
        '
        Me.CopierImageToolStripMenuItem.Name = "CopierImageToolStripMenuItem"
        Me.CopierImageToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.CopierImageToolStripMenuItem.Text = "Copier l'image"
        '
        'Picture_ContextMenuStrip3
        '
        Me.Picture_ContextMenuStrip3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem37, Me.ToolStripMenuItem40, Me.Picture_ContextMenuStrip1})
        Me.Picture_ContextMenuStrip3.Name = "Picture_ContextMenuStrip3"
        Me.Picture_ContextMenuStrip3.Size = New System.Drawing.Size(300, 22)
        Me.Picture_ContextMenuStrip3.Text = "Supprimer les images"
        '
        'ToolStripMenuItem37
        '
        Me.ToolStripMenuItem37.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem38, Me.ToolStripMenuItem39})
        Me.ToolStripMenuItem37.Name = "ToolStripMenuItem37"
        Me.ToolStripMenuItem37.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem37.Text = "Recto"
        '
        'ToolStripMenuItem38
        '
        Me.ToolStripMenuItem38.Name = "ToolStripMenuItem38"
        Me.ToolStripMenuItem38.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem38.Text = "Annuler"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem39.Text = "Confirmer"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem41, Me.ToolStripMenuItem42})
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem40.Text = "Verso"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem41.Text = "Annuler"
        '
        'ToolStripMenuItem42
        '
        Me.ToolStripMenuItem42.Name = "ToolStripMenuItem42"
        Me.ToolStripMenuItem42.Size = New System.Drawing.Size(300, 22)
        Me.ToolStripMenuItem42.Text = "Confirmer"
        '
        'Picture_ContextMenuStrip1
        '
        Me.Picture_ContextMenuStrip1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem8, Me.ConfirmerToolStripMenuItem8})
        Me.Picture_ContextMenuStrip1.Name = "Picture_ContextMenuStrip1"
        Me.Picture_ContextMenuStrip1.Size = New System.Drawing.Size(300, 22)
        Me.Picture_ContextMenuStrip1.Text = "Recto et verso"
        '
        'AnnulerToolStripMenuItem8
        '
        Me.AnnulerToolStripMenuItem8.Name = "AnnulerToolStripMenuItem8"
        Me.AnnulerToolStripMenuItem8.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem8.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem8
        '
        Me.ConfirmerToolStripMenuItem8.Name = "ConfirmerToolStripMenuItem8"
        Me.ConfirmerToolStripMenuItem8.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem8.Text = "Confirmer"
        '
        'ComboBox_ContextMenuStrip
        '
        Me.ComboBox_ContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBox_ContextMenuStrip1, Me.ComboBox_ContextMenuStrip2, Me.ComboBox_ContextMenuStrip3, Me.ComboBox_ContextMenuStrip4, Me.ComboBox_ContextMenuStrip5, Me.ComboBox_ContextMenuStrip6, Me.ComboBox_ContextMenuStrip7})
        Me.ComboBox_ContextMenuStrip.Name = "ComboBox_ContextMenuStrip"
        Me.ComboBox_ContextMenuStrip.Size = New System.Drawing.Size(300, 158)
        '
        'ComboBox_ContextMenuStrip1
        '
        Me.ComboBox_ContextMenuStrip1.Name = "ComboBox_ContextMenuStrip1"
        Me.ComboBox_ContextMenuStrip1.Size = New System.Drawing.Size(300, 22)
        Me.ComboBox_ContextMenuStrip1.Text = "CHAMP DE LA FICHE"
        Me.ComboBox_ContextMenuStrip1.Enabled = False
        '
        'ComboBox_ContextMenuStrip2
        '
        Me.ComboBox_ContextMenuStrip2.Name = "ComboBox_ContextMenuStrip2"
        Me.ComboBox_ContextMenuStrip2.Size = New System.Drawing.Size(300, 22)
        Me.ComboBox_ContextMenuStrip2.Text = "Appliquer ce champ aux timbres sélectionnés"
        '
        'ComboBox_ContextMenuStrip3
        '
        Me.ComboBox_ContextMenuStrip3.Name = "ComboBox_ContextMenuStrip3"
        Me.ComboBox_ContextMenuStrip3.Size = New System.Drawing.Size(300, 22)
        Me.ComboBox_ContextMenuStrip3.Text = "Copier"
        '
        'ComboBox_ContextMenuStrip4
        '
        Me.ComboBox_ContextMenuStrip4.Name = "ComboBox_ContextMenuStrip4"
        Me.ComboBox_ContextMenuStrip4.Size = New System.Drawing.Size(300, 22)
        Me.ComboBox_ContextMenuStrip4.Text = "Coller"
        '
        'ComboBox_ContextMenuStrip5
        '
        Me.ComboBox_ContextMenuStrip5.Name = "ComboBox_ContextMenuStrip5"
        Me.ComboBox_ContextMenuStrip5.Size = New System.Drawing.Size(300, 22)
        Me.ComboBox_ContextMenuStrip5.Text = "Effacer"
        '
        'ComboBox_ContextMenuStrip6
        '
        Me.ComboBox_ContextMenuStrip6.Name = "ComboBox_ContextMenuStrip6"
        Me.ComboBox_ContextMenuStrip6.Size = New System.Drawing.Size(300, 22)
        Me.ComboBox_ContextMenuStrip6.Text = "Majuscules"
        '
        'ComboBox_ContextMenuStrip7
        '
        Me.ComboBox_ContextMenuStrip7.Name = "ComboBox_ContextMenuStrip7"
        Me.ComboBox_ContextMenuStrip7.Size = New System.Drawing.Size(300, 22)
        Me.ComboBox_ContextMenuStrip7.Text = "Minuscules"
        '
        'Bouton_ContextMenuStrip
        '
        Me.Bouton_ContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerToolStripMenuItem, Me.ConfirmerToolStripMenuItem})
        Me.Bouton_ContextMenuStrip.Name = "Bouton_ContextMenuStrip"
        Me.Bouton_ContextMenuStrip.Size = New System.Drawing.Size(300, 48)
        '
        'AnnulerToolStripMenuItem
        '
        Me.AnnulerToolStripMenuItem.Name = "AnnulerToolStripMenuItem"
        Me.AnnulerToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.AnnulerToolStripMenuItem.Text = "Annuler"
        '
        'ConfirmerToolStripMenuItem
        '
        Me.ConfirmerToolStripMenuItem.Name = "ConfirmerToolStripMenuItem"
        Me.ConfirmerToolStripMenuItem.Size = New System.Drawing.Size(300, 22)
        Me.ConfirmerToolStripMenuItem.Text = "Confirmer"
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.HeaderText = ""
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        '
        'DataGridViewImageColumn2
        '
        Me.DataGridViewImageColumn2.HeaderText = ""
        Me.DataGridViewImageColumn2.Name = "DataGridViewImageColumn2"
        '
        'DataGridViewImageColumn3
        '
        Me.DataGridViewImageColumn3.HeaderText = ""
        Me.DataGridViewImageColumn3.Name = "DataGridViewImageColumn3"
        '
        'DataGridViewImageColumn4
        '
        Me.DataGridViewImageColumn4.HeaderText = ""
        Me.DataGridViewImageColumn4.Name = "DataGridViewImageColumn4"
        '
        'DataGridViewImageColumn5
        '
        Me.DataGridViewImageColumn5.HeaderText = ""
        Me.DataGridViewImageColumn5.Name = "DataGridViewImageColumn5"
        '
        'DataGridViewImageColumn6
        '
        Me.DataGridViewImageColumn6.HeaderText = ""
        Me.DataGridViewImageColumn6.Name = "DataGridViewImageColumn6"
        '
        'DataGridViewImageColumn7
        '
        Me.DataGridViewImageColumn7.HeaderText = ""
        Me.DataGridViewImageColumn7.Name = "DataGridViewImageColumn7"
        '
        'DataGridViewImageColumn8
        '
        Me.DataGridViewImageColumn8.HeaderText = ""
        Me.DataGridViewImageColumn8.Name = "DataGridViewImageColumn8"
        '
        'DataGridViewImageColumn9
        '
        Me.DataGridViewImageColumn9.HeaderText = ""
        Me.DataGridViewImageColumn9.Name = "DataGridViewImageColumn9"
        '
        'Collector
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1264, 761)
        Me.Controls.Add(Me.Label_ExportMC)
        Me.Controls.Add(Me.Bouton_Pleinecran)
        Me.Controls.Add(Me.WebBrowser_Diaporama)
        Me.Controls.Add(Me.Onglets)
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "Collector"
        Me.Text = "PHILA-Collector"
        Me.Bouton_ContextMenuStrip.ResumeLayout(False)
        Me.ComboBox_ContextMenuStrip.ResumeLayout(False)
        Me.Picture_ContextMenuStrip.ResumeLayout(False)
        Me.Menu_Grille_Timbre.ResumeLayout(False)
        Me.Menu_Catalogue_Année.ResumeLayout(False)
        Me.Menu_Collection_Timbre.ResumeLayout(False)
        Me.Menu_Catalogue_Timbre.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl_Configuration.ResumeLayout(False)
        Me.Collections.ResumeLayout(False)
        Me.Collections.PerformLayout()
        Me.Base.ResumeLayout(False)
        Me.Base.PerformLayout()
        Me.TabControl_Bdd.ResumeLayout(False)
        CType(Me.PictureBox_Avatar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Internet_Info.ResumeLayout(False)
        Me.Panel_Internet_Info.PerformLayout()
        CType(Me.DataGridView_BddImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNewImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel_Resizing.ResumeLayout(False)
        Me.Panel_Resizing.PerformLayout()
        CType(Me.Réglages_ImageRet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar_Pinceau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbCompression, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbRotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox29, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.PictureBox28, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.TrackBar_Durée, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Sélections.ResumeLayout(False)
        Me.Panel_Sélections.PerformLayout()
        Me.Panel_Année_Album.ResumeLayout(False)
        Me.Panel_Année_Album.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage_Afficher.ResumeLayout(False)
        Me.TabPage_Afficher.PerformLayout()
        Me.TabPage_Timbre.ResumeLayout(False)
        Me.TabPage_Timbre.PerformLayout()
        Me.TabPagePhotos.ResumeLayout(False)
        Me.TabPagePhotos.PerformLayout()
        Me.TabPageAlbumVirtuel.ResumeLayout(False)
        Me.TabPageAlbumVirtuel.PerformLayout()
        Me.TabControl_Albums.ResumeLayout(False)
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.Picture_Plus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture_Moins, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.PictureAlignHautBas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.Panel_Options.ResumeLayout(False)
        Me.Panel_Options.PerformLayout()
        CType(Me.DataGrid_Activités, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid_Listes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Vignette, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Pochette, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Pochette.ResumeLayout(False)
        Me.Panel_Pochette.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel_Pochette2.ResumeLayout(False)
        Me.Panel_Pochette2.PerformLayout()
        Me.Panel_Dispoliste.ResumeLayout(False)
        Me.Panel_Dispoliste.PerformLayout()
        Me.Panel_Mancoliste.ResumeLayout(False)
        Me.Panel_Mancoliste.PerformLayout()
        Me.Panel_Collection.ResumeLayout(False)
        Me.Panel_Collection.PerformLayout()
        CType(Me.PictureBox_Gestion_Catalogue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Possession, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.PictureBox24, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.PictureBox23, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.PictureBox_Drapeau1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox21, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Zoom2.ResumeLayout(False)
        Me.Panel_Zoom2.PerformLayout()
        Me.Panel_Images.ResumeLayout(False)
        Me.Panel_Images.PerformLayout()
        CType(Me.PictureBox_Timbre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Zoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Zoom.ResumeLayout(False)
        Me.Panel_Zoom.PerformLayout()
        Me.GroupBox_Info.ResumeLayout(False)
        Me.GroupBox_Info.PerformLayout()
        Me.TabPage_Album.ResumeLayout(False)
        Me.TabPage_Album.PerformLayout()
        Me.TabPage_Gérer.ResumeLayout(False)
        Me.TabPage_Gérer.PerformLayout()
        Me.TabPage_Fiche.ResumeLayout(False)
        Me.TabPage_Fiche.PerformLayout()
        Me.TabControl_Fiche.ResumeLayout(False)
        Me.Panel_CMD.ResumeLayout(False)
        Me.Panel_CMD.PerformLayout()
        Me.GroupBox_Admin.ResumeLayout(False)
        Me.GroupBox_Admin.PerformLayout()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Catalogues, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Mise_A_Jour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Evaluation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Accueil, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Accueil.ResumeLayout(False)
        Me.Panel_Accueil.PerformLayout()
        Me.TabPageImport.ResumeLayout(False)
        Me.TabPageImport.PerformLayout()
        Me.TabPagePartager.ResumeLayout(False)
        Me.TabPagePartager.PerformLayout()
        Me.TabPageRetoucher.ResumeLayout(False)
        Me.TabPageRetoucher.PerformLayout()
        Me.TabPageAide.ResumeLayout(False)
        Me.TabPageAide.PerformLayout()
        Me.TabPageAlbums.ResumeLayout(False)
        Me.TabPageAlbums.PerformLayout()
        Me.TabPageBudget.ResumeLayout(False)
        Me.TabPageBudget.PerformLayout()
        Me.TabPageRecherches.ResumeLayout(False)
        Me.TabPageRecherches.PerformLayout()
        Me.TabPageCatalogue.ResumeLayout(False)
        Me.TabPageCatalogue.PerformLayout()
        Me.TabPageAccueil.ResumeLayout(False)
        Me.TabPageAccueil.PerformLayout()
        Me.Onglets.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
