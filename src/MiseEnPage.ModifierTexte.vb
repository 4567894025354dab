' Edits the texts and stamp positions of an album page and saves them to the Timbres table through
' Collector's shared OleDb connection and command. The modify handler either rewrites a whole text
' entry or saves only the position of the selected stamp. It then reloads what changed and redraws
' the page with Collector.AfficheHTML. The align handler goes through the selection one item at a
' time, rewrites the number before "x" in each position string, and calls the modify handler to
' save each one. The hover and focus handlers swap hints into Label_ErreurTexte and keep the
' previous text in Collector.TexteAlbum_Temp so it can be put back later.
Option Explicit On
Imports System.Data.OleDb

# Region "Mise en Page"

Partial Public Class MiseEnPage
    Inherits System.Windows.Forms.Form

#Region "Bouton_ModTexte_Click"

    ''' <summary>
    ''' The path depends on TextBox_Texte.Enabled: if it is enabled, the selected text entry is
    ''' rewritten; if not, only the selected stamp's position is saved. Because the first path
    ''' leaves the box enabled, only one path runs per click. PictureAlignGauche_Click calls this
    ''' handler with Nothing arguments, so it must not use sender or e.
    ''' </summary>
    Sub Bouton_ModTexte_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Bouton_ModTexte.Click

        Dim X As Integer = 1
        Dim Numero, Numero_Base, Grp As String
        Dim X_, Lot As Object
        Dim ReqBddTimbres As OleDbCommand
        Dim LectBddTimbres As OleDbDataReader

        ' Met à jour le Texte

        If Liste_Textes.SelectedIndex = -1 Then
            ' Aucun texte sélectionné
        ElseIf TextBox_Texte.Enabled = True Then

            ' Collector.Textes rows start at 1, so list index 0 maps to row 1, and column 0 holds
            ' the record's Clef.
            Numero_Base = Collector.Textes(Liste_Textes.SelectedIndex + 1, 0)

            Lot = Collector.ComboBox_Pays.Text
            Grp = Style_Texte()

            ' End Using disposes Collector.BddTimbres, so a new connection is opened just after
            ' this block. The shared RequeteBddTimbres is bound to the connection and transaction
            ' again each time.
            Using Collector.BddTimbres

                Try
                    Collector.ConnectBddTimbres = Collector.BddTimbres.BeginTransaction()
                    Collector.RequeteBddTimbres.Connection = Collector.BddTimbres
                    Collector.RequeteBddTimbres.Transaction = Collector.ConnectBddTimbres

                    ' Three checks choose the UPDATE. A country in Liste_Pays writes Annee 1000
                    ' and the Pays column. A lot or theme, or the MANCOLISTE or DISPOLISTE album,
                    ' writes Annee 1001 and the Lot column. If more than one check matches, the
                    ' last one wins because each replaces CommandText.
                    If Collector.Liste_Pays.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
                        Collector.RequeteBddTimbres.CommandText = "UPDATE Timbres SET Numero = '" & Replace(Liste_Textes.Text, "'", "''") & "',Annee = 1000, Observation = " & Collector.GetStringSQL(TextBox_Texte.Text) & ", Page = " & Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) & ", Numero2 = " & Collector.GetStringSQL(TextBox_XYTexte.Text) & ", Numero3 = '10x10', Pays = " & Collector.GetStringPays(Collector.Choix_Pays_Lots) & ", ValeurCouleur = " & Collector.GetStringSQL(Grp) & " WHERE Clef = " & Str(Numero_Base)
                    End If

                    If Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
                        Collector.RequeteBddTimbres.CommandText = "UPDATE Timbres SET Numero = '" & Replace(Liste_Textes.Text, "'", "''") & "',Annee = 1001, Observation = " & Collector.GetStringSQL(TextBox_Texte.Text) & ", Page = " & Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) & ", Numero2 = " & Collector.GetStringSQL(TextBox_XYTexte.Text) & ", Numero3 = '10x10', Lot = " & Collector.GetStringPays(Collector.Choix_Pays_Lots) & ", ValeurCouleur = " & Collector.GetStringSQL(Grp) & " WHERE Clef = " & Str(Numero_Base)
                    End If

                    If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                        Collector.RequeteBddTimbres.CommandText = "UPDATE Timbres SET Numero = '" & Replace(Liste_Textes.Text, "'", "''") & "',Annee = 1001, Observation = " & Collector.GetStringSQL(TextBox_Texte.Text) & ", Page = " & Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) & ", Numero2 = " & Collector.GetStringSQL(TextBox_XYTexte.Text) & ", Numero3 = '10x10', Lot = " & Collector.GetStringPays(Collector.Choix_Pays_Lots) & ", ValeurCouleur = " & Collector.GetStringSQL(Grp) & " WHERE Clef = " & Str(Numero_Base)
                    End If

                    Collector.RequeteBddTimbres.ExecuteNonQuery()
                    Collector.ConnectBddTimbres.Commit()
                    Collector.BddTimbres.Close()
                Finally
                End Try
            End Using

            ' This connection stays open on Collector for later calls.
            Collector.BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            Collector.BddTimbres.Open()
            ReqBddTimbres = Collector.BddTimbres.CreateCommand

            ' The reload repeats the same three checks with the same Annee values, so it lists the
            ' entries of the current page that belong to the edited text's group. Country entries
            ' also require Lot IS NULL. ORDER BY Numero sorts TEXTE-NN names numerically because
            ' the suffix is zero-padded.
            If Collector.Liste_Pays.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
                ReqBddTimbres.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Pays = " & Collector.GetStringSQL(Collector.SauvePaysLotAlbum) & ") AND (Annee = 1000) AND (Lot IS NULL) AND (Page=" & Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) & ") ORDER BY Numero"
            End If


            If Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.SauvePaysLotAlbum) <> -1 Then
                ReqBddTimbres.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Lot = " & Collector.GetStringSQL(Collector.SauvePaysLotAlbum) & ") AND (Annee = 1001) AND (Page =" & Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) & ") ORDER BY Numero"
            End If

            If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                ReqBddTimbres.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Lot = " & Collector.GetStringSQL(Collector.SauvePaysLotAlbum) & ") AND (Annee = 1001) AND (Page =" & Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) & ") ORDER BY Numero"
            End If

            LectBddTimbres = ReqBddTimbres.ExecuteReader()

            ' The list and Collector.Textes are filled together, so list index i always matches
            ' row i+1. The key lookup at the top of this branch relies on that.
            Liste_Textes.Items.Clear()
            Do While LectBddTimbres.Read
                Liste_Textes.Items.Add(LectBddTimbres.GetString(1))

                Collector.Textes(X, 0) = LectBddTimbres.GetValue(0)
                Collector.Textes(X, 1) = LectBddTimbres.GetString(1)
                Collector.Textes(X, 2) = LectBddTimbres.GetValue(2).ToString()
                Collector.Textes(X, 3) = LectBddTimbres.GetValue(3).ToString()
                Collector.Textes(X, 4) = LectBddTimbres.GetValue(4).ToString()
                X += 1
            Loop

            LectBddTimbres.Close()

            ' Only the part after "x" is read. For "40x175", InStr gives 3, Mid from 4 reads
            ' "175", and 175 > 150 sets DeplacerWeb. With no "x", InStr returns 0 and Val reads
            ' the whole string.
            X_ = InStr(1, TextBox_XYTexte.Text, "x")
            Lot = Val(Mid(TextBox_XYTexte.Text, X_ + 1, 20))
            If Lot > 150 Then
                Collector.DeplacerWeb = True
            Else
                Collector.DeplacerWeb = False
            End If
            ' Only this path clears the boxes. The stamp path keeps the position in
            ' TextBox_XYTexte.
            TextBox_XYTexte.Text = ""
            TextBox_Texte.Text = ""
            Collector.AfficheHTML()
            ' If Choix_Texte is not in the refreshed list, IndexOf returns -1 and nothing is
            ' selected.
            Liste_Textes.SelectedIndex = Liste_Textes.Items.IndexOf(Collector.Choix_Texte)
        End If

        ' Clef_Timbre is also 1-based, with the key in column 0 and the position string in column
        ' 1.
        Numero = Collector.Clef_Timbre(Liste_Timbres_Page.SelectedIndex + 1, 0)
        If TextBox_Texte.Enabled = False Then

            Using Collector.BddTimbres

                Try
                    Collector.ConnectBddTimbres = Collector.BddTimbres.BeginTransaction()
                    Collector.RequeteBddTimbres.Connection = Collector.BddTimbres
                    Collector.RequeteBddTimbres.Transaction = Collector.ConnectBddTimbres

                    ' Only Numero2, the position string, changes for a stamp.
                    Collector.RequeteBddTimbres.CommandText = "UPDATE Timbres SET Numero2 = '" & Replace(TextBox_XYTexte.Text, "'", "''") & "' WHERE Clef = " & Str(Numero)

                    Collector.RequeteBddTimbres.ExecuteNonQuery()
                    Collector.ConnectBddTimbres.Commit()
                    Collector.BddTimbres.Close()
                Finally
                End Try
            End Using

            Collector.BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            Collector.BddTimbres.Open()
            ' The cached row is updated to match the database, so later reads of column 1 get the
            ' new position without a reload.
            Collector.Clef_Timbre(Liste_Timbres_Page.SelectedIndex + 1, 1) = TextBox_XYTexte.Text

            ' The main form's TextBox_Numero2 is updated only when Catal_Collec is 0 and the stamp
            ' shown there is the one edited, matched by country or lot together with the
            ' reference.
            If Collector.Catal_Collec = 0 Then

                If Collector.Choix_Pays = Collector.ListBox_PaysAlbum.SelectedItem And Collector.Choix_Référence = Liste_Timbres_Page.SelectedItem Then
                    Collector.TextBox_Numero2.Text() = TextBox_XYTexte.Text
                End If

                If Collector.Choix_Lot = Collector.ListBox_PaysAlbum.SelectedItem And Collector.Choix_Référence = Liste_Timbres_Page.SelectedItem Then
                    Collector.TextBox_Numero2.Text() = TextBox_XYTexte.Text
                End If

            End If

            ' _______________ Test de la valeur de Numero 2

            X_ = InStr(1, TextBox_XYTexte.Text, "x")
            Lot = Val(Mid(TextBox_XYTexte.Text, X_ + 1, 20))
            If Lot > 150 Then
                Collector.DeplacerWeb = True
            Else
                Collector.DeplacerWeb = False
            End If

            Collector.AfficheHTML()
        End If
        Me.Refresh()
    End Sub

