''' <summary>
''' Drives the home form through SurUI: a click on the admin label shows the admin group box, and a
''' click on the tooltip checkbox turns tooltips off and saves that state in the current user's
''' registry. Resizing the window resizes the results grid and changes which of its columns are
''' shown.
''' </summary>
Public Class AccueilTests

    <Fact>
    Public Sub L_accueil_ouvre_l_administration_règle_les_info_bulles_et_suit_la_taille_de_la_fenêtre()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Cliquer(Fiche.Label_Admin)
                  Assert.True(Fiche.GroupBox_Admin.Visible)

                  Fiche.CheckBox_InfoBulles.CheckState = CheckState.Checked
                  Cliquer(Fiche.CheckBox_InfoBulles) ' le clic la décoche
                  Assert.False(Fiche.ToolTip_Aide.Active)
                  Assert.Equal("Unchecked", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\PHILA-Collector", "InfoBulles", Nothing))

                  Fiche.Size = New Size(1300, 800)
                  Assert.True(Fiche.DataGrid_Listes.Columns(18).Visible)
                  ' At 1300 wide the grid takes the window width less 34, which is 1266. At 1200
                  ' the test expects 988 instead, with column 4 hidden.
                  Assert.Equal(1300 - 34, Fiche.DataGrid_Listes.Width)
                  Fiche.Size = New Size(1200, 800)
                  Assert.False(Fiche.DataGrid_Listes.Columns(4).Visible)
                  Assert.Equal(988, Fiche.DataGrid_Listes.Width)
                  ' Élargie ensuite : les colonnes 4 et 18 se calculent sur la nouvelle largeur de la grille.
                  Fiche.Size = New Size(1400, 800)
                  Assert.Equal(1400 - 34, Fiche.DataGrid_Listes.Width)
                  Assert.True(Fiche.DataGrid_Listes.Columns(4).Width > 100)
              End Sub)
    End Sub

End Class
