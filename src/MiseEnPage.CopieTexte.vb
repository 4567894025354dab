' Handles the text buttons of the album page form. It copies the selected texts to the next album
' page in the Timbres table, spaces selected texts evenly across or down the frame, and keeps the
' style boxes and the preview in step. The copy goes through Collector's shared OleDb connection,
' command and transaction. It looks up each text by number, owner and page, then either updates
' the row it finds or inserts a new one, and it opens a new connection before the next text. Both
' alignment handlers compute every new position first, then write each one through
' Bouton_ModTexte_Click. Hover and focus handlers save the status label's text in
' Collector.TexteAlbum_Temp, and activation of the form puts it back.
Imports DAO
Imports System.Data.OleDb

Partial Public Class MiseEnPage
    Inherits System.Windows.Forms.Form

    'EVENEMENT BOUTONS ****************************************************************************************
    Private Sub Bouton_CopieTexte_Click(sender As Object, e As EventArgs) Handles Bouton_CopieTexte.Click
        ' IdxTimbre and Reponse_Temp are used from index 1 to the selection count, so slot 0 stays
        ' empty.
        Dim DernierTimbre As Object, IdxTimbre() As Integer
        Dim Reponse_Temp() As String
        Dim Select_Cmd1 As OleDbCommand

        ' The target page is the entry in ListBox_PagesAlbum just after the current one.
        Page_Suivante = Collector.Ancien_Index_Page_Album + 1

        ' Valid indices run from 0 to Count-1. With 5 pages and the current index at 4,
        ' Page_Suivante is 5, and 5 <= 5 stops the copy.
        If Collector.ListBox_PagesAlbum.Items.Count <= Page_Suivante Then
            MsgBox("Pour créer la page suivante, il est nécessaire d'y classer un timbre." & vbCrLf & "Dans 'Catalogues-Collection', sélectionner un timbre puis 'Définir la pochette' et renseigner son numéro de page d'album.", MsgBoxStyle.Information, "Aucune page suivante disponible")
            Exit Sub
        End If

        ' The selected indices and texts are saved before the loop, because the loop clears the
        ' selection and selects one text at a time.
        DernierTimbre = Liste_Textes.SelectedItems.Count
        ReDim IdxTimbre(DernierTimbre), Reponse_Temp(DernierTimbre)
        For I = 1 To DernierTimbre
            IdxTimbre(I) = Liste_Textes.SelectedIndices(I - 1)
            Reponse_Temp(I) = Liste_Textes.Items(IdxTimbre(I))
        Next
        For J = 1 To DernierTimbre
            Select_Cmd1 = Collector.BddTimbres.CreateCommand
            ' The lookup depends on which list holds the album's selected item. A country searches
            ' Pays with Annee 1000 and no Lot. A lot or theme, and MANCOLISTE or DISPOLISTE,
            ' search Lot with Annee 1001. A later match replaces the text set by an earlier one.
            If Not Collector.Liste_Pays.Items.IndexOf(Collector.ListBox_PaysAlbum.SelectedItem) = -1 Then
                Select_Cmd1.CommandText = "SELECT Clef FROM Timbres WHERE (Numero = " + Collector.GetStringSQL(Reponse_Temp(J)) + ") AND (Pays = " + Collector.GetStringSQL(Collector.ListBox_PaysAlbum.Text) + ") AND (Annee = " + "1000" + ") AND (Lot IS NULL) AND (Page=" + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Items(Page_Suivante))) + ") ORDER BY Numero"
            End If
            If Not Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.ListBox_PaysAlbum.SelectedItem) = -1 Then
                Select_Cmd1.CommandText = "SELECT Clef FROM Timbres WHERE (Numero = " + Collector.GetStringSQL(Reponse_Temp(J)) + ") AND (Lot = " + Collector.GetStringSQL(Collector.ListBox_PaysAlbum.Text) + ") AND (Annee = " + "1001" + ") AND (Page=" + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Items(Page_Suivante))) + ") ORDER BY Numero"
            End If
            If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                Select_Cmd1.CommandText = "SELECT Clef FROM Timbres WHERE (Numero = " + Collector.GetStringSQL(Reponse_Temp(J)) + ") AND (Lot = " + Collector.GetStringSQL(Collector.ListBox_PaysAlbum.Text) + ") AND (Annee = " + "1001" + ") AND (Page=" + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Items(Page_Suivante))) + ") ORDER BY Numero"
            End If
            Dim Select_Reader1 As OleDbDataReader = Select_Cmd1.ExecuteReader
            ' A row that already exists on the next page is updated. Otherwise a new row is
            ' inserted.
            If Select_Reader1.HasRows = True Then
                Select_Reader1.Read()
                ' The key found goes into Collector.Clef_Max, which the UPDATE below uses as its
                ' WHERE value.
                Collector.Clef_Max = Select_Reader1.GetValue(0)
                Select_Reader1.Close()
                ' Only this one text is selected before Style_Texte and the text boxes are read.
                ' IdxTimbre keeps the original order of the texts.
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = IdxTimbre(J)

                ' The style of the text just selected, as adding and modifying a text write it.
                Dim ValeurCouleur As String = Style_Texte()

                ' End Using disposes Collector.BddTimbres, which is why a new connection is opened
                ' at the end of each pass.
                Using Collector.BddTimbres
                    Try
                        ' The transaction is kept on Collector and attached to the shared
                        ' RequeteBddTimbres, so the command runs inside it.
                        Collector.ConnectBddTimbres = Collector.BddTimbres.BeginTransaction
                        Collector.RequeteBddTimbres.Connection = Collector.BddTimbres
                        Collector.RequeteBddTimbres.Transaction = Collector.ConnectBddTimbres
                        'Mise à jour de la table Timbres où la clef correspond
                        Collector.RequeteBddTimbres.CommandText = "UPDATE Timbres SET Observation = " + Collector.GetStringSQL(TextBox_Texte.Text) + ", Page = " + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Items(Page_Suivante))) + ", Numero2 = " + Collector.GetStringSQL(TextBox_XYTexte.Text) + ", ValeurCouleur = " + Collector.GetStringSQL(ValeurCouleur) + " WHERE Clef = " + Str(Collector.Clef_Max)
                        ' Only Observation, Page, Numero2 and ValeurCouleur change. Numero, Pays,
                        ' Lot and Annee keep their values.
                        Collector.RequeteBddTimbres.ExecuteNonQuery()
                        Collector.ConnectBddTimbres.Commit()
                        Collector.BddTimbres.Close()
                    Finally
                    End Try
                End Using
            Else
                Select_Reader1.Close()
                ' A new key is MAX(Clef)+1. MAX returns NULL on an empty table, which gives key 1.
                ' With 57 as the highest key, the new row gets 58.
                Dim Select_Cmd_Max As OleDbCommand = Collector.BddTimbres.CreateCommand
                Select_Cmd_Max.CommandText = "SELECT MAX(Clef) FROM Timbres"
                Dim Select_Reader_Max As OleDbDataReader = Select_Cmd_Max.ExecuteReader
                Select_Reader_Max.Read()
                If IsDBNull(Select_Reader_Max.GetValue(0)) Then
                    Collector.Clef_Max = 1
                Else
                    Collector.Clef_Max = Select_Reader_Max.GetValue(0) + 1
                End If
                Select_Reader_Max.Close()
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = IdxTimbre(J)

                ' The Champ slots feed the INSERT below: 1 is Numero, 2 Annee, 3 ValeurCouleur, 4
                ' Observation, 11 Pays, 18 Numero3, 19 Numero2, 20 Lot and 21 Page.
                Collector.Champ(1) = Reponse_Temp(J)
                If Not Collector.Liste_Pays.Items.IndexOf(Collector.ListBox_PaysAlbum.SelectedItem) = -1 Then
                    Collector.Champ(2) = "1000"
                End If
                If Not Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.ListBox_PaysAlbum.SelectedItem) = -1 Then
                    Collector.Champ(2) = "1001"
                End If
                If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                    Collector.Champ(2) = "1001"
                End If

                Dim ValeurCouleur As String = Style_Texte()
                ' Champ(3) and Champ(4) are already quoted by GetStringSQL. Champ(1) is quoted in
                ' the INSERT itself, with its single quotes doubled.
                Collector.Champ(3) = Collector.GetStringSQL(ValeurCouleur)

                Collector.Champ(4) = Collector.GetStringSQL(TextBox_Texte.Text)
                ' Pays gets the country for a country page and NULL otherwise. Lots and the two
                ' lists overwrite it just below.
                If Not Collector.Liste_Pays.Items.IndexOf(Collector.ListBox_PaysAlbum.SelectedItem) = -1 Then
                    Collector.Champ(11) = Collector.GetStringPays(Collector.ListBox_PaysAlbum.SelectedItem)
                Else
                    Collector.Champ(11) = "NULL"
                End If

                ' "10x10" ends up in the Numero3 column, because Champ(18) comes after Champ(19)
                ' in the VALUES list.
                Collector.Champ(18) = Collector.GetStringSQL("10x10")
                Collector.Champ(19) = Collector.GetStringSQL(TextBox_XYTexte.Text)
                ' A lot or theme fills both Lot and Pays from GetStringPays. MANCOLISTE and
                ' DISPOLISTE write their own name, quoted, into both columns. Country pages leave
                ' Lot NULL.
                If Not Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.ListBox_PaysAlbum.SelectedItem) = -1 Then
                    Collector.Champ(20) = Collector.GetStringPays(Collector.ListBox_PaysAlbum.SelectedItem)
                    Collector.Champ(11) = Collector.GetStringPays(Collector.ListBox_PaysAlbum.SelectedItem)
                Else
                    If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                        Collector.Champ(20) = "'" + Collector.ListBox_PaysAlbum.SelectedItem + "'"
                        Collector.Champ(11) = "'" + Collector.ListBox_PaysAlbum.SelectedItem + "'"
                    Else
                        Collector.Champ(20) = "NULL"
                    End If
                End If
                Collector.Champ(21) = Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Items(Page_Suivante)))

                Using Collector.BddTimbres
                    Try
                        Collector.ConnectBddTimbres = Collector.BddTimbres.BeginTransaction
                        Collector.RequeteBddTimbres.Connection = Collector.BddTimbres
                        Collector.RequeteBddTimbres.Transaction = Collector.ConnectBddTimbres
                        'Insertion de l'enregistrement dans la table Timbres
                        Collector.RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) VALUES ('" + Str(Collector.Clef_Max) + "','" + Replace(Collector.Champ(1), "'", "''") + "'," + Collector.Champ(2) + "," + Collector.Champ(3) + ",NULL,0,0,0,0,0," + Collector.Champ(4) + "," + Collector.Champ(11) + ",NULL,NULL,0,NULL,NULL,NULL," + Collector.Champ(19) + "," + Collector.Champ(18) + "," + Collector.Champ(20) + "," + Collector.Champ(21) + ",NULL,NULL,NULL)"
                        Collector.RequeteBddTimbres.ExecuteNonQuery()
                        Collector.ConnectBddTimbres.Commit()
                        Collector.BddTimbres.Close()
                    Finally
                    End Try
                End Using
            End If
            Select_Reader1.Close()
            'Réinitialisation de la connexion à la BdD Timbres
            Collector.BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            Collector.BddTimbres.Open()
        Next

    End Sub

    'EVENEMENTS CONTROLS **************************************************************************************
    Private Sub Bouton_CopieTexte_MouseEnter(sender As Object, e As EventArgs) Handles Bouton_CopieTexte.MouseEnter, Bouton_CopieTexte.Enter
        ' The current status text is saved so that MiseEnPage_Activated can show it again.
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Copier le TEXTE-XX vers la page suivante."
    End Sub

    Private Sub PictureAlignCentre_MouseEnter(sender As Object, e As EventArgs) Handles PictureAlignCentre.MouseEnter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Centrer sur plusieurs colonnes dans le cadre."
    End Sub

    Private Sub PictureAlignCentre_Click(sender As Object, e As EventArgs) Handles PictureAlignCentre.Click
        Dim DebutSelect As Object
        ' Reponse holds the selected indices and Indice_New the computed X for each, both from
        ' index 1.
        Dim Reponse(), Indice_New() As Integer
        Dim EspaceCol As Double
        Dim DebCadre As Double
        Dim T1, T2 As Object
        Dim T_display As String

        DebutSelect = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Exit Sub
        ReDim Reponse(DebutSelect), Indice_New(DebutSelect)

        'Calcul des espaces entre chaque texte
        EspaceCol = (Collector.LCadre + 24) / (DebutSelect + 1)

        ' The selection spreads evenly over LCadre+24, centred in 210. With LCadre 150 and 2
        ' texts, EspaceCol is 174/3 = 58 and DebCadre is (210-174)/2 = 18.
        DebCadre = (210 - Collector.LCadre - 24) / 2

        ' The indices are saved first, because each pass below narrows the selection to one text.
        For I = 1 To DebutSelect
            Reponse(I) = Liste_Timbres_Page.SelectedIndices(I - 1)
        Next

        For J = 1 To DebutSelect
            Liste_Timbres_Page.ClearSelected()
            Liste_Timbres_Page.SelectedIndex = Reponse(J)
            ' The width is the part of TextBox_LHTexte before "x". With no "x" it stays "0".
            T1 = InStr(1, TextBox_LHTexte.Text, "x")
            T2 = "0"
            If T1 > 0 Then T2 = Mid(TextBox_LHTexte.Text, 1, T1 - 1)
            ' Each text's centre sits on its column line. With the example above and width 40, X
            ' is 18+58-20 = 56, then 18+116-20 = 114. The result is stored as an Integer.
            Indice_New(J) = DebCadre + EspaceCol * (J) - T2 / 2
        Next

        'Modifier le XY
        For J = 1 To DebutSelect
            If Not Liste_Timbres_Page.SelectedItems.Count = 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Reponse(J)
            End If
            Dim TX As Object
            ' Y is the part after "x" and is kept unchanged. It stays "0" if there is no "x".
            TX = InStr(1, TextBox_XYTexte.Text, "x")
            Dim TY As String = "0"
            If TX > 0 Then
                T_display = Mid(TextBox_XYTexte.Text, 1, TX - 1)
                TY = Mid(TextBox_XYTexte.Text, TX + 1, 20)
            End If
            ' Only X is replaced before the same write path as the modify button runs, once for
            ' each text.
            TextBox_XYTexte.Text = Indice_New(J) & "x" & TY
            Bouton_ModTexte_Click(Nothing, Nothing)
        Next

        ' On a multi-selection ListBox, setting SelectedIndex adds the item, so this restores the
        ' original selection.
        For I = 1 To DebutSelect
            If Not Liste_Timbres_Page.SelectedItems.Count = 0 Then Liste_Timbres_Page.SelectedIndex = Reponse(I)
        Next
        ' Both are cleared so that activation of the form does not bring back a hover hint.
        Label_ErreurTexte.Text = ""
        Collector.TexteAlbum_Temp = ""
    End Sub

    Private Sub PictureAlignVertical_MouseEnter(sender As Object, e As EventArgs) Handles PictureAlignVertical.MouseEnter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Centrer sur plusieurs lignes dans le cadre."
    End Sub

    ' Centrage vertical des timbres sélectionnés : comme PictureAlignCentre_Click, sur les lignes du cadre (HCadre).
    Private Sub PictureAlignVertical_Click(sender As Object, e As EventArgs) Handles PictureAlignVertical.Click
        Dim Nb As Integer = Liste_Timbres_Page.SelectedItems.Count
        If Nb = 0 Then Exit Sub
        Dim Reponse(Nb), Indice_New(Nb) As Integer
        ' With HCadre 201 and 2 texts, EspaceLig is 225/3 = 75 and DebCadre is (297-225)/2 = 36.
        Dim EspaceLig As Double = (Collector.HCadre + 24) / (Nb + 1)
        Dim DebCadre As Double = (297 - Collector.HCadre - 24) / 2
        For J = 1 To Nb
            Reponse(J) = Liste_Timbres_Page.SelectedIndices(J - 1)
        Next
        For J = 1 To Nb
            Liste_Timbres_Page.ClearSelected()
            Liste_Timbres_Page.SelectedIndex = Reponse(J)
            ' The height is the number after "x" in TextBox_LHTexte. With height 20 and the
            ' example above, Y is 36+75-10 = 101, then 176.
            Indice_New(J) = DebCadre + EspaceLig * J - Val(Mid(TextBox_LHTexte.Text, InStr(TextBox_LHTexte.Text, "x") + 1)) / 2
        Next
        ' Seul Y change : X est gardé.
        For J = 1 To Nb
            Liste_Timbres_Page.ClearSelected()
            Liste_Timbres_Page.SelectedIndex = Reponse(J)
            ' Val reads X up to the "x", so X is kept and only Y is replaced.
            TextBox_XYTexte.Text = Val(TextBox_XYTexte.Text) & "x" & Indice_New(J)
            Bouton_ModTexte_Click(Nothing, Nothing)
        Next
        Label_ErreurTexte.Text = ""
        Collector.TexteAlbum_Temp = ""
    End Sub

    ' Une seule case d'alignement cochée à la fois (L, C ou R dans le code de style).
    Private Sub cbAlignement_CheckedChanged(sender As Object, e As EventArgs) Handles cbGauche.CheckedChanged, cbCentre.CheckedChanged, cbDroite.CheckedChanged
        ' Unchecking also raises the event. Leaving early here lets all three boxes be clear, and
        ' it stops the unchecks below from cascading.
        If Not sender.Checked Then Exit Sub
        For Each Case_Alignement In {cbGauche, cbCentre, cbDroite}
            If Case_Alignement IsNot sender Then Case_Alignement.Checked = False
        Next
    End Sub

    ' Le texte saisi se montre dans le style et la taille choisis.
    Private Sub Style_Texte_Changed(sender As Object, e As EventArgs) Handles cbGras.CheckedChanged, cbItalique.CheckedChanged, cbSouligné.CheckedChanged, ComboBox_Taille.SelectedIndexChanged
        Dim Style As FontStyle = FontStyle.Regular
        If cbGras.Checked Then Style = Style Or FontStyle.Bold
        If cbItalique.Checked Then Style = Style Or FontStyle.Italic
        If cbSouligné.Checked Then Style = Style Or FontStyle.Underline
        ' The size in ComboBox_Taille applies, in pixels, only when that combo raised the event.
        ' The style boxes keep the current size and unit, so choosing "14" gives a 14-pixel font.
        TextBox_Texte.Font = New Font(TextBox_Texte.Font.FontFamily, If(sender Is ComboBox_Taille, CSng(Val(ComboBox_Taille.Text)), TextBox_Texte.Font.Size), Style, If(sender Is ComboBox_Taille, GraphicsUnit.Pixel, TextBox_Texte.Font.Unit))
    End Sub

    Private Sub TextBox_Texte_Enter(sender As Object, e As EventArgs) Handles TextBox_Texte.Enter, TextBox_Texte.MouseEnter
        ' The hint replaces the status text, and the previous text is kept for
        ' MiseEnPage_Activated.
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Saisir le texte du TEXTE-XX, puis Modifier ou Créer."
    End Sub

    ' En revenant sur la fenêtre, le message d'état mis de côté reparaît.
    Private Sub MiseEnPage_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Label_ErreurTexte.Text = Collector.TexteAlbum_Temp
    End Sub

    ''' <summary>
    ''' Code de style d'un texte, tel que l'écrivent l'ajout, la modification et la copie : la taille,
    ''' « - », G, I, S pour gras, italique et souligné, le code de WriteCouleur, « - », puis L, C ou R
    ''' pour l'alignement. Taille 12, gras, italique, à gauche : « 12-GI », la couleur, puis « -L ».
    ''' </summary>
    Private Function Style_Texte() As String
        ' The size comes straight from the combo's selected item.
        Dim Style As String = ComboBox_Taille.SelectedItem + "-"
        If cbGras.Checked Then Style += "G"
        If cbItalique.Checked Then Style += "I"
        If cbSouligné.Checked Then Style += "S"
        ' WriteCouleur turns the colour chosen in ListBox_Couleur into its part of the code.
        Style += Collector.WriteCouleur(ListBox_Couleur.SelectedItem) + "-"
        ' Only one of these is added while cbAlignement_CheckedChanged keeps a single box checked.
        ' With none checked, the code ends with "-".
        If cbGauche.Checked Then Style += "L"
        If cbCentre.Checked Then Style += "C"
        If cbDroite.Checked Then Style += "R"
        Return Style
    End Function

End Class
