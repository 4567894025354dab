' Two selection handlers link a country-or-lot list, a year list and the search list. Choosing a
' country or lot reads its distinct years from the Timbres table over OleDb, fills the year list,
' restores or defaults a year and adjusts grid columns. Choosing a year clears the grid and
' reselects the current search so its change event fires again. Setting
' ListBox_Années.SelectedIndex inside the first handler raises the second, and both do nothing
' while Start is 0.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    Private Sub ListBox_Pays_Lots_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_Pays_Lots.SelectedIndexChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        Try

            Dim IndexLots As Integer
            IndexLots = ListBox_Recherches.SelectedIndex

            Index_Pays_Lots = ListBox_Pays_Lots.SelectedIndex
            If Index_Pays_Lots = -1 Then Exit Sub

            Choix_Pays_Lots2 = ListBox_Pays_Lots.SelectedItem

            If Index_Pays_Lots = -1 Then
                ListBox_Années.Enabled = False
                Exit Sub
            End If

            ' Column 17 is hidden here and shown again further down only when the choice is a lot
            ' or theme.
            DataGrid_Listes.Columns(17).Visible = False

            Dim IndexPaysLots As Integer = ListBox_Recherches.SelectedIndex

            ListBox_Recherches.ClearSelected()

            ListBox_Années.Enabled = True
            ComboBox_Texte_Saisi.Enabled = False
            ComboBox_Filtrer_Recherche.Enabled = False
            Bouton_Rechercher.Enabled = False
            Bouton_Exportmdb.Enabled = False
            Bouton_Exportxls.Enabled = False
            Bouton_Exportcsv.Enabled = False

            ComboBox_Album2.Text = "Sélectionnez un album"
            ComboBox_Album2.Enabled = False

            Dim Cde_Lire As OleDbCommand = BddTimbres.CreateCommand()

            ' The query depends on which list holds the choice: a country keeps only rows with no
            ' Lot, while a lot or theme filters on Lot. If both lists hold it, the second
            ' assignment wins. Years must exceed 1800, and numbers starting with TEXTE are
            ' excluded.
            If Liste_Pays.Items.IndexOf(Choix_Pays_Lots2) <> -1 Then Cde_Lire.CommandText = "SELECT DISTINCT Annee FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Pays = " + GetStringSQL(Choix_Pays_Lots2) + ") And (Lot Is NULL) And (Annee > 1800) ORDER BY Annee"
            If Liste_Lots_Thèmes.Items.IndexOf(Choix_Pays_Lots2) <> -1 Then Cde_Lire.CommandText = "SELECT DISTINCT Annee FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Lot = " + GetStringSQL(Choix_Pays_Lots2) + ") And (Annee > 1800) ORDER BY Annee"

            Dim Lecteur As OleDbDataReader = Cde_Lire.ExecuteReader()

            ' The previous year index is captured before Clear, which would reset it to -1.
            Dim Sauve As Object = ListBox_Années.SelectedIndex

            ListBox_Années.Items.Clear()
            ' "Toutes" always sits at index 0, so the count minus one is the number of years. For
            ' example, 4 items give "3 années".
            ListBox_Années.Items.Add("Toutes")

            While Lecteur.Read
                ListBox_Années.Items.Add(Lecteur.GetValue(0))
            End While

            Lecteur.Close()

            If ListBox_Années.Items.Count = 2 Then
                Label54.Text = (ListBox_Années.Items.Count - 1).ToString & " année"
            ElseIf ListBox_Années.Items.Count > 2 Then
                Label54.Text = (ListBox_Années.Items.Count - 1).ToString & " années"
            Else
                Label54.Text = "Années"
            End If

            ' A remembered year is restored only when no year was selected before, matched by its
            ' numeric value.
            If (Choix_Année <> "") And (Sauve = -1) Then
                ListBox_Années.SelectedIndex = ListBox_Années.Items.IndexOf(CDbl(Choix_Année))
                Recherche_Année = ListBox_Années.SelectedItem
            Else
                ' Otherwise the old index is kept if it still fits. With nothing selected it
                ' defaults to index 1, the first real year, or to index 0 when only "Toutes"
                ' exists. For example, Sauve = -1 with 5 items selects index 1.
                If ListBox_Années.Items.Count > Sauve Then
                    If Sauve = -1 Then Sauve = Math.Min(1, ListBox_Années.Items.Count - 1)
                    ListBox_Années.SelectedIndex = Sauve
                Else
                    ' If only "Toutes" was loaded, index 0 is selected instead of index 1.
                    ListBox_Années.SelectedIndex = Math.Min(1, ListBox_Années.Items.Count - 1)
                    ListBox_Recherches.SelectedIndex = IndexLots
                End If
            End If

            DataGrid_Listes.Columns(7).HeaderText = "Achat à"
            If Liste_Lots_Thèmes.Items.IndexOf(Choix_Pays_Lots2) <> -1 Then
                DataGrid_Listes.Columns(1).Width = 65
                DataGrid_Listes.Columns(3).Width = 100
                DataGrid_Listes.Columns(17).Visible = True
            End If

            ' These two special entries force fixed searches 9 and 10 and relabel column 7, then
            ' return before any other handling.
            If Choix_Pays_Lots2 = "DISPOLISTE" Then
                DataGrid_Listes.Columns(7).HeaderText = "Vente à"
                Ancienne_Recherche = 9
                ListBox_Recherches.SelectedIndex = 9
                Mise_A_Jour_Texte_Resultat_Recherche()
                Exit Sub
            End If
            If Choix_Pays_Lots2 = "MANCOLISTE" Then
                DataGrid_Listes.Columns(7).HeaderText = "Achat à"
                Ancienne_Recherche = 10
                ListBox_Recherches.SelectedIndex = 10
                Mise_A_Jour_Texte_Resultat_Recherche()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ListBox_Années_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_Années.SelectedIndexChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        If ListBox_Années.SelectedIndex = -1 Then Exit Sub

        ' While EntréeRecherche is True, a year change only re-enables search controls and
        ' disables exports, without rerunning anything.
        If EntréeRecherche = True Then
            ListBox_Recherches.Enabled = True
            Bouton_Rechercher.Enabled = False
            CheckBox_Rechercher.Enabled = True
            Bouton_Exportmdb.Enabled = False
            Bouton_Exportxls.Enabled = False
            Bouton_Exportcsv.Enabled = False
            Exit Sub
        End If

        DataGrid_Listes.Rows.Clear()
        ComboBox_Filtrer_Recherche.SelectedIndex = 0
        ComboBox_Filtrer_Recherche.Enabled = False

        ' ClearSelected sets the index to -1, so assigning the saved index afterwards raises
        ' ListBox_Recherches' change event again even though the search is unchanged. This reruns
        ' it for the new year. If no search was selected, Sauve is -1 and nothing is reselected.
        Dim Sauve As Integer = ListBox_Recherches.SelectedIndex
        Ancien_Index_Recherche = -1
        ListBox_Recherches.ClearSelected()
        ListBox_Recherches.SelectedIndex = Sauve
    End Sub
End Class
