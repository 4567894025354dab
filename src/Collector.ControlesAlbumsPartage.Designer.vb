Partial Class Collector
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents TabPageAccueil As System.Windows.Forms.TabPage
    Friend WithEvents cbZoom As System.Windows.Forms.CheckBox
    Friend WithEvents Ajouter1NeufDansLaDISPOLISTEToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ajouter1OblitéréDansLaDISPOLISTEToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupprimerLesTimbresDuCATALOGUEEtDesCOLLECTIONSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Titre_Timbre2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Titre_Année As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Titre_Timbre As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bouton_Valider_Collection As System.Windows.Forms.Button
    Friend WithEvents SupprimerToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModifierLePrixDAchatUnitaireToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bouton_Exportmdb As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TabPagePartager As System.Windows.Forms.TabPage
    Friend WithEvents ProgressBar_Partage As System.Windows.Forms.ProgressBar
    Friend WithEvents Bouton_ImportBdd As System.Windows.Forms.Button
    Friend WithEvents DataGridView_BddImages As System.Windows.Forms.DataGridView
    Friend WithEvents cbCadreExt As System.Windows.Forms.CheckBox
    Friend WithEvents cbTitre As System.Windows.Forms.CheckBox
    Friend WithEvents cbPage As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage_Timbre As System.Windows.Forms.TabPage
    Friend WithEvents WebBrowser_Timbre As System.Windows.Forms.WebBrowser
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox_Vignette As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox_SaisieRechActiv As System.Windows.Forms.TextBox
    Friend WithEvents Bouton_RechActiv As System.Windows.Forms.Button
    Friend WithEvents PictureBox_Drapeau1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox_Fichier As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Qualité As System.Windows.Forms.ComboBox
    Friend WithEvents Bouton_Valider_Dispoliste As System.Windows.Forms.Button
    Friend WithEvents ComboBox_QualitéDispo As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_Erreur As System.Windows.Forms.TextBox
    Friend WithEvents Bouton_Feuilleter As System.Windows.Forms.Button
    Friend WithEvents WebBrowser_Diaporama As System.Windows.Forms.WebBrowser
    Friend WithEvents ComboBox_NbTotal As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_NbOblitere As System.Windows.Forms.ComboBox
    Friend WithEvents Timer_3s As Timer
    Friend WithEvents ComboBox_NbOblitere2 As ComboBox
End Class
