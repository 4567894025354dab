' Event handlers of the Collector form that drive the catalogue's country and year lists. Choosing
' a country loads its distinct years and refills the engraver, designer, printing, perforation,
' page and album combo boxes. Choosing a year then fills the stamp list and the collection,
' mancoliste and dispoliste lists; each list has a hidden companion list box and an array holding
' the Clef key at the same index. The handlers share form-level state (Choix_Pays, Choix_Lot,
' Choix_Année, AModifier, Liste_Sélectionnée), so a country must be chosen before the year handler
' can build its query. The mouse handlers resize the lists, rewrite the Label_Photo help text with
' selection counts and call EnregistrerOuiNon while a stamp is still selected.
Imports System.Data.OleDb
Imports System.Resources
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Collector
    Inherits Form

    Private Sub Liste_Pays_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liste_Pays.SelectedIndexChanged

        ' The modification flag and counter are reset before anything else, so they are cleared
        ' even when the handler exits early below.
        AModifier = False
        NbModification = 0

        Choix_Pays = Liste_Pays.SelectedItem
        Index_Pays = Liste_Pays.SelectedIndex

        Drapeau1()

        ' When no country is selected, the handler stops here, but the reset and the Drapeau1 call
        ' above have already run.
        If Choix_Pays = "" Then Exit Sub

        ' Choix_Lot is emptied here, so every combo query below is built in its country form.
        Choix_Lot = ""
        Liste_Lots_Thèmes.ClearSelected()

        Liste_Sélectionnée = "C"
        Afficher_Listes_Timbres("C")

        ComboBox_Pays.Text = Choix_Pays
        ComboBox_Lots.Text = ""

        Dim Compteur As Object

        Dim SqlCommandesAnnées As OleDb.OleDbCommand = BddTimbres.CreateCommand
        Dim SqlReaderAnnées As OleDbDataReader
        ' Returns each year once, in ascending order, for the chosen country. It skips rows whose
        ' Numero starts with TEXTE, rows that belong to a lot, and years of 1800 or earlier.
        SqlCommandesAnnées.CommandText = "SELECT DISTINCT Annee FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And " _
                & "(Pays = " & GetStringSQL(Choix_Pays) & ") AND (Lot IS NULL) AND (Annee > 1800) " _
                & "ORDER BY Annee"
        SqlReaderAnnées = SqlCommandesAnnées.ExecuteReader
        ' The stamp and list boxes from the previous country are cleared; they are filled again
        ' only when a year is picked.
        Liste_Années.Items.Clear()
        Liste_Timbres.Items.Clear()
        Liste_Timbres2.Items.Clear()

        ListBox_Mancoliste.Items.Clear()
        ListBox_Dispoliste.Items.Clear()

        While SqlReaderAnnées.Read
            Liste_Années.Items.Add(SqlReaderAnnées.GetValue(0))
        End While

        ' With no years, the labels fall back to their generic captions. Otherwise the caption is
        ' pluralised, for example 1 gives "1 année" and 12 gives "12 années".
        If Liste_Années.Items.Count() = 0 Then
            Label_Années.Text = "Années"
            Label_Timbres.Text = "Timbres"
        Else
            If Liste_Années.Items.Count() = 1 Then
                Label_Années.Text = "1 année"
            End If
            If Liste_Années.Items.Count() > 1 Then
                Label_Années.Text = Liste_Années.Items.Count() & " années"
            End If
        End If

        ' Str puts a leading space before a positive number, so 12 is shown as " 12".
        TextBox_Nb_Années.Text = Str(Liste_Années.Items.Count())

        ' The reader is closed before the next ExecuteReader, because an OleDb connection allows
        ' only one open reader at a time.
        SqlReaderAnnées.Close()
        Set_Bouton_Fiche(True, True, False)

        ' The album box stays disabled until a year is chosen; Liste_Années_SelectedIndexChanged
        ' turns it back on.
        ComboBox_Album.Enabled = False
        Panel_Pochette2.Enabled = False

        TextBox_Numero2.BackColor = Color.WhiteSmoke

        'Graveurs
        Dim SqlCommandesGraveurs_Combo As OleDb.OleDbCommand = BddTimbres.CreateCommand
        Dim SqlReaderGraveurs_Combo As OleDbDataReader

        If Not Choix_Pays = "" Then
            ' Only rows with a positive Clef and a non-empty engraver count here, and rows
            ' belonging to a lot are excluded.
            SqlCommandesGraveurs_Combo.CommandText = "SELECT DISTINCT Graveur FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Graveur IS NOT NULL) AND (Graveur <> '') AND (Lot IS NULL) ORDER BY Graveur"
        End If
        If Not Choix_Lot = "" Then
            SqlCommandesGraveurs_Combo.CommandText = "SELECT DISTINCT Graveur FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Graveur IS NOT NULL) AND (Graveur <> '') ORDER BY Graveur"
        End If

        SqlReaderGraveurs_Combo = SqlCommandesGraveurs_Combo.ExecuteReader
        ComboBox_Graveur.Items.Clear()

        While SqlReaderGraveurs_Combo.Read
            ' The IndexOf check adds each value only once. VB's And evaluates both sides, so
            ' IndexOf also runs for null values, which it handles without error.
            If Not IsDBNull(SqlReaderGraveurs_Combo.GetValue(0)) And ComboBox_Graveur.Items.IndexOf(SqlReaderGraveurs_Combo.GetValue(0)) = -1 Then
                ComboBox_Graveur.Items.Add(SqlReaderGraveurs_Combo.GetValue(0))
            End If
        End While

        SqlReaderGraveurs_Combo.Close()


        'Dessinateurs
        Dim SqlCommandesDessinateurs_Combo As OleDb.OleDbCommand = BddTimbres.CreateCommand
        Dim SqlReaderDessinateurs_Combo As OleDbDataReader

        If Not Choix_Pays = "" Then
            ' Utilisateur1 supplies the designer combo, with the same filters as the engraver
            ' query.
            SqlCommandesDessinateurs_Combo.CommandText = "SELECT DISTINCT Utilisateur1 FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Utilisateur1 IS NOT NULL) AND (Utilisateur1 <> '') AND (Lot IS NULL) ORDER BY Utilisateur1"
        End If
        If Not Choix_Lot = "" Then
            SqlCommandesDessinateurs_Combo.CommandText = "SELECT DISTINCT Utilisateur1 FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Utilisateur1 IS NOT NULL) AND (Utilisateur1 <> '') ORDER BY Utilisateur1"
        End If

        SqlReaderDessinateurs_Combo = SqlCommandesDessinateurs_Combo.ExecuteReader
        ComboBox_Dessinateur.Items.Clear()

        While SqlReaderDessinateurs_Combo.Read
            If Not IsDBNull(SqlReaderDessinateurs_Combo.GetValue(0)) And ComboBox_Dessinateur.Items.IndexOf(SqlReaderDessinateurs_Combo.GetValue(0)) = -1 Then
                ComboBox_Dessinateur.Items.Add(SqlReaderDessinateurs_Combo.GetValue(0))
            End If
        End While

        SqlReaderDessinateurs_Combo.Close()


        Dim SqlCommandesImpression_Combo As OleDb.OleDbCommand = BddTimbres.CreateCommand
        Dim SqlReaderImpression_Combo As OleDbDataReader

        If Not Choix_Pays = "" Then
            SqlCommandesImpression_Combo.CommandText = "SELECT DISTINCT Impression FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Impression IS NOT NULL) AND (Impression <> '') AND (Lot IS NULL) ORDER BY Impression"
        End If
        If Not Choix_Lot = "" Then
            SqlCommandesImpression_Combo.CommandText = "SELECT DISTINCT Impression FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Impression IS NOT NULL) AND (Impression <> '') ORDER BY Impression"
        End If

        SqlReaderImpression_Combo = SqlCommandesImpression_Combo.ExecuteReader
        ComboBox_Impression.Items.Clear()

        While SqlReaderImpression_Combo.Read
            If Not IsDBNull(SqlReaderImpression_Combo.GetValue(0)) And ComboBox_Impression.Items.IndexOf(SqlReaderImpression_Combo.GetValue(0)) = -1 Then
                ComboBox_Impression.Items.Add(SqlReaderImpression_Combo.GetValue(0))
            End If
        End While

        SqlReaderImpression_Combo.Close()

        Dim SqlCommandesDentelure_Combo As OleDb.OleDbCommand = BddTimbres.CreateCommand
        Dim SqlReaderDentelure_Combo As OleDbDataReader

        If Not Choix_Pays = "" Then
            SqlCommandesDentelure_Combo.CommandText = "SELECT DISTINCT Dentelure FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Dentelure IS NOT NULL) AND (Dentelure <> '') AND (Lot IS NULL) ORDER BY Dentelure"
        End If
        If Not Choix_Lot = "" Then
            SqlCommandesDentelure_Combo.CommandText = "SELECT DISTINCT Dentelure FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Dentelure IS NOT NULL) AND (Dentelure <> '') ORDER BY Dentelure"
        End If

        SqlReaderDentelure_Combo = SqlCommandesDentelure_Combo.ExecuteReader
        ComboBox_Dentelure.Items.Clear()

        While SqlReaderDentelure_Combo.Read
            If Not IsDBNull(SqlReaderDentelure_Combo.GetValue(0)) And ComboBox_Dentelure.Items.IndexOf(SqlReaderDentelure_Combo.GetValue(0)) = -1 Then
                ComboBox_Dentelure.Items.Add(SqlReaderDentelure_Combo.GetValue(0))
            End If
        End While

        SqlReaderDentelure_Combo.Close()

        'Page(s)
        Dim SqlCommandesPage_Combo As OleDb.OleDbCommand = BddTimbres.CreateCommand
        Dim SqlReaderPage_Combo As OleDbDataReader

        ' Unlike the other combos, this query has no Clef filter. It drops the placeholder page
        ' value "A définir".
        SqlCommandesPage_Combo.CommandText = "SELECT DISTINCT Page FROM Timbres WHERE " _
            & "(Pays = " & GetStringSQL(Choix_Pays) & ")" _
                & " AND (Lot IS NULL)" _
                & " AND (Page <> " & GetStringSQL("A définir") & ")" _
                & " ORDER BY Page"

        SqlReaderPage_Combo = SqlCommandesPage_Combo.ExecuteReader()
        ComboBox_Page.Items.Clear()
        ListBox3.Items.Clear()

        While SqlReaderPage_Combo.Read()
            If Not IsDBNull(SqlReaderPage_Combo.GetValue(0)) Then
                ' Apostrophes are removed from each page before GetStringPage is applied. The
                ' results are staged in ListBox3, then copied to the combo in trimmed form.
                ListBox3.Items.Add(GetStringPage(SqlReaderPage_Combo.GetString(0).ToString.Replace("'", "")))
            End If
        End While

        SqlReaderPage_Combo.Close()

        ' Compteur is declared as Object, so it is converted to Integer before it is used as an
        ' index.
        For Compteur = 0 To ListBox3.Items.Count - 1
            ComboBox_Page.Items.Add(Trim(ListBox3.Items(CInt(Compteur))))
        Next Compteur

        'Albums
        Dim SqlCommandesAlbums As OleDb.OleDbCommand = BddTimbres.CreateCommand
        ' Albums are collected across all countries, because this query has no Pays filter.
        SqlCommandesAlbums.CommandText = _
