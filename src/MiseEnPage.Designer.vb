Partial Class MiseEnPage
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MiseEnPage))
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox_LHTexte = New System.Windows.Forms.TextBox()
        Me.Liste_Textes = New System.Windows.Forms.ListBox()
        Me.Liste_Timbres_Page = New System.Windows.Forms.ListBox()
        Me.TextBox_XYTexte = New System.Windows.Forms.TextBox()
        Me.Bouton_ModTexte = New System.Windows.Forms.Button()
        Me.TextBox_Prochain = New System.Windows.Forms.TextBox()
        Me.ComboBox_Pas = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Taille = New System.Windows.Forms.ComboBox()
        Me.TextBox_Texte = New System.Windows.Forms.TextBox()
        Me.cbSouligné = New System.Windows.Forms.CheckBox()
        Me.cbItalique = New System.Windows.Forms.CheckBox()
        Me.cbGras = New System.Windows.Forms.CheckBox()
        Me.ListBox_Couleur = New System.Windows.Forms.ListBox()
        Me.Bouton_AjoutTexte = New System.Windows.Forms.Button()
        Me.Bouton_SupTexte = New System.Windows.Forms.Button()
        Me.Bouton_CopieTexte = New System.Windows.Forms.Button()
        Me.Label_ErreurTexte = New System.Windows.Forms.Label()
        Me.cbDroite = New System.Windows.Forms.CheckBox()
        Me.cbCentre = New System.Windows.Forms.CheckBox()
        Me.cbGauche = New System.Windows.Forms.CheckBox()
        Me.PictureBox_Possession = New System.Windows.Forms.PictureBox()
        Me.PictureAlignVertical = New System.Windows.Forms.PictureBox()
        Me.PictureAlignCentre = New System.Windows.Forms.PictureBox()
        Me.PictureAlignBas = New System.Windows.Forms.PictureBox()
        Me.PictureAlignDroite = New System.Windows.Forms.PictureBox()
        Me.PictureBas = New System.Windows.Forms.PictureBox()
        Me.PictureDroite = New System.Windows.Forms.PictureBox()
        Me.PictureGauche = New System.Windows.Forms.PictureBox()
        Me.PictureHaut = New System.Windows.Forms.PictureBox()
        Me.PictureAlignGauche = New System.Windows.Forms.PictureBox()
        Me.PictureAlignHaut = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox_Possession, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureAlignVertical, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureAlignCentre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureAlignBas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureAlignDroite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureDroite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureGauche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureHaut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureAlignGauche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureAlignHaut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(366, 153)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(31, 18)
        Me.Label9.TabIndex = 73
        Me.Label9.Text = "Pas"
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(510, 153)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 18)
        Me.Label12.TabIndex = 72
        Me.Label12.Text = "Taille"
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(244, 39)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(55, 18)
        Me.Label13.TabIndex = 71
        Me.Label13.Text = "Suivant"
        '
        'TextBox_LHTexte
        '
        Me.TextBox_LHTexte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox_LHTexte.BackColor = System.Drawing.Color.LemonChiffon
        Me.TextBox_LHTexte.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox_LHTexte.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_LHTexte.ForeColor = System.Drawing.Color.Maroon
        Me.TextBox_LHTexte.Location = New System.Drawing.Point(56, 160)
        Me.TextBox_LHTexte.MaxLength = 50
        Me.TextBox_LHTexte.Name = "TextBox_LHTexte"
        Me.TextBox_LHTexte.Size = New System.Drawing.Size(64, 21)
        Me.TextBox_LHTexte.TabIndex = 74
        Me.TextBox_LHTexte.TabStop = False
        Me.TextBox_LHTexte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TextBox_LHTexte.Visible = False
        '
        'Liste_Textes
        '
        Me.Liste_Textes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Liste_Textes.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.Liste_Textes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Liste_Textes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Liste_Textes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Liste_Textes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Liste_Textes.FormattingEnabled = True
        Me.Liste_Textes.ItemHeight = 17
        Me.Liste_Textes.Location = New System.Drawing.Point(6, 39)
        Me.Liste_Textes.Name = "Liste_Textes"
        Me.Liste_Textes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Liste_Textes.Size = New System.Drawing.Size(90, 121)
        Me.Liste_Textes.TabIndex = 1
        '
        'Liste_Timbres_Page
        '
        Me.Liste_Timbres_Page.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Liste_Timbres_Page.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.Liste_Timbres_Page.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Liste_Timbres_Page.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Liste_Timbres_Page.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Liste_Timbres_Page.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Liste_Timbres_Page.FormattingEnabled = True
        Me.Liste_Timbres_Page.ItemHeight = 17
        Me.Liste_Timbres_Page.Location = New System.Drawing.Point(102, 39)
        Me.Liste_Timbres_Page.Name = "Liste_Timbres_Page"
        Me.Liste_Timbres_Page.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Liste_Timbres_Page.Size = New System.Drawing.Size(75, 121)
        Me.Liste_Timbres_Page.TabIndex = 2
        '
        'TextBox_XYTexte
        '
        Me.TextBox_XYTexte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox_XYTexte.BackColor = System.Drawing.Color.Ivory
        Me.TextBox_XYTexte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox_XYTexte.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox_XYTexte.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_XYTexte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TextBox_XYTexte.Location = New System.Drawing.Point(226, 83)
        Me.TextBox_XYTexte.MaxLength = 50
        Me.TextBox_XYTexte.Name = "TextBox_XYTexte"
        Me.TextBox_XYTexte.Size = New System.Drawing.Size(90, 26)
        Me.TextBox_XYTexte.TabIndex = 4
        Me.TextBox_XYTexte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Bouton_ModTexte
        '
        Me.Bouton_ModTexte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Bouton_ModTexte.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bouton_ModTexte.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.Bouton_ModTexte.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Bouton_ModTexte.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bouton_ModTexte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Bouton_ModTexte.Location = New System.Drawing.Point(731, 14)
        Me.Bouton_ModTexte.Name = "Bouton_ModTexte"
        Me.Bouton_ModTexte.Size = New System.Drawing.Size(96, 30)
        Me.Bouton_ModTexte.TabIndex = 12
        Me.Bouton_ModTexte.Text = "Modifier"
        Me.Bouton_ModTexte.UseVisualStyleBackColor = True
        '
        'TextBox_Prochain
        '
        Me.TextBox_Prochain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Prochain.BackColor = System.Drawing.Color.Ivory
        Me.TextBox_Prochain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox_Prochain.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox_Prochain.Enabled = False
        Me.TextBox_Prochain.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_Prochain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TextBox_Prochain.Location = New System.Drawing.Point(226, 57)
        Me.TextBox_Prochain.MaxLength = 50
        Me.TextBox_Prochain.Name = "TextBox_Prochain"
        Me.TextBox_Prochain.Size = New System.Drawing.Size(90, 26)
        Me.TextBox_Prochain.TabIndex = 3
        Me.TextBox_Prochain.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ComboBox_Pas
        '
        Me.ComboBox_Pas.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Pas.BackColor = System.Drawing.Color.Ivory
        Me.ComboBox_Pas.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ComboBox_Pas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_Pas.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ComboBox_Pas.FormattingEnabled = True
        Me.ComboBox_Pas.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "10", "15", "20", "50"})
        Me.ComboBox_Pas.Location = New System.Drawing.Point(421, 151)
        Me.ComboBox_Pas.MaxLength = 50
        Me.ComboBox_Pas.Name = "ComboBox_Pas"
        Me.ComboBox_Pas.Size = New System.Drawing.Size(60, 25)
        Me.ComboBox_Pas.TabIndex = 5
        Me.ComboBox_Pas.Text = "5"
        '
        'ComboBox_Taille
        '
        Me.ComboBox_Taille.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Taille.BackColor = System.Drawing.Color.Ivory
        Me.ComboBox_Taille.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ComboBox_Taille.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_Taille.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ComboBox_Taille.FormattingEnabled = True
        Me.ComboBox_Taille.Items.AddRange(New Object() {"7px", "8px", "9px", "10px", "12px", "14px", "16px", "20px", "25px", "30px", "50px"})
        Me.ComboBox_Taille.Location = New System.Drawing.Point(568, 151)
        Me.ComboBox_Taille.MaxLength = 50
        Me.ComboBox_Taille.Name = "ComboBox_Taille"
        Me.ComboBox_Taille.Size = New System.Drawing.Size(60, 25)
        Me.ComboBox_Taille.TabIndex = 6
        Me.ComboBox_Taille.Text = "10px"
        '
        'TextBox_Texte
        '
        Me.TextBox_Texte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Texte.BackColor = System.Drawing.Color.LemonChiffon
        Me.TextBox_Texte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox_Texte.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_Texte.ForeColor = System.Drawing.Color.Black
        Me.TextBox_Texte.Location = New System.Drawing.Point(369, 14)
        Me.TextBox_Texte.MaxLength = 255
        Me.TextBox_Texte.Multiline = True
        Me.TextBox_Texte.Name = "TextBox_Texte"
        Me.TextBox_Texte.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_Texte.Size = New System.Drawing.Size(269, 90)
        Me.TextBox_Texte.TabIndex = 7
        '
        'cbSouligné
        '
        Me.cbSouligné.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbSouligné.AutoSize = True
        Me.cbSouligné.BackColor = System.Drawing.Color.Transparent
        Me.cbSouligné.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbSouligné.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSouligné.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbSouligné.Location = New System.Drawing.Point(568, 107)
        Me.cbSouligné.Name = "cbSouligné"
        Me.cbSouligné.Size = New System.Drawing.Size(81, 21)
        Me.cbSouligné.TabIndex = 10
        Me.cbSouligné.Text = "Souligné"
        Me.cbSouligné.UseVisualStyleBackColor = False
        '
        'cbItalique
        '
        Me.cbItalique.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbItalique.AutoSize = True
        Me.cbItalique.BackColor = System.Drawing.Color.Transparent
        Me.cbItalique.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbItalique.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbItalique.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbItalique.Location = New System.Drawing.Point(467, 107)
        Me.cbItalique.Name = "cbItalique"
        Me.cbItalique.Size = New System.Drawing.Size(73, 21)
        Me.cbItalique.TabIndex = 9
        Me.cbItalique.Text = "Italique"
        Me.cbItalique.UseVisualStyleBackColor = False
        '
        'cbGras
        '
        Me.cbGras.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbGras.AutoSize = True
        Me.cbGras.BackColor = System.Drawing.Color.Transparent
        Me.cbGras.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbGras.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbGras.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbGras.Location = New System.Drawing.Point(369, 107)
        Me.cbGras.Name = "cbGras"
        Me.cbGras.Size = New System.Drawing.Size(61, 21)
        Me.cbGras.TabIndex = 8
        Me.cbGras.Text = "Gras"
        Me.cbGras.UseVisualStyleBackColor = False
        '
        'ListBox_Couleur
        '
        Me.ListBox_Couleur.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox_Couleur.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.ListBox_Couleur.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListBox_Couleur.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ListBox_Couleur.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox_Couleur.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ListBox_Couleur.FormattingEnabled = True
        Me.ListBox_Couleur.ItemHeight = 17
        Me.ListBox_Couleur.Items.AddRange(New Object() {"Noir", "Gris", "Brun", "Rouge", "Orange", "Or", "Jaune", "Azur", "Bleu", "Bleu foncé", "Violet", "Mauve", "Vert clair", "Vert", "Vert foncé"})
        Me.ListBox_Couleur.Location = New System.Drawing.Point(646, 14)
        Me.ListBox_Couleur.Name = "ListBox_Couleur"
        Me.ListBox_Couleur.Size = New System.Drawing.Size(80, 155)
        Me.ListBox_Couleur.TabIndex = 11
        '
        'Bouton_AjoutTexte
        '
        Me.Bouton_AjoutTexte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Bouton_AjoutTexte.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bouton_AjoutTexte.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.Bouton_AjoutTexte.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Bouton_AjoutTexte.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bouton_AjoutTexte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Bouton_AjoutTexte.Location = New System.Drawing.Point(731, 57)
        Me.Bouton_AjoutTexte.Name = "Bouton_AjoutTexte"
        Me.Bouton_AjoutTexte.Size = New System.Drawing.Size(96, 30)
        Me.Bouton_AjoutTexte.TabIndex = 13
        Me.Bouton_AjoutTexte.Text = "Créer"
        Me.Bouton_AjoutTexte.UseVisualStyleBackColor = True
        '
        'Bouton_SupTexte
        '
        Me.Bouton_SupTexte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Bouton_SupTexte.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bouton_SupTexte.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.Bouton_SupTexte.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Bouton_SupTexte.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bouton_SupTexte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Bouton_SupTexte.Location = New System.Drawing.Point(731, 99)
        Me.Bouton_SupTexte.Name = "Bouton_SupTexte"
        Me.Bouton_SupTexte.Size = New System.Drawing.Size(96, 30)
        Me.Bouton_SupTexte.TabIndex = 14
        Me.Bouton_SupTexte.Text = "Supprimer"
        Me.Bouton_SupTexte.UseVisualStyleBackColor = True
        '
        'Bouton_CopieTexte
        '
        Me.Bouton_CopieTexte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Bouton_CopieTexte.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bouton_CopieTexte.Enabled = False
        Me.Bouton_CopieTexte.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.Bouton_CopieTexte.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Bouton_CopieTexte.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bouton_CopieTexte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Bouton_CopieTexte.Location = New System.Drawing.Point(731, 142)
        Me.Bouton_CopieTexte.Name = "Bouton_CopieTexte"
        Me.Bouton_CopieTexte.Size = New System.Drawing.Size(96, 30)
        Me.Bouton_CopieTexte.TabIndex = 15
        Me.Bouton_CopieTexte.Text = "Page +1"
        Me.Bouton_CopieTexte.UseVisualStyleBackColor = True
        '
        'Label_ErreurTexte
        '
        Me.Label_ErreurTexte.AutoSize = True
        Me.Label_ErreurTexte.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_ErreurTexte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label_ErreurTexte.Location = New System.Drawing.Point(43, 11)
        Me.Label_ErreurTexte.Name = "Label_ErreurTexte"
        Me.Label_ErreurTexte.Size = New System.Drawing.Size(91, 18)
        Me.Label_ErreurTexte.TabIndex = 101
        Me.Label_ErreurTexte.Text = "Informations"
        '
        'cbDroite
        '
        Me.cbDroite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbDroite.AutoSize = True
        Me.cbDroite.BackColor = System.Drawing.Color.Transparent
        Me.cbDroite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbDroite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbDroite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbDroite.Location = New System.Drawing.Point(568, 126)
        Me.cbDroite.Name = "cbDroite"
        Me.cbDroite.Size = New System.Drawing.Size(79, 21)
        Me.cbDroite.TabIndex = 105
        Me.cbDroite.Text = "A droite"
        Me.cbDroite.UseVisualStyleBackColor = False
        '
        'cbCentre
        '
        Me.cbCentre.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbCentre.AutoSize = True
        Me.cbCentre.BackColor = System.Drawing.Color.Transparent
        Me.cbCentre.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbCentre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCentre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbCentre.Location = New System.Drawing.Point(467, 126)
        Me.cbCentre.Name = "cbCentre"
        Me.cbCentre.Size = New System.Drawing.Size(72, 21)
        Me.cbCentre.TabIndex = 104
        Me.cbCentre.Text = "Centré"
        Me.cbCentre.UseVisualStyleBackColor = False
        '
        'cbGauche
        '
        Me.cbGauche.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbGauche.AutoSize = True
        Me.cbGauche.BackColor = System.Drawing.Color.Transparent
        Me.cbGauche.Checked = True
        Me.cbGauche.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbGauche.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbGauche.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbGauche.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbGauche.Location = New System.Drawing.Point(369, 126)
        Me.cbGauche.Name = "cbGauche"
        Me.cbGauche.Size = New System.Drawing.Size(90, 21)
        Me.cbGauche.TabIndex = 103
        Me.cbGauche.Text = "A gauche"
        Me.cbGauche.UseVisualStyleBackColor = False
        '
        'PictureBox_Possession
        '
        Me.PictureBox_Possession.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox_Possession.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox_Possession.Image = My.Resources.Resources.ic_info
        Me.PictureBox_Possession.Location = New System.Drawing.Point(6, 2)
        Me.PictureBox_Possession.Name = "PictureBox_Possession"
        Me.PictureBox_Possession.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox_Possession.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Possession.TabIndex = 102
        Me.PictureBox_Possession.TabStop = False
        '
        'PictureAlignVertical
        '
        Me.PictureAlignVertical.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureAlignVertical.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureAlignVertical.Image = My.Resources.Resources.ALIGNVERTICAL
        Me.PictureAlignVertical.Location = New System.Drawing.Point(325, 152)
        Me.PictureAlignVertical.Name = "PictureAlignVertical"
        Me.PictureAlignVertical.Size = New System.Drawing.Size(20, 20)
        Me.PictureAlignVertical.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureAlignVertical.TabIndex = 100
        Me.PictureAlignVertical.TabStop = False
        '
        'PictureAlignCentre
        '
        Me.PictureAlignCentre.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureAlignCentre.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureAlignCentre.Image = My.Resources.Resources.ALIGNCENTRE
        Me.PictureAlignCentre.Location = New System.Drawing.Point(197, 152)
        Me.PictureAlignCentre.Name = "PictureAlignCentre"
        Me.PictureAlignCentre.Size = New System.Drawing.Size(20, 20)
        Me.PictureAlignCentre.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureAlignCentre.TabIndex = 99
        Me.PictureAlignCentre.TabStop = False
        '
        'PictureAlignBas
        '
        Me.PictureAlignBas.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureAlignBas.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureAlignBas.Image = My.Resources.Resources.ALIGNBAS
        Me.PictureAlignBas.Location = New System.Drawing.Point(325, 88)
        Me.PictureAlignBas.Name = "PictureAlignBas"
        Me.PictureAlignBas.Size = New System.Drawing.Size(20, 20)
        Me.PictureAlignBas.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureAlignBas.TabIndex = 88
        Me.PictureAlignBas.TabStop = False
        '
        'PictureAlignDroite
        '
        Me.PictureAlignDroite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureAlignDroite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureAlignDroite.Image = My.Resources.Resources.ALIGNDRO
        Me.PictureAlignDroite.Location = New System.Drawing.Point(325, 120)
        Me.PictureAlignDroite.Name = "PictureAlignDroite"
        Me.PictureAlignDroite.Size = New System.Drawing.Size(20, 20)
        Me.PictureAlignDroite.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureAlignDroite.TabIndex = 87
        Me.PictureAlignDroite.TabStop = False
        '
        'PictureBas
        '
        Me.PictureBas.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBas.BackColor = System.Drawing.Color.Transparent
        Me.PictureBas.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBas.Image = My.Resources.Resources.FlecheBAS
        Me.PictureBas.Location = New System.Drawing.Point(259, 150)
        Me.PictureBas.Name = "PictureBas"
        Me.PictureBas.Size = New System.Drawing.Size(24, 24)
        Me.PictureBas.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBas.TabIndex = 86
        Me.PictureBas.TabStop = False
        '
        'PictureDroite
        '
        Me.PictureDroite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureDroite.BackColor = System.Drawing.Color.Transparent
        Me.PictureDroite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureDroite.Image = My.Resources.Resources.FlecheDRO
        Me.PictureDroite.Location = New System.Drawing.Point(290, 131)
        Me.PictureDroite.Name = "PictureDroite"
        Me.PictureDroite.Size = New System.Drawing.Size(24, 24)
        Me.PictureDroite.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureDroite.TabIndex = 85
        Me.PictureDroite.TabStop = False
        '
        'PictureGauche
        '
        Me.PictureGauche.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureGauche.BackColor = System.Drawing.Color.Transparent
        Me.PictureGauche.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureGauche.Image = My.Resources.Resources.FlecheGAU
        Me.PictureGauche.Location = New System.Drawing.Point(228, 131)
        Me.PictureGauche.Name = "PictureGauche"
        Me.PictureGauche.Size = New System.Drawing.Size(24, 24)
        Me.PictureGauche.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureGauche.TabIndex = 84
        Me.PictureGauche.TabStop = False
        '
        'PictureHaut
        '
        Me.PictureHaut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureHaut.BackColor = System.Drawing.Color.Transparent
        Me.PictureHaut.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureHaut.Image = My.Resources.Resources.FlecheHAU
        Me.PictureHaut.Location = New System.Drawing.Point(259, 111)
        Me.PictureHaut.Name = "PictureHaut"
        Me.PictureHaut.Size = New System.Drawing.Size(24, 24)
        Me.PictureHaut.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureHaut.TabIndex = 83
        Me.PictureHaut.TabStop = False
        '
        'PictureAlignGauche
        '
        Me.PictureAlignGauche.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureAlignGauche.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureAlignGauche.Image = My.Resources.Resources.ALIGNGAU
        Me.PictureAlignGauche.Location = New System.Drawing.Point(197, 120)
        Me.PictureAlignGauche.Name = "PictureAlignGauche"
        Me.PictureAlignGauche.Size = New System.Drawing.Size(20, 20)
        Me.PictureAlignGauche.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureAlignGauche.TabIndex = 82
        Me.PictureAlignGauche.TabStop = False
        '
        'PictureAlignHaut
        '
        Me.PictureAlignHaut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureAlignHaut.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureAlignHaut.Image = My.Resources.Resources.ALIGNHAU
        Me.PictureAlignHaut.Location = New System.Drawing.Point(197, 88)
        Me.PictureAlignHaut.Name = "PictureAlignHaut"
        Me.PictureAlignHaut.Size = New System.Drawing.Size(20, 20)
        Me.PictureAlignHaut.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureAlignHaut.TabIndex = 78
        Me.PictureAlignHaut.TabStop = False
        '
        'MiseEnPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(832, 181)
        Me.Controls.Add(Me.cbDroite)
        Me.Controls.Add(Me.cbCentre)
        Me.Controls.Add(Me.cbGauche)
        Me.Controls.Add(Me.PictureBox_Possession)
        Me.Controls.Add(Me.Label_ErreurTexte)
        Me.Controls.Add(Me.PictureAlignVertical)
        Me.Controls.Add(Me.PictureAlignCentre)
        Me.Controls.Add(Me.Bouton_CopieTexte)
        Me.Controls.Add(Me.Bouton_SupTexte)
        Me.Controls.Add(Me.Bouton_AjoutTexte)
        Me.Controls.Add(Me.ListBox_Couleur)
        Me.Controls.Add(Me.cbSouligné)
        Me.Controls.Add(Me.cbItalique)
        Me.Controls.Add(Me.cbGras)
        Me.Controls.Add(Me.TextBox_Texte)
        Me.Controls.Add(Me.ComboBox_Taille)
        Me.Controls.Add(Me.ComboBox_Pas)
        Me.Controls.Add(Me.PictureAlignBas)
        Me.Controls.Add(Me.PictureAlignDroite)
        Me.Controls.Add(Me.PictureBas)
        Me.Controls.Add(Me.PictureDroite)
        Me.Controls.Add(Me.PictureGauche)
        Me.Controls.Add(Me.PictureHaut)
        Me.Controls.Add(Me.PictureAlignGauche)
        Me.Controls.Add(Me.TextBox_Prochain)
        Me.Controls.Add(Me.TextBox_XYTexte)
        Me.Controls.Add(Me.PictureAlignHaut)
        Me.Controls.Add(Me.Liste_Timbres_Page)
        Me.Controls.Add(Me.Liste_Textes)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBox_LHTexte)
        Me.Controls.Add(Me.Bouton_ModTexte)
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.SteelBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MiseEnPage"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " Sélectionner un TEXTE ou un NUMÉRO pour le valider ou le supprimer. Créer" &
    " le TEXTE suivant."
        Me.TopMost = True
        CType(Me.PictureBox_Possession, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureAlignVertical, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureAlignCentre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureAlignBas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureAlignDroite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureDroite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureGauche, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureHaut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureAlignGauche, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureAlignHaut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
