' Enter and Leave handlers for the form's tabs reload each tab's lists from the Timbres table
' through the shared BddTimbres connection when the user arrives on that tab. The Recherches,
' Albums, Partager, Import and Budget handlers all send the user back to tab 0 when Durée is
' negative. All but Recherches send the user to tab 2 while DataGrid_Listes is disabled. Change
' detection uses shared flags: GridMofif records that a checked country or lot is missing from the
' search list, and AlbumsModif must be True before the Albums handler rebuilds. Recherches_Entrée
' and Budget_Chargé are set on Enter and cleared on Leave, so repeated Enter events during one
' visit do no work.
Imports System.Data.OleDb
Imports System.Security.Cryptography

Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Imports System.Math

Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Zip.Compression.Streams

Imports System.IO.Ports

Imports VB = Microsoft.VisualBasic

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "DECLARATIONS"

#End Region
#Region "ONGLET RECHERCHES"
    ' Vrai de l'entrée dans l'onglet Recherches jusqu'à sa sortie : sous Mono, Enter revient à chaque
    ' changement de focus dans l'onglet (fin de saisie d'une cellule comprise), et la recherche n'y
    ' est pas refaite au milieu d'un clic dans la grille.
    Private Recherches_Entrée As Boolean

    Private Sub TabPageRecherches_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageRecherches.Leave
        Recherches_Entrée = False
    End Sub

    Private Sub TabPageRecherches_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageRecherches.Enter


        Dim k As Integer
        Dim Pays
        Dim Index As Integer
        Dim Curseur_Présent As Boolean
        Dim Curs_row As Integer

        '========SI AUCUN PAYS OU LOT N'EST COCHÉ=============================================================================
        Me.Cursor = Cursors.Default
        ' With nothing checked, the tab selection is moved away and back, once per entry: under
        ' Mono the move back raises this Enter again, inside this one.
        Static Retour_Onglet As Boolean
        ' Uses And, so all three tests are always evaluated. The static flag is what stops the
        ' nested Enter, raised by selecting tab 2 again, from switching tabs a second time.
        If Liste_Pays.Items.Count = 0 And Liste_Lots_Thèmes.Items.Count = 0 And Not Retour_Onglet Then
            Retour_Onglet = True
            Onglets.SelectedIndex = 1 'AFIN D'EFFACER LES LISTES
            Onglets.SelectedIndex = 2
            Retour_Onglet = False
        End If

        '========SI UN PAYS OU UN LOT A ÉTÉ COCHÉ OU DÉCOCHÉ=================================================================

        'VÉRIFIER SI LA LISTE DES PAYS COCHÉS DANS CET ONGLET EST IDENTIQUE À CELLE DES PAYS COCHÉS DANS L'ONGLET CLASSEURS

        For Each Pays In Liste_Pays.Items 'S'IL EXISTE UN PAYS DOUBLON
            ' Only additions are detected: a checked country or lot that ListBox_Pays_Lots lacks
            ' sets GridMofif. An entry left in ListBox_Pays_Lots after being unchecked does not
            ' set it.
            If ListBox_Pays_Lots.Items.IndexOf(Pays) = -1 Then
                GridMofif = True
                Exit For
            End If
        Next
        For Each Pays In Liste_Lots_Thèmes.Items '...OU UN LOT OU UN THÈME DOUBLON
            If ListBox_Pays_Lots.Items.IndexOf(Pays) = -1 Then
                GridMofif = True
                Exit For
            End If
        Next

        ' GridMofif has already been computed before this early return, so a change seen now is
        ' still acted on at the next entry.
        If Durée < 0 Then
            Onglets.SelectedIndex = 0
            Exit Sub
        End If

        ' Exportation is consumed here: one Enter is skipped and the flag is cleared, so the
        ' following entry runs normally.
        If Exportation Then
            Exportation = False
            Exit Sub
        End If
        If Recherches_Entrée Then Exit Sub
        Recherches_Entrée = True

        ' A changed list forces the rebuild branch below, even if the caller had left
        ' EntréeRecherche False.
        If GridMofif = True Then
            EntréeRecherche = True 'LA MÉTHODE DE RECHERCHE SERA CELLE QUI DÉBUTE PAR LA SÉLECTION DE L'ANNÉE
        End If

        ' Values 9 and 10 are kept as they are; any other value is replaced by the current search
        ' choice, which is restored once the lists have been rebuilt.
        If Ancienne_Recherche <> 9 And Ancienne_Recherche <> 10 Then
            Ancienne_Recherche = ListBox_Recherches.SelectedIndex
        End If

        ' The key of the stamp to show defaults to the selection in ListBox_Clés_Timbres. When
        ' Liste_Timbres has a selection, the key at that same index is used instead, so the code
        ' relies on the two lists being aligned by index.
        Pays = ListBox_Clés_Timbres.SelectedItem
        If EntréeRecherche = False Then
            If Liste_Timbres.SelectedIndex <> -1 Then
                Pays = ListBox_Clés_Timbres.Items(Liste_Timbres.SelectedIndex)
            End If
            Index = -1
            ' Linear search of column 0 for the key; the first matching row wins. If nothing
            ' matches, Index stays -1 and Curseur_Présent stays False.
            For k = 0 To DataGrid_Listes.Rows.Count - 1
                If DataGrid_Listes.Item(0, k).Value = Pays Then
                    Curseur_Présent = True
                    Index = k
                    Exit For
                End If
            Next
            If Curseur_Présent Then
                ' Row 0 is always unselected and set back to regular font before the found row is
                ' bolded, even when the found row is row 0 itself.
                DataGrid_Listes.Rows.Item(0).Selected = False ' efface la sélection de ligne précédente
                With DataGrid_Listes.Rows.Item(0).DefaultCellStyle
                    .Font = New Font(DataGrid_Listes.Font, FontStyle.Regular)
                End With
                With DataGrid_Listes.Rows.Item(Index).DefaultCellStyle
                    .Font = New Font(DataGrid_Listes.Font, FontStyle.Bold)
                End With
                ' pour sélectionner la ligne il faut préalablement s'assurer que la première cellule visible de la ligne soit bien dans la gridview
                If DataGrid_Listes.Rows.Item(Index).Visible Then
                    DataGrid_Listes.Rows.Item(Index).Cells(5).Selected = True ' permet de déplacer la gridview sur l'élément
                    DataGrid_Listes.Rows.Item(Index).Selected = True ' sélectionne l'élement
                End If
            Else
                ' When the key is not in the grid, the row of the first selected cell is bolded
                ' and selected instead. Nothing happens if no cell is selected.
                If DataGrid_Listes.SelectedCells.Count > 0 Then
                    Curs_row = (DataGrid_Listes.SelectedCells.Item(0).RowIndex)
                    With (DataGrid_Listes.Rows.Item(Curs_row).DefaultCellStyle)
                        .Font = New Font(DataGrid_Listes.Font, FontStyle.Bold)
                    End With
                    DataGrid_Listes.Rows.Item(Curs_row).Selected = True ' sélectionne l'élement
                    DataGrid_Listes.Rows.Item(Curs_row).Selected = True ' sélectionne l'élement
                End If
            End If
        Else
            If Liste_Timbres.SelectedIndex <> -1 Then
                Pays = ListBox_Clés_Timbres.Items(Liste_Timbres.SelectedIndex)
            Else
                ' A year selection other than index 0 (including no selection, -1) chooses the
                ' key. If both year lists show the same non-empty year, the key is the first entry
                ' of ListBox_Clés_Timbres; otherwise it is the first grid row's key, or -1 for an
                ' empty grid. Year index 0 gives -1.
                If ListBox_Années.SelectedIndex <> 0 Then
                    If Liste_Années.SelectedItem = ListBox_Années.SelectedItem And Liste_Années.SelectedItem <> Nothing Then
                        Pays = ListBox_Clés_Timbres.Items(0)
                    Else
                        If DataGrid_Listes.Rows.Count <> 0 Then Pays = DataGrid_Listes.Item(0, 0).Value Else Pays = -1
                    End If
                Else
                    Pays = -1
                End If
            End If
            Index = -1
            For k = 0 To DataGrid_Listes.Rows.Count - 1
                If DataGrid_Listes.Item(0, k).Value = Pays Then
                    Curseur_Présent = True
                    Index = k
                    ' Setting k to the last index makes this pass the final one, so the first
                    ' match is kept, as with Exit For above.
                    k = DataGrid_Listes.Rows.Count - 1
                End If
            Next
            If (Curseur_Présent = False) And (DataGrid_Listes.Rows.Count <> 0) And (EntréeRecherche = False) Then
                EntréeRecherche = False
                AlbumsModif = True
                Exit Sub
            End If


            ' From here the search lists are rebuilt: the grid is emptied and the export and
            ' search controls are disabled. The years list is cleared only when no country or lot
            ' is selected.
            DataGrid_Listes.Rows.Clear()
            ComboBox_Album2.Enabled = False
            Bouton_Exportmdb.Enabled = False
            Bouton_Exportxls.Enabled = False
            Bouton_Exportcsv.Enabled = False
            CheckBox_Rechercher.Enabled = False
            CheckBox_Texte_Exact.Enabled = False
            If ListBox_Pays_Lots.SelectedItems.Count = 0 Then
                ListBox_Années.Items.Clear()
            End If
            Dim LC10 As OleDb.OleDbCommand = BddTimbres.CreateCommand
            ' Only rows with no Lot and Annee above 1800 supply country names. Null names are
            ' skipped, and DISTINCT with ORDER BY gives a sorted list without duplicates.
            LC10.CommandText = "SELECT DISTINCT Pays FROM Timbres WHERE (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays"
            Dim LC11 As OleDb.OleDbDataReader = LC10.ExecuteReader()
            ' The selection is read before Clear, so it can be restored once the list has been
            ' refilled.
            Dim Pays_Précédent As String = ListBox_Pays_Lots.SelectedItem
            ListBox_Pays_Lots.Items.Clear()
            While LC11.Read = True
                If IsDBNull(LC11.GetValue(0)) = False Then
                    ListBox_Pays_Lots.Items.Add(LC11.GetString(0))
                End If
            End While
            LC11.Close()
            Dim NbrPays As Object = Liste_Lots_Thèmes.Items.Count

            ' The checked lots and themes are appended after the sorted countries, in the order
            ' Liste_Lots_Thèmes holds them.
            If NbrPays <> 0 Then
                For n As Integer = 0 To (NbrPays - 1)
                    ListBox_Pays_Lots.Items.Add(Liste_Lots_Thèmes.Items(n))
                Next
            End If

            ' Label wording depends on the count: 1 gives "1 pays ou thématique", 5 gives "5 pays
            ' et thématiques", and 0 gives the bare heading.
            If ListBox_Pays_Lots.Items.Count = 1 Then
                Label53.Text = (ListBox_Pays_Lots.Items.Count.ToString & " pays ou thématique")
            Else
                If ListBox_Pays_Lots.Items.Count > 1 Then
                    Label53.Text = (ListBox_Pays_Lots.Items.Count.ToString & " pays et thématiques")
                Else
                    Label53.Text = ("Pays et thématiques")
                End If
            End If

            ' The previous item is reselected if it still exists. Otherwise Choix_Pays and then
            ' Choix_Lot apply, so a non-empty Choix_Lot overrides Choix_Pays. A name not in the
            ' list gives IndexOf -1, which clears the selection.
            If IsNothing(Pays_Précédent) = False Then
                If ListBox_Pays_Lots.Items.IndexOf(Pays_Précédent) <> -1 Then
                    ListBox_Pays_Lots.SelectedItem = Pays_Précédent
                Else
                    If Choix_Pays <> "" Then ListBox_Pays_Lots.SelectedIndex = ListBox_Pays_Lots.Items.IndexOf(Choix_Pays)
                    If Choix_Lot <> "" Then ListBox_Pays_Lots.SelectedIndex = ListBox_Pays_Lots.Items.IndexOf(Choix_Lot)
                End If
            Else
                If Choix_Pays <> "" Then ListBox_Pays_Lots.SelectedIndex = ListBox_Pays_Lots.Items.IndexOf(Choix_Pays)
                If Choix_Lot <> "" Then ListBox_Pays_Lots.SelectedIndex = ListBox_Pays_Lots.Items.IndexOf(Choix_Lot)
            End If

            If ListBox_Pays_Lots.Items.Count = 0 Then
                ListBox_Années.Items.Clear()
                Bouton_Exportmdb.Enabled = False
                Bouton_Exportxls.Enabled = False
                Bouton_Exportcsv.Enabled = False
                CheckBox_Rechercher.Enabled = False
                CheckBox_Texte_Exact.Enabled = False
                ListBox_Recherches.ClearSelected()
            End If

            ' Restoring the search choice here, after the lists are filled, lets it run against
            ' the rebuilt country list.
            ListBox_Recherches.SelectedIndex = Ancienne_Recherche

            ' The grid was emptied above, so these row accesses succeed only if it has been
            ' refilled since. Any exception is swallowed and the highlighting is skipped.
            Try 'EMPECHE UNE ANOMALIE EN CAS DE CHANGEMENT DE CLASSEUR POUR"ANALYSE DE REMPLISSAGE D'ALBUM PEU REMPLIS"
                If Curseur_Présent Then
                    DataGrid_Listes.Rows.Item(0).Selected = False ' efface la sélection de ligne précédente
                    With DataGrid_Listes.Rows.Item(0).DefaultCellStyle
                        .Font = New Font(DataGrid_Listes.Font, FontStyle.Regular)
                    End With
                    With DataGrid_Listes.Rows.Item(Index).DefaultCellStyle
                        .Font = New Font(DataGrid_Listes.Font, FontStyle.Bold)
                    End With
                    ' pour sélectionner la ligne il faut préalablement s'assurer que la première cellule visible de la ligne soit bien dans la gridview
                    DataGrid_Listes.Rows.Item(Index).Cells(5).Selected = True ' permet de déplacer la gridview sur l'élément
                    DataGrid_Listes.Rows.Item(Index).Selected = True ' sélectionne l'élement
                End If
            Catch ex As Exception
            End Try
            Curseur_Présent = False
            ' Both flags are cleared, so the next entry with unchanged lists takes the lighter
            ' highlight-only branch.
            EntréeRecherche = False
            ListBox_Années.Focus()
            GridMofif = False
        End If
    End Sub
#End Region

#Region "LE CLASSEUR"

    ''' <summary>
    ''' Clears the three album lists, points all four browser panes at about:blank and empties both
    ''' page labels. Album state therefore starts from nothing before the next selection fills it.
    ''' </summary>
    Private Sub Effacer_Albums()
        'sub créée pour effacer les recherches dans les albums car elle intervient plus de 10 fois dans le code
        ListBox_PaysAlbum.Items.Clear()
        ListBox_AnnéesAlbum.Items.Clear()
        ListBox_PagesAlbum.Items.Clear()
        WebBrowser_Photos.Navigate(New Uri("about:blank"))
        WebBrowser_Pages.Navigate(New Uri("about:blank"))
        WebBrowser_Timbre.Navigate(New Uri("about:blank"))
        WebBrowser_Aperçu.Navigate(New Uri("about:blank"))
        Label_Page.Text = ""
        Label_Page_Multiple.Text = ""
    End Sub
    Public Sub TabPageAlbums_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageAlbums.Enter

        Dim LC4 As OleDb.OleDbCommand
        Dim LR4 As OleDb.OleDbDataReader
        Dim Pays_lu
        Dim Année_lue
        Dim Page_lue
        Dim Pays
        Dim NbrPays
        Dim n As Integer
        If Durée < 0 Then
            Onglets.SelectedIndex = 0
            Exit Sub
        End If
        ' A disabled grid redirects to tab 2 before any album list is touched.
        If DataGrid_Listes.Enabled = False Then
            Onglets.SelectedIndex = 2
            Exit Sub
        End If


        Pays_lu = ListBox_PaysAlbum.SelectedItem
        Année_lue = ListBox_AnnéesAlbum.SelectedItem
        Page_lue = ListBox_PagesAlbum.SelectedItem

        ' Empty selections become "", so the string comparisons below never see Nothing.
        If IsNothing(Pays_lu) Then Pays_lu = ""
        If IsNothing(Année_lue) Then Année_lue = ""
        If IsNothing(Page_lue) Then Page_lue = ""
        Dim Listes_Modifiées As Boolean = False


        ' With nothing checked, the album views are emptied and Bouton_Préface is disabled; no
        ' query is run.
        If Liste_Pays.Items.Count = 0 And Liste_Lots_Thèmes.Items.Count = 0 Then
            Effacer_Albums()
            Bouton_Préface.Enabled = False
            Exit Sub
        End If


        'SI LE NOMBRE DE PAYS EST SUPERIEUR À 0
        For Each Pays In Liste_Pays.Items
            ' Three scans detect changes in both directions: a checked country, or a checked lot
            ' or theme, missing from ListBox_PaysAlbum; or an album entry no longer checked in
            ' either list. Any hit clears the album views.
            If ListBox_PaysAlbum.Items.IndexOf(Pays) = -1 Then 'S'IL EXISTE UN PAYS DOUBLON
                Listes_Modifiées = True
                Effacer_Albums()
                Exit For
            End If
        Next
        For Each Pays In Liste_Lots_Thèmes.Items '...OU UN LOT OU UN THÈME DOUBLON
            If ListBox_PaysAlbum.Items.IndexOf(Pays) = -1 Then
                Listes_Modifiées = True
                Effacer_Albums()
                Exit For
            End If
        Next
        For Each Pays In ListBox_PaysAlbum.Items '...OU UN PAYS OU UN LOT OU UN THÈME SUPPRIMÉ
            If Liste_Pays.Items.IndexOf(Pays) = -1 Then
                If Liste_Lots_Thèmes.Items.IndexOf(Pays) = -1 Then
                    Listes_Modifiées = True
                    Effacer_Albums()
                    Exit For
                End If
            End If
        Next
        ' When the lists match but nothing is selected, the first country and the first year are
        ' selected.
        If Listes_Modifiées = False And ListBox_PaysAlbum.Items.Count > 0 And ListBox_PaysAlbum.SelectedItem = "" Then 'si un élément a été rajouté
            ListBox_PaysAlbum.SelectedIndex = 0
            ListBox_AnnéesAlbum.SelectedIndex = 0
        End If

        ' The lists are rebuilt only when AlbumsModif is set. A change found above only clears the
        ' views; without AlbumsModif the handler returns with them empty.
        If AlbumsModif Then
            ' The saved index is copied between the classeur and year sub-tabs, depending on which
            ' one (index 1 or 2) is showing. Both indexes then agree after the rebuild.
            If TabControl_Albums.SelectedIndex = 1 Then Ancien_Index_Classeur_Album = Ancien_Index_Année_Album
            If TabControl_Albums.SelectedIndex = 2 Then Ancien_Index_Année_Album = Ancien_Index_Classeur_Album
            AlbumsModif = False
        Else
            Exit Sub
        End If
        LC4 = BddTimbres.CreateCommand
        LC4.CommandText = "SELECT DISTINCT Pays FROM Timbres WHERE (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays"
        LR4 = LC4.ExecuteReader

        ListBox_PaysAlbum.Items.Clear()
        While LR4.Read = True
            If IsDBNull(LR4.GetValue(0)) = False Then
                ' Same country query as the search tab, with an extra IndexOf check so a name is
                ' never added twice.
                If ListBox_PaysAlbum.Items.IndexOf(LR4.GetString(0)) = -1 Then ListBox_PaysAlbum.Items.Add(LR4.GetString(0))
            End If
        End While
        LR4.Close()

        ListBox1.Items.Clear()
        ' Lots and themes go both after the countries and into ListBox1, which is cleared first so
        ' it holds exactly the checked lots.
        NbrPays = Liste_Lots_Thèmes.Items.Count
        If NbrPays <> 0 Then
            For n = 0 To (NbrPays - 1)
                ListBox_PaysAlbum.Items.Add(Liste_Lots_Thèmes.Items(n))
                ListBox1.Items.Add(Liste_Lots_Thèmes.Items(n))
            Next
        End If

        If ListBox_PaysAlbum.Items.Count = 1 Then
            Label59.Text = (ListBox_PaysAlbum.Items.Count.ToString & " pays ou thématique")
        Else
            If ListBox_PaysAlbum.Items.Count > 1 Then
                Label59.Text = (ListBox_PaysAlbum.Items.Count.ToString & " pays et thématiques")
            Else
                Label59.Text = ("Pays et thématiques")
            End If
        End If

        ' Priority for the new selection: first the lot or theme selected in Liste_Lots_Thèmes,
        ' then the country selected in Liste_Pays. Either applies only when no country and no year
        ' were selected before. Only the lot branch limits selecting the first page to sub-tab 0.
        If Liste_Lots_Thèmes.SelectedItem <> "" And Pays_lu = "" And CStr(Année_lue) = "" Then
            ListBox_PaysAlbum.SelectedItem = Liste_Lots_Thèmes.SelectedItem
            If ListBox_PagesAlbum.Items.Count <> 0 And TabControl_Albums.SelectedIndex = 0 Then
                ListBox_PagesAlbum.SelectedIndex = 0
            End If
            ListBox_AnnéesAlbum.SelectedIndex = 0
            Exit Sub
        ElseIf (Liste_Pays.SelectedItem <> "") And (Pays_lu = "") And (CStr(Année_lue) = "") Then
            ListBox_PaysAlbum.SelectedItem = Liste_Pays.SelectedItem
            If ListBox_PagesAlbum.Items.Count <> 0 Then
                ListBox_PagesAlbum.SelectedIndex = 0
            End If
            ListBox_AnnéesAlbum.SelectedIndex = 0
            Exit Sub
        Else
            ' Otherwise the previous country is kept if it still exists, else the first entry is
            ' taken. With no previous country, PaysImport is selected if present, else the first
            ' entry.
            If Pays_lu <> "" Then
                If ListBox_PaysAlbum.Items.IndexOf(Pays_lu) <> -1 Then
                    ListBox_PaysAlbum.SelectedItem = Pays_lu
                Else
                    If (ListBox_PaysAlbum.Items.Count > 0) Then ListBox_PaysAlbum.SelectedIndex = 0
                End If
            Else
                If PaysImport <> "" Then
                    If ListBox_PaysAlbum.Items.IndexOf(PaysImport) <> -1 Then
                        ListBox_PaysAlbum.SelectedItem = PaysImport
                    End If
                Else
                    If (ListBox_PaysAlbum.Items.Count > 0) Then
                        ListBox_PaysAlbum.SelectedIndex = 0
                    End If
                End If
            End If

            ' Sub-tab 0 restores the previous page; every other sub-tab restores the previous
            ' year. Each falls back to the first item when the old value is gone or empty.
            If TabControl_Albums.SelectedIndex = 0 Then
                If (Page_lue.ToString <> "") Then
                    If (ListBox_PagesAlbum.Items.IndexOf(Page_lue) <> -1) Then
                        ListBox_PagesAlbum.SelectedItem = Page_lue

                    Else
                        If (ListBox_PagesAlbum.Items.Count > 0) Then
                            ListBox_PagesAlbum.SelectedIndex = 0
                        End If
                    End If
                Else
                    If (ListBox_PagesAlbum.Items.Count > 0) Then
                        ListBox_PagesAlbum.SelectedIndex = 0
                    End If
                End If

            Else
                If (Année_lue.ToString <> "") Then
                    If (ListBox_AnnéesAlbum.Items.IndexOf(Année_lue) <> -1) Then
                        ListBox_AnnéesAlbum.SelectedItem = Année_lue
                    Else
                        If (ListBox_AnnéesAlbum.Items.Count > 0) Then ListBox_AnnéesAlbum.SelectedIndex = 0
                    End If
                Else
                    If (ListBox_AnnéesAlbum.Items.Count > 0) Then ListBox_AnnéesAlbum.SelectedIndex = 0
                End If
            End If

        End If

    End Sub
#End Region

#Region "PARTAGER"

    ''' <summary>
    ''' Returns True as soon as a distinct Lot value equals MANCOLISTE or DISPOLISTE, among rows
    ''' with Annee above 1800. The reader is closed on every exit path. A null Lot converts to an
    ''' empty string and never matches.
    ''' </summary>
    Private Function Is_Manco_Or_Dispo_InBdd() As Boolean
        Dim LC41 As OleDb.OleDbCommand = BddTimbres.CreateCommand
        LC41.CommandText = "SELECT DISTINCT Lot FROM Timbres WHERE (Annee > 1800) ORDER BY Lot"
        Dim LR41 As OleDb.OleDbDataReader = LC41.ExecuteReader
        While LR41.Read = True
            If LR41.GetValue(0).ToString() = "MANCOLISTE" Then
                LR41.Close()
                Return True
            End If
            If LR41.GetValue(0).ToString() = "DISPOLISTE" Then
                LR41.Close()
                Return True
            End If
        End While
        LR41.Close()
        Return False
    End Function
    Private Sub TabPagePartager_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPagePartager.Enter
        ' There is no Exit Sub after the first redirect, so both tests run. When both apply, the
        ' tab finally selected is 2.
        If Durée < 0 Then
            Onglets.SelectedIndex = 0
        End If
        If DataGrid_Listes.Enabled = False Then Onglets.SelectedIndex = 2
    End Sub
#End Region

#Region "IMPORT DES SCANS"

    Private Sub TabPageImport_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageImport.Enter
        If Durée < 0 Then
            Onglets.SelectedIndex = 0
            Exit Sub
        End If

        If DataGrid_Listes.Enabled = False Then
            Onglets.SelectedIndex = 2
            Exit Sub
        End If

        ' Each entry resets the progress bar to 0 on a 0–100 scale and enables save while
        ' disabling empty. The offline box is checked whenever PingFTP is False, but never
        ' unchecked here.
        ProgressBar_Import.Minimum = 0
        ProgressBar_Import.Maximum = 100
        ProgressBar_Import.Value = 0
        Bouton_Sauvegarde.Enabled = True
        Bouton_Vider.Enabled = False
        Bouton_Sauvegarde.Focus()
        If PingFTP = False Then CheckBox_Hors_Connexion.Checked = True
    End Sub

#End Region

#Region "BUDGET"
    ' Vrai de l'entrée dans l'onglet Budget jusqu'à sa sortie : sous Mono, Enter revient à chaque
    ' changement de focus dans l'onglet, et la liste comme les champs ne s'y rechargent pas.
    Private Budget_Chargé As Boolean

    Private Sub TabPageBudget_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageBudget.Leave
        Budget_Chargé = False
    End Sub

    Private Sub TabPageBudget_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPageBudget.Enter

        Dim LC13 As OleDb.OleDbCommand
        Dim LC14 As OleDb.OleDbCommand
        Dim LR13 As OleDb.OleDbDataReader
        Dim LR14 As OleDb.OleDbDataReader

        If Durée < 0 Then
            Onglets.SelectedIndex = 0
            Exit Sub
        End If
        If DataGrid_Listes.Enabled = False Then
            Onglets.SelectedIndex = 2
            Exit Sub
        End If
        ' Loaded once per visit; TabPageBudget_Leave clears the flag so the next visit reloads.
        If Budget_Chargé Then Exit Sub
        Budget_Chargé = True

        LC13 = BddTimbres.CreateCommand
        ' Distinct non-empty ValeurCouleur values from rows with Clef above 0 and Annee equal to
        ' 1002 fill the activity list.
        LC13.CommandText = "SELECT DISTINCT ValeurCouleur FROM Timbres WHERE (Clef > 0) AND (Annee = 1002) AND (ValeurCouleur IS NOT NULL) AND (ValeurCouleur <> '') ORDER BY ValeurCouleur"
        LR13 = LC13.ExecuteReader

        ' Text the user typed that is not yet an item is added first, so it survives. Items are
        ' never cleared, and the IndexOf checks keep repeated visits from adding duplicates.
        If ComboBox_Activités.Items.IndexOf(ComboBox_Activités.Text) = -1 And ComboBox_Activités.Text <> "" Then ComboBox_Activités.Items.Add(ComboBox_Activités.Text)

        While LR13.Read = True
            If (IsDBNull(LR13.GetValue(0)) = False) And (ComboBox_Activités.Items.IndexOf(LR13.GetValue(0)) = -1) Then
                ComboBox_Activités.Items.Add(LR13.GetValue(0))
            End If
        End While
        LR13.Close()

        LC14 = BddTimbres.CreateCommand
        ' Same filter for Description, feeding the product list.
        LC14.CommandText = "SELECT DISTINCT Description FROM Timbres WHERE (Clef > 0) AND (Annee = 1002) AND (Description IS NOT NULL) AND (Description <> '') ORDER BY Description"
        LR14 = LC14.ExecuteReader

        If ComboBox_Produits.Items.IndexOf(ComboBox_Produits.Text) = -1 And ComboBox_Produits.Text <> "" Then ComboBox_Produits.Items.Add(ComboBox_Produits.Text)

        While LR14.Read = True
            If (IsDBNull(LR14.GetValue(0)) = False) And (ComboBox_Produits.Items.IndexOf(LR14.GetValue(0)) = -1) Then
                ComboBox_Produits.Items.Add(LR14.GetValue(0))
            End If
        End While
        LR14.Close()

        ' Both combo lists are filled before these three refresh calls run, in this order.
        ' AModifier is cleared only after they finish.
        Maj_ListeActivités()
        Maj_Activité()
        Maj_BilanActivité()
        TextBox_SaisieRechActiv.Focus()
        TextBox_SaisieRechActiv.SelectAll()
        AModifier = False
    End Sub
#End Region

End Class
