' Handles the three album lists of the Collector form. Choosing a country or lot fills the page
' and year lists from the Timbres table. Choosing a page loads its text rows and stamps and shows
' the page. Choosing a year shows photos or a stamp view, depending on the album tab. Each handler
' queries only once Start is non-zero, and returns early on an empty list or no selection.
' Choosing a country or lot resets the remembered page, year and binder indexes to -1; the other
' handlers compare against these indexes to avoid drawing the same view twice.
Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the page and year lists for the chosen country or lot and blanks the page browsers,
    ''' so nothing from the previous choice stays on screen.
    ''' </summary>
    Public Sub ListBox_PaysAlbum_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_PaysAlbum.SelectedIndexChanged

        ' While Start is 0, the handler only restores the default cursor and touches neither the
        ' lists nor the database.
        If Start = 0 Then
            Cursor = Cursors.Default
        Else


            'Initialisation ComboBox Année
            If ListBox_PaysAlbum.SelectedIndex = -1 Then
                Exit Sub
            End If

            ' The layout window's text and stamp lists hold rows of the previous page, so they are
            ' emptied first.
            MiseEnPage.Liste_Textes.Items.Clear()
            MiseEnPage.Liste_Timbres_Page.Items.Clear()
            NbTimer_3s = 0

            If ListBox_PaysAlbum.Items.Count = 0 Then
                Exit Sub
            End If

            Choix_Pays_Lots = ListBox_PaysAlbum.SelectedItem
            Index_Pays_Lots = ListBox_PaysAlbum.SelectedIndex
            If Index_Pays_Lots = -1 Then Exit Sub

            ' The choice is kept in SauvePaysLotAlbum only when the item is non-empty and the
            ' Onglets tab at index 4 is showing.
            If ListBox_PaysAlbum.SelectedItem <> "" And Onglets.SelectedIndex = 4 Then SauvePaysLotAlbum = ListBox_PaysAlbum.SelectedItem

            Dim PagesPays As OleDbCommand = BddTimbres.CreateCommand
            Dim AnnéesPays As OleDbCommand = BddTimbres.CreateCommand

            ' The three query choices are tested in order, and each later match overwrites
            ' CommandText. An item found in both Liste_Pays and Liste_Lots_Thèmes gets the lot
            ' query, and MANCOLISTE or DISPOLISTE always get their own query, which also skips
            ' TEXTE rows. Country queries keep only rows with no Lot, and every page query leaves
            ' out the page "A définir".
            If Liste_Pays.Items.IndexOf(Choix_Pays_Lots) <> -1 Then
                PagesPays.CommandText = "SELECT DISTINCT Page FROM Timbres WHERE (Pays = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                    & " AND (Lot IS NULL) AND (Page <> " & GetStringSQL("A définir") & ") ORDER BY Page"
            End If
            If Liste_Lots_Thèmes.Items.IndexOf(Choix_Pays_Lots) <> -1 Then
                PagesPays.CommandText = "SELECT DISTINCT Page FROM Timbres WHERE (Lot = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                    & " AND (Page <> " & GetStringSQL("A définir") & ") ORDER BY Page"
            End If
            If ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                PagesPays.CommandText = "SELECT DISTINCT Page FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Lot = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                    & " AND (Page <> " & GetStringSQL("A définir") & ") ORDER BY Page"
            End If

            ' Years follow the same order of overrides. TEXTE rows and any Annee of 1800 or below
            ' are left out, so the rows with Annee 1000 or 1001 read by the page handler never
            ' appear as years.
            If Liste_Pays.Items.IndexOf(Choix_Pays_Lots) <> -1 Then
                AnnéesPays.CommandText = "SELECT DISTINCT Annee FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Pays = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                    & " AND (Lot IS NULL) AND (Annee > 1800) ORDER BY Annee"
            End If
            If Liste_Lots_Thèmes.Items.IndexOf(Choix_Pays_Lots) <> -1 Then
                AnnéesPays.CommandText = "SELECT DISTINCT Annee FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Lot = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                    & " AND (Annee > 1800) ORDER BY Annee"
            End If
            If ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                AnnéesPays.CommandText = "SELECT DISTINCT Annee FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Lot = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                    & " AND (Annee > 1800) ORDER BY Annee"
            End If

            ' DR_Annees reads the page query, not the years. Each non-null page has its
            ' apostrophes removed and is passed through GetStringPage before being listed.
            Dim DR_Annees As OleDbDataReader = PagesPays.ExecuteReader

            ListBox_PagesAlbum.Items.Clear()
            ListBox_AnnéesAlbum.Items.Clear()
            ' Resetting the remembered indexes to -1 makes the next page or year choice count as
            ' new, since the page and year handlers compare the current index with these.
            Ancien_Index_Année_Album = -1
            Ancien_Index_Classeur_Album = -1
            Ancien_Index_Page_Album = -1

            Dim PageTemp As String

            While DR_Annees.Read

                If IsDBNull(DR_Annees.GetValue(0)) = False Then

                    PageTemp = DR_Annees.GetString(0).ToString.Replace("'", "")
                    ListBox_PagesAlbum.Items.Add(GetStringPage(PageTemp))

                End If

            End While

            DR_Annees.Close()
            ' Count label: 1 gives "1 page", 3 gives "3 pages", and 0 leaves the plain heading
            ' "Pages".
            If ListBox_PagesAlbum.Items.Count = 1 Then
                Label58.Text = ListBox_PagesAlbum.Items.Count.ToString + " page"
            Else
                If ListBox_PagesAlbum.Items.Count > 1 Then
                    Label58.Text = ListBox_PagesAlbum.Items.Count.ToString + " pages"
                Else
                    Label58.Text = "Pages"
                End If
            End If

            ' With no pages, perforations are unchecked and the layout window is closed.
            If ListBox_PagesAlbum.Items.Count = 0 Then
                cbPerforations.CheckState = CheckState.Unchecked
                MiseEnPage.Close()
            End If

            ' Fin Page

            Dim DR_Pages As OleDbDataReader = AnnéesPays.ExecuteReader

            While DR_Pages.Read

                If IsDBNull(DR_Pages.GetValue(0)) = False Then
                    ListBox_AnnéesAlbum.Items.Add(DR_Pages.GetValue(0))
                End If

            End While

            DR_Pages.Close()

            If ListBox_AnnéesAlbum.Items.Count = 1 Then
                Label62.Text = ListBox_AnnéesAlbum.Items.Count.ToString + " année"
            Else
                If ListBox_AnnéesAlbum.Items.Count > 1 Then
                    Label62.Text = ListBox_AnnéesAlbum.Items.Count.ToString + " années"
                Else
                    Label62.Text = "Années"
                End If
            End If

            ' Fin Année

            Dim url As Object = "about:blank"
            ' The three browsers go to about:blank so no page, photo or stamp from the previous
            ' choice remains displayed.
            WebBrowser_Pages.Navigate(New Uri(url))
            WebBrowser_Photos.Navigate(New Uri(url))
            WebBrowser_Timbre.Navigate(New Uri(url))

            Label_Page.Text = ""
            Label_Page_Multiple.Text = ""

            If Feuilleté = False Then
                Bouton_ImpPage.Enabled = True
            End If

            ' Booleans become -1 or 0 here, and 1 And -1 is 1, so the result is True only when
            ' every condition holds. The conditions are: the first album tab is open, perforations
            ' are unchecked, no "-PRÉFACE-" page exists yet, and the item does not contain
            ' "OLISTE", which excludes MANCOLISTE and DISPOLISTE.
            Bouton_Préface.Enabled = 1 And TabControl_Albums.SelectedIndex = 0 And cbPerforations.Checked = False And ListBox_PagesAlbum.Items.IndexOf("-PRÉFACE-") = -1 And InStr(ListBox_PaysAlbum.SelectedItem, "OLISTE") = 0

            Bouton_Texte.Enabled = False

            ' The layout window stays hidden until a single page is chosen.
            MiseEnPage.Opacity = 0

            TextBox_NbPages.Text = ListBox_PagesAlbum.Items.Count

        End If

    End Sub

    ''' <summary>
    ''' Loads one page: its text rows go into Textes and Liste_Textes, and its stamps into
    ''' Clef_Timbre and Liste_Timbres_Page. It then proposes the next text number, sets the buttons
    ''' and builds a title such as "Name - Page 12 - 3 timbres".
    ''' </summary>
    Public Sub ListBox_PagesAlbum_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_PagesAlbum.SelectedIndexChanged

        ' While SelMultiplePages is set, selection changes are ignored entirely, so a multi-page
        ' selection can be built without loading each page.
        If SelMultiplePages Then
            Exit Sub
        End If

        If Start = 0 Then
            Cursor = Cursors.Default
        Else

            If IsNothing(ListBox_PaysAlbum.SelectedItem) Then
                Exit Sub
            End If

            If ListBox_PagesAlbum.SelectedIndex = -1 Then
                Exit Sub
            End If

            If ListBox_PagesAlbum.Items.Count = 0 Then
                Bouton_Texte.Enabled = False
                MiseEnPage.Close()
                Label_Page.Text = ""
                Label_Page_Multiple.Text = ""
            Else

                'Affichage HTML
                If TabControl_Albums.SelectedIndex = 0 Or AlbumsModif = True Then
                    AfficheHTML()
                    Ancien_Index_Page_Album = ListBox_PagesAlbum.SelectedIndex
                End If

                If Feuilleté = False Then
                    Bouton_ImpPage.Enabled = True
                    Bouton_Texte.Enabled = True
                End If

                Bouton_Feuilleter.Enabled = True

                ' The preface button follows the same rule as in the country handler, here also
                ' requiring that Feuilleté is off.
                If ListBox_PaysAlbum.Items.Count <> 0 And ListBox_PagesAlbum.Items.IndexOf("-PRÉFACE-") = -1 Then
                    Bouton_Préface.Enabled = 1 And cbPerforations.Checked = False And Not (Feuilleté) And (InStr(ListBox_PaysAlbum.SelectedItem, "OLISTE") = 0)
                Else
                    Bouton_Préface.Enabled = False
                End If

                If cbPerforations.Checked Then
                    Bouton_Texte.Enabled = False
                    MiseEnPage.Opacity = 0
                Else
                    ' Adding text needs exactly one selected page. With several selected,
                    ' Bouton_Texte stays off and, through the next test, the layout window stays
                    ' hidden.
                    Bouton_Texte.Enabled = 1 And ListBox_PagesAlbum.SelectedItems.Count = 1 And cbPerforations.Checked = False And Not (Feuilleté)
                End If

                If Bouton_Feuilleter.Text = "Feuilleter" And ListBox_PagesAlbum.SelectedItems.Count = 1 And Bouton_Texte.Enabled = True Then
                    MiseEnPage.Opacity = 100
                Else
                    MiseEnPage.Opacity = 0
                End If

                Dim Timbres_Pages As OleDbCommand = BddTimbres.CreateCommand
                ' Text rows are picked by Annee: 1000 on a country page, 1001 on a lot or list
                ' page. As in the country handler, later matches overwrite the command.
                If Liste_Pays.Items.IndexOf(ListBox_PaysAlbum.SelectedItem) <> -1 Then Timbres_Pages.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Pays = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                & " AND (Annee = 1000)" _
                & " AND (Lot IS NULL)" _
                & " AND (Page=" & GetStringSQL(Trim(ListBox_PagesAlbum.Text)) & ")" _
                & " ORDER BY Numero"
                If Liste_Lots_Thèmes.Items.IndexOf(ListBox_PaysAlbum.SelectedItem) <> -1 Then Timbres_Pages.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Lot = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                & " AND (Annee = 1001)" _
                & " AND (Page=" & GetStringSQL(Trim(ListBox_PagesAlbum.Text)) & ")" _
                & " ORDER BY Numero"
                If ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then Timbres_Pages.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Lot = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                & " AND (Annee = 1001)" _
                & " AND (Page=" & GetStringSQL(Trim(ListBox_PagesAlbum.SelectedItem)) & ")" _
                & " ORDER BY Numero"
                Dim DR_Timbres_Textes As OleDbDataReader = Timbres_Pages.ExecuteReader
                ' Ind starts at 0 on each call and is raised before use, so Textes rows start at
                ' 1. For three text rows Ind ends at 3 and row 0 is not written. Columns are Clef,
                ' Numero, Numero2, ValeurCouleur and Observation.
                Dim Ind As Integer
                MiseEnPage.Liste_Textes.Items.Clear()
                MiseEnPage.Bouton_CopieTexte.Enabled = False
                While DR_Timbres_Textes.Read

                    Ind += 1

                    MiseEnPage.Liste_Textes.Items.Add(DR_Timbres_Textes.GetString(1))

                    Textes(Ind, 0) = DR_Timbres_Textes.GetValue(0)
                    Textes(Ind, 1) = DR_Timbres_Textes.GetString(1)
                    Textes(Ind, 2) = DR_Timbres_Textes.GetValue(2).ToString
                    Textes(Ind, 3) = DR_Timbres_Textes.GetValue(3).ToString
                    ' Spaces become &nbsp so the HTML page keeps the spacing.
                    Textes(Ind, 4) = DR_Timbres_Textes.GetValue(4).ToString.Replace(" ", "&nbsp")

                End While
                DR_Timbres_Textes.Close()


                ' Stamps on the page are the rows with an Annee above 1800 and both Numero2 and
                ' Numero3 filled.
                Dim Timbres_Titres As OleDbCommand = BddTimbres.CreateCommand
                If Liste_Pays.Items.IndexOf(ListBox_PaysAlbum.SelectedItem) <> -1 Then Timbres_Titres.CommandText = "SELECT Numero, Clef, Utilisateur2, Numero2, Numero3 FROM Timbres WHERE (Pays = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                    & " AND (Annee > 1800)" _
                    & " AND (Lot IS NULL)" _
                    & " AND (Numero2 IS NOT NULL) AND (Numero3 IS NOT NULL)" _
                    & " AND (Page=" & GetStringSQL(Trim(ListBox_PagesAlbum.SelectedItem)) & ")" _
                    & " ORDER BY Numero"
                If Liste_Lots_Thèmes.Items.IndexOf(ListBox_PaysAlbum.SelectedItem) <> -1 Then Timbres_Titres.CommandText = "SELECT Numero, Clef, Utilisateur2, Numero2, Numero3 FROM Timbres WHERE (Lot = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                & " AND (Annee > 1800)" _
                & " AND (Numero2 IS NOT NULL) AND (Numero3 IS NOT NULL)" _
                & " AND (Page=" & GetStringSQL(Trim(ListBox_PagesAlbum.SelectedItem)) & ")" _
                & " ORDER BY Numero"
                If ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then Timbres_Titres.CommandText = "SELECT Numero, Clef, Utilisateur2, Numero2, Numero3 FROM Timbres WHERE (Lot = " & GetStringSQL(ListBox_PaysAlbum.SelectedItem) & ")" _
                & " AND (Annee > 1800)" _
                & " AND (Numero2 IS NOT NULL) AND (Numero3 IS NOT NULL)" _
                & " AND (Page=" & GetStringSQL(Trim(ListBox_PagesAlbum.SelectedItem)) & ")" _
                & " ORDER BY Numero"

                Dim DR_Timbres_Titres As OleDbDataReader = Timbres_Titres.ExecuteReader
                MiseEnPage.Liste_Timbres_Page.Items.Clear()

                'Tableau clef timbres page

                Dim i As Object = 1
                Dim Val_Montage As Object = ""

                While DR_Timbres_Titres.Read

                    If i = 1 Then Val_Montage = DR_Timbres_Titres.GetValue(2)

                    MiseEnPage.Liste_Timbres_Page.Items.Add(DR_Timbres_Titres.GetString(0))

                    Clef_Timbre(i, 0) = DR_Timbres_Titres.GetValue(1)
                    Clef_Timbre(i, 1) = DR_Timbres_Titres.GetValue(3)
                    Clef_Timbre(i, 2) = DR_Timbres_Titres.GetValue(4)
                    i += 1
                    ' i is held at 100. With 100 or more stamps, every row from the 100th on is
                    ' written into row 100 and the title shows 99 timbres. For 3 stamps, i ends at
                    ' 4 and the title shows 3.
                    If i > 100 Then
                        i = 100
                    End If

                End While

                DR_Timbres_Titres.Close()

                ' Selection textes

                If MiseEnPage.Liste_Textes.Items.Count <> 0 Then
                    ' The last listed text, in Numero order, gives its last two characters plus
                    ' one: "TEXTE-07" proposes "TEXTE-08" and "TEXTE-99" proposes "TEXTE-100".
                    ' CInt throws if those two characters are not digits.
                    MiseEnPage.TextBox_Prochain.Text = "TEXTE-" & Format(CInt(Microsoft.VisualBasic.Right(MiseEnPage.Liste_Textes.Items(MiseEnPage.Liste_Textes.Items.Count - 1), 2)) + 1, "00")
                Else
                    MiseEnPage.TextBox_Prochain.Text = "TEXTE-01"
                End If


                MiseEnPage.TextBox_XYTexte.Text = ""
                MiseEnPage.TextBox_Texte.Text = ""
                ' The first text is selected when there is one, otherwise the first stamp.
                If MiseEnPage.Liste_Textes.Items.Count > 0 Then
                    MiseEnPage.Liste_Textes.SelectedIndex = 0
                Else
                    If MiseEnPage.Liste_Timbres_Page.Items.Count > 0 Then
                        MiseEnPage.Liste_Timbres_Page.SelectedIndex = 0
                    End If
                End If

                DeplacerWeb = False

                ' When the page was not drawn above (another tab open without AlbumsModif), it is
                ' drawn here unless Feuilleté is on. This path does not update
                ' Ancien_Index_Page_Album.
                If Feuilleté = False Then
                    If Ancien_Index_Page_Album = ListBox_PagesAlbum.SelectedIndex Then
                    Else
                        AfficheHTML()
                    End If
                End If

                ' Title prefix: a null Utilisateur2 on the first stamp gives the country or lot
                ' name, and a non-empty value is used as is, each followed by " - ". With no
                ' stamps, or an empty value, Val_Montage stays empty and the title starts with
                ' "Page".
                If IsDBNull(Val_Montage) Then
                    Val_Montage = ListBox_PaysAlbum.SelectedItem + " - "
                Else
                    If Not Val_Montage = "" Then
                        Val_Montage = Val_Montage + " - "
                    End If
                End If

                If Not ListBox_PagesAlbum.Items.Count = 0 Then
                    ' i - 1 is the stamp count: 0 gives "Aucun timbre", 1 (i = 2) gives the
                    ' singular, and more give the plural.
                    If i - 1 = 0 Then
                        Label_Page.Text = Val_Montage + "Page " + Trim(ListBox_PagesAlbum.SelectedItem) + " Aucun timbre"
                    Else
                        If i = 2 Then
                            Label_Page.Text = Val_Montage + "Page " + Trim(ListBox_PagesAlbum.SelectedItem) + " - " + Trim(i - 1) + " timbre"
                        Else
                            Label_Page.Text = Val_Montage + "Page " + Trim(ListBox_PagesAlbum.SelectedItem) + " - " + Trim(i - 1) + " timbres"
                        End If
                    End If
                Else
                    Label_Page.Text = ""
                    Label_Page_Multiple.Text = ""
                End If

                ' The page tab is brought to the front and focus returns to the page list.
                TabControl_Albums.SelectedIndex = 0

                ListBox_PagesAlbum.Focus()


                ' The selection count is shown against a fixed figure of 25 pages.
                Dim NbPagesImp As Integer = 25

                Label_Page_Multiple.Text = ListBox_PagesAlbum.SelectedItems.Count.ToString & " / " & NbPagesImp & " pages maximum imprimables"

            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows the chosen year as photos on the first two album tabs, or in the stamp view on later
    ''' tabs. Each view keeps its own remembered index.
    ''' </summary>
    Private Sub ListBox_AnnéesAlbum_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_AnnéesAlbum.SelectedIndexChanged

        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        Else

            ' While AlbumsModif2 is set, picking the year already shown does nothing. The photo
            ' branch below sets it; another year is drawn, as Mono raises Click, which clears the
            ' flag, only after this change.
            If AlbumsModif2 And ListBox_AnnéesAlbum.SelectedIndex = Ancien_Index_Année_Album Then Exit Sub

            If ListBox_AnnéesAlbum.Items.Count = 0 Then
                Exit Sub
            End If

            If ListBox_AnnéesAlbum.SelectedIndex = -1 Then
                Exit Sub
            End If

            ' A year view replaces the page view, so the page-level buttons are turned off and the
            ' layout window is hidden.
            Cursor = Cursors.WaitCursor

            Bouton_ImpPage.Enabled = True
            Bouton_Texte.Enabled = False
            MiseEnPage.Opacity = 0
            Bouton_Feuilleter.Enabled = False
            Bouton_Préface.Enabled = False

            ' The year list is disabled while the view is built, so the user cannot pick another
            ' year meanwhile. It is re-enabled and focused afterwards.
            If TabControl_Albums.SelectedIndex <= 1 Then
                ListBox_AnnéesAlbum.Enabled = False
                AfficheHTMLPhotos()
                Ancien_Index_Année_Album = ListBox_AnnéesAlbum.SelectedIndex
                TabControl_Albums.SelectedIndex = 1
                ' After this, picking the same year again exits at the AlbumsModif2 check.
                AlbumsModif2 = True
                Cursor = Cursors.Default
                ListBox_AnnéesAlbum.Enabled = True
                ListBox_AnnéesAlbum.Focus()
                Exit Sub
            End If

            ' Any tab from index 2 on shows the stamp view. Its index goes to
            ' Ancien_Index_Classeur_Album, and this branch leaves AlbumsModif2 unchanged.
            If TabControl_Albums.SelectedIndex >= 2 Then
                ListBox_AnnéesAlbum.Enabled = False
                AfficheHTMLTimbre()
                Ancien_Index_Classeur_Album = ListBox_AnnéesAlbum.SelectedIndex
                TabControl_Albums.SelectedIndex = 2
                Cursor = Cursors.Default
                ListBox_AnnéesAlbum.Enabled = True
                ListBox_AnnéesAlbum.Focus()
                Exit Sub
            End If

        End If

    End Sub


End Class