#End Region


#Region "Bouton_ModTexte_MouseEnter"

    ''' <summary>
    ''' Handles both mouse entry and keyboard focus. The current label text is saved before the hint
    ''' replaces it, so TextBox_Prochain_Enter can show it again.
    ''' </summary>
    Private Sub Bouton_ModTexte_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Bouton_ModTexte.MouseEnter, Bouton_ModTexte.Enter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Modifier le TEXTE-XX sélectionné."
    End Sub

#End Region

#Region "TextBox_Prochain_Enter"

    Private Sub TextBox_Prochain_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles TextBox_Prochain.Enter, TextBox_Prochain.MouseEnter
        ' Proposes the next name as the last list entry's two-digit suffix plus one, so "TEXTE-07"
        ' gives "TEXTE-08". An empty list gives "TEXTE-01"; otherwise the last item must end in two
        ' digits. Length 8 is "TEXTE-" plus two digits.
        If Strings.Left(TextBox_Prochain.Text, 6) <> "TEXTE-" Or TextBox_Prochain.Text.Length <> 8 Then
            TextBox_Prochain.Text = ProchainTexte()
        End If
        ' A suffix that is not numeric, such as "TEXTE-AB", or that is negative is also replaced
        ' by a generated name.
        If Not IsNumeric(Strings.Right(TextBox_Prochain.Text, 2)) OrElse CInt(Strings.Right(TextBox_Prochain.Text, 2)) < 0 Then
            TextBox_Prochain.Text = ProchainTexte()
        End If
        Label_ErreurTexte.Text = Collector.TexteAlbum_Temp
    End Sub

    ''' <summary>
    ''' Format "00" pads the number, so a last item of "TEXTE-09" gives 9 + 1 = 10 and "TEXTE-10".
    ''' The last item is the highest only because the reload sorts by Numero.
    ''' </summary>
    Private Function ProchainTexte() As String
        If Liste_Textes.Items.Count = 0 Then Return "TEXTE-01"
        Return "TEXTE-" & Format(CInt(Strings.Right(CStr(Liste_Textes.Items.Item(Liste_Textes.Items.Count - 1)), 2)) + 1, "00")
    End Function

