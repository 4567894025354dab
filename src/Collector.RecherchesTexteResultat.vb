' Builds the summary text for a simple search from the rows currently visible in DataGrid_Listes.
' The routine first sums quantities, ratings and amounts over visible rows only, so the totals
' follow whatever filtering has hidden rows. It then writes a heading from the selected country or
' lot, the year range and the search label. Next it appends counts and currency totals whose
' wording depends on the selected search index: 9, 10 or any other. The finished text goes into
' TextBox_Résultat and is copied to Texte_Temp2. With no search selected, it clears the text and
' disables ComboBox_Filtrer_Recherche.
Imports ICSharpCode
Imports System.DirectoryServices 'Interop de Active Directory
Imports VB = Microsoft.VisualBasic


Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Variables globales"
#End Region

#Region "Routines"

    '''<summary> 
    ''' Routine de mise à jour du texte de résultats dans la recherche simple
    ''' </summary>
    Private Sub Mise_A_Jour_Texte_Resultat_Recherche()

        ' A SelectedIndex of -1 means no search is chosen, which leads to the clearing branch at
        ' the end.
        If ListBox_Recherches.SelectedIndex <> -1 Then

            ' Mise à jour des informations relatives à la recherche dans le champ TextBox_Resultat
            Dim Total_N_Unit_Temp As Double = 0               ' Valeur totale actuelle des timbres sélectionnés Neufs à l'unité
            Dim Total_Oblitere_Temp As Double = 0             ' Valeur totale actuelle des timbres sélectionnés Oblitérés
            Dim Total_inventaire As Double = 0                ' Valeur totale actuelle des timbres sélectionnés en inventaire
            ' Despite its name, this sums both column 11 and column 12, so it holds the count of
            ' all stamps. The N** count shown later is this value minus Total_Quantite_Oblitere.
            Dim Total_Quantite_Neuf As Double = 0             ' Nbre total de timbres
            Dim Total_Quantite_Oblitere As Double = 0         ' Nbre de timbres oblitérés
            Dim Total_Ob_Si_A_Vendre As Double = 0            ' Total des timbres côtés Ob.
            Dim Montant_Total_Vente As Double = 0             ' Montant total des ventes
            Dim Nb_Références_N_Unit As Integer = 0           ' Nbre de références de timbres neufs
            Dim Nb_Références_Oblitere As Integer = 0         ' Nbre de références de timbres oblitérés
            Dim Nb_Références As Integer = 0                  ' Nombre de références de la sélection
            Dim Désignation_Pour_Annees As String             ' Désignation du type de recherche pour les années

            ' Cell values are added to Doubles through late-bound conversion. Columns 11 and 12
            ' are quantities, 5 and 6 unit ratings, 13 the inventory rating and 7 an amount. For
            ' example, a row with 3 in cell 11 and 2 in cell 12 adds 5 to Total_Quantite_Neuf, 2
            ' to Total_Quantite_Oblitere and 2 × cell 6 to Total_Ob_Si_A_Vendre.
            For Each Ligne As DataGridViewRow In DataGrid_Listes.Rows
                If DataGrid_Listes.Rows(Ligne.Index).Visible Then
                    Nb_Références += 1
                    Total_N_Unit_Temp += DataGrid_Listes.Rows(Ligne.Index).Cells(5).Value
                    Total_Oblitere_Temp += DataGrid_Listes.Rows(Ligne.Index).Cells(6).Value
                    Total_Quantite_Neuf += DataGrid_Listes.Rows(Ligne.Index).Cells(11).Value
                    Total_Quantite_Neuf += DataGrid_Listes.Rows(Ligne.Index).Cells(12).Value
                    Total_Quantite_Oblitere += DataGrid_Listes.Rows(Ligne.Index).Cells(12).Value
                    ' A row counts once for each state where its quantity is positive, so one row
                    ' can count as both an N** and an Obl. reference.
                    If DataGrid_Listes.Rows(Ligne.Index).Cells(11).Value > 0 Then Nb_Références_N_Unit += 1
                    If DataGrid_Listes.Rows(Ligne.Index).Cells(12).Value > 0 Then Nb_Références_Oblitere += 1
                    Total_inventaire += DataGrid_Listes.Rows(Ligne.Index).Cells(13).Value
                    Total_Ob_Si_A_Vendre += DataGrid_Listes.Rows(Ligne.Index).Cells(12).Value * DataGrid_Listes.Rows(Ligne.Index).Cells(6).Value
                    Montant_Total_Vente += DataGrid_Listes.Rows(Ligne.Index).Cells(7).Value
                End If
            Next

            Désignation_Pour_Annees = ""

            ' Restarts the heading from scratch, discarding any earlier result text.
            TextBox_Résultat.Text = vbNewLine + ListBox_Pays_Lots.SelectedItem

            If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
                ' Right with Length - 5 drops the first five characters of the search label; a
                ' 12-character label keeps its last 7.
                TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & ListBox_Années.SelectedItem & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5)
            Else
                ' Years are compared as strings, and for four-digit strings lexical order matches
                ' numeric order. SelectedItem is the first selected year, so selecting 1990 and
                ' 2005 gives "1990 à 2005".
                Dim Année_Max As String = "1800"                     ' Pour calculer la valeur MAX de la plage d'années sélectionnées
                For Each Plage_Année As String In ListBox_Années.SelectedItems
                    If Plage_Année > Année_Max Then Année_Max = Plage_Année
                Next

                TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & ListBox_Années.SelectedItem & " à " & Année_Max & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, ListBox_Recherches.SelectedItem.ToString.Length - 5)
            End If

            If ListBox_Recherches.SelectedIndex = 15 Then
                ' Search 15 replaces the whole heading with the album name instead of appending to
                ' it.
                TextBox_Résultat.Text = vbNewLine & "Liste des timbres de l'album « " & ComboBox_Album2.Text & " »"
            End If

            If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then
                ' For searches 17 to 30, the typed text in guillemets replaces the "..."
                ' placeholder of the label. For other searches the designation stays empty, so the
                ' placeholder is simply removed.
                Désignation_Pour_Annees = "« " & ComboBox_Texte_Saisi.Text & " »"
            End If

            TextBox_Résultat.Text = TextBox_Résultat.Text.Replace("...", Désignation_Pour_Annees) & vbNewLine & "Nb de références extraites : " & Nb_Références

            ' FormatCurrency is called with 2 decimals, parentheses for negative values and digit
            ' grouping; every amount below uses the same format.
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Cote à l'unité N** : " & FormatCurrency(Total_N_Unit_Temp, 2, , True, True)
            TextBox_Résultat.Text = TextBox_Résultat.Text & ", Obl. : " & FormatCurrency(Total_Oblitere_Temp, 2, , True, True)

            ' Search 9 uses the "for sale" wording, and search 10 below uses the "wanted" wording.
            If ListBox_Recherches.SelectedIndex = 9 Then
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Nombre de timbres à vendre : " & CStr(Total_Quantite_Neuf) & " dont " & Total_Quantite_Neuf - Total_Quantite_Oblitere & " N** et " & Total_Quantite_Oblitere & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Nb de références à vendre : " & Nb_Références_N_Unit & " N**, " & Nb_Références_Oblitere & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Cote totale des timbres à vendre : " & FormatCurrency(Total_inventaire, 2, , True, True)
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Montant total des timbres à vendre : " & FormatCurrency(Montant_Total_Vente, 2, , True, True)
            End If
            If ListBox_Recherches.SelectedIndex = 10 Then
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Nombre de timbres recherchés : " & CStr(Total_Quantite_Neuf) & " dont " & Total_Quantite_Neuf - Total_Quantite_Oblitere & " N** et " & Total_Quantite_Oblitere & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Nb de références recherchées : " & Nb_Références_N_Unit & " N**, " & Nb_Références_Oblitere & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Cote totale des timbres recherchés : " & FormatCurrency(Total_inventaire, 2, , True, True)
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Montant total des timbres recherchés : " & FormatCurrency(Montant_Total_Vente, 2, , True, True)
            Else
                ' This Else also runs for search 9, so this test keeps index 9 from receiving the
                ' owned-stamps lines after its own.
                If ListBox_Recherches.SelectedIndex <> 9 And ListBox_Recherches.SelectedIndex <> 10 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Nb de timbres possédés : " & CStr(Total_Quantite_Neuf) & " dont " & Total_Quantite_Neuf - Total_Quantite_Oblitere & " N** et " & Total_Quantite_Oblitere & " Obl."
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Nb de références possédées : " & Nb_Références_N_Unit & " N**, " & Nb_Références_Oblitere & " Obl."
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Cote totale des timbres possédés : " & FormatCurrency(Total_inventaire, 2, , True, True)
                    ' The Obl. share is the sum of quantity × unit Obl. rating, and the N** share
                    ' is the rest of the inventory rating. For example, an inventory of 50 with 2
                    ' Obl. rated 4 gives 42 in N** and 8 in Obl.
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "dont " & FormatCurrency(Total_inventaire - Total_Ob_Si_A_Vendre, 2, , True, True) & " en N** et " & FormatCurrency(Total_Ob_Si_A_Vendre, 2, , True, True) & " en Obl."
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbNewLine & "Montant total des achats : " & FormatCurrency(Montant_Total_Vente, 2, , True, True)
                End If
            End If

            ' Keeps a copy of the composed text in the class-level Texte_Temp2.
            Texte_Temp2 = TextBox_Résultat.Text
        Else
            ' With no search selected, the result is emptied and the search filter combo is
            ' disabled.
            TextBox_Résultat.Text = ""
            ComboBox_Filtrer_Recherche.Enabled = False
        End If

    End Sub

#End Region

End Class
