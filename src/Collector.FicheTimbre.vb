Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Fiche du timbre sélectionné"
    ''' <summary>
    ''' Affiche la fiche du timbre sélectionné dans Liste_Timbres : champs, photos et possessions
    ''' en collection, mancoliste et dispoliste. Aussi appelée directement avec Nothing.
    ''' </summary>
    Private Sub Liste_Timbres_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste_Timbres.SelectedIndexChanged
        ' Sélection faite par le code : la fiche n'est affichée qu'une fois, à la fin.
        If SelMultiple Then Exit Sub
        If Liste_Timbres.SelectedIndex = -1 Then Raz_Détails() : Exit Sub

        ' Clé du catalogue (ou de la collection : même ligne), puis lignes MANCOLISTE et DISPOLISTE
        ' de même numéro, retrouvées par le texte comme partout ailleurs. 0 = absent de la liste.
        Clef_Select_Catalogue = ListBox_Clés_Timbres.Items(Liste_Timbres.SelectedIndex)
        Dim Index_Manco As Integer = ListBox_Mancoliste.Items.IndexOf(Liste_Timbres.SelectedItem)
        Dim Index_Dispo As Integer = ListBox_Dispoliste.Items.IndexOf(Liste_Timbres.SelectedItem)
        Clef_Select_Mancoliste = If(Index_Manco = -1, 0, ListBox_Clés_Mancoliste.Items(Index_Manco))
        Clef_Select_Dispoliste = If(Index_Dispo = -1, 0, ListBox_Clés_Dispoliste.Items(Index_Dispo))
        Choix_Référence = Liste_Timbres.SelectedItem

        ' Choix fait dans le catalogue : les mêmes timbres sont sélectionnés dans la collection
        ' (Liste_Timbres2), comme Liste_Timbres2_SelectedIndexChanged le fait en sens inverse.
        If sender IsNot Nothing Then
            SelMultiple = True
            Liste_Timbres2.ClearSelected()
            For Each i As Integer In Liste_Timbres.SelectedIndices
                Dim Index_Collection As Integer = ListBox_Clés_Collection.Items.IndexOf(ListBox_Clés_Timbres.Items(i))
                If Index_Collection <> -1 Then Liste_Timbres2.SetSelected(Index_Collection, True)
            Next
            SelMultiple = False
            ' En vue collection, la couleur suit cette sélection comme dans Afficher_Listes_Timbres("C").
            If Catal_Collec = 1 And Liste_Sélectionnée = "C" Then Liste_Timbres.BackColor = If(Liste_Timbres2.SelectedIndex = -1, Color_Catalogue, Color_Catalogue_Exit)
        End If

        Dim Catalogue() As String = Lire_Fiche(Clef_Select_Catalogue)
        Dim Mancoliste() As String = Lire_Fiche(Clef_Select_Mancoliste)
        Dim Dispoliste() As String = Lire_Fiche(Clef_Select_Dispoliste)

        ' En vue Mancoliste / Dispoliste, la fiche est celle de la ligne de la liste (sa note, son
        ' lot), celle que Bouton_Modifier_Click enregistre.
        Dim Fiche() As String = Catalogue
        If Catal_Collec = 1 And Liste_Sélectionnée = "M" And Clef_Select_Mancoliste <> 0 Then Fiche = Mancoliste
        If Catal_Collec = 1 And Liste_Sélectionnée = "D" And Clef_Select_Dispoliste <> 0 Then Fiche = Dispoliste

        ' Colonnes : 0 Numero, 1 Annee, 2 ValeurCouleur, 3 Description, 4 CoteNeuf, 5 CoteOblitere,
        ' 6 NbTbrTotal, 7 NbOblitere, 8 Valeur, 9 Observation, 10 Pays, 11 DateEmission,
        ' 12 DateRetrait, 13 Tirage, 14 Impression, 15 Graveur, 16 Dentelure, 17 Numero2,
        ' 18 Numero3, 19 Lot, 20 Page, 21 Utilisateur1, 22 Utilisateur2, 23 Utilisateur3.
        TextBox_Numero_Timbre.Text = Fiche(0)
        TextBox_Année.Text = Fiche(1)
        TextBox_ValeurCouleur.Text = Fiche(2)
        TextBox_Description.Text = Fiche(3)
        TextBox_CoteNeuf.Text = If(Fiche(4) = "", "", GetEuro(Fiche(4)))
        TextBox_CoteOblitere.Text = If(Fiche(5) = "", "", GetEuro(Fiche(5)))
        RichTextBox_Observation.Text = Fiche(9)
        ComboBox_Pays.Text = Fiche(10)
        TextBox_DateEmission.Text = If(IsDate(Fiche(11)), FormatDateTime(Fiche(11), DateFormat.ShortDate), "")
        TextBox_DateRetrait.Text = If(IsDate(Fiche(12)), FormatDateTime(Fiche(12), DateFormat.ShortDate), "")
        TextBox_Tirage.Text = If(Val(Fiche(13)) = 0, "", Fiche(13))
        ComboBox_Impression.Text = Fiche(14)
        ComboBox_Graveur.Text = Fiche(15)
        ComboBox_Dentelure.Text = Fiche(16)
        TextBox_Numero2.Text = Fiche(17)
        ComboBox_Numero3.Text = Fiche(18)
        ComboBox_Lots.Text = Fiche(19)
        ComboBox_Page.Text = If(Fiche(20) = "", "A définir", Fiche(20))
        ComboBox_Dessinateur.Text = Fiche(21)
        ComboBox_Album.Text = If(Fiche(22) = "", "Sélectionner ou saisir au clavier.", Fiche(22))

        ' Possessions : collection (ligne du catalogue), mancoliste (1) et dispoliste (2).
        Afficher_Possession(Catalogue, ComboBox_NbTotal, ComboBox_NbNeuf, ComboBox_NbOblitere, TextBox_Valeur, TextBox_Valeur_Sauve, ComboBox_Qualité, TextBox_Qualité_Sauve, CheckBox_Série)
        Afficher_Possession(Mancoliste, ComboBox_NbTotal1, ComboBox_NbNeuf1, ComboBox_NbOblitere1, TextBox_Valeur1, TextBox_Valeur_Sauve1, ComboBox_QualitéManco, TextBox_Qualité_Sauve1, CheckBox_SérieManco)
        Afficher_Possession(Dispoliste, ComboBox_NbTotal2, ComboBox_NbNeuf2, ComboBox_NbOblitere2, TextBox_Valeur2, TextBox_Valeur_Sauve2, ComboBox_QualitéDispo, TextBox_Qualité_Sauve2, CheckBox_SérieDispo)
        CheckBox_Acheter.Checked = (Clef_Select_Mancoliste <> 0)
        CheckBox_Vendre.Checked = (Clef_Select_Dispoliste <> 0)

        ' Photos : Photos\<pays>\N<numéro>.jpg et le dos en -D.jpg ; Afficher_Timbre choisit
        ' MANQUANT(-D).JPG si le fichier manque et fixe Fichier_Photo_Temp. Le 7e caractère
        ' d'Utilisateur3 du catalogue vaut "P" pour une image personnelle.
        Fichier_Photo = Dossier_Appli & "\Photos\" & Fiche(10) & "\N" & Fiche(0) & ".jpg"
        Fichier_PhotoDos = Dossier_Appli & "\Photos\" & Fiche(10) & "\N" & Fiche(0) & "-D.jpg"
        Fichier_JPG = Fichier_Photo
        Fichier_Photo_Sauve = Fichier_Photo
        ImagePerso = If(Mid(Catalogue(23), 7, 1) = "P", "P", "")
        Afficher_Timbre(ImagePerso)
        Panel_Images.Enabled = True

        ' Panneau de la liste active ; en vue catalogue, Afficher_Listes_Timbres règle panneaux,
        ' couleurs et boutons.
        Panel_Collection.Visible = (Liste_Sélectionnée <> "M" And Liste_Sélectionnée <> "D")
        Panel_Mancoliste.Visible = (Liste_Sélectionnée = "M")
        Panel_Dispoliste.Visible = (Liste_Sélectionnée = "D")
        If Catal_Collec = 0 Then Afficher_Listes_Timbres("CATALOGUE")

        ' Libellés et pourcentages de la liste active, puis la fiche est réputée non modifiée.
        Gestion_Collection_Manco_Dispo(Nothing, Nothing)
        AModifier = False
        NbModification = 0
    End Sub

    ''' <summary>
    ''' Lit la ligne de Timbres de clé Clef ; chaînes vides si la clé est 0 ou absente.
    ''' </summary>
    Private Function Lire_Fiche(ByVal Clef As Object) As String()
        Dim Champs(23) As String
        For i As Integer = 0 To 23 : Champs(i) = "" : Next
        If Clef = 0 Then Return Champs

        Dim Commande As OleDbCommand = BddTimbres.CreateCommand
        Commande.CommandText = "SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3 FROM Timbres WHERE Clef = ?"
        Commande.Parameters.AddWithValue("@Clef", Clef)
        Dim Lecture As OleDbDataReader = Commande.ExecuteReader
        If Lecture.Read() Then
            For i As Integer = 0 To 23 : Champs(i) = Lecture.GetValue(i).ToString : Next
        End If
        Lecture.Close()
        Return Champs
    End Function

    ''' <summary>
    ''' Remplit un panneau de possession : NbNeuf = NbTbrTotal - NbOblitere ("aucun" pour 0),
    ''' valeur, qualité (6e caractère d'Utilisateur3) et série (1er caractère "S"). Les zones
    ''' _Sauve gardent la valeur et le code lus, que les boutons Valider réutilisent.
    ''' </summary>
    Private Sub Afficher_Possession(ByVal Champs() As String, ByVal NbTotal As ComboBox, ByVal NbNeuf As ComboBox, ByVal NbOblitere As ComboBox,
                                    ByVal Valeur As TextBox, ByVal Valeur_Sauve As TextBox, ByVal Qualité As ComboBox, ByVal Qualité_Sauve As TextBox, ByVal Série As CheckBox)
        Dim Total As Integer = Val(Champs(6))
        Dim Oblitérés As Integer = Val(Champs(7))
        Dim Code As String = Champs(23)

        NbTotal.Text = If(Total = 0, "aucun", CStr(Total))
        NbNeuf.Text = If(Total - Oblitérés = 0, "aucun", CStr(Total - Oblitérés))
        NbOblitere.Text = If(Oblitérés = 0, "aucun", CStr(Oblitérés))
        Valeur.Text = GetEuro(Champs(8))
        Valeur_Sauve.Text = Valeur.Text
        Qualité_Sauve.Text = Code
        If Code.Length <= 5 Then Code = "XXXXQ0X"
        Qualité.SelectedIndex = Val(Mid(Code, 6, 1))
        Série.Checked = (Mid(Code, 1, 1) = "S")
    End Sub
#End Region

#Region "AJOUT D'UN EXEMPLAIRE"
    ''' <summary>
    ''' Ajoute un exemplaire neuf à chaque clé de ClésConcernés(0..NbClé) : inverse de Menu_EnleverNeuf.
    ''' </summary>
    Private Sub Menu_AjoutNeuf(ByRef ClésConcernés As Object, ByVal NbClé As Integer)
        Menu_Ajout(ClésConcernés, NbClé, False)
    End Sub

    ''' <summary>
    ''' Ajoute un exemplaire oblitéré à chaque clé de ClésConcernés(0..NbClé) : inverse de Menu_EnleverOblitere.
    ''' </summary>
    Private Sub Menu_AjoutOblitéré(ByRef ClésConcernés As Object, ByVal NbClé As Integer)
        Menu_Ajout(ClésConcernés, NbClé, True)
    End Sub

    ''' <summary>
    ''' Toutes les lignes sont lues et leurs nouvelles valeurs calculées avant la transaction ; les
    ''' mises à jour sont validées ensemble. NbTbrTotal compte tous les exemplaires, NbOblitere les
    ''' oblitérés.
    ''' </summary>
    Private Sub Menu_Ajout(ByRef ClésConcernés As Object, ByVal NbClé As Integer, ByVal Oblitéré As Boolean)
        Dim NumClé As Integer

        ' Utilisation de la connexion à la base de données
        Using BddTimbres
            ' Sur erreur, Close annule la transaction ouverte et l'erreur est ignorée ; l'appelant
            ' rafraîchit ses listes ensuite.
            Try
                ' Zone tampon : NbTbrTotal, NbOblitere et Utilisateur3 de chaque clé
                Dim ZoneTampon(2, NbClé) As String
                Dim LectureDonnéesCommande As OleDbCommand = BddTimbres.CreateCommand
                LectureDonnéesCommande.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Clef = ?"

                For NumClé = 0 To NbClé
                    LectureDonnéesCommande.Parameters.Clear()
                    LectureDonnéesCommande.Parameters.AddWithValue("@Clef", ClésConcernés(NumClé))
                    Dim LireRecord As OleDbDataReader = LectureDonnéesCommande.ExecuteReader
                    LireRecord.Read()
                    Dim NbTotal As Integer = LireRecord.GetValue(0)
                    Dim NbOblit As Integer = LireRecord.GetValue(1)
                    Dim Num As String = LireRecord.GetValue(2).ToString
                    LireRecord.Close()

                    If Num.Length <= 5 Then Num = "XXXXQ0X"
                    ' Le sixième caractère passe à "2" au premier neuf et à "5" au premier oblitéré,
                    ' comme les retraits le remettent à "5" / "2" quand le dernier part.
                    If Oblitéré Then
                        If NbOblit = 0 Then Mid$(Num, 6, 1) = "5"
                        NbOblit += 1
                    Else
                        If NbTotal - NbOblit = 0 Then Mid$(Num, 6, 1) = "2"
                    End If

                    ZoneTampon(0, NumClé) = NbTotal + 1
                    ZoneTampon(1, NumClé) = NbOblit
                    ZoneTampon(2, NumClé) = Num
                Next NumClé

                ' Début de la transaction, fermée par Commit lorsque tout est enregistré
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = ?, NbOblitere = ?, Utilisateur3 = ? WHERE Clef = ?"

                For NumClé = 0 To NbClé
                    ' Paramètres OleDb positionnels : même ordre que les ? de la requête
                    RequeteBddTimbres.Parameters.Clear()
                    RequeteBddTimbres.Parameters.AddWithValue("@NbTbrTotal", CInt(ZoneTampon(0, NumClé)))
                    RequeteBddTimbres.Parameters.AddWithValue("@NbOblitere", CInt(ZoneTampon(1, NumClé)))
                    RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", ZoneTampon(2, NumClé))
                    RequeteBddTimbres.Parameters.AddWithValue("@Clef", ClésConcernés(NumClé))
                    RequeteBddTimbres.ExecuteNonQuery()
                Next NumClé
                RequeteBddTimbres.Parameters.Clear()

                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch Ex As Exception
                BddTimbres.Close()
            End Try
        End Using

        ' End Using a libéré la connexion partagée : réouverture de Timbres.mdb
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
    End Sub
#End Region

End Class
