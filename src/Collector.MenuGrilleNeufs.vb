Option Explicit On
Option Infer Off

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Security.AccessControl
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.IO.Path
Imports System.Math
Imports System.Threading.Thread

Partial Public Class Collector
    Inherits Form

#Region "Evènements non traités"



    ' TRAITEMENT DES TIMBRES OBLITERES :
    '-----------------------------------

    Private Sub Menu_AnnéeOblitéré()

        ' La ou les années sont affichées en MAJUSCULES GRASSES dans la liste 'Années'

        Dim NoItem As Integer, ValNoItem As Object, ValNoIndex As Object
        Dim L As Integer, C As Integer
        Dim Indice_Timbre As Integer, ValIndice_Timbre As Object
        Dim TableTemp_Années(), TableTemp_IndexAnnées() As Object
        Dim TableTemp_Timbres(), TableTemp_Index() As Object, TableTemp_TrieIndex() As Integer
        Dim MySqlCmd_Dispo2_Lect As OleDbDataReader, MachaineTemporaire As String
        Dim objErr As Exception


        ' Traitement masqué :
        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor

        ' Initialisations :
        ValNoItem = Liste_Années.SelectedItems.Count - 1
        ' With no year selected this gives a zero-length array and the loop below does not run.
        ReDim TableTemp_Années(ValNoItem), TableTemp_IndexAnnées(ValNoItem)
        Liste_Années.SelectedItems.CopyTo(TableTemp_Années, 0)
        Liste_Années.SelectedIndices.CopyTo(TableTemp_IndexAnnées, 0)

        ' Boucle de traitement de chaque année sélectionnée :
        For NoItem = 0 To ValNoItem
            SelMultipleAnnées = True ' Évite le traitement par 'Liste_Années_SelectedIndexChanged'
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            ValNoIndex = TableTemp_IndexAnnées(NoItem)
            ' Liste_Timbres and ListBox_Clés_Timbres are read only after this selection, so it
            ' must come before the copies below.
            Liste_Années.SelectedIndex = ValNoIndex
            ' Boucle de traitement de chaque timbre de la liste de timbres :
            ValIndice_Timbre = Liste_Timbres.Items.Count - 1
            ReDim TableTemp_Timbres(ValIndice_Timbre), TableTemp_Index(ValIndice_Timbre), TableTemp_TrieIndex(ValIndice_Timbre)
            ' Initialisation des variables :
            Liste_Timbres.Items.CopyTo(TableTemp_Index, 0)
            For L = 0 To ValIndice_Timbre
                ' Identity order: stamp C takes key C.
                TableTemp_TrieIndex(L) = L
            Next L
            ' Lecture des clés des timbres :
            For C = 0 To ValIndice_Timbre
                ' The key list is read by the same positions as Liste_Timbres, so it needs at
                ' least as many items; this runs outside the Try.
                TableTemp_Timbres(C) = ListBox_Clés_Timbres.Items.Item(TableTemp_TrieIndex(C))
            Next C
            ' Using disposes the shared BddTimbres connection at End Using, so a new connection
            ' must be created and opened after each year before the next pass or any later query
            ' can use it.
            Using BddTimbres
                ' The Do block runs once: both paths leave with Exit Do and the condition 1 = 0 is
                ' always false.
                Do
                    Try
                        ' Each year gets its own transaction, committed separately.
                        ConnectBddTimbres = BddTimbres.BeginTransaction
                        RequeteBddTimbres.Connection = BddTimbres
                        RequeteBddTimbres.Transaction = ConnectBddTimbres
                        ' Only one of the two branches can run; when both or neither of Choix_Pays
                        ' and Choix_Lot are set, nothing is updated but the empty transaction is
                        ' still committed.
                        If Choix_Pays <> "" And Choix_Lot = "" Then
                            For Indice_Timbre = 0 To UBound(TableTemp_Timbres)
                                ' Changement de timbre :
                                ' Lecture du champ section qui est en langage évolué :
                                RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres " _
                                & "WHERE Clef=" & TableTemp_Timbres(Indice_Timbre)
                                MySqlCmd_Dispo2_Lect = RequeteBddTimbres.ExecuteReader()
                                ' Lecture de la valeur du champ :
                                MySqlCmd_Dispo2_Lect.Read()
                                ' A DBNull value gives an empty string here, which the length test
                                ' below then replaces with the default.
                                MachaineTemporaire = MySqlCmd_Dispo2_Lect.GetValue(0).ToString
                                ' Only one open reader is allowed per connection, so it must be
                                ' closed before ExecuteNonQuery runs on the same command.
                                MySqlCmd_Dispo2_Lect.Close() ' Fermeture de la lecture (à ne pas oublier)
                                ' Transcodage  de la donnée :
                                If MachaineTemporaire.Length <= 5 Then MachaineTemporaire = "XXXXQ0X"
                                ' Mid replaces the 6th character in place, so the string needs at
                                ' least 6 characters; the line above gives a 7-character default
                                ' when it is shorter, e.g. "XXXXQ0X" becomes "XXXXQ5X".
                                Mid(MachaineTemporaire, 6, 1) = "5"
                                ' Modif de la base de données :
                                RequeteBddTimbres.CommandText = "UPDATE Timbres SET " _
                                & "NbTbrTotal = 1, " _
                                & "NbOblitere = 1, " _
                                & "Utilisateur3 = ? " _
                                & "WHERE Clef=" & TableTemp_Timbres(Indice_Timbre)
                                ' The command is reused for every stamp, so parameters are cleared
                                ' before adding, or they would pile up across iterations.
                                RequeteBddTimbres.Parameters.Clear()
                                ' OleDb binds parameters by position, not by name: this value
                                ' fills the single ? in the UPDATE.
                                RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", MachaineTemporaire)
                                RequeteBddTimbres.ExecuteNonQuery()
                                ' Cleared again so the next SELECT on the same command carries no
                                ' leftover parameter.
                                RequeteBddTimbres.Parameters.Clear()
                            Next Indice_Timbre
                        End If
                        If Choix_Pays = "" And Choix_Lot <> "" Then
                            For Indice_Timbre = 0 To UBound(TableTemp_Timbres)
                                ' Changement de timbre :
                                ' Lecture du champ section qui est en langage évolué :
                                RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres " _
                                & "WHERE Clef=" & TableTemp_Timbres(Indice_Timbre)
                                MySqlCmd_Dispo2_Lect = RequeteBddTimbres.ExecuteReader()
                                ' Lecture de la valeur du champ :
                                MySqlCmd_Dispo2_Lect.Read()
                                MachaineTemporaire = MySqlCmd_Dispo2_Lect.GetValue(0).ToString
                                MySqlCmd_Dispo2_Lect.Close() ' Fermeture de la lecture (à ne pas oublier)
                                ' Transcodage  de la donnée :
                                If MachaineTemporaire.Length <= 5 Then MachaineTemporaire = "XXXXQ0X"
                                Mid(MachaineTemporaire, 6, 1) = "5"
                                ' Modif de la base de données (Utilisateur3 = "XXXXX5" Pour acheter sur timbres :
                                RequeteBddTimbres.CommandText = "UPDATE Timbres SET " _
                                & "NbTbrTotal = 1, " _
                                & "NbOblitere = 1, " _
                                & "Utilisateur3 = ? " _
                                & "WHERE Clef=" & TableTemp_Timbres(Indice_Timbre)
                                RequeteBddTimbres.Parameters.Clear()
                                RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", MachaineTemporaire)
                                RequeteBddTimbres.ExecuteNonQuery()
                                RequeteBddTimbres.Parameters.Clear()
                            Next Indice_Timbre
                        End If
                        ConnectBddTimbres.Commit()
                        BddTimbres.Close()
                        Exit Do
                    Catch objErr
                        ' Closing a connection with a pending transaction rolls it back, so one
                        ' failing stamp undoes every update for this year, with a message; years
                        ' already committed stay saved and the loop carries on with the next year.
                        BddTimbres.Close()
                        MsgBox("Année " & TableTemp_Années(NoItem).ToString & " : les timbres n'ont pas été modifiés." & vbCrLf & objErr.Message, MsgBoxStyle.Exclamation, "Timbres oblitérés par année")
                        Exit Do
                    End Try
                Loop While 1 = 0
            End Using
            ' Réouverture de la connection avec la Base de données BdT :
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        Next NoItem
        Liste_Années.ClearSelected()

        SelMultiple = True
        ' Setting SelectedIndex in a multi-selection list adds to the selection, so this restores
        ' every year chosen before the run.
        For L = ValNoItem To 0 Step -1
            Liste_Années.SelectedIndex = TableTemp_IndexAnnées(L)
        Next
        SelMultiple = False

        ' Traitement masqué :
        Me.Cursor = Cursors.Default

    End Sub
    

    ''' <summary>
    ''' Selects every item of a list one by one; the second menu item handles whichever of the three
    ''' other lists has its active colour.
    ''' </summary>
    Private Sub ToolStripMenu_Tous_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenu_Tous.Click, ToolStripMenuItem8.Click

        ' Remarque : on ne peut utiliser la fonction 'Liste..SelectAll' qui fait planter le programme
        '            dans des cas non clairs. C'est surement lié à un bug du logiciel.

        If sender.name = "ToolStripMenu_Tous" Then
            SelMultiple = True
            ' Pour éviter de passer 36223 fois dans la fonction Events "Liste_Timbres_SelectedIndexChanged"
            ' on la laisse se dérouler une seule fois (lorsque tous sera sélectionnés).
            For NoItem As Integer = Liste_Timbres.Items.Count - 1 To 0 Step -1
                ' In a multi-selection list each assignment adds the item, so all items end up
                ' selected.
                Liste_Timbres.SelectedIndex = NoItem
            Next NoItem
            SelMultiple = False
            ' The handler is called once with Nothing, so it must not rely on sender or e.
            Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
        Else
            ' Several of these lists can be processed in one click if more than one has its active
            ' colour.
            If Liste_Timbres2.BackColor = Color_Collection Then
                SelMultiple = True
                ' Pour éviter de passer 10000 fois dans la fonction Events "Liste_Timbres2_SelectedIndexChanged"
                ' on la laisse se dérouler une seule fois (lorsque tous sera sélectionnés).
                For NoItem As Integer = Liste_Timbres2.Items.Count - 1 To 0 Step -1
                    Liste_Timbres2.SelectedIndex = NoItem
                Next NoItem
                SelMultiple = False
                Liste_Timbres2_SelectedIndexChanged(Nothing, Nothing)
            End If
            If ListBox_Mancoliste.BackColor = Color_Mancoliste Then
                SelMultiple = True
                ' Pour éviter de passer 10000 fois dans la fonction Events "ListBox_Mancoliste_SelectedIndexChanged"
                ' on la laisse se dérouler une seule fois (lorsque tous sera sélectionnés).
                For NoItem As Integer = ListBox_Mancoliste.Items.Count - 1 To 0 Step -1
                    ListBox_Mancoliste.SelectedIndex = NoItem
                Next NoItem
                SelMultiple = False
                ListBox_Mancoliste_SelectedIndexChanged(Nothing, Nothing)
            End If
            If ListBox_Dispoliste.BackColor = Color_Dispoliste Then
                SelMultiple = True
                ' Pour éviter de passer 10000 fois dans la fonction Events "ListBox_Dispoliste_SelectedIndexChanged"
                ' on la laisse se dérouler une seule fois (lorsque tous sera sélectionnés).
                For NoItem As Integer = ListBox_Dispoliste.Items.Count - 1 To 0 Step -1
                    ListBox_Dispoliste.SelectedIndex = NoItem
                Next NoItem
                SelMultiple = False
                ListBox_Dispoliste_SelectedIndexChanged(Nothing, Nothing)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Moves the form to the stamp of the active grid row: country or lot, then year, then the
    ''' stamp itself, then the catalogue tab.
    ''' </summary>
    Private Sub ToolStripGrille_Afficher_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripGrille_Afficher.Click

        ' Cette fonction permet de connaître le pays de la ligne active de la grille et donc sa position sans avoir à utiliser la position
        ' relative du curseur par rapport à la liste des pays (bug de déplacement en cours et ou en faisant 'rechercher avancée' ou ...)
        ' ToolStripFicheCopySamePays_Click et Associer_Un_Timbre_Click

        ' Acquisition de la fiche timbre :

        Try

            If DataGrid_Listes.SelectedCells.Count <= 0 Then Exit Sub

            Dim Ligne_Active As Integer = 0
            If DataGrid_Listes.SelectedCells.Count <> 0 Then Ligne_Active = DataGrid_Listes.CurrentCell.RowIndex

            Maj_Catalogue()

            Dim Temp_Pays As Object = DataGrid_Listes.Item(17, Ligne_Active).Value
            Dim Temp_Lot As Object = DataGrid_Listes.Item(20, Ligne_Active).Value
            If ListBox_Recherches.SelectedIndex = 9 Or ListBox_Pays_Lots.SelectedItem = "DISPOLISTE" Then Temp_Lot = "DISPOLISTE"
            ' Tested after the DISPOLISTE case, so MANCOLISTE wins when both match.
            If ListBox_Recherches.SelectedIndex = 10 Or ListBox_Pays_Lots.SelectedItem = "MANCOLISTE" Then Temp_Lot = "MANCOLISTE"

            Index_Pays = Liste_Pays.Items.IndexOf(Temp_Pays)
            Index_Lot = Liste_Lots_Thèmes.Items.IndexOf(Temp_Lot)
            ' Fonction RÉSOUDRE l'ERREUR de SÉLECTION du PAYS dans la liste des pays :
            If Index_Lot = -1 Then
                Liste_Pays.SelectedIndex = Index_Pays
            Else
                Liste_Lots_Thèmes.SelectedIndex = Index_Lot
            End If

            ' Sélection de l'année :
            Liste_Années.SelectedIndex = Liste_Années.Items.IndexOf(CDbl(DataGrid_Listes.Item(2, Ligne_Active).Value))

            ' On sélectionne la clef dans la liste des Index ClefsTimbres :
            Liste_Timbres.SelectedIndex = ListBox_Clés_Timbres.Items.IndexOf(DataGrid_Listes.Item(0, Ligne_Active).Value)

            ' Positionner le curseur de TabControl sur la première feuille :
            TabControl_Fiche.SelectedIndex = 0

            ' Positionner le curseur de TabControl sur la feuille 'Catalogue' :
            Onglets.SelectedIndex = 1

        Catch objErr As Exception
            ' Retour sans traitement ni message d'erreur.
        End Try

    End Sub


    ''' <summary>
    ''' Adds one mint copy to the active grid row, saves the new total and refreshes the results
    ''' summary.
    ''' </summary>
    Private Sub ToolStripGrille_AjoutNeuf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripGrille_AjoutNeuf.Click

        ' Cette fonction ajoute 1 timbre neuf en cours d'inventaire directement dans la grille pour le timbre en cours.

        Dim ValPrix_Neuf As Object, ValPrix_Oblitere As Object, ValPrix_Pièce As Object
        Dim ValMontant_NuméroDuTimbre As Double
        Dim ValNb_Timbres_Total As Object
        Dim objErr As Exception


        If DataGrid_Listes.SelectedCells.Count = 0 Then Exit Sub

        ' Actualisation de la FICHE en cours :
        Champ(2) = DataGrid_Listes.Item(11, DataGrid_Listes.CurrentCell.RowIndex).Value + 1

        ' Récupération de la valeur du timbre :
        Clef_Lue = DataGrid_Listes.Item(0, DataGrid_Listes.CurrentCell.RowIndex).Value

        ' Lecture des DEUX cellules de GETPRIX :
        ValPrix_Neuf = Val(GetDoubleSQL(DataGrid_Listes.Item(5, DataGrid_Listes.CurrentCell.RowIndex).Value))
        ValPrix_Oblitere = Val(GetDoubleSQL(DataGrid_Listes.Item(6, DataGrid_Listes.CurrentCell.RowIndex).Value))
        ValPrix_Pièce = DataGrid_Listes.Item(12, DataGrid_Listes.CurrentCell.RowIndex).Value
        Dim MySqlCmd As OleDbCommand = BddTimbres.CreateCommand

        Dim Ancien_Nb As Object = DataGrid_Listes.Item(11, DataGrid_Listes.CurrentCell.RowIndex).Value
        Dim Ancienne_Valeur As Object = DataGrid_Listes.Item(7, DataGrid_Listes.CurrentCell.RowIndex).Value
        GridMofif = False
        ' Using disposes the shared connection; it is reopened after End Using so later queries
        ' still work.
        Using BddTimbres
            ConnectBddTimbres = BddTimbres.BeginTransaction
            MySqlCmd.Connection = BddTimbres ' On y met le chemin de la connexion
            MySqlCmd.Transaction = ConnectBddTimbres
            Try
                ' Modification de la variable pour éviter le double traitement du faux label :
                GridMofif = True
                AlbumsModif = True
                ' Int drops any fraction from the new count.
                Champ(2) = Int(GetDoubleSQL(Champ(2)))
                ' NbTbrTotal holds column 11 plus column 12, e.g. 3 + 1 = 4.
                ValNb_Timbres_Total = Champ(2) + ValPrix_Pièce ' Nelle valeur du Nb véritable
                ' Column 11 count times column 5 price plus column 12 count times column 6 price,
                ' e.g. 3 x 2.50 + 1 x 1.00 = 8.50.
                ValMontant_NuméroDuTimbre = (Champ(2) * ValPrix_Neuf) + (ValPrix_Pièce * ValPrix_Oblitere)
                ' Actualiser la grille :
                DataGrid_Listes.Item(11, DataGrid_Listes.CurrentCell.RowIndex).Value _
                = CDec(Champ(2))
                ' Sauvegarde en base de données :
                MySqlCmd.CommandText = "UPDATE Timbres SET " _
                & "NbTbrTotal = " & ValNb_Timbres_Total _
                & " WHERE Clef = " & Str(Clef_Lue)
                MySqlCmd.ExecuteNonQuery()
                ' Only search 10 also rewrites Valeur and grid column 7; other searches change the
                ' count alone.
                If ListBox_Recherches.SelectedIndex = 10 Then
                    MySqlCmd.CommandText = "UPDATE Timbres SET " _
                    + "Valeur = " + GetDoubleSQL(ValMontant_NuméroDuTimbre) _
                    + " WHERE Clef = " + Str(Clef_Lue)
                    MySqlCmd.ExecuteNonQuery()
                    ' Actualiser la grille :
                    DataGrid_Listes.Item(7, DataGrid_Listes.CurrentCell.RowIndex).Value _
                    = CDec(ValMontant_NuméroDuTimbre)
                End If

                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch objErr
                ' Closing with a pending transaction rolls back the count and Valeur updates, and
                ' the grid cells written above get their previous values back.
                BddTimbres.Close()
                DataGrid_Listes.Item(11, DataGrid_Listes.CurrentCell.RowIndex).Value = Ancien_Nb
                DataGrid_Listes.Item(7, DataGrid_Listes.CurrentCell.RowIndex).Value = Ancienne_Valeur
                MsgBox("L'ajout n'a pas été enregistré." & vbCrLf & objErr.Message, MsgBoxStyle.Exclamation, "Ajouter un timbre neuf N**")
            End Try
        End Using
        ' Réouverture de la connection avec la Base de données BdT :
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        ' Mise à jour de la case 'PRIX PIÈCE' :
        DataGrid_Listes.Item(13, DataGrid_Listes.CurrentCell.RowIndex).Value = CDec(DataGrid_Listes.Item(11, DataGrid_Listes.CurrentCell.RowIndex).Value * DataGrid_Listes.Item(5, DataGrid_Listes.CurrentCell.RowIndex).Value _
                                                            + DataGrid_Listes.Item(12, DataGrid_Listes.CurrentCell.RowIndex).Value * DataGrid_Listes.Item(6, DataGrid_Listes.CurrentCell.RowIndex).Value)

        ' Récupération du contenu de la grille :
        Dim TotalCote_Unit_N As Double = 0, TotalCote_Unit_Obl As Double = 0
        Dim Nb_TbN As Double = 0, Nb_TbTot As Double = 0
        Dim Nb_TbTotDispo As Double = 0, TotalCote_Tot As Double = 0
        Dim Nb_TbNeuf_inside As Integer = 0, Nb_TbObl_inside As Integer = 0
        Dim TotalCote_Inside As Double = 0
        Dim Texte_Recherche As Object

        ' Rependre la totalisation des cotes de la grille
        For Each row As DataGridViewRow In DataGrid_Listes.Rows
            TotalCote_Unit_N = TotalCote_Unit_N + DataGrid_Listes.Rows(row.Index).Cells(5).Value
            TotalCote_Unit_Obl = TotalCote_Unit_Obl + DataGrid_Listes.Rows(row.Index).Cells(6).Value
            Nb_TbTot = Nb_TbTot + DataGrid_Listes.Rows(row.Index).Cells(11).Value
            Nb_TbTot = Nb_TbTot + DataGrid_Listes.Rows(row.Index).Cells(12).Value
            ' Nb_TbN sums column 12, which the text below reports as Obl.; the N** figure is
            ' Nb_TbTot minus it.
            Nb_TbN = Nb_TbN + DataGrid_Listes.Rows(row.Index).Cells(12).Value
            If DataGrid_Listes.Rows(row.Index).Cells(11).Value > 0 Then Nb_TbNeuf_inside = Nb_TbNeuf_inside + 1
            If DataGrid_Listes.Rows(row.Index).Cells(12).Value > 0 Then Nb_TbObl_inside = Nb_TbObl_inside + 1
            TotalCote_Tot = TotalCote_Tot + DataGrid_Listes.Rows(row.Index).Cells(13).Value
            ' Column 12 count times column 6 price; it is shown as the Obl. share and the rest of
            ' TotalCote_Tot as N**.
            TotalCote_Inside = TotalCote_Inside + DataGrid_Listes.Rows(row.Index).Cells(12).Value * DataGrid_Listes.Rows(row.Index).Cells(6).Value
            Nb_TbTotDispo = Nb_TbTotDispo + DataGrid_Listes.Rows(row.Index).Cells(7).Value
        Next row
        Texte_Recherche = ""

        ' Affichage du nombre de timbres pour les trois pays cumulés :
        TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
        If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text + " / " _
                                    & ListBox_Années.SelectedItem & " / " _
                                    & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5)
        Else
            Dim MaxCle As String = "1800"
            For Each Texte_Année As String In ListBox_Années.SelectedItems
                ' String comparison, which orders four-digit years correctly, e.g. "1999" >
                ' "1850"; years not above "1800" leave MaxCle at "1800".
                If Texte_Année > MaxCle Then
                    MaxCle = Texte_Année
                End If
            Next
            TextBox_Résultat.Text = TextBox_Résultat.Text + " / " _
                                    & ListBox_Années.SelectedItem & " à " & MaxCle & " / " _
                                    & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5)
        End If
        If ListBox_Recherches.SelectedIndex = 15 Then
            Dim tmp As String
            tmp = ComboBox_Album2.Text
            ' Assignment, not append: for album searches the header built above is replaced.
            TextBox_Résultat.Text = vbCrLf + "Liste des timbres de l'album « " + tmp + " »"
        End If
        If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then
            Texte_Recherche = "« " & ComboBox_Texte_Saisi.Text & " »"
        End If
        ' The "..." placeholder takes the typed text for searches 17 to 30 and is removed for all
        ' others.
        TextBox_Résultat.Text = TextBox_Résultat.Text.Replace("...", Texte_Recherche)
        TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                                & "Nb de références extraites : " & DataGrid_Listes.RowCount
        TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                                & "Cote à l'unité N** : " & FormatCurrency(TotalCote_Unit_N, 2, TriState.UseDefault, True, True)
        TextBox_Résultat.Text = TextBox_Résultat.Text & ", Obl. : " & FormatCurrency(TotalCote_Unit_Obl, 2, TriState.UseDefault, True, True)

        If ListBox_Recherches.SelectedIndex = 9 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                                & "Nombre de timbres à vendre : " & CStr(Nb_TbTot) & " dont " & CStr(Nb_TbTot - Nb_TbN) & " N** et " & CStr(Nb_TbN) & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                                & "Nb de références à vendre : " & CStr(Nb_TbNeuf_inside) & " N** et " & CStr(Nb_TbObl_inside) & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                        & "Cote totale des timbres à vendre : " & FormatCurrency(TotalCote_Tot, 2, TriState.UseDefault, True, True)
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                        & "Montant total des timbres à vendre : " & FormatCurrency(Nb_TbTotDispo, 2, TriState.UseDefault, True, True)
        End If
        If ListBox_Recherches.SelectedIndex = 10 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                    & "Nombre de timbres recherchés : " & CStr(Nb_TbTot) & " dont " & CStr(Nb_TbTot - Nb_TbN) & " N** et " & CStr(Nb_TbN) & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                            & "Nb de références recherchées : " & CStr(Nb_TbNeuf_inside) & " N** et " & CStr(Nb_TbObl_inside) & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                        & "Cote totale des timbres recherchés : " & FormatCurrency(TotalCote_Tot, 2, TriState.UseDefault, True, True)
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                        & "Montant total des timbres recherchés : " & FormatCurrency(Nb_TbTotDispo, 2, TriState.UseDefault, True, True)
        Else
            ' Search 9 lists stamps for sale and 10 wanted stamps; every other search reports
            ' owned stamps.
            If ListBox_Recherches.SelectedIndex <> 9 And ListBox_Recherches.SelectedIndex <> 10 Then
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                        & "Nb de timbres possédés : " & CStr(Nb_TbTot) & " dont " & CStr(Nb_TbTot - Nb_TbN) & " N** et " & CStr(Nb_TbN) & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                                & "Nb de références possédées : " & CStr(Nb_TbNeuf_inside) & " N** et " & CStr(Nb_TbObl_inside) & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                            & "Cote totale des timbres possédés : " & FormatCurrency(TotalCote_Tot, 2, TriState.UseDefault, True, True)
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                            & "dont " & FormatCurrency(TotalCote_Tot - TotalCote_Inside, 2, TriState.UseDefault, True, True) & " en N** et " & FormatCurrency(TotalCote_Inside, 2, TriState.UseDefault, True, True) & " en Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf _
                            & "Montant total des achats : " & FormatCurrency(Nb_TbTotDispo, 2, TriState.UseDefault, True, True)
            End If
        End If

        ' Keeps a copy of the summary text.
        Texte_Temp2 = TextBox_Résultat.Text

    End Sub


    ''' <summary>
    ''' Adds one mint copy to every visible row in a single transaction, with progress shown and
    ''' Escape checked every 50 rows.
    ''' </summary>
    Private Sub ToolStripGrille_NeufTous_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripGrille_NeufTous.Click

        ' Cette fonction ajoute 1 timbre neuf (Nb premier timbres) à tous les timbres de la liste sans passer par la fiche.
        ' Idem  à  ToolStripGrille_AjoutNeuf_Click mais de façon massive :

        Dim L As Integer
        Dim SommeNeuf, SommeObli, SommeTotal As Decimal
        Dim MaxItems As Integer

        ' Keeps the tabs disabled while DoEvents lets the form process input during the loop.
        Onglets.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Dim MySqlCmd As OleDbCommand = BddTimbres.CreateCommand

        ' Nb de timbres traités :
        MaxItems = DataGrid_Listes.Rows.Count - 1
        If MaxItems > 300 Then Label_ExportMC.Visible = True

        GridMofif = True
        AlbumsModif = True
        Using BddTimbres
            ConnectBddTimbres = BddTimbres.BeginTransaction
            MySqlCmd.Connection = BddTimbres ' On y met le chemin de la connexion
            MySqlCmd.Transaction = ConnectBddTimbres
            Try
            For L = 0 To MaxItems
                ' Hidden rows are skipped, so only stamps shown in the grid get a copy.
                If DataGrid_Listes.Rows(L).Visible = True Then
                    ' Actualiser les données sur les cellules :
                    DataGrid_Listes.Item(11, L).Value += 1
                    SommeNeuf = DataGrid_Listes.Item(11, L).Value
                    SommeObli = DataGrid_Listes.Item(12, L).Value
                    SommeTotal = SommeNeuf + SommeObli
                    DataGrid_Listes.Item(13, L).Value = DataGrid_Listes.Item(5, L).Value * SommeNeuf + DataGrid_Listes.Item(6, L).Value * SommeObli
                    ' Récupération de la valeur du timbre :
                    Clef_Lue = DataGrid_Listes.Item(0, L).Value
                    ' Only NbTbrTotal is written here; Valeur and column 7 are left as they are,
                    ' whatever the search.
                    MySqlCmd.CommandText = "UPDATE Timbres SET " _
                    & "NbTbrTotal = " & SommeTotal.ToString _
                    & " WHERE Clef = " & Str(Clef_Lue)
                    MySqlCmd.ExecuteNonQuery()
                End If
                ' Runs at rows 1, 51, 101 and so on; DoEvents lets pending input be handled so
                ' CancelPressed can change.
                If L Mod 50 = 1 Then
                    System.Windows.Forms.Application.DoEvents()
                    Label_ExportMC.Text = "" & vbCrLf & "Traitement de l'enregistrement " & L & " sur " & MaxItems + 1 & vbCrLf & "(Touche « Échap » pour arrêter)"
                    Label_ExportMC.Refresh()
                    If CancelPressed = True Then
                        CancelPressed = False
                        Dim Rep As Object = MsgBox("Interrompre le traitement en cours ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Ajouter un timbre neuf N**")
                        ' Leaving early still reaches the Commit below, so rows already processed
                        ' stay saved and incremented in the grid.
                        If Rep = MsgBoxResult.Yes Then Exit For
                    End If
                End If
            Next L
            ConnectBddTimbres.Commit()
            BddTimbres.Close()
            Catch objErr As Exception
                ' Closing with a pending transaction rolls back every row, so the grid rows
                ' already incremented get their previous counts back.
                BddTimbres.Close()
                For C As Integer = 0 To Min(L, MaxItems)
                    If DataGrid_Listes.Rows(C).Visible = True Then
                        DataGrid_Listes.Item(11, C).Value -= 1
                        DataGrid_Listes.Item(13, C).Value = DataGrid_Listes.Item(5, C).Value * DataGrid_Listes.Item(11, C).Value + DataGrid_Listes.Item(6, C).Value * DataGrid_Listes.Item(12, C).Value
                    End If
                Next C
                MsgBox("Aucun ajout n'a été enregistré." & vbCrLf & objErr.Message, MsgBoxStyle.Exclamation, "Ajouter un timbre neuf N**")
            End Try
        End Using
        ' Réouverture de la connection avec la Base de données BdT :
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        ' Affichage du nombre de timbres pour les trois pays cumulés :
        Mise_A_Jour_Texte_Resultat_Recherche()

        Label_ExportMC.Visible = False
        Me.Cursor = Cursors.Default
        Onglets.Enabled = True

    End Sub

#End Region

End Class
