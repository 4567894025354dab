' Handles a change of the chosen search in ListBox_Recherches. It first checks that Start is set,
' that the choice is new, that a country or lot and at least one year are chosen, and that the
' choice is not refused. It then sets up the text, album and filter controls for that kind of
' search. Last, it builds one SELECT on the Timbres table into the shared RequeteSQL field and
' calls Extraire_Recherche. The search index picks the WHERE conditions, the position of the first
' chosen ListBox_Pays_Lots entry against Val(TextBox_Nb_Pays.Text) decides whether it is matched
' as a country or a lot, and the chosen years become an IN list unless 'Toutes' comes first.
' Indexes 15 and 17 to 30 call Bouton_Rechercher_Click instead, and indexes 37 and 38 then test
' each grid row for a picture file and hide rows.
Option Explicit On
Option Strict Off

Imports System.Math
Imports Microsoft.VisualBasic.ControlChars
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Permissions
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem


Partial Public Class Collector
    Inherits System.Windows.Forms.Form


#Region "Recherches"

    ''' <summary>
    ''' Runs on every change of ListBox_Recherches, including changes made by code such as
    ''' ClearSelected. The selected index, not the item text, chooses the search, so the order of
    ''' items in ListBox_Recherches must match the index numbers tested below. Reordering the list
    ''' changes which query runs. Each query branch ends with Exit Sub, so at most one query is
    ''' built per call.
    ''' </summary>
    Private Sub ListBox_Recherches_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_Recherches.SelectedIndexChanged
        '21-9-2014
        '11/11/2018
        '30/01/2019
        '29/12/2019

        'Le formulaire est-il ouvert?
        If Start = 0 Then
            ' While Start is 0 the handler leaves with the normal cursor and touches no other
            ' control or shared field.
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' Ancien_Index_Recherche holds the last index that passed every check below, so choosing
        ' the same search again does nothing. It is only updated after the country and year
        ' checks, so a choice that left early runs again when it is reselected.
        If Ancien_Index_Recherche = ListBox_Recherches.SelectedIndex Then
            Exit Sub
        End If

        'Rien de sélectionné Index = -1
        If ListBox_Recherches.SelectedIndex = -1 Then
            ' Clearing the selection resets the remembered index to -1, so the next real choice
            ' can never equal it and always runs.
            Ancien_Index_Recherche = -1
            Exit Sub
            'Il n'y a pas de pays, inutile d'aller plus loin.
        ElseIf ListBox_Pays_Lots.Items.Count = 0 Then
            ' With an empty country/lot list there is nothing to search, so the search button is
            ' disabled. Ancien_Index_Recherche is left as it was.
            Bouton_Rechercher.Enabled = False
            Exit Sub
        End If

        ' Index 15 is the only search allowed with no country or lot chosen; its album list below
        ' is filled from the whole Timbres table. Every other index needs at least one
        ' ListBox_Pays_Lots entry chosen.
        If ListBox_Pays_Lots.SelectedItems.Count = 0 And ListBox_Recherches.SelectedIndex <> 15 Then
            Exit Sub
        End If

        'Aucune année sélectionnée sort de la procédure.
        If ListBox_Années.SelectedItems.Count = 0 Then
            ' Leaving here keeps the previous Ancien_Index_Recherche, so after a year is chosen
            ' the same search can be picked again and will run.
            Exit Sub
        End If

        ' Both fields remember the search being set up. Past this point the call always changes
        ' the controls below.
        Ancien_Index_Recherche = ListBox_Recherches.SelectedIndex
        Ancienne_Recherche = ListBox_Recherches.SelectedIndex

        'Affichage du sablier Attention la gestion sur 2 processeurs ne donne pas se sablier.
        Me.Cursor = Cursors.WaitCursor

        '29/03/2020
        'Ajout de cette ligne
        ComboBox_Album2.Enabled = False
        'Ajout de cette ligne
        ListBox_Pays_Lots.Enabled = True
        ' For every search the album box is switched off and both selection lists on. Index 15
        ' switches the album box back on further down, and the picture searches may switch the
        ' lists off for a while.
        ListBox_Années.Enabled = True

        'Supprime la suppression du choix du ListBox_Pays_Lots par le clic sur un index > Nb_Pays
        If ListBox_Pays_Lots.SelectedItem = "DISPOLISTE" And ListBox_Recherches.SelectedIndex = 10 Then
            ' Index 10 lists rows whose Lot is 'MANCOLISTE' and index 9 rows whose Lot is
            ' 'DISPOLISTE'. Asking either one from the other list's entry is refused: the search
            ' choice is cleared, the grid emptied, the filter box reset to its first entry, and no
            ' query is built. If ClearSelected raises this handler again, that call stops at the
            ' index -1 check and only resets Ancien_Index_Recherche.
            ListBox_Recherches.ClearSelected()
            DataGrid_Listes.Rows.Clear()
            ComboBox_Filtrer_Recherche.Enabled = True
            ComboBox_Filtrer_Recherche.SelectedIndex = 0
            ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
            'Modification du texte Résultat de recherche
            Mise_A_Jour_Texte_Resultat_Recherche()
            Exit Sub
            'Supprime la suppression du choix du ListBox_Pays_Lots par le clic sur un index > Nb_Pays
        ElseIf ListBox_Recherches.SelectedIndex = 9 And ListBox_Pays_Lots.SelectedItem = "MANCOLISTE" Then
            ' Same refusal for index 9 asked from the MANCOLISTE entry. The test compares the
            ' whole item text, so another entry that only contains the word is not caught here.
            ListBox_Recherches.ClearSelected()
            DataGrid_Listes.Rows.Clear()
            ComboBox_Filtrer_Recherche.Enabled = True
            ComboBox_Filtrer_Recherche.SelectedIndex = 0
            ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
            'Modification du texte Résultat de recherche
            Mise_A_Jour_Texte_Resultat_Recherche()
            Exit Sub
        End If

        '29/03/2020
        Texte_Temp2 = TextBox_Résultat.Text

        'Modification du texte Résultat de recherche
        TextBox_Résultat.Text = ""

        ' Texte_Temp2 has kept the previous title before TextBox_Résultat was blanked. A new title
        ' is written only when exactly one country or lot is chosen; with several chosen the box
        ' stays empty at this point.
        If ListBox_Recherches.SelectedIndex <> -1 Then
            'Un seul pays/lot sélectionné
            If ListBox_Pays_Lots.SelectedItems.Count = 1 Then
                ' SelectedIndex = 0 means the first year entry is among the chosen ones. That
                ' case, like a single year, shows just the first chosen year.
                If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
                    TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
                    ' Strings.Right with Length - 5 drops the first five characters of the search
                    ' label. Example: the label 'ab - Texte' (10 characters) keeps the last 5,
                    ' 'Texte', and with FRANCE and 2001 chosen the title line reads 'FRANCE / 2001
                    ' / Texte'.
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                Else
                    Dim Max As String
                    ' Max starts at '1800' and years are compared as strings. For four-digit years
                    ' this gives the same order as numbers. Example: 1998, 2003 and 2001 chosen
                    ' give Max = '2003'.
                    Max = "1800"
                    For Each I As String In ListBox_Années.SelectedItems
                        If I > Max Then Max = I
                    Next
                    TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
                    ' SelectedItem is the first chosen year in list order, so the range reads from
                    ' that entry to Max, e.g. 'FRANCE / 1998 à 2003 / Texte'.
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " à " & Max & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                End If
            End If
        End If
        'Modification du texte Résultat de recherche
        ComboBox_Texte_Saisi.BringToFront()

        '1.9.14
        ' Les recherche sur les commentaires, le texte est saisi obligatoirement
        If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then
            ' Le sablier reste affiché
            Me.Cursor = Cursors.Default
            '19/07/2015
            Bouton_Rechercher_Click(Nothing, Nothing)
            ' Indexes 17 to 30 are text searches. Bouton_Rechercher_Click has just been called
            ' with Nothing for sender and arguments. No query branch further down tests these
            ' indexes, so for them this handler only prepares the text entry, builds the year list
            ' and reaches End Sub with no query.
            CheckBox_Texte_Exact.Enabled = True
            ' Clic_Recherche is read here and cleared only when it is True. When True, the text
            ' box gets focus with its text selected so typing replaces it. When False, focus goes
            ' to the year list instead.
            If Clic_Recherche = True Then
                ComboBox_Texte_Saisi.BackColor = Color.LemonChiffon
                ComboBox_Texte_Saisi.Enabled = True
                ComboBox_Texte_Saisi.Focus()
                ComboBox_Texte_Saisi.SelectAll()
                CheckBox_Rechercher.Enabled = True
                'Affiche la section Pays/lots, années de la recherche
                ComboBox_Filtrer_Recherche.SelectedIndex = 0
                ' Clearing the flag makes the focus-on-text behaviour happen once: the next text
                ' search sends focus to the year list unless something sets Clic_Recherche True
                ' again.
                Clic_Recherche = False
            Else
                ' In this path the text box and the search check box are enabled too, but focus is
                ' not moved to the text box.
                If DataGrid_Listes.Rows.Count >= 0 Then
                    ComboBox_Texte_Saisi.BackColor = Color.LemonChiffon
                    ComboBox_Texte_Saisi.Enabled = True
                    CheckBox_Rechercher.Enabled = True
                End If
                ListBox_Années.Focus()
            End If
            ' The search button stays enabled for text searches. Every other index except 15
            ' leaves this block with the button disabled.
            Bouton_Rechercher.Enabled = True
        Else
            ' All non-text searches grey out and disable the text box, and the exact-text option
            ' is switched off.
            ComboBox_Texte_Saisi.BackColor = Color.WhiteSmoke
            ComboBox_Texte_Saisi.Enabled = False
            CheckBox_Rechercher.Enabled = True

            'Affiche la section Pays/lots, années de la recherche
            CheckBox_Texte_Exact.Enabled = False
            ' The filter box is first enabled on its first entry for every non-text search, then
            ' switched off again below for indexes 0 to 8 and 11 to 15. Filtering therefore stays
            ' available for 9, 10, 16 and 31 and above.
            ComboBox_Filtrer_Recherche.Enabled = True
            ComboBox_Filtrer_Recherche.SelectedIndex = 0
            ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
            'Le choix du filtrage n'est permis que pour 9 types de recherches
            'Le bouton rechercher n'est pas actif tant que la recherche n'est pas déclarée
            'Le bouton rechercher n'est pas actif dans les cas 9 et 10
            If ListBox_Recherches.SelectedIndex < 9 Or (ListBox_Recherches.SelectedIndex > 10 And ListBox_Recherches.SelectedIndex < 16) Then

                ' The filter box loses its selection (index -1) and shows a prompt text instead.
                ComboBox_Filtrer_Recherche.BackColor = Color.WhiteSmoke
                ComboBox_Filtrer_Recherche.Enabled = False
                ComboBox_Filtrer_Recherche.SelectedIndex = -1
                ComboBox_Filtrer_Recherche.Text = "Filtrer le résultat de recherche"
            End If

            ' Disabled for every non-text search. Index 15 enables it again just below; the other
            ' indexes run their query directly from this handler.
            Bouton_Rechercher.Enabled = False
        End If

        ' Index 15 is the album search. It undoes some settings made above (text box order,
        ' cursor, filter box) and fills ComboBox_Album2 before handing over to
        ' Bouton_Rechercher_Click.
        If ListBox_Recherches.SelectedIndex = 15 Then
            ' SendToBack reverses the BringToFront done earlier for every search.
            ComboBox_Texte_Saisi.SendToBack()

            'Le sablier reste affiché
            Me.Cursor = Cursors.Default
            '29/03/2020
            ComboBox_Album2.Enabled = True
            ' The album box gets the active colour and its text selected, so a new album name
            ' replaces the old one when typed.
            ComboBox_Album2.BackColor = Color.LemonChiffon
            ComboBox_Album2.SelectAll()
            ' Enables the filter box again after the block above disabled it, since 15 lies in the
            ' 11 to 15 range.
            ComboBox_Filtrer_Recherche.Enabled = True
            ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon

            '29/03/2020
            Dim L As OleDb.OleDbCommand = BddTimbres.CreateCommand()
            Dim Pays As Object = ListBox_Pays_Lots.SelectedItem
            ' DISTINCT together with the NULL and empty-string tests gives each non-empty
            ' Utilisateur2 value once, sorted. These are the names offered in ComboBox_Album2.
            L.CommandText = "SELECT DISTINCT Utilisateur2 FROM Timbres WHERE (Utilisateur2 Is Not NULL) And (Utilisateur2 <> '') ORDER BY Utilisateur2"
            ' The command runs on the shared BddTimbres connection, which must already be open for
            ' ExecuteReader to succeed.
            Dim T As OleDb.OleDbDataReader = L.ExecuteReader
            Do While T.Read
                ' IndexOf = -1 skips values already in the list, so choosing index 15 again only
                ' adds new names and never duplicates. Both sides of And are always evaluated.
                If Not IsDBNull(T.GetValue(0)) And ComboBox_Album2.Items.IndexOf(T.GetValue(0)) = -1 Then
                    ' Values are added as the raw column objects read from the reader.
                    ComboBox_Album2.Items.Add(T.GetValue(0))

                End If
            Loop
            ' The reader is closed before any other command runs on the connection; an OleDb
            ' connection cannot run a second command while a reader is open on it.
            T.Close()


            'Recherche pour Utilisateur2='Album2'
            ComboBox_Texte_Saisi.Enabled = False
            ' The button is enabled before its click handler is called from code, with Nothing for
            ' sender and arguments.
            Bouton_Rechercher.Enabled = True
            Bouton_Rechercher_Click(Nothing, Nothing)
            ComboBox_Album2.SelectAll()
            ' Leaves before the query section, so index 15 never sets RequeteSQL in this handler.
            Exit Sub
        End If

        ' Seventeen columns are read in a fixed order, and adding or moving one shifts the
        ' position of every column after it. The text ends with a space after Timbres so that
        ' 'WHERE' can be joined straight on.
        Dim RequeteNormale As String = "SELECT Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Page, Numero2, Numero3, Valeur, " & _
                                         "Utilisateur3, Pays, Lot, Observation FROM Timbres "


        ' S holds the year clause. It stays 'IN (' when the first chosen year is 'Toutes'; that
        ' value is never used, because the 'Toutes' branches leave out the Annee IN test.
        Dim S As String = "IN ("
        Dim A As String
        ' Création d'une requête WHERE Annee IN (2010, 2011, 2012)

        If ListBox_Années.SelectedIndex <> -1 Then
            ' Only SelectedItem, the first chosen entry, is compared with 'Toutes'. If it is
            ' 'Toutes', any other chosen years are ignored.
            If ListBox_Années.SelectedItem.ToString <> "Toutes" Then
                For Each A In ListBox_Années.SelectedItems
                    ' Years go into the SQL as bare text, without quotes, so they are compared as
                    ' numbers.
                    S = S & A & ", "
                Next
                'Suppression de la dernière virgule + espace pour A
                S = S + ")"
                ' Example: 2010 and 2011 build 'IN (2010, 2011, ', the parenthesis makes 'IN
                ' (2010, 2011, )', and Replace gives 'IN (2010, 2011)'. A single year 2010 gives
                ' 'IN (2010)'.
                S = S.Replace(", )", ")")
            End If
        End If

        ' Timbres manquants
        If ListBox_Recherches.SelectedIndex = 0 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            ' Every search below comes in two branches. If the first chosen entry's position is
            ' below Val(TextBox_Nb_Pays.Text), it is a country: it is matched on Pays with Lot IS
            ' NULL, ordered by country then number. Otherwise it is a lot: it is matched on Lot
            ' and ordered by year then number. Example: with '12' in TextBox_Nb_Pays, positions 0
            ' to 11 are countries and 12 on are lots. A blank or non-numeric text gives Val = 0,
            ' so every entry counts as a lot.
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 0 keeps rows of that country with no lot, in the chosen years, whose
                ' NbTbrTotal is 0 and whose year is above 1800. The chosen entry passes through
                ' GetStringSQL before it is joined into the SQL text.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") And (Lot Is NULL) And (NbTbrTotal = 0) And (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            ' The two Ifs test the same value with <> and =, so exactly one of them sets
            ' RequeteSQL. The 'Toutes' form drops the Annee IN clause but keeps Annee > 1800.
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Lot Is NULL)  And (NbTbrTotal = 0) And (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            ' RequeteSQL is a class field, so it is assigned before Extraire_Recherche is called.
            ' Every branch below keeps this assign-then-call order and then leaves.
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants de la mancoliste
        If ListBox_Recherches.SelectedIndex = 0 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then

            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' For a lot, the Lot IS NULL test becomes Lot equal to the chosen entry. The count
                ' and year tests stay as for a country, but the order is by year first.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Annee " + S + ") And (NbTbrTotal = 0) And (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (NbTbrTotal = 0) And (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Non recueillis (non vides) pays
        If ListBox_Recherches.SelectedIndex = 1 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 1 keeps rows where NbTbrTotal equals NbOblitere, written as their
                ' difference being 0. Example: 3 and 3 match, 3 and 1 do not, and 0 and 0 also
                ' match.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Annee " + S + ") And (Lot Is NULL) And (NbTbrTotal - NbOblitere = 0) And (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Lot Is NULL)  And (NbTbrTotal - NbOblitere = 0) And (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()

            Exit Sub
        End If
        ' Non recueillis (non vides) Lots
        If ListBox_Recherches.SelectedIndex = 1 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the same difference test.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Annee " + S + ") And (NbTbrTotal - NbOblitere = 0) And (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (NbTbrTotal - NbOblitere = 0) And (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Pas oblitérés Pays
        If ListBox_Recherches.SelectedIndex = 2 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 2 keeps rows with NbOblitere = 0, whatever NbTbrTotal holds.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Annee " + S + ") And (Lot Is NULL) And (NbOblitere = 0) And (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Lot Is NULL)  And (NbOblitere = 0) And (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()

            Exit Sub
        End If
        ' Pas oblitérés lots
        If ListBox_Recherches.SelectedIndex = 2 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the NbOblitere = 0 test, ordered by year.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Annee " + S + ") And (NbOblitere = 0) And (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (NbOblitere = 0) And (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants de la série feuillets Anniversaire/souvenir PDF - Pays
        If ListBox_Recherches.SelectedIndex = 3 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 3 adds a prefix test on Numero: first character 'A' but not the two
                ' characters 'AD'. Example: 'A12' passes, while 'AD5' and 'B12' do not. NbTbrTotal
                ' = 0 is kept, so only rows with no copy match.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") And (Annee " + S + ") And (Lot Is NULL) And (NbTbrTotal = 0) And (Annee > 1800) And (LEFT(Numero,1) = 'A') AND (LEFT(Numero,2) <> 'AD') ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'A') AND (LEFT(Numero,2) <> 'AD') ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants de la série feuillets Anniversaire/souvenir PDF - Lots
        If ListBox_Recherches.SelectedIndex = 3 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the 'A' prefix search, with the same 'AD' exclusion and NbTbrTotal =
                ' 0.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'A') AND (LEFT(Numero,2) <> 'AD') ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'A') AND (LEFT(Numero,2) <> 'AD') ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants de la série feuillets du Bicentenaire - Pays
        If ListBox_Recherches.SelectedIndex = 4 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 4: Numero starting with 'B' but not 'BC', with NbTbrTotal = 0. Rows
                ' starting 'BS' still match here, unlike index 32.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'B') AND (LEFT(Numero,2) <> 'BC') ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'B') AND (LEFT(Numero,2) <> 'BC') ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants de la série feuillets du Bicentenaire - Lots
        If ListBox_Recherches.SelectedIndex = 4 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the 'B' prefix search.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'B') AND (LEFT(Numero,2) <> 'BC') ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'B') AND (LEFT(Numero,2) <> 'BC') ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants lille 97 - Pays
        If ListBox_Recherches.SelectedIndex = 5 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 5: first character 'C' with no exclusion, so rows starting 'CP' are
                ' included, unlike index 33.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'C') ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'C') ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Lille 97 - Lots
        If ListBox_Recherches.SelectedIndex = 5 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the 'C' prefix search with NbTbrTotal = 0.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'C') ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'C') ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants poste aux lettres 1955-2005 Pays
        If ListBox_Recherches.SelectedIndex = 6 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 6: first character 'P' with NbTbrTotal = 0. Rows starting 'PAP' are
                ' included, unlike index 34.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'P') ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'P') ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Poste aux lettes 1955-2005 Lots
        If ListBox_Recherches.SelectedIndex = 6 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the 'P' prefix search.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'P') ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'P') ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Strasbourg Pays
        If ListBox_Recherches.SelectedIndex = 7 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 7: first character 'S'. This is the same prefix as index 35, but only rows
                ' with NbTbrTotal = 0.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'S') ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'S') ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Strasbourg Lots
        If ListBox_Recherches.SelectedIndex = 7 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the 'S' prefix search.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'S') ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'S') ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Toulouse 90 Pays
        If ListBox_Recherches.SelectedIndex = 8 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 8: first character 'T'. Like index 36, but only rows with NbTbrTotal = 0.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'T') ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'T') ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Toulouse 90 Lots
        If ListBox_Recherches.SelectedIndex = 8 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the 'T' prefix search.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'T') ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal = 0) AND (Annee > 1800) AND (LEFT(Numero,1) = 'T') ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If


        '1.9.14
        ' Recherche des timbres mancoliste de la mancoliste.
        ' Sur les timbres de la mancoliste faire une recherche sur mancoliste pas sur 'DISPOLISTE'
        ' Il n'y a pas sur la mancoliste de timbres avec lot.
        If ListBox_Recherches.SelectedIndex = 10 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 10 for a country does not use Lot IS NULL: it keeps rows of that country
                ' whose Lot is exactly 'MANCOLISTE', with no count test.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot = 'MANCOLISTE') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot = 'MANCOLISTE') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        'Manque des timbres de la mancoliste.,
        If (ListBox_Recherches.SelectedIndex = 10 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text)) And InStr(ListBox_Pays_Lots.SelectedItem, "OLISTE") Then
            ' For a lot entry whose name contains 'OLISTE', the entry itself is not used: every
            ' 'MANCOLISTE' row of every country is returned. InStr gives a position, and a nonzero
            ' position makes the condition true. The DISPOLISTE entry never reaches this point for
            ' index 10, because the check near the top refuses it.
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = 'MANCOLISTE') AND (Annee " + S + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = 'MANCOLISTE') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manque des timbres de la mancoliste OFFERTS A UN PAYS.
        If ListBox_Recherches.SelectedIndex = 10 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) And InStr(ListBox_Pays_Lots.SelectedItem, "OLISTE") = 0 Then
            ' A lot entry without 'OLISTE' is compared with the Pays column, not Lot, together
            ' with Lot = 'MANCOLISTE'.
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot = 'MANCOLISTE') AND (Annee " + S + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot = 'MANCOLISTE') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' timbres de la mancoliste disponibles PAYS
        If ListBox_Recherches.SelectedIndex = 9 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 9 mirrors index 10 with Lot = 'DISPOLISTE': rows of the chosen country in
                ' that list, no count test.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot = 'DISPOLISTE') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot = 'DISPOLISTE') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Il n'y a pas de timbres de la mancoliste disponibles pour les lots.
        If (ListBox_Recherches.SelectedIndex = 9 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text)) And InStr(ListBox_Pays_Lots.SelectedItem, "OLISTE") Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot entry containing 'OLISTE' (MANCOLISTE itself is refused near the top): every
                ' 'DISPOLISTE' row of every country.
                RequeteSQL = RequeteNormale + "WHERE (Lot = 'DISPOLISTE') AND (Annee " + S + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = 'DISPOLISTE') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' timbres de la mancoliste disponibles OFFERTS A UN PAYS
        If ListBox_Recherches.SelectedIndex = 9 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) And InStr(ListBox_Pays_Lots.SelectedItem, "OLISTE") = 0 Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot entry without 'OLISTE': its name is compared with Pays, limited to Lot =
                ' 'DISPOLISTE'.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot = 'DISPOLISTE') AND (Annee " + S + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot = 'DISPOLISTE') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Timbres avec lot.
        If ListBox_Recherches.SelectedIndex = 11 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 11 keeps rows with NbTbrTotal above 1, so two copies pass and one does
                ' not. There is no Annee > 1800 test, so every year is included.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbTbrTotal > 1) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal > 1) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        If ListBox_Recherches.SelectedIndex = 11 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the NbTbrTotal > 1 test, also with no year floor.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal > 1) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal > 1) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Timbres avec images ou non
        If ListBox_Recherches.SelectedIndex = 12 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 12 needs at least one copy and more copies than NbOblitere. Example: 2
                ' copies with 1 used pass; 1 copy with 1 used does not.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbTbrTotal >= 1) AND (NbTbrTotal > NbOblitere) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal >= 1) AND (NbTbrTotal > NbOblitere) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        If ListBox_Recherches.SelectedIndex = 12 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 12.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal >= 1) AND (NbTbrTotal > NbOblitere) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal >= 1) AND (NbTbrTotal > NbOblitere) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Pour toutes les recherches voir les timbres oblitérés sans empreinte date.
        If ListBox_Recherches.SelectedIndex = 13 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 13 keeps rows with at least one used copy (NbOblitere > 0), with no year
                ' floor.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbOblitere > 0) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbOblitere > 0) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        If ListBox_Recherches.SelectedIndex = 13 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 13.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbOblitere > 0) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbOblitere > 0) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        If ListBox_Recherches.SelectedIndex = 14 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 14 keeps every row of the country with at least one copy, with no year
                ' floor.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (NbTbrTotal > 0) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (NbTbrTotal > 0) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        If ListBox_Recherches.SelectedIndex = 14 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 14.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (NbTbrTotal > 0) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (NbTbrTotal > 0) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If


        ' Manquants Maury
        If ListBox_Recherches.SelectedIndex = 16 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 16 matches Numero starting 'AD' with no count test, so rows with and
                ' without copies both come back. These 'AD' rows are the ones index 3 leaves out.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (LEFT(Numero,2) = 'AD') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (LEFT(Numero,2) = 'AD') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Maury Lots
        If ListBox_Recherches.SelectedIndex = 16 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of the 'AD' prefix search.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (LEFT(Numero,2) = 'AD') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (LEFT(Numero,2) = 'AD') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Papon Pays
        If ListBox_Recherches.SelectedIndex = 31 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 31 compares the first two characters of Numero with the literal 'A ' (A
                ' and a space). Like index 16, it has no count test.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (LEFT(Numero,2) = 'A ') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (LEFT(Numero,2) = 'A ') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Papon Lots
        If ListBox_Recherches.SelectedIndex = 31 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 31.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (LEFT(Numero,2) = 'A ') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (LEFT(Numero,2) = 'A ') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Yvert et Tellier classique Pays
        If ListBox_Recherches.SelectedIndex = 32 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 32: 'B' prefix excluding 'BC' and 'BS', with no NbTbrTotal test, so unlike
                ' index 4 it lists rows with copies too.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (LEFT(Numero,1) = 'B') AND (LEFT(Numero,2) <> 'BC') AND (LEFT(Numero,2) <> 'BS') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (LEFT(Numero,1) = 'B') AND (LEFT(Numero,2) <> 'BC') AND (LEFT(Numero,2) <> 'BS') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Yvert et Tellier classique Lots
        If ListBox_Recherches.SelectedIndex = 32 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 32 with the same two exclusions.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (LEFT(Numero,1) = 'B') AND (LEFT(Numero,2) <> 'BC') AND (LEFT(Numero,2) <> 'BS') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (LEFT(Numero,1) = 'B') AND (LEFT(Numero,2) <> 'BC') AND (LEFT(Numero,2) <> 'BS') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Yvert et Tellier hors poste Pays
        If ListBox_Recherches.SelectedIndex = 33 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            ' Index 33: 'C' prefix excluding 'CP', with no count test.
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (LEFT(Numero,1) = 'C') AND (LEFT(Numero,2) <> 'CP') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (LEFT(Numero,1) = 'C') AND (LEFT(Numero,2) <> 'CP') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Yvert et Tellier hors poste lots
        If ListBox_Recherches.SelectedIndex = 33 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 33.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (LEFT(Numero,1) = 'C') AND (LEFT(Numero,2) <> 'CP') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (LEFT(Numero,1) = 'C') AND (LEFT(Numero,2) <> 'CP') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Yvert et Tellier poste Pays
        If ListBox_Recherches.SelectedIndex = 34 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 34: 'P' prefix excluding the three characters 'PAP'. The 'Toutes' form
                ' lists the same tests in another order, with the same result.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (LEFT(Numero,1) = 'P') AND (LEFT(Numero,3) <> 'PAP') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (LEFT(Numero,1) = 'P') AND (Annee > 1800) AND (LEFT(Numero,3) <> 'PAP') ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Yvert et Tellier poste Lots
        If ListBox_Recherches.SelectedIndex = 34 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 34.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (LEFT(Numero,1) = 'P') AND (LEFT(Numero,3) <> 'PAP') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (LEFT(Numero,1) = 'P') AND (LEFT(Numero,3) <> 'PAP') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Yvert et Tellier Strasbourg Pays
        If ListBox_Recherches.SelectedIndex = 35 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 35: 'S' prefix, with no exclusion and no count test.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (LEFT(Numero,1) = 'S') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (LEFT(Numero,1) = 'S') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Yvert et Tellier Strasbourg Lots
        If ListBox_Recherches.SelectedIndex = 35 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 35.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (LEFT(Numero,1) = 'S') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (LEFT(Numero,1) = 'S') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

        ' Manquants Yvert et Tellier Taxes Pays
        If ListBox_Recherches.SelectedIndex = 36 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 36: 'T' prefix, with no count test.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (LEFT(Numero,1) = 'T') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL)  AND (LEFT(Numero,1) = 'T') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        ' Manquants Yvert et Tellier Taxes Lots
        If ListBox_Recherches.SelectedIndex = 36 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 36.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (LEFT(Numero,1) = 'T') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (LEFT(Numero,1) = 'T') AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If


        ' Manquants Yvert et Tellier Pays
        If ListBox_Recherches.SelectedIndex = 37 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 37 first loads every row of the country after 1800. It then keeps only the
                ' rows whose picture file exists and hides the others in the grid.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            ' The picture test works on the rows in DataGrid_Listes once Extraire_Recherche
            ' returns, so the grid must hold this query's rows by then.
            Extraire_Recherche()
            '19/05/2020
            Dim NbLignes As Object = DataGrid_Listes.Rows.Count
            ' NbSansImage starts at the row count and drops by one for each hidden row, so at the
            ' end it holds the number of rows still shown; here those are the rows with a picture.
            ' Example: 120 rows with 45 pictures missing leave 75.
            NbSansImage = NbLignes
            If NbLignes <> 0 Then
                ' The grid stays hidden while rows are hidden one by one, and is shown again after
                ' the loop.
                DataGrid_Listes.Visible = False
                ' Above 50 rows the three lists are disabled and a progress label is shown.
                ' DoEvents inside the loop lets user input run, and the disabled lists stop a new
                ' choice from entering this handler again before the loop ends.
                If NbLignes > 50 Then
                    Label_ExportMC.Enabled = True
                    Label_ExportMC.Visible = True
                    ListBox_Pays_Lots.Enabled = False
                    ListBox_Années.Enabled = False
                    ListBox_Recherches.Enabled = False
                End If
                Dim Count As Integer
                Dim Pays_Lu, Numero, Chaine As String
                ' Rows are addressed as Count - 1, because the loop runs from 1 to the row count
                ' while grid rows start at 0. With 0 rows the loop body never runs.
                For Count = 1 To NbLignes
                    ' Column 17 is read as the country and column 1 as the number. Both are
                    ' joined into the path as text.
                    Pays_Lu = DataGrid_Listes.Item(17, Count - 1).Value
                    Numero = DataGrid_Listes.Item(1, Count - 1).Value
                    ' Picture path is Dossier_Appli\Photos\<country>\N<number>.jpg. Example:
                    ' country FRANCE and number 1230 give ...\Photos\FRANCE\N1230.jpg.
                    Chaine = Dossier_Appli + "\Photos\" + Pays_Lu + "\" + "N" + Numero + ".jpg"
                    ' A row without a file is hidden, not removed, so the row count and the index
                    ' of each later row stay valid during the loop.
                    If Not File.Exists(Chaine) Then
                        DataGrid_Listes.Rows(Count - 1).Visible = False
                        NbSansImage -= 1
                    End If
                    ' Régulièrement, rafraîchit l'affichage pendant les tests de fichiers
                    If Count Mod 49 = 1 Then
                        ' Count Mod 49 = 1 is true for rows 1, 50, 99 and so on, so the screen is
                        ' refreshed about every 49 files, starting with the first.
                        System.Windows.Forms.Application.DoEvents()
                        Label_ExportMC.Text = vbCrLf + "Recherche de l'image du timbre n° " + Numero
                        Label_ExportMC.Refresh()
                        ' Selects tab 2 whenever another tab is showing at a refresh, and makes
                        ' the progress label visible there.
                        If Not Onglets.SelectedIndex = 2 Then
                            Onglets.SelectedIndex = 2
                            Label_ExportMC.Visible = True
                        End If
                    End If
                Next
                '19/05/2020
                TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
                ' The title is rebuilt in full after the loop, with the same year and label rules
                ' as at the top. Unlike there, it is written even when several countries or lots
                ' are chosen, using the first chosen entry.
                If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                Else
                    Dim Max As String
                    Max = "1800"
                    For Each I As String In ListBox_Années.SelectedItems
                        If I > Max Then Max = I
                    Next
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " à " & Max & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                End If
                '19/05/2020
                If NbSansImage = 0 Then
                    ' With no row left visible the filter box is disabled; with one or more rows
                    ' it is enabled with its active colour.
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Aucun timbre n'a d'image."
                    ComboBox_Filtrer_Recherche.Enabled = False
                ElseIf NbSansImage = 1 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Un seul timbre a une image."
                    ComboBox_Filtrer_Recherche.Enabled = True
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                Else
                    ' Trim turns the count into text for the message, e.g. 75 gives '75 timbre(s)
                    ' ont une image.'.
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + Trim(NbSansImage) + " timbre(s) ont une image."
                    ComboBox_Filtrer_Recherche.Enabled = True
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                End If
            End If
            ' The lists, label and grid are restored after every picture pass, including when the
            ' query returned no rows, so the next search starts with enabled lists.
            ListBox_Pays_Lots.Enabled = True
            ListBox_Années.Enabled = True
            ListBox_Recherches.Enabled = True
            Label_ExportMC.Visible = False

            DataGrid_Listes.Visible = True
            ' PerformLayout makes the grid lay itself out again after rows were hidden while it
            ' was invisible.
            DataGrid_Listes.PerformLayout()

            Exit Sub
        End If
        ' Manquants Yvert et Tellier Lots
        If ListBox_Recherches.SelectedIndex = 37 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 37 for a lot: every row of the lot after 1800, followed by the same
                ' keep-if-picture pass.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            '19/05/2020
            Dim NbLignes As Object = DataGrid_Listes.Rows.Count
            ' Same picture filter for a lot. The country and number still come from grid columns 17
            ' and 1.
            NbSansImage = NbLignes
            If NbLignes <> 0 Then
                DataGrid_Listes.Visible = False
                ' Same 50-row limit as for a country: the lists are locked while DoEvents runs
                ' inside the loop.
                If NbLignes > 50 Then
                    ListBox_Pays_Lots.Enabled = False
                    ListBox_Années.Enabled = False
                    ListBox_Recherches.Enabled = False
                    Label_ExportMC.Enabled = True
                    Label_ExportMC.Visible = True
                End If
                Dim Count As Integer
                Dim Pays_Lu, Numero, Chaine As String
                For Count = 1 To NbLignes
                    Pays_Lu = DataGrid_Listes.Item(17, Count - 1).Value
                    Numero = DataGrid_Listes.Item(1, Count - 1).Value
                    Chaine = Dossier_Appli + "\Photos\" + Pays_Lu + "\" + "N" + Numero + ".jpg"
                    ' Rows of a lot are looked up under the country value read from column 17 of
                    ' each row, not under the lot's name, so one lot can point into several
                    ' country folders.
                    If Not File.Exists(Chaine) Then
                        DataGrid_Listes.Rows(Count - 1).Visible = False
                        NbSansImage -= 1
                    End If
                    ' Régulièrement, rafraîchit l'affichage pendant les tests de fichiers

                    If Count Mod 49 = 1 Then
                        System.Windows.Forms.Application.DoEvents()
                        Label_ExportMC.Text = vbCrLf + "Recherche de l'image du timbre n° " + Numero
                        Label_ExportMC.Refresh()
                        If Not Onglets.SelectedIndex = 2 Then
                            Onglets.SelectedIndex = 2
                            Label_ExportMC.Visible = True
                        End If
                    End If
                Next
                '19/05/2020
                TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
                If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                Else
                    Dim Max As String
                    Max = "1800"
                    For Each I As String In ListBox_Années.SelectedItems
                        If I > Max Then Max = I
                    Next
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " à " & Max & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                End If
                '19/05/2020
                If NbSansImage = 0 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Aucun timbre n'a d'image."
                    ComboBox_Filtrer_Recherche.Enabled = False
                ElseIf NbSansImage = 1 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Un seul timbre a une image."
                    ComboBox_Filtrer_Recherche.Enabled = True
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                Else
                    ' As for a country, NbSansImage here counts the rows that kept a picture.
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + Trim(NbSansImage) + " timbre(s) ont une image."
                    ComboBox_Filtrer_Recherche.Enabled = True
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                End If
            End If
            ListBox_Pays_Lots.Enabled = True
            ListBox_Années.Enabled = True
            ListBox_Recherches.Enabled = True
            Label_ExportMC.Visible = False

            DataGrid_Listes.Visible = True
            DataGrid_Listes.PerformLayout()

            Exit Sub
        End If
        ' Timbres sans images Pays
        If ListBox_Recherches.SelectedIndex = 38 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 38 builds the same query as index 37 but reverses the file test. Rows that
                ' do have a picture are hidden, so the rows left are those without one.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            '22/07/2018
            Dim NbLignes As Object = DataGrid_Listes.Rows.Count
            ' Here NbSansImage ends as the number of rows without a picture, which the messages
            ' below report. Example: 120 rows with 45 pictures leave 75 shown.
            NbSansImage = NbLignes
            If NbLignes <> 0 Then
                DataGrid_Listes.Visible = False
                If NbLignes > 50 Then
                    ListBox_Pays_Lots.Enabled = False
                    ListBox_Années.Enabled = False
                    ListBox_Recherches.Enabled = False
                    Label_ExportMC.Enabled = True
                    Label_ExportMC.Visible = True
                End If
                Dim Count As Integer
                Dim Pays_Lu, Numero, Chaine As String
                For Count = 1 To NbLignes
                    Pays_Lu = DataGrid_Listes.Item(17, Count - 1).Value
                    Numero = DataGrid_Listes.Item(1, Count - 1).Value
                    Chaine = Dossier_Appli + "\Photos\" + Pays_Lu + "\" + "N" + Numero + ".jpg"
                    '22/07/2018
                    If File.Exists(Chaine) Then
                        ' File.Exists also returns False for a path it cannot check, so such rows
                        ' are kept as lacking a picture.
                        DataGrid_Listes.Rows(Count - 1).Visible = False
                        NbSansImage -= 1
                    End If
                    ' Régulièrement, rafraîchit l'affichage pendant les tests de fichiers

                    '22/07/2018
                    If Count Mod 49 = 1 Then
                        System.Windows.Forms.Application.DoEvents()
                        Label_ExportMC.Text = vbCrLf + "Recherche de l'image du timbre n° " + Numero
                        Label_ExportMC.Refresh()
                        If Not Onglets.SelectedIndex = 2 Then
                            Onglets.SelectedIndex = 2
                            Label_ExportMC.Visible = True
                        End If
                    End If
                Next
                '19/05/2020
                TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
                If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                Else
                    Dim Max As String
                    Max = "1800"
                    For Each I As String In ListBox_Années.SelectedItems
                        If I > Max Then Max = I
                    Next
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " à " & Max & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                End If
                '19/05/2020
                If NbSansImage = 0 Then
                    ' Here 0 visible rows means every row had a picture, which is why the wording
                    ' is reversed compared with index 37.
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Tous les timbres ont une image."
                    ComboBox_Filtrer_Recherche.Enabled = False
                ElseIf NbSansImage = 1 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Un timbre n'a pas d'image."
                    ComboBox_Filtrer_Recherche.Enabled = True
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                Else
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + Trim(NbSansImage) + " timbre(s) n'ont pas d'image."
                    ComboBox_Filtrer_Recherche.Enabled = True
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                End If
            End If
            ListBox_Pays_Lots.Enabled = True
            ListBox_Années.Enabled = True
            ListBox_Recherches.Enabled = True
            Label_ExportMC.Visible = False
            DataGrid_Listes.Visible = True
            DataGrid_Listes.PerformLayout()
            Exit Sub
        End If
        ' Timbres sans images Lots
        If ListBox_Recherches.SelectedIndex = 38 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 38: every row of the lot after 1800, with rows that have a
                ' picture hidden.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()

            '19/05/2020
            Dim NbLignes As Object = DataGrid_Listes.Rows.Count
            NbSansImage = NbLignes
            If NbLignes <> 0 Then
                DataGrid_Listes.Visible = False
                If NbLignes > 50 Then
                    ListBox_Pays_Lots.Enabled = False
                    ListBox_Années.Enabled = False
                    ListBox_Recherches.Enabled = False
                    Label_ExportMC.Enabled = True
                    Label_ExportMC.Visible = True
                End If
                Dim Count As Integer
                Dim Pays_Lu, Numero, Chaine As String
                For Count = 1 To NbLignes
                    Pays_Lu = DataGrid_Listes.Item(17, Count - 1).Value
                    Numero = DataGrid_Listes.Item(1, Count - 1).Value
                    Chaine = Dossier_Appli + "\Photos\" + Pays_Lu + "\" + "N" + Numero + ".jpg"
                    '22/07/2018
                    If File.Exists(Chaine) Then
                        ' A found file hides the row, the reverse of the index 37 loop.
                        DataGrid_Listes.Rows(Count - 1).Visible = False
                        NbSansImage -= 1
                    End If
                    ' Régulièrement, rafraîchit l'affichage pendant les tests de fichiers

                    '22/07/2018
                    If Count Mod 49 = 1 Then
                        System.Windows.Forms.Application.DoEvents()
                        Label_ExportMC.Text = vbCrLf + "Recherche de l'image du timbre n° " + Numero
                        Label_ExportMC.Refresh()
                        If Not Onglets.SelectedIndex = 2 Then
                            Onglets.SelectedIndex = 2
                            Label_ExportMC.Visible = True
                        End If
                    End If
                Next
                '19/05/2020
                TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
                If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                Else
                    Dim Max As String
                    Max = "1800"
                    For Each I As String In ListBox_Années.SelectedItems
                        If I > Max Then Max = I
                    Next
                    TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & CStr(ListBox_Années.SelectedItem) & " à " & Max & " / " & Strings.Right(CStr(ListBox_Recherches.SelectedItem), ListBox_Recherches.SelectedItem.ToString.Length - 5)
                End If
                '19/05/2020
                If NbSansImage = 0 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Tous les timbres ont une image."
                    ComboBox_Filtrer_Recherche.Enabled = False
                ElseIf NbSansImage = 1 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Un timbre n'a pas d'image."
                    ComboBox_Filtrer_Recherche.Enabled = True
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                Else
                    TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + Trim(NbSansImage) + " timbre(s) n'ont pas d'image."
                    ComboBox_Filtrer_Recherche.Enabled = True
                    ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
                End If
            End If
            ' Same restore as for a country, in another order with no effect on the result.
            Label_ExportMC.Visible = False
            DataGrid_Listes.Visible = True
            ListBox_Pays_Lots.Enabled = True
            ListBox_Années.Enabled = True
            ListBox_Recherches.Enabled = True
            DataGrid_Listes.PerformLayout()
            Exit Sub
        End If
        'Manquants du pays dispolistes
        If ListBox_Recherches.SelectedIndex = 39 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Index 39 builds the same country query as index 37 but has no picture pass:
                ' every row of the country after 1800 is shown.
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Pays = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If
        'Manquants du pays dans les lots
        If ListBox_Recherches.SelectedIndex = 39 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
            If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                ' Lot form of index 39, every row of the lot after 1800. Any index that no branch
                ' above handles, such as 17 to 30, reaches the end of the handler with no query
                ' built.
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee " + S + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                RequeteSQL = RequeteNormale + "WHERE (Lot = " + GetStringSQL(ListBox_Pays_Lots.SelectedItem) + ") AND (Annee > 1800) ORDER BY Annee, Numero, Clef"
            End If
            Extraire_Recherche()
            Exit Sub
        End If

    End Sub



#End Region

End Class
