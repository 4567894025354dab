Partial Class Collector
    Inherits System.Windows.Forms.Form

    Friend WithEvents ConfirmerToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ComboBox_ContextMenuStrip6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox_ContextMenuStrip7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox_Rechercher As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem37 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem38 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem39 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem41 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem42 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents Label_Afficher_Albums As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Filtrer_Recherche As System.Windows.Forms.ComboBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents MarquerLesImagesCommepersonnellesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bouton_Exportcsv As System.Windows.Forms.Button
    Friend WithEvents DataGridViewImageColumn8 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents ComboBox_Rubrique As System.Windows.Forms.ComboBox
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents VoirLaFicheDuTimbreEnCatalogueParPaysToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem43 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DéplacerLesDoublesNVersLaDispolisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DéplacerLesDoublesOblVersLaDispolisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox_Avatar As System.Windows.Forms.PictureBox
    Friend WithEvents Label_Compte As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAndroidMail As System.Windows.Forms.TextBox
    Friend WithEvents Label_Compteur_Android As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Filtrer_Exporter_MC As System.Windows.Forms.ComboBox
    Friend WithEvents ProgressBar_Android As System.Windows.Forms.ProgressBar
    Friend WithEvents Bouton_IMP_ANDROID As System.Windows.Forms.Button
    Friend WithEvents Bouton_EXP_ANDROID As System.Windows.Forms.Button
    Friend WithEvents ListBox_Catalogues As System.Windows.Forms.ListBox
    Friend WithEvents ListBox_Articles_Obs32 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox_Filtrer_Import_Bourse As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridViewImageColumn9 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents CheckBox_Hors_Connexion As System.Windows.Forms.CheckBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
End Class