#End Region

#Region "TextBox_Prochain_Leave"

    Private Sub TextBox_Prochain_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles TextBox_Prochain.Leave, TextBox_Prochain.MouseLeave
        ' The format hint stays until the box is entered again, when the saved label text is
        ' restored.
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Format Valide : TEXTE-XX (00<XX<50)"
    End Sub

#End Region

#Region "PictureAlignGauche_Click"

    ''' <summary>
    ''' Sets the number before "x" of every selected item to the smallest such value in the
    ''' selection and keeps the number after "x". For example, "40x175" and "25x60" become "25x175"
    ''' and "25x60".
    ''' </summary>
    Private Sub PictureAlignGauche_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PictureAlignGauche.Click
        Dim X, Y As Object
        Dim XY_Timbre, Coordonnée_Verticale As String
        Dim Valeur As Object
        Dim Nb_Sélections As Object

        ' ____________________ Répertorier tous les timbres sélectionnés

        If TextBox_XYTexte.Text = "" Then Exit Sub

        ' Selected stamps take priority, and the texts are used only when no stamp is selected.
        ' Each later step tests the stamp list again, and since every step leaves one item
        ' selected, the same list stays in use.
        Nb_Sélections = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Nb_Sélections = Liste_Textes.SelectedItems.Count

        ' Both arrays have Nb_Sélections + 1 slots. Slot 0 of Min_Y holds the running minimum,
        ' which starts at 300, so the result is never above 300.
        Dim Tableau_Sélections(Nb_Sélections), Min_Y(Nb_Sélections) As Integer
        Min_Y(0) = 300

        ' The indices are recorded first because the loops below clear the selection.
        For X = 1 To Nb_Sélections
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Tableau_Sélections(X) = Liste_Timbres_Page.SelectedIndices(X - 1)
            Else
                Tableau_Sélections(X) = Liste_Textes.SelectedIndices(X - 1)
            End If
        Next X

        ' ____________________ Déterminer le 'Y' minimum

        For Y = 1 To Nb_Sélections

            ' Items are selected one at a time, and TextBox_XYTexte is read right after each
            ' selection, so the box must hold that item's position once the item is selected.
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Tableau_Sélections(Y)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = Tableau_Sélections(Y)
            End If

            Valeur = InStr(1, TextBox_XYTexte.Text, "x")
            If Valeur > 0 Then
                Coordonnée_Verticale = Mid(TextBox_XYTexte.Text, 1, Valeur - 1)
                XY_Timbre = Mid(TextBox_XYTexte.Text, Valeur + 1, 20)
                ' The vertical value is the part before "x", so "40x175" gives 40. An item without
                ' "x" gets the largest value here, so it never sets the minimum.
                Min_Y(Y) = CInt(Coordonnée_Verticale)
            Else
                Min_Y(Y) = Integer.MaxValue
            End If

        Next

        ' ___________________ Sélection du plus haut timbre

        For X = 1 To Nb_Sélections

            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = Tableau_Sélections(X)
            Else
                Liste_Textes.SelectedIndex = Tableau_Sélections(X)
            End If

            ' For values 40 and 25 the minimum ends at 25. If every value is above 300, it stays
            ' 300.
            If Min_Y(X) < Min_Y(0) Then
                Min_Y(0) = Min_Y(X)
            End If
        Next

        ' ___________________ Positionnement des timbres à la même hauteur que le plus haut timbre (Min_Y(0))

        For Y = 1 To Nb_Sélections

            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Tableau_Sélections(Y)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = Tableau_Sélections(Y)
            End If

            Valeur = InStr(1, TextBox_XYTexte.Text, "x")
            ' The default "0" means an item without "x" is written as, for example, "25x0".
            XY_Timbre = "0"
            If Valeur > 0 Then
                Coordonnée_Verticale = Mid(TextBox_XYTexte.Text, 1, Valeur - 1)
                XY_Timbre = Mid(TextBox_XYTexte.Text, Valeur + 1, 20)
            End If

            ' With a minimum of 25, "40x175" becomes "25x175".
            TextBox_XYTexte.Text = CStr(Min_Y(0)) & "x" & XY_Timbre

            ' The modify handler saves the position and redraws the page once per item. It takes
            ' the text path or the stamp path depending on TextBox_Texte.Enabled.
            Bouton_ModTexte_Click(Nothing, Nothing)

        Next

        ' ______________________ Remise à vide des sélections

        For X = 1 To Nb_Sélections
            ' Each recorded index is selected again to restore the selection from before the
            ' alignment.
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = Tableau_Sélections(X)
            Else
                Liste_Textes.SelectedIndex = Tableau_Sélections(X)
            End If
        Next X

        ' The saved label text is cleared too, so the next restore from TexteAlbum_Temp shows
        ' nothing.
        Label_ErreurTexte.Text = ""
        Collector.TexteAlbum_Temp = ""

    End Sub

#End Region

#Region "PictureAlignGauche_MouseEnter"

    ''' <summary>
    ''' Saves the label text before the hint, the same way the modify button's hover handler does.
    ''' </summary>
    Private Sub PictureAlignGauche_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureAlignGauche.MouseEnter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Aligner sur la gauche."
    End Sub

#End Region

End Class

#End Region
