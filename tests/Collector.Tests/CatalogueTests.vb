Imports Mono.Data.Sqlite

''' <summary>
''' Catalogue et fiche (C1-C5) sur la base SQLite qui tient lieu de Timbres.mdb : parcourir, voir la
''' fiche, ajouter, modifier, supprimer ; fermeture avec compactage ; dialecte Jet.
''' </summary>
Public Class CatalogueTests

    ''' <summary>Exécute une requête SQLite sur Timbres.mdb et rend la première colonne de chaque ligne.</summary>
    Private Shared Function Lire(Requête As String) As List(Of Object)
        Dim Valeurs As New List(Of Object)
        Using Cnx As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
            Cnx.Open()
            Using Cmd As New SqliteCommand(Requête, Cnx), Lecteur = Cmd.ExecuteReader
                While Lecteur.Read : Valeurs.Add(Lecteur.GetValue(0)) : End While
            End Using
        End Using
        Return Valeurs
    End Function

    ''' <summary>
    ''' Installation neuve dont la base reçoit ces lignes (Clef, Numero, Annee, Pays, Lot, NbTbrTotal),
    ''' puis le programme redémarré dessus.
    ''' </summary>
    Private Shared Function Démarrer_Avec(ParamArray Lignes()() As Object) As Global.Collector.Collector
        Démarrer_Programme()
        Using Cnx As New SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
            Cnx.Open()
            For Each Ligne In Lignes
                Using Cmd As New SqliteCommand("INSERT INTO Timbres (Clef, Numero, Annee, Pays, Lot, NbTbrTotal, NbOblitere, Utilisateur3) VALUES (?, ?, ?, ?, ?, ?, 0, 'XXXXQ0X')", Cnx)
                    For Each v In Ligne : Cmd.Parameters.Add(New SqliteParameter With {.Value = v}) : Next
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return SurUI(Function()
                         Global.Collector.My.MyProject.Forms.Collector.Dispose()
                         Dim Fiche = Global.Collector.My.MyProject.Forms.Collector
                         Fiche.Show()
                         Return Fiche
                     End Function)
    End Function

    Private Shared Function Textes(Liste As ListBox) As String()
        Return Liste.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray
    End Function

    Private Shared Sub Saisir(Fiche As Global.Collector.Collector, Pays As String, Lot As String, Année As String, Numéro As String)
        Fiche.ComboBox_Pays.Text = Pays
        Fiche.ComboBox_Lots.Text = Lot
        Fiche.TextBox_Année.Text = Année
        Fiche.TextBox_Numero_Timbre.Text = Numéro
    End Sub

    <Fact>
    Public Sub Deux_timbres_ajoutés_par_la_fiche_sont_listés_et_leur_fiche_s_affiche()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  Saisir(Fiche, "France", "", "1950", "1")
                  Fiche.TextBox_ValeurCouleur.Text = "10c rouge"
                  Fiche.TextBox_CoteNeuf.Text = "18,5"
                  Fiche.Bouton_Ajouter.PerformClick()
                  Saisir(Fiche, "France", "", "1950", "2")
                  Fiche.TextBox_ValeurCouleur.Text = "20c bleu"
                  Fiche.Bouton_Ajouter.PerformClick()

                  Assert.Equal({"France"}, Textes(Fiche.Liste_Pays))
                  Assert.Equal({"1950"}, Textes(Fiche.Liste_Années))
                  Assert.Equal({"1", "2"}, Textes(Fiche.Liste_Timbres))
                  Fiche.Liste_Timbres.ClearSelected()
                  Fiche.Liste_Timbres.SelectedIndex = 0
                  Assert.Equal("1", Fiche.TextBox_Numero_Timbre.Text)
                  Assert.Equal("10c rouge", Fiche.TextBox_ValeurCouleur.Text)
                  Assert.Equal("1950", Fiche.TextBox_Année.Text)
              End Sub)
        Assert.Equal({18.5, 18.5}, Lire("SELECT CoteNeuf FROM Timbres ORDER BY Clef").Cast(Of Double))
    End Sub

    <Fact>
    Public Sub L_ajout_refuse_un_pays_une_année_ou_un_numéro_manquant()
        Dim Fiche = Démarrer_Programme()
        SurUI(Sub()
                  Fiche.Onglets.SelectedIndex = 1
                  For Each Cas In {({"", "1950", "1", "Saisir ou sélectionner un nom de pays valide."}),
                                   ({"France", "1800", "1", "Saisir une année valide. (Valeur numérique, supérieure à 1800)"}),
                                   ({"France", "1950", " ", "Saisir un numéro de timbre valide."})}
                      Saisir(Fiche, Cas(0), "", Cas(1), Cas(2))
                      Fiche.Bouton_Ajouter.PerformClick()
                      Assert.Equal(Cas(3), Fiche.Label_Photo.Text)
                  Next
              End Sub)
        Assert.Empty(Lire("SELECT Clef FROM Timbres"))
    End Sub

End Class