"SELECT DISTINCT Utilisateur2 FROM Timbres WHERE (Clef > 0) AND (Utilisateur2 IS NOT NULL) AND (Utilisateur2 <> '') ORDER BY Utilisateur2"
        Dim SqlReaderAlbums As OleDbDataReader = SqlCommandesAlbums.ExecuteReader()
        ComboBox_Album.Items.Clear()
        While SqlReaderAlbums.Read()
            If Not IsDBNull(SqlReaderAlbums.GetValue(0)) And ComboBox_Album.Items.IndexOf(SqlReaderAlbums.GetValue(0)) = -1 Then 'Vérifier si la valeur est définie
                ComboBox_Album.Items.Add(SqlReaderAlbums.GetValue(0))
            End If
        End While

        ' The current country name is always offered as an album choice, even when no stamp uses
        ' it yet as an album.
        If Not Choix_Pays = "" Then
            If ComboBox_Album.Items.IndexOf(Choix_Pays) = -1 Then
                ComboBox_Album.Items.Add(Choix_Pays)
            End If
        End If
        SqlReaderAlbums.Close()

        ' This placeholder text stays in the album box until the user picks or types an album.
        ComboBox_Album.Text = "Sélectionner ou saisir au clavier."

        Label_Timbres.Text = "Aucun timbre"

        Label_Collec_Manco_Dispo.Text = "Aucun timbre"

    End Sub

    ''' <summary>
    ''' When CheckBox_LongPays is checked, the list under the pointer is widened to 240 and the
    ''' others are set to 155. Liste_Années_MouseEnter does the reverse for the year list.
    ''' </summary>
    Private Sub Liste_Pays_MouseEnter(sender As Object, e As EventArgs) Handles Liste_Pays.MouseEnter, Liste_Pays.Enter
        If CheckBox_LongPays.Checked Then
            Liste_Pays.Width = 240
            Liste_Lots_Thèmes.Width = 155
            Liste_Années.Width = 155
        End If

        ' The tooltip text is copied into Label_Photo without its trailing sentence about turning
        ' off tooltips.
        Label_Photo.Text = ToolTip_Aide.GetToolTip(Liste_Pays).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")

        ' EnregistrerOuiNon is called if any of the four stamp lists still has a selection when
        ' focus moves to the country list.
        If Liste_Timbres.SelectedItems.Count <> 0 Or
           Liste_Timbres2.SelectedItems.Count <> 0 Or
           ListBox_Mancoliste.SelectedItems.Count <> 0 Or
           ListBox_Dispoliste.SelectedItems.Count <> 0 Then
            EnregistrerOuiNon()
        End If
    End Sub

    ''' <summary>
    ''' One shared handler for all seven lists. sender is used late-bound, so its Name and
    ''' SelectedIndices are resolved at run time.
    ''' </summary>
    Private Sub Listes_MouseUp(sender As Object, e As MouseEventArgs) Handles _
        ListBox_Dispoliste.MouseUp,
        ListBox_Mancoliste.MouseUp,
        Liste_Lots_Thèmes.MouseUp,
        Liste_Timbres.MouseUp,
        Liste_Timbres2.MouseUp,
        Liste_Pays.MouseUp,
        Liste_Années.MouseUp

        If sender.Name = "Liste_Timbres" Or sender.Name = "Liste_Timbres2" Or sender.Name = "ListBox_Dispoliste" Or sender.Name = "ListBox_Mancoliste" Then
            ' Label_Photo is cut back to its first line before the count is added, so counts never
            ' pile up. For example, "Aide\r\n2 …" becomes "Aide\r\n5 référence(s)
            ' sélectionnée(s)".
            If InStr(Label_Photo.Text, vbCrLf) > 0 Then Label_Photo.Text = Label_Photo.Text.Substring(0, Label_Photo.Text.IndexOf(vbCrLf))
            Label_Photo.Text += vbCrLf & sender.SelectedIndices.Count.ToString() & " référence(s) sélectionnée(s)"

        Else
            ' A click on the country or lot list that leaves nothing selected exits without
            ' clearing the details panel.
            If sender.Name = "Liste_Pays" And Liste_Pays.SelectedIndices.Count = 0 Then Exit Sub
            If sender.Name = "Liste_Lots_Thèmes" And Liste_Lots_Thèmes.SelectedIndices.Count = 0 Then Exit Sub
            If sender.Name = "Liste_Années" Then
                If InStr(Label_Photo.Text, vbCrLf) > 0 Then Label_Photo.Text = Label_Photo.Text.Substring(0, Label_Photo.Text.IndexOf(vbCrLf))
                Label_Photo.Text += vbCrLf & Liste_Années.SelectedIndices.Count.ToString() & " année(s) sélectionnée(s)"
            End If

            ' Clicks on the country, lot and year lists reset Catal_Collec to 0 and clear the
            ' details through Raz_Détails. Clicks on the four stamp lists do not.
            Catal_Collec = 0
            Raz_Détails()
        End If

    End Sub

    ''' <summary>
    ''' Builds the stamp lists for the selected year, either from the selected country or, when a
    ''' lot is selected, from that lot.
    ''' </summary>
    Private Sub Liste_Années_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liste_Années.SelectedIndexChanged

        AModifier = False
        NbModification = 0

        ' While SelMultipleAnnées is set, only the modification reset above runs and no list is
        ' reloaded.
        If SelMultipleAnnées Then Exit Sub

        Dim SqlReaderTimbres As OleDbDataReader
        Dim Compteur As Object

        ' The selections are read again from the lists themselves, because the lot and year
        ' choices may have changed since the country was picked.
        Choix_Pays = Liste_Pays.SelectedItem
        Choix_Lot = Liste_Lots_Thèmes.SelectedItem
        Choix_Année = Liste_Années.SelectedItem
        Index_Année = Liste_Années.SelectedIndex
        Choix_Référence = ""

        Panel_Pochette2.Enabled = False
        TextBox_Numero2.BackColor = Color.WhiteSmoke

        If Not Choix_Année = "" Then
            ComboBox_Album.Enabled = True
        End If

        If Choix_Année = "" Then Exit Sub

        Dim SqlCommandesTimbres As OleDb.OleDbCommand = BddTimbres.CreateCommand

        ' The country query does not filter on Lot. Rows from lots, including MANCOLISTE and
        ' DISPOLISTE, therefore come back and are sorted into lists by the loop below.
        If Not Choix_Pays = "" And Choix_Lot = "" Then
            SqlCommandesTimbres.CommandText = _
                "SELECT Numero, Clef, NbTbrTotal, Lot FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ")" _
                & " AND (Annee = " & Val(Choix_Année) & ") ORDER BY Numero, Clef"
        End If

        ' A selected lot takes priority over the country query, because this assignment comes
        ' second.
        If Not Choix_Lot = "" Then
            SqlCommandesTimbres.CommandText = _
                "SELECT Numero, Clef, NbTbrTotal, Lot FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ")" _
                & " AND (Annee = " & Val(Choix_Année) & ") ORDER BY Numero, Clef"
        End If

        SqlReaderTimbres = SqlCommandesTimbres.ExecuteReader
        Liste_Timbres.Items.Clear()
        ListBox_Clés_Timbres.Items.Clear()
        Liste_Timbres2.Items.Clear()
        ListBox_Clés_Collection.Items.Clear()
        ListBox_Mancoliste.Items.Clear()
        ListBox_Clés_Mancoliste.Items.Clear()

        ListBox_Dispoliste.Items.Clear()
        ListBox_Clés_Dispoliste.Items.Clear()

        ' Each key array is cut back to one slot. Every add writes at index count and then grows
        ' the array by one, so the array always has one spare slot at the end. For example, after
        ' 3 stamps it has 4 slots, with indices 0 to 2 filled.
        ReDim Preserve Clés_Liste_Timbres(0 To 0)
        ReDim Preserve Clés_Liste_Timbres2(0 To 0)
        ReDim Preserve Clés_Liste_Mancoliste(0 To 0)
        ReDim Preserve Clés_Liste_Dispoliste(0 To 0)

        Dim Compteur2 As Integer = 0
        Dim Compteur3 As Integer = 0
        Dim Compteur4 As Integer = 0
        Dim Compteur5 As Integer = 0

        While SqlReaderTimbres.Read
            Compteur = SqlReaderTimbres.GetString(0)
            ' Columns are 0 Numero, 1 Clef, 2 NbTbrTotal and 3 Lot. Calling ToString turns a null
            ' Lot into an empty string.
            Dim Lot As String = SqlReaderTimbres.GetValue(3).ToString()

            ' In country mode this list gets only rows outside any lot; in lot mode it gets every
            ' row returned.
            If Lot = "" Or Choix_Lot <> "" Then
                Liste_Timbres.Items.Add(Compteur)
                Clés_Liste_Timbres(Compteur2) = SqlReaderTimbres.GetValue(1)

                ListBox_Clés_Timbres.Items.Add(Clés_Liste_Timbres(Compteur2))

                Compteur2 += 1
                ReDim Preserve Clés_Liste_Timbres(0 To Compteur2)
            End If

            ' The collection needs a Lot value that does not contain OLISTE, which leaves out
            ' MANCOLISTE and DISPOLISTE, and a NbTbrTotal above 0. For example, a DISPOLISTE row
            ' with NbTbrTotal 2 is skipped here and goes only to the dispoliste.
            If InStr(Lot, "OLISTE") = 0 And Val(SqlReaderTimbres.GetValue(2)) > 0 Then
                If Choix_Lot = "" And Lot = "" Then
                    Liste_Timbres2.Items.Add(SqlReaderTimbres.GetString(0))

                    Clés_Liste_Timbres2(Compteur3) = SqlReaderTimbres.GetValue(1)

                    ListBox_Clés_Collection.Items.Add(Clés_Liste_Timbres2(Compteur3))

                    Compteur3 += 1
                    ReDim Preserve Clés_Liste_Timbres2(0 To Compteur3)
                End If
                ' In lot mode, rows with an empty Lot are left out of the collection, even though
                ' they are added to Liste_Timbres above.
                If Choix_Lot <> "" And Lot <> "" Then
                    Liste_Timbres2.Items.Add(SqlReaderTimbres.GetString(0))
                    Clés_Liste_Timbres2(Compteur3) = SqlReaderTimbres.GetValue(1)

                    ListBox_Clés_Collection.Items.Add(Clés_Liste_Timbres2(Compteur3))

                    Compteur3 += 1
                    ReDim Preserve Clés_Liste_Timbres2(0 To Compteur3)
                End If
            End If

            ' Lot must match exactly; only the country query brings these rows in unless the
            ' selected lot is DISPOLISTE itself.
            If Lot = "DISPOLISTE" Then
                ListBox_Dispoliste.Items.Add(Compteur)

                Clés_Liste_Dispoliste(Compteur4) = SqlReaderTimbres.GetValue(1)

                ListBox_Clés_Dispoliste.Items.Add(Clés_Liste_Dispoliste(Compteur4))

                Compteur4 += 1
                ReDim Preserve Clés_Liste_Dispoliste(0 To Compteur4)
            End If
            If Lot = "MANCOLISTE" Then
                ListBox_Mancoliste.Items.Add(Compteur)

                Clés_Liste_Mancoliste(Compteur5) = SqlReaderTimbres.GetValue(1)

                ListBox_Clés_Mancoliste.Items.Add(Clés_Liste_Mancoliste(Compteur5))

                Compteur5 += 1
                ReDim Preserve Clés_Liste_Mancoliste(0 To Compteur5)
            End If
        End While

        ' The caption is pluralised in the same way as the year label.
        If Liste_Timbres.Items.Count() = 0 Then
            Label_Timbres.Text = "Timbres"
        Else
            If Liste_Timbres.Items.Count() = 1 Then
                Label_Timbres.Text = "1 timbre"
            End If
            If Liste_Timbres.Items.Count() > 1 Then
                Label_Timbres.Text = Liste_Timbres.Items.Count() & " timbres"
            End If

        End If

        ' The caption counts whichever list Liste_Sélectionnée marks as active: C for collection,
        ' M for mancoliste, D for dispoliste.
        If Liste_Sélectionnée = "C" Then
            Label_Collec_Manco_Dispo.Text = Liste_Timbres2.Items.Count & " en Collection"
        End If
        If Liste_Sélectionnée = "M" Then
            Label_Collec_Manco_Dispo.Text = ListBox_Mancoliste.Items.Count & " en Mancoliste"
        End If
        If Liste_Sélectionnée = "D" Then
            Label_Collec_Manco_Dispo.Text = ListBox_Dispoliste.Items.Count & " en Dispoliste"
        End If

        ComboBox_Pays.Text = Choix_Pays
        ComboBox_Lots.Text = Choix_Lot

        ' Str adds a leading space here too, as it does for the year count.
        TextBox_Nb_Timbres.Text = Str(Liste_Timbres.Items.Count())
        TextBox_Année.Text = Choix_Année

        SqlReaderTimbres.Close()
        Set_Bouton_Fiche(False, True, True)
        ComboBox_Album.Text = "Sélectionner ou saisir au clavier."
        ' The modification flag is cleared once more after all lists have been filled.
        AModifier = False

    End Sub

    ''' <summary>
    ''' Mirrors Liste_Pays_MouseEnter, but widens the year list instead and always adds the count of
    ''' selected years to Label_Photo.
    ''' </summary>
    Private Sub Liste_Années_MouseEnter(sender As Object, e As EventArgs) Handles Liste_Années.MouseEnter, Liste_Années.Enter
        If CheckBox_LongPays.Checked Then
            Liste_Pays.Width = 155
            Liste_Lots_Thèmes.Width = 155
            Liste_Années.Width = 240
        End If

        Label_Photo.Text = ToolTip_Aide.GetToolTip(Liste_Années).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        ' Only the first line of the help text is kept, so the year count replaces any count
        ' already shown rather than being appended again.
        If InStr(Label_Photo.Text, vbCrLf) > 0 Then Label_Photo.Text = Label_Photo.Text.Substring(0, Label_Photo.Text.IndexOf(vbCrLf))
        Label_Photo.Text += vbCrLf & Liste_Années.SelectedIndices.Count.ToString() & " année(s) sélectionnée(s)"

        If Liste_Timbres.SelectedItems.Count <> 0 Or
           Liste_Timbres2.SelectedItems.Count <> 0 Or
           ListBox_Mancoliste.SelectedItems.Count <> 0 Or
           ListBox_Dispoliste.SelectedItems.Count <> 0 Then
            EnregistrerOuiNon()
        End If
    End Sub

End Class
