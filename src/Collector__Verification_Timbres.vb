' Handles the search button of the Collector form: it reads the chosen search type, the selected
' country or lot, the selected years and the typed text, and turns them into one SELECT on the
' Timbres table stored in the class-level RequeteSQL. Control runs in a fixed order: an early exit
' while Start is 0, a reset of the grid and filter, a summary in TextBox_Résultat, a year
' condition, a normalized search pattern, then one branch per search index. Each branch assigns
' RequeteSQL before it calls Extraire_Recherche, so that assignment must stay ahead of the call.
' The album search (index 15) is the only branch that leaves through its own Exit Sub after
' running its query; the other query branches run to the end of the method.
Imports DAO
Imports DAO.DBEngine
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Bouton Rechercher"

    ''' <summary>
    ''' Everything the search needs comes from form controls and the class-level fields Start,
    ''' RequeteSQL and Texte_Temp2; sender and e are not read.
    ''' </summary>
    Private Sub Bouton_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Rechercher.Click

        ' Holds the column list and FROM clause shared by every query below, and each branch
        ' appends its own WHERE and ORDER BY to it. Although it is declared As Object, it only
        ' ever receives a string and is joined with & into RequeteSQL.
        Dim RequeteSQL_Début As Object
        ' Receives either a complete predicate that follows the word Annee, or an IN list of the
        ' selected years, as built in the year block below.
        Dim Condition_Années As String
        ' Starts as the raw text of ComboBox_Texte_Saisi and is rewritten step by step into the
        ' pattern or value that goes into the WHERE clause.
        Dim Numéro2 As String

        ' Largest of several selected years. It is kept and compared as a string and is used only
        ' for the summary line.
        Dim Année_max As String
        ' Loop variable for the selected years; For Each converts each selected item to String.
        Dim Année As String

        ' While the class-level Start is 0, the button does nothing except restore the normal
        ' cursor, and no control is touched.
        If Start = 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The wait cursor is set before any early Exit Sub below, and those exits restore the
        ' default cursor.
        Me.Cursor = Cursors.WaitCursor

        ' Old results are removed before any query is built, so a search that stops early leaves
        ' an empty grid rather than stale rows.
        DataGrid_Listes.Rows.Clear()
        ' The result filter is forced back to its first entry and locked for the search; nothing
        ' in this method enables it again.
        ComboBox_Filtrer_Recherche.SelectedIndex = 0
        ComboBox_Filtrer_Recherche.Enabled = False

        '----------------------------------------------------------------------------------
        ' Affichage des critères de recherche sur deux lignes.
        '----------------------------------------------------------------------------------
        If ListBox_Recherches.SelectedIndex <> -1 And ListBox_Recherches.SelectedIndex <> 15 Then

            ' The summary is written only when exactly one country or lot is selected; with none
            ' or several, TextBox_Résultat keeps its previous text. Index -1 (no search type) and
            ' 15 (album) are left out, and the album branch writes its own heading instead.
            If ListBox_Pays_Lots.SelectedItems.Count = 1 Then

                ' On a multi-selection, SelectedIndex returns the lowest selected index, so this
                ' test is true whenever the first year entry is among the selected ones, even with
                ' other years selected too; in that case only one year is shown.
                If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
                    ' The leading vbCrLf leaves the first line empty and puts the summary on the
                    ' second. The next line drops the first five characters of the search label
                    ' with Strings.Right(label, Length - 5), so a 20-character label keeps its
                    ' last 15.
                    TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem

                    ' Recherche de ... sans le mot clé entre parenthèses au début
                    TextBox_Résultat.Text += " / " & CStr(ListBox_Années.SelectedItem) & " / " & Strings.Right(ListBox_Recherches.SelectedItem, (ListBox_Recherches.SelectedItem.ToString.Length) - 5)

                Else
                    ' Plusieurs années sélectionnées
                    Année_max = "1800"

                    ' Years are compared as strings, which orders four-digit years correctly:
                    ' selecting 1950, 1962 and 1955 leaves Année_max at "1962". Because it starts
                    ' at "1800", a selected year at or below 1800 never replaces it.
                    For Each Année In ListBox_Années.SelectedItems
                        If Année > Année_max Then Année_max = Année
                    Next

                    ' The range is written as SelectedItem, then "à", then Année_max, for example
                    ' "1950 à 1962". The first part is the selected entry with the lowest index,
                    ' not a computed minimum, so it is the earliest year only when the list is in
                    ' ascending order.
                    TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem

                    ' Recherche de ... sans le mot clé entre parenthèses au début
                    TextBox_Résultat.Text += " / " & CStr(ListBox_Années.SelectedItem) & " à " & Année_max & " / " & Strings.Right(ListBox_Recherches.SelectedItem, (ListBox_Recherches.SelectedItem.ToString.Length) - 5)
                End If

            End If

        End If

        '----------------------------------------------------------------------------------
        ' Construction des instructions WHERE des requêtes.
        '----------------------------------------------------------------------------------

        ' RequeteSQL_Début = Tout ce qui peut être commun pour les différents types de requêtes
        RequeteSQL_Début = "SELECT Clef, Numero, Annee, " _
                    & "ValeurCouleur, Description, CoteNeuf, CoteOblitere, " _
                    & "NbTbrTotal, NbOblitere, " _
                    & "Page, Numero2, Numero3, Valeur, " _
                    & "Utilisateur3, Pays, Lot, Observation " _
                    & "FROM Timbres " ' le blanc final indispensable


        ' When "Toutes" is chosen, this stays as the unclosed "IN (". The queries below
        ' insert it only in their non-"Toutes" form.
        Condition_Années = "IN ("

        ' Sélection de toutes les années
        If ListBox_Années.SelectedIndex = -1 Then
            ' No year selected: once inserted as "(Annee IS NULL OR Annee IS NOT NULL)" it matches
            ' every row. CStr(Nothing) gives "", not "Toutes", so the branches below take their
            ' year-filtered form with this predicate.
            Condition_Années = "IS NULL OR Annee IS NOT NULL"
        Else
            ' Only the lowest-index selected entry is tested. When that entry is "Toutes", any
            ' other selected years are ignored and the IN list is never completed.
            If ListBox_Années.SelectedItem.ToString <> "Toutes" Then

                'Sélection de plusieurs années

                For Each Item As String In ListBox_Années.SelectedItems

                    ' Years are added without quotes, so the IN list compares Annee with numeric
                    ' literals.
                    Condition_Années += Item & ", "

                Next
                Condition_Années += ")"
                ' Removes the separator left after the last year: 1950 and 1962 give "IN (1950,
                ' 1962, )", which becomes "IN (1950, 1962)". A single year turns "IN (1950, )"
                ' into "IN (1950)".
                Condition_Années = Condition_Années.Replace(", )", ")")

            End If
        End If


        '----------------------------------------------------------------------------------
        ' Requête principale = extraction dans la liste de résultats
        '----------------------------------------------------------------------------------
        Numéro2 = ComboBox_Texte_Saisi.Text 'Numéro2 = Chaîne de caractère à rechercher (avec l'astérisque en jocker)

        ' Le point d'interrogation n'étant pas supporté, mais l'underscore oui,
        ' on remplacera toutes les occurences du "?" par des "_".
        Numéro2 = Numéro2.Replace("?", "_")
        ' La recherche de la dentelure "à gros points" utilise le jocker * et vaudrait sans cela le symbole %.
        ' On va donc remplacer l'astérisque par %.
        Numéro2 = Numéro2.Replace("*", "%")

        ' Le texte saisi est mis en minuscules uniquement si ce n'est pas une recherche de page catalogue ou de date et si le texte exact n'est pas demandé
        If Numéro2.Length > 0 And ListBox_Recherches.SelectedIndex <> 19 And ListBox_Recherches.SelectedIndex <> 29 And ListBox_Recherches.SelectedIndex <> 30 And CheckBox_Texte_Exact.Checked = False Then

            ' Text is lowered and expanded letter by letter into LIKE character classes, so
            ' accented and unaccented forms match each other. The page search (19), the date
            ' searches (29, 30) and exact-text mode skip this step and use the typed text as is,
            ' apart from the ? and * wildcard replacement.
            Numéro2 = Numéro2.ToLower
            ' Remplacement des lettres accentuées ou non par la liste de leurs variantes, des espaces et tirets par l'underscore.
            Dim Liste = " aàáâãäåoòóôõöøeèéêëiìíîïuùúûüyÿñç-"
            Dim TailleChaîne As Integer
            Dim Lettre As String
            ' Built one piece per input character, then it replaces Numéro2 once the loop ends.
            Dim NuméroSansAccents As String = ""

            ' Length of the already lowered text. The loop reads one character per position with
            ' the 1-based Mid, from 1 to this length.
            TailleChaîne = Numéro2.Length

            ' Example: "Côte-d'Or", lowered to "côte-d'or", becomes
            ' "c[oòóôõöø]t[eèéêë]_d'[oòóôõöø]r". The apostrophe passes through here and is doubled
            ' only when the query text is assembled.
            For index = 1 To TailleChaîne

                Lettre = Mid(Numéro2, index, 1)

                ' Each base vowel and each of its accented forms map to the same bracket class, so
                ' typing either form finds both. Only ñ and ç are expanded for n and c; a plain n
                ' or c falls to Case Else and matches only itself.
                Select Case Lettre
                    Case "a"
                        NuméroSansAccents += "[aàáâãäå]"
                    Case "e"
                        NuméroSansAccents += "[eèéêë]"
                    Case "i"
                        NuméroSansAccents += "[iìíîï]"
                    Case "o"
                        NuméroSansAccents += "[oòóôõöø]"
                    Case "u"
                        NuméroSansAccents += "[uùúûü]"
                    Case "y"
                        NuméroSansAccents += "[yÿ]"

                    ' Accented input gets the same class as its base letter, so "é" and "e"
                    ' produce identical patterns.
                    Case "à"
                        NuméroSansAccents += "[aàáâãäå]"
                    Case "â"
                        NuméroSansAccents += "[aàáâãäå]"
                    Case "á"
                        NuméroSansAccents += "[aàáâãäå]"
                    Case "ã"
                        NuméroSansAccents += "[aàáâãäå]"
                    Case "ä"
                        NuméroSansAccents += "[aàáâãäå]"
                    Case "å"
                        NuméroSansAccents += "[aàáâãäå]"
                    Case "è"
                        NuméroSansAccents += "[eèéêë]"
                    Case "é"
                        NuméroSansAccents += "[eèéêë]"
                    Case "ê"
                        NuméroSansAccents += "[eèéêë]"
                    Case "ë"
                        NuméroSansAccents += "[eèéêë]"
                    Case "ì"
                        NuméroSansAccents += "[iìíîï]"
                    Case "í"
                        NuméroSansAccents += "[iìíîï]"
                    Case "î"
                        NuméroSansAccents += "[iìíîï]"
                    Case "ï"
                        NuméroSansAccents += "[iìíîï]"
                    Case "ò"
                        NuméroSansAccents += "[oòóôõöø]"
                    Case "ó"
                        NuméroSansAccents += "[oòóôõöø]"
                    Case "ô"
                        NuméroSansAccents += "[oòóôõöø]"
                    Case "õ"
                        NuméroSansAccents += "[oòóôõöø]"
                    Case "ö"
                        NuméroSansAccents += "[oòóôõöø]"
                    Case "ø"
                        NuméroSansAccents += "[oòóôõöø]"
                    Case "ù"
                        NuméroSansAccents += "[uùúûü]"
                    Case "ú"
                        NuméroSansAccents += "[uùúûü]"
                    Case "û"
                        NuméroSansAccents += "[uùúûü]"
                    Case "ü"
                        NuméroSansAccents += "[uùúûü]"
                    Case "ÿ"
                        NuméroSansAccents += "[yÿ]"
                    Case "ñ"
                        NuméroSansAccents += "[nñ]"
                    Case "ç"
                        NuméroSansAccents += "[cç]"

                    ' A space becomes the single-character wildcard _, so it also matches a hyphen
                    ' or any other character in that position. Search 18 (catalogue number) keeps
                    ' the space as a literal.
                    Case " "
                        If Not ListBox_Recherches.SelectedIndex = 18 Then
                            NuméroSansAccents += "_"
                        Else
                            NuméroSansAccents += " "
                        End If
                    ' A hyphen is handled like a space: both become _ and so match each other.
                    Case "-"
                        NuméroSansAccents += "_"

                    ' Digits, separators such as , and ., and the _ and % already put in for ? and
                    ' * pass through unchanged. For that reason the numeric searches on cotes and
                    ' Valeur still receive their number.
                    Case Else
                        NuméroSansAccents += Lettre
                End Select
            Next

            ' From here on Numéro2 holds a LIKE pattern, not the typed text.
            Numéro2 = NuméroSansAccents

        End If

        ' An empty search text never reaches any query. This includes the album search, which
        ' needs some text even though it does not use it. The cursor is restored and the box gets
        ' focus with its contents selected.
        If Numéro2 = "" Then

            Me.Cursor = Cursors.Default
            ComboBox_Texte_Saisi.Focus()
            ComboBox_Texte_Saisi.SelectAll()

        Else
            '----------------------------------------------------------------------------------
            ' Requête principale = extraction dans la liste de résultats.

            If ComboBox_Album2.Text = "" And ListBox_Recherches.SelectedIndex = 15 Then
                ' Album search with no album name: it stops before a query on an empty
                ' Utilisateur2 value can be built.
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            If ListBox_Recherches.SelectedIndex = 15 Then

                ' The album name is used as typed and matched against Utilisateur2, whatever the
                ' country/lot selection.
                Dim Album As String = ComboBox_Album2.Text

                ' Writes the heading for album searches, which the summary block above skips.
                TextBox_Résultat.Text = vbCrLf & "Liste des timbres de l'album « " & Album & " »"

                ' Clears the country/lot selection, which the album query does not use.
                ListBox_Pays_Lots.ClearSelected()

                ' Liste des timbres d'un album ordonnés comme dans l'album, c'est-à-dire par année.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then
                    ' "Toutes" form: every stamp of the album, sorted by Annee, then Numero, then
                    ' Clef. Unlike most other searches, no Annee > 1800 clause is added.
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Utilisateur2 = " & GetStringSQL(Album) & ") ORDER BY Annee, Numero, Clef"
                End If
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then
                    ' With no year selected, CStr(Nothing) is "", so this form runs with the
                    ' match-all year predicate.
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Annee " & Condition_Années & ") AND (Utilisateur2 = " & GetStringSQL(Album) & ") ORDER BY Annee, Numero, Clef"
                End If

                ' RequeteSQL now holds the album query. One of the two assignments above always
                ' runs, because the selection either equals "Toutes" or does not.
                Extraire_Recherche()

                ' Column 17 of the grid is made visible only on the album path, after the query
                ' call.
                DataGrid_Listes.Columns(17).Visible = True ' Ajout de la colonne "Observation"
                ComboBox_Album2.SelectAll()

                ' Leaving here stops the per-index branches below from overwriting RequeteSQL or
                ' running a second query.
                Exit Sub

            End If

            ' Keeps a copy of the summary text in the class-level Texte_Temp2 before a branch
            ' query runs. The album search has already exited before this point.
            Texte_Temp2 = TextBox_Résultat.Text

            ' Recherche limitée aux timbres du lot/pays MANCOLISTE
            If ListBox_Recherches.SelectedIndex = 9 Then

                ' Index 9 does not split countries from lots: it always filters on Pays and adds
                ' Lot = 'MANCOLISTE'. The Numero test is a contains match, with % on both sides.
                ' The year-filtered form has no Annee > 1800 clause, while the "Toutes" form adds
                ' one.
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot = 'MANCOLISTE') AND (Numero LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot = 'MANCOLISTE') " _
                    & " AND (Numero LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                ' Indexes 9 and 10 do not check TextBox_Nb_Pays, so an entry from the lot part of
                ' the list is still compared with Pays.
                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 10 Then
                ' Recherche limitée aux timbres du lot/pays DISPOLISTE
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot = 'DISPOLISTE') AND (Numero LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') ORDER BY Pays, Numero, Clef"
                ' Built the same way as index 9, with Lot = 'DISPOLISTE' in its place.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot = 'DISPOLISTE') " _
                    & " AND (Numero LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 17 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont l'Impression contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Impression LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' From index 17 to 30, each search has two branches, chosen by comparing
                ' ListBox_Pays_Lots.SelectedIndex with Val(TextBox_Nb_Pays.Text). Entries below
                ' that count filter on Pays with Lot IS NULL, the rest on Lot. With 40 in the box,
                ' entry 39 is a country and entry 40 a lot. Val of empty text is 0, which sends
                ' every selected entry to the lot branches. Both year forms add Annee > 1800,
                ' which also drops rows whose Annee is null, even under the match-all year
                ' predicate.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Impression LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 17 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont l'Impression contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Impression LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Lot side of index 17: the Impression pattern and the year handling stay the
                ' same, and the Pays and Lot IS NULL tests give way to Lot = selected name.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ")" _
                    & " AND (Impression LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 18 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont le Numéro de catalogue contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Numero LIKE '" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Index 18 is a prefix match, with % only at the end: "12" finds 12, 12a and 125
                ' but not 312.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Numero LIKE '" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 18 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont le Numéro de catalogue contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Numero LIKE '" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ")" _
                    & " AND (Numero LIKE '" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 19 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont la page catalogue contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Page LIKE '" & Numéro2.Replace("'", "''").Replace("*", "%") & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Index 19 compares Page with the pattern alone, with no % added, so the typed
                ' text must match the whole value unless it contains a * or ? wildcard. This text
                ' was neither lowered nor expanded above.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Page LIKE '" & Numéro2.Replace("'", "''").Replace("*", "%") & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 19 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont la page catalogue contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Page LIKE '" & Numéro2.Replace("'", "''").Replace("*", "%") & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Lot side of the page search, with the same whole-value match.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ")" _
                    & " AND (Page LIKE '" & Numéro2.Replace("'", "''").Replace("*", "%") & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 20 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont une Cote est inférieure à la valeur saisie
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                   RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND ((CoteNeuf < " & GetDoubleSQL(Numéro2) & ") OR (CoteOblitere < " & GetDoubleSQL(Numéro2) & ")) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Index 20 keeps a row when either cote is below the typed number, which is
                ' converted through GetDoubleSQL. A row with CoteNeuf 2 and CoteOblitere 10
                ' matches a search for 5.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND ((CoteNeuf < " & GetDoubleSQL(Numéro2) & ") OR (CoteOblitere < " & GetDoubleSQL(Numéro2) & ")) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 20 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont une Cote est inférieure à la valeur saisie
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                   RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND ((CoteNeuf < " & GetDoubleSQL(Numéro2) & ") OR (CoteOblitere < " & GetDoubleSQL(Numéro2) & ")) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Lot side of index 20, with the same OR between the two cotes.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") " _
                    & "AND ((CoteNeuf < " & GetDoubleSQL(Numéro2) & ") OR (CoteOblitere < " & GetDoubleSQL(Numéro2) & ")) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()


            ElseIf ListBox_Recherches.SelectedIndex = 21 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont une Cote est supérieure à la valeur saisie
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND ((CoteNeuf > " & GetDoubleSQL(Numéro2) & ") OR (CoteOblitere > " & GetDoubleSQL(Numéro2) & ")) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Index 21 mirrors index 20 with >. The same row (2 and 10) also matches a search
                ' for 5 here, because only one of the two cotes has to pass.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND ((CoteNeuf > " & GetDoubleSQL(Numéro2) & ") OR (CoteOblitere > " & GetDoubleSQL(Numéro2) & ")) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 21 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont une Cote est supérieure à la valeur saisie
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND ((CoteNeuf > " & GetDoubleSQL(Numéro2) & ") OR (CoteOblitere > " & GetDoubleSQL(Numéro2) & ")) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") " _
                    & "AND ((CoteNeuf > " & GetDoubleSQL(Numéro2) & ") OR (CoteOblitere > " & GetDoubleSQL(Numéro2) & ")) AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 22 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont la Valeur est supérieure à la valeur saisie
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Valeur > " & GetDoubleSQL(Numéro2) & ") AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Index 22 tests only Valeur, with a strict >: a search for 1 leaves out rows
                ' whose Valeur equals 1.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Valeur > " & GetDoubleSQL(Numéro2) & ") AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 22 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont la Valeur est supérieure à la valeur saisie
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Valeur > " & GetDoubleSQL(Numéro2) & ") AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") " _
                    & "AND (Valeur > " & GetDoubleSQL(Numéro2) & ") AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 23 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont la Description contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                   RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Description LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Indexes 23 to 27 are contains matches on Description, ValeurCouleur, Graveur,
                ' Utilisateur1 and Observation. They use the accent-insensitive pattern built
                ' above unless exact text was asked for.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Description LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 23 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont la Description contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Description LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Description LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 24 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont la Valeur-couleur contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                   RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (ValeurCouleur LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (ValeurCouleur LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 24 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont la Valeur-couleur contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (ValeurCouleur LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' The lot forms for 23 to 27 differ from the country forms only in the Lot test.
                ' Both of their year forms keep Annee > 1800.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (ValeurCouleur LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 25 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont le Graveur contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Graveur LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Graveur LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 25 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont le Graveur contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Graveur LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Graveur LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 26 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont le Chercheur contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Utilisateur1 LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Utilisateur1 LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 26 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont le Chercheur contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Utilisateur1 LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Utilisateur1 LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 27 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont l'Observation contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                   RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Observation LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Observation LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 27 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont l'Observation contient ... (suivant les options avec ou sans accents)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Observation LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Observation LIKE '%" & Numéro2.Replace("'", "''").Replace("*", "") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 28 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont la Dentelure contient ... (suivant les options avec ou sans accents)
                If Numéro2 = "" Then Exit Sub
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (Dentelure LIKE '%" & Numéro2.Replace("*", "").Replace("'", "''") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                ' Index 28 is a contains match on Dentelure, built like the other text searches.
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (Dentelure LIKE '%" & Numéro2.Replace("*", "").Replace("'", "''") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 28 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont la Dentelure contient ... (suivant les options avec ou sans accents)
                If Numéro2 = "" Then Exit Sub
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Dentelure LIKE '%" & Numéro2.Replace("*", "").Replace("'", "''") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Dentelure LIKE '%" & Numéro2.Replace("*", "").Replace("'", "''") & "%') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 29 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont la Date d'émisssion est ...
                If Not IsDate(Numéro2) Then Me.Cursor = Cursors.Default : Exit Sub
                ' Only text that IsDate accepts gets here; any other text restores the cursor and
                ' ends the search. The parsed date is turned back into a string in the current
                ' culture's short date form, so under a French culture "1/2/1950" becomes
                ' "01/02/1950". That string is compared with the first 10 characters of
                ' DateEmission, so the stored text must use the same format.
                Numéro2 = CDate(Numéro2)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (LEFT(DateEmission, 10) = '" & Numéro2 & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (LEFT(DateEmission, 10) = '" & Numéro2 & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 29 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont la Date d'émisssion est ...
                If Not IsDate(Numéro2) Then Me.Cursor = Cursors.Default : Exit Sub
                ' Lot side of the DateEmission search, with the same parsing and 10-character
                ' comparison.
                Numéro2 = CDate(Numéro2)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (LEFT(DateEmission, 10) = '" & Numéro2 & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (LEFT(DateEmission, 10) = '" & Numéro2 & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 30 And ListBox_Pays_Lots.SelectedIndex < Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un pays dont la Date de retrait est ...
                If Not IsDate(Numéro2) Then Me.Cursor = Cursors.Default : Exit Sub
                ' Index 30 applies the same date conversion and comparison to DateRetrait.
                Numéro2 = CDate(Numéro2)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (Lot IS NULL) AND (LEFT(DateRetrait, 10) = '" & Numéro2 & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Pays = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Lot IS NULL) " _
                    & " AND (LEFT(DateRetrait, 10) = '" & Numéro2 & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                Extraire_Recherche()

            ElseIf ListBox_Recherches.SelectedIndex = 30 And ListBox_Pays_Lots.SelectedIndex >= Val(TextBox_Nb_Pays.Text) Then
                ' Recherche limitée aux timbres d'un lot dont la Date de retrait est ...
                If Not IsDate(Numéro2) Then Me.Cursor = Cursors.Default : Exit Sub
                ' Lot side of the DateRetrait search.
                Numéro2 = CDate(Numéro2)
                If CStr(ListBox_Années.SelectedItem) <> "Toutes" Then _
                RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (Annee " & Condition_Années & ") AND (LEFT(DateRetrait, 10) = '" & Numéro2 & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"
                If CStr(ListBox_Années.SelectedItem) = "Toutes" Then _
                    RequeteSQL = (RequeteSQL_Début) & "WHERE (Lot = " & GetStringSQL(ListBox_Pays_Lots.SelectedItem) & ") AND (LEFT(DateRetrait, 10) = '" & Numéro2 & "') AND (Annee > 1800) ORDER BY Pays, Numero, Clef"

                ' Search indexes with no branch in this method (0 to 8, 11 to 14, 16, and above
                ' 30) build no query here.
                Extraire_Recherche()

            Else
            End If

        End If

    End Sub

#End Region

End Class
