Imports System.Data.OleDb
Partial Public Class MiseEnPage
    Inherits System.Windows.Forms.Form

    Private Sub PictureAlignBas_Click(sender As Object, e As EventArgs) Handles PictureAlignBas.Click
        'Pour aligner sur les textes des derniers timbres déplacés sur la page.
        If TextBox_XYTexte.Text = "" Then Exit Sub
        Dim Clef As Object = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Clef = Liste_Textes.SelectedItems.Count
        Dim TimbresClef(Clef), PositionY(Clef), LargeurTexte(Clef) As Integer
        Dim i, j As Object
        'On récupère tous les numéros de clef uniques.
        'Les timbres ou textes qui sont sélectionnés doivent l'être suivant la position dans l'ordre
        'd'affichage de la liste, une nouvelle sélection remet les positions à -1.
        'Quant à la sélection dans la liste des timbres descriptifs de la page, c'est le numéro de clef
        'qui change avec la sélection du timbre sur la page.
        PositionY(0) = 0
        'On recherche le  Y le plus profond.
        For i = 1 To Clef
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                TimbresClef(i) = Liste_Timbres_Page.SelectedIndices(i - 1)
            Else
                TimbresClef(i) = Liste_Textes.SelectedIndices(i - 1)
            End If
        Next
        'On note la position verticale et la largeur des timbres et textes.
        Dim MaPositionX, MaLargeurX As String
        For j = 1 To Clef
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = TimbresClef(j)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = TimbresClef(j)
            End If
            Dim PosX As Object = InStr(1, TextBox_XYTexte.Text, "x", CompareMethod.Binary)
            Dim LargX As Object = InStr(1, TextBox_LHTexte.Text, "x", CompareMethod.Binary)
            Dim LaPage As Object = Collector.ComboBox_Numero3.Text
            If LargX > 0 Then
                MaLargeurX = Mid(TextBox_LHTexte.Text, 1, LargX - 1)
                MaLargeurX = Mid(TextBox_LHTexte.Text, LargX + 1, 20)
                LargeurTexte(j) = MaLargeurX
            End If
            If PosX > 0 Then
                MaPositionX = Mid(TextBox_XYTexte.Text, 1, PosX - 1)
                MaPositionX = Mid(TextBox_XYTexte.Text, PosX + 1, 20)
                PositionY(j) = MaPositionX + LargeurTexte(j)
            End If
        Next
        'On cherche parmi toutes les sélections descriptives (textes et timbres) quelle est la plus 
        'basse sur la page. Cela sera la position à laquelle toutes les autres sélections
        'seront alignées.
        For i = 1 To Clef
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = TimbresClef(i)
            Else
                Liste_Textes.SelectedIndex = TimbresClef(i)
            End If
            If PositionY(i) > PositionY(0) Then PositionY(0) = PositionY(i)
        Next
        'Il ne reste plus qu'à aligner toutes les sélections sur la position retenue.
        Dim MaPositionXTexte, MaPositionY As String
        Dim LaLargeur As Object
        For j = 1 To Clef
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = TimbresClef(j)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = TimbresClef(j)
            End If
            LaLargeur = InStr(1, TextBox_XYTexte.Text, "x", CompareMethod.Binary)
            MaPositionXTexte = "0"
            If LaLargeur > 0 Then
                MaPositionXTexte = Mid(TextBox_XYTexte.Text, 1, LaLargeur - 1)
                MaPositionY = Mid(TextBox_XYTexte.Text, LaLargeur + 1, 20)
            End If
            TextBox_XYTexte.Text = MaPositionXTexte & "x" & PositionY(0) - LargeurTexte(j)
            Bouton_ModTexte_Click(Nothing, Nothing)
        Next
        For i = 1 To Clef
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = TimbresClef(i)
            Else
                Liste_Textes.SelectedIndex = TimbresClef(i)
            End If
        Next
        Label_ErreurTexte.Text = ""
        Collector.TexteAlbum_Temp = ""
    End Sub

    Private Sub PictureAlignBas_MouseEnter(sender As Object, e As EventArgs) Handles PictureAlignBas.MouseEnter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Aligner sur le bas."
    End Sub

    Private Sub ComboBox_Pas_MouseEnter(sender As Object, e As EventArgs) Handles ComboBox_Pas.MouseEnter, ComboBox_Pas.Enter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Pas de déplacement sélectionné : " & ComboBox_Pas.Text & "mm."
    End Sub

    Private Sub ComboBox_Taille_MouseEnter(sender As Object, e As EventArgs) Handles ComboBox_Taille.MouseEnter, ComboBox_Taille.Enter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Taille du texte sélectionnée : " & ComboBox_Taille.Text
    End Sub

    Private Sub ListBox_Couleur_MouseEnter(sender As Object, e As EventArgs) Handles ListBox_Couleur.MouseEnter, ListBox_Couleur.Enter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Sélectionner la couleur du " & TextBox_Prochain.Text & "."
    End Sub

    Public Sub Bouton_AjoutTexte_Click(sender As Object, e As EventArgs) Handles Bouton_AjoutTexte.Click
        'On crée de nouveaux textes sur l'album.
        'tous les objets avec lesquels il est possible de travailler sur le texte sont réactivés.
        TextBox_Prochain.Enabled = True
        ComboBox_Pas.Enabled = True
        ComboBox_Taille.Enabled = True
        TextBox_Texte.Enabled = True
        cbGras.Enabled = True
        cbItalique.Enabled = True
        cbSouligné.Enabled = True
        ListBox_Couleur.Enabled = True
        Bouton_ModTexte.Enabled = True
        Bouton_AjoutTexte.Enabled = True
        Bouton_SupTexte.Enabled = True
        Dim Eu As Object = Collector.ComboBox_Pays.Text
        If Liste_Textes.Items.Count > 49 Then
            TextBox_Texte.Text = "50 TEXTES seulement peuvent être créés. Cet ajout ne sera pas pris en compte."
            Exit Sub
        End If
        If TextBox_XYTexte.Text = "" Then
            TextBox_XYTexte.Text = "10x10"
        Else
            'Ici si un timbre a été déposé sur la page, le curseur se place sous le timbre.
            Dim PosX As Object = InStr(1, TextBox_XYTexte.Text, "x", CompareMethod.Binary)
            Dim MaPositionX As String = "0"
            Dim MaPositionY As String = "0"
            If PosX > 0 Then
                MaPositionX = Mid(TextBox_XYTexte.Text, 1, PosX - 1)
                MaPositionY = Mid(TextBox_XYTexte.Text, PosX + 1, 20)
            End If
            MaPositionY = MaPositionY + 5
            If Val(MaPositionX) <= 0 Or Val(MaPositionY) <= 0 Or Val(MaPositionX) > 210 Or Val(MaPositionY) > 297 Then MaPositionY = MaPositionY - 5
            TextBox_XYTexte.Text = "10x" & MaPositionY
            'Exception pour les pages de garde, on place en centre haut.
            If TextBox_Texte.Text = "Rédiger la page de garde de l'Album virtuel." Then TextBox_XYTexte.Text = "55x" & MaPositionY
        End If
        If TextBox_Texte.Text = "" Then TextBox_Texte.Text = "Mon nouveau texte est ici"
        If ComboBox_Taille.Text = "" Then
            ComboBox_Taille.SelectedItem = "10px"
            ComboBox_Taille.SelectedIndex = 3
        End If
        If TextBox_Prochain.Text = "" Then TextBox_Prochain.Text = "TEXTE-01"
        'Dans les cas particuliers de textes à créer qui ne doivent pas encombrer la liste déroulante 
        'du choix des pays ou des lots, un texte doit être créé. Deux indices doivent être donnés pour
        'identifier le meilleur emplacement sur liste lors du prochain affichage de la liste des textes
        'inscrites sur les albums ou dans la partie MISE EN PAGE .
        Collector.Champ(1) = TextBox_Prochain.Text
        If Collector.Liste_Pays.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
            Collector.Champ(2) = "1000" 'L'année ne doit plus servir pour repérer les pages introduites
            'par les timbres descriptifs.
        End If
        If Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
            Collector.Champ(2) = "1001"
        End If
        If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
            Collector.Champ(2) = "1001"
        End If
        Dim Ecriture As String = Style_Texte()
        Collector.Champ(3) = Collector.GetStringSQL(Ecriture)
        Collector.Champ(4) = Collector.GetStringSQL(TextBox_Texte.Text)
        Dim ObservationTexte As String = TextBox_Texte.Text
        If Collector.Liste_Pays.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
            Collector.Champ(11) = Collector.GetStringPays(Collector.SauvePaysLotAlbum)
        Else
            Collector.Champ(11) = "NULL"
        End If
        Collector.Champ(18) = Collector.GetStringSQL("10x10")
        Collector.Champ(19) = Collector.GetStringSQL(TextBox_XYTexte.Text)
        Dim PositionTexte As String = TextBox_XYTexte.Text
        If Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
            Collector.Champ(20) = Collector.GetStringPays(Collector.SauvePaysLotAlbum)
            Collector.Champ(11) = Collector.GetStringPays(Collector.SauvePaysLotAlbum)
        Else
            If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                Collector.Champ(20) = "'" + Collector.ListBox_PaysAlbum.SelectedItem + "'"
                Collector.Champ(11) = "'" + Collector.ListBox_PaysAlbum.SelectedItem + "'"
            Else
                Collector.Champ(20) = "NULL"
            End If
        End If

        Dim OuPage As Object = Trim(Collector.ListBox_PagesAlbum.Text)
        'Si on repère qu'il y a une page à créer manuellement, on utilise ce chemin qui n'existera pas
        'dans la Bdd; il est utilisé comme page de garde ou préface.
        If Collector.ListBox_PagesAlbum.Text = "A définir" Then
            OuPage = "-PRÉFACE-"
            Collector.Bouton_Préface.Enabled = False
        End If
        If Collector.ListBox_PagesAlbum.Items.IndexOf("-PRÉFACE-") = -1 And OuPage = "-PRÉFACE-" Then
            Collector.ListBox_PagesAlbum.Items.Add("-PRÉFACE-")
            Collector.TabControl_Albums.SelectedIndex = 0
            Collector.ListBox_PagesAlbum.SelectedItem = "-PRÉFACE-"
            Collector.Bouton_Préface.Enabled = False
            If TextBox_Texte.Text = "" Then
                TextBox_Texte.Text = "Rédiger la page de garde de l'Album virtuel."
                TextBox_Prochain.Text = "TEXTE-01"
                TextBox_XYTexte.Text = "55x100"
            End If
        End If
        If TextBox_Texte.Text = "Rédiger la page de garde de l'Album virtuel." Then
            OuPage = "-PRÉFACE-"
            Collector.Bouton_Préface.Enabled = False
        End If
        Collector.Champ(21) = Collector.GetStringSQL(OuPage)
        'On initialise un nouveau texte.
        'On cherche la plus grande clef présente dans la BDD.
        Dim Cmd_ClefMax As System.Data.OleDb.OleDbCommand = Collector.BddTimbres.CreateCommand
        Cmd_ClefMax.CommandText = "SELECT MAX(Clef) FROM Timbres"
        Dim Lecture_ClefMax As System.Data.OleDb.OleDbDataReader = Cmd_ClefMax.ExecuteReader()
        Lecture_ClefMax.Read()
        If IsDBNull(Lecture_ClefMax.GetValue(0)) Then
            'On crée une clef puisqu'elle n'est pas présente.
            Collector.Clef_Max = 1
        Else
            'On augmente la clef dernière.
            Collector.Clef_Max = Lecture_ClefMax.GetValue(0) + 1
        End If
        'On a trouvé la première clef libre.
        Lecture_ClefMax.Close()
        Try
            Try
                Collector.ConnectBddTimbres = Collector.BddTimbres.BeginTransaction
                Collector.RequeteBddTimbres.Connection = Collector.BddTimbres
                Collector.RequeteBddTimbres.Transaction = Collector.ConnectBddTimbres
                Collector.RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) VALUES ('" + Str(Collector.Clef_Max) + "',?," + Collector.Champ(2) + ",?,NULL,0,0,0,0,0,?," + Collector.Champ(11) + ",NULL,NULL,0,NULL,NULL,NULL,?,?," + Collector.Champ(20) + ",?,NULL,NULL,NULL)"
                Collector.RequeteBddTimbres.Parameters.Clear()
                Collector.RequeteBddTimbres.Parameters.AddWithValue("@Numero", CStr(Collector.Champ(1)))
                Collector.RequeteBddTimbres.Parameters.AddWithValue("@ValeurCouleur", Ecriture)
                Collector.RequeteBddTimbres.Parameters.AddWithValue("@Observation", ObservationTexte)
                Collector.RequeteBddTimbres.Parameters.AddWithValue("@Numero2", PositionTexte)
                Collector.RequeteBddTimbres.Parameters.AddWithValue("@Numero3", "10x10")
                Collector.RequeteBddTimbres.Parameters.AddWithValue("@Page", CStr(OuPage))
                Collector.RequeteBddTimbres.ExecuteNonQuery()
                Collector.ConnectBddTimbres.Commit()
                Collector.BddTimbres.Close()
            Finally
                Collector.RequeteBddTimbres.Parameters.Clear()
            End Try
        Finally
            Collector.BddTimbres.Dispose()
            Collector.BddTimbres = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            Collector.BddTimbres.Open()
        End Try
        Dim CmdTexte As OleDb.OleDbCommand = Collector.BddTimbres.CreateCommand()
        If Collector.Liste_Pays.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
            CmdTexte.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Pays = " + Collector.GetStringSQL(Collector.SauvePaysLotAlbum) + ") AND (Annee = 1000) AND (Lot IS NULL) AND (Page=" + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
        End If
        If Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
            CmdTexte.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Lot = " + Collector.GetStringSQL(Collector.SauvePaysLotAlbum) + ") AND (Annee = 1001) AND (Page =" + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
        End If
        If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
            CmdTexte.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Lot = " + Collector.GetStringSQL(Collector.SauvePaysLotAlbum) + ") AND (Annee = 1001) AND (Page =" + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
        End If
        Dim Lecteur_Textes As OleDb.OleDbDataReader = CmdTexte.ExecuteReader()
        Liste_Textes.Items.Clear()
        Dim i As Integer
        Do While Lecteur_Textes.Read
            i = i + 1
            Liste_Textes.Items.Add(Lecteur_Textes.GetString(1))
            Collector.Textes(i, 0) = Lecteur_Textes.GetValue(0)
            Collector.Textes(i, 1) = Lecteur_Textes.GetString(1)
            Collector.Textes(i, 2) = Lecteur_Textes.GetValue(2).ToString()
            Collector.Textes(i, 3) = Lecteur_Textes.GetValue(3).ToString()
            Collector.Textes(i, 4) = Lecteur_Textes.GetValue(4).ToString()
        Loop
        Lecteur_Textes.Close()
        Collector.AfficheHTML()
        Liste_Textes.SelectedItem = TextBox_Prochain.Text
        If Liste_Textes.Items.Count <> 0 Then
            TextBox_Prochain.Text = "TEXTE-" & Format(CInt(Strings.Right(Liste_Textes.Items(Liste_Textes.Items.Count - 1), 2)) + 1, "00")
        Else
            TextBox_Prochain.Text = "TEXTE-01"
        End If
    End Sub

    Private Sub Bouton_AjoutTexte_MouseEnter(sender As Object, e As EventArgs) Handles Bouton_AjoutTexte.MouseEnter, Bouton_AjoutTexte.Enter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Créer le " & TextBox_Prochain.Text & " sur la page de l'album."
    End Sub

End Class
