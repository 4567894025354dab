Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    '****************************************************************************************
    '* Variables CollecTor                                                                  *
    '****************************************************************************************

    '****************************************************************************************
    '* Menu Catalogue/Manquants : Ajouter TOUS les timbres manquants d'une année à la Liste *
    '* des timbres convoités                                                                *
    '****************************************************************************************
    Private Sub ToolStripMenuItem33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem33.Click

        'Affichage du curseur en "Patientez"
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Cursor = Cursors.WaitCursor

        'De façon à ne pas déclencher de sélection de la liste des timbres lors du déclenchement de la sélection 
        'des années
        EntréeRecherche = True
        AlbumsModif = True

        ' With no year selected this is -1. The arrays are then empty, no pass runs and only the
        ' final refresh happens.
        Dim NbTbr As Object = Liste_Années.SelectedItems.Count - 1
        Dim Annees_Selectionnées(NbTbr) As Integer
        ' The indices are copied before the loop because ClearSelected below empties the selection
        ' on the first pass.
        Liste_Années.SelectedIndices.CopyTo(Annees_Selectionnées, 0)

        ' Variable pour le suivi
        Dim v As Integer

        For v = 0 To NbTbr

            'Déclaration des variables utilisées pour la sélection tri ou non des timbres manquants ou doublons 
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            'Sélection d'une année
            Liste_Années.SelectedIndex = Annees_Selectionnées(v)

            ' Déclaration des variables utilisées pour la gestion des Manquants
            Dim NbTimbres As Object = Liste_Timbres.Items.Count - 1
            Dim NbTbr3 As Integer
            Dim Clef1(NbTimbres) As Object
            Dim Num(NbTimbres) As Object
            Dim Index(NbTimbres) As Integer
            Dim NbrMnq As Object
            Dim NbTbrTotal As Integer
            Dim NbOblitere As Integer
            Dim Utilisateur3 As String
            Dim NumMnq As Integer
            Dim M As Object

            NbrMnq = ListBox_Mancoliste.Items.Count - 1
            NbTbrTotal = 0
            NbOblitere = 1

            Liste_Timbres.Items.CopyTo(Num, 0)
            For NbTbr3 = 0 To NbTimbres
                Index(NbTbr3) = NbTbr3
            Next NbTbr3
            For NbTbr3 = 0 To NbTimbres
                ' Index holds 0 to NbTimbres in order, so each key is taken from the same position
                ' as its stamp. ListBox_Clés_Timbres must stay parallel to Liste_Timbres.
                Clef1(NbTbr3) = ListBox_Clés_Timbres.Items(Index(NbTbr3))
            Next NbTbr3

            ' Enregistrement de la page des timbres manquants choisie . 
            Using BddTimbres
                ' Any error abandons the whole year. Close rolls back the uncommitted transaction,
                ' the error is shown, and the loop goes on with the next year.
                Try
                    ' Ouvre la transaction 
                    ConnectBddTimbres = BddTimbres.BeginTransaction

                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres

                    ' Scrutation de tous les timbres de l'année ( présents ou manquants ) 
                    For NumMnq = 0 To NbTimbres
                        ' The match is on the displayed text of the stamp, not its key. When two
                        ' entries share the same text, IndexOf returns the first one. Stamps not
                        ' yet in ListBox_Mancoliste get a new row copied from their catalogue row,
                        ' with Lot MANCOLISTE and Valeur 0. Those already listed have their
                        ' counters raised instead.
                        If ListBox_Mancoliste.Items.IndexOf(Num(NumMnq)) = -1 Then
                            ' Le timbre est présent 
                            ' Lecture le champ Utilisateur3 de la table pour mise à jour 
                            RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & Clef1(NumMnq)
                            RequeteBddTimbres.ExecuteNonQuery()
                            Dim LireRecord As OleDbDataReader
                            LireRecord = RequeteBddTimbres.ExecuteReader
                            LireRecord.Read()
                            Utilisateur3 = LireRecord.GetValue(0).ToString
                            ' The Mid$ assignment needs a sixth character to overwrite. Shorter or
                            ' empty values are replaced by the seven-character default first.
                            If Utilisateur3.Length <= 5 Then
                                Utilisateur3 = "XXXXQ0X"
                            End If
                            If NbTbrTotal = 1 Then Mid$(Utilisateur3, 6, 1) = "2"
                            If NbOblitere = 1 Then Mid$(Utilisateur3, 6, 1) = "5"
                            LireRecord.Close()

                            ' Mise à jour le champ Utilisateur3 de la table 
                            RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) " & "SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, " & NbTbrTotal + NbOblitere & ", " & NbOblitere & ", 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'MANCOLISTE', NULL, Utilisateur1, NULL, " & "'" & Replace(Utilisateur3, "'", "''") & "'" & " FROM Timbres WHERE Clef = " & Clef1(NumMnq)
                            RequeteBddTimbres.ExecuteNonQuery()

                        Else
                            ' Timbre manquant 
                            M = ListBox_Mancoliste.Items.IndexOf(Num(NumMnq))
                            If M <> -1 Then
                                Dim Clef As Object
                                ' ListBox_Clés_Mancoliste must stay parallel to
                                ' ListBox_Mancoliste, position for position.
                                Clef = ListBox_Clés_Mancoliste.Items(M)
                                ' Lecture le champ Utilisateur3 de la table pour mise à jour 
                                RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Clef = " & Clef
                                Dim LireRecord As OleDbDataReader
                                LireRecord = RequeteBddTimbres.ExecuteReader
                                LireRecord.Read()
                                Dim NbTbrTotal_v As Object
                                Dim NbOblitere_v As Object
                                ' Both counters rise by one per pass, because NbTbrTotal is 0 and
                                ' NbOblitere is 1. A row holding 2 and 1 becomes 3 and 2.
                                ' NbOblitere_v is then above zero whenever the stored value is not
                                ' negative, so the sixth character becomes 5.
                                NbTbrTotal_v = LireRecord.GetValue(0) + NbTbrTotal + NbOblitere
                                NbOblitere_v = LireRecord.GetValue(1) + NbOblitere
                                Utilisateur3 = LireRecord.GetValue(2).ToString
                                If Utilisateur3.Length <= 5 Then
                                    Utilisateur3 = "XXXXQ0X"
                                End If
                                If NbOblitere_v = 0 Then Mid$(Utilisateur3, 6, 1) = "2"
                                If NbOblitere_v > 0 Then Mid$(Utilisateur3, 6, 1) = "5"
                                LireRecord.Close()

                                ' Mise à jour le champ Utilisateur3 de la table 
                                RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & NbTbrTotal_v & ", NbOblitere = " & NbOblitere_v & ", Utilisateur3 = '" & Replace(Utilisateur3, "'", "''") & "' WHERE Clef = " & Clef
                                RequeteBddTimbres.ExecuteNonQuery()
                            End If

                        End If
                    Next NumMnq
                    ' Fermer la transaction 
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()


                Catch Ex As Exception
                    ' Gestion des erreurs 
                    BddTimbres.Close()
                    MsgBox("Une erreur est intervenue lors de l'enregistrement de l'année sélectionnée. Les modifications de cette année n'ont pas été enregistrées." & vbCrLf & Ex.Message, MsgBoxStyle.Exclamation, "Erreur d'accès à la base de données")

                End Try
            End Using

            ' Ouverture de la base de données Timbres.mdb 
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()

        Next v


        ' Affichage de la liste des manquants pour contrôle
        Liste_Années.ClearSelected()
        SelMultiple = True
        ' Reselecting every processed year restores the user's selection before the wanted list is
        ' shown.
        For v = NbTbr To 0 Step -1
            Liste_Années.SelectedIndex = Annees_Selectionnées(v)
        Next v
        SelMultiple = False
        ' Bouton_M_Click does nothing while DISPOLISTE or a lot outside the lists is selected, so
        ' no refresh happens in that case.
        Bouton_M_Click(Nothing, Nothing)

        'Affichage du curseur par défaut
        Cursor = Cursors.Default
    End Sub

    '****************************************************************************************
    '* Entrée : (Coches Neuf et Oblitéré)                                                   *
    '****************************************************************************************
    Private Sub TextBox_CoteNeuf_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_CoteOblitere.Leave, TextBox_CoteNeuf.Leave
        ' Both boxes share this handler. The late-bound sender name tells which one was left.
        Dim NumerSaisie As String = sender.name
        Dim Cote As Double
        Dim Decimales As Integer

        If NumerSaisie = "TextBox_CoteNeuf" Then
            Cote = GetEuro(TextBox_CoteNeuf.Text)

            ' Mise en forme de la cote Neuf selon les ajustements Européen
            If Cote >= 100 Then
                Decimales = 0
            Else
                Decimales = 2
            End If
            ' Negative values are shown in parentheses and digits are grouped.
            TextBox_CoteNeuf.Text = FormatCurrency(Cote, Decimales, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.True)
        End If

        If NumerSaisie = "TextBox_CoteOblitere" Then
            Cote = GetEuro(TextBox_CoteOblitere.Text)

            ' Mise en forme de la cote Oblitéré selon les ajustements Européen
            If Cote >= 100 Then
                Decimales = 0
            Else
                Decimales = 2
            End If
            TextBox_CoteOblitere.Text = FormatCurrency(Cote, Decimales, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.True)
        End If

    End Sub

    '****************************************************************************************
    '* Bouton du menu "Collection"                                                          *
    '****************************************************************************************
    Private Sub Bouton_C_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_C.Click
        ' InStr on "OLISTE" matches both MANCOLISTE and DISPOLISTE, so the collection view is
        ' refused while either list is the selected lot. With nothing selected, InStr returns 0
        ' and the view opens.
        If InStr(Liste_Lots_Thèmes.SelectedItem, "OLISTE") <> 0 Then Exit Sub
        Liste_Sélectionnée = "C"
        Afficher_Listes_Timbres(Liste_Sélectionnée)
        Liste_Timbres2_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    '****************************************************************************************
    '* Bouton du menu "Manquants"                                                           *
    '****************************************************************************************
    Private Sub Bouton_M_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_M.Click
        If Liste_Lots_Thèmes.SelectedItem = "DISPOLISTE" Then Exit Sub
        ' Nothing selected compares equal to "", so the view opens with no lot, or with a list lot
        ' other than DISPOLISTE.
        If (Liste_Lots_Thèmes.SelectedItem <> "") And (InStr(Liste_Lots_Thèmes.SelectedItem, "OLISTE") = 0) Then Exit Sub
        Liste_Sélectionnée = "M"
        Afficher_Listes_Timbres("M")
        ListBox_Mancoliste_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    '****************************************************************************************
    '* Bouton du menu "Doublons"                                                            *
    '****************************************************************************************
    Private Sub Bouton_D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_D.Click
        If Liste_Lots_Thèmes.SelectedItem = "MANCOLISTE" Then Exit Sub
        ' Mirror of Bouton_M_Click: allowed with no lot, or with a list lot other than MANCOLISTE.
        If (Liste_Lots_Thèmes.SelectedItem <> "") And (InStr(Liste_Lots_Thèmes.SelectedItem, "OLISTE") = 0) Then Exit Sub
        Liste_Sélectionnée = "D"
        Afficher_Listes_Timbres("D")
        ListBox_Dispoliste_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    '****************************************************************************************
    '* Pseudo utilisateur (Arrivé du curseur)                                               *
    '****************************************************************************************
    Private Sub TextBox_Utilisateur_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Utilisateur.MouseLeave, TextBox_Utilisateur.Leave
        ' Text holding only spaces counts as empty.
        If Trim(TextBox_Utilisateur.Text) = "" Then TextBox_Utilisateur.Text = "Pseudo à renseigner"
    End Sub

    '****************************************************************************************
    '* Clavier : Touche Entrée, Flèche Dessus et Dessous                                    *
    '****************************************************************************************
    Private Sub ComboBox_Album2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_Album2.KeyPress
        ' Si l'utilisateur clique sur la touche Entrée 
        If e.KeyChar = Chr(13) Then
            If ComboBox_Album2.Items.IndexOf(ComboBox_Album2.Text) = -1 Then
                ' Text that is not one of the albums is replaced by the prompt before the search
                ' runs.
                ComboBox_Album2.Text = "Sélectionnez un album"
            End If
            Bouton_Rechercher_Click(Nothing, Nothing)
        Else
            ' Blocage des touches Flèches dessus / dessous 
            If e.KeyChar <> "" Then e.KeyChar = Chr(0)
        End If
    End Sub

    '****************************************************************************************
    '* Bouton permet la consultation des timbres précédents dans la liste                   *
    '****************************************************************************************
    Private Sub Bouton_Précédent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Précédent.Click, Bouton_Précédent1.Click, Bouton_Précédent2.Click
        Dim CurseurMenu As Integer
        ' Exits on the first stamp (0) and when nothing is selected (-1).
        If Liste_Timbres.SelectedIndex <= 0 Then Exit Sub
        CurseurMenu = Liste_Timbres.SelectedIndex
        Bouton_PrecVuiv1 = True
        ' Clearing first leaves only the previous stamp selected when the list allows several
        ' selections. The change handler is then called directly.
        Liste_Timbres.ClearSelected()
        Liste_Timbres.SelectedIndex = CurseurMenu - 1
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    '****************************************************************************************
    '* Page de mise à jour : Zone des polices Outils de retouches photos                    *
    '****************************************************************************************
    Private Sub ComboBox_Polices_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_Polices.KeyPress, ComboBox_Echelles.KeyPress
        ' Blocage des touches Flèches dessus / dessous 
        If e.KeyChar <> "" Then e.KeyChar = Chr(0)
    End Sub

    Private Sub TextBox_ValeurCouleur_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_ValeurCouleur.Leave
        TextBox_ValeurCouleur.Text = Corriger_Champ(TextBox_ValeurCouleur.Text, 128)
    End Sub

    '****************************************************************************************
    '* Rétablir la hauteur de la TextBox_Description                                        *
    '****************************************************************************************
    Private Sub TextBox_Description_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Description.Leave
        ' TextBox2 stays two pixels taller than TextBox_Description in both sizes (45 for 43, 95
        ' for 93), so change them together.
        TextBox_Description.Height = 43
        TextBox2.Height = 45
    End Sub

    Private Sub RichTextBox_Observation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox_Observation.Leave
        ' TextBox1 follows RichTextBox_Observation the same way, 45 for 43.
        RichTextBox_Observation.Height = 43
        TextBox1.Height = 45
    End Sub

    Private Sub TextBox_Description_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Description.MouseLeave
        TextBox_Description.Height = 43
        TextBox2.Height = 45
    End Sub

    Private Sub RichTextBox_Observation_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox_Observation.MouseLeave
        RichTextBox_Observation.Height = 43
        TextBox1.Height = 45
    End Sub

    '****************************************************************************************
    '* TextBox_Description Dimensionnement automatique                                      *
    '****************************************************************************************
    Private Sub TextBox_Description_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_Description.KeyPress

        ' Il s'agit ici de gérer volume de la zone de texte "Description" afin qu'elle ait une hauteur variable suivant le nombre de lignes de texte
        ' 1) Si l'on a déjà atteint une hauteur de 3 lignes
        ' 2) Si le nombre de caratères est supérieur à 150 ( valeur arbitraire ) - Dims

        If InStr(TextBox_Description.Text, Chr(13)) Or TextBox_Description.Text.Length > 150 Then
            ' Si l'utilisateur clique sur la touche Suppr ou Entrée 
            Dim K As Object
            ' K counts carriage returns, as the length minus the length with them removed.
            ' KeyPress runs before the key is applied, so Backspace counts as removing one return
            ' and Enter as adding one. Two returns plus Enter give K = 3, and the box grows.
            K = TextBox_Description.Text.Length - Len(Replace(TextBox_Description.Text, Chr(13), ""))
            ' Si suppression d'un retour chariot 
            If e.KeyChar = Chr(8) Then K = K - 1
            If e.KeyChar = Chr(13) Then K = K + 1
            If K > 2 Or TextBox_Description.Text.Length > 150 Then
                ' The height test keeps an already enlarged box from being resized again.
                If TextBox_Description.Height < 75 Then
                    TextBox_Description.Height = 93
                    TextBox2.Height = 95
                End If
            Else
                ' Réinitialise 
                TextBox_Description.Height = 43
                TextBox2.Height = 45
            End If
        End If
    End Sub

    '****************************************************************************************
    '* Supprimer une ou plusieurs images de timbre dans le catalogue                        *
    '****************************************************************************************
    Private Sub EnleverUnTimbreNeufNToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnleverUnTimbreNeufNToolStripMenuItem.Click
        'De façon à ne pas déclencher de sélection de la liste des timbres lors du déclenchement de la sélection des années
        EntréeRecherche = True
        AlbumsModif = True

        ' La limite de l'enlèvement d'un Doublon ou d'une Mancoliste est 0
        Select Case Liste_Sélectionnée
            ' Liste_Sélectionnée is set by the C, M and D view buttons. Any other value leaves
            ' this menu without effect.
            Case "C"
                Dim ClésConcerneés() As Object

                ' Enlève le timbre Doublon / Mancoliste dans la table Timbres
                Dim NumClé As Integer
                Dim CléNumClé() As Integer
                Dim NbClé As Integer
                Dim IndexAnnée As Integer

                NbClé = Liste_Timbres2.SelectedItems.Count - 1
                ReDim ClésConcerneés(NbClé)
                ReDim CléNumClé(Liste_Timbres.SelectedIndices.Count - 1)
                ' The year index is taken before the removal, so the same year can be selected
                ' again once the lists are rebuilt.
                IndexAnnée = Liste_Années.SelectedIndex
                Liste_Timbres.SelectedIndices.CopyTo(CléNumClé, 0)
                For NumClé = 0 To NbClé
                    ' Clés_Liste_Timbres2 must be indexed like Liste_Timbres2.
                    ClésConcerneés(NumClé) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices(NumClé))
                Next NumClé

                ' Enlève le timbre Doublon / Mancoliste dans la table Timbres et la mise à jour de Liste_Timbres
                Menu_EnleverNeuf(ClésConcerneés, NbClé)

                ' Affichage le nouveau Manquant
                Liste_Années.ClearSelected()
                Liste_Années.SelectedIndex = IndexAnnée

                ' Affichage des nouveaux manquants
                SelMultiple = True
                For NumClé = UBound(CléNumClé) To 0 Step -1
                    Liste_Timbres.SelectedIndex = CléNumClé(NumClé)
                Next NumClé
                SelMultiple = False

                Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)

                Bouton_C_Click(Nothing, Nothing)

                If Liste_Timbres2.Items.Count = 0 Then
                    Bouton = "Modifier"
                    Select_Année()
                    For NumClé = UBound(CléNumClé) To 0 Step -1
                        Liste_Timbres.SelectedIndex = CléNumClé(NumClé)
                    Next NumClé
                Else
                End If

            Case "D"

                Dim DoublonsConcernés() As Object
                Dim NumClé As Integer
                Dim CléNumDoublon() As Integer
                Dim IndexAnnée As Integer
                Dim ChoixAnnée As String
                Dim NbDoublon As Integer

                NbDoublon = ListBox_Dispoliste.SelectedItems.Count - 1
                ReDim DoublonsConcernés(NbDoublon)
                ReDim CléNumDoublon(NbDoublon)
                IndexAnnée = Liste_Années.SelectedIndex
                ' A year must be selected here; otherwise SelectedItem is Nothing and ToString
                ' throws. The year text, not the index, is what is restored before Select_Année.
                ChoixAnnée = Liste_Années.SelectedItem.ToString
                ListBox_Dispoliste.SelectedIndices.CopyTo(CléNumDoublon, 0)
                For NumClé = 0 To NbDoublon
                    DoublonsConcernés(NumClé) = ListBox_Clés_Dispoliste.Items(ListBox_Dispoliste.SelectedIndices(NumClé))
                Next NumClé

                ' Enlève le timbre Doublon / Mancoliste dans la table Timbres et la mise à jour de Liste_Timbres
                Menu_EnleverNeuf(DoublonsConcernés, NbDoublon)

                ' Retour à la Dispoliste et maj de l'affichage de la collection
                Maj_Catalogue()
                Bouton = "Confirmer"
                If Choix_Lot <> "" And InStr(Choix_Lot, "OLISTE") > 0 Then
                    Select_Lot()
                Else
                    Select_Pays()
                End If
                Choix_Année = ChoixAnnée
                Select_Année()

                ' Affichage de la nouvelle Dispoliste
                For NumClé = NbDoublon To 0 Step -1
                    ' A removed key may be gone after the delete of empty rows, so only keys still
                    ' listed are reselected.
                    If ListBox_Clés_Dispoliste.Items.IndexOf(DoublonsConcernés(NumClé)) <> -1 Then
                        ListBox_Dispoliste.SelectedIndex = ListBox_Clés_Dispoliste.Items.IndexOf(DoublonsConcernés(NumClé))
                    End If
                Next NumClé

                ' Choix_Année was set to ChoixAnnée just above. So this test is true only if
                ' Select_Année changed it, and the first item is then selected instead.
                If Choix_Année <> ChoixAnnée Then
                    If Choix_Lot = "DISPOLISTE" Then
                        ListBox_Dispoliste.SelectedIndex = 0
                    Else
                        Liste_Timbres.SelectedIndex = 0
                    End If
                Else
                    Bouton_D_Click(Nothing, Nothing)
                    Liste_Timbres.SelectedIndex = 0
                End If

            Case "M"
                Dim MancoConcernés() As Object
                Dim NumClé As Integer
                Dim CléNumMancolist() As Integer
                Dim IndexAnnée As Integer
                Dim ChoixAnnée As String
                Dim NbMancoliste As Integer

                ' Same sequence as the Doublons case, on ListBox_Mancoliste and its key list.
                NbMancoliste = ListBox_Mancoliste.SelectedItems.Count - 1
                ReDim MancoConcernés(NbMancoliste)
                ReDim CléNumMancolist(NbMancoliste)
                IndexAnnée = Liste_Années.SelectedIndex
                ChoixAnnée = Liste_Années.SelectedItem.ToString
                ListBox_Mancoliste.SelectedIndices.CopyTo(CléNumMancolist, 0)
                For NumClé = 0 To NbMancoliste
                    MancoConcernés(NumClé) = ListBox_Clés_Mancoliste.Items(ListBox_Mancoliste.SelectedIndices(NumClé))
                Next NumClé

                ' Enlève le timbre Doublon / Mancoliste dans la table Timbres et la mise à jour de Liste_Timbres
                Menu_EnleverNeuf(MancoConcernés, NbMancoliste)

                ' Retour à la Mancoliste et maj de l'affichage de la collection
                Maj_Catalogue()
                Bouton = "Confirmer"
                If Choix_Lot <> "" And InStr(Choix_Lot, "OLISTE") > 0 Then
                    Select_Lot()
                Else
                    Select_Pays()
                End If
                Choix_Année = ChoixAnnée
                Select_Année()

                ' Affichage du nouveau Manquant
                For NumClé = NbMancoliste To 0 Step -1
                    If ListBox_Clés_Mancoliste.Items.IndexOf(MancoConcernés(NumClé)) <> -1 Then
                        ListBox_Mancoliste.SelectedIndex = ListBox_Clés_Mancoliste.Items.IndexOf(MancoConcernés(NumClé))
                    End If
                Next NumClé

                If Choix_Année <> ChoixAnnée Then
                    If Choix_Lot = "MANCOLISTE" Then
                        ListBox_Mancoliste.SelectedIndex = 0
                    Else
                        Liste_Timbres.SelectedIndex = 0
                    End If
                Else
                    Bouton_M_Click(Nothing, Nothing)
                    Liste_Timbres.SelectedIndex = 0

                End If

        End Select
    End Sub

    ''' <summary>
    ''' Removes one mint copy for each key in ClésConcernés from 0 to NbClé; NbClé is the last
    ''' index, not the count. All rows are read and their new values computed before the transaction
    ''' opens. The updates and the cleanup delete then commit together.
    ''' </summary>
    Private Sub Menu_EnleverNeuf(ByRef ClésConcernés As Object, ByVal NbClé As Integer)
        ' Récupère le nombre de doublons, d'oblitérés et les catégories des clés en cours d'effacement
        Dim NumClé As Integer

        ' Utilisation de la connexion à la base de données
        Using BddTimbres
            ' On any error, Close rolls back an open transaction and the error is reported. The
            ' caller still refreshes the lists afterwards.
            Try

                ' Création de la zone Tampon pour l'enregistrement des modifications
                Dim ZoneTampon(3, 0) As String
                Dim NbrNeufToBeCorrected As Integer

                ' Créer ou récupérer la référence d'un objet de type OleDbCommand à partir de la propriété CreateCommand de l'objet Connect.
                Dim LectureDonnéesCommande As OleDbCommand
                LectureDonnéesCommande = BddTimbres.CreateCommand

                ' Lire les données de la table Timbres pour construire la zone tampon ZoneTampon
                For NumClé = 0 To NbClé
                    LectureDonnéesCommande.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3, Valeur FROM Timbres WHERE Clef = " & Str(ClésConcernés(NumClé))
                    Dim LireRecord As OleDbDataReader
                    LireRecord = LectureDonnéesCommande.ExecuteReader
                    LireRecord.Read()
                    ZoneTampon(0, NumClé) = LireRecord.GetValue(0)
                    ZoneTampon(1, NumClé) = LireRecord.GetValue(1)
                    ZoneTampon(2, NumClé) = LireRecord.GetValue(2).ToString
                    ZoneTampon(3, NumClé) = LireRecord.GetValue(3)

                    ' Décrémente le total et remet le n° du timbre au NEUF ( dans le doute !)
                    NbrNeufToBeCorrected = CInt(ZoneTampon(0, NumClé)) - CInt(ZoneTampon(1, NumClé))
                    If NbrNeufToBeCorrected > 0 Then
                        ZoneTampon(0, NumClé) = LireRecord.GetValue(0) - 1
                        NbrNeufToBeCorrected = NbrNeufToBeCorrected - 1
                    End If

                    ' Mise à 5 du sixième caractère si oblitéré
                    If NbrNeufToBeCorrected = 0 And CInt(ZoneTampon(1, NumClé)) >= 0 Then
                        Dim Num As String
                        Num = ZoneTampon(2, NumClé)
                        If Num.Length <= 5 Then
                            Num = "XXXXQ0X"
                        End If
                        ' A sixth character that is not a digit makes CInt throw. This happens
                        ' before the transaction opens, so no key of the batch is written.
                        If CInt(Mid(Num, 6, 1)) < 5 Then Mid$(Num, 6, 1) = "5"
                        If CInt(ZoneTampon(0, NumClé)) = 0 Then
                            Mid$(Num, 6, 1) = "0"
                            ZoneTampon(3, NumClé) = "0"
                        End If
                        ZoneTampon(2, NumClé) = Num
                    End If

                    ' Incrémente la capacité de la zone tampon de +1
                    ReDim Preserve ZoneTampon(3, (NumClé + 1))

                    ' Fermer l'objet de type DataReader
                    LireRecord.Close()

                Next NumClé

                ' Début de l'ouverture d'une zone tampon qui sera fermé par connexion.commit lorsque terminée 
                ConnectBddTimbres = BddTimbres.BeginTransaction

                ' Associer la commande à la connexion et à la transaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres


                ' Enregistrement des nouvelles modifs effectuées lors du traitement des clés sélectionnées 
                For NumClé = 0 To NbClé

                    RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & ZoneTampon(0, NumClé) & ", Utilisateur3 = '" & Replace(ZoneTampon(2, NumClé), "'", "''") & "', Valeur = '" & Replace(ZoneTampon(3, NumClé), "'", "''") & "' WHERE Clef = " & Str(ClésConcernés(NumClé))
                    RequeteBddTimbres.ExecuteNonQuery()

                Next NumClé

                ' Supprime les lignes des manquants dont le Total de Timbre 
                RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE NbTbrTotal = 0 AND (Lot = 'MANCOLISTE' OR Lot = 'DISPOLISTE')"
                RequeteBddTimbres.ExecuteNonQuery()

                ' Fermer la transaction 
                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch Ex As Exception
                ' Gestion des erreurs 
                BddTimbres.Close()
                MsgBox("Une erreur est intervenue pendant le retrait des timbres neufs. Aucune modification n'a été enregistrée." & vbCrLf & Ex.Message, vbExclamation, "Erreur de mise à jour")

            End Try

        End Using

        ' Ouverture de la base de données Timbres.mdb 
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

    End Sub

End Class
