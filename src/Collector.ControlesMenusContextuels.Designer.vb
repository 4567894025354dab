Partial Class Collector
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckBox_RetAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_DPI As System.Windows.Forms.ComboBox
    Friend WithEvents Bouton_Actualiser2 As System.Windows.Forms.Button
    Friend WithEvents CheckBox_LongPays As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bouton_Exportxls As System.Windows.Forms.Button
    Friend WithEvents TextBox_RechercherGrille As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_NbPages As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Timer_025 As System.Windows.Forms.Timer
    Friend WithEvents Bouton_Préface As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label_Compteur2 As System.Windows.Forms.Label
    Friend WithEvents Bouton_LOGI_Collector As System.Windows.Forms.Button
    Friend WithEvents Bouton_RechercheBDD As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox_Texte_Saisi As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Compteur As System.Windows.Forms.Label
    Friend WithEvents Picture_ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Picture_ContextMenuStrip1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Picture_ContextMenuStrip2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Picture_ContextMenuStrip3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Picture_ContextMenuStrip4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbSouris As System.Windows.Forms.CheckBox
    Friend WithEvents Bouton_Img_NA As System.Windows.Forms.Button
    Friend WithEvents Bouton_MC_Timbres As System.Windows.Forms.Button
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComboBox_ContextMenuStrip1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox_ContextMenuStrip2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox_ContextMenuStrip3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox_ContextMenuStrip4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox_ContextMenuStrip5 As System.Windows.Forms.ToolStripMenuItem
End Class
