' Event handlers of the main form react to display options, the search filter and the collection
' quantity fields by redrawing album pages, hiding grid rows or recomputing a stamp's value. Most
' handlers first test the shared Start field: while it is 0 they only reset the cursor, so changes
' made while the form is being filled trigger no work. Several handlers set a remembered index
' (Ancien_Index_*) to -1, which matches no list item, before they call another handler directly
' with Nothing arguments. The search filter reads the mint and used counts from columns 11 and 12
' of DataGrid_Listes. The valuation routine moves the purchase price between TextBox_Valeur and
' TextBox_Valeur_Sauve.
Imports System.Media
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.SqlClient

Partial Public Class Collector
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Redraws only the album view of the selected tab. On tabs 1 and 2 it then compares the
    ''' checkbox with whether the browser's HTML contains "gray". When they disagree, it resets the
    ''' remembered album index to -1, so that index no longer matches any selected year or binder.
    ''' </summary>
    Private Sub cbEnNoirEtBlanc_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbEnNoirEtBlanc.CheckedChanged

        If Start = 0 Then
            Cursor = Cursors.Default
        Else
            Cursor = Cursors.WaitCursor
            DeplacerWeb = False
            If TabControl_Albums.SelectedIndex = 0 Then
                AfficheHTML()
            End If
            If TabControl_Albums.SelectedIndex = 1 Then
                AfficheHTMLPhotos()

                Dim strHTML As String = WebBrowser_Timbre.DocumentText
                ' InStr returns 0 when "gray" is absent, so the page counts as drawn in colour
                ' here even though grayscale was requested.
                If cbEnNoirEtBlanc.Checked And InStr(strHTML, "gray") = 0 Then Ancien_Index_Classeur_Album = -1
                If Not cbEnNoirEtBlanc.Checked And InStr(strHTML, "gray") <> 0 Then Ancien_Index_Classeur_Album = -1

            End If
            If TabControl_Albums.SelectedIndex = 2 Then
                AfficheHTMLTimbre()

                Dim strHTML As String = WebBrowser_Photos.DocumentText
                If cbEnNoirEtBlanc.Checked And InStr(strHTML, "gray") = 0 Then Ancien_Index_Année_Album = -1
                If Not cbEnNoirEtBlanc.Checked And InStr(strHTML, "gray") <> 0 Then Ancien_Index_Année_Album = -1

            End If
            Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Moves the perforation overlay left by a fixed step of 0.26 and redraws. Nothing happens
    ''' while perforations are hidden, so the offset cannot drift unseen. One Plus click and two
    ''' Minus clicks leave a net offset of -0.26.
    ''' </summary>
    Private Sub Picture_Moins_Click(sender As System.Object, e As System.EventArgs) Handles Picture_Moins.Click

        If cbPerforations.Checked Then
            OffsetXPerfo -= 0.26
            AfficheHTML()
        End If

    End Sub

    ''' <summary>
    ''' Mirror of Picture_Moins_Click: adds 0.26 to the horizontal perforation offset and redraws,
    ''' but only while perforations are shown.
    ''' </summary>
    Private Sub Picture_Plus_Click(sender As System.Object, e As System.EventArgs) Handles Picture_Plus.Click

        If cbPerforations.Checked Then
            OffsetXPerfo += 0.26
            AfficheHTML()
        End If

    End Sub

    ''' <summary>
    ''' MouseLeave also fires when the pointer moves onto a child control inside the panel. The
    ''' panel is hidden only when the pointer's screen position is really outside its client area.
    ''' </summary>
    Private Sub Panel_Options_MouseLeave(sender As Object, e As System.EventArgs) Handles Panel_Options.MouseLeave

        If Not Panel_Options.RectangleToScreen(Panel_Options.ClientRectangle).Contains(Windows.Forms.Cursor.Position) Then
            Panel_Options.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Re-runs the current search with the new exact-text setting. The remembered search index is
    ''' set to -1 first, so it cannot equal the selected index. The result summary is rebuilt
    ''' afterwards.
    ''' </summary>
    Private Sub CheckBox_Texte_Exact_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_Texte_Exact.CheckedChanged

        If Start = 0 Then
            Cursor = Cursors.Default
        Else
            Ancien_Index_Recherche = -1
            ListBox_Recherches_SelectedIndexChanged(Nothing, Nothing)
            Mise_A_Jour_Texte_Resultat_Recherche()
        End If

    End Sub


    ''' <summary>
    ''' Puts the current row back to a regular 8-point font in the grid's font family when the user
    ''' leaves a cell.
    ''' </summary>
    Private Sub DataGridView_BddImages_CellLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView_BddImages.CellLeave

        With DataGridView_BddImages.CurrentRow.DefaultCellStyle
            .Font = New Font(DataGridView_BddImages.Font.FontFamily, 8, FontStyle.Regular)
        End With
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' When the control that handed focus over is TextBox_Largeur, focus skips this button and goes
    ''' straight on to TextBox_Hauteur. A Nothing caller is ignored.
    ''' </summary>
    Private Sub bSelectImage_Enter(sender As System.Object, e As System.EventArgs) Handles bSelectImage.Enter

        If IsNothing(Appelant) Then Exit Sub

        If Appelant.Name = "TextBox_Largeur" Then
            TextBox_Hauteur.Focus()
            TextBox_Hauteur.Select()
        End If

    End Sub

    ''' <summary>
    ''' Stretches the image to exactly the requested size with bicubic interpolation and does not
    ''' keep the aspect ratio. A 400x300 image asked at 100x100 comes out squashed horizontally. The
    ''' Graphics object is disposed by Using; the returned Bitmap belongs to the caller.
    ''' </summary>
    Private Function ResizeImage(ByVal image As Image, ByVal size As Size) As Image

        Dim Width = size.Width
        Dim Height = size.Height

        Dim newImage = New Bitmap(Width, Height)

        Using g = Graphics.FromImage(newImage)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(image, 0, 0, Width, Height)
        End Using

        Return newImage

    End Function

    ''' <summary>
    ''' Opens the colour dialog on the current brush colour. Only OK replaces Pinceau, and the
    ''' pipette button's background then shows the new colour; Cancel keeps the previous one.
    ''' </summary>
    Private Sub Bouton_Color_Select_Click(sender As System.Object, e As System.EventArgs) Handles Bouton_Color_Select.Click

        Dim Dialog_Couleur As New ColorDialog
        Dialog_Couleur.AllowFullOpen = True
        Dialog_Couleur.Color = Pinceau
        If Dialog_Couleur.ShowDialog = Windows.Forms.DialogResult.OK Then
            Pinceau = Dialog_Couleur.Color
            Bouton_Pipette.BackColor = Pinceau
        End If

    End Sub

    ''' <summary>
    ''' Stores the checkbox state as the "HorsConnexion" value under the registry key held in
    ''' sRegPHILA, so the choice persists between sessions. Going offline empties the image-database
    ''' grid; going back online only restores the label.
    ''' </summary>
    Private Sub CheckBox_Hors_Connexion_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_Hors_Connexion.CheckedChanged

        If Start = 0 Then
            Cursor = Cursors.Default
        Else
            My.Computer.Registry.SetValue(CStr(sRegPHILA), "HorsConnexion", CheckBox_Hors_Connexion.CheckState)
            If CheckBox_Hors_Connexion.CheckState = CheckState.Checked Then
                Label77.ForeColor = Color.OrangeRed
                Label77.Text = "Hors connexion"
                DataGridView_BddImages.Rows.Clear()
                DataGridView_BddImages.Refresh()
            Else
                Label77.ForeColor = Color.FromArgb(80, 80, 80)
                Label77.Text = "Vérifier la mise à jour"
            End If
        End If

    End Sub

    ''' <summary>
    ''' The pages are redrawn once, when the trackbar is released, rather than on every tick of the
    ''' slider.
    ''' </summary>
    Private Sub TrackBar1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp

        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then
            ' On the album tab the grid, watermark and perforation overlays are switched off
            ' before the redraw.
            If cbGrille.Checked Then cbGrille.Checked = False
            If cbPhiligrane.Checked Then cbPhiligrane.Checked = False
            If cbPerforations.Checked Then cbPerforations.Checked = False
            AfficheHTML()
        End If
        If TabControl_Albums.SelectedIndex = 1 Then
            AfficheHTMLPhotos()
        End If
        Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Keeps the photo search checkbox in step with this one, then re-runs the selected search. The
    ''' remembered index is reset to -1 first, as in the exact-text handler.
    ''' </summary>
    Private Sub CheckBox_Rechercher_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_Rechercher.CheckedChanged

        If Start = 0 Then
            Cursor = Cursors.Default
        Else
            CheckBox_Rech_Photos.CheckState = CheckBox_Rechercher.CheckState
            Ancien_Index_Recherche = -1
            ListBox_Recherches_SelectedIndexChanged(Nothing, Nothing)
            Mise_A_Jour_Texte_Resultat_Recherche()
        End If

    End Sub

    ''' <summary>
    ''' Sets AlbumsModif2 from whether the clicked year is the one already displayed on the current
    ''' tab.
    ''' </summary>
    Private Sub ListBox_AnnéesAlbum_Click(sender As System.Object, e As System.EventArgs) Handles ListBox_AnnéesAlbum.Click

        Dim idx = ListBox_AnnéesAlbum.SelectedIndex

        ' From tab 0 or 3, a click with a selection switches to the album tab used last. A
        ' remembered tab of 0 also leads to tab 1, and any other remembered tab leaves the current
        ' tab unchanged.
        If idx <> -1 And (TabControl_Albums.SelectedIndex = 0 Or TabControl_Albums.SelectedIndex = 3) Then
            AlbumsModif2 = True
            If Ancien_Index_TabPageAlbums = 1 Then TabControl_Albums.SelectedIndex = 1
            If Ancien_Index_TabPageAlbums = 2 Then TabControl_Albums.SelectedIndex = 2
            If Ancien_Index_TabPageAlbums = 0 Then TabControl_Albums.SelectedIndex = 1
        End If

        ' Tab 1 compares against the remembered year index and tab 2 against the remembered binder
        ' index. For example, on tab 1 with a remembered index of 3, clicking item 3 gives True
        ' and clicking item 5 gives False. Other tabs keep the value set above.
        If idx = Ancien_Index_Année_Album And TabControl_Albums.SelectedIndex = 1 Then
            AlbumsModif2 = True
        ElseIf idx <> Ancien_Index_Année_Album And TabControl_Albums.SelectedIndex = 1 Then
            AlbumsModif2 = False
        ElseIf idx = Ancien_Index_Classeur_Album And TabControl_Albums.SelectedIndex = 2 Then
            AlbumsModif2 = True
        ElseIf idx <> Ancien_Index_Classeur_Album And TabControl_Albums.SelectedIndex = 2 Then
            AlbumsModif2 = False
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Before the image saved in ImageLocationTemp is put back, this records whether the image
    ''' being left was a "manquant" one. The test ignores case because the path is lowered first.
    ''' </summary>
    Private Sub Bouton_Image2_MouseLeave(sender As Object, e As EventArgs) Handles Bouton_Image2.MouseLeave

        SortieSurManquant = False
        If InStr(PictureBox_Timbre.ImageLocation.ToLower, "manquant") > 0 Then
            SortieSurManquant = True
        End If
        PictureBox_Timbre.ImageLocation = ImageLocationTemp

    End Sub

    ''' <summary>
    ''' Shows or hides every row of DataGrid_Listes according to the chosen filter. Each case visits
    ''' all rows and sets Visible both ways, so a new filter fully replaces the previous one.
    ''' Nothing is done until a search is selected.
    ''' </summary>
    Private Sub ComboBox_Filtrer_Recherche_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox_Filtrer_Recherche.SelectedIndexChanged

        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        If ListBox_Recherches.SelectedIndex = -1 Then Exit Sub

        Dim index As Integer = ComboBox_Filtrer_Recherche.SelectedIndex
        Dim Neuf, Obliteree As Integer
        ' The row count is read once here and is used only by the "show all" case.
        Dim nb As Integer = DataGrid_Listes.Rows.Count
        Dim nbcol As Integer = DataGrid_Listes.Columns.Count

        Cursor = Cursors.WaitCursor

        Select Case index

            ' Shows every row again, but only when the number of visible cells shows that some
            ' rows are hidden.
            Case 0 'Faites votre choix

                If nb = 0 Then
                    Cursor = Cursors.Default
                    Exit Sub
                End If
                Dim nbCellVisible As Integer = DataGrid_Listes.GetCellCount(DataGridViewElementStates.Visible)

                'La ligne suivante a été modifiée le 23/11/2015 pour montrer que toutes les cellules sont présentes
                If CInt(nbCellVisible / (nbcol - 7 - CInt(DataGrid_Listes.Columns.Item(4).Visible) - CInt(DataGrid_Listes.Columns.Item(18).Visible))) <> nb Then

                    For index = 0 To nb - 1
                        DataGrid_Listes.Rows(index).Visible = True
                    Next

                End If

            Case 1 'Que neuf

                ' Column 11 holds the mint count and column 12 the used count, converted
                ' implicitly to Integer. This case keeps only rows whose two counts add up to 0 or
                ' less.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If Neuf + Obliteree > 0 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 2 'Que obliteré

                ' Hides a row only when both counts are above 0; a row with 2 mint and 0 used
                ' stays visible.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If Neuf > 0 And Obliteree > 0 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 3 'Que neuf sans charnière

                ' Keeps only rows whose mint count is 0 or less, whatever their used count.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    If Neuf > 0 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 4 'Que obliteré avec charnière

                ' Keeps only rows whose used count is 0 or less.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If Obliteree > 0 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 5 'Que Neuf et Oblitéré

                ' Keeps only rows where both counts are nonzero. A row with 1 mint and 0 used is
                ' hidden.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If Neuf = 0 Or Obliteree = 0 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 6 'Que manquant

                ' Keeps rows where at least one count is nonzero, and hides those with both at 0.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If Neuf = 0 And Obliteree = 0 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 7 'Que manquant neuf

                ' Keeps rows with a nonzero mint count.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    If Neuf = 0 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 8 'Que manquant oblitéré

                ' Keeps rows with a nonzero used count.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If Obliteree = 0 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 9 'Que doublon

                ' Keeps only rows where both counts exceed 1. A row with 3 mint and 1 used is
                ' hidden.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If (Neuf <= 1 Or Obliteree <= 1) Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 10 'Que doublon neuf et oblitéré

                ' Keeps rows where at least one count exceeds 1. A row with 3 mint and 1 used is
                ' shown.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If (Neuf <= 1 And Obliteree <= 1) Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 11 'Que doublon neuf

                ' Keeps rows whose mint count exceeds 1.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Neuf = DataGrid_Listes.Item(11, indexl).Value
                    If Not Neuf > 1 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

            Case 12 'Que doublon oblitéré

                ' Keeps rows whose used count exceeds 1.
                For indexl = 0 To DataGrid_Listes.RowCount - 1
                    Obliteree = DataGrid_Listes.Item(12, indexl).Value
                    If Not Obliteree > 1 Then
                        DataGrid_Listes.Rows(indexl).Visible = False
                    Else
                        DataGrid_Listes.Rows(indexl).Visible = True
                    End If
                Next

        End Select

        ' The result text is refreshed only when a filter entry was actually chosen; index -1
        ' matched no case above.
        If ComboBox_Filtrer_Recherche.SelectedIndex <> -1 Then Mise_A_Jour_Texte_Resultat_Recherche()

        Cursor = Cursors.Default

    End Sub

    Private Sub ListBox_Recherches_Click(sender As System.Object, e As System.EventArgs) Handles ListBox_Recherches.Click

        ' A repeated click on entry 15 is ignored.
        If Ancien_Index_Recherche = 15 And ListBox_Recherches.SelectedIndex = 15 Then Exit Sub

        'On vérifie si un pays est sélectionné
        If ListBox_Pays_Lots.SelectedIndex = -1 Then
            ' Without a selected country, the first one is selected when the list is not empty,
            ' and this click goes no further.
            If ListBox_Pays_Lots.Items.Count > 0 Then
                ListBox_Pays_Lots.SelectedIndex = 0
            End If
        Else
            ' Entries 17 to 30 are the searches that take typed text. They enable the text box,
            ' the filter and the search button, and set Clic_Recherche.
            If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then
                Cursor = Cursors.Default
                ComboBox_Texte_Saisi.Enabled = True
                ComboBox_Filtrer_Recherche.Enabled = True
                Bouton_Rechercher.Enabled = True
                ComboBox_Texte_Saisi.BackColor = Color.LemonChiffon
                ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                Clic_Recherche = True
            Else
                ComboBox_Texte_Saisi.BackColor = Color.WhiteSmoke
                ComboBox_Texte_Saisi.Enabled = False
                ' The filter stays usable for entries 9 and 10 when the grid has rows. For other
                ' entries it is disabled only on an empty grid and otherwise keeps its previous
                ' state.
                If (ListBox_Recherches.SelectedIndex = 9 Or ListBox_Recherches.SelectedIndex = 10) And DataGrid_Listes.Rows.Count <> 0 Then
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                    ComboBox_Filtrer_Recherche.Enabled = True
                Else
                    If DataGrid_Listes.Rows.Count = 0 Then
                        ComboBox_Filtrer_Recherche.BackColor = Color.WhiteSmoke
                        ComboBox_Filtrer_Recherche.Enabled = False
                    End If
                End If
                Bouton_Rechercher.Enabled = False

                ' Defaults the year list to its second item when nothing is selected there.
                If ListBox_Années.SelectedIndex = -1 Then ListBox_Années.SelectedIndex = 1

            End If
        End If

    End Sub

    ''' <summary>
    ''' Shared by three "next" buttons. It stops at the last item, and an empty list also exits
    ''' because -1 &gt;= -1. With no selection but items present, it moves to item 0.
    ''' </summary>
    Private Sub Bouton_Suivant_Click(sender As System.Object, e As System.EventArgs) Handles Bouton_Suivant.Click, Bouton_Suivant1.Click, Bouton_Suivant2.Click

        If Liste_Timbres.SelectedIndex >= Liste_Timbres.Items.Count - 1 Then Exit Sub

        Dim idx As Integer = Liste_Timbres.SelectedIndex
        Bouton_PrecVuiv1 = True
        ' The selection is cleared before the next index is set, so only one item ends up
        ' selected. The change handler is then called directly, with Bouton_PrecVuiv1 already set.
        Liste_Timbres.ClearSelected()
        Liste_Timbres.SelectedIndex = idx + 1
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' The home tab cannot be shown while the list grid is disabled; tab 2 is selected instead.
    ''' </summary>
    Private Sub TabPageAccueil_Enter(sender As System.Object, e As System.EventArgs) Handles TabPageAccueil.Enter

        If DataGrid_Listes.Enabled = False Then
            Onglets.SelectedIndex = 2
        End If

    End Sub

    ''' <summary>
    ''' Raises the flag whenever a cell editor appears. It is not cleared here.
    ''' </summary>
    Private Sub DataGrid_Activités_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DataGrid_Activités.EditingControlShowing

        ModeEditionGrid = True

    End Sub


    Private Sub ComboBox_Numero3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox_Numero3.SelectedIndexChanged

        ' The text is expected as width "x" height; spaces and case are ignored. An empty text
        ' (a size refused by ComboBox_Numero3_Leave) leaves the pocket as it is.
        If ComboBox_Numero3.Text = "" Then Exit Sub
        ' Lower-casing lets "X" work as the separator, and the spaces are removed before
        ' splitting. "40 x 30" becomes "40x30", so l = 40 and h = 30.
        Dim dims = Split(Trim(ComboBox_Numero3.Text.ToLower.Replace(" ", "")), "x")
        Dim l = CInt(dims(0))
        Dim h = CInt(dims(1))

        ' Sizes of 3 or less in either direction are refused: the proposed dimensions are put back
        ' and passed through the Leave handler.
        If l > 3 And h > 3 Then
            ' The longer side is scaled to 324 pixels and the pocket is centred on x = 303 or y =
            ' 212. For 30x40 the width is CInt(243) and x = CInt(181.5) = 182. For 40x30 the
            ' height is 243 and y = CInt(90.5) = 90, because CInt rounds halves to even.
            If l / h <= 1 Then
                Panel_Pochette.Size = New Drawing.Size(CInt(324 * (l / h)), 324)
                Panel_Pochette.Location = New Point(CInt(303 - 324 * (l / h) / 2), 50)
            Else
                Panel_Pochette.Size = New Drawing.Size(324, CInt(324 * (h / l)))
                Panel_Pochette.Location = New Point(140, CInt(212 - 324 * (h / l) / 2))
            End If
        Else
            ComboBox_Numero3.Text = TextBox_DimensionsProposées.Text
            ComboBox_Numero3_Leave(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Both special lot names lock the lot, country, year and number fields, greying the two text
    ''' boxes. Any other text unlocks them and gives the text boxes the input colour.
    ''' </summary>
    Private Sub ComboBox_Lots_TextChanged(sender As System.Object, e As System.EventArgs)
        If ComboBox_Lots.Text = "MANCOLISTE" Then
            ComboBox_Lots.Enabled = False
            ComboBox_Pays.Enabled = False
            TextBox_Année.Enabled = False
            TextBox_Numero_Timbre.Enabled = False
            TextBox_Année.BackColor = Color.WhiteSmoke
            TextBox_Numero_Timbre.BackColor = Color.WhiteSmoke
        ElseIf ComboBox_Lots.Text = "DISPOLISTE" Then
            ComboBox_Lots.Enabled = False
            ComboBox_Pays.Enabled = False
            TextBox_Année.Enabled = False
            TextBox_Numero_Timbre.Enabled = False
            TextBox_Année.BackColor = Color.WhiteSmoke
            TextBox_Numero_Timbre.BackColor = Color.WhiteSmoke
        Else
            ComboBox_Lots.Enabled = True
            ComboBox_Pays.Enabled = True
            TextBox_Année.Enabled = True
            TextBox_Numero_Timbre.Enabled = True
            TextBox_Année.BackColor = Color.LemonChiffon
            TextBox_Numero_Timbre.BackColor = Color.LemonChiffon
        End If
    End Sub

    ''' <summary>
    ''' Routes every quantity, rate and rate-checkbox change to one calculation. The wish-list or
    ''' spare-list calculation runs only when that list has a selection and still shows its own
    ''' colour. Otherwise, including for an unknown list letter, the collection calculation runs.
    ''' </summary>
    Private Sub Gestion_Collection_Manco_Dispo(sender As System.Object, e As System.EventArgs) Handles ComboBox_TauxOblitDispo.SelectedIndexChanged, ComboBox_TauxNeufDispo.SelectedIndexChanged, ComboBox_NbOblitere.SelectedIndexChanged, ComboBox_NbNeuf.SelectedIndexChanged, ComboBox_NbOblitere2.SelectedIndexChanged, ComboBox_NbNeuf2.SelectedIndexChanged, ComboBox_NbOblitere1.SelectedIndexChanged, ComboBox_NbNeuf1.SelectedIndexChanged, ComboBox_NbOblitere.Leave, ComboBox_NbNeuf.Leave, ComboBox_NbOblitere1.Leave, ComboBox_NbNeuf1.Leave, ComboBox_NbOblitere2.Leave, ComboBox_NbNeuf2.Leave, CheckBox_TauxManco.CheckedChanged, CheckBox_TauxCollec.CheckedChanged, CheckBox_TauxDispo.CheckedChanged, ComboBox_TauxOblitCollec.SelectedIndexChanged, ComboBox_TauxNeufCollec.SelectedIndexChanged, ComboBox_TauxOblitManco.SelectedIndexChanged, ComboBox_TauxNeufManco.SelectedIndexChanged

        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        Select Case Liste_Sélectionnée
            Case "M"
                If ListBox_Mancoliste.SelectedItems.Count <> 0 And ListBox_Mancoliste.BackColor = Color_Mancoliste Then
                    Calcul_Gestion_Mancoliste()
                Else
                    Calcul_Gestion_Collection()
                End If
            Case "D"
                If ListBox_Dispoliste.SelectedItems.Count <> 0 And ListBox_Dispoliste.BackColor = Color_Dispoliste Then
                    Calcul_Gestion_Dispoliste()
                Else
                    Calcul_Gestion_Collection()
                End If
            Case Else
                Calcul_Gestion_Collection()
        End Select

    End Sub

    ''' <summary>
    ''' Computes either the purchase price with its percentage of the catalogue value, or, when the
    ''' rate box is checked, a value estimated from that catalogue value. The mint count is q_total
    ''' - q_loblitere.
    ''' </summary>
    Private Sub Calcul_Gestion_Collection()

        ' Minus signs and ampersands are stripped, and empty counts become "0", so Val always
        ' receives a number. Val also ignores anything after the leading digits.
        ComboBox_NbNeuf.Text = ComboBox_NbNeuf.Text.Replace("-", "").Replace("&", "")
        ComboBox_NbOblitere.Text = ComboBox_NbOblitere.Text.Replace("-", "").Replace("&", "")

        If ComboBox_NbNeuf.Text = "" Then ComboBox_NbNeuf.Text = "0"
        If ComboBox_NbOblitere.Text = "" Then ComboBox_NbOblitere.Text = "0"

        Dim q_total = Val(ComboBox_NbNeuf.Text) + Val(ComboBox_NbOblitere.Text)
        Dim q_loblitere = Val(ComboBox_NbOblitere.Text)
        Dim m_neuf As Double = 0.0
        Dim m_oblitere As Double = 0.0
        ' Rates are read as text such as "à 30", which gives 0.30 once "à " is removed and the
        ' value is divided by 100.
        Dim p_neuf = (Val(ComboBox_TauxNeufCollec.Text.Replace("à ", ""))) / 100
        Dim p_oblitere = (Val(ComboBox_TauxOblitCollec.Text.Replace("à ", ""))) / 100

        If TextBox_CoteNeuf.Text <> "" Then m_neuf = CDbl(GetEuro(TextBox_CoteNeuf.Text))
        If TextBox_CoteOblitere.Text <> "" Then m_oblitere = CDbl(GetEuro(TextBox_CoteOblitere.Text))

        ' More than one stamp uses plural labels. One stamp or none uses the singular ones, and
        ' with none and no rate the percentage is hidden and the value is left unchanged.
        If q_total > 1 Then

            If Not CheckBox_TauxCollec.Checked Then 'Cas où la case "Taux" est décochée
                Label_Pourcent_Collection.Visible = True
                Label_Qté_Collection.Text = "Prix d'achat des " & q_total & " timbres"
                TextBox_Valeur.BackColor = Color.AliceBlue
                ' The displayed price is restored from TextBox_Valeur_Sauve, which the
                ' checked-rate branch fills before it overwrites TextBox_Valeur.
                TextBox_Valeur.Text = FormatCurrency(GetEuro(TextBox_Valeur_Sauve.Text), 2, , TriState.True, TriState.True)
                If CDbl(TextBox_Valeur.Text) = 0 Then
                    Label_Pourcent_Collection.Visible = False
                    TextBox_Valeur.Text = "à définir."
                End If
                Dim val_paye = CDbl(GetEuro(TextBox_Valeur.Text))
                ' The percentage is the price divided by the catalogue value of the stamps held,
                ' truncated by Int. For example, 2 mint at 1.50 and 1 used at 0.80 give a
                ' catalogue value of 3.80, and a price of 3 gives 78.9, shown as 78 %. A zero
                ' catalogue value gives Infinity or NaN in Double arithmetic, which the next test
                ' keeps off the label.
                Dim pourcent As Double = (100 * val_paye) / (m_neuf * (q_total - q_loblitere) + m_oblitere * q_loblitere)
                If m_neuf + m_oblitere = 0 Then Label_Pourcent_Collection.Visible = False
                If Not m_neuf * (q_total - q_loblitere) + m_oblitere * q_loblitere = 0 Then
                    Label_Pourcent_Collection.Text = "(" & Int(pourcent) & " % de la cote)"
                End If

            Else 'Cas où la case "Taux" est cochée
                ' The purchase price is saved before the field is overwritten with the estimate,
                ' so unchecking the rate brings it back.
                TextBox_Valeur_Sauve.Text = GetEuro(TextBox_Valeur.Text)
                Label_Qté_Collection.Text = "les " & q_total & " timbres sont évalués à"
                TextBox_Valeur.BackColor = Color.FromArgb(255, 249, 227)
                ' With rates of "à 30" for mint and "à 50" for used, the example above gives 2 x
                ' 1.50 x 0.30 + 1 x 0.80 x 0.50 = 1.30.
                TextBox_Valeur.Text = FormatCurrency(m_neuf * (q_total - q_loblitere) * p_neuf + m_oblitere * q_loblitere * p_oblitere, 2, , TriState.True, TriState.True)
                Label_Pourcent_Collection.Visible = False
            End If

        Else
            If Not CheckBox_TauxCollec.Checked Then  'Cas où la case "Taux" est décochée
                Label_Pourcent_Collection.Visible = True
                Label_Qté_Collection.Text = "Prix d'achat du timbre"
                TextBox_Valeur.BackColor = Color.AliceBlue
                If q_total <> 0 Then
                    TextBox_Valeur.Text = FormatCurrency(GetEuro(TextBox_Valeur_Sauve.Text), 2, , TriState.True, TriState.True)
                    Dim val_paye = CDbl(GetEuro(TextBox_Valeur.Text))
                    Dim pourcent As Double = (100 * val_paye) / (m_neuf * (q_total - q_loblitere) + m_oblitere * q_loblitere)
                    If m_neuf + m_oblitere = 0 Then Label_Pourcent_Collection.Visible = False
                    If Not m_neuf * (q_total - q_loblitere) + m_oblitere * q_loblitere = 0 Then
                        Label_Pourcent_Collection.Text = "(" & Int(pourcent) & " % de la cote)"
                    End If
                    ' Here the zero-price test comes after the percentage, so a price of 0 still
                    ' shows "à définir." and hides the label.
                    If CDbl(TextBox_Valeur.Text) = 0 Then
                        Label_Pourcent_Collection.Visible = False
                        TextBox_Valeur.Text = "à définir."
                    End If
                Else
                    Label_Pourcent_Collection.Visible = False
                End If
            Else     'Cas où la case "Taux" est cochée
                ' Same saving as in the plural case, so switching the rate box off and on keeps
                ' the purchase price.
                TextBox_Valeur_Sauve.Text = GetEuro(TextBox_Valeur.Text)
                Label_Qté_Collection.Text = "le timbre est évalué à"
                TextBox_Valeur.BackColor = Color.FromArgb(255, 249, 227)
                TextBox_Valeur.Text = FormatCurrency(m_neuf * (q_total - q_loblitere) * p_neuf + m_oblitere * q_loblitere * p_oblitere, 2, , TriState.True, TriState.True)
                Label_Pourcent_Collection.Visible = False
            End If
        End If

        AModifier = False

    End Sub

End Class
