Imports Mono.Data.Sqlite

''' <summary>
''' Fiche d'un timbre : contrôles des champs, mots-clés, menu texte, modification en masse,
''' photos, statistiques et drapeau (C6 à C9).
''' </summary>
Public Class FicheTests

    ''' <summary>Ajoute un timbre par le bouton Ajouter de la fiche, comme un utilisateur.</summary>
    Private Shared Sub Ajouter(Fiche As Global.Collector.Collector, Pays As String, Année As String, Numéro As String, Optional CoteNeuf As String = "")
        Fiche.ComboBox_Pays.Text = Pays
        Fiche.ComboBox_Lots.Text = ""
        Fiche.TextBox_Année.Text = Année
        Fiche.TextBox_Numero_Timbre.Text = Numéro
        Fiche.TextBox_CoteNeuf.Text = CoteNeuf
        Fiche.Liste_Timbres.ClearSelected()
        Fiche.Bouton_Ajouter.PerformClick()
    End Sub

    ''' <summary>Appelle une procédure privée du formulaire (un gestionnaire d'événement).</summary>
    Private Shared Sub Appeler(Fiche As Object, Nom As String, ParamArray Arguments() As Object)
        Fiche.GetType.GetMethod(Nom, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(Fiche, If(Arguments.Length = 0, New Object() {Nothing, EventArgs.Empty}, Arguments))
    End Sub

    ''' <summary>Première colonne des lignes de Timbres.mdb rendues par la requête.</summary>
    Private Shared Function Lire(Requête As String) As List(Of String)
        Dim Valeurs As New List(Of String)
        Using Connexion As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
            Connexion.Open()
            Using Commande As New SqliteCommand(Requête, Connexion), Lecteur = Commande.ExecuteReader
                While Lecteur.Read : Valeurs.Add(Lecteur.GetValue(0).ToString) : End While
            End Using
        End Using
        Return Valeurs
    End Function

    <Fact>
    Public Sub Les_champs_de_la_fiche_sont_contrôlés_à_la_sortie()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.TextBox_DateEmission.Text = "31/02/1950"
                  Appeler(Fiche, "TextBox_DateEmission_Leave")
                  Assert.Equal("", Fiche.TextBox_DateEmission.Text)
                  Assert.Equal("Saisir une date valide au format jj/mm/aaaa.", Fiche.Label_Photo.Text)
                  Fiche.TextBox_DateRetrait.Text = "14/07/1950"
                  Appeler(Fiche, "TextBox_DateRetrait_Leave")
                  Assert.Equal("14/07/1950", Fiche.TextBox_DateRetrait.Text)

                  Fiche.TextBox_Numero2.Text = " 120 X 150 "
                  Appeler(Fiche, "TextBox_Numero2_Leave")
                  Assert.Equal("120x150", Fiche.TextBox_Numero2.Text)
                  Fiche.TextBox_Numero2.Text = "220x10"
                  Appeler(Fiche, "TextBox_Numero2_Leave")
                  Assert.Equal("", Fiche.TextBox_Numero2.Text)

                  Fiche.ComboBox_Numero3.Text = "24 & 28"
                  Appeler(Fiche, "ComboBox_Numero3_Leave")
                  Assert.Equal("", Fiche.ComboBox_Numero3.Text)
                  Assert.Equal("Valeurs incorrectes.", Fiche.Label_Alerte_Pochette.Text)
                  Fiche.ComboBox_Numero3.Text = "24,5 x 28"
                  Appeler(Fiche, "ComboBox_Numero3_Leave")
                  Assert.Equal("24x28", Fiche.ComboBox_Numero3.Text)

                  Fiche.TextBox_Tirage.Text = "1234567"
                  Appeler(Fiche, "TextBox_Tirage_Leave")
                  Assert.Equal("1 234 567", Fiche.TextBox_Tirage.Text)
                  Fiche.TextBox_Tirage.Text = "99999999999"
                  Appeler(Fiche, "TextBox_Tirage_Leave")
                  Assert.Equal("2 147 483 647", Fiche.TextBox_Tirage.Text)

                  Dim Touche As New KeyPressEventArgs("/"c)
                  Appeler(Fiche, "TextBox_Numero_Timbre_KeyPress", Fiche.TextBox_Numero_Timbre, Touche)
                  Assert.Equal(ChrW(0), Touche.KeyChar)
                  Assert.Equal("Caractères \ / : * ? ""< > | , ; ! interdits.", Fiche.Label_Photo.Text)
                  Touche = New KeyPressEventArgs("'"c)
                  Appeler(Fiche, "TextBox_Numero_Timbre_KeyPress", Fiche.TextBox_Numero_Timbre, Touche)
                  Assert.Equal("'"c, Touche.KeyChar)
                  Appeler(Fiche, "TextBox_Numero_Timbre_KeyPress", Fiche.TextBox_Numero2, Touche)
                  Assert.Equal(ChrW(0), Touche.KeyChar)
              End Sub)
    End Sub

    <Fact>
    Public Sub Les_mots_clés_s_ajoutent_aux_observations()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.RichTextBox_Observation.Text = ""
                  Fiche.ComboBox_Thème.SelectedItem = "Fleurs"
                  Assert.Equal("Thèmes et Mots-Clés : Fleurs.", Fiche.RichTextBox_Observation.Text)
                  Assert.Equal(0, Fiche.ComboBox_Thème.SelectedIndex)
                  Fiche.ComboBox_Rubrique.SelectedItem = "Variété"
                  Assert.Equal("Thèmes et Mots-Clés : Fleurs. Variété.", Fiche.RichTextBox_Observation.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub La_dimension_proposée_passe_dans_la_pochette()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.TextBox_DimensionsProposées.Text = "30x40"
                  Appeler(Fiche, "Label89_Click")
                  Assert.Equal("30x40", Fiche.ComboBox_Numero3.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub Le_menu_texte_copie_colle_efface_et_change_la_casse()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedTab = Fiche.TabPageCatalogue
                  Fiche.TabControl_Fiche.SelectedIndex = 0
                  Fiche.TextBox_Description.Text = "marianne de gandon"
                  Fiche.TextBox_Description.Focus()
                  Fiche.TextBox_Description.Select(0, 8)
                  Appeler(Fiche, "ComboBox_ContextMenuStrip_Opening", Nothing, New ComponentModel.CancelEventArgs)
                  Fiche.ComboBox_ContextMenuStrip6.PerformClick()
                  Assert.Equal("MARIANNE de gandon", Fiche.TextBox_Description.Text)
                  Fiche.TextBox_Description.Select(0, 8)
                  Fiche.ComboBox_ContextMenuStrip7.PerformClick()
                  Assert.Equal("marianne de gandon", Fiche.TextBox_Description.Text)
                  Fiche.TextBox_Description.Select(12, 6)
                  Fiche.ComboBox_ContextMenuStrip3.PerformClick()
                  Assert.Equal("gandon", Clipboard.GetText)
                  Fiche.ComboBox_ContextMenuStrip5.PerformClick()
                  Assert.Equal("", Fiche.TextBox_Description.Text)
                  Fiche.ComboBox_ContextMenuStrip4.PerformClick()
                  Assert.Equal("gandon", Fiche.TextBox_Description.Text)
              End Sub)
    End Sub

End Class
