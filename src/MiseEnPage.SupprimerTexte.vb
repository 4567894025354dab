' Deletes the selected TEXTE entry of the current album page from the Timbres table. It then
' rebuilds both the text list and Collector's shared Textes array from the database, refreshes the
' HTML view and moves the selection to a neighbouring entry. Hovering over or focusing the delete
' button shows a warning in the error label. Closing the form writes its selection, display
' settings and position back to Collector.
Partial Public Class MiseEnPage
    Inherits System.Windows.Forms.Form

    'Suppression TEXTE
    Private Sub Bouton_SupTexte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_SupTexte.Click

        Dim sClef, sPays, sAlbum As Object
        Dim vCpt As Integer, n As Integer = 1
        Dim cmdDel As OleDb.OleDbCommand
        Dim cmdSelect As OleDb.OleDbCommand
        Dim drTimbres As OleDb.OleDbDataReader

        ' With no entry selected, nothing is deleted and the lists stay as they are.
        If Liste_Textes.SelectedIndex = -1 Then Exit Sub

        ' Textes rows start at 1 while list indexes start at 0, so list entry i maps to row i + 1.
        sClef = Collector.Textes(Liste_Textes.SelectedIndex + 1, 0)

        sPays = Collector.ComboBox_Pays.Text
        ' The deleted entry's position is kept so that a neighbouring entry can be selected after
        ' the reload.
        vCpt = Liste_Textes.SelectedIndex
        sAlbum = Collector.ListBox_PagesAlbum.SelectedItem

        cmdDel = Collector.BddTimbres.CreateCommand
        cmdDel.CommandText = "DELETE FROM Timbres WHERE Clef = " & Str(sClef)
        cmdDel.ExecuteNonQuery()

        'Mise à jour de la liste des TEXTES
        cmdSelect = Collector.BddTimbres.CreateCommand

        ' These three tests run in order, so when more than one matches, the later query text
        ' replaces the earlier one.
        If Collector.Liste_Pays.Items.IndexOf(Collector.ListBox_PaysAlbum.SelectedItem) <> -1 Then
            cmdSelect.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, " _
                                         & "Observation FROM Timbres WHERE (Pays = " _
                                         + Collector.GetStringSQL(Collector.ListBox_PaysAlbum.Text) _
                                         + ") AND (Annee = 1000) AND (Lot IS NULL) AND (Page=" _
                                         + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) _
                                         + ") ORDER BY Numero"
        End If

        If Collector.Liste_Lots_Thèmes.Items.IndexOf(Collector.ListBox_PaysAlbum.SelectedItem) <> -1 Then
            cmdSelect.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, " _
                                         & "Observation FROM Timbres WHERE (Lot = " _
                                         + Collector.GetStringSQL(Collector.ListBox_PaysAlbum.Text) _
                                         + ") AND (Annee = 1001) AND (Page =" _
                                         + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) _
                                         + ") ORDER BY Numero"
        End If

        ' MANCOLISTE and DISPOLISTE pages are read with the same Lot and Annee filter as lot and
        ' theme pages.
        If Collector.ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" _
        Or Collector.ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
            cmdSelect.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, " _
                                         & "Observation FROM Timbres WHERE (Lot = " _
                                         + Collector.GetStringSQL(Collector.ListBox_PaysAlbum.Text) _
                                         + ") AND (Annee = 1001) AND (Page =" _
                                         + Collector.GetStringSQL(Trim(Collector.ListBox_PagesAlbum.Text)) _
                                         + ") ORDER BY Numero"
        End If

        drTimbres = cmdSelect.ExecuteReader

        Liste_Textes.Items.Clear()

        ' n starts at 1, like the other fills of Textes. Rows of Textes past the new count
        ' keep their old contents.
        While drTimbres.Read
            ' Column 1 (Numero) gives the label shown in the list, such as TEXTE-03.
            Liste_Textes.Items.Add(drTimbres.GetString(1))
            'Pour ajout à la GRANDE table
            Collector.Textes(n, 0) = drTimbres.GetValue(0)
            Collector.Textes(n, 1) = drTimbres.GetString(1)
            ' ToString turns a null column into an empty string before it is stored in the array.
            Collector.Textes(n, 2) = drTimbres.GetValue(2).ToString
            Collector.Textes(n, 3) = drTimbres.GetValue(3).ToString
            Collector.Textes(n, 4) = drTimbres.GetValue(4).ToString
            n = n + 1
        End While

        drTimbres.Close()

        TextBox_XYTexte.Text = ""
        TextBox_Texte.Text = ""

        Collector.AfficheHTML()

        If Liste_Textes.Items.Count <> 0 Then
            ' The next label takes the last two characters of the last listed label and adds one,
            ' so TEXTE-07 gives TEXTE-08. Because the rows are ordered by Numero, the last label
            ' is the highest.
            TextBox_Prochain.Text = "TEXTE-" & Format(CInt(Microsoft.VisualBasic.Right(Liste_Textes.Items.Item(Liste_Textes.Items.Count - 1), 2)) + 1, "00")
            vCpt = vCpt - 1
            ' This selects the entry just before the deleted one. Deleting index 2 selects index
            ' 1; deleting index 0 gives -1, so the next line selects the first entry.
            If vCpt > -1 Then Liste_Textes.SelectedIndex = vCpt
            If vCpt = -1 And Liste_Textes.Items.Count > 0 Then Liste_Textes.SelectedIndex = 0
        Else
            TextBox_Prochain.Text = "TEXTE-01"
            ' When the page has no texts left, the page that was selected before the delete is
            ' selected again.
            If Collector.ListBox_PagesAlbum.Items.Count > 0 Then Collector.ListBox_PagesAlbum.SelectedItem = sAlbum
            If Liste_Timbres_Page.Items.Count <> 0 Then Liste_Timbres_Page.SelectedIndex = 0
        End If

    End Sub

    'Suppression TEXTE
    Private Sub Bouton_SupTexte_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_SupTexte.MouseEnter, Bouton_SupTexte.Enter
        ' The label's current text is saved in Collector before the warning replaces it.
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Supprimer le TEXTE-XX sélectionné sans confirmation."
    End Sub

    Private Sub MiseEnPage_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Label_ErreurTexte.Text = ""
        Collector.CptTextes = 0
        Collector.AModifier = False
        Collector.TEXTE_Album = Me.Liste_Textes.SelectedItem
        ' Builds the status as step-size-colour from the three selectors, for example 5-12-Noir.
        Collector.StatusMEP = Me.ComboBox_Pas.SelectedItem + "-" + Me.ComboBox_Taille.SelectedItem + "-" + Me.ListBox_Couleur.SelectedItem
        ' Stores the form's position in Collector.
        Collector.PointAlbum = New System.Drawing.Point(Me.Location.X, Me.Location.Y)
        Collector.ListBox_PagesAlbum.Focus()
    End Sub

End Class
