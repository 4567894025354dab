' Computes the statistics shown for the collection screen and moves the list selections on the
' form after a button action. Infos_Collection queries the Timbres table through OLE DB, first for
' whole-collection totals and valuations, then for the chosen country or theme. It then counts
' matching stamp photos under the application's Photos folder, writes the text into the labels
' and, on both of its later exit paths, calls CalculsCotes. The Select_ procedures read the shared
' Bouton value and the remembered Choix_ values to pick entries in the country, theme, year and
' stamp lists. Sélection_Auto calls them in the order country or theme, then year, then stamp.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class Collector
    Inherits Form


    '###################### NAVIGATION Par Traitement ET Actions ######################
    Private Sub Infos_Collection()
        ' Affiche diverses informations relatives à la sélection du moment
        ' Pas de sélection => pas de traitement
        If Liste_Pays.SelectedIndices.Count + Liste_Lots_Thèmes.SelectedIndices.Count = 0 Then _
            Label_Photo.Text = "Sélectionner un pays ou une thématique avant d'exécuter le calcul." : Exit Sub

        ' Each aggregate gets its own command on the shared BddTimbres connection. Commands 9, 10,
        ' 15, 16 and 17 receive either a country or a theme query below, 13 and 14 only a country
        ' query, and 8 only a theme query.
        Dim CommandeBdd1 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd2 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd3 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd4 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd5 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd6 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd7 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd9 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd13 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd14 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd10 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd17 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd16 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd15 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd8 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd11 As OleDbCommand = BddTimbres.CreateCommand
        Dim CommandeBdd12 As OleDbCommand = BddTimbres.CreateCommand

        ' Les calculs ci-dessous concernent toute la collection, pas de distinction par visuel
        CommandeBdd1.CommandText = "SELECT COUNT(Clef) FROM Timbres WHERE (Annee > 1800)"
        ' COUNT returns a number even when no row matches, so no DBNull test is needed here,
        ' unlike the SUM queries that follow. Every collection count and quantity total keeps only
        ' rows with Annee above 1800.
        Nb_Total_Réf = CommandeBdd1.ExecuteScalar
        CommandeBdd2.CommandText = "SELECT SUM(NbOblitere) FROM Timbres WHERE (Lot IS NULL) AND (Annee > 1800)"
        ' Theme totals take rows with a Lot whose name does not end in OLISTE, which leaves out
        ' the MANCOLISTE and DISPOLISTE lots, while country totals take only rows with no Lot at
        ' all.
        CommandeBdd3.CommandText = "SELECT SUM(NbOblitere) FROM Timbres WHERE (Lot IS NOT NULL) AND (Lot NOT LIKE '%OLISTE') AND (Annee > 1800)"
        ' SUM yields DBNull when no row matches, so each total starts at 0 and is replaced only
        ' when the result is not DBNull. Each such query is executed twice, once for the test and
        ' once for the value.
        Nb_Total_Oblitérés = 0 : If Not IsDBNull(CommandeBdd2.ExecuteScalar) Then Nb_Total_Oblitérés = CommandeBdd2.ExecuteScalar
        Nb_Total_OblitérésThématiques = 0 : If Not IsDBNull(CommandeBdd3.ExecuteScalar) Then Nb_Total_OblitérésThématiques = CommandeBdd3.ExecuteScalar
        CommandeBdd4.CommandText = "SELECT SUM(NbTbrTotal) FROM Timbres WHERE (Lot IS NULL) AND (Annee > 1800)"
        CommandeBdd5.CommandText = "SELECT SUM(NbTbrTotal) FROM Timbres WHERE (Lot IS NOT NULL) AND (Lot NOT LIKE '%OLISTE') AND (Annee > 1800)"
        If IsDBNull(CommandeBdd4.ExecuteScalar) Then Nb_Total_Timbres = 0 Else Nb_Total_Timbres = CommandeBdd4.ExecuteScalar
        If IsDBNull(CommandeBdd5.ExecuteScalar) Then Nb_Total_TimbresThématiques = 0 Else Nb_Total_TimbresThématiques = CommandeBdd5.ExecuteScalar

        ' Les valorisations
        CommandeBdd6.CommandText = "SELECT SUM(CoteNeuf*(NbTbrTotal-NbOblitere)+CoteOblitere*NbOblitere) FROM Timbres WHERE (NbTbrTotal > 0) AND (Lot IS NULL)"
        ' The rating counts unused copies at CoteNeuf and used ones at CoteOblitere. With
        ' NbTbrTotal 5, NbOblitere 2, CoteNeuf 3 and CoteOblitere 1, a row adds 3*3 + 1*2 = 11.
        ' The Valeur sums give the second amount, and these four valuation queries keep only rows
        ' with NbTbrTotal above 0 and carry no year filter.
        CommandeBdd11.CommandText = "SELECT SUM(Valeur) FROM Timbres WHERE (NbTbrTotal > 0) AND (Lot IS NULL)"
        CommandeBdd7.CommandText = "SELECT SUM(CoteNeuf*(NbTbrTotal-NbOblitere)+CoteOblitere*NbOblitere) FROM Timbres WHERE (NbTbrTotal > 0) AND (Lot IS NOT NULL) AND (Lot NOT LIKE '%OLISTE')"
        CommandeBdd12.CommandText = "SELECT SUM(Valeur) FROM Timbres WHERE (NbTbrTotal > 0) AND (Lot IS NOT NULL) AND (Lot NOT LIKE '%OLISTE')"
        Dim ValeurPays As Double = 0 : If Not IsDBNull(CommandeBdd6.ExecuteScalar) Then ValeurPays = CommandeBdd6.ExecuteScalar
        Dim ValeurPrixPays As Double = 0 : If Not IsDBNull(CommandeBdd11.ExecuteScalar) Then ValeurPrixPays = CommandeBdd11.ExecuteScalar
        Dim ValeurThématique As Double = 0 : If Not IsDBNull(CommandeBdd7.ExecuteScalar) Then ValeurThématique = CommandeBdd7.ExecuteScalar
        Dim ValeurPrixThématique As Double = 0 : If Not IsDBNull(CommandeBdd12.ExecuteScalar) Then ValeurPrixThématique = CommandeBdd12.ExecuteScalar

        ' Les requêtes concernant le Pays ou la Thématique sélectionné(e)
        If Choix_Pays <> "" Then
            ' Country queries keep rows with no Lot, so a country's figures exclude its stamps
            ' filed under a theme. Commands 13 and 14 instead count that country's rows filed in
            ' the MANCOLISTE and DISPOLISTE lots.
            CommandeBdd9.CommandText = "SELECT COUNT(Clef) FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Lot IS NULL) AND (Annee > 1800)"
            CommandeBdd10.CommandText = "SELECT SUM(NbTbrTotal) FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Lot IS NULL) AND (Annee > 1800)"
            CommandeBdd17.CommandText = "SELECT SUM(NbOblitere) FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Lot IS NULL) AND (Annee > 1800)"
            CommandeBdd15.CommandText = "SELECT SUM(CoteNeuf*(NbTbrTotal-NbOblitere)+CoteOblitere*NbOblitere) FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Lot IS NULL) AND (Annee > 1800)"
            ' The price sum skips rows whose NbTbrTotal is 0, so referenced stamps that are not
            ' owned add nothing to the amount.
            CommandeBdd16.CommandText = "SELECT SUM(Valeur) FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Lot IS NULL) AND (Annee > 1800) AND (NbTbrTotal <> 0)"
            CommandeBdd13.CommandText = "SELECT COUNT(Clef) FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Lot ='MANCOLISTE') AND (Annee > 1800)"
            CommandeBdd14.CommandText = "SELECT COUNT(Clef) FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) + ") AND (Lot ='DISPOLISTE') AND (Annee > 1800)"
        End If
        If Choix_Lot <> "" Then
            ' This block runs after the country block and overwrites the shared commands 9, 10,
            ' 15, 16 and 17, so the theme queries are the ones executed when both Choix_Pays and
            ' Choix_Lot are set.
            CommandeBdd9.CommandText = "SELECT COUNT(Clef) FROM Timbres WHERE (Lot = " + GetStringSQL(Choix_Lot) + ") AND (Annee > 1800)"
            CommandeBdd10.CommandText = "SELECT SUM(NbTbrTotal) FROM Timbres WHERE (Lot = " + GetStringSQL(Choix_Lot) + ") AND (Annee > 1800)"
            CommandeBdd17.CommandText = "SELECT SUM(NbOblitere) FROM Timbres WHERE (Lot = " + GetStringSQL(Choix_Lot) + ") AND (Annee > 1800)"
            CommandeBdd15.CommandText = "SELECT SUM(CoteNeuf*(NbTbrTotal-NbOblitere)+CoteOblitere*NbOblitere) FROM Timbres WHERE (Lot = " + GetStringSQL(Choix_Lot) + ") AND (Annee > 1800)"
            CommandeBdd16.CommandText = "SELECT SUM(Valeur) FROM Timbres WHERE (Lot = " + GetStringSQL(Choix_Lot) + ") AND (Annee > 1800) AND (NbTbrTotal <> 0)"
            ' A theme can hold stamps from several countries, so the country and number of each
            ' row are read to locate their photo files.
            CommandeBdd8.CommandText = "SELECT Pays, Numero FROM Timbres WHERE (Lot = " + GetStringSQL(Choix_Lot) + ") AND (Annee > 1800)"
        End If

        ' Nombre de photos du Pays/Lot sélectionné
        Dim Début_Chaine As String
        ' Début_Chaine receives one of three wordings in every branch below before it is written
        ' to Label_Nb_Images.
        Dim Nb_Images_Fichier As Integer = 0

        ' Recherche si le Pays/Lot sélectionné à des photos de timbres
        If Choix_Pays <> "" And Choix_Lot = "" Then
            ' With only a country chosen, every file in Photos\<country> is counted whatever its
            ' extension, and a missing folder is reported as no image.
            If Directory.Exists(Dossier_Appli & "\Photos\" & Choix_Pays) Then
                Dim Chemin As New DirectoryInfo(Dossier_Appli & "\Photos\" & Choix_Pays)
                Nb_Images_Fichier = Chemin.GetFiles.Length
                ' The plural wording is the default; a count of 0 or 1 replaces it, so 3 files
                ' give "3 images de timbres sont affectées." and 1 file gives the singular
                ' sentence.
                Début_Chaine = Nb_Images_Fichier.ToString & " images de timbres sont affectées."
                If Nb_Images_Fichier = 0 Then
                    Début_Chaine = "Aucune image de timbre n'est affectée."
                ElseIf Nb_Images_Fichier = 1 Then
                    Début_Chaine = "1 image de timbre est affectée."
                Else : End If
            Else
                Début_Chaine = "Aucune image de timbre n'est affectée."
            End If
        Else
            Dim Numéro As Object
            ' Otherwise each row adds one when Photos\<Pays>\N<Numero>.jpg exists; country France
            ' with number 12 is looked up as Photos\France\N12.jpg. The reader is closed before
            ' the remaining queries run.
            Dim MonLecteur As OleDbDataReader = CommandeBdd8.ExecuteReader
            Do While MonLecteur.Read
                Dim Pays As String = MonLecteur.GetValue(0)
                Numéro = MonLecteur.GetValue(1)
                If File.Exists(Dossier_Appli & "\Photos\" & Pays & "\N" & Numéro & ".jpg") Then Nb_Images_Fichier += 1
            Loop
            MonLecteur.Close()
            If Nb_Images_Fichier <> 0 Then
                If Nb_Images_Fichier = 1 Then
                    Début_Chaine = "1 image de timbre est affectée."
                Else
                    Début_Chaine = Nb_Images_Fichier & " images de timbres sont affectées."
                End If
            Else
                Début_Chaine = "Aucune image de timbre n'est affectée."
            End If
        End If
        Label_Nb_Images.Text = Début_Chaine

        ' Les calculs suivants concernent le Pays ou la Thématique sélectionné(e)
        Choix_Pays = Liste_Pays.SelectedItem
        Choix_Lot = Liste_Lots_Thèmes.SelectedItem
        ' Aucun pays ou thématique sélectionnés
        If Choix_Pays = "" And Choix_Lot = "" Then
            ' With neither list selected, only the status message is shown, the second state label
            ' is emptied, and CalculsCotes still runs before leaving.
            Label_EtatPays.Text = "Aucun pays ou thématique n'est sélectionné."
            Label_EtatPays2.Text = ""
            CalculsCotes()
            Exit Sub
        End If
        ' Nombre de références de timbres
        Nb_Timbres_Pays = CommandeBdd9.ExecuteScalar
        ' Nombre de timbres
        Nb_TbrPays_Select = 0 : Dim Nb_MancoListe As Object = 0 : Dim Nb_DispoListe As Object = 0 : Dim Nb_Oblitérés As Integer = 0
        ' Nb_TbrPays_Select keeps its 0 when the SUM finds no row.
        If Not IsDBNull(CommandeBdd10.ExecuteScalar) Then Nb_TbrPays_Select = CommandeBdd10.ExecuteScalar
        ' Nombre de timbres mancoliste (mancos) + dispoliste (dispos)
        If Choix_Lot = "" Then
            ' The manco and dispo counts exist only for a country. For a theme, commands 13 and 14
            ' have no text and are not run.
            If Not IsDBNull(CommandeBdd13.ExecuteScalar) Then Nb_MancoListe = CommandeBdd13.ExecuteScalar
            If Not IsDBNull(CommandeBdd14.ExecuteScalar) Then Nb_DispoListe = CommandeBdd14.ExecuteScalar
        End If
        ' Nombre de timbres oblitérés
        If Not IsDBNull(CommandeBdd17.ExecuteScalar) Then Nb_Oblitérés = CommandeBdd17.ExecuteScalar

        ' Les valorisations
        ValeurTbrPays_Select = 0 : PrixTbrPays_Select = 0
        If Not IsDBNull(CommandeBdd15.ExecuteScalar) Then ValeurTbrPays_Select = CommandeBdd15.ExecuteScalar
        If Not IsDBNull(CommandeBdd16.ExecuteScalar) Then PrixTbrPays_Select = CommandeBdd16.ExecuteScalar

        ' The country and theme counts are taken from the text already shown in TextBox_Nb_Pays
        ' and TextBox_Nb_Lots.
        Label_Collection.Text = TextBox_Nb_Pays.Text & " pays, " & TextBox_Nb_Lots.Text & " thématique(s), " & Nb_Total_Réf & " timbres référencés."
        ' The theme wording is used whenever Choix_Lot is set, and the two lots named MANCOLISTE
        ' and DISPOLISTE get their own sentence.
        If Choix_Pays <> "" And Choix_Lot = "" Then
            Label_Titre_Pays.Text = "Pays sélectionné, " & Choix_Pays
            Label_EtatPays.Text = "Le catalogue " & Choix_Pays & " comporte " & Nb_Timbres_Pays & " référence(s) de timbre(s)."
        Else
            Label_Titre_Pays.Text = "Thématique sélectionnée, " & Choix_Lot
            Label_EtatPays.Text = "La thématique " & Choix_Lot & " comporte " & Nb_Timbres_Pays & " référence(s) de timbre(s)."
            If Choix_Lot = "MANCOLISTE" Then Label_EtatPays.Text = "La " & Choix_Lot & " comporte " & Nb_Timbres_Pays & " référence(s) de timbre(s)."
            If Choix_Lot = "DISPOLISTE" Then Label_EtatPays.Text = "La " & Choix_Lot & " comporte " & Nb_Timbres_Pays & " référence(s) de timbre(s)."
        End If
        ' Mint copies are derived as total minus used. For example, 120 stamps with 45 used show
        ' 75 neuf(s) and 45 oblitéré(s).
        Label_NeufOblitérés.Text = "Pays : " & Nb_Total_Timbres & " timbre(s) dont " & Nb_Total_Timbres - Nb_Total_Oblitérés & " neuf(s) et " & Nb_Total_Oblitérés & " oblitéré(s),"
        ' FormatCurrency here shows two decimals, puts negative amounts in parentheses and groups
        ' thousands, using the current culture's currency symbol.
        Label_EtatTousPays.Text = "coté(s) à " & FormatCurrency(ValeurPays, 2, , True, True) & ", valorisé(s) à " & FormatCurrency(ValeurPrixPays, 2, , True, True) & "."
        Label_NeufOblitérésThématiques.Text = "Thématiques : " & Nb_Total_TimbresThématiques & " timbre(s) dont " & Nb_Total_TimbresThématiques - Nb_Total_OblitérésThématiques & " neuf(s) et " & Nb_Total_OblitérésThématiques & " oblitéré(s),"
        Label_EtatTousThématiques.Text = "coté(s) à " & FormatCurrency(ValeurThématique, 2, , True, True) & ", valorisé(s) à " & FormatCurrency(ValeurPrixThématique, 2, , True, True) & "."
        Label_NbTimbres_Pays.Text = "Je possède " & Nb_TbrPays_Select & " timbre(s) dont " & Nb_TbrPays_Select - Nb_Oblitérés & " neuf(s) et " & Nb_Oblitérés & " oblitéré(s),"
        ' The owned-stamps sentence is reworded for the two special lots: searched-for stamps for
        ' MANCOLISTE and duplicates for DISPOLISTE.
        If Choix_Lot = "MANCOLISTE" Then Label_NbTimbres_Pays.Text = "Je recherche " & Nb_TbrPays_Select & " timbre(s) dont " & Nb_TbrPays_Select - Nb_Oblitérés & " neuf(s) et " & Nb_Oblitérés & " oblitéré(s),"
        If Choix_Lot = "DISPOLISTE" Then Label_NbTimbres_Pays.Text = "J'ai en double " & Nb_TbrPays_Select & " timbre(s) dont " & Nb_TbrPays_Select - Nb_Oblitérés & " neuf(s) et " & Nb_Oblitérés & " oblitéré(s),"
        Label_EtatPays2.Text = "coté(s) à " & FormatCurrency(ValeurTbrPays_Select, 2, , True, True) & ", valorisé(s) à " & FormatCurrency(PrixTbrPays_Select, 2, , True, True) & "."
        If Choix_Lot <> "" Then
            ' The manco and dispo line only applies to a country, so it is emptied for a theme.
            Label_NbMancoDispo.Text = ""
        Else
            Label_NbMancoDispo.Text = "La Mancoliste comporte " & Nb_MancoListe & " timbre(s), la Dispoliste " & Nb_DispoListe & " timbre(s)."
        End If
        CalculsCotes()
    End Sub

    '###################### NAVIGATION Par combo-box PAYS ######################

    Private Sub Select_Pays()
        ' Bouton names the last action. Premier selects the first country, year and stamp,
        ' preferring Liste_Timbres2 when it has items. A value not handled below leaves the lists
        ' unchanged.
        If Bouton = "Premier" Then
            Liste_Pays.SelectedIndex = 0
            Liste_Années.SelectedIndex = 0
            If Liste_Timbres2.Items.Count > 0 Then
                Liste_Timbres2.SelectedIndex = 0
            Else
                Liste_Timbres.SelectedIndex = 0
            End If
        Else
            If Bouton = "Modifier" Then
                ' The edited or added country is located by its text in ComboBox_Pays. If it is
                ' not listed, IndexOf returns -1, and setting SelectedIndex to -1 clears the
                ' selection.
                Index_Pays = Liste_Pays.Items.IndexOf(ComboBox_Pays.Text)
                Liste_Pays.SelectedIndex = Index_Pays
            Else
                If Bouton = "Ajouter" Then
                    Index_Pays = Liste_Pays.Items.IndexOf(ComboBox_Pays.Text)
                    Liste_Pays.SelectedIndex = Index_Pays
                Else
                    If Bouton = "Confirmer" Then
                        ' Confirmer restores the remembered country, and an empty Choix_Pays
                        ' leaves the list untouched. A value no longer listed falls back to the
                        ' first country, or to the first theme when there are no countries.
                        If Choix_Pays <> "" Then
                            Index_Pays = Liste_Pays.Items.IndexOf(Choix_Pays)
                            If Index_Pays = -1 Then
                                If Liste_Pays.Items.Count <> 0 Then
                                    Liste_Pays.SelectedIndex = 0  ' On ne peut pas se retrouver dans cette situation puisqu'on arrive ici avec un pays qui vient d'être sélectionné. La situation est donc traitée, cela évite tout bug futur si le code est modifié
                                Else
                                    If Liste_Lots_Thèmes.Items.Count <> 0 Then
                                        Liste_Lots_Thèmes.SelectedIndex = 0
                                    End If
                                End If
                            Else
                                Liste_Pays.SelectedIndex = Index_Pays
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    '###################### NAVIGATION Par combo-box ANNEE ######################

    Private Sub Select_Année()
        If Bouton = "Modifier" Then
            ' The year text is converted with CDbl before IndexOf, which compares with Equals, so
            ' it matches only items holding that Double value. CDbl throws InvalidCastException on
            ' non-numeric text.
            Index_Année = Liste_Années.Items.IndexOf(CDbl(TextBox_Année.Text))
            ' Clearing first removes any other selected years, so only the edited year remains
            ' selected. SelMultipleAnnées is True only while ClearSelected runs.
            SelMultipleAnnées = True : Liste_Années.ClearSelected() : SelMultipleAnnées = False
            Liste_Années.SelectedIndex = Index_Année
        Else
            If Bouton = "Ajouter" Then
                Index_Année = Liste_Années.Items.IndexOf(CDbl(TextBox_Année.Text))
                Liste_Années.SelectedIndex = Index_Année
            Else
                If Bouton = "Confirmer" Then
                    ' Confirmer looks up Choix_Année the same way and falls back to the first year
                    ' when it is not listed. An empty list is left as it is.
                    Index_Année = Liste_Années.Items.IndexOf(CDbl(Choix_Année))
                    If Index_Année = -1 Then
                        If Liste_Années.Items.Count <> 0 Then
                            Liste_Années.SelectedIndex = 0  ' Situation déjà traitée, voir ci-dessus
                        End If
                    Else
                        Liste_Années.SelectedIndex = Index_Année
                    End If
                End If
            End If
        End If
    End Sub

    '###################### NAVIGATION Par combo-box TIMBRE ######################

    Private Sub Select_Timbre()
        If Bouton = "Modifier" Then
            ' For Modifier, the stamp number text is looked up directly and a missing number
            ' clears the selection. Ajouter does the same but keeps the index in Index_Référence.
            Liste_Timbres.SelectedIndex = Liste_Timbres.Items.IndexOf(TextBox_Numero_Timbre.Text)
        Else
            If Bouton = "Ajouter" Then
                Index_Référence = Liste_Timbres.Items.IndexOf(TextBox_Numero_Timbre.Text)
                Liste_Timbres.SelectedIndex = Index_Référence
            Else
                If Bouton = "Confirmer" Then
                    ' Confirmer restores the remembered reference, falling back to the first stamp
                    ' when it is no longer listed.
                    Index_Référence = Liste_Timbres.Items.IndexOf(Choix_Référence)
                    If Index_Référence = -1 Then
                        If Liste_Timbres.Items.Count <> 0 Then
                            Liste_Timbres.SelectedIndex = 0 ' Situation déjà traitée, voir ci-dessus
                        End If
                    Else
                        Liste_Timbres.SelectedIndex = Index_Référence
                    End If
                Else
                    ' Any other Bouton value returns the focus to the number box and places the
                    ' caret after its last character, since Select with a length of 0 highlights
                    ' nothing.
                    TextBox_Numero_Timbre.Focus()
                    TextBox_Numero_Timbre.Select(Len(TextBox_Numero_Timbre.Text), 0)
                End If
            End If
        End If
    End Sub

    '###################### NAVIGATION Par combo-box LOT/THEME ######################

    Private Sub Select_Lot()
        ' This mirrors Select_Pays for the theme list, using ComboBox_Lots and Choix_Lot. Its
        ' Confirmer fallback goes to the first theme, then to the first country when no theme
        ' exists.
        If Bouton = "Premier" Then
            Liste_Lots_Thèmes.SelectedIndex = 0
            Liste_Années.SelectedIndex = 0
            If Liste_Timbres2.Items.Count > 0 Then
                Liste_Timbres2.SelectedIndex = 0
            Else
                Liste_Timbres.SelectedIndex = 0
            End If
        Else
            If Bouton = "Modifier" Then
                Index_Lot = Liste_Lots_Thèmes.Items.IndexOf(ComboBox_Lots.Text)
                Liste_Lots_Thèmes.SelectedIndex = Index_Lot
            Else
                If Bouton = "Ajouter" Then
                    Index_Lot = Liste_Lots_Thèmes.Items.IndexOf(ComboBox_Lots.Text)
                    Liste_Lots_Thèmes.SelectedIndex = Index_Lot
                Else
                    If Bouton = "Confirmer" Then
                        If Choix_Lot <> "" Then
                            Index_Lot = Liste_Lots_Thèmes.Items.IndexOf(Choix_Lot)
                            If Index_Lot = -1 Then
                                If Liste_Lots_Thèmes.Items.Count <> 0 Then
                                    Liste_Lots_Thèmes.SelectedIndex = 0  ' Situation déjà traitée, voir la procédure Select_Pays.
                                Else
                                    If Liste_Pays.Items.Count <> 0 Then
                                        Liste_Pays.SelectedIndex = 0
                                    End If
                                End If
                            Else
                                Liste_Lots_Thèmes.SelectedIndex = Index_Lot
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    '###################### Divers ######################

    Private Sub Sélection_Auto()
        ' The country path is used whenever countries exist, and the theme path only when the
        ' country list is empty and themes exist. With both lists empty, nothing is selected. In
        ' each path the year and stamp are chosen after the country or theme.
        If Liste_Pays.Items.Count <> 0 Then
            Select_Pays()
            Select_Année()
            Select_Timbre()
        Else
            If Liste_Pays.Items.Count = 0 And Liste_Lots_Thèmes.Items.Count <> 0 Then
                Select_Lot()
                Select_Année()
                Select_Timbre()
            End If
        End If
    End Sub

End Class
